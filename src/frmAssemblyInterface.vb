#Region " VEST Make System Imports "

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports System.Text
Imports Microsoft.VisualBasic
Imports CTPS = VESTMake960.VesTmsSolidWorks
Imports VESTReadCavityData960
Imports VESTMake960.VesTmsRegistry

#End Region

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    Public WithEvents Imgicon1 As System.Windows.Forms.ImageList

#Region "Variable declarations for the form "

    'Define Menu Items
    Private WithEvents oMenuItemAll As ToolStripMenuItem
    Private WithEvents oMenuItemFP As ToolStripMenuItem
    Private WithEvents oMenuItemCV As ToolStripMenuItem
    Private WithEvents oMenuItemPort As ToolStripMenuItem
    Private WithEvents oMenuItemXPort As ToolStripMenuItem
    Private WithEvents oMenuItemBH As ToolStripMenuItem
    Private WithEvents oMenuItemOP As ToolStripMenuItem

#End Region


    ''' <summary>
    ''' Localisation always runs, but the SolidWorks objects are stored and the licence checked only
    ''' when both arguments are non-null and the document reports itself as an assembly.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, AccessCode As String)

        ' This call is required by the designer.
        InitializeComponent()

        If (resManager Is Nothing) Then
            resManager = New VestLocalization.ResManager
        End If

        ' Must run after InitializeComponent, because it rewrites the text and tooltips of
        ' controls that exist only once the designer code has built them.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        ' Add any initialization after the InitializeComponent() call.
        If Not (Value Is Nothing) And Not (oDocument Is Nothing) Then
            If oDocument.GetType = swDocumentTypes_e.swDocASSEMBLY Then

                oApp = Value
                oAssDoc = oDocument
                ' The MathUtility is taken once from the running SolidWorks instance and kept in a
                ' field for reuse.
                swMathUtil = oApp.GetMathUtility
                oUtility = New VESTReadCavityData960.Extensions.classes.Utility
                oLayoutVariables = New VESTReadCavityData960.Extensions.classes.LayoutVariables(oApp, Nothing)

                'check license
                If IsOperationAllowed(oApp, AccessCode) Then
                    ' If the licence check fails, IsInitialised stays False, so a later showForm
                    ' closes the form instead of showing it.
                    IsInitialised = True
                End If

            End If

        End If
    End Sub


    ''' <summary>
    ''' Call this after New. On an uninitialised form it closes and disposes the instance, so that
    ''' instance cannot be shown again.
    ''' </summary>
    Public Sub showForm(Optional PopulateCADModelDatafromHyDraw As Boolean = False)
        If IsInitialised Then
            bPopulateCADModelDatafromHyDraw = PopulateCADModelDatafromHyDraw
            If bPopulateCADModelDatafromHyDraw Then
                ' Only the automatic-assembly mode replaces the title. Otherwise the title keeps
                ' the localised text set in the constructor.
                Me.Text = resManager.GetString("AutoAssemble")
            End If
            ' Shows the form modeless, with the SolidWorks main window (found from its window
            ' handle) as its owner, so the form stays above that frame.
            Me.Show(New SolidWorksWindow(oApp.Frame.GetHWnd))
        Else
            Me.Close()
            Me.Dispose()
        End If
    End Sub


End Class
