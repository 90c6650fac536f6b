''' <summary>
''' Runs CAssemble.Assemble against a fresh Host copy of the sample data and checks what it leaves
''' behind: the plug parts it adds, their cavity tags and mates, and the texts of the boxes it
''' shows. Each test builds its own Host, opens an assembly, runs the command with access code 1000,
''' and pumps messages with WaitForForms until the command's forms close, so the assertions read
''' finished results. The first class keeps one MessageBoxes answering OK around its runs. The
''' second class passes a chosen answer and gets back every box text joined by line feeds.
''' </summary>
Public Class AssemblePlugsTests
    Private Shared Sub RunPlugs(ByVal host As Host, ByVal doc As ModelDoc2, ByVal boxes As MessageBoxes)
        Call New CAssemble(host.App, doc, "1000").Assemble()
        ' WaitForForms pumps messages until no visible form from the command's assembly remains,
        ' for up to 60 seconds, so the components read afterwards are final.
        host.WaitForForms()
    End Sub

    Private Shared Function Components(ByVal doc As ModelDoc2) As List(Of Component2)
        ' An assembly without components gives Nothing here (see
        ' AnEmptyAssemblyOffersToPlaceAManifold), and Cast would throw on it, so use this helper
        ' only after a manifold is in place.
        Return CType(doc.GetComponents(False), Object()).Cast(Of Component2)().ToList()
    End Function

    Private Shared Function CavityTag(ByVal host As Host, ByVal comp As Component2) As String
        Dim tag As Object = comp.FindAttribute(host.App.DefineAttribute("VESTDefineAssemblyData"), 0)
        Return If(tag Is Nothing, Nothing, CType(tag, SolidWorks.Interop.sldworks.Attribute).GetParameter("CavityGUID").GetStringValue())
    End Function

    <Fact>
    Public Sub PlacesTheLibraryPlugInEachXPortAndListsTheCavityWithoutOne()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            RunPlugs(host, doc, boxes)
            ' All joins every answered box's text, so these lines check that some box names XP12
            ' and that no box names XP10.
            Assert.Contains("XP12", boxes.All)
            Assert.DoesNotContain("XP10", boxes.All)
        End Using
        ' Skip(1) takes the first component to be the manifold and everything after it to be added
        ' by the run.
        Dim plugs = Components(doc).Skip(1).ToList()
        ' The names are sorted before comparing because the order in which components come back is
        ' not under test.
        Assert.Equal({"XPlug10.sldprt", "XPlug8.sldprt"}, plugs.Select(Function(c) Path.GetFileName(c.GetPathName())).OrderBy(Function(n) n).ToArray())
        Assert.Equal({"5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a01", "5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a02"}, plugs.Select(Function(c) CavityTag(host, c)).OrderBy(Function(n) n).ToArray())
        Assert.All(plugs, Sub(c) Assert.Equal(2, CType(c.GetMates(), Object()).Length))
    End Sub

    <Fact>
    Public Sub ASecondRunLeavesMatedPlugsAlone()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            RunPlugs(host, doc, boxes)
            Dim first As Integer = Components(doc).Count
            RunPlugs(host, doc, boxes)
            ' Both runs share one MessageBoxes, so boxes from either run are answered. Only the
            ' count is compared, not which parts or mates exist.
            Assert.Equal(first, Components(doc).Count)
        End Using
    End Sub
End Class

Public Class AssemblePlugsBranchTests
    Private Shared Function RunPlugs(ByVal host As Host, ByVal doc As ModelDoc2, Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Using boxes As New MessageBoxes(answer)
            ' Each call opens its own MessageBoxes and disposes it as it returns, so texts from
            ' one run never reach the next call's result.
            Call New CAssemble(host.App, doc, "1000").Assemble()
            host.WaitForForms()
            Return boxes.All
        End Using
    End Function

    <Fact>
    Public Sub AnEmptyAssemblyOffersToPlaceAManifold()
        Dim host As New Host()
        ' A file holding only <Assembly/> gives an assembly whose GetComponents(False) is Nothing.
        ' Answering No to the offer must keep it that way.
        File.WriteAllText(Path.Combine(host.Folder, "Manifold", "Empty.SLDASM"), "<Assembly/>")
        Dim doc As ModelDoc2 = host.Open("Empty.SLDASM")
        Assert.Contains("place a manifold", RunPlugs(host, doc, DialogResult.No))
        Assert.Null(doc.GetComponents(False))
    End Sub

    <Fact>
    Public Sub AManifoldWithoutXPortsIsReported()
        Dim host As New Host()
        ' Every Parameter named Free6 is removed from the scratch manifold before it opens, and
        ' the run must then report on X-ports.
        host.EditManifold(Sub(xml) xml.Descendants("Parameter").Where(Function(p) p.@name = "Free6").Remove())
        Assert.Contains("X-port", RunPlugs(host, host.Open()), StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub AFootprintXPortWhoseIdHoldsCapitalsGetsItsPlug()
        Dim host As New Host()
        host.EditManifold(Sub(xml)
                              ' X1 is the Attribute with a child whose value is X1. Its CavityType
                              ' becomes DH and it is marked as footprint FP1, yet XPlug10 must
                              ' still be placed.
                              Dim x1 As XElement = xml.Descendants("Attribute").First(Function(a) a.Elements().Any(Function(p) p.@value = "X1"))
                              x1.Elements().Single(Function(p) p.@name = "CavityType").@value = "DH"
                              x1.Add(<Parameter name="IsFootPrint" type="string" value="True"/>, <Parameter name="FootPrintID" type="string" value="FP1"/>)
                          End Sub)
        Dim doc As ModelDoc2 = host.Open()
        RunPlugs(host, doc)
        Assert.Contains(CType(doc.GetComponents(False), Object()).Cast(Of Component2)(), Function(c) c.GetPathName().EndsWith("XPlug10.sldprt"))
    End Sub

    <Fact>
    Public Sub AnInvalidPlugLibraryEndsWithItsErrorAndClosesTheForm()
        Dim host As New Host()
        ' This overwrites the settings file that Host points ELREZA_SETTINGS at, giving it a
        ' LibraryPath that names no folder in the scratch copy. The error box must name that path.
        File.WriteAllText(Path.Combine(host.Folder, "ElreZa.ini"), "LibraryPath=NoSuchLibrary" & vbLf & "AssemblyLibraryPath=CADModels")
        Dim doc As ModelDoc2 = host.Open()
        Assert.Contains("NoSuchLibrary", RunPlugs(host, doc))
        Assert.False(Application.OpenForms.OfType(Of frmStatus)().Any())
        Assert.Single(CType(doc.GetComponents(False), Object()))
        Assert.Equal(1, CType(doc.Extension, ModelDocExtensionClass).UndoCount)
    End Sub
End Class
