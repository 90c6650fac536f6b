''' <summary>
''' Runs CAssemble.AutoAssembleComp and checks the parts it places against the cavities in the
''' manifold's stored schematic. The check goes through Placed, a sorted list of "file name -&gt;
''' cavity id" entries that AssemblyInterfaceTests also uses. RunAuto wraps the call in a
''' MessageBoxes answering OK, waits for the forms to close and returns every box text, so an empty
''' string means no box appeared. Schematic, settings and manifold are edited on the scratch copy
''' before the assembly is opened.
''' </summary>
Public Class AutoAssembleTests
    Private Shared Function RunAuto(ByVal host As Host, ByVal doc As ModelDoc2) As String
        Using boxes As New MessageBoxes()
            Call New CAssemble(host.App, doc, "1000").AutoAssembleComp()
            host.WaitForForms()
            Return boxes.All
        End Using
    End Function

    ''' <summary>"file name -> cavity id" for every tagged component of the assembly.</summary>
    Friend Shared Function Placed(ByVal host As Host, ByVal doc As ModelDoc2) As String()
        Dim def As Object = host.App.DefineAttribute("VESTDefineAssemblyData")
        Return CType(doc.GetComponents(False), Object()).Cast(Of Component2)() _
            .Where(Function(c) c.FindAttribute(def, 0) IsNot Nothing) _
            .Select(Function(c) CStr(Path.GetFileName(c.GetPathName()) & " -> " & CType(c.FindAttribute(def, 0), SolidWorks.Interop.sldworks.Attribute).GetParameter("CavityGUID").GetStringValue())) _
            .OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub PlacesEachCavitysLinkedFilesOnceFromTheLibraryFolder()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Assert.Equal("", RunAuto(host, doc))
        Dim expected As String() = {"DirectionalValve.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a06",
                                    "OrificeDisc.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a09",
                                    "OrificePlug.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a09",
                                    "SolenoidValve.SLDASM -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a04",
                                    "XPlug10.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a01",
                                    "XPlug8.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a02"}
        Assert.Equal(expected, Placed(host, doc))
        ' A second run must leave the list unchanged, so files already placed in a cavity are not
        ' placed again.
        RunAuto(host, doc)
        Assert.Equal(expected, Placed(host, doc))
    End Sub

    <Fact>
    Public Sub ALibraryFolderWhoseNameHoldsADotGivesTheSameParts()
        Dim host As New Host()
        Directory.Move(Path.Combine(host.Folder, "CADModels"), Path.Combine(host.Folder, "CAD.Models"))
        ' The library folder is renamed to CAD.Models and AssemblyLibraryPath points at it, and
        ' the same six parts must still be found.
        File.WriteAllText(Path.Combine(host.Folder, "ElreZa.ini"), "LibraryPath=PlugLibrary" & vbLf & "AssemblyLibraryPath=CAD.Models")
        Dim doc As ModelDoc2 = host.Open()
        Assert.Equal("", RunAuto(host, doc))
        Assert.Equal(6, Placed(host, doc).Length)
    End Sub

    <Fact>
    Public Sub AnOrificePlugLinkedBeforeAValveIsPlacedWithItAndInNoLaterCavity()
        Dim host As New Host()
        ' Replace puts an OrificePlug.sldprt link ahead of every SolenoidValve link in the stored
        ' schematic.
        host.EditSchematic("<LinkedCADFile FileName=""SolenoidValve", "<LinkedCADFile FileName=""OrificePlug.sldprt"" FolderPath=""C:\Models""/><LinkedCADFile FileName=""SolenoidValve")
        Dim doc As ModelDoc2 = host.Open()
        Assert.Equal("", RunAuto(host, doc))
        ' Only the a04 and a06 entries are compared: the plug must land in a04 beside the valve
        ' and not in a06.
        Assert.Equal({"DirectionalValve.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a06",
                      "OrificePlug.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a04",
                      "SolenoidValve.SLDASM -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a04"}, Placed(host, doc).Where(Function(s) s.EndsWith("a04") OrElse s.EndsWith("a06")).ToArray())
    End Sub

    <Fact>
    Public Sub AnEmptyAssemblyIsReportedAndTheFormCloses()
        Dim host As New Host()
        ' A file holding only <Assembly/> opens as an assembly with no manifold in it.
        File.WriteAllText(Path.Combine(host.Folder, "Manifold", "Empty.SLDASM"), "<Assembly/>")
        Dim doc As ModelDoc2 = host.Open("Empty.SLDASM")
        Assert.Contains("No manifold", RunAuto(host, doc))
        Assert.False(Application.OpenForms.OfType(Of frmAutoAssembleComponents)().Any())
    End Sub

    <Fact>
    Public Sub AManifoldWithoutStoredSchematicIsReported()
        Dim host As New Host()
        ' Removing the VESTSchematicData feature leaves the manifold with no stored schematic to
        ' assemble from.
        host.EditManifold(Sub(xml) xml.Descendants("Feature").Single(Function(f) f.@name = "VESTSchematicData").Remove())
        Dim doc As ModelDoc2 = host.Open()
        Assert.Contains("schematic", RunAuto(host, doc), StringComparison.OrdinalIgnoreCase)
        Assert.Empty(Placed(host, doc))
    End Sub
End Class
