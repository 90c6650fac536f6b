Imports System.IO
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData960.Extensions.classes
Imports VestLocalization
Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    Private Sub frmAssemblyInterface_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim oStoredCADFilePathArr() As String
        Dim I As Short
        Dim oModeldoc As SolidWorks.Interop.sldworks.ModelDoc2
        Dim oAssCompsArr As Object


        If IsInitialised = False Then Exit Sub


        Me.Width = My.Settings.AssyInterfaceDlgW
        Me.Height = My.Settings.AssyInterfaceDlgH

        Dim oComponent As SolidWorks.Interop.sldworks.Component2
        Dim isFound As Boolean
        Dim ix As Integer
        Dim missingPartFiles As Collection
        Dim m As String
        Dim oMaterialValues As Object
        Dim tmpStr As String


        Dim oManifoldCompModeldoc As SolidWorks.Interop.sldworks.ModelDoc2
        Dim lUnit As SolidWorks.Interop.swconst.swLengthUnit_e

        Dim opRowItems() As Object
        Dim StatusString As String

        Try

            ' An image column shows a placeholder image for null cells by default. Setting
            ' NullValue to Nothing leaves rows without a status bitmap blank. Failure is ignored
            ' so loading continues.
            Try
                datagridCompList.Columns.Item(2).DefaultCellStyle.NullValue = Nothing
            Catch ex As Exception

            End Try

            strLibPath = oLayoutVariables.GetAssemblyLibraryPath
            ' Trims one trailing backslash, e.g. "C:\Lib\" becomes "C:\Lib", before the path is
            ' shown and combined with file names.
            If Microsoft.VisualBasic.Right(strLibPath, 1) = "\" Then
                strLibPath = Microsoft.VisualBasic.Left(strLibPath, Microsoft.VisualBasic.Len(strLibPath) - 1)
            End If

            txtPartFileDirectory.Text = strLibPath

            oCavInfoList = New CavCollect
            ' GetComponents(False) returns components at all levels; an empty assembly gives
            ' Nothing, so the manifold is placed first and the list is read again.
            oAssCompsArr = oAssDoc.GetComponents(False)
            If IsNothing(oAssCompsArr) Then
                Dim blnResult As Boolean = PlaceManifoldInAssembly(oAssDoc)
                If blnResult = False Then
                    Me.Close()
                    Exit Sub
                End If
                ' Reactivating the assembly and zooming to fit brings the newly placed manifold
                ' into view before its components are read again.
                oApp.ActivateDoc(oAssDoc.GetTitle())
                oAssDoc.ViewZoomtofit2()
                oAssCompsArr = Nothing
                oAssCompsArr = oAssDoc.GetComponents(False)
            End If
            ' The first component for which GetCavList returns True is taken as the manifold;
            ' oCavInfoList is passed in and is what the later loop reads as the cavity list.
            For I = LBound(oAssCompsArr) To UBound(oAssCompsArr) 'Get list of cavity pattren
                oComponent = oAssCompsArr(I)
                isFound = GetCavList(oCavInfoList, oComponent, False)
                If isFound = True Then
                    oManifoldComp = oComponent
                    Exit For
                End If
            Next
            ' Components exist but none was recognised as a manifold, so one is placed and the
            ' search is repeated once. If placing fails, the assembly is still empty or no manifold
            ' is recognised, the form closes.
            If IsNothing(oManifoldComp) Then
                Dim blnResult As Boolean = PlaceManifoldInAssembly(oAssDoc)
                If blnResult = False Then
                    Me.Close()
                    Exit Sub
                End If
                oApp.ActivateDoc(oAssDoc.GetTitle())
                oAssDoc.ViewZoomtofit2()
                oAssCompsArr = Nothing
                oAssCompsArr = oAssDoc.GetComponents(False)
                If IsNothing(oAssCompsArr) Then
                    Me.Close()
                    Exit Sub
                End If
                For I = LBound(oAssCompsArr) To UBound(oAssCompsArr) 'Get list of cavity pattren
                    oComponent = oAssCompsArr(I)
                    isFound = GetCavList(oCavInfoList, oComponent, False)
                    If isFound = True Then
                        oManifoldComp = oComponent
                        Exit For
                    End If
                Next
                If IsNothing(oManifoldComp) Then
                    Me.Close()
                    Exit Sub
                End If
            End If
            oModeldoc = oManifoldComp.GetModelDoc

            ' Virtual cavity designs are refused with a message and the form closes before
            ' anything is listed.
            If LayoutVariables.IsVirtualMode(oApp, oModeldoc, False) = True Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.Information, "MDTools")
                Me.Close()
                Exit Sub
            End If


            ' Only millimetres give "MM"; every other length unit is treated as inches.
            lUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(oApp, oModeldoc, True)
            If lUnit = swLengthUnit_e.swMM Then
                strPartUnit = "MM"
                TolerenceValueForOrificeStep = 0.0254 '.0254 mm
            Else
                strPartUnit = "Inch"
            End If


            ' If the library cannot be opened, a message is shown and DBUtility stays Nothing.
            ' Loading goes on, and construction ports then get no stored file path.
            If bPopulateCADModelDatafromHyDraw = True Then


                'UPGRADE_NOTE: Object DBUtility may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                Try
                    DBUtility = New VESTDatabaseutility960.PlugLibrary(oLayoutVariables.LibraryPath, strPartUnit)
                Catch ex As Exception
                    MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("SpecifyTheCorrectLibraryPath"), vbExclamation, "MDTools 960")
                End Try

                ' DoEvents lets the dialog repaint after the linked CAD data has been populated.
                If PopulatePartModelLinkedCADFilesData() = True Then
                    Application.DoEvents()
                End If
            End If


            If oManifoldComp Is Nothing = False Then 'Get manifold color assigned from HyDraw and apply it to the CAD Model.
                ' The component's own material values are used when present; otherwise the values
                ' come from its model document.
                oMaterialValues = oManifoldComp.MaterialPropertyValues
                If IsNothing(oMaterialValues) Then
                    oManifoldCompModeldoc = oManifoldComp.GetModelDoc
                    oMaterialValues = oManifoldCompModeldoc.MaterialPropertyValues
                    oManifoldCompModeldoc = Nothing
                End If


                ' Copies the nine SolidWorks material values (colour, lighting and transparency)
                ' into the shared array. It applies them with element 7, the transparency, forced
                ' to 0 so the manifold shows opaque. It then writes the original element 7 back
                ' into the array so later users of the array see the manifold's own value.
                dManifoldMaterialProps(0) = oMaterialValues(0)
                dManifoldMaterialProps(1) = oMaterialValues(1)
                dManifoldMaterialProps(2) = oMaterialValues(2)
                dManifoldMaterialProps(3) = oMaterialValues(3)
                dManifoldMaterialProps(4) = oMaterialValues(4)
                dManifoldMaterialProps(5) = oMaterialValues(5)
                dManifoldMaterialProps(6) = oMaterialValues(6)
                dManifoldMaterialProps(7) = 0
                dManifoldMaterialProps(8) = oMaterialValues(8)

                oManifoldComp.MaterialPropertyValues = dManifoldMaterialProps
                dManifoldMaterialProps(7) = oMaterialValues(7)
                oAssDoc.GraphicsRedraw2()
            End If


            ' One row per part file found for a component, keyed by ComponentID, with the row's
            ' category code and orifice type copied from the grid row.
            ComponentDataTable = New DataTable("ComponentParts")
            ComponentDataTable.Columns.Add("ComponentID")
            ComponentDataTable.Columns.Add("PartFile")
            ComponentDataTable.Columns.Add("PartFilePath")
            ComponentDataTable.Columns.Add("CavityType")
            ComponentDataTable.Columns.Add("CavityTypeForOrifice")

            'Fetch already assembled Components
            AssembledCompColl = GetExistingAssembledComponents(oApp, oAssDoc, oManifoldComp, GUIDCavityColl, InvalidCompColl) 'Fetch assembled component path.Show model in Grid.Set Assembly Status.
            ' Collects every part file path that could not be found, for the single report shown
            ' after the loop.
            missingPartFiles = New Collection
            ' Count is read once, so the orifice entries appended to oCavInfoList inside the loop
            ' are not visited by it.
            Dim iCavcount As Short = oCavInfoList.Count
            ' Non-footprint cavities are always listed. A footprint cavity is listed only when it
            ' is the footprint's own cavity (CavityID equals FootPrintID) or when its non-blank
            ' CavityTypeForOrifice equals 3.
            For I = 1 To iCavcount   'if the cav type is PRV then find its PRV step path
                Dim bAddFlg As Boolean
                bAddFlg = False
                If oCavInfoList.Item(I).IsFootPrint = True Then
                    If oCavInfoList.Item(I).CavityID = oCavInfoList.Item(I).FootPrintID Then
                        bAddFlg = True
                    Else
                        If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                            If CDbl(oCavInfoList.Item(I).CavityTypeForOrifice) = CavityTypeOrifice.UnMergedOrifice Then
                                bAddFlg = True
                            End If
                        End If
                    End If
                Else
                    bAddFlg = True
                End If
                If bAddFlg = True Then
                    ' Six grid cells: 0 component ID, 1 library name, 2 status bitmap, 3
                    ' visibility flag, 4 category code, 5 orifice type.
                    ReDim opRowItems(5)
                    opRowItems(0) = oCavInfoList.Item(I).CompID
                    StatusString = String.Empty
                    opRowItems(1) = oCavInfoList.Item(I).CavityNameInLibrary
                    ' Merged footprint members show both names, e.g. library name "A" and merge
                    ' name "B" give "A-B".
                    If oCavInfoList.Item(I).IsFootPrint = True AndAlso Not oCavInfoList.Item(I).CavityID = oCavInfoList.Item(I).FootPrintID Then
                        opRowItems(1) = oCavInfoList.Item(I).CavityNameInLibrary & "-" & oCavInfoList.Item(I).MergeOrificeCavityName
                    End If
                    opRowItems(3) = False  'Visibility
                    'Item Properties value
                    opRowItems(5) = ""
                    ' A footprint's own cavity with a non-blank orifice type shows
                    ' CVExPortsWithOutOrifice instead of its raw value; its orifice entry is added
                    ' as a separate row further down.
                    If oCavInfoList.Item(I).IsFootPrint And oCavInfoList.Item(I).CavityID = oCavInfoList.Item(I).FootPrintID Then
                        If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                            opRowItems(5) = CavityTypeOrifice.CVExPortsWithOutOrifice
                        Else
                            opRowItems(5) = ""
                        End If
                    Else
                        If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                            opRowItems(5) = oCavInfoList.Item(I).CavityTypeForOrifice
                        End If
                    End If
                    ' Category code from the first matching test: 1 construction port, 7 orifice
                    ' plug that is not the footprint's own cavity, 2 work port or flange, 3 other
                    ' footprint, 4 type "CV", 5 type "BH" outside a footprint, otherwise 0. A
                    ' construction port that is also a work port therefore gets 1.
                    opRowItems(4) = 0
                    If oCavInfoList.Item(I).IsXPort = True Then
                        opRowItems(4) = 1
                    ElseIf oCavInfoList.Item(I).IsOrificePlug = True And Not (oCavInfoList.Item(I).CavityID = oCavInfoList.Item(I).FootPrintID) Then ' This condition must be check first 
                        opRowItems(4) = 7
                    ElseIf oCavInfoList.Item(I).IsWorkPort Or IsFlange(oCavInfoList.Item(I)) Then 'if its work port then populate port 
                        opRowItems(4) = 2
                    ElseIf oCavInfoList.Item(I).IsFootPrint Then 'Treate PRV or FootPrint 
                        opRowItems(4) = 3
                    ElseIf oCavInfoList.Item(I).CavityType = "CV" Then
                        opRowItems(4) = 4
                    ElseIf oCavInfoList.Item(I).CavityType = "BH" And oCavInfoList.Item(I).IsFootPrint = False Then
                        opRowItems(4) = 5
                    End If

                    ' The bitmap Tag records which status image was used ("O" or "F"). Only failed
                    ' assemblies set the visibility flag.
                    If AssembledCompColl.Contains(oCavInfoList.Item(I).CompID) Then
                        Dim oComp As AssembledComponent = CType(AssembledCompColl.Item(oCavInfoList.Item(I).CompID), AssembledComponent)
                        Dim bmp As System.Drawing.Bitmap
                        If oComp.Status() = MateStatus.OK Then
                            bmp = My.Resources.OK.ToBitmap
                            bmp.Tag = "O"
                            opRowItems(2) = bmp
                            StatusString = resManager.GetString("CADModelAssembled")
                            opRowItems(3) = False  'Visibility
                        Else
                            bmp = My.Resources.Fail.ToBitmap
                            bmp.Tag = "F"
                            opRowItems(2) = bmp
                            StatusString = resManager.GetString("ErrorInAssembly")
                            opRowItems(3) = True  'Visibility
                        End If
                        If Not oComp.PartFiles Is Nothing Then
                            ' LastIndex starts at the current row count and is advanced after each
                            ' Add, so Rows(LastIndex) always addresses the row just added.
                            Dim LastIndex As Integer = ComponentDataTable.Rows.Count
                            For Each opPath As PartFile In oComp.PartFiles
                                ' Part files that exist on disk become table rows; missing ones
                                ' are only reported.
                                If My.Computer.FileSystem.GetFileInfo(opPath.Path).Exists Then
                                    ComponentDataTable.Rows.Add()
                                    ComponentDataTable.Rows(LastIndex).Item(0) = oComp.CompID
                                    ComponentDataTable.Rows(LastIndex).Item(1) = My.Computer.FileSystem.GetFileInfo(opPath.Path).Name
                                    ComponentDataTable.Rows(LastIndex).Item(2) = opPath.Path
                                    ComponentDataTable.Rows(LastIndex).Item(3) = opRowItems(4)
                                    ComponentDataTable.Rows(LastIndex).Item(4) = opRowItems(5)
                                    LastIndex += 1
                                Else
                                    missingPartFiles.Add(opPath.Path)
                                End If
                            Next
                        End If
                    Else
                        ' Cavities that are not yet assembled get their part files from the stored
                        ' CAD data, and only when that data is enabled.
                        If bPopulateCADModelDatafromHyDraw = True Then
                            If oCavInfoList.Item(I).IsXPort = True Then
                                ' Construction ports use a single slot filled from the library; if
                                ' the library is unavailable the slot stays Nothing and is skipped
                                ' below.
                                ReDim oStoredCADFilePathArr(0)
                                If Not DBUtility Is Nothing Then
                                    Dim blnOrificePlug As Boolean = False
                                    If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                                        If CDbl(oCavInfoList.Item(I).CavityTypeForOrifice) = CavityTypeOrifice.CVExPortsWithOrifice Then
                                            blnOrificePlug = True
                                        End If
                                    End If

                                    If blnOrificePlug = True Then
                                        Dim strCavityID As String = oCavInfoList.Item(I).CavityNameInLibrary
                                        ' Removes the merge suffix before the library lookup, e.g.
                                        ' "A-B" with merge name "B" becomes "A".
                                        strCavityID = strCavityID.Replace("-" & oCavInfoList.Item(I).MergeOrificeCavityName, "").Trim
                                        oStoredCADFilePathArr(0) = DBUtility.GetFilePath(strCavityID)
                                        GetStoredCADModelList("", oStoredCADFilePathArr, oCavInfoList.Item(I).MergeOrificeNodeID)
                                    Else
                                        oStoredCADFilePathArr(0) = DBUtility.GetFilePath(oCavInfoList.Item(I).CavityNameInLibrary)
                                    End If
                                End If
                            Else
                                ' Footprint members are treated as orifice plugs when the orifice
                                ' type equals 3, other cavities when it equals 0. Only then is the
                                ' merge node ID passed to the lookup.
                                Dim blnTreatAsOrificePlug As Boolean = False
                                If oCavInfoList.Item(I).IsFootPrint Then
                                    If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                                        If CDbl(oCavInfoList.Item(I).CavityTypeForOrifice) = CavityTypeOrifice.UnMergedOrifice Then
                                            blnTreatAsOrificePlug = True
                                        End If
                                    End If
                                Else
                                    If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                                        If CDbl(oCavInfoList.Item(I).CavityTypeForOrifice) = CavityTypeOrifice.CVExPortsWithOrifice Then
                                            blnTreatAsOrificePlug = True
                                        End If
                                    End If
                                End If

                                If blnTreatAsOrificePlug = True Then
                                    GetStoredCADModelList(oCavInfoList.Item(I).CompID, oStoredCADFilePathArr, oCavInfoList.Item(I).MergeOrificeNodeID)
                                Else
                                    GetStoredCADModelList(oCavInfoList.Item(I).CompID, oStoredCADFilePathArr, Nothing)
                                End If
                            End If

                            ' Blank and Nothing entries are skipped. A path that exists is used as
                            ' is. Otherwise a file of the same name in the library folder is
                            ' tried, e.g. a stored "D:\Old\P.sldprt" falls back to strLibPath &
                            ' "\P.sldprt".
                            If Not oStoredCADFilePathArr Is Nothing Then
                                Dim LastIndex As Integer = ComponentDataTable.Rows.Count
                                For ix = LBound(oStoredCADFilePathArr) To UBound(oStoredCADFilePathArr)
                                    If Not oStoredCADFilePathArr(ix) Is Nothing Then
                                        If oStoredCADFilePathArr(ix).Trim <> String.Empty Then
                                            If My.Computer.FileSystem.GetFileInfo(oStoredCADFilePathArr(ix)).Exists Then
                                                ComponentDataTable.Rows.Add()
                                                ComponentDataTable.Rows(LastIndex).Item(0) = oCavInfoList.Item(I).CompID
                                                ComponentDataTable.Rows(LastIndex).Item(1) = My.Computer.FileSystem.GetFileInfo(oStoredCADFilePathArr(ix)).Name
                                                ComponentDataTable.Rows(LastIndex).Item(2) = oStoredCADFilePathArr(ix)
                                                ComponentDataTable.Rows(LastIndex).Item(3) = opRowItems(4)
                                                ComponentDataTable.Rows(LastIndex).Item(4) = opRowItems(5)
                                                ' Marks the grid row once at least one part file was
                                                ' found for it.
                                                opRowItems(3) = True
                                                LastIndex += 1
                                            Else
                                                Dim strPartName As String = Path.GetFileName(oStoredCADFilePathArr(ix))
                                                GlobalPath = IO.Path.Combine(strLibPath, strPartName)
                                                If IO.File.Exists(GlobalPath) Then
                                                    ComponentDataTable.Rows.Add()
                                                    ComponentDataTable.Rows(LastIndex).Item(0) = oCavInfoList.Item(I).CompID
                                                    ComponentDataTable.Rows(LastIndex).Item(1) = strPartName
                                                    ComponentDataTable.Rows(LastIndex).Item(2) = GlobalPath
                                                    ComponentDataTable.Rows(LastIndex).Item(3) = opRowItems(4)
                                                    ComponentDataTable.Rows(LastIndex).Item(4) = opRowItems(5)
                                                    opRowItems(3) = True
                                                    LastIndex += 1
                                                    strPartName = Nothing
                                                    GlobalPath = Nothing
                                                Else
                                                    ' Only paths found in neither place are reported as
                                                    ' missing.
                                                    missingPartFiles.Add(oStoredCADFilePathArr(ix))
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            ' Cleared so that, if a later cavity's lookup leaves the array
                            ' unassigned, this cavity's paths are not reused.
                            oStoredCADFilePathArr = Nothing
                        End If
                    End If

                    datagridCompList.Rows.Add(opRowItems)
                    ' The status text (assembled, error, or empty) is shown as the tooltip of the
                    ' status image cell.
                    datagridCompList.Rows.Item(datagridCompList.RowCount - 1).Cells(2).ToolTipText = StatusString

                    ' A footprint's own cavity with orifice type 3 gets a second grid row for its
                    ' orifice, with ID "CompID-PortApplicationName" and category 7.
                    ' CheckCADModelExists fills in the row's status and files and adds missing
                    ' paths to missingPartFiles.
                    If oCavInfoList.Item(I).IsFootPrint = True AndAlso oCavInfoList.Item(I).CavityID = oCavInfoList.Item(I).FootPrintID Then
                        If Not oCavInfoList.Item(I).CavityTypeForOrifice.Trim = "" Then
                            If CDbl(oCavInfoList.Item(I).CavityTypeForOrifice) = CavityTypeOrifice.UnMergedOrifice Then
                                ReDim opRowItems(5)
                                opRowItems(0) = oCavInfoList.Item(I).CompID & "-" & oCavInfoList.Item(I).PortApplicationName
                                opRowItems(1) = oCavInfoList.Item(I).CavityNameInLibrary & "-" & oCavInfoList.Item(I).MergeOrificeCavityName
                                opRowItems(3) = False  'Visibility
                                opRowItems(4) = 7
                                opRowItems(5) = oCavInfoList.Item(I).CavityTypeForOrifice
                                StatusString = ""
                                CheckCADModelExists(opRowItems(0), oCavInfoList.Item(I), opRowItems, StatusString, missingPartFiles)
                                ' The same cavity info is stored again under the composite row ID,
                                ' so lookups by that grid ID find it; the loop bound set before
                                ' the loop keeps this entry from being revisited.
                                oCavInfoList.Add(oCavInfoList.Item(I), opRowItems(0))


                                datagridCompList.Rows.Add(opRowItems)
                                datagridCompList.Rows.Item(datagridCompList.RowCount - 1).Cells(2).ToolTipText = StatusString
                            End If
                        End If
                    End If


                End If
            Next I

            ' Positions the dialog against the SolidWorks window once the lists are filled.
            CommonFunctions.SetDialogPosition(Me, oApp, False, True)


            ' Part selection starts disabled because no row is selected when loading ends.
            cmdSelectPart.Enabled = False


            ' All missing part files are reported in one message, one path per line, after the
            ' header text.
            If missingPartFiles.Count > 0 Then
                tmpStr = resManager.GetString("Followingpartfilesdonotexist") & vbCrLf
                For Each m In missingPartFiles
                    tmpStr = tmpStr & vbCrLf & m
                Next
                MsgBox(tmpStr, MsgBoxStyle.Critical, "MDTools 960")
            End If


            Try
                ' With ShowAll off, the first column of the part list is hidden.
                If My.Settings.ShowAll = True Then
                    ChkShowAll.Checked = True
                Else
                    ChkShowAll.Checked = False
                    datagridPartList.Columns.Item(0).Visible = False
                End If
            Catch ex As Exception

            End Try

            ' Kept False while the menu items are created and their Checked states restored from
            ' settings. Setting Checked raises CheckedChanged on these WithEvents items, so the
            ' flag is set True only after all of them are built.
            LocalFormLoaded = False

            oMenuItemAll = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemAll.Text = resManager.GetString("All")
            oMenuItemAll.CheckOnClick = True
            oMenuItemAll.Checked = My.Settings.ShowCavTypeAll

            oMenuItemFP = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemFP.Text = resManager.GetString("Footprints")
            oMenuItemFP.CheckOnClick = True
            oMenuItemFP.Checked = My.Settings.ShowFootPrint


            oMenuItemCV = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemCV.Text = resManager.GetString("CartridgeValves")
            oMenuItemCV.CheckOnClick = True
            oMenuItemCV.Checked = My.Settings.ShowCValve

            oMenuItemPort = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemPort.Text = resManager.GetString("Ports")
            oMenuItemPort.CheckOnClick = True
            oMenuItemPort.Checked = My.Settings.ShowWorkPorts

            oMenuItemXPort = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemXPort.Text = resManager.GetString("ConstructionPorts")
            oMenuItemXPort.CheckOnClick = True
            oMenuItemXPort.Checked = My.Settings.ShowXports

            oMenuItemBH = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemBH.Text = resManager.GetString("BoltHoles")
            oMenuItemBH.CheckOnClick = True
            oMenuItemBH.Checked = My.Settings.ShowBoltHole

            oMenuItemOP = New System.Windows.Forms.ToolStripMenuItem
            oMenuItemOP.Text = resManager.GetString("OrificePlug1")
            oMenuItemOP.CheckOnClick = True
            oMenuItemOP.Checked = My.Settings.ShowOrificePlug

            LocalFormLoaded = True

            ' Applies the restored type filters to the filled grid before buttons are set and rows
            ' sorted.
            UpdateItemsListAsPerTypesSelected()

            UpdateButtonsState(0)
            ' Rows are sorted by status when anything is already assembled, otherwise by component
            ' ID; a sort failure leaves the insertion order.
            Try
                If AssembledCompColl.Count > 0 Then
                    SortByStatus(System.ComponentModel.ListSortDirection.Descending)
                Else
                    datagridCompList.Sort(clmCompID, System.ComponentModel.ListSortDirection.Ascending)
                End If
            Catch ex As Exception
                'do nothing
            End Try


            ' With components already assembled, the assemble button is relabelled Update.
            If AssembledCompColl.Count > 0 Then
                cmdAssemble.Text = resManager.GetString("Update")
            End If
            Try
                datagridCompList.ClearSelection()
            Catch ex As Exception
                'Do Nothing
            End Try
        Catch ex As Exception
            ' Any failure in loading shows the error text and leaves the form open with whatever
            ' was filled so far.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try

    End Sub
End Class
