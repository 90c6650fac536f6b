''' <summary>
''' Checks that CAssemble built with access code 1234 opens neither command's form and, after two
''' seconds of pumped messages, leaves the component count unchanged.
''' </summary>
Public Class LicenceTests
    <Fact>
    Public Sub AccessCodeOtherThan1000IsRefusedAndOpensNoForm()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Dim before As Integer = CType(doc.GetComponents(False), Object()).Length
        Dim command As New CAssemble(host.App, doc, "1234")
        command.Assemble()
        command.AutoAssembleComp()
        Assert.Equal(0, Application.OpenForms.OfType(Of frmStatus).Count() + Application.OpenForms.OfType(Of frmAutoAssembleComponents).Count())
        host.WaitForForms(2)
        Assert.Equal(before, CType(doc.GetComponents(False), Object()).Length)
    End Sub
End Class
