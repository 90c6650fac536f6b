Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Globalization


Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

#Region "Private data members"
    'Which contains all indormation about each cavity type and sizes and params
    ' Collection to hold the components that has been assembled succesfully        

#End Region

#Region "Windows Form "
#End Region

    ' swMateAlign = type of mate alignment
    Private Function ChangeMateforCylAxis(ByRef oMate As Mate2, ByRef AlignType As Integer, ByRef oEntity1 As SketchSegment, ByRef oEntity2 As Object) As Boolean
        Dim Err As Integer
        Dim bRetVal1, bRetVal2 As Boolean
        Dim oSelEntity As Entity

        ' An existing mate is selected alone and deleted first, so the new coincident mate
        ' replaces it instead of adding a second one.
        If Not oMate Is Nothing Then
            oMate.Select2(False, 0)
            oAssDoc.DeleteSelection(False)
        End If

        ' With Option Strict Off, the Object parameter is converted to Entity late-bound here.
        oSelEntity = oEntity2
        ' The first entity starts a new selection (append False) and the second is appended
        ' (True). AddMate3 mates the current selection, so this order is required.
        bRetVal1 = oEntity1.Select4(False, Nothing)
        bRetVal2 = oSelEntity.Select4(True, Nothing)
        ' The new mate is handed back through the ByRef oMate, so the caller's reference now
        ' points at the replacement.
        oMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, AlignType, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Err)
    End Function

    ' swMateAlign = type of mate alignment
    Private Function ChangeMate(ByRef oMate As Mate2, ByRef AlignType As Integer, ByRef oEntity1 As Object, ByRef oEntity2 As Object) As Boolean
        Dim lErr As Integer
        Dim oEnt1, oEnt2 As Entity

        ' Same delete-then-recreate sequence as ChangeMateforCylAxis, but both entities arrive as
        ' Object and are cast to Entity.
        If Not oMate Is Nothing Then
            oMate.Select2(False, 0)
            oAssDoc.DeleteSelection(False)
        End If
        ' A failed cast, selection or mate creation is shown in a message box instead of
        ' propagating to the caller.
        Try
            oEnt1 = oEntity1
            oEnt2 = oEntity2
            oEnt1.Select4(False, Nothing)
            oEnt2.Select4(True, Nothing)
            oMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, AlignType, False, 0, 0, 0, 0, 0, 0, 0, 0, False, lErr)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools 960")
        End Try

    End Function

    ' swMateAlign = type of mate alignment
    Private Function ChangeMateForFP(ByRef oMate As Mate2, ByRef AlignType As Integer, ByRef oEntity1 As SketchSegment, ByRef oEntity2 As Entity) As Boolean
        Dim lErr As Integer

        ' Typed SketchSegment and Entity parameters let Select4 be called without a cast.
        ' Otherwise this matches ChangeMate.
        If Not oMate Is Nothing Then
            oMate.Select2(False, 0)
            oAssDoc.DeleteSelection(False)
        End If
        Try
            oEntity1.Select4(False, Nothing)
            oEntity2.Select4(True, Nothing)
            oMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, AlignType, False, 0, 0, 0, 0, 0, 0, 0, 0, False, lErr)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools 960")
        End Try

    End Function

    ' Checks if a String to compare (StringToComapre) name is greater in position than  (StringComapreWith)
    ' Return True if the StringToComapre Name is greater than StringComapreWith else it will return false 
    ' PR: 1707
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim FirstPartOfComapreName As String
        Dim FirstPartOfStringToCompare As String
        Dim SecondPartOfComapreName As String
        Dim SecondPartOfStringToCompare As String

        ' Stays False when the two names sort equal, so this is a strict greater-than. Example
        ' trace: "A10" vs "A9" splits into ("A","10") and ("A","9"); the text parts match and 10 >
        ' 9 gives True, where a plain string compare would put "A10" first.
        IsGreaterInPosition = False
        ' Split the name into text part and number part
        ' Text Part and Number part are optional 
        ' the Name may contains only text part or number part or both of them
        SplitToTextAndNumberPart(StringToComapre, FirstPartOfStringToCompare, SecondPartOfStringToCompare)
        ' Each name is split independently. A name with a leading number puts that number in the
        ' first part, and a trailing number goes in the second part.
        SplitToTextAndNumberPart(StringComapreWith, FirstPartOfComapreName, SecondPartOfComapreName)

        'If Both Texts are Numeric
        ' For Example 1 , 11 ,3 
        If IsNumeric(FirstPartOfStringToCompare) And IsNumeric(FirstPartOfComapreName) Then
            'Compare the number values and return true if the  String is greater in value
            'For Example 1<11, "StringToComapre" is 1 and "StringComapreWith" 11 Return False
            'For Example 11>3, "StringToComapre" is 11 and "StringComapreWith" is 3 Return True
            'For Example 1=1, the remaining parts are compared
            If CDbl(FirstPartOfStringToCompare) > CDbl(FirstPartOfComapreName) Then
                ' Example: "12BB" vs "3C" splits into first parts 12 and 3; 12 > 3 gives True
                ' before the text suffixes are looked at.
                IsGreaterInPosition = True
            ElseIf CDbl(FirstPartOfStringToCompare) < CDbl(FirstPartOfComapreName) Then
                IsGreaterInPosition = False
            ElseIf CDbl(FirstPartOfStringToCompare) = CDbl(FirstPartOfComapreName) Then
                'Compare the remaining part and return true if the remaining part 
                '"StringToComapre" is greater in value
                If SecondPartOfStringToCompare.ToUpper(New CultureInfo(1)) > SecondPartOfComapreName.ToUpper(New CultureInfo(1)) Then
                    ' The suffixes are compared as uppercased text with the same CultureInfo on
                    ' both sides, so case does not affect the order.
                    IsGreaterInPosition = True
                Else
                    IsGreaterInPosition = False
                End If
            End If

            ' Neither of the Texts is Numeric
        ElseIf Not IsNumeric(FirstPartOfStringToCompare) And Not IsNumeric(FirstPartOfComapreName) Then
            'Compare the Text part 
            ' Compare the Text part and return true if the text  
            ' "StringToComapre" is greater in value 
            If FirstPartOfStringToCompare.ToUpper(New CultureInfo(1)) > FirstPartOfComapreName.ToUpper(New CultureInfo(1)) Then
                IsGreaterInPosition = True
            ElseIf FirstPartOfStringToCompare.ToUpper(New CultureInfo(1)) < FirstPartOfComapreName.ToUpper(New CultureInfo(1)) Then
                IsGreaterInPosition = False
            ElseIf FirstPartOfStringToCompare.ToUpper(New CultureInfo(1)) = FirstPartOfComapreName.ToUpper(New CultureInfo(1)) Then
                ' If the text part is the same Then compare between the numeric part
                If IsNumeric(SecondPartOfStringToCompare) And IsNumeric(SecondPartOfComapreName) Then
                    'Compare the number values and return true if the  String is greater in value
                    'For Example 1<11, "StringToComapre" is 1 and "StringComapreWith" 11 Return False
                    'For Example 11>3, "StringToComapre" is 11 and "StringComapreWith" is 3 Return True
                    'For Example 1=1, "StringToComapre" is 1 and "StringComapreWith" is 1 Return False
                    If Math.Abs(CDbl(SecondPartOfStringToCompare)) > Math.Abs(CDbl(SecondPartOfComapreName)) Then
                        ' Math.Abs makes the sign of the trailing number irrelevant to the order.
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    'Compare the number part as text and return true if the number part 
                    '"StringToComapre" is greater in value
                    If SecondPartOfStringToCompare.ToUpper(New CultureInfo(1)) > SecondPartOfComapreName.ToUpper(New CultureInfo(1)) Then
                        ' This branch is reached when at least one trailing part is not numeric,
                        ' for example empty. The trailing parts are then ordered as uppercased
                        ' text.
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If

            End If
            ' One of Them is Numeric     
        Else
            ' Compare the complete strings
            If StringToComapre.ToUpper(New CultureInfo(1)) > StringComapreWith.ToUpper(New CultureInfo(1)) Then
                ' One name starts with a number and the other does not, so the whole
                ' trimmed-uppercase names are compared as text.
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If

    End Function
    ' Function Split the String into Two Parts (a Text Part and a Number Part)
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim LenOfText As Long
        Dim i As Long

        ' Both outputs are reset first, so parts left from a previous call never leak into the
        ' result.
        FirstPart = ""

        SecondPart = ""
        ' Trimming happens before the length is taken, so surrounding spaces never become part of
        ' either piece.
        TextToSplit = Trim(TextToSplit)
        ' Calculate the length of the String
        LenOfText = Len(TextToSplit)
        'if teh String contains Only Numbers
        If IsCompleteStringNumeric(TextToSplit) Then
            ' Then assign the Number to the FirstPart Varible 
            FirstPart = TextToSplit
            ' If Not the Name Part may start with Numbers
            ' Such as 12BB123
        ElseIf IsNumeric(Strings.Left(TextToSplit, 1)) Then
            ' Call Function IsCompleteStringNumeric to Get the FirstPart and Second Part
            For i = 1 To LenOfText
                ' Every numeric prefix overwrites the previous one, so the longest wins. Example:
                ' "12BB123" yields FirstPart "12" and SecondPart "BB123".
                If IsCompleteStringNumeric(Strings.Left(TextToSplit, i)) Then
                    FirstPart = Strings.Left(TextToSplit, i)
                    SecondPart = Strings.Right(TextToSplit, LenOfText - i)
                End If
            Next
        ElseIf IsNumeric(Strings.Right(TextToSplit, 1)) Then
            For i = 1 To LenOfText
                ' Mirror of the prefix loop for names that end in a digit: the longest all-numeric
                ' suffix wins. Example: "BB123" yields FirstPart "BB" and SecondPart "123".
                If IsCompleteStringNumeric(Strings.Right(TextToSplit, i)) Then
                    SecondPart = Strings.Right(TextToSplit, i)
                    FirstPart = Strings.Left(TextToSplit, LenOfText - i)
                End If
            Next
        Else
            ' No leading or trailing digit, so the whole name is the text part and SecondPart
            ' stays empty.
            FirstPart = TextToSplit
        End If

    End Sub

    ' Check if the complete string is numeric (if all the characters are numbers )
    ' Return True if it is Numeric else it will return false
    Private Function IsCompleteStringNumeric(ByVal StrToCheck As String) As Boolean
        Dim LenOfString As Long
        Dim i As Long

        ' Starts True, so an empty string counts as numeric. SplitToTextAndNumberPart then returns
        ' an empty FirstPart for it.
        IsCompleteStringNumeric = True
        LenOfString = Len(StrToCheck)
        For i = 1 To LenOfString
            ' Each growing prefix must pass IsNumeric, so "1A" fails on its second prefix even
            ' though "1" alone passes.
            If Not IsNumeric(Strings.Left(StrToCheck, i)) Then
                IsCompleteStringNumeric = False

                Exit Function
            End If
        Next
    End Function

    ' Forget it and exit
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closing the form raises FormClosed, which does the restore and cleanup.
        Me.Close()
    End Sub

    Private Sub frmAssemblyInterface_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The outer Try reports any unexpected failure in a message box.
        Try
            'If Length (Mass) feature is updated at cancel button then dont change component mass properties to user spcified.
            'Reuse string variables for initial mass properties.
            If Not oManifoldComp Is Nothing Then
                oManifoldComp.MaterialPropertyValues = dManifoldMaterialProps
            End If

            ' Re-activating the assembly is in its own Try, so a failure here does not skip the
            ' reference clearing below.
            Try
                Call oApp.ActivateDoc(oAssDoc.GetTitle)
            Catch ex As Exception

            End Try

            ' Returns the foreground to the SolidWorks frame window through its handle. Any
            ' failure is ignored.
            Try
                ' set the focus back on cye after assembling is canceled
                Call CommonFunctions.SetForegroundWindow(oApp.IFrameObject.GetHWnd)
            Catch ex As Exception

            End Try

            ' Every object reference the form holds is released here.
            oUtility = Nothing

            oCavInfoList = Nothing

            oApp = Nothing

            swMathUtil = Nothing

            oAssDoc = Nothing

            oManifoldComp = Nothing

            oLayoutVariables = Nothing

            resManager = Nothing

            Me.Finalize()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools 960")
        End Try
    End Sub

    Private Sub frmAssemblyInterface_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Rows(0) throws when the component list is empty, so each of these steps is wrapped
        ' separately and skipped on failure.
        Try
            datagridCompList.Rows(0).Selected = True
        Catch ex As Exception

        End Try
        Try
            cmdSelectPart.Focus()
        Catch ex As Exception

        End Try
        Try
            ' The fifth part-grid column is hidden only when it exists.
            If datagridPartList.Columns.Count > 4 Then
                datagridPartList.Columns(4).Visible = False
            End If
        Catch ex As Exception

        End Try
        ' In automatic mode the parts come from the stored schematic, so they are assembled at once.
        If bPopulateCADModelDatafromHyDraw Then cmdAssemble.PerformClick()
    End Sub

    'Check for Enter key press on form and invoke Assemble button click event.
    Private Sub frmAssemblyInterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPress does not carry a key code, so this relies on the KeyDown handler, which fires first
        ' and stores the key and Shift state.
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            Me.cmdAssemble.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            ' Tab moves focus forward when Shift is not held and backward when it is.
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        End If
    End Sub
    Private Sub frmAssemblyInterface_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Stored for frmAssemblyInterface_KeyPress to read on the same keystroke.
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    Private Sub frmAssemblyInterface_MouseEnter(sender As Object, e As System.EventArgs) Handles MyBase.MouseEnter
        ' Hovering gives the form focus, so the key handlers above receive input.
        Me.Focus()
    End Sub
  
    Private Sub cmdSelectPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectPart.Click
        strSelectedFile = strValve

        Dim bMultipleSelection As Boolean
        Dim sSelectedCompID As String
        Dim frmSelectFile As frmSelectPartFile
        Dim AffectedRows() As DataRow
        Dim dtSelectedFiles As DataTable
        Dim NewRow As DataRow
        Dim Row As Integer
        Dim NewRowIndex As Integer
        Dim oNewRow As DataRow
        Dim ex2 As Exception
        Dim i As Integer
        Dim SelectedCavType As String

        ' The library path must be non-blank and must exist before the picker opens. Each failure
        ' shows a message and exits without changing anything.
        If Trim(strLibPath) = "" Then
            MsgBox(resManager.GetString("SelectPartFileFolderPath"), MsgBoxStyle.OkOnly, "MDTools 960")
            txtPartFileDirectory.Focus()
            Exit Sub
        End If


        If Not My.Computer.FileSystem.DirectoryExists(strLibPath) Then
            MsgBox(resManager.GetString("AssemblyLibraryFolderPathDoesNotExist"), MsgBoxStyle.OkOnly, Text)
            Exit Sub
        End If

        'Check how many items are selected from datagridview
        If datagridCompList.SelectedRows.Count = 0 Then Exit Sub
        bMultipleSelection = False
        sSelectedCompID = ""
        SelectedCavType = ""

        ' This table carries the current choices into frmSelectPartFile and brings the user's
        ' selection back.
        dtSelectedFiles = New DataTable("ComponentsPartsFiles")
        dtSelectedFiles.Columns.Add("ComponentID")
        dtSelectedFiles.Columns.Add("PartFile")
        dtSelectedFiles.Columns.Add("PartFilePath")
        ' With several components selected, the table goes to the picker empty and in
        ' multiple-selection mode, with no component ID.
        If datagridCompList.SelectedRows.Count > 1 Then
            'if more than one rows are selected then component id = ""
            ' Ask for MD50 option
            bMultipleSelection = True
        Else
            ' With one component selected, its ID and cavity type are read and its existing rows
            ' are copied in, so the picker shows the current choices.
            sSelectedCompID = datagridCompList.SelectedRows(0).Cells(0).Value.ToString
            SelectedCavType = datagridCompList.SelectedRows(0).Cells(5).Value.ToString
            Row = 0
            AffectedRows = ComponentDataTable.Select("ComponentID = '" & sSelectedCompID.Replace("'", "''") & "'")
            For Each NewRow In AffectedRows
                dtSelectedFiles.Rows.Add()
                dtSelectedFiles.Rows(Row).Item(0) = NewRow.Item(0).ToString
                dtSelectedFiles.Rows(Row).Item(1) = NewRow.Item(1).ToString
                dtSelectedFiles.Rows(Row).Item(2) = NewRow.Item(2).ToString
                Row = Row + 1
            Next
        End If
        frmSelectFile = New frmSelectPartFile()

        frmSelectFile.LibraryPath = strLibPath
        frmSelectFile.IsMultipleSelection = bMultipleSelection
        frmSelectFile.SelectedCompID = sSelectedCompID
        frmSelectFile.dtSelectedFiles = dtSelectedFiles
        frmSelectFile.oFrm = Me
        frmSelectFile.swApp = oApp
        frmSelectFile.oAssDoc = oAssDoc
        frmSelectFile.SelectedCavityType = SelectedCavType

        ' Cancel leaves ComponentDataTable and the grid untouched.
        If frmSelectFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            dtSelectedFiles = Nothing
            frmSelectFile.Dispose()
            Exit Sub
        End If
        'Get Selected Files from selection form and assign it to dtSelectedFiles table object
        dtSelectedFiles = frmSelectFile.dtSelectedFiles

        ' The loop runs bottom-up and acts only on rows that are both selected and visible; the
        ' same returned file set is applied to each such component.
        For i = datagridCompList.Rows.Count - 1 To 0 Step -1
            If datagridCompList.Rows(i).Selected And datagridCompList.Rows(i).Visible Then
                sSelectedCompID = Trim(datagridCompList.Rows(i).Cells(0).Value.ToString)
                'Open this part file and assemble it 
                'One selection dosen't mean one part only 
                'Get all the row index for the selcted part file
                AffectedRows = ComponentDataTable.Select("ComponentID = '" & sSelectedCompID.Replace("'", "''") & "'")
                For Each NewRow In AffectedRows
                    ComponentDataTable.Rows.Remove(NewRow)
                Next

                ' Rows.Add puts each new row at the end, so the current Count is the index of the
                ' next row. The replaced component's rows therefore move to the end of the table.
                NewRowIndex = ComponentDataTable.Rows.Count
                'Add Selected parts to data table
                For Each oNewRow In dtSelectedFiles.Rows
                    ComponentDataTable.Rows.Add()
                    ' Column 0 takes this grid row's ID, not the picker's column 0, so the rows
                    ' are tied to the component being processed.
                    ComponentDataTable.Rows(NewRowIndex).Item(0) = sSelectedCompID
                    ComponentDataTable.Rows(NewRowIndex).Item(1) = oNewRow.Item(1).ToString
                    ComponentDataTable.Rows(NewRowIndex).Item(2) = oNewRow.Item(2).ToString
                    ComponentDataTable.Rows(NewRowIndex).Item(3) = datagridCompList.Rows(i).Cells(4).Value.ToString
                    NewRowIndex = NewRowIndex + 1
                Next
                ' Set Arrow Image in Component List
                Try
                    ' Cell 3 acts as a once-only flag: the modified icon and tooltip are set only
                    ' when the picker reports UpdateRequired and the component is not already
                    ' flagged.
                    If datagridCompList.Rows(i).Cells(3).Value = False And frmSelectFile.UpdateRequired Then
                        datagridCompList.Rows(i).Cells(2).Value = My.Resources.OKmodified.ToBitmap
                        datagridCompList.Rows(i).Cells(2).ToolTipText = resManager.GetString("Updaterequired")

                        datagridCompList.Rows(i).Cells(3).Value = True
                    End If
                Catch ex2
                End Try
            End If
        Next


        ' Passing 0 lets UpdateButtonsState switch to the actual single selected part row, if
        ' there is one.
        Call UpdateButtonsState(0)
        frmSelectFile.Dispose()
        frmSelectFile = Nothing
    End Sub

    Private Sub UpdateButtonsState(ByVal rowIndex As Integer)
        ' Everything starts disabled and each button is re-enabled only when its move or delete is
        ' possible.
        cmdDown.Enabled = False
        cmdUp.Enabled = False
        cmdDelete.Enabled = False

        ' A caller passing 0 while a different single row is selected gets that row's index
        ' instead.
        If datagridPartList.SelectedRows.Count = 1 AndAlso datagridPartList.SelectedRows(0).Index <> rowIndex And rowIndex = 0 Then
            rowIndex = datagridPartList.SelectedRows(0).Index
        End If

        ' Delete needs at least one part row.
        If datagridPartList.Rows.Count > 0 Then
            cmdDelete.Enabled = True
            ' Up and Down need exactly one component selected with ChkShowAll off, and at least
            ' two part rows. Example with 3 rows: index 0 enables only Down, index 2 only Up, and
            ' index 1 both.
            If datagridCompList.SelectedRows.Count = 1 And ChkShowAll.Checked = False Then
                If datagridPartList.Rows.Count > 1 Then
                    If rowIndex = 0 Then
                        cmdDown.Enabled = True
                    ElseIf rowIndex = (datagridPartList.Rows.Count - 1) Then
                        cmdUp.Enabled = True
                    Else
                        cmdDown.Enabled = True
                        cmdUp.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub datagridPartList_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles datagridPartList.CellClick
        ' Header clicks report RowIndex -1 and are ignored.
        If e.RowIndex > -1 Then
            UpdateButtonsState(e.RowIndex)
        End If
    End Sub

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Dim selectedRowIndex As Integer
        Dim newRowData As DataRow
        Dim tempSelected As String = String.Empty
        Dim ex As Exception
        Dim detectedIndex As Integer
        Dim SelectedRows() As DataRow

        Try
            ' The component ID of the selection is read defensively. If it is missing, the status
            ' update below is skipped.
            tempSelected = datagridPartList.SelectedRows(0).Cells(0).Value.ToString()
        Catch ex
        End Try

        ' Moving up is done by moving the row above down one place, so the two rows swap.
        detectedIndex = datagridPartList.SelectedRows(0).Index - 1
        ' The table row is found by ComponentID and PartFile, and the first match is taken. The
        ' swap relies on that row being adjacent in ComponentDataTable to the selected one.
        SelectedRows = ComponentDataTable.Select("ComponentID = '" & datagridPartList.Rows(detectedIndex).Cells(0).Value.ToString.Replace("'", "''") & "' and PartFile = '" & datagridPartList.Rows(detectedIndex).Cells(1).Value.ToString.Replace("'", "''") & "'")
        ' A fresh row is built from the ItemArray before removal and inserted one index later.
        ' Example: [A:p1, A:p2] with p2 selected finds p1 at 0 and ends as [A:p2, A:p1].
        newRowData = ComponentDataTable.NewRow()
        newRowData.ItemArray = SelectedRows(0).ItemArray
        selectedRowIndex = ComponentDataTable.Rows.IndexOf(SelectedRows(0))
        ComponentDataTable.Rows.RemoveAt(selectedRowIndex)
        ComponentDataTable.Rows.InsertAt(newRowData, selectedRowIndex + 1)

        Try
            If Not tempSelected = String.Empty Then
                Dim selectRow As DataGridViewRow = GetCompListRowByID(tempSelected)
                Dim index As Integer = selectRow.Index
                If datagridCompList.Rows(index).Cells(3).Value = False Then
                    Dim SinglePartAssembled As Boolean
                    SinglePartAssembled = False
                    ' SinglePartAssembled becomes True only for a component already assembled with at
                    ' most one part file. In that case reordering does not mark it; otherwise it
                    ' is flagged as needing update.
                    If AssembledCompColl.Contains(tempSelected) Then
                        Dim comp As AssembledComponent = AssembledCompColl(tempSelected)
                        If Not comp.PartFiles Is Nothing Then
                            If comp.PartFiles.Count <= 1 Then
                                SinglePartAssembled = True
                            End If
                        End If
                    End If

                    If Not SinglePartAssembled Then
                        datagridCompList.Rows(index).Cells(2).Value = My.Resources.OKmodified.ToBitmap
                        datagridCompList.Rows(index).Cells(2).ToolTipText = resManager.GetString("Updaterequired")
                        datagridCompList.Rows(index).Cells(3).Value = True
                    End If
                End If
            End If
        Catch ex
        End Try

        ' detectedIndex is now where the moved row sits, so the selection follows it.
        datagridPartList.Rows(detectedIndex).Selected = True
        UpdateButtonsState(detectedIndex)        
    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Dim selectedRowIndex As Integer
        Dim detectedIndex As Integer
        Dim newRowData As DataRow
        Dim tempSelected As String = String.Empty
        Dim ex As Exception
        Dim SelectedRows() As DataRow

        Try
            tempSelected = datagridPartList.SelectedRows(0).Cells(0).Value.ToString()
        Catch ex
        End Try
        
        ' Moving down removes the selected row itself and inserts its copy one index later in the
        ' table.
        detectedIndex = datagridPartList.SelectedRows(0).Index
        SelectedRows = ComponentDataTable.Select("ComponentID = '" & datagridPartList.Rows(detectedIndex).Cells(0).Value.ToString.Replace("'", "''") & "' and PartFile = '" & datagridPartList.Rows(detectedIndex).Cells(1).Value.ToString.Replace("'", "''") & "'")
        ' The grid index the row moves to is computed before the table changes and is used
        ' afterwards to select it.
        selectedRowIndex = datagridPartList.SelectedRows(0).Index + 1
        newRowData = ComponentDataTable.NewRow()
        newRowData.ItemArray = SelectedRows(0).ItemArray
        detectedIndex = ComponentDataTable.Rows.IndexOf(SelectedRows(0))
        ComponentDataTable.Rows.RemoveAt(detectedIndex)
        ComponentDataTable.Rows.InsertAt(newRowData, detectedIndex + 1)

        Try
            If Not tempSelected = String.Empty Then
                Dim selectRow As DataGridViewRow = GetCompListRowByID(tempSelected)
                Dim index As Integer = selectRow.Index
                Try
                    If datagridCompList.Rows(index).Cells(3).Value = False Then
                        Dim SinglePartAssembled As Boolean
                        SinglePartAssembled = False
                        ' Uses the same assembled-with-at-most-one-part exemption as cmdUp_Click.
                        If AssembledCompColl.Contains(tempSelected) Then
                            Dim comp As AssembledComponent = AssembledCompColl(tempSelected)
                            If Not comp.PartFiles Is Nothing Then
                                If comp.PartFiles.Count <= 1 Then
                                    SinglePartAssembled = True
                                End If
                            End If
                        End If

                        If Not SinglePartAssembled Then
                            datagridCompList.Rows(index).Cells(2).Value = My.Resources.OKmodified.ToBitmap
                            datagridCompList.Rows(index).Cells(2).ToolTipText = resManager.GetString("Updaterequired")
                            datagridCompList.Rows(index).Cells(3).Value = True
                        End If
                    End If
                Catch ex
                End Try
            End If
        Catch ex
        End Try

        ' Selects the row at its new position and recomputes which buttons are enabled.
        datagridPartList.Rows(selectedRowIndex).Selected = True
        UpdateButtonsState(selectedRowIndex)        
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim detectedIndex As Integer
        Dim selectedRowIndex As Integer
        Dim tempSelected As String = String.Empty
        Dim ex As Exception
        Dim SelectedRows() As DataRow

        Try
            tempSelected = datagridPartList.SelectedRows(0).Cells(0).Value.ToString()
        Catch ex
        End Try
        selectedRowIndex = datagridPartList.SelectedRows(0).Index
        ' Only the first table row matching this component ID and part file is removed.
        SelectedRows = ComponentDataTable.Select("ComponentID = '" & datagridPartList.Rows(selectedRowIndex).Cells(0).Value.ToString.Replace("'", "''") & "' and PartFile = '" & datagridPartList.Rows(selectedRowIndex).Cells(1).Value.ToString.Replace("'", "''") & "'")
        detectedIndex = ComponentDataTable.Rows.IndexOf(SelectedRows(0))
        ComponentDataTable.Rows.RemoveAt(detectedIndex)
        ' After removing the last row, the selection steps back one. Example: with 3 rows,
        ' deleting index 2 leaves a count of 2, so index 1 is selected. Deleting index 0 selects
        ' nothing here.
        If selectedRowIndex > 0 Then
            If selectedRowIndex = datagridPartList.Rows.Count Then
                selectedRowIndex = selectedRowIndex - 1
            End If
            datagridPartList.Rows(selectedRowIndex).Selected = True
        End If

        Try
            If Not tempSelected = String.Empty Then
                Dim selectRow As DataGridViewRow = GetCompListRowByID(tempSelected)
                Dim index As Integer = selectRow.Index
                ' Unlike Up and Down, a delete always flags the component for update, with no
                ' check against AssembledCompColl.
                If datagridCompList.Rows(index).Cells(3).Value = False Then
                    datagridCompList.Rows(index).Cells(2).Value = My.Resources.OKmodified.ToBitmap
                    datagridCompList.Rows(index).Cells(2).ToolTipText = resManager.GetString("Updaterequired")
                    datagridCompList.Rows(index).Cells(3).Value = True
                End If
            End If
        Catch ex
        End Try

        UpdateButtonsState(selectedRowIndex)        
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        ' Assembly runs against oApp.ActiveDoc rather than oAssDoc, and the CAssemble instance is
        ' released right after AutoAssembleComp returns.
        Dim oAssemble As CAssemble = New CAssemble(oApp, oApp.ActiveDoc, "1000") : oAssemble.AutoAssembleComp() : oAssemble = Nothing

    End Sub

    Private Sub Button1_MouseEnter(sender As Object, e As System.EventArgs) Handles Button1.MouseEnter
        Button1.ForeColor = System.Drawing.SystemColors.ControlText
    End Sub

    Private Sub Button1_MouseLeave(sender As Object, e As System.EventArgs) Handles Button1.MouseLeave
        ' Control is the system colour for control surfaces, so the button text blends into a
        ' default button background until the pointer enters.
        Button1.ForeColor = System.Drawing.SystemColors.Control
    End Sub

  
End Class
