<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager()
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOVerride As System.Windows.Forms.Button
    Public WithEvents cmdSelectPartOld As System.Windows.Forms.Button
    Public WithEvents cmdAssemble As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents txtPartFileDirectory As System.Windows.Forms.TextBox
    Public WithEvents AssembleCoil As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ChkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSelectPart As System.Windows.Forms.Button
    Friend WithEvents datagridPartList As System.Windows.Forms.DataGridView
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents datagridCompList As System.Windows.Forms.DataGridView
    Friend WithEvents OpenSldPrtDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCavityType As System.Windows.Forms.Label
    Friend WithEvents clmCompID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmCavName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmStatus As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents clmUpdateRequired As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents clmCavityType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CavityTypeForOrifice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmCompIDPart As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmPartFile As System.Windows.Forms.DataGridViewTextBoxColumn

    Private IsInitialised As Boolean
    Private LocalFormLoaded As Boolean = False
    Private strLibPath As String
    Private strValve As String
    Private strCoil As String
    Private strOverride As String
    Friend oCavInfoList As CavCollect
    Private oApp As SolidWorks.Interop.sldworks.SldWorks
    Private oAssDoc As SolidWorks.Interop.sldworks.AssemblyDoc
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Private oManifoldComp As SolidWorks.Interop.sldworks.Component2
    Private oUtility As VESTReadCavityData960.Extensions.classes.Utility
    Private oLayoutVariables As VESTReadCavityData960.Extensions.classes.LayoutVariables
    Private ComponentDataTable As DataTable
    Private ComponentDataTableHI As DataTable
    Private SelectedComponents As Collection
    Private AssembledCompColl As Collection
    Friend GUIDCavityColl As Collection
    Private InvalidCompColl As Collection
    Private bPopulateCADModelDatafromHyDraw As Boolean = False
    Private DBUtility As VESTDatabaseutility960.PlugLibrary
    Private strPartUnit As String
    Private Shared resManager As VestLocalization.ResManager
    Private GlobalPath As String
    Private TolerenceValueForOrificeStep As Double = 0.0001

End Class
