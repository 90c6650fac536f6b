#Region " Imports "

Imports VESTDataBaseUtility960.BaseDBUtility
Imports VESTReadCavityData960.ReadCavityData
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swdocumentmgr


#End Region

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    'Store Input Information


#Region " Assembly Interface "

    ''' <summary>
    ''' Validates the chosen models for every visible grid row, then places them in three passes:
    ''' validation, orifice placement, and other component placement. All of this runs inside one
    ''' undo recording with graphics updates suspended. Afterwards it saves view settings and either
    ''' closes or refreshes the dialog.
    ''' </summary>
    Private Sub cmdAssemble_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAssemble.Click

        Dim sMsg As String
        Dim bInvalidCADModel As Boolean = False
        Dim myRes As MsgBoxResult
        Dim aModelArray() As String = Nothing
        Dim aCompFiles() As String = Nothing
        ' CADModelsTypeList is emptied and replaced at the start of every click, so nothing
        ' collected in an earlier run is seen by this one.
        If Not CADModelsTypeList Is Nothing Then
            Try
                CADModelsTypeList.Clear()
            Catch ex As Exception

            End Try
            CADModelsTypeList = Nothing
        End If
        'Initialize 
        CADModelsTypeList = New SortedList(Of String, AssembleFileType)

        'Check whether Manifold Block is intrested in Assembly Interface
        If oManifoldComp Is Nothing Then
            ' Nothing is placed without a manifold, and this exit comes before graphics are
            ' suspended or undo recording starts, so there is nothing to restore.
            MsgBox(resManager.GetString("FirstPlaceTheManifoldBlockAndThenTryToAssemble"), MsgBoxStyle.Information, "MDTools 960")
            Exit Sub
        End If

        'Suspend graphic update
        System.Windows.Forms.Application.DoEvents()
        ' From here on, every exit path must re-enable graphics and finish the undo recording, as
        ' the early returns below do; otherwise the view stays frozen and the undo step stays
        ' open.
        oAssDoc.ActiveView.EnableGraphicsUpdate = False
        oAssDoc.Extension.StartRecordingUndoObject()

        'Delete non referenced CAD Models
        Try
            If InvalidCompColl.Count > 0 Then
                Dim sMessage As String = resManager.GetString("SomeUnreferencedCadModelsFoundInTheAssembly") & vbCrLf & resManager.GetString("DeleteAll")
                ' Yes deletes, Cancel aborts the whole run, and No falls through and keeps the
                ' unreferenced parts.
                myRes = MsgBox(sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, _
                "MDTools 960")

                ' Aborting still rebuilds, closes the undo recording and redraws, so the view is
                ' left in a usable state.
                If myRes = MsgBoxResult.Cancel Then
                    oAssDoc.ClearSelection2(True)
                    oAssDoc.EditRebuild()
                    oAssDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AssemblyInterface"))

                    'Resume graphic update
                    oAssDoc.ActiveView.EnableGraphicsUpdate = True
                    oAssDoc.GraphicsRedraw2()
                    Exit Sub
                ElseIf myRes = MsgBoxResult.Yes Then
                    oAssDoc.ClearSelection2(True)
                    Dim comp As Component2
                    ' Select(True) appends to the selection, so all components are gathered and
                    ' then removed by a single EditDelete; a component that fails to select is
                    ' just left out.
                    For Each comp In InvalidCompColl
                        Try
                            comp.Select(True)
                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        oAssDoc.EditDelete()
                    Catch ex As Exception

                    End Try

                End If
            End If
        Catch ex As Exception

        End Try

        'Validate Component ID
        Dim CheckedCADModelColl As Collection
        Dim sCADName As String
        Dim blnMessage As Boolean
        Dim oCAVinfo As CavityInfo
        Dim aCompDRarray() As DataRow

        ' Header of the invalid-model report; each failing model later adds one line holding the
        ' component ID, passed through AddColumnSeparator, followed by the column 1 text.
        sMsg = vbCrLf & resManager.GetString("ComponentID").Trim & vbTab & vbTab & resManager.GetString("CADModel") & vbCrLf
        sMsg &= "------------------------------------------------" & vbCrLf
        Dim sMessage1 As String = ""
        ' Collects every model name checked in the first pass, so the models can be closed again
        ' if the user declines to continue.
        CheckedCADModelColl = New Collection

        'Validate CAD Model
        Try
            For Each gridRow As DataGridViewRow In datagridCompList.Rows

                'Get the Component ID of the Grid Rows
                If gridRow.Visible = False Then Continue For
                ' Cell 0 holds the component ID used to find both the cavity info and the table
                ' rows; cell 5 holds the orifice cavity type passed to the model helpers.
                Dim sGridCompId As String = gridRow.Cells(0).Value.ToString
                ' The first pass uses the WithOutDelete variant of the update check, while the
                ' placement passes use UpdateRequiredForCompoentID.
                If UpdateRequiredForCompoentIDWithOutDelete(sGridCompId) = True Then

                    'Get the CAVINFO
                    oCAVinfo = oCavInfoList(sGridCompId)

                    'Get the DataRow
                    aCompDRarray = ComponentDataTable.Select("ComponentID = '" & sGridCompId.Replace("'", "''") & "'")

                    'Get the DataRow
                    If Not aCompDRarray Is Nothing Then
                        If aCompDRarray.Length > 0 Then
                            Dim iCount As Short = aCompDRarray.Count
                            Dim iLoopCount1 As Short
                            For iLoopCount1 = 0 To iCount - 1
                                Dim aCurrentRow As DataRow = aCompDRarray.ElementAt(iLoopCount1)

                                'Get the CAD Model Name
                                sCADName = aCurrentRow.Item(2).ToString
                                ' blnMessage is reset to False for every row and is only read
                                ' after the validation call, where it decides whether a
                                ' thread-data warning is added.
                                blnMessage = False

                                'Validate the CADModel Name with the Components
                                oAssDoc.ActiveView.EnableGraphicsUpdate = False
                                If ValidateOrificeCADModel(oApp, oAssDoc, gridRow.Cells(5).Value, sCADName, blnMessage, True) = False Then
                                    bInvalidCADModel = True
                                    sMsg &= AddColumnSeparator(oCAVinfo.CompID) & aCurrentRow.Item(1).ToString
                                    sMsg &= vbCrLf
                                End If

                                ' A CV cavity with orifice type 2 whose OrificeStartIndex is
                                ' outside 1 to 12 is listed as missing thread information,
                                ' provided blnMessage came back True.
                                If oCAVinfo.CavityTypeForOrifice <> "" Then
                                    If oCAVinfo.CavityType = "CV" And oCAVinfo.CavityTypeForOrifice = CavityTypeOrifice.TwoPortOrifice And ((oCAVinfo.OrificeStartIndex <= 0) Or (oCAVinfo.OrificeStartIndex >= 13)) Then
                                        If blnMessage = True Then
                                            sMessage1 &= oCAVinfo.CompID & vbCrLf
                                        End If
                                    End If
                                End If
                                'Add the CAD Models to a Collection
                                CheckedCADModelColl.Add(sCADName)
                            Next
                        End If
                        oCAVinfo = Nothing
                        aModelArray = Nothing
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure ends the check early: it is reported as an invalid model, so continuing makes
            ' the passes below revalidate each model.
            bInvalidCADModel = True
            sMsg &= ex.Message & vbCrLf
        End Try
        ' bNotAssembled records that the user chose to continue despite warnings; the later passes
        ' then revalidate each model and skip the ones that fail.
        Dim bNotAssembled As Boolean = False
        Dim bTap As Boolean = False
        If sMessage1.Trim <> "" Then
            bTap = True
        End If
        If bInvalidCADModel Or bTap = True Then
            Dim sMessage As String = ""
            ' The assembly is brought to the front before the warning is shown, and oAssDoc is
            ' reassigned to the document that ActivateDoc2 returns.
            oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, 1)
            If bInvalidCADModel Then
                sMessage = resManager.GetString("InvalidCadModel") & " " & resManager.GetString("IsSelectedForTheCavity") & vbCrLf
                sMessage &= sMsg & vbCrLf & vbCrLf
            End If
            If bTap = True Then
                ' When both problems exist, the thread warning is appended to the invalid-model
                ' report instead of replacing it.
                If bInvalidCADModel Then
                    sMessage &= resManager.GetString("ThreadInformationDoesNotExistsForFoloowingCavities") & vbCrLf
                    sMessage &= sMessage1 & vbCrLf & vbCrLf
                Else
                    sMessage = resManager.GetString("ThreadInformationDoesNotExistsForFoloowingCavities") & vbCrLf
                    sMessage &= sMessage1 & vbCrLf & vbCrLf
                End If
            End If

            sMessage &= resManager.GetString("DoYouWantToContinue")

            myRes = MsgBox(sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
            "MDTools 960")

            ' Declining closes every model gathered in the first pass, then rebuilds, ends the
            ' undo recording and redraws before returning.
            If myRes = MsgBoxResult.Cancel Or myRes = MsgBoxResult.No Then
                Dim sCADModel As String

                'Close the oppend Orifice
                For Each sCADModel In CheckedCADModelColl
                    Try
                        oApp.CloseDoc(sCADModel)
                    Catch ex As Exception

                    End Try
                Next

                oAssDoc.ClearSelection2(True)
                oAssDoc.EditRebuild()
                oAssDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AssemblyInterface"))

                'Resume graphic update
                oAssDoc.ActiveView.EnableGraphicsUpdate = True
                oAssDoc.GraphicsRedraw2()
                Exit Sub
            Else
                bNotAssembled = True
            End If
        End If

        'Get the Matched Component IDs

        Dim bCADResult As Boolean
        Try
            ' Second pass, for orifice models. A model that IsCADModelOrifice accepts is placed
            ' with AssembleOrifice, except for CVExPortsWithOutOrifice rows, which are placed here
            ' only when bCADResult comes back True.
            For Each CompRow As DataGridViewRow In datagridCompList.Rows

                'Get the Component ID of the Grid Rows
                If CompRow.Visible = False Then Continue For
                Dim sGridCompId As String = CompRow.Cells(0).Value.ToString
                If UpdateRequiredForCompoentID(sGridCompId) = True Then

                    'Get the CAVINFO
                    oCAVinfo = oCavInfoList(sGridCompId)

                    'Get the DataRow
                    aCompDRarray = ComponentDataTable.Select("ComponentID = '" & sGridCompId.Replace("'", "''") & "'")

                    'Get the DataRow
                    If Not aCompDRarray Is Nothing Then
                        If aCompDRarray.Length > 0 Then
                            Dim iCount As Short = 0
                            For Each aCurrentrow As DataRow In aCompDRarray

                                'Get the CAD Model Name
                                bCADResult = False
                                ' After the user has continued past warnings, a model that fails
                                ' validation is closed and skipped, so it is never placed.
                                If bNotAssembled = True Then
                                    oAssDoc.ActiveView.EnableGraphicsUpdate = False
                                    If ValidateOrificeCADModel(oApp, oAssDoc, CompRow.Cells(5).Value, aCurrentrow(2).ToString, True, False) = False Then
                                        Try
                                            oApp.CloseDoc(aCurrentrow(2).ToString.Trim)
                                        Catch ex As Exception

                                        End Try

                                        Continue For
                                    End If
                                End If

                                ' Graphics updates are switched off again before each helper call,
                                ' so the view stays frozen throughout placement.
                                oAssDoc.ActiveView.EnableGraphicsUpdate = False
                                If IsCADModelOrifice(oApp, oAssDoc, aCurrentrow(2).ToString, bCADResult, True) = True Then
                                    If CompRow.Cells(5).Value.ToString = "" OrElse CompRow.Cells(5).Value <> Globals.CavityTypeOrifice.CVExPortsWithOutOrifice Then
                                        AssembleOrifice(oManifoldComp, oCAVinfo, aCurrentrow(2).ToString, "", "", bCADResult)
                                    Else
                                        If bCADResult = True Then
                                            AssembleOrifice(oManifoldComp, oCAVinfo, aCurrentrow(2).ToString, "", "", bCADResult)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        oCAVinfo = Nothing
                        aModelArray = Nothing
                    End If
                End If
            Next

        Catch ex As Exception
            ' An error ends the orifice pass for all remaining rows, but the component pass below
            ' still runs.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools 960")
        End Try

        Try
            ' Third pass, for non-orifice components. Per row, it gathers model files into
            ' aCompFiles and places them with one AssembleComponent call.
            For Each CompRow As DataGridViewRow In datagridCompList.Rows

                'Get the Component ID of the Grid Rows
                If CompRow.Visible = False Then Continue For
                Dim sGridCompId As String = CompRow.Cells(0).Value.ToString
                oAssDoc.ActiveView.EnableGraphicsUpdate = False

                ' This inner Try confines a failure to the current row, so the remaining rows are
                ' still processed.
                Try
                    If UpdateRequiredForCompoentID(sGridCompId) = True Then

                        Try
                            ' A grid row with no matching cavity info is skipped rather than
                            ' ending the pass.
                            oCAVinfo = oCavInfoList(sGridCompId)
                        Catch ex As Exception
                            Continue For
                        End Try

                        'Get the DataRow
                        aCompDRarray = ComponentDataTable.Select("ComponentID = '" & sGridCompId.Replace("'", "''") & "'")

                        'Get the DataRow
                        If Not aCompDRarray Is Nothing Then
                            If aCompDRarray.Length > 0 Then
                                Dim iCount As Short = 0
                                Dim aCurrentrow As DataRow
                                For Each aCurrentrow In aCompDRarray

                                    bCADResult = False
                                    If IsCADModelOrifice(oApp, oAssDoc, aCurrentrow(2).ToString, bCADResult, True) = True Then
                                        ' Orifice models are not placed by this pass: rows with no
                                        ' orifice type close the model, CVExPortsWithOutOrifice
                                        ' rows collect it only when bCADResult is False, and every
                                        ' other type closes it.
                                        If CompRow.Cells(5).Value.ToString = "" Then
                                            Try
                                                oApp.CloseDoc(aCurrentrow(2).ToString.Trim)
                                            Catch ex As Exception

                                            End Try
                                            Continue For

                                        ElseIf CompRow.Cells(5).Value = Globals.CavityTypeOrifice.CVExPortsWithOutOrifice Then
                                            If bNotAssembled = True Then
                                                If ValidateOrificeCADModel(oApp, oAssDoc, CompRow.Cells(5).Value, aCurrentrow(2).ToString, True, False) = False Then
                                                    Try
                                                        oApp.CloseDoc(aCurrentrow(2).ToString.Trim)
                                                    Catch ex As Exception

                                                    End Try
                                                    Continue For
                                                End If
                                            End If

                                            ' bCADResult True here means the model was already
                                            ' placed by AssembleOrifice in the second pass, so
                                            ' only the False case is collected.
                                            If bCADResult = False Then

                                                If aCompFiles Is Nothing Then
                                                    ' The array grows by one slot per model. For the
                                                    ' first model ReDim (0) gives length 1 and the model
                                                    ' goes to index 0; for the second, ReDim (1) gives
                                                    ' length 2 and index 1. iCount tracks the next slot
                                                    ' and starts at 0 for each row.
                                                    ReDim Preserve aCompFiles(0)
                                                Else
                                                    ReDim Preserve aCompFiles(aCompFiles.Length)
                                                End If

                                                aCompFiles(iCount) = aCurrentrow(2).ToString
                                                iCount += 1

                                            End If
                                        Else
                                            Try
                                                oApp.CloseDoc(aCurrentrow(2).ToString.Trim)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    ElseIf CompRow.Cells(5).Value.ToString = "" Then
                                        If aCompFiles Is Nothing Then
                                            ReDim Preserve aCompFiles(0)
                                        Else
                                            ReDim Preserve aCompFiles(aCompFiles.Length)
                                        End If
                                        aCompFiles(iCount) = aCurrentrow(2).ToString
                                        iCount += 1
                                    ElseIf CompRow.Cells(5).Value <> Globals.CavityTypeOrifice.UnMergedOrifice Then
                                        If aCompFiles Is Nothing Then
                                            ReDim Preserve aCompFiles(0)
                                        Else
                                            ReDim Preserve aCompFiles(aCompFiles.Length)
                                        End If
                                        aCompFiles(iCount) = aCurrentrow(2).ToString
                                        iCount += 1
                                    End If
                                Next

                                If Not aCompFiles Is Nothing Then
                                    If aCompFiles.Length > 0 Then
                                        ' All models collected for one cavity are placed together,
                                        ' against the same cavity info.
                                        AssembleComponent(oManifoldComp, oCAVinfo, aCompFiles)
                                    End If
                                End If
                            End If

                            Try
                                ' The assembly is reactivated after each row, so the next row's
                                ' helper calls work against the assembly window.
                                oApp.ActivateDoc(oAssDoc.GetTitle)
                            Catch ex As Exception

                            End Try

                            oCAVinfo = Nothing
                            ' Resetting aCompFiles keeps one cavity's models from being placed
                            ' again with the next row.
                            aCompFiles = Nothing
                        End If
                    End If
                Catch ex As Exception
                    ' A failed row's collected models are dropped, so the next row does not place them.
                    aCompFiles = Nothing
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools 960")
        End Try

        'Clear the selection
        oAssDoc.ClearSelection2(True)
        ' The rebuild and the single undo step named by the AssemblyInterface resource cover both
        ' the deletions and all placements of this run.
        oAssDoc.EditRebuild()
        oAssDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AssemblyInterface"))

        Try
            oApp.ActivateDoc(oAssDoc.GetTitle)
        Catch ex As Exception

        End Try
        'Resume graphic update
        oAssDoc.ActiveView.EnableGraphicsUpdate = True
        oAssDoc.GraphicsRedraw2()

        'Store the Current Setting in registry

        If LocalFormLoaded = True Then
            ' Save runs in Finally, so any settings assigned before a failure are still written.
            Try
                'Fill the Registry Setting
                My.Settings.ShowAll = ChkShowAll.Checked
                My.Settings.ShowXports = oMenuItemXPort.Checked
                My.Settings.ShowWorkPorts = oMenuItemPort.Checked
                My.Settings.ShowBoltHole = oMenuItemBH.Checked
                My.Settings.ShowCValve = oMenuItemCV.Checked
                My.Settings.ShowFootPrint = oMenuItemFP.Checked
                My.Settings.ShowCavTypeAll = oMenuItemAll.Checked
                My.Settings.ShowOrificePlug = oMenuItemOP.Checked
                My.Settings.AssyInterfaceDlgW = Me.Width
                My.Settings.AssyInterfaceDlgH = Me.Height
            Catch ex As Exception
            Finally
                My.Settings.Save()
            End Try
        End If
        ' When the dialog was opened to populate model data, it closes after one run. Otherwise
        ' ReInitializeData refreshes the grid, Cancel becomes Close, and Assemble becomes Update
        ' once assembled components exist.
        If bPopulateCADModelDatafromHyDraw = True Then
            Me.Close()
        Else
            'Reinitialize the data

            ReInitializeData()
            cmdCancel.Text = resManager.GetString("Close")
            If AssembledCompColl.Count > 0 Then
                cmdAssemble.Text = resManager.GetString("Update")
            End If
        End If


        ' The type list is released at the end of a completed run; the early exits above return
        ' without reaching this point.
        If Not CADModelsTypeList Is Nothing Then
            Try
                CADModelsTypeList.Clear()
            Catch ex As Exception

            End Try
            CADModelsTypeList = Nothing
        End If

    End Sub

#End Region

End Class
