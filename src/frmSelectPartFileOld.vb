Option Strict Off
Option Explicit On
Imports System.IO
Imports Scripting

''' <summary>
''' Windows Forms dialog that returns one part or assembly path in strSelectedFile, chosen either
''' from a folder tree plus file list or from a name-prefix search under the library folder; oApp
''' must be set before the form is shown, because it is used to place the dialog on load and to
''' refocus the CAD window on close.
''' </summary>
Public Class frmSelectPartFileOld
    Inherits System.Windows.Forms.Form

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Long, ByVal wMsg As Long, ByVal wParam As Long, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lParam As String) As Long

    ''' <summary>
    ''' Set by the caller after construction; every use is inside a Try, so if it is missing or has
    ''' no active document, the dialog still opens and closes.
    ''' </summary>
    Friend oApp As SolidWorks.Interop.sldworks.SldWorks
    ' --- Local variables ---

    Private LibraryPath As String
    ''' <summary>
    ''' Caption shared by every message box this dialog shows.
    ''' </summary>
    Private Const DIALOGBOXCAPTION As String = "MDTools 960"

    Private nodeContainingPartFile As TreeNode

    ''' <summary>
    ''' The library folder passed in here is the root for the tree, for the first file list and for
    ''' the search.
    ''' </summary>
    Public Sub New(ByVal strLibraryPath As String)
        MyBase.New()

        '   This call is required by the Windows Form Designer.
        InitializeComponent()

        LibraryPath = strLibraryPath

    End Sub

    Private Sub frmSelectPartFileOld_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try


            ' Hands focus back to the CAD main frame through its window handle; any failure, such
            ' as oApp not being set, is ignored so that closing never raises an error.
            SetForegroundWindow(CInt(oApp.Frame.GetHwnd))
        Catch ex As Exception

        End Try

    End Sub


    Private Sub frmSelectPartFileOld_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try


            Dispose()

        Catch ex As Exception

        End Try


    End Sub
    Private Sub frmSelectPartFileOld_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim strFileName, strFilePath As String


        Try
            Dim ScrObj As Object

            ' GetVisibleBox returns an array whose element 1 sets the dialog's top edge; without
            ' an active document this throws, and the default CenterParent position is kept.
            ScrObj = oApp.ActiveDoc.ActiveView.GetVisibleBox
            Me.Left = 0
            Me.Top = ScrObj(1)
        Catch ex As Exception

        End Try

        ' Search stays disabled until the user types in txtPartName, which turns it back on.
        BtnSearch.Enabled = False

        ' The first file list shows the library root's own parts and then its assemblies, which
        ' matches the root node selected below; subfolders are not read here.
        strFilePath = LibraryPath & "\" & "*"
        strFileName = Dir(strFilePath, FileAttribute.Normal) ' Retrieve the first entry.

        Do While strFileName <> "" ' Start the loop.
            If strFileName.EndsWith(".sldprt", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(strFileName)

            strFileName = Dir()
        Loop


        strFilePath = LibraryPath & "\" & "*"
        strFileName = Dir(strFilePath, FileAttribute.Normal) ' Retrieve the first entry.

        Do While strFileName <> "" ' Start the loop.
            If strFileName.EndsWith(".sldasm", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(strFileName)

            strFileName = Dir()
        Loop

        ' Label 0 makes the call build the root node; Label 1 is used for the recursive calls.
        PopulateDirectoryStructureToTreeNode(, 0, LibraryPath)

        ' Selecting the root makes cmdOK build its path from the root node if the user never
        ' clicks a folder.
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        TreeView1.ExpandAll()
    End Sub
    Private Sub BtnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSearch.Click
        Try
            Dim intCount As Integer
            BtnSearch.Enabled = False
            ListViewFilePath.Items.Clear()
            If txtPartName.Text = "" Then
                MsgBox("Please enter file name to search.", MsgBoxStyle.Information, DIALOGBOXCAPTION)
                Exit Sub
            End If

            Dim objDsInfo As DirectoryInfo

            objDsInfo = New DirectoryInfo(LibraryPath)
            ' The pattern is the typed text plus "*", so this is a prefix match on file names
            ' across every subfolder; for example, "Core" finds "Core1.SLDPRT" but not
            ' "BigCore.SLDPRT". Names are matched in lower case, as under Mono GetFiles' own pattern is
            ' case-sensitive; a typed "[" or "#" is bracketed, so that Like matches it as itself.
            Dim arrFiles() As IO.FileInfo = objDsInfo.GetFiles("*", SearchOption.AllDirectories).Where(Function(f) f.Name.ToLower Like (txtPartName.Text.Replace("[", "[[]").Replace("#", "[#]") & "*").ToLower).ToArray()


            Dim strCrFilename As FileInfo
            'added For Retrieving SLDPRT and SLDASM(SKA)
            intCount = 0

            ' The array stays Nothing until the first match and grows by one slot each time
            ' through ReDim Preserve, so Nothing afterward means no part or assembly matched.
            Dim strAntwort() As FileInfo
            For Each strCrFilename In arrFiles
                If strCrFilename.Extension.ToUpper = ".SLDPRT" Or strCrFilename.Extension.ToUpper = ".SLDASM" Then
                    ReDim Preserve strAntwort(intCount)
                    strAntwort(intCount) = strCrFilename
                    intCount = intCount + 1
                End If
            Next
            If strAntwort Is Nothing Then
                MsgBox("No related SolidWorks Part or Assembly file found." & vbCr & "Please enter any other value, Or" & vbCr & _
                "Select any other folder path from previous step.", MsgBoxStyle.Information, DIALOGBOXCAPTION)
                BtnSearch.Enabled = False
            Else
                Dim lItm As System.Windows.Forms.ListViewItem
                For Each strCrFilename In strAntwort
                    lItm = New System.Windows.Forms.ListViewItem
                    lItm.Text = strCrFilename.Name
                    ' The full path goes into the second column, which cmdOK later reads as
                    ' SubItems(1).
                    lItm.SubItems.Add(strCrFilename.FullName)
                    ListViewFilePath.Items.Add(lItm)
                Next strCrFilename
            End If
            BtnSearch.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, DIALOGBOXCAPTION)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The folder a node stands for: the prefix kept in a root's Tag, a "\" and the node's FullPath,
    ''' or FullPath alone when the prefix is empty (the root label is then the whole library path).
    ''' </summary>
    Private Function NodeFolderPath(ByVal Prefix As String, ByVal Node As TreeNode) As String
        Return IIf(Prefix <> "", Prefix & "\", "") & Node.FullPath
    End Function

    Private Sub TreeView1_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        Dim oThisNode As System.Windows.Forms.TreeNode

        oThisNode = eventArgs.Node

        If (oThisNode.Parent Is Nothing) Then
            ' Root nodes keep the parent of the library folder in Tag, and FullPath starts with
            ' the root label, so for "C:\Lib\Molds" the root resolves to "C:\Lib" & "\" & "Molds".
            ' An empty Tag means the root label is the whole library path.
            PopulateFileList(NodeFolderPath(oThisNode.Tag, oThisNode))
        Else
            ' For a direct child "Core" of that root, Parent.Tag is "C:\Lib" and FullPath is
            ' "Molds\Core", which gives "C:\Lib\Molds\Core".
            PopulateFileList(NodeFolderPath(oThisNode.Parent.Tag, oThisNode))
        End If
        oThisNode = Nothing

    End Sub

    Private Sub txtPartName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPartName.TextChanged

        BtnSearch.Enabled = True

    End Sub


    ''' <summary>
    ''' The optional LibraryPath parameter hides the field of the same name; inside this method it
    ''' is the path prefix for the current level.
    ''' </summary>
    Private Sub PopulateDirectoryStructureToTreeNode(Optional ByRef oNode As TreeNode = Nothing, Optional ByVal Label As Short = 0, Optional ByVal LibraryPath As String = "")

        'populates the directory structure to the abstract tree control drdata1.treenode
        ' library path: The path of the library folder
        'current path: The path of the current directory

        'used for recursive calls

        Dim pos, lastPos As Integer
        Dim oNewNode As System.Windows.Forms.TreeNode
        Dim strLabel, tempLibPath As String
        If Label = 0 Then

            tempLibPath = LibraryPath

            tempLibPath = Replace(tempLibPath, "/", "\")
            lastPos = InStrRev(tempLibPath, "\")
            'Sometimes user writes library path as '\Yourwork\' hence none of the
            'label(s) can be identified by InStrRev. Now with this change you can directly
            'mention ur project directory as users work directory assuming that all ur project
            'label(s) are already created.

            If lastPos <> 0 Then

                ' For "C:\Lib\Molds" the label becomes "Molds" and the prefix becomes "C:\Lib";
                ' with a trailing slash, as in "\Lib\Molds\", the label is empty, so the else
                ' branch uses "\Lib\Molds" as the label and an empty prefix.
                strLabel = Microsoft.VisualBasic.Right(tempLibPath, Len(tempLibPath) - lastPos)

                If Trim(strLabel) <> "" Then
                    LibraryPath = Microsoft.VisualBasic.Left(tempLibPath, lastPos - 1)
                Else
                    strLabel = Microsoft.VisualBasic.Left(tempLibPath, lastPos - 1)
                    LibraryPath = ""
                End If

            Else
                strLabel = tempLibPath
                LibraryPath = ""
            End If

            ' The root's Tag keeps the prefix, so later path building joins Tag and FullPath.
            oNewNode = TreeView1.Nodes.Add(strLabel)

            oNewNode.Tag = LibraryPath
            PopulateDirectoryStructureToTreeNode(oNewNode, 1, LibraryPath)

        Else
            Dim fldr As Folder    ' Used in For Each Loop
            ' Nodes.Count is read once when the loop starts; a node that was just added has no
            ' children, so the body runs once with pos 0, and the Sorted tree orders the inserted
            ' nodes anyway.
            For pos = 0 To oNode.Nodes.Count
                If LibraryPath <> "" Then
                    tempLibPath = LibraryPath & "\" & oNode.Text & "\"
                Else
                    tempLibPath = oNode.Text & "\"
                End If
                ' This object (FSO) has methods that accept either an object or a string path as input and returns a result.
                Dim FSO As FileSystemObject = CreateObject("Scripting.FileSystemObject")

                ' With an empty prefix the folder path is the node text plus a trailing backslash,
                ' for example "\Lib\Molds\".
                fldr = FSO.GetFolder(tempLibPath)

                Dim fldrs As Folders = fldr.SubFolders

                For Each fldr In fldrs
                    ' Folders that carry Hidden or System are skipped along with their subtrees;
                    ' other flags such as ReadOnly or Archive do not matter.
                    If (fldr.Attributes And (FileAttribute.Hidden Or FileAttribute.System)) = 0 Then
                        oNewNode = oNode.Nodes.Add(pos, fldr.Name)
                        oNewNode.Tag = oNode.Tag
                        PopulateDirectoryStructureToTreeNode(oNewNode, 1, tempLibPath)
                    End If
                Next fldr
                fldr = Nothing : fldrs = Nothing : FSO = Nothing
            Next
        End If

        oNewNode = Nothing
    End Sub


    ''' <summary>
    ''' Clears the list and then lists parts before assemblies, the same order used on load; Dir
    ''' errors for a missing path are shown in a message box instead of being thrown.
    ''' </summary>
    Private Sub PopulateFileList(ByRef Path As String)
        'populates the list control with the files in a specific folder

        Try

            Dim strFileName, strFilePath As String

            lstFiles.Items.Clear()

            'clean the list

            strFilePath = Path & "\" & "*"

            'retrieve all the Part(Sldprt) files from the folder

            strFileName = Dir(strFilePath, FileAttribute.Normal) ' Retrieve the first entry.

            'load the files in the files list

            Do While strFileName <> "" ' Start the loop.
                If strFileName.EndsWith(".sldprt", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(strFileName)
                strFileName = Dir()
            Loop

            'Show Assembly(SKA)
            strFilePath = Path & "\" & "*"

            strFileName = Dir(strFilePath, FileAttribute.Normal) ' Retrieve the first entry.

            'load the files in the files list

            Do While strFileName <> "" ' Start the loop.
                If strFileName.EndsWith(".sldasm", StringComparison.OrdinalIgnoreCase) Then lstFiles.Items.Add(strFileName)
                strFileName = Dir()
            Loop

        Catch eX As Exception
            MsgBox(eX.Message, MsgBoxStyle.Information, DIALOGBOXCAPTION)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The designer already sets DialogResult Cancel on this button; strSelectedFile is left
    ''' unchanged.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        '   If user clicks Cancel, close. The
        '   Close button on the form has its
        '   DialogResult property set to System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the active tab decides where the path comes from; a selection on the other tab is
    ''' ignored.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Try


            If TabControl1.SelectedTab Is TabPageSelect Then
                Dim strFilename As String
                Dim selectedPath As TreeNode
                Dim tmpItem As Object

                selectedPath = TreeView1.SelectedNode
                tmpItem = lstFiles.SelectedItem

                If tmpItem Is Nothing Then
                    MsgBox("Please select a file.", MsgBoxStyle.Information, DIALOGBOXCAPTION)
                    Exit Sub
                End If

                strFilename = DirectCast(tmpItem, String)

                If (selectedPath.Parent Is Nothing) Then
                    ' The path is rebuilt the same way as in the node click handler, so the file
                    ' name is added to the folder path whose files are showing in lstFiles.
                    strSelectedFile = NodeFolderPath(selectedPath.Tag, selectedPath) & "\" & strFilename
                Else
                    strSelectedFile = NodeFolderPath(selectedPath.Parent.Tag, selectedPath) & "\" & strFilename
                End If
                Me.Close()
                Exit Sub
            End If


            If TabControl1.SelectedTab Is TabPageSearch Then
                If ListViewFilePath.SelectedItems.Count = 0 Then
                    MsgBox("Please select a file.", MsgBoxStyle.Information, DIALOGBOXCAPTION)
                    Exit Sub

                Else
                    Dim SelectedItem As System.Windows.Forms.ListView.SelectedListViewItemCollection = Me.ListViewFilePath.SelectedItems
                    ' Takes the full path column of the single selected row, since MultiSelect is
                    ' off.
                    strSelectedFile = SelectedItem(0).SubItems(1).Text
                    Me.Close()
                End If

            End If

        Catch eX As Exception
            MsgBox(eX.Message, MsgBoxStyle.Information, DIALOGBOXCAPTION)
            Exit Sub
        End Try

    End Sub


    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

    End Sub
End Class
