Imports VESTDatabaseutility960.DBUtility
Imports System.Data.SqlClient
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.Tools
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports VestLocalization
Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"
#End Region
    ''' <summary>
    ''' Rebuilds the part grid from the component grid's selection: it records the selected IDs,
    ''' clears the assembly selection, and then sets a row filter on ComponentDataTable that depends
    ''' on ChkShowAll and the cavity-type menu items.
    ''' </summary>
    Private Sub datagridCompList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles datagridCompList.SelectionChanged
        Dim oCompRow As DataGridViewRow
        Dim oPartRow As DataGridViewRow
        Dim CompIDString As String
        Dim Filtercr As String
        If Not LocalFormLoaded Then Exit Sub
        If SelectedComponents Is Nothing Then
            SelectedComponents = New Collection
        Else
            SelectedComponents.Clear()
        End If
        ' The assembly selection is cleared on every change, so no part stays selected in the
        ' model once the component rows change.
        oAssDoc.ClearSelection2(True)
        CompIDString = ""
        If Me.datagridCompList.SelectedRows.Count > 0 Then
            cmdSelectPart.Enabled = True
            For Each oCompRow In Me.datagridCompList.SelectedRows
                ' Rows hidden in the grid are skipped, so only visible selected components go into
                ' SelectedComponents and the ID list.
                If oCompRow.Visible = False Then
                    Continue For
                End If
                ' Each component ID is used as both the item and its key.
                SelectedComponents.Add(oCompRow.Cells(0).Value.ToString, oCompRow.Cells(0).Value.ToString)
                ' Builds a quoted list for the In filter, for example 'A', 'B', with a trailing
                ' comma and space that is cut off below.
                CompIDString = CompIDString & "'" & oCompRow.Cells(0).Value.ToString.Replace("'", "''") & "'" & ", "
                ' In show-all mode the part grid is not narrowed to the selection, so the matching
                ' part rows are selected in it instead.
                If ChkShowAll.Checked Then
                    For Each oPartRow In datagridPartList.Rows
                        If oCompRow.Cells(0).Value.ToString = oPartRow.Cells(0).Value.ToString Then
                            oPartRow.Selected = True
                        End If
                    Next
                End If
            Next
            If CompIDString <> "" Then
                ' Drops the final ", " so that "'A', 'B', " becomes "'A', 'B'"; this runs only
                ' when at least one visible row was added.
                CompIDString = CompIDString.Remove(CompIDString.Length - 2, 2)
            End If
            If ChkShowAll.Checked Then
                ' With every cavity type checked there is nothing to exclude, so the filter is
                ' cleared and all rows show.
                If AllTypesSelected() Then
                    ComponentDataTable.DefaultView.RowFilter = Nothing
                Else
                    ' Each unchecked menu item adds an exclusion for its number: XPort 1, Port 2,
                    ' FP 3, CV 4, BH 5, OP 7. For example, with only FP and CV checked the result
                    ' is "CavityType<>1 AND CavityType<>2 AND CavityType<>5 AND CavityType<>7".
                    Filtercr = ""
                    If Me.oMenuItemXPort.Checked = False Then
                        Filtercr = "CavityType<>1"
                    End If
                    If Me.oMenuItemPort.Checked = False Then
                        Filtercr = Filtercr & IIf(Filtercr = String.Empty, "", " AND ") & "CavityType<>2"
                    End If
                    If Me.oMenuItemFP.Checked = False Then
                        Filtercr = Filtercr & IIf(Filtercr = String.Empty, "", " AND ") & "CavityType<>3"
                    End If
                    If Me.oMenuItemCV.Checked = False Then
                        Filtercr = Filtercr & IIf(Filtercr = String.Empty, "", " AND ") & "CavityType<>4"
                    End If
                    If Me.oMenuItemBH.Checked = False Then
                        Filtercr = Filtercr & IIf(Filtercr = String.Empty, "", " AND ") & "CavityType<>5"
                    End If
                    If Me.oMenuItemOP.Checked = False Then
                        Filtercr = Filtercr & IIf(Filtercr = String.Empty, "", " AND ") & "CavityType<>7"
                    End If
                    ComponentDataTable.DefaultView.RowFilter = Filtercr
                End If
            Else
                ' Outside show-all mode only rows for the selected component IDs that have a
                ' non-empty PartFile are shown; with every selected row hidden, none is.
                ComponentDataTable.DefaultView.RowFilter = "ComponentID In (" & If(CompIDString = "", "''", CompIDString) & ") And PartFile<>''"
            End If

            datagridPartList.DataSource = ComponentDataTable.DefaultView
            Try
                ' Columns 2 to 4 are hidden after each rebind; the empty Catch ignores the error
                ' raised when the view has fewer columns.
                datagridPartList.Columns(2).Visible = False
                datagridPartList.Columns(3).Visible = False
                datagridPartList.Columns(4).Visible = False
            Catch ex As Exception

            End Try
        Else
            cmdSelectPart.Enabled = False
        End If
        UpdateButtonsState(0)
    End Sub

    Private Sub ChkShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowAll.CheckedChanged
        ' Column 0 holds the component ID, which only matters when parts of all components are
        ' listed together.
        datagridPartList.Columns(0).Visible = ChkShowAll.Checked
        Try
            ' Calls the selection handler directly so the filter is rebuilt for the new mode; the
            ' empty Catch swallows any error it raises.
            datagridCompList_SelectionChanged(datagridCompList, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Custom ordering for the status image column only: rows with a status come before rows
    ''' without one, "O" comes before "F", and rows with no status on either side are ordered by
    ''' component ID text. Other columns keep the grid's default comparison.
    ''' </summary>
    Private Sub datagridCompList_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles datagridCompList.SortCompare
        'This event may be used to implement comparison of clmStatus
        'column cell with cell of other column.
        'In our case, if clmStatus has null values, then for all null
        'values, dispplay sequence of remaining column will be 
        'maintained. 
        If e.Column.Index = clmStatus.Index Then
            If e.CellValue1 Is Nothing And e.CellValue2 Is Nothing Then
                ' A text comparison, so "A10" sorts before "A2".
                If datagridCompList.Rows(e.RowIndex1).Cells(clmCompID.Index).Value.ToString > _
                    datagridCompList.Rows(e.RowIndex2).Cells(clmCompID.Index).Value.ToString Then
                    e.SortResult = 1
                ElseIf datagridCompList.Rows(e.RowIndex1).Cells(clmCompID.Index).Value.ToString < _
                    datagridCompList.Rows(e.RowIndex2).Cells(clmCompID.Index).Value.ToString Then
                    e.SortResult = -1
                Else
                    e.SortResult = 0
                End If
            ElseIf e.CellValue1 Is Nothing And Not e.CellValue2 Is Nothing Then
                ' A row with no status sorts after one that has a status, whichever way the sort
                ' runs.
                e.SortResult = 1
            ElseIf Not e.CellValue1 Is Nothing And e.CellValue2 Is Nothing Then
                e.SortResult = -1
            ElseIf Not e.CellValue1 Is Nothing And Not e.CellValue2 Is Nothing Then
                ' The "update required" icon has no Tag of its own; it sorts with the OK rows.
                If e.CellValue1.Tag Is Nothing Then e.CellValue1.Tag = "O"
                If e.CellValue2.Tag Is Nothing Then e.CellValue2.Tag = "O"
                If e.CellValue1.Tag.ToString = e.CellValue2.Tag.ToString Then
                    e.SortResult = 0
                ElseIf e.CellValue1.Tag.ToString.ToLower = "O".ToLower And e.CellValue2.Tag.ToString.ToLower = "F".ToLower Then
                    e.SortResult = -1
                ElseIf (e.CellValue1.Tag.ToString.ToLower = "F".ToLower) And (e.CellValue2.Tag.ToString.ToLower = "O".ToLower) Then
                    e.SortResult = 1
                Else
                    ' For tag pairs other than O and F, Handled stays False and the grid falls
                    ' back to its default comparison.
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sorts the rows on the status column by datagridCompList_SortCompare, which Mono's grid never
    ''' raises. The order is worked out on a list first, as the handler looks rows up by index; a row
    ''' with no status stays after one with a status whichever way the sort runs.
    ''' </summary>
    Private Sub SortByStatus(ByVal direction As System.ComponentModel.ListSortDirection)
        Dim order As List(Of DataGridViewRow) = datagridCompList.Rows.Cast(Of DataGridViewRow)().ToList()
        order.Sort(Function(row1, row2)
                       Dim e As New DataGridViewSortCompareEventArgs(clmStatus, row1.Cells(clmStatus.Index).Value, row2.Cells(clmStatus.Index).Value, row1.Index, row2.Index)
                       datagridCompList_SortCompare(datagridCompList, e)
                       If direction = System.ComponentModel.ListSortDirection.Ascending Or (e.CellValue1 Is Nothing Xor e.CellValue2 Is Nothing) Then Return e.SortResult
                       Return -e.SortResult
                   End Function)
        datagridCompList.Sort(Comparer(Of DataGridViewRow).Create(Function(row1, row2) order.IndexOf(row1).CompareTo(order.IndexOf(row2))))
        clmStatus.HeaderCell.SortGlyphDirection = If(direction = System.ComponentModel.ListSortDirection.Ascending, SortOrder.Ascending, SortOrder.Descending)
    End Sub

    ''' <summary>A click on the Status header sorts by status, the other way from the last status sort.</summary>
    Private Sub datagridCompList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles datagridCompList.ColumnHeaderMouseClick
        If e.ColumnIndex = clmStatus.Index Then SortByStatus(If(clmStatus.HeaderCell.SortGlyphDirection = SortOrder.Ascending, System.ComponentModel.ListSortDirection.Descending, System.ComponentModel.ListSortDirection.Ascending))
    End Sub
    ''' <summary>
    ''' Stores the application, assembly and manifold component in the form's fields, which the
    ''' other handlers use later, so it must run before them. It then loads the cavity list and the
    ''' assembled components, and removes the components returned in InvalidCompColl.
    ''' </summary>
    Public Sub ResolveExistingMates(ByVal SWApp As SldWorks, ByVal oAssemblyDoc As ModelDoc2, ByVal oManComp As Component2)
        Dim oComponent As Component2

        oApp = SWApp
        oAssDoc = CType(oAssemblyDoc, AssemblyDoc)
        oManifoldComp = oManComp

        'Read Cavity List available in the manifold and insert it into
        'the collection along with the position, type, id and features. 

        oCavInfoList = New CavCollect
        GetCavList(oCavInfoList, oManifoldComp, False)

        'Check for components, that contains mates within themselves
        'or has dangling mates.
        AssembledCompColl = GetExistingAssembledComponents(oApp, oAssDoc, oManifoldComp, GUIDCavityColl, InvalidCompColl)
        Try
            ' If InvalidCompColl is Nothing, reading Count throws and the outer Catch ends the
            ' method without deleting anything.
            If InvalidCompColl.Count > 0 Then
                ' Starts from an empty selection so that the single EditDelete below removes only
                ' the invalid components.
                oAssDoc.ClearSelection2(True)
                For Each oComponent In InvalidCompColl
                    Try
                        ' Select(True) appends to the selection, so all invalid components are
                        ' collected before one delete. A component that fails to select is skipped
                        ' and stays in the assembly.
                        oComponent.Select(True)
                    Catch ex As Exception
                    End Try
                Next

                Try
                    oAssDoc.EditDelete()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks the user whether to place a manifold, lets them pick a file, and adds it as a
    ''' component. Returns True only when a component was added; a No answer or a cancelled dialog
    ''' returns False.
    ''' </summary>
    Private Function PlaceManifoldInAssembly(ByVal oAssDoc As AssemblyDoc) As Boolean
        Dim ret As Integer
        Dim PartFileName As String
        Dim BoxRes As Integer

        BoxRes = MsgBox(resManager.GetString("ThereIsNoManifoldInTheAssembly") & vbCrLf & resManager.GetString("DoYouWantToPlaceAManifoldInAssembly"), vbYesNo, "MDTools 960")
        If BoxRes = MsgBoxResult.Yes Then

            If OpenSldPrtDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                PartFileName = OpenSldPrtDialog.FileName

                ' The extension test ignores case, so .sldasm and .SLDASM both open as assemblies.
                If PartFileName.ToLower.EndsWith("SLDASM".ToLower) Then
                    ' The file is opened silently first so that it is already loaded when
                    ' AddComponent4 adds it.
                    oApp.OpenDocSilent(PartFileName, swDocumentTypes_e.swDocASSEMBLY, ret)
                Else
                    oApp.OpenDocSilent(PartFileName, swDocumentTypes_e.swDocPART, ret)
                End If

                oAssDoc.AddComponent4(OpenSldPrtDialog.FileName, "", -1, -1, -1)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    Private Sub lblCavityType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCavityType.Click
        Dim CustomMenu As ToolStripDropDownMenu
        Try
            ' A new drop-down is built on every click, but it reuses the same menu item objects,
            ' so their checked states carry over between openings.
            CustomMenu = New System.Windows.Forms.ToolStripDropDownMenu
            ' Once closed, the drop-down hands its items back and is disposed, so each click's menu
            ' releases its window handle.
            AddHandler CustomMenu.Closed, Sub(menu As Object, args As ToolStripDropDownClosedEventArgs)
                                              menu.BeginInvoke(New MethodInvoker(Sub()
                                                                                     menu.Items.Clear()
                                                                                     menu.Dispose()
                                                                                 End Sub))
                                          End Sub

            CustomMenu.Items.Add(oMenuItemAll)
            CustomMenu.Items.Add(oMenuItemFP)
            CustomMenu.Items.Add(oMenuItemCV)
            CustomMenu.Items.Add(oMenuItemPort)
            CustomMenu.Items.Add(oMenuItemXPort)
            CustomMenu.Items.Add(oMenuItemBH)
            CustomMenu.Items.Add(oMenuItemOP)

            ' Shown just under the bottom-left corner of Panel1.
            CustomMenu.Show(Panel1, -1, Panel1.Height() - 1)
            CustomMenu = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub oMenuItemAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles oMenuItemAll.Click
        If Not LocalFormLoaded Then Exit Sub
        ' Copies the All item's state to the six type items, so one click checks or clears them
        ' all.
        oMenuItemFP.Checked = oMenuItemAll.Checked
        oMenuItemCV.Checked = oMenuItemAll.Checked
        oMenuItemPort.Checked = oMenuItemAll.Checked
        oMenuItemXPort.Checked = oMenuItemAll.Checked
        oMenuItemBH.Checked = oMenuItemAll.Checked
        oMenuItemOP.Checked = oMenuItemAll.Checked
        UpdateItemsListAsPerTypesSelected()
    End Sub

    ''' <summary>
    ''' Handles Click for all six type items. All is re-checked only when every type is checked, and
    ''' the part list is then updated.
    ''' </summary>
    Private Sub oMenuItemType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles oMenuItemFP.Click, oMenuItemCV.Click, oMenuItemPort.Click, oMenuItemXPort.Click, oMenuItemBH.Click, oMenuItemOP.Click
        If Not LocalFormLoaded Then Exit Sub
        oMenuItemAll.Checked = AllTypesSelected()
        UpdateItemsListAsPerTypesSelected()
    End Sub

    ''' <summary>
    ''' With the default True it reports whether all six types are checked; passing False reports
    ''' whether all six are unchecked.
    ''' </summary>
    Private Function AllTypesSelected(Optional ByVal CheckForSelection As Boolean = True) As Boolean
        If (oMenuItemBH.Checked = CheckForSelection) And (oMenuItemCV.Checked = CheckForSelection) And (oMenuItemPort.Checked = CheckForSelection) _
                And (oMenuItemFP.Checked = CheckForSelection) And (oMenuItemXPort.Checked = CheckForSelection) _
                And (oMenuItemOP.Checked = CheckForSelection) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "Added For Zoom To Selections"
    ''' <summary>
    ''' Selects in the assembly the component instances of the clicked part rows, matching each
    ''' instance by ID and file name.
    ''' </summary>
    Private Sub datagridPartList_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles datagridPartList.CellMouseClick
        Dim CompFileName As String
        Dim oPartRow As DataGridViewRow
        Dim ComponenetID As String
        Dim PartFileName As String
        Dim oAssembledComponent As Globals.AssembledComponent

        ' The selection is cleared once, so the matches of every clicked row stay selected.
        oAssDoc.ClearSelection2(True)
        For Each oPartRow In datagridPartList.SelectedRows
            ComponenetID = oPartRow.Cells(0).Value.ToString
            PartFileName = oPartRow.Cells(1).Value.ToString
            If AssembledCompColl.Contains(ComponenetID) Then
                oAssembledComponent = CType(AssembledCompColl.Item(ComponenetID), Globals.AssembledComponent)
                For CompFileNameCount As Integer = 0 To oAssembledComponent.PartFiles.Count - 1
                    If Not oAssembledComponent.PartFiles(CompFileNameCount).CurComponent Is Nothing Then
                        ' Only the file name part of the instance's path is compared with the
                        ' PartFile cell, ignoring case.
                        CompFileName = My.Computer.FileSystem.GetFileInfo(oAssembledComponent.PartFiles(CompFileNameCount).CurComponent.GetPathName).Name
                        If CompFileName.ToLower = PartFileName.ToLower Then
                            ' Select(True) appends, so several instances of the same file all stay
                            ' selected.
                            oAssembledComponent.PartFiles(CompFileNameCount).CurComponent.Select(True)
                        End If

                    End If
                Next
            End If

        Next
    End Sub
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#End Region
End Class
