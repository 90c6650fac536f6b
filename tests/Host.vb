<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the host's part for the tests: a fresh SolidWorks stand-in with a copy of the sample data (in a
''' folder whose path has no dots), the settings pointed at that copy, and the message loop pumped while
''' the command's forms are open.
''' </summary>
Public Class Host
    Public ReadOnly App As New SldWorksClass()
    Public ReadOnly Folder As String

    Public Sub New(Optional ByVal sample As String = "Manifold")
        Folder = Path.Combine("/tmp", "ElreZaTest" & Guid.NewGuid().ToString("N"))
        CopyFolder(DataFolder(), Folder)
        Environment.SetEnvironmentVariable("ELREZA_SETTINGS", Path.Combine(Folder, "ElreZa.ini"))
        Me.Sample = sample
    End Sub

    Private ReadOnly Sample As String

    Public Function Open(Optional ByVal file As String = "Assembly.SLDASM") As ModelDoc2
        Dim errors As Integer, warnings As Integer
        Return App.OpenDoc6(Path.Combine(Folder, Sample, file), swDocumentTypes_e.swDocASSEMBLY, 0, "", errors, warnings)
    End Function

    ''' <summary>Edits the scratch copy of the sample's manifold part before a test opens it.</summary>
    Public Sub EditManifold(ByVal edit As Action(Of XDocument))
        Dim part As String = Path.Combine(Folder, Sample, Sample & ".sldprt")
        Dim xml As XDocument = XDocument.Load(part)
        edit(xml)
        xml.Save(part)
    End Sub

    ''' <summary>Replaces a text in the schematic the manifold part stores (its ManifoldData).</summary>
    Public Sub EditSchematic(ByVal text As String, ByVal replacement As String)
        EditManifold(Sub(xml)
                         Dim data As XElement = xml.Descendants("Parameter").Single(Function(p) p.@name = "ManifoldData")
                         data.@value = data.@value.Replace(text, replacement)
                     End Sub)
    End Sub

    ''' <summary>Pumps messages until no form of ElreZa is visible (or the time runs out).</summary>
    Public Sub WaitForForms(Optional ByVal seconds As Integer = 60)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Assembly Is GetType(CAssemble).Assembly) Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While Date.Now < until
    End Sub

    ''' <summary>Opens the Assembly interface over the assembly as the host does.</summary>
    Public Function OpenInterface(ByVal doc As ModelDoc2) As frmAssemblyInterface
        Dim form As New frmAssemblyInterface(App, doc, "1000")
        form.showForm()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Retags a placed component with the id of a cavity the manifold does not have.</summary>
    Public Sub TagWithAGoneCavity(ByVal doc As ModelDoc2, ByVal component As String)
        CType(doc.GetComponents(False), Object()).Cast(Of Component2)().Single(Function(c) c.Name2 = component) _
            .FindAttribute(App.DefineAttribute("VESTDefineAssemblyData"), 0).GetParameter("CavityGUID").SetStringValue("a cavity that is gone")
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Shared Function DataFolder() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "examples", "data"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        End While
        Return Path.Combine(dir, "examples", "data")
    End Function

    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(source)
            CopyFolder(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub
End Class
