Partial Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssemblyInterface))
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOVerride = New System.Windows.Forms.Button()
        Me.cmdSelectPartOld = New System.Windows.Forms.Button()
        Me.cmdAssemble = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.AssembleCoil = New System.Windows.Forms.Button()
        Me.txtPartFileDirectory = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Imgicon1 = New System.Windows.Forms.ImageList(Me.components)
        Me.folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ChkShowAll = New System.Windows.Forms.CheckBox()
        Me.cmdSelectPart = New System.Windows.Forms.Button()
        Me.datagridPartList = New System.Windows.Forms.DataGridView()
        Me.clmCompIDPart = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmPartFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.datagridCompList = New System.Windows.Forms.DataGridView()
        Me.clmCompID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmCavName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmStatus = New System.Windows.Forms.DataGridViewImageColumn()
        Me.clmUpdateRequired = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.clmCavityType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CavityTypeForOrifice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpenSldPrtDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblCavityType = New System.Windows.Forms.Label()
        CType(Me.datagridPartList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datagridCompList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOVerride
        '
        Me.cmdOVerride.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOVerride.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOVerride.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOVerride.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOVerride.Location = New System.Drawing.Point(782, 577)
        Me.cmdOVerride.Name = "cmdOVerride"
        Me.cmdOVerride.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOVerride.Size = New System.Drawing.Size(145, 25)
        Me.cmdOVerride.TabIndex = 3
        Me.cmdOVerride.Text = "Select Lock Nut/Override"
        Me.ToolTip1.SetToolTip(Me.cmdOVerride, "Select lock nut/override")
        Me.cmdOVerride.UseVisualStyleBackColor = True
        Me.cmdOVerride.Visible = False
        '
        'cmdSelectPartOld
        '
        Me.cmdSelectPartOld.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectPartOld.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectPartOld.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectPartOld.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectPartOld.Location = New System.Drawing.Point(934, 577)
        Me.cmdSelectPartOld.Name = "cmdSelectPartOld"
        Me.cmdSelectPartOld.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectPartOld.Size = New System.Drawing.Size(97, 25)
        Me.cmdSelectPartOld.TabIndex = 4
        Me.cmdSelectPartOld.Text = "Select Valve"
        Me.ToolTip1.SetToolTip(Me.cmdSelectPartOld, "Select valve")
        Me.cmdSelectPartOld.UseVisualStyleBackColor = True
        Me.cmdSelectPartOld.Visible = False
        '
        'cmdAssemble
        '
        Me.cmdAssemble.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssemble.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAssemble.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAssemble.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAssemble.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAssemble.Location = New System.Drawing.Point(623, 353)
        Me.cmdAssemble.Name = "cmdAssemble"
        Me.cmdAssemble.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAssemble.Size = New System.Drawing.Size(75, 25)
        Me.cmdAssemble.TabIndex = 7
        Me.cmdAssemble.Text = "Assemble"
        Me.ToolTip1.SetToolTip(Me.cmdAssemble, "Assemble")
        Me.cmdAssemble.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(704, 353)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel")
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(676, 5)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(73, 23)
        Me.cmdBrowse.TabIndex = 4
        Me.cmdBrowse.Text = "Browse..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowse, "Browse")
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'AssembleCoil
        '
        Me.AssembleCoil.BackColor = System.Drawing.SystemColors.Control
        Me.AssembleCoil.Cursor = System.Windows.Forms.Cursors.Default
        Me.AssembleCoil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AssembleCoil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AssembleCoil.Location = New System.Drawing.Point(679, 577)
        Me.AssembleCoil.Name = "AssembleCoil"
        Me.AssembleCoil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AssembleCoil.Size = New System.Drawing.Size(97, 25)
        Me.AssembleCoil.TabIndex = 2
        Me.AssembleCoil.Text = "Select Solenoid"
        Me.ToolTip1.SetToolTip(Me.AssembleCoil, "Select solenoid valve")
        Me.AssembleCoil.UseVisualStyleBackColor = True
        Me.AssembleCoil.Visible = False
        '
        'txtPartFileDirectory
        '
        Me.txtPartFileDirectory.AcceptsReturn = True
        Me.txtPartFileDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartFileDirectory.BackColor = System.Drawing.SystemColors.Control
        Me.txtPartFileDirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPartFileDirectory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPartFileDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPartFileDirectory.Location = New System.Drawing.Point(108, 7)
        Me.txtPartFileDirectory.MaxLength = 0
        Me.txtPartFileDirectory.Name = "txtPartFileDirectory"
        Me.txtPartFileDirectory.ReadOnly = True
        Me.txtPartFileDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPartFileDirectory.Size = New System.Drawing.Size(562, 20)
        Me.txtPartFileDirectory.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtPartFileDirectory, "Part files directory path")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "CAD Model Library"
        '
        'Imgicon1
        '
        Me.Imgicon1.ImageStream = CType(resources.GetObject("Imgicon1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Imgicon1.TransparentColor = System.Drawing.SystemColors.AppWorkspace
        Me.Imgicon1.Images.SetKeyName(0, "")
        Me.Imgicon1.Images.SetKeyName(1, "")
        '
        'folderBrowserDialog
        '
        Me.folderBrowserDialog.Description = "Select CAD Model Library"
        Me.folderBrowserDialog.ShowNewFolderButton = False
        '
        'ChkShowAll
        '
        Me.ChkShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkShowAll.AutoSize = True
        Me.ChkShowAll.Location = New System.Drawing.Point(326, 353)
        Me.ChkShowAll.Name = "ChkShowAll"
        Me.ChkShowAll.Size = New System.Drawing.Size(67, 17)
        Me.ChkShowAll.TabIndex = 6
        Me.ChkShowAll.Text = "Show All"
        Me.ChkShowAll.UseVisualStyleBackColor = True
        '
        'cmdSelectPart
        '
        Me.cmdSelectPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectPart.Location = New System.Drawing.Point(174, 353)
        Me.cmdSelectPart.Name = "cmdSelectPart"
        Me.cmdSelectPart.Size = New System.Drawing.Size(144, 25)
        Me.cmdSelectPart.TabIndex = 1
        Me.cmdSelectPart.Text = "Select CAD Model"
        Me.cmdSelectPart.UseVisualStyleBackColor = True
        '
        'datagridPartList
        '
        Me.datagridPartList.AllowUserToAddRows = False
        Me.datagridPartList.AllowUserToDeleteRows = False
        Me.datagridPartList.AllowUserToResizeRows = False
        Me.datagridPartList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.datagridPartList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.datagridPartList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.datagridPartList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.datagridPartList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.datagridPartList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.datagridPartList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmCompIDPart, Me.clmPartFile})
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle36.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle36.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle36.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.datagridPartList.DefaultCellStyle = DataGridViewCellStyle36
        Me.datagridPartList.Location = New System.Drawing.Point(326, 36)
        Me.datagridPartList.MultiSelect = False
        Me.datagridPartList.Name = "datagridPartList"
        Me.datagridPartList.ReadOnly = True
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.datagridPartList.RowHeadersDefaultCellStyle = DataGridViewCellStyle33
        Me.datagridPartList.RowHeadersVisible = False
        Me.datagridPartList.RowTemplate.Height = 20
        Me.datagridPartList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.datagridPartList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.datagridPartList.Size = New System.Drawing.Size(421, 310)
        Me.datagridPartList.TabIndex = 5
        '
        'clmCompIDPart
        '
        Me.clmCompIDPart.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.clmCompIDPart.DataPropertyName = "ComponentID"
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.clmCompIDPart.DefaultCellStyle = DataGridViewCellStyle32
        Me.clmCompIDPart.FillWeight = 115.0!
        Me.clmCompIDPart.HeaderText = "Component ID"
        Me.clmCompIDPart.MinimumWidth = 100
        Me.clmCompIDPart.Name = "clmCompIDPart"
        Me.clmCompIDPart.ReadOnly = True
        '
        'clmPartFile
        '
        Me.clmPartFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmPartFile.DataPropertyName = "PartFile"
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmPartFile.DefaultCellStyle = DataGridViewCellStyle34
        Me.clmPartFile.HeaderText = "CAD Model"
        Me.clmPartFile.Name = "clmPartFile"
        Me.clmPartFile.ReadOnly = True
        '
        'cmdUp
        '
        Me.cmdUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUp.Image = My.Resources.Resources.UP
        Me.cmdUp.Location = New System.Drawing.Point(755, 157)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(24, 24)
        Me.cmdUp.TabIndex = 11
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Image = My.Resources.Resources.btnDeleteXDrill_Image
        Me.cmdDelete.Location = New System.Drawing.Point(755, 213)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(24, 24)
        Me.cmdDelete.TabIndex = 13
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDown.Image = My.Resources.Resources.Down
        Me.cmdDown.Location = New System.Drawing.Point(755, 183)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(24, 24)
        Me.cmdDown.TabIndex = 12
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.SystemColors.Control
        Me.Button1.Location = New System.Drawing.Point(388, 501)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(122, 25)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Test Auto Assemble"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'datagridCompList
        '
        Me.datagridCompList.AllowUserToAddRows = False
        Me.datagridCompList.AllowUserToDeleteRows = False
        Me.datagridCompList.AllowUserToResizeRows = False
        Me.datagridCompList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.datagridCompList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.datagridCompList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.datagridCompList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle40.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle40.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle40.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle40.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle40.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.datagridCompList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle40
        Me.datagridCompList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.datagridCompList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmCompID, Me.clmCavName, Me.clmStatus, Me.clmUpdateRequired, Me.clmCavityType, Me.CavityTypeForOrifice})
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle41.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle41.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle41.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle41.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle41.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.datagridCompList.DefaultCellStyle = DataGridViewCellStyle41
        Me.datagridCompList.Location = New System.Drawing.Point(9, 36)
        Me.datagridCompList.Name = "datagridCompList"
        Me.datagridCompList.ReadOnly = True
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.datagridCompList.RowHeadersDefaultCellStyle = DataGridViewCellStyle38
        Me.datagridCompList.RowHeadersVisible = False
        Me.datagridCompList.RowTemplate.Height = 20
        Me.datagridCompList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.datagridCompList.Size = New System.Drawing.Size(309, 310)
        Me.datagridCompList.TabIndex = 15
        '
        'clmCompID
        '
        Me.clmCompID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmCompID.HeaderText = "Component ID"
        Me.clmCompID.Name = "clmCompID"
        Me.clmCompID.ReadOnly = True
        '
        'clmCavName
        '
        Me.clmCavName.HeaderText = "Cavity Name"
        Me.clmCavName.Name = "clmCavName"
        Me.clmCavName.ReadOnly = True
        Me.clmCavName.Width = 92
        '
        'clmStatus
        '
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.clmStatus.DefaultCellStyle = DataGridViewCellStyle39
        Me.clmStatus.FillWeight = 50.0!
        Me.clmStatus.HeaderText = "Status"
        Me.clmStatus.Name = "clmStatus"
        Me.clmStatus.ReadOnly = True
        Me.clmStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.clmStatus.Width = 62
        '
        'clmUpdateRequired
        '
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle35.NullValue = "True"
        Me.clmUpdateRequired.DefaultCellStyle = DataGridViewCellStyle35
        Me.clmUpdateRequired.HeaderText = "UpdateRequired"
        Me.clmUpdateRequired.Name = "clmUpdateRequired"
        Me.clmUpdateRequired.ReadOnly = True
        Me.clmUpdateRequired.Visible = False
        Me.clmUpdateRequired.Width = 91
        '
        'clmCavityType
        '
        Me.clmCavityType.HeaderText = "CavityType"
        Me.clmCavityType.Name = "clmCavityType"
        Me.clmCavityType.ReadOnly = True
        Me.clmCavityType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmCavityType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmCavityType.Visible = False
        Me.clmCavityType.Width = 66
        '
        'CavityTypeForOrifice
        '
        Me.CavityTypeForOrifice.HeaderText = "CvaityTypeForOrifice"
        Me.CavityTypeForOrifice.Name = "CavityTypeForOrifice"
        Me.CavityTypeForOrifice.ReadOnly = True
        Me.CavityTypeForOrifice.Visible = False
        Me.CavityTypeForOrifice.Width = 130
        '
        'OpenSldPrtDialog
        '
        Me.OpenSldPrtDialog.Filter = "Solidworks Part Files|*.sldprt"
        Me.OpenSldPrtDialog.Title = "Select MDTools Manifold"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblCavityType)
        Me.Panel1.Location = New System.Drawing.Point(9, 353)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(102, 22)
        Me.Panel1.TabIndex = 21
        '
        'lblCavityType
        '
        Me.lblCavityType.AutoSize = True
        Me.lblCavityType.BackColor = System.Drawing.Color.Transparent
        Me.lblCavityType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCavityType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCavityType.Image = CType(resources.GetObject("lblCavityType.Image"), System.Drawing.Image)
        Me.lblCavityType.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCavityType.Location = New System.Drawing.Point(-1, 3)
        Me.lblCavityType.Margin = New System.Windows.Forms.Padding(3)
        Me.lblCavityType.Name = "lblCavityType"
        Me.lblCavityType.Size = New System.Drawing.Size(118, 13)
        Me.lblCavityType.TabIndex = 0
        Me.lblCavityType.Text = "Items Included              "
        '
        'frmAssemblyInterface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 391)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.datagridCompList)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdUp)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdDown)
        Me.Controls.Add(Me.datagridPartList)
        Me.Controls.Add(Me.ChkShowAll)
        Me.Controls.Add(Me.cmdSelectPart)
        Me.Controls.Add(Me.cmdOVerride)
        Me.Controls.Add(Me.cmdSelectPartOld)
        Me.Controls.Add(Me.cmdAssemble)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtPartFileDirectory)
        Me.Controls.Add(Me.AssembleCoil)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 320)
        Me.Name = "frmAssemblyInterface"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Assembly Interface"
        CType(Me.datagridPartList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datagridCompList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
