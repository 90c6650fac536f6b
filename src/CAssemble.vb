Option Strict Off
Option Explicit On


''' <summary>
''' Keeps the application, model and access code passed to New and hands the same three to every
''' form it opens.
''' </summary>
<System.Runtime.InteropServices.ProgId("CAssemble_NET.CAssemble")> Public Class CAssemble
    Dim AccessCode As String
    Private oApp As SolidWorks.Interop.sldworks.SldWorks
    Private Model As SolidWorks.Interop.sldworks.ModelDoc2
    Private ShowMsg As Boolean = True

    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal strAccessCode As String)
        oApp = Value
        Model = oDocument
        AccessCode = strAccessCode
    End Sub
    Public Sub Assemble()

        ' The access check runs before any form is created; when it fails the method returns and
        ' no form is built.
        If (IsOperationAllowed(oApp, AccessCode) = False) Then
            Exit Sub
        End If
        Dim objstatus As New frmStatus(oApp, Model, AccessCode)
        objstatus.ShowForm()
        objstatus = Nothing
    End Sub
    Public Sub AutoAssembleComp()

        ' This uses the same check as Assemble, applied before the automatic assembly form is
        ' built.
        If (IsOperationAllowed(oApp, AccessCode) = False) Then
            Exit Sub
        End If
        Dim objAutoCompAssembly As New frmAutoAssembleComponents(oApp, Model, AccessCode)
        objAutoCompAssembly.ShowForm()
        objAutoCompAssembly = Nothing
    End Sub


End Class
