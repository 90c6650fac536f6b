''' <summary>
''' Does what the host does for ElreZa: starts SolidWorks (here its stand-in), opens the assembly named on
''' the command line and runs the named command with the given access code. It keeps the message loop
''' running while the command's forms are open, then saves the assembly and exits.
''' Usage: Host assembly.SLDASM plugs|auto|interface|interface-auto accesscode
''' </summary>
Module Program

    <STAThread>
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: Host <assembly.SLDASM> plugs|auto|interface|interface-auto <access code>")
            Return 2
        End If
        Dim app As New SldWorksClass()
        Dim errors As Integer, warnings As Integer
        Dim doc As ModelDoc2 = app.OpenDoc6(Path.GetFullPath(args(0)), swDocumentTypes_e.swDocASSEMBLY, 0, "", errors, warnings)
        If doc Is Nothing Then
            Console.Error.WriteLine("cannot open " & args(0))
            Return 1
        End If
        Dim frame As Control = Control.FromHandle(New IntPtr(CInt(app.Frame.GetHWnd)))
        Select Case args(1)
            Case "plugs" : Call New CAssemble(app, doc, args(2)).Assemble()
            Case "auto" : Call New CAssemble(app, doc, args(2)).AutoAssembleComp()
            Case "interface" : Call New frmAssemblyInterface(app, doc, args(2)).showForm()
            Case "interface-auto" : Call New frmAssemblyInterface(app, doc, args(2)).showForm(True)
            Case Else
                Console.Error.WriteLine("unknown command " & args(1))
                Return 2
        End Select
        While Application.OpenForms.Cast(Of Form)().Any(Function(f) f IsNot frame AndAlso f.Visible)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        doc.Save3(1, errors, warnings)
        Console.WriteLine("saved " & doc.GetPathName())
        Return 0
    End Function

End Module
