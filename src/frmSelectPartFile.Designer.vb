<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSelectPartFile
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
    End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtSelectedPart As System.Windows.Forms.TextBox
	Public WithEvents lstFiles As System.Windows.Forms.ListBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents TreeView1 As System.Windows.Forms.TreeView
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents ListboxSearchedstring As System.Windows.Forms.ListBox
	Public WithEvents _ListFolder_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _ListFolder_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents ListFolder As System.Windows.Forms.ListView
    Public WithEvents CmdSearchPart As System.Windows.Forms.Button
	Public WithEvents TextPartFile As System.Windows.Forms.TextBox
	Public WithEvents LabelforFile As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents LstCompSelectedFiles As System.Windows.Forms.ListView
	Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents cmdAddinSelectedList As System.Windows.Forms.Button
	Friend WithEvents cmdUp As System.Windows.Forms.Button
	Friend WithEvents cmdDelete As System.Windows.Forms.Button
	Friend WithEvents cmdDown As System.Windows.Forms.Button
    Public WithEvents txtPartFileDirectory As System.Windows.Forms.TextBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grpPreView As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnDlgResize As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectPartFile))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdAddinSelectedList = New System.Windows.Forms.Button
        Me.cmdUp = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdDown = New System.Windows.Forms.Button
        Me.btnDlgResize = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.CmdSearchPart = New System.Windows.Forms.Button
        Me.ListboxSearchedstring = New System.Windows.Forms.ListBox
        Me.TextPartFile = New System.Windows.Forms.TextBox
        Me.ListFolder = New System.Windows.Forms.ListView
        Me._ListFolder_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._ListFolder_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me.LabelforFile = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSelectedPart = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.LstCompSelectedFiles = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.txtPartFileDirectory = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpPreView = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpPreView.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdAddinSelectedList
        '
        Me.cmdAddinSelectedList.Location = New System.Drawing.Point(504, 192)
        Me.cmdAddinSelectedList.Name = "cmdAddinSelectedList"
        Me.cmdAddinSelectedList.Size = New System.Drawing.Size(30, 30)
        Me.cmdAddinSelectedList.TabIndex = 4
        Me.cmdAddinSelectedList.Text = ">>"
        Me.ToolTip1.SetToolTip(Me.cmdAddinSelectedList, "Click to include ")
        Me.cmdAddinSelectedList.UseVisualStyleBackColor = True
        '
        'cmdUp
        '
        Me.cmdUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUp.Image = My.Resources.Resources.UP
        Me.cmdUp.Location = New System.Drawing.Point(228, 114)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(24, 24)
        Me.cmdUp.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cmdUp, "Click to move up in order")
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Image = My.Resources.Resources.btnDeleteXDrill_Image
        Me.cmdDelete.Location = New System.Drawing.Point(228, 175)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(24, 24)
        Me.cmdDelete.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmdDelete, "Delete1")
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDown.Image = My.Resources.Resources.Down
        Me.cmdDown.Location = New System.Drawing.Point(228, 145)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(24, 24)
        Me.cmdDown.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cmdDown, "Click to move down in order")
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'btnDlgResize
        '
        Me.btnDlgResize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDlgResize.Image = My.Resources.Resources.DialogDown
        Me.btnDlgResize.Location = New System.Drawing.Point(636, 400)
        Me.btnDlgResize.Name = "btnDlgResize"
        Me.btnDlgResize.Size = New System.Drawing.Size(30, 25)
        Me.btnDlgResize.TabIndex = 9
        Me.btnDlgResize.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.btnDlgResize, "Show/Hide preview")
        Me.btnDlgResize.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(738, 400)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(672, 400)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(60, 25)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(9, 38)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(492, 349)
        Me.SSTab1.TabIndex = 2
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(484, 323)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Folders"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.lstFiles)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(247, 6)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(230, 311)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "CAD Model"
        '
        'lstFiles
        '
        Me.lstFiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFiles.ItemHeight = 14
        Me.lstFiles.Location = New System.Drawing.Point(10, 18)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFiles.Size = New System.Drawing.Size(210, 284)
        Me.lstFiles.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.TreeView1)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(230, 311)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Folder"
        '
        'TreeView1
        '
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeView1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Indent = 20
        Me.TreeView1.ItemHeight = 20
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(10, 18)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 1
        Me.TreeView1.ShowRootLines = False
        Me.TreeView1.Size = New System.Drawing.Size(210, 284)
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Folder.gif")
        Me.ImageList1.Images.SetKeyName(1, "openfolder.gif")
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.CmdSearchPart)
        Me._SSTab1_TabPage1.Controls.Add(Me.ListboxSearchedstring)
        Me._SSTab1_TabPage1.Controls.Add(Me.TextPartFile)
        Me._SSTab1_TabPage1.Controls.Add(Me.ListFolder)
        Me._SSTab1_TabPage1.Controls.Add(Me.LabelforFile)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(484, 323)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Search"
        '
        'CmdSearchPart
        '
        Me.CmdSearchPart.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSearchPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSearchPart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CmdSearchPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSearchPart.Location = New System.Drawing.Point(391, 14)
        Me.CmdSearchPart.Name = "CmdSearchPart"
        Me.CmdSearchPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSearchPart.Size = New System.Drawing.Size(69, 25)
        Me.CmdSearchPart.TabIndex = 1
        Me.CmdSearchPart.Text = "Search"
        Me.CmdSearchPart.UseVisualStyleBackColor = True
        '
        'ListboxSearchedstring
        '
        Me.ListboxSearchedstring.BackColor = System.Drawing.SystemColors.Window
        Me.ListboxSearchedstring.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListboxSearchedstring.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListboxSearchedstring.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ListboxSearchedstring.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListboxSearchedstring.Location = New System.Drawing.Point(82, 37)
        Me.ListboxSearchedstring.Name = "ListboxSearchedstring"
        Me.ListboxSearchedstring.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListboxSearchedstring.Size = New System.Drawing.Size(302, 15)
        Me.ListboxSearchedstring.TabIndex = 13
        Me.ListboxSearchedstring.Visible = False
        '
        'TextPartFile
        '
        Me.TextPartFile.AcceptsReturn = True
        Me.TextPartFile.BackColor = System.Drawing.SystemColors.Window
        Me.TextPartFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextPartFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextPartFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextPartFile.Location = New System.Drawing.Point(82, 17)
        Me.TextPartFile.MaxLength = 0
        Me.TextPartFile.Name = "TextPartFile"
        Me.TextPartFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextPartFile.Size = New System.Drawing.Size(302, 20)
        Me.TextPartFile.TabIndex = 0
        '
        'ListFolder
        '
        Me.ListFolder.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.ListFolder.BackColor = System.Drawing.SystemColors.Window
        Me.ListFolder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._ListFolder_ColumnHeader_1, Me._ListFolder_ColumnHeader_2})
        Me.ListFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ListFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListFolder.FullRowSelect = True
        Me.ListFolder.GridLines = True
        Me.ListFolder.LabelEdit = True
        Me.ListFolder.Location = New System.Drawing.Point(10, 84)
        Me.ListFolder.MultiSelect = False
        Me.ListFolder.Name = "ListFolder"
        Me.ListFolder.Size = New System.Drawing.Size(463, 232)
        Me.ListFolder.TabIndex = 1
        Me.ListFolder.UseCompatibleStateImageBehavior = False
        Me.ListFolder.View = System.Windows.Forms.View.Details
        '
        '_ListFolder_ColumnHeader_1
        '
        Me._ListFolder_ColumnHeader_1.Text = resManager.GetString("FileName1")
        Me._ListFolder_ColumnHeader_1.Width = 200
        '
        '_ListFolder_ColumnHeader_2
        '
        Me._ListFolder_ColumnHeader_2.Text = resManager.GetString("FolderPath")
        Me._ListFolder_ColumnHeader_2.Width = 258
        '
        'LabelforFile
        '
        Me.LabelforFile.AutoSize = True
        Me.LabelforFile.BackColor = System.Drawing.SystemColors.Control
        Me.LabelforFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelforFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelforFile.Location = New System.Drawing.Point(21, 20)
        Me.LabelforFile.Name = "LabelforFile"
        Me.LabelforFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelforFile.Size = New System.Drawing.Size(54, 13)
        Me.LabelforFile.TabIndex = 10
        Me.LabelforFile.Text = "File Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Search Results"
        '
        'txtSelectedPart
        '
        Me.txtSelectedPart.AcceptsReturn = True
        Me.txtSelectedPart.BackColor = System.Drawing.SystemColors.Window
        Me.txtSelectedPart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSelectedPart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectedPart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSelectedPart.Location = New System.Drawing.Point(615, 12)
        Me.txtSelectedPart.MaxLength = 0
        Me.txtSelectedPart.Name = "txtSelectedPart"
        Me.txtSelectedPart.ReadOnly = True
        Me.txtSelectedPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSelectedPart.Size = New System.Drawing.Size(166, 20)
        Me.txtSelectedPart.TabIndex = 4
        Me.txtSelectedPart.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(541, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Selected File"
        Me.Label3.Visible = False
        '
        'LstCompSelectedFiles
        '
        Me.LstCompSelectedFiles.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LstCompSelectedFiles.BackColor = System.Drawing.SystemColors.Window
        Me.LstCompSelectedFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LstCompSelectedFiles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstCompSelectedFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstCompSelectedFiles.FullRowSelect = True
        Me.LstCompSelectedFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstCompSelectedFiles.Location = New System.Drawing.Point(12, 24)
        Me.LstCompSelectedFiles.MultiSelect = False
        Me.LstCompSelectedFiles.Name = "LstCompSelectedFiles"
        Me.LstCompSelectedFiles.ShowItemToolTips = True
        Me.LstCompSelectedFiles.Size = New System.Drawing.Size(210, 292)
        Me.LstCompSelectedFiles.TabIndex = 0
        Me.LstCompSelectedFiles.UseCompatibleStateImageBehavior = False
        Me.LstCompSelectedFiles.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Selected Part Files"
        Me.ColumnHeader1.Width = 205
        '
        'txtPartFileDirectory
        '
        Me.txtPartFileDirectory.AcceptsReturn = True
        Me.txtPartFileDirectory.BackColor = System.Drawing.SystemColors.Control
        Me.txtPartFileDirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPartFileDirectory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPartFileDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPartFileDirectory.Location = New System.Drawing.Point(123, 11)
        Me.txtPartFileDirectory.MaxLength = 0
        Me.txtPartFileDirectory.Name = "txtPartFileDirectory"
        Me.txtPartFileDirectory.ReadOnly = True
        Me.txtPartFileDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPartFileDirectory.Size = New System.Drawing.Size(374, 20)
        Me.txtPartFileDirectory.TabIndex = 1
        Me.txtPartFileDirectory.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.LstCompSelectedFiles)
        Me.GroupBox1.Controls.Add(Me.cmdDown)
        Me.GroupBox1.Controls.Add(Me.cmdDelete)
        Me.GroupBox1.Controls.Add(Me.cmdUp)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(539, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(259, 335)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selected CAD Models"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "CAD Model Library"
        '
        'grpPreView
        '
        Me.grpPreView.Controls.Add(Me.PictureBox1)
        Me.grpPreView.Location = New System.Drawing.Point(12, 395)
        Me.grpPreView.Name = "grpPreView"
        Me.grpPreView.Size = New System.Drawing.Size(488, 290)
        Me.grpPreView.TabIndex = 8
        Me.grpPreView.TabStop = False
        Me.grpPreView.Text = "Preview"
        Me.grpPreView.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(482, 271)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'frmSelectPartFile
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(809, 441)
        Me.Controls.Add(Me.btnDlgResize)
        Me.Controls.Add(Me.grpPreView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtSelectedPart)
        Me.Controls.Add(Me.txtPartFileDirectory)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdAddinSelectedList)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 50)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectPartFile"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select CAD Model"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.grpPreView.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
