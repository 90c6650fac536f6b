''' <summary>
''' The CAD model pickers, opened as their callers open them: "Select CAD Model" of the Assembly interface
''' (frmSelectPartFile) and the old picker of its hidden buttons (frmSelectPartFileOld). A timer drives each
''' modal dialog while it is shown.
''' </summary>
Public Class PickerTests
    ''' <summary>Folder three levels below the library root; it holds only an assembly with an upper-case extension.</summary>
    Private Const Kits As String = "CADModels\Seals\Inch\Kits"

    ''' <summary>
    ''' Adds Seals\Inch\{Kits (SealKit.SLDASM), Spare (empty)} and Seals\Metric\{Kits (empty), Spare (a part)} to
    ''' the library copy, so whatever order folders come in, one of Inch and Metric has an empty folder last.
    ''' </summary>
    Private Shared Sub AddSeals(ByVal host As Host)
        ' An entry ending in a slash is a folder with no file, and GetDirectoryName then yields
        ' that folder itself; only entries without a trailing slash get a file with placeholder
        ' content written into it.
        For Each f As String In {"Inch/Kits/SealKit.SLDASM", "Inch/Spare/", "Metric/Kits/", "Metric/Spare/SealKitM.sldprt"}
            Dim file As String = Path.Combine(host.Folder, "CADModels", "Seals", f)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            If Not f.EndsWith("/") Then IO.File.WriteAllText(file, "<Part/>")
        Next
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, yielding each node before its children, so callers can search
    ''' nodes at any depth, not only the top level.
    ''' </summary>
    Private Shared Function Folders(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Folders(n.Nodes)))
    End Function

    ''' <summary>
    ''' Single fails the test when the tree lacks the folder or holds it twice; FullPath joins node
    ''' texts with the tree's path separator, which is why callers pass backslashed paths such as
    ''' Kits.
    ''' </summary>
    Private Shared Function Folder(ByVal form As Form, ByVal fullPath As String) As TreeNode
        Return Folders(Host.Find(Of TreeView)(form, "TreeView1").Nodes).Single(Function(n) n.FullPath = fullPath)
    End Function

    ''' <summary>What went wrong while a dialog was driven; thrown again once the dialog has closed.</summary>
    Private Shared DriveError As Exception

    ''' <summary>Runs drive on the dialog of type T once it is shown (the caller then opens it modally).</summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal drive As Action(Of T))
        ' Cleared on each call so an error from an earlier dialog is not thrown again after this
        ' one.
        DriveError = Nothing
        ' A Tick timer runs on the UI thread's message loop, so it keeps firing while ShowDialog
        ' blocks the caller inside its own modal loop; that is how drive reaches the dialog.
        Dim poll As New Timer With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  ' Only a visible form of type T counts; until the dialog shows,
                                  ' the tick returns and polls again 50 ms later.
                                  Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                  If dialog Is Nothing Then Exit Sub
                                  ' Disposed before drive runs so the timer stops and no later
                                  ' tick can drive the same dialog a second time, even if drive
                                  ' lets messages run.
                                  poll.Dispose()
                                  Try
                                      drive(dialog)
                                  Catch ex As Exception
                                      ' Kept rather than thrown, since an exception raised in a
                                      ' tick would go to the message loop instead of the test;
                                      ' callers throw it once the modal call returns.
                                      DriveError = ex
                                  Finally
                                      If dialog.Visible Then dialog.Close() ' a failed step must not leave the modal dialog open
                                  End Try
                              End Sub
        ' The first tick can only arrive once a message loop runs, which for these tests is inside
        ' the dialog's modal loop.
        poll.Start()
    End Sub

    ''' <summary>Selects the component's row of the Assembly interface, clicks "Select CAD Model" and lets drive work the picker.</summary>
    Friend Shared Sub SelectCADModel(ByVal form As frmAssemblyInterface, ByVal componentID As String, ByVal drive As Action(Of frmSelectPartFile))
        ' Clearing first leaves only the requested row selected, so the picker opens for that
        ' component and not for one selected earlier.
        Host.Find(Of DataGridView)(form, "datagridCompList").ClearSelection()
        Row(form, componentID).Selected = True
        ' Must come before the click, because PerformClick returns only after the modal picker has
        ' closed.
        WhenShown(drive)
        Host.Find(Of Button)(form, "cmdSelectPart").PerformClick()
        If DriveError IsNot Nothing Then Throw DriveError
    End Sub

    ''' <summary>Opens the old picker on the library as the Assembly interface does, lets drive work it and returns strSelectedFile.</summary>
    Private Shared Function OldPicker(ByVal library As String, ByVal drive As Action(Of frmSelectPartFileOld)) As String
        ' strSelectedFile is a shared field, so reflection reads and writes it with Nothing as the
        ' target; resetting it keeps a value left by an earlier test from being returned.
        Dim selected As Reflection.FieldInfo = GetType(CAssemble).Assembly.GetType("ElreZa.Globals").GetField("strSelectedFile")
        selected.SetValue(Nothing, "")
        WhenShown(drive)
        Using boxes As New MessageBoxes()
            ' Using disposes the picker after ShowDialog returns, since a form shown modally is
            ' not disposed when it closes.
            Using picker As New frmSelectPartFileOld(library)
                picker.ShowDialog()
            End Using
            ' Checked before the message boxes so a failing drive step is reported as itself
            ' rather than as an unexpected message.
            If DriveError IsNot Nothing Then Throw DriveError
            Assert.Equal("", boxes.All)
        End Using
        Return CStr(selected.GetValue(Nothing))
    End Function

    ''' <summary>A click on a folder of the old picker, which reads a folder's files on NodeMouseClick only.</summary>
    Private Shared Sub ClickFolder(ByVal dialog As frmSelectPartFileOld, ByVal fullPath As String)
        ' Setting SelectedNode alone does not raise NodeMouseClick, so the protected
        ' OnNodeMouseClick is invoked by reflection with a single left click on that node at point
        ' 0,0.
        Dim tree As TreeView = Host.Find(Of TreeView)(dialog, "TreeView1")
        tree.SelectedNode = Folder(dialog, fullPath)
        GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(tree, {New TreeNodeMouseClickEventArgs(tree.SelectedNode, MouseButtons.Left, 1, 0, 0)})
    End Sub

    Private Shared Sub PickFile(ByVal dialog As Form, ByVal fileName As String)
        ' The name must equal a listed item exactly, case included, to become the selection.
        Host.Find(Of ListBox)(dialog, "lstFiles").SelectedItem = fileName
    End Sub

    ''' <summary>Adds each file of the chosen folder to the selected list.</summary>
    Friend Shared Sub AddFiles(ByVal dialog As Form, ByVal ParamArray files As String())
        ' Each name is picked and then added before the next, so the files reach the selected list
        ' in the order given.
        For Each file As String In files
            PickFile(dialog, file)
            Host.Find(Of Button)(dialog, "cmdAddinSelectedList").PerformClick()
        Next
    End Sub

    ''' <summary>"ComponentID | PartFile | PartFilePath" of each row the part grid shows.</summary>
    Private Shared Function PartRows(ByVal form As Form) As String()
        ' String.Join turns each cell value into text, a Nothing cell giving an empty part; a grid
        ' without rows gives an empty array, which the cancel test expects.
        Return Host.Find(Of DataGridView)(form, "datagridPartList").Rows.Cast(Of DataGridViewRow)() _
            .Select(Function(r) String.Join(" | ", r.Cells(0).Value, r.Cells(1).Value, r.Cells(2).Value)).ToArray()
    End Function

    Friend Shared Function Row(ByVal form As Form, ByVal componentID As String) As DataGridViewRow
        ' Matches on the text of the first cell; Single fails the test if no row, or more than
        ' one, carries that ID.
        Return Host.Find(Of DataGridView)(form, "datagridCompList").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = componentID)
    End Function

    <Fact>
    Public Sub SelectCADModelHandsTheFileChosenInADeepFolderBackToTheRowAndMarksItForUpdate()
        Dim host As New Host()
        ' Added before the interface opens, so the picker's tree is built with the Seals folders
        ' in it.
        AddSeals(host)
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    ' The new picker takes the tree's selected node as the chosen folder, so
                    ' selecting it is enough here, unlike the old picker, which needs ClickFolder.
                    Host.Find(Of TreeView)(dialog, "TreeView1").SelectedNode = Folder(dialog, Kits)
                    AddFiles(dialog, "SealKit.SLDASM")
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            ' Any forward slash is turned into a backslash so the expected path matches the path
            ' the grid holds.
            Dim file As String = Path.Combine(host.Folder, "CADModels", "Seals", "Inch", "Kits", "SealKit.SLDASM").Replace("/", "\")
            Assert.Equal({"C1 | SealKit.SLDASM | " & file}, PartRows(form))
            ' Cell 3 is the flag the test name calls marked for update; it must read True once OK
            ' closes the picker.
            Assert.True(CBool(Row(form, "C1").Cells(3).Value))
            Assert.Equal("", boxes.All)
            form.Close()
        End Using
        host.WaitForForms(5)
    End Sub

    <Fact>
    Public Sub OldPickerReturnsTheFileChosenInADeepFolder()
        Dim host As New Host()
        AddSeals(host)
        ' Directory stays in the attributes passed, since SetAttributes replaces every attribute
        ' the folder has.
        IO.File.SetAttributes(Path.Combine(host.Folder, "CADModels", "Seals", "Inch"), FileAttributes.Directory Or FileAttributes.ReadOnly) ' a read-only folder on the way
        Dim rootFiles As String() = Nothing
        Dim file As String = OldPicker(Path.Combine(host.Folder, "CADModels"),
            Sub(dialog)
                ' Read as soon as the dialog shows, before any click, so rootFiles holds what
                ' lstFiles lists for the library root itself.
                rootFiles = Host.Find(Of ListBox)(dialog, "lstFiles").Items.Cast(Of String)().ToArray()
                ClickFolder(dialog, Kits)
                PickFile(dialog, "SealKit.SLDASM")
                Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
            End Sub)
        ' SolenoidValve.SLDASM has an upper-case extension, so the root list must include files
        ' saved that way.
        Assert.Contains("SolenoidValve.SLDASM", rootFiles)
        Assert.Equal(Path.Combine(host.Folder, "CADModels", "Seals", "Inch", "Kits", "SealKit.SLDASM").Replace("/", "\"), file)
    End Sub

    <Fact>
    Public Sub OldPickerReturnsTheFileOfALibraryPathEndingInASeparator()
        Dim host As New Host()
        Dim valves As String = Path.Combine(host.Folder, "CADModels", "Valves").Replace("/", "\")
        ' With a trailing separator, the old picker's nodes carry absolute paths, so the Valves
        ' folder is found by its full backslashed path rather than by a path starting at
        ' CADModels.
        Dim file As String = OldPicker(Path.Combine(host.Folder, "CADModels").Replace("/", "\") & "\",
            Sub(dialog)
                ClickFolder(dialog, valves)
                PickFile(dialog, "ReliefValve.sldprt")
                Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
            End Sub)
        ' Exactly one backslash must separate folder and file, so the separator ending the library
        ' path is not doubled.
        Assert.Equal(valves & "\ReliefValve.sldprt", file)
    End Sub

    <Fact>
    Public Sub TheTreeDropsFoldersWithoutModelsButKeepsTheirSiblingsWithModelsAndCancelChangesNothing()
        Dim host As New Host()
        AddSeals(host)
        Dim doc As ModelDoc2 = host.Open()
        Dim tree As String() = Nothing
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    ' Keeps only Seals and Documents paths and sorts them, so the check does not
                    ' depend on the order folders are listed; any Documents path must be absent,
                    ' as none is expected.
                    tree = Folders(Host.Find(Of TreeView)(dialog, "TreeView1").Nodes).Select(Function(n) n.FullPath).Where(Function(p) p.Contains("Seals") Or p.Contains("Documents")).OrderBy(Function(p) p).ToArray()
                    Host.Find(Of Button)(dialog, "cmdCancel").PerformClick()
                End Sub)
            ' Inch\Spare and Metric\Kits are empty and dropped, while Inch\Kits (an assembly) and
            ' Metric\Spare (a part) stay along with their parents.
            Assert.Equal({"CADModels\Seals", "CADModels\Seals\Inch", Kits, "CADModels\Seals\Metric", "CADModels\Seals\Metric\Spare"}, tree)
            ' Cancel must leave the part grid empty and C1's update flag False.
            Assert.Empty(PartRows(form))
            Assert.False(CBool(Row(form, "C1").Cells(3).Value))
            form.Close()
        End Using
        host.WaitForForms(5)
    End Sub

    <Fact>
    Public Sub AnUnmergedOrificeTakesOnlyOneCADModel()
        Dim host As New Host()
        ' Adds a Free1 parameter with value 1 right after P1's ComponentID parameter in the
        ' manifold's XML, before the document is opened.
        host.EditManifold(Sub(xml) xml.Descendants("Parameter").Single(Function(p) p.@name = "ComponentID" And p.@value = "P1").AddAfterSelf(<Parameter name="Free1" type="string" value="1"/>))
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "P1",
                Sub(dialog)
                    ' Two files are offered to a row that takes one; the checks below expect only
                    ' the first kept and exactly one message shown.
                    AddFiles(dialog, "OrificePlug.sldprt", "CheckValve.sldprt")
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            Assert.Equal("3", Row(form, "P1").Cells(5).Value.ToString())
            Assert.Equal({"OrificePlug.sldprt"}, PartRows(form).Select(Function(r) r.Split("|"c)(1).Trim()).ToArray())
            Assert.Single(boxes.Texts)
            form.Close()
        End Using
        host.WaitForForms(5)
    End Sub

    <Fact>
    Public Sub SearchFindsAFileWhateverTheCaseTypedAndAddsItUnderItsName()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Dim cartridges As String = Path.Combine(host.Folder, "CADModels", "Valves", "Cartridges")
        ' The new name holds a # as well as mixed case, so the search must match a name with a
        ' character other than letters and digits.
        File.Move(Path.Combine(cartridges, "SV10Tube.sldprt"), Path.Combine(cartridges, "SV#10Tube.sldprt"))
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    Host.Find(Of TabControl)(dialog, "SSTab1").SelectedIndex = 1
                    Host.Find(Of TextBox)(dialog, "TextPartFile").Text = "sv#10tube"
                    Host.Find(Of Button)(dialog, "CmdSearchPart").PerformClick()
                    ' Items(0) fails with an out-of-range error if the search found nothing.
                    Dim found As ListViewItem = Host.Find(Of ListView)(dialog, "ListFolder").Items(0)
                    found.Focused = True
                    found.Selected = True
                    Host.Find(Of Button)(dialog, "cmdAddinSelectedList").PerformClick()
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            ' The row carries the file's own name, SV#10Tube.sldprt, not the lower-case text
            ' typed.
            Assert.Equal({"C1 | SV#10Tube.sldprt | " & Path.Combine(cartridges, "SV#10Tube.sldprt")}, PartRows(form))
            Assert.Equal("", boxes.All)
            form.Close()
        End Using
        host.WaitForForms(5)
    End Sub

    <Fact>
    Public Sub OldPickerSearchFindsPartsWhateverTheCaseOfTheirNameOrExtension()
        Dim host As New Host()
        Dim file As String = OldPicker(Path.Combine(host.Folder, "CADModels"),
            Sub(dialog)
                Host.Find(Of TabControl)(dialog, "TabControl1").SelectedIndex = 1
                ' Typed in lower case and only the start of Coil12VDC, so the search must match
                ' part of the name whatever its case.
                Host.Find(Of TextBox)(dialog, "txtPartName").Text = "coil12"
                Host.Find(Of Button)(dialog, "BtnSearch").PerformClick()
                Host.Find(Of ListView)(dialog, "ListViewFilePath").Items(0).Selected = True
                Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
            End Sub)
        Assert.Equal(Path.Combine(host.Folder, "CADModels", "Coils", "Coil12VDC.sldprt"), file)
    End Sub

    <Fact>
    Public Sub SelectCADModelListsTheFilesOfALibraryPathEndingInASeparator()
        Dim host As New Host()
        Dim ini As String = Path.Combine(host.Folder, "ElreZa.ini")
        ' The ini's library path now ends in a forward slash, so the picker must still build file
        ' paths with a single separator.
        IO.File.WriteAllText(ini, IO.File.ReadAllText(ini).Replace("AssemblyLibraryPath=CADModels", "AssemblyLibraryPath=CADModels/"))
        Dim doc As ModelDoc2 = host.Open()
        Dim valves As String = Path.Combine(host.Folder, "CADModels", "Valves")
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    ' With a trailing separator, the Valves node carries the absolute backslashed
                    ' path of the folder.
                    Host.Find(Of TreeView)(dialog, "TreeView1").SelectedNode = Folder(dialog, valves.Replace("/", "\"))
                    AddFiles(dialog, "ReliefValve.sldprt")
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            Dim chosen As String() = PartRows(form).Single().Split("|"c).Select(Function(c) c.Trim()).ToArray()
            Assert.Equal("ReliefValve.sldprt", chosen(1))
            Assert.Equal(Path.Combine(valves, "ReliefValve.sldprt").Replace("/", "\"), chosen(2))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AModelsRowReopensWithItsFilesAndDeleteRemovesTheFocusedOne()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    ' Added in this order so Coil is the first item when the row reopens the
                    ' picker.
                    AddFiles(dialog, "Coil.sldprt", "CheckValve.sldprt")
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            SelectCADModel(form, "C1",
                Sub(dialog)
                    Dim list As ListView = Host.Find(Of ListView)(dialog, "LstCompSelectedFiles")
                    Host.Find(Of Button)(dialog, "cmdDelete").PerformClick() ' nothing focused yet: nothing to delete
                    ' Focusing the first item, Coil, makes it the one Delete removes, leaving
                    ' CheckValve as the row's only file.
                    list.FocusedItem = list.Items(0)
                    Host.Find(Of Button)(dialog, "cmdDelete").PerformClick()
                    Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
            Assert.Equal({"CheckValve.sldprt"}, PartRows(form).Select(Function(r) r.Split("|"c)(1).Trim()).ToArray())
            Assert.Equal("", boxes.All)
            form.Close()
        End Using
        host.WaitForForms(5)
    End Sub
End Class
