Imports Microsoft.WindowsAPICodePack.Shell
Imports VESTReadCavityData960.Extensions.classes

''' <summary>
''' Callers set the public fields before showing the dialog (LibraryPath, dtSelectedFiles,
''' SelectedCompID, IsMultipleSelection, SelectedCavityType). Load builds the folder tree and the
''' file list from them. The add, delete, up and down buttons edit the ordered LstCompSelectedFiles
''' list, where each item's Text is a file name and its Tag the full path. OK copies that list back
''' into dtSelectedFiles for the caller.
''' </summary>
Public Class frmSelectPartFile
    Private Foldercontainpartfile As Short
    ''' <summary>
    ''' Root folder of the model library. Load lists its files, PopulateTreeView splits it into a
    ''' tree root plus a prefix, and SearchFile scans it with all its subfolders.
    ''' </summary>
    Public LibraryPath As String
    ''' <summary>
    ''' When True, the rows already in dtSelectedFiles are not loaded into the selected list, so the
    ''' dialog opens with an empty list.
    ''' </summary>
    Public IsMultipleSelection As Boolean
    ''' <summary>
    ''' Written into the ComponentID column of every row that OK produces.
    ''' </summary>
    Public SelectedCompID As String
    ''' <summary>
    ''' Supplied by the caller and read at load. OK clears it and refills it, so it must already
    ''' have the ComponentID, PartFile and PartFilePath columns, with the path as the third column.
    ''' </summary>
    Public dtSelectedFiles As DataTable
    ''' <summary>
    ''' The library path without its last folder. Prefixing it to a node's FullPath rebuilds a real
    ''' folder, for example "C:\Lib" &amp; "\" &amp; "Models\Sub".
    ''' </summary>
    Private TreeViewLibraryPath As String
    Friend oFrm As frmAssemblyInterface
    ''' <summary>
    ''' Node whose files lstFiles currently shows. GetFilesOfSelectedTreeNodeFolder compares against
    ''' it to decide whether to clear or restore the remembered file.
    ''' </summary>
    Private LastSelectedNode As TreeNode
    ''' <summary>
    ''' Set to True by add, delete, up and down, and never reset here, so it records that the list
    ''' was edited while the dialog was open.
    ''' </summary>
    Friend UpdateRequired As Boolean = False
    ''' <summary>
    ''' Used only by ShowPreview to read configuration names and preview bitmaps.
    ''' </summary>
    Friend swApp As SolidWorks.Interop.sldworks.SldWorks
    Friend oAssDoc As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' Shared by all instances. The constructor creates one when it is Nothing, because
    ''' InitializeComponent already reads column header texts from it. FormClosed sets it back to
    ''' Nothing, so SetResourceManager has to be called again before the next instance if a specific
    ''' manager is wanted.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    ''' <summary>
    ''' Compared with the number of UnMergedOrifice ("3", as the grid holds it) to limit the
    ''' selected list to one model.
    ''' </summary>
    Public SelectedCavityType As String = ""

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The designer gives this button DialogResult Cancel, so the caller sees Cancel and
        ' dtSelectedFiles keeps its rows.
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim indx As Integer
        ' Clearing first makes row numbers start at 0, so indx addresses the row just added on
        ' each pass.
        dtSelectedFiles.Clear()
        'Shift the Selected files from the listview to the Datatable for access to the main form
        '------------------------------------------------------
        If LstCompSelectedFiles.Items.Count > 0 Then
            For indx = 0 To LstCompSelectedFiles.Items.Count - 1
                dtSelectedFiles.Rows.Add()
                dtSelectedFiles.Rows(indx)("ComponentID") = SelectedCompID
                ' The visible text is the bare file name and the Tag holds the full path set by
                ' cmdAddinSelectedList or PopulateSelectedFilesForComponent, so list order becomes
                ' row order.
                dtSelectedFiles.Rows(indx)("PartFile") = LstCompSelectedFiles.Items(indx).Text
                dtSelectedFiles.Rows(indx)("PartFilePath") = LstCompSelectedFiles.Items(indx).Tag
            Next
        End If
        '----------------------------------------
        Try
            ' Tag is 1 while the preview panel is open, so the preview state is saved for the next
            ' dialog; Load replays it. Any failure while saving is ignored.
            My.Settings.ShowFootPrint = IIf(btnDlgResize.Tag = 1, True, False)
            My.Settings.Save()
        Catch ex As Exception

        End Try
 
        '----------------------------------------
        Me.Close()
    End Sub

    Private Sub CmdSearchPart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearchPart.Click
        Dim FilesExists As Boolean
        ' The button stays disabled while the search runs and is enabled again on every exit path,
        ' including the empty-text one below.
        CmdSearchPart.Enabled = False
        ListboxSearchedstring.Visible = False
        If ListFolder.Items.Count > 0 Then
            ListFolder.Items.Clear()
        End If
        If Trim(TextPartFile.Text) = "" Then
            CmdSearchPart.Enabled = True
            MsgBox(resManager.GetString("PleaseEnterFileNameToSearch"), MsgBoxStyle.Information, "MDTools 960")
            TextPartFile.Focus()
            Exit Sub
        End If
        ' SearchFile returns False both when nothing matches and when it failed and already
        ' reported the error, so both cases show the no-match message.
        FilesExists = SearchFile(TextPartFile.Text)
        If FilesExists = False Then
            MsgBox(resManager.GetString("YourSearchDidNotMatchAnySolidworksPartOrAssemblyDocuments") & vbCr & resManager.GetString("TryDifferentKeywords"), MsgBoxStyle.Information, "MDTools 960")
            TextPartFile.Focus()
        Else
            ' Stores the search term in the history list only after a search that found files.
            Isrepeated()
        End If

        CmdSearchPart.Enabled = True
    End Sub

    Private Sub frmSelectPartFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAsciiCode As Short
        KeyAsciiCode = Asc(e.KeyChar)
        ' Because KeyPreview is on, the form sees every key first. The history list is shown only
        ' once it holds two or more terms, sized to fit them all, for example 3 entries of 13
        ' pixels give 39.
        If ListboxSearchedstring.Items.Count > 1 Then
            ListboxSearchedstring.Visible = True
            ListboxSearchedstring.Height = ListboxSearchedstring.ItemHeight * ListboxSearchedstring.Items.Count
        End If
        e.KeyChar = Chr(KeyAsciiCode)
        ' Enter in the search box starts a search. Marking the key handled here keeps the text
        ' box's own KeyPress from running the search a second time.
        If KeyAsciiCode = Keys.Enter And TextPartFile.Focused = True Then
            e.Handled = True
            CmdSearchPart.Focus()
            Call CmdSearchPart.PerformClick()
        End If
    End Sub

    Private Sub frmSelectPartFile_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        TreeView1.Focus()
        ' Loads the files of the root node directly, as though it had been clicked, so the file
        ' list matches the tree when the dialog first appears.
        Call TreeView1_NodeClick(TreeView1, New System.Windows.Forms.TreeNodeMouseClickEventArgs(TreeView1.Nodes(0), System.Windows.Forms.MouseButtons.None, 0, 0, 0))
        TreeView1.SelectedNode = LastSelectedNode
    End Sub

    Private Sub frmSelectPartFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FileSearchPath As String
        Dim FileName As String
        ' Tab header size is scaled for the screen DPI through ChangeValAccToDPI.
        Me.SSTab1.ItemSize = New Size(ChangeValAccToDPI(Me.SSTab1.ItemSize.Width), ChangeValAccToDPI(Me.SSTab1.ItemSize.Height))

        FileSearchPath = LibraryPath & "\*.sldprt"
        Me.txtPartFileDirectory.Text = LibraryPath
        ' Dir keeps one running enumeration: the call with a pattern starts it, each call without
        ' arguments returns the next match, and an empty string ends it. Each loop must finish
        ' before another pattern starts.
        FileName = Dir(FileSearchPath)
        Do While FileName <> ""
            lstFiles.Items.Add(FileName)
            FileName = Dir()
        Loop
        ' Assembly files are listed after part files, so parts always come first in the list.
        FileSearchPath = LibraryPath & "\*.sldasm"
        FileName = Dir(FileSearchPath)
        Do While FileName <> ""
            lstFiles.Items.Add(FileName)
            FileName = Dir()
        Loop
        'Populate the Tree View for all the part files in the Directory
        '-------------------------------------------------------------
        PopulateTreeView()
        ' The tree root stands for LibraryPath itself, so it is selected and expanded first.
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        TreeView1.SelectedNode.Expand()
        'Populate the Selected partFile List for a Component
        PopulateSelectedFilesForComponent()
        '-------------------------------------------------------------
        Try
            If My.Settings.ShowFootPrint = True Then
                ' Replays the saved preview state by toggling the panel open, which also sets the
                ' button Tag to 1.
                btnDlgResize.PerformClick()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmSelectPartFile_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Drops the shared manager when this dialog closes; see the field note.
        resManager = Nothing
        ' Hands focus back to the owning form, so oFrm must be set before the dialog closes.
        Me.oFrm.Focus()

    End Sub

    Private Sub ListboxSearchedstring_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListboxSearchedstring.SelectedIndexChanged
        ' Picking a past term copies it into the search box and hides the history list again.
        TextPartFile.Text = ListboxSearchedstring.Text
        ListboxSearchedstring.Visible = False
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.DoubleClick
        If lstFiles.SelectedItem IsNot Nothing Then
            ' Double-clicking a file adds it just as the >> button does.
            cmdAddinSelectedList.PerformClick()
        End If
    End Sub

    Private Sub lstFiles_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFiles.SelectedIndexChanged
        Dim FullFilePath As String
        ' Skips the event raised when the selection is cleared, where Text is empty.
        If lstFiles.Text.Trim <> String.Empty Then
            txtSelectedPart.Text = lstFiles.Text
            ' Full path is the tree prefix, the node path and the file name, for example "C:\Lib"
            ' & "\" & "Models\Sub" & "\" & "a.sldprt"; with an empty prefix the node path is the
            ' whole folder.
            FullFilePath = NodeFolderPath(TreeView1.SelectedNode) & "\" & lstFiles.Text
            grpPreView.Text = resManager.GetString("Preview") & " : " & lstFiles.Text
            ShowPreviewWinAPI(FullFilePath, Me.PictureBox1)
        End If
    End Sub

    Private Sub TextPartFile_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextPartFile.GotFocus
        ' While the search box has focus Enter triggers Search instead of OK. LostFocus restores
        ' OK.
        Me.AcceptButton = CmdSearchPart
    End Sub

    Private Sub TextPartFile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextPartFile.KeyPress
        Dim KeyAsciiCode As Short = Asc(eventArgs.KeyChar)

        If ListboxSearchedstring.Items.Count > 1 Then
            ListboxSearchedstring.Visible = True
            ListboxSearchedstring.Height = (ListboxSearchedstring.ItemHeight + 2) * ListboxSearchedstring.Items.Count
        End If
        eventArgs.KeyChar = Chr(KeyAsciiCode)
        ' A null character is swallowed and never reaches the box.
        If KeyAsciiCode = 0 Then
            eventArgs.Handled = True
            Exit Sub
        ElseIf KeyAsciiCode = Keys.Enter Then
            eventArgs.Handled = True
            CmdSearchPart.Focus()
            Call CmdSearchPart.PerformClick()
            Exit Sub
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Keyboard navigation in the tree reaches the file list through this path; mouse clicks
        ' also arrive through NodeClick.
        GetFilesOfSelectedTreeNodeFolder(e.Node)
    End Sub

    Private Sub TreeView1_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        GetFilesOfSelectedTreeNodeFolder(eventArgs.Node)
    End Sub
    Private Sub PopulateTreeView()
        Dim intI As Integer
        Dim ParentFolder As String
        Dim Rootnode As TreeNode

        ' Splits the library path at its last separator after turning forward slashes into
        ' backslashes. For "C:\Lib\Models" the last "\" is at position 7, so the root node is
        ' "Models" and TreeViewLibraryPath is "C:\Lib".
        TreeViewLibraryPath = LibraryPath
        TreeViewLibraryPath = Replace(TreeViewLibraryPath, "/", "\")
        intI = InStrRev(TreeViewLibraryPath, "\")
        ' Set the parent as top most folder
        '------------------------------------
        If intI <> 0 Then
            ParentFolder = Microsoft.VisualBasic.Right(TreeViewLibraryPath, Len(TreeViewLibraryPath) - intI)
            If Trim(ParentFolder) <> "" Then
                TreeViewLibraryPath = Microsoft.VisualBasic.Left(TreeViewLibraryPath, intI - 1)
            Else
                ParentFolder = Microsoft.VisualBasic.Left(TreeViewLibraryPath, intI - 1)
                TreeViewLibraryPath = ""
            End If
        Else
            ' With no separator the whole path becomes the root node and no prefix is kept.
            ParentFolder = TreeViewLibraryPath
            TreeViewLibraryPath = ""
        End If
        '-----------------------------------------
        Rootnode = TreeView1.Nodes.Add(ParentFolder)
        Rootnode.EnsureVisible()
        Rootnode.Expand()
        TreeView1.HideSelection = False
        ' Folder names in the tree are not renamable, although the designer enabled label editing.
        TreeView1.LabelEdit = False
        'Add the Sub Folders to the root node
        'Recursively go through and add all the sub folders to tree view
        AddSubFolders(Rootnode, LibraryPath, False)

    End Sub
    ''' <summary>
    ''' Builds the tree depth-first and keeps only folders that lead to models. RemoveFolder is
    ''' shared ByRef with the caller. A folder without subfolders is removed when it holds no part
    ''' or assembly file. A folder with subfolders is kept when a subfolder was kept or when it
    ''' holds models itself. Example: folder A with only an empty subfolder B
    ''' and no models of its own: B is removed, the flag stays True, and A is removed too.
    ''' </summary>
    Private Sub AddSubFolders(ByRef Node As TreeNode, ByRef ParentFolder As String, ByRef RemoveFolder As Boolean)
        Dim ChildNode As TreeNode
        Dim LibFolder As System.IO.DirectoryInfo
        Dim ChildFolder As String
        For Each FolderName As String In My.Computer.FileSystem.GetDirectories(ParentFolder)
            LibFolder = My.Computer.FileSystem.GetDirectoryInfo(FolderName)
            If LibFolder.Exists Then
                ' Node Name and Text are both the bare folder name, so node FullPath mirrors the
                ' folder path below the root.
                ChildNode = Node.Nodes.Add(LibFolder.Name)
                ChildNode.Name = LibFolder.Name
                ChildFolder = My.Computer.FileSystem.CombinePath(ParentFolder, LibFolder.Name)
                RemoveFolder = False
                If My.Computer.FileSystem.GetDirectories(ChildFolder).Count > 0 Then
                    AddSubFolders(ChildNode, ChildFolder, RemoveFolder)
                Else
                    'Check if directory has parts files, if not remove the corresponding folder from the tree view
                    'Recursively go through each folder and check if it contains a parts file
                    '-----------------------------------------------------------------
                    If CheckIfPartFilesExist(ChildFolder) = False Then
                        RemoveFolder = True
                    End If
                    '-----------------------------------------------------------------
                End If
                If RemoveFolder = True Then
                    Node.Nodes.Remove(ChildNode)
                End If

            End If
        Next
        ' This runs after the loop, so it reports back to the caller's flag for the folder just
        ' scanned, not for its children.
        If CheckIfPartFilesExist(ParentFolder) = True Or Node.Nodes.Count > 0 Then
            RemoveFolder = False
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds lstFiles for one folder, parts first then assemblies. An error is shown and the
    ''' list keeps whatever was added before it.
    ''' </summary>
    Private Sub PopulateFileList(ByRef Path As String)
        Dim FileSearchPath As String
        Dim FileName As String
        Try
            lstFiles.Items.Clear()
            FileSearchPath = Path & "\*"
            FileName = Dir(FileSearchPath)
            Do While FileName <> ""
                If FileName.EndsWith(".sldprt", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(FileName)
                FileName = Dir()
            Loop
            FileSearchPath = Path & "\*"
            FileName = Dir(FileSearchPath)
            Do While FileName <> ""
                If FileName.EndsWith(".sldasm", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(FileName)
                FileName = Dir()
            Loop
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "MDTools 960")
        End Try


    End Sub
    Private Function SearchFile(ByRef FileName As String) As Boolean
        Dim RecordFile() As IO.FileInfo
        Dim intI As Integer
        Dim MyLibraryDirInfo As System.IO.DirectoryInfo
        Dim MyFile() As System.IO.FileInfo
        Dim MyLibFile As System.IO.FileInfo
        Dim MyList As ListViewItem

        Try
            MyLibraryDirInfo = New System.IO.DirectoryInfo(LibraryPath)
            ' The pattern places the typed text anywhere in the name, for example "valve" gives
            ' "*valve*.sld*", and it searches every subfolder of LibraryPath. Names are matched in
            ' lower case, as GetFiles' own pattern is case-sensitive under Mono; a typed "[" or "#"
            ' is bracketed, so that Like matches it as itself, as GetFiles' pattern did.
            Dim Pattern As String = ("*" & FileName.Replace("[", "[[]").Replace("#", "[#]") & "*.sld*").ToLower
            MyFile = MyLibraryDirInfo.GetFiles("*", IO.SearchOption.AllDirectories).Where(Function(f) f.Name.ToLower Like Pattern).ToArray()
            intI = 0
            For Each MyLibFile In MyFile
                ' The wildcard also matches other extensions that start with .sld, so only part
                ' and assembly files are kept, compared in lower case.
                If MyLibFile.Extension.ToLower = ".SLDPRT".ToLower Or MyLibFile.Extension.ToLower = ".SLDASM".ToLower Then
                    ' A file carrying Hidden, whatever its other attributes, is skipped.
                    If (MyLibFile.Attributes And System.IO.FileAttributes.Hidden) = 0 Then
                        ' The array grows by one per kept file and stays Nothing when none passed,
                        ' which the check below relies on.
                        ReDim Preserve RecordFile(intI)
                        RecordFile(intI) = MyLibFile
                        intI = intI + 1
                    End If

                End If
            Next
            If RecordFile Is Nothing Then
                SearchFile = False
                Exit Function
            End If
            For Each MyLibFile In RecordFile
                MyList = New ListViewItem
                MyList.Text = MyLibFile.Name
                ' Column two holds the full path; cmdAddinSelectedList and the preview read it
                ' back from SubItems(1).
                MyList.SubItems.Add(MyLibFile.FullName)
                ListFolder.Items.Add(MyList)
            Next
            ListFolder.LabelEdit = False
            SearchFile = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools 960")
        End Try
    End Function

    ''' <summary>
    ''' Adds the current search text to the history list unless an exactly equal entry, compared
    ''' case-sensitively, is already there.
    ''' </summary>
    Private Function Isrepeated() As Boolean
        Dim i As Short

        For i = 0 To ListboxSearchedstring.Items.Count - 1
            If ListboxSearchedstring.Items(i).ToString = TextPartFile.Text Then
                Isrepeated = True
                Exit Function
            End If
        Next i
        ListboxSearchedstring.Items.Add(TextPartFile.Text)
    End Function
    ''' <summary>
    ''' Returns True as soon as one part file is found. Assemblies are looked up only when no part
    ''' exists. Each loop stops at the first file with that extension, in any letter case.
    ''' </summary>
    Private Function CheckIfPartFilesExist(ByVal Path As String) As Boolean
        Dim LibFolder As String
        Dim PartFile As String
        CheckIfPartFilesExist = False
        LibFolder = Path & "\*"
        PartFile = Dir$(LibFolder)
        Do While PartFile <> ""
            CheckIfPartFilesExist = PartFile.EndsWith(".sldprt", StringComparison.OrdinalIgnoreCase)
            If CheckIfPartFilesExist Then Exit Do
            PartFile = Dir$()
        Loop
        If CheckIfPartFilesExist = False Then
            LibFolder = Path & "\*"
            PartFile = Dir$(LibFolder)
            Do While PartFile <> ""
                CheckIfPartFilesExist = PartFile.EndsWith(".sldasm", StringComparison.OrdinalIgnoreCase)
                If CheckIfPartFilesExist Then Exit Do
                PartFile = Dir$()
            Loop
        End If
    End Function

    Private Sub SSTab1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        TextPartFile.Focus()
    End Sub

    Private Sub SSTab1_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SSTab1.TabIndexChanged
        TextPartFile.Focus()
    End Sub

    ''' <summary>
    ''' The folder a tree node stands for: the tree prefix plus the node path, matching the split
    ''' made in PopulateTreeView, or the node path alone when the prefix is empty (the root label is
    ''' then the whole library path).
    ''' </summary>
    Private Function NodeFolderPath(ByVal Node As TreeNode) As String
        Return IIf(TreeViewLibraryPath <> "", TreeViewLibraryPath & "\", "") & Node.FullPath
    End Function

    ''' <summary>
    ''' Runs for both the AfterSelect and NodeMouseClick events, so one mouse click on a new node
    ''' can pass through twice.
    ''' </summary>
    Private Sub GetFilesOfSelectedTreeNodeFolder(ByVal Node As TreeNode)
        'Also Populate the Files that exists in that folder
        '--------------------------------------------------
        PopulateFileList(NodeFolderPath(Node))
        '--------------------------------------------------
        If Not LastSelectedNode Is Nothing Then
            ' Moving to a different folder forgets the remembered file. Returning to the same node
            ' reselects it, because PopulateFileList has just cleared the list; the reselection
            ' also refreshes the preview.
            If Not LastSelectedNode Is Node Then
                txtSelectedPart.Text = ""
            ElseIf lstFiles.Items.Count > 0 Then
                lstFiles.SelectedItem = txtSelectedPart.Text
            End If
        End If
        LastSelectedNode = Node
        TreeView1.SelectedNode = Node
    End Sub

    Private Sub cmdAddinSelectedList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddinSelectedList.Click
        Dim FileName As String
        Dim FileChunks() As String
        UpdateRequired = True
        FileName = ""
        If SSTab1.SelectedIndex = 0 Then
            ' Folders tab: the path comes from the selected node and the file highlighted in
            ' lstFiles. With no file highlighted FileName stays empty and nothing is added.
            Globals.strSelectedFile = NodeFolderPath(Me.TreeView1.SelectedNode) & "\" & Me.lstFiles.Text
            FileName = Me.lstFiles.Text
        ElseIf ListFolder.Items.Count > 0 Then
            If ListFolder.FocusedItem IsNot Nothing Then
                Globals.strSelectedFile = ListFolder.FocusedItem.SubItems(1).Text
                ' Search tab: the name is the last path segment, so "C:\Lib\Sub\a.sldprt" gives
                ' "a.sldprt".
                FileChunks = Globals.strSelectedFile.Split("\"c, "/"c)
                FileName = FileChunks(FileChunks.Length - 1)
            End If

        End If

        LstCompSelectedFiles.SelectedIndices.Clear()
        'Cannot add more than 1 cad model for unmerged orifices
        If SelectedCavityType = CInt(Globals.CavityTypeOrifice.UnMergedOrifice).ToString And LstCompSelectedFiles.Items.Count > 0 Then
            MsgBox(resManager.GetString("YouCanntAddMoreThan1CadModelForUnmergedOrifice"))
            Exit Sub
        End If
        ' No check for duplicates, so the same file can be added more than once.
        If FileName <> "" Then
            Me.LstCompSelectedFiles.Items.Add(FileName)
            ' The full path rides in the Tag, which cmdOK writes to PartFilePath.
            Me.LstCompSelectedFiles.Items(Me.LstCompSelectedFiles.Items.Count - 1).Tag = Globals.strSelectedFile
            'Make the newly added item selected
            Me.LstCompSelectedFiles.SelectedIndices.Add(Me.LstCompSelectedFiles.Items.Count - 1)
            ' Selecting and focusing the new last item makes Delete and the arrows act on it.
            LstCompSelectedFiles.FocusedItem = Me.LstCompSelectedFiles.Items(Me.LstCompSelectedFiles.Items.Count - 1)
        End If
    End Sub
    Private Sub PopulateSelectedFilesForComponent()
        Dim lvItem As ListViewItem
        Dim oRow As DataRow
        If IsMultipleSelection = False Then
            For Each oRow In dtSelectedFiles.Rows
                ' PartFile is read by column name but the path by position 2, so the table's third
                ' column must hold the path.
                lvItem = LstCompSelectedFiles.Items.Add(oRow.Item("PartFile"))
                lvItem.Tag = oRow(2).ToString
            Next
        End If
        'Run the Button States
        '-------------------------------------------------------
        Call UpdateCmdButtonsState()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim iIndex As Integer
        Dim SelectIndex As Integer
        If LstCompSelectedFiles.FocusedItem Is Nothing Then Exit Sub ' a list filled at load has no focused item yet
        UpdateRequired = True
        ' Delete works on the focused item, which add and the move buttons always set.
        iIndex = LstCompSelectedFiles.FocusedItem.Index
        'remove the focused item from the selected files list

        LstCompSelectedFiles.Items.Item(iIndex).Remove()
        SelectIndex = 0
        If LstCompSelectedFiles.Items.Count > 0 Then
            ' Selection stays at the same index, or moves to the new last item when the last one
            ' was removed. For 3 items, deleting index 2 leaves 2 items and selects index 1;
            ' deleting index 0 selects the former index 1.
            If iIndex = LstCompSelectedFiles.Items.Count Then
                SelectIndex = iIndex - 1
            Else
                SelectIndex = iIndex
            End If
            Me.LstCompSelectedFiles.SelectedIndices.Clear()
            Me.LstCompSelectedFiles.FocusedItem = LstCompSelectedFiles.Items(SelectIndex)
            Me.LstCompSelectedFiles.SelectedIndices.Add(SelectIndex)
        End If
        'Run the Button states
        Call UpdateCmdButtonsState()
    End Sub

    ''' <summary>
    ''' Enabled only when the selected item is not the first, which UpdateCmdButtonsState enforces.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Dim oItemPrev As New ListViewItem()
        Dim oItemCur As New ListViewItem()
        Dim intIndxSel As Integer
        Dim intIndxUp As Integer
        Dim bkupItem As New ListViewItem()
        UpdateRequired = True
        intIndxSel = LstCompSelectedFiles.SelectedIndices(0)
        intIndxUp = intIndxSel - 1
        oItemPrev = LstCompSelectedFiles.Items(intIndxUp)
        oItemCur = LstCompSelectedFiles.Items(intIndxSel)
        ' A ListViewItem can sit in only one slot, so both slots are first filled with placeholder
        ' items. Assigning oItemPrev straight into its new slot while it still occupies the old
        ' one would throw.
        LstCompSelectedFiles.Items(intIndxSel) = bkupItem
        LstCompSelectedFiles.Items(intIndxUp) = New ListViewItem
        LstCompSelectedFiles.Items(intIndxSel) = oItemPrev
        LstCompSelectedFiles.Items(intIndxUp) = oItemCur
        Me.LstCompSelectedFiles.FocusedItem = oItemCur
        Me.LstCompSelectedFiles.SelectedIndices.Clear()
        Me.LstCompSelectedFiles.SelectedIndices.Add(intIndxUp)

        'Update the state of UpArrow and DownArrow Command Buttons
        Call UpdateCmdButtonsState()
    End Sub

    ''' <summary>
    ''' Mirror of cmdUp: swaps the selected item with the one below it, using the same placeholder
    ''' step, and is enabled only when the item is not the last.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Dim oItemNext As New ListViewItem()
        Dim oItemCur As New ListViewItem()
        Dim intIndxSel As Integer
        Dim intIndxDn As Integer
        Dim bkupItem As New ListViewItem()
        UpdateRequired = True
        intIndxSel = LstCompSelectedFiles.SelectedIndices(0)
        intIndxDn = intIndxSel + 1
        oItemNext = LstCompSelectedFiles.Items(intIndxDn)
        oItemCur = LstCompSelectedFiles.Items(intIndxSel)
        LstCompSelectedFiles.Items(intIndxSel) = bkupItem
        LstCompSelectedFiles.Items(intIndxDn) = New ListViewItem
        LstCompSelectedFiles.Items(intIndxSel) = oItemNext
        LstCompSelectedFiles.Items(intIndxDn) = oItemCur
        Me.LstCompSelectedFiles.FocusedItem = oItemCur
        Me.LstCompSelectedFiles.SelectedIndices.Clear()
        Me.LstCompSelectedFiles.SelectedIndices.Add(intIndxDn)
        Call UpdateCmdButtonsState()

    End Sub

    Private Sub LstCompSelectedFiles_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstCompSelectedFiles.GotFocus
        ' Clearing the library file selection raises lstFiles' change event with empty text, which
        ' its handler ignores.
        lstFiles.ClearSelected()
    End Sub
    Private Sub LstCompSelectedFiles_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstCompSelectedFiles.MouseClick
        ' SelectedIndexChanged does not fire when an already selected item is clicked again, so
        ' the click reruns it to refresh buttons and preview.
        LstCompSelectedFiles_SelectedIndexChanged(LstCompSelectedFiles, Nothing)
    End Sub
    Private Sub LstCompSelectedFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstCompSelectedFiles.SelectedIndexChanged
        Dim FileFullPath As String
        'Run the Button States
        '-------------------------------------------------------
        Call UpdateCmdButtonsState()
        '-------------------------------------------------------
        Try
            If LstCompSelectedFiles.SelectedItems.Count > 0 Then
                ' The Tag holds the full path of the model to preview.
                FileFullPath = LstCompSelectedFiles.SelectedItems(0).Tag
                grpPreView.Text = resManager.GetString("Preview") & " : " & LstCompSelectedFiles.SelectedItems(0).Text
                ShowPreviewWinAPI(FileFullPath, Me.PictureBox1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With single selection at most one index is checked. The first item enables only Down, the
    ''' last only Up, a middle one both. With no selection only Delete is enabled. Example: 3 items
    ''' with index 2 selected enable Up and Delete.
    ''' </summary>
    Private Sub UpdateCmdButtonsState()
        Dim intItem As Integer
        'Enable the Down Arrow and Up Arrow Command Buttons if both the files are selected
        '------------------------------------------------------
        cmdDown.Enabled = False
        cmdUp.Enabled = False
        cmdDelete.Enabled = False

        If LstCompSelectedFiles.Items.Count > 0 Then
            cmdDelete.Enabled = True
            If LstCompSelectedFiles.Items.Count > 1 Then
                For Each intItem In LstCompSelectedFiles.SelectedIndices
                    If intItem = 0 Then
                        cmdDown.Enabled = True
                    ElseIf intItem = LstCompSelectedFiles.Items.Count - 1 Then
                        cmdUp.Enabled = True
                    Else
                        cmdDown.Enabled = True
                        cmdUp.Enabled = True
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub TextPartFile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextPartFile.LostFocus
        Me.AcceptButton = cmdOK
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnDlgResize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDlgResize.Click
        ' Tag 0 means the preview panel is hidden; the designer starts it at "0". Heights are
        ' scaled for DPI.
        If btnDlgResize.Tag = 0 Then
            Me.Height = ChangeValAccToDPI(730)
            Me.grpPreView.Visible = True
            btnDlgResize.Image = My.Resources.DialogUP
            btnDlgResize.Tag = 1
        Else
            Me.Height = ChangeValAccToDPI(470)
            Me.grpPreView.Visible = False
            btnDlgResize.Image = My.Resources.DialogDown
            btnDlgResize.Tag = 0

        End If
    End Sub

    ''' <summary>
    ''' Reads the file's configuration names through swApp, takes the preview bitmap of the first
    ''' one and converts the picture object into an Image for the box. Any failure is shown in a
    ''' message box.
    ''' </summary>
    Private Sub ShowPreview(ByVal strFileName As String, ByRef oPictureBox As PictureBox)
        Dim oImgPic As Image_PictureDispConverter
        Dim oImg As System.Drawing.Image
        Dim varPictureDisp As Object
        Dim varConfgs As Object
        Try
            varConfgs = swApp.GetConfigurationNames(strFileName)
            varPictureDisp = swApp.GetPreviewBitmap(strFileName, varConfgs(0))
            oImgPic = New Image_PictureDispConverter()
            oImg = oImgPic.GetImageFromIPictureDisp(varPictureDisp)
            If oPictureBox.BackgroundImage IsNot Nothing Then oPictureBox.BackgroundImage.Dispose() ' frees the previous preview
            oPictureBox.BackgroundImage = oImg
            oPictureBox.Refresh()
            oImgPic.Dispose()
            oImgPic = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Asks the Windows shell for the file's extra large thumbnail. The picture box's Zoom
    ''' background layout scales it to fit. Any failure, such as a missing file, is shown in a
    ''' message box.
    ''' </summary>
    Private Sub ShowPreviewWinAPI(ByVal strFileName As String, ByRef oPictureBox As PictureBox)
        Dim filew As ShellFile
        Dim oBmp As System.Drawing.Bitmap

        Try
            filew = ShellFile.FromFilePath(strFileName)
            oBmp = filew.Thumbnail.ExtraLargeBitmap
            oPictureBox.BackColor = Color.White
            If oPictureBox.BackgroundImage IsNot Nothing Then oPictureBox.BackgroundImage.Dispose() ' frees the previous preview
            oPictureBox.BackgroundImage = oBmp
            oPictureBox.Refresh()
            oBmp = Nothing
            filew.Dispose()
            filew = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Function ThumbnailCallback() As Boolean
        Return True
    End Function

    Private Sub ListFolder_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFolder.DoubleClick
        ' Double-clicking a search result adds it just as the >> button does.
        If ListFolder.SelectedItems.Count > 0 Then
            cmdAddinSelectedList.PerformClick()
        End If
    End Sub


    Private Sub ListFolder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFolder.SelectedIndexChanged
        Dim FullFilePath As String
        Try
            ' The event also fires when the selection is cleared. SelectedItems(0) then throws and
            ' the empty Catch leaves the preview as it was.
            FullFilePath = ListFolder.SelectedItems(0).SubItems(1).Text
            If FullFilePath <> String.Empty Then
                grpPreView.Text = resManager.GetString("Preview") & " : " & FullFilePath
                ShowPreviewWinAPI(FullFilePath, Me.PictureBox1)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Sets the shared manager used by every instance; call it before creating the form.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        ' Passes the value and this form to CavityData.ChangeDimValueAccordingToDPI and returns
        ' its result.
        ChangeValAccToDPI = CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function
End Class
