Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.IO

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the status image in rowItems(2) and a flag in rowItems(3), then appends candidate part
    ''' files to ComponentDataTable. Assembled components take their files from
    ''' AssembledComponent.PartFiles; the others, only when bPopulateCADModelDatafromHyDraw is set,
    ''' take them from DBUtility for XPorts or from ComponentDataTableHI otherwise. Paths that
    ''' cannot be found go to missingPartFiles, which the caller must pass in already created.
    ''' </summary>
    Private Function CheckCADModelExists(ByVal CavityCompID As String, _
    ByVal oCavInfo As CavityInfo, ByVal rowItems() As Object, ByRef ToolTipText As String, _
    ByRef missingPartFiles As Collection) As Boolean
        If AssembledCompColl.Contains(CavityCompID) Then
            Dim oAssComp As AssembledComponent = AssembledCompColl.Item(CavityCompID)
            ' The Tag gives each status image a short string identity, "O" or "F"; rowItems(3) is
            ' False for a component whose mates are OK and True for one whose mates failed.
            If oAssComp.Status = MateStatus.OK Then
                Dim OKBitmap As Bitmap = My.Resources.OK.ToBitmap()
                OKBitmap.Tag = "O"
                rowItems(2) = OKBitmap
                ToolTipText = resManager.GetString("CADModelAssembled")
                rowItems(3) = False
            Else
                Dim FailBitmap As Bitmap = My.Resources.Fail.ToBitmap()
                FailBitmap.Tag = "F"
                rowItems(2) = FailBitmap
                ToolTipText = resManager.GetString("ErrorInAssembly")
                rowItems(3) = True
            End If
            If oAssComp.PartFiles IsNot Nothing Then
                ' numrows starts at the current row count so each write lands in the row just
                ' added; for example, a table holding 5 rows plus two existing part files gets
                ' rows 5 and 6.
                Dim numrows As Integer = ComponentDataTable.Rows.Count
                For Each partFile As Globals.PartFile In oAssComp.PartFiles
                    ' A part file that is no longer on disk is not listed; its path is reported
                    ' through missingPartFiles instead.
                    If My.Computer.FileSystem.GetFileInfo(partFile.Path).Exists Then
                        ComponentDataTable.Rows.Add()
                        ComponentDataTable.Rows(numrows)(0) = oAssComp.CompID
                        ComponentDataTable.Rows(numrows)(1) = My.Computer.FileSystem.GetFileInfo(partFile.Path).Name
                        ComponentDataTable.Rows(numrows)(2) = partFile.Path
                        ComponentDataTable.Rows(numrows)(3) = rowItems(4)
                        ComponentDataTable.Rows(numrows)(4) = rowItems(5)
                        numrows += 1
                    Else
                        missingPartFiles.Add(partFile.Path)
                    End If
                Next partFile
            End If
        ElseIf bPopulateCADModelDatafromHyDraw Then
            ' Stays Nothing unless one of the branches below fills it, in which case the loop
            ' further down is skipped.
            Dim strValveList() As String
            'Check if it is a flange based Port or a flange based DH object
            If oCavInfo.IsXPort Then
                ' XPorts get a single entry looked up by their library name; with no DBUtility the
                ' entry stays Nothing and the loop skips it.
                ReDim strValveList(0)
                If DBUtility IsNot Nothing Then
                    strValveList(0) = DBUtility.GetFilePath(oCavInfo.CavityNameInLibrary)
                End If
            Else
                'Call the function to get the valve list from the model data document
                GetStoredCADModelList(CavityCompID, strValveList)
            End If

            If strValveList IsNot Nothing Then
                Dim numrows As Integer = ComponentDataTable.Rows.Count
                For i As Integer = LBound(strValveList) To UBound(strValveList)
                    ' Nothing and blank entries are skipped, so gaps left by the lookups above add
                    ' no rows and are not reported missing.
                    If strValveList(i) IsNot Nothing Then
                        If strValveList(i).Trim() <> String.Empty Then
                            'Instead of enclosing everything below in a "If
                            ' My.Computer.FileSystem.GetFileInfo(strValveList(i)).Exists Then" condition
                            'logic, we will check if the file exists, if not we will try to look for the file in the global path.
                            If My.Computer.FileSystem.GetFileInfo(strValveList(i)).Exists Then
                                ' Any file found at its stored path sets rowItems(3) to True, so
                                ' one found file is enough to flag the component.
                                ComponentDataTable.Rows.Add()
                                ComponentDataTable.Rows(numrows)(0) = CavityCompID
                                ComponentDataTable.Rows(numrows)(1) = My.Computer.FileSystem.GetFileInfo(strValveList(i)).Name
                                ComponentDataTable.Rows(numrows)(2) = strValveList(i)
                                ComponentDataTable.Rows(numrows)(3) = rowItems(4)
                                ComponentDataTable.Rows(numrows)(4) = rowItems(5)
                                rowItems(3) = True
                                numrows += 1
                            Else
                                ' Only the file name survives the retry: a stored path ending in
                                ' valve.sldprt from another folder is tried again as
                                ' strLibPath\valve.sldprt.
                                Dim fileName As String = Path.GetFileName(strValveList(i))
                                GlobalPath = Path.Combine(strLibPath, fileName)
                                If System.IO.File.Exists(GlobalPath) Then
                                    ComponentDataTable.Rows.Add()
                                    ComponentDataTable.Rows(numrows)(0) = CavityCompID
                                    ComponentDataTable.Rows(numrows)(1) = fileName
                                    ComponentDataTable.Rows(numrows)(2) = GlobalPath
                                    ComponentDataTable.Rows(numrows)(3) = rowItems(4)
                                    ComponentDataTable.Rows(numrows)(4) = rowItems(5)
                                    rowItems(3) = True
                                    numrows += 1
                                    fileName = Nothing
                                    GlobalPath = Nothing
                                Else
                                    ' When neither location has the file, the stored path, not the
                                    ' library path, is what gets reported.
                                    missingPartFiles.Add(strValveList(i))
                                End If
                            End If
                           
                        End If
                    End If
                Next
            End If
            strValveList = Nothing
        End If
    End Function

    ''' <summary>
    ''' Rereads the cavity list, rebuilds the assembled-component collection, rewrites the status
    ''' cells of every grid row and then re-sorts. Nothing changes unless oManifoldComp is set and
    ''' GetCavList succeeds.
    ''' </summary>
    Private Sub ReInitializeData()
        If oManifoldComp IsNot Nothing Then
            oCavInfoList = Nothing
            oCavInfoList = New CavCollect()
            'Read through the Flange ports Attribute data stored on the model doc
            If GetCavList(oCavInfoList, oManifoldComp, False) Then
                ' As in Load, a footprint's own cavity with orifice type 3 is also kept under its
                ' orifice row's ID "CompID-PortApplicationName".
                For I As Integer = 1 To oCavInfoList.Count
                    With oCavInfoList.Item(I)
                        If .IsFootPrint AndAlso .CavityID = .FootPrintID AndAlso .CavityTypeForOrifice.Trim = "3" Then oCavInfoList.Add(oCavInfoList.Item(I), .CompID & "-" & .PortApplicationName)
                    End With
                Next
                ' The assembled-component collection is replaced wholesale; GUIDCavityColl and
                ' InvalidCompColl are passed along with it.
                AssembledCompColl = Globals.GetExistingAssembledComponents(oApp, oAssDoc, _
                                                                                oManifoldComp, GUIDCavityColl, _
                                                                                InvalidCompColl)

                Dim strTooltiptext As String = ""
                For Each CompRow As DataGridViewRow In datagridCompList.Rows
                    ' Cell 0 holds the component ID that keys AssembledCompColl.
                    Dim strCompID As String = CompRow.Cells(0).Value.ToString()
                    ' A component missing from AssembledCompColl gets no image, an empty tooltip
                    ' and False in cell 3, which clears any status left by an earlier pass.
                    Dim oStatus As Object = Nothing
                    Dim oResult As Object = False
                    strTooltiptext = ""
                    If AssembledCompColl.Contains(strCompID) Then
                        Dim oAssComp As AssembledComponent = AssembledCompColl.Item(strCompID)
                        If oAssComp.Status = MateStatus.OK Then
                            Dim OKBitmap As Bitmap = My.Resources.OK.ToBitmap()
                            OKBitmap.Tag = "O"
                            oStatus = OKBitmap
                            strTooltiptext = resManager.GetString("CADModelAssembled")
                            oResult = False
                        Else
                            Dim FailBitmap As Bitmap = My.Resources.Fail.ToBitmap()
                            FailBitmap.Tag = "F"
                            oStatus = FailBitmap
                            strTooltiptext = resManager.GetString("ErrorInAssembly")
                            oResult = True
                        End If
                    End If
                    CompRow.Cells(2).Value = oStatus
                    CompRow.Cells(2).ToolTipText = strTooltiptext
                    CompRow.Cells(3).Value = oResult
                Next
                datagridCompList.Update()

                'Check if components are assembled and then sort the rows to
                'move information for assembled components to the top
                Try
                    ' With at least one assembled component the grid is sorted descending on the
                    ' status column; otherwise it is sorted ascending on the ID. A sort that
                    ' throws is ignored and leaves the current order.
                    If AssembledCompColl.Count > 0 Then
                        SortByStatus(System.ComponentModel.ListSortDirection.Descending)
                    Else
                        datagridCompList.Sort(clmCompID, System.ComponentModel.ListSortDirection.Ascending)
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' A footprint cavity counts as a flange when exactly one Port or DH cavity in oCavInfoList
    ''' shares its FootPrintID; a cavity that is not a footprint returns False at once.
    ''' </summary>
    Private Function IsFlange(ByVal oCavInfo As CavityInfo) As Boolean
        If oCavInfo.IsFootPrint = False Then Return False

        Dim nCompCount As Integer = 0
        'Make a determination based on whether there is only one port for the current footprint
        For i As Integer = 1 To oCavInfoList.Count
            'Check for footprint object and then makesure that footprint ID is same as current selection
            If oCavInfoList(i).IsFootPrint AndAlso Trim(oCavInfoList(i).FootPrintID) = oCavInfo.FootPrintID AndAlso _
            (Trim(oCavInfoList(i).CavityType).ToLower() = "Port".ToLower() Or Trim(oCavInfoList(i).CavityType).ToLower() = "DH".ToLower()) Then
                nCompCount += 1
            End If
        Next

        If nCompCount = 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Cell 4 holds a numeric type code, and each code follows the Checked state of its menu item.
    ''' Rows whose cell 4 is empty or not numeric, or holds a code outside 1 to 7, keep their
    ''' visibility; code 6 is always hidden.
    ''' </summary>
    Private Sub UpdateItemsListAsPerTypesSelected()
        If LocalFormLoaded = False Then Exit Sub

        If datagridCompList.Rows Is Nothing Then Exit Sub
        If datagridCompList.Rows.Count <= 0 Then Exit Sub

        For Each rowItem As DataGridViewRow In datagridCompList.Rows
            If rowItem.Cells(4).Value Is Nothing Then Continue For
            If IsNumeric(rowItem.Cells(4).Value) = False Then Continue For

            Select Case CInt(rowItem.Cells(4).Value)
                Case 1 'XPort
                    rowItem.Visible = oMenuItemXPort.Checked
                Case 2 'Ports
                    rowItem.Visible = oMenuItemPort.Checked
                Case 3 'Flange obtained from Footprint
                    rowItem.Visible = oMenuItemFP.Checked
                Case 4 'CV's
                    rowItem.Visible = oMenuItemCV.Checked
                Case 5 'Merged Orifice
                    rowItem.Visible = oMenuItemBH.Checked
                Case 6 'SP
                    rowItem.Visible = False
                Case 7 'OP
                    rowItem.Visible = oMenuItemOP.Checked
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Parses the schematic XML stored on the manifold model and builds ComponentDataTableHI with
    ''' one row per linked CAD file and one per accessory that has a CAD file. Returns True only
    ''' when at least one row was added; any exception returns False. An XML string that cannot be
    ''' parsed exits the Try before the table is rebuilt, so the earlier table stays, and the
    ''' function ends with its default False.
    ''' </summary>
    Private Function PopulatePartModelLinkedCADFilesData() As Boolean
        Try
            Dim strModelDataXML As String = GetStoredManifoldDataHI(oManifoldComp.GetModelDoc2())
            If strModelDataXML <> "" Then
                Dim objManifold As New VESTManifold960.Manifold()
                If objManifold.ReadFromXMLString(strModelDataXML) = False Then
                    Exit Try
                End If
                ComponentDataTableHI = New DataTable("ComponentParts")
                'Add the Comp ID Column
                ComponentDataTableHI.Columns.Add("ComponentID")
                'Add the PartName Column
                ComponentDataTableHI.Columns.Add("PartFileName")
                'Add the Part Full path Column
                ComponentDataTableHI.Columns.Add("PartFolderPath")
                'Add the Cavity ID
                ComponentDataTableHI.Columns.Add("CavityID")

                ' valveCount is the next row index in ComponentDataTableHI, which is valid because
                ' the table starts empty.
                Dim compCount As Integer = 0
                Dim valveCount As Integer = 0
                Dim strVersionList() As String
                For j As Integer = 1 To objManifold.NumberOfCavities
                    Dim oCavityHI As VESTManifold960.Cavity = objManifold.GetCavity(CShort(j))
                    Dim bPopulateCavity As Boolean = True
                    ' Of the cavities sharing a footprint, only the one whose CavityID equals its
                    ' FootPrintID is read, so a shared footprint contributes its files once.
                    If oCavityHI.IsFootPrint Then
                        If oCavityHI.CavityID <> oCavityHI.FootPrintID Then bPopulateCavity = False
                    End If
                    If bPopulateCavity Then
                        ReDim Preserve strVersionList(compCount)
                        strVersionList(compCount) = Trim(oCavityHI.ComponentID)
                        compCount += 1
                        Dim LinkedCADFiles As Collection = oCavityHI.ComponentProperties.LinkedCADFiles
                        If LinkedCADFiles IsNot Nothing Then
                            For i As Integer = 1 To LinkedCADFiles.Count
                                ComponentDataTableHI.Rows.Add()
                                ComponentDataTableHI.Rows(valveCount)(0) = oCavityHI.ComponentID
                                ComponentDataTableHI.Rows(valveCount)(1) = LinkedCADFiles(i).FileName
                                ' A backslash is inserted only when the folder lacks one, so
                                ' D:\Parts and D:\Parts\ both join with a.sldprt to give
                                ' D:\Parts\a.sldprt.
                                If Strings.Right(LinkedCADFiles(i).FolderPath, 1) = "\" Then
                                    ComponentDataTableHI.Rows(valveCount)(2) = LinkedCADFiles(i).FolderPath & LinkedCADFiles(i).FileName
                                Else
                                    ComponentDataTableHI.Rows(valveCount)(2) = LinkedCADFiles(i).FolderPath & "\" & LinkedCADFiles(i).FileName
                                End If
                                ComponentDataTableHI.Rows(valveCount)(3) = oCavityHI.CavityID
                                valveCount += 1
                            Next
                        End If
                        Dim colAccessories As Collection = oCavityHI.ComponentProperties.Accessories
                        If colAccessories IsNot Nothing Then
                            For i As Integer = 1 To colAccessories.Count
                                ' Each accessory contributes only the first file of its
                                ' LinkedCADFiles, recorded under the owning cavity's ComponentID
                                ' and CavityID.
                                Dim oAccData As VESTManifold960.Cavity.ModelData = colAccessories(i).ModelData
                                'Find out if there are ay valve files attached to this flange
                                Dim valveList = oAccData.LinkedCADFiles
                                If valveList Is Nothing OrElse valveList.Count = 0 Then Continue For
                                ComponentDataTableHI.Rows.Add()
                                ComponentDataTableHI.Rows(valveCount)(0) = oCavityHI.ComponentID
                                ComponentDataTableHI.Rows(valveCount)(1) = valveList.item(1).FileName
                                If Strings.Right(valveList.item(1).FolderPath, 1) = "\" Then
                                    ComponentDataTableHI.Rows(valveCount)(2) = valveList.item(1).FolderPath & valveList.item(1).FileName
                                Else
                                    ComponentDataTableHI.Rows(valveCount)(2) = valveList.item(1).FolderPath & "\" & valveList.item(1).FileName
                                End If
                                ComponentDataTableHI.Rows(valveCount)(3) = oCavityHI.CavityID
                                valveCount += 1
                            Next
                        End If
                    End If
                Next
                If valveCount > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                'Inform user that VESTSchematicData is missing and hence automatic assembly will not work, the user may want to data using manual
                'options
                MsgBox(resManager.GetString("HydrawSchematicDataDoesNotExist"), MsgBoxStyle.Information, "MDTools 960")
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the string parameter ManifoldData from the attribute feature VESTSchematicData. It
    ''' returns an empty string when the feature is absent or anything throws, and its caller treats
    ''' that as no schematic data. Its only caller passes oManifoldComp's model doc, the same
    ''' document that is read below.
    ''' </summary>
    Private Function GetStoredManifoldDataHI(ByVal oPartDoc As ModelDoc2) As String
        Try
            If oPartDoc.FeatureByName("VESTSchematicData") Is Nothing Then Return String.Empty

            Dim oAttribute As Attribute                 'Variable stores the DP properties attribute
            Dim oParameter As Parameter

            oAttribute = oManifoldComp.GetModelDoc2().FeatureByName("VESTSchematicData").GetSpecificFeature2
            'Obtain the stored on the model file
            oParameter = oAttribute.GetParameter("ManifoldData")
            Return oParameter.GetStringValue
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Appends the full paths (column 2) of the ComponentDataTableHI rows whose ComponentID
    ''' matches, then, when MergeOrificeID is given, those of the rows whose CavityID matches it.
    ''' Entries already in strValveList are kept and the new ones go after them. Single quotes are
    ''' doubled for the Select filter, so an ID written A'1 is matched as 'A''1'.
    ''' </summary>
    Private Function GetStoredCADModelList(ByVal ComponentID As String, _
     ByRef strValveList() As String, Optional ByVal MergeOrificeID As String = Nothing) As Boolean
        Dim bCADModelExists As Boolean = False
        If ComponentDataTableHI Is Nothing Then Return False

        ' Write index that starts at the existing length; an array of 2 with 3 matching rows is
        ' resized to 5, and indexes 2 to 4 are filled.
        Dim nFilesToDisplay As Int16 = 0
        If strValveList Is Nothing Then
            nFilesToDisplay = 0
        Else
            nFilesToDisplay = CShort(strValveList.Length)
        End If

        'Populate Valve version number List
        Dim rows() As DataRow = ComponentDataTableHI.Select("ComponentID = '" & Replace(ComponentID, "'", "''") & "'")
        If rows.Length > 0 Then
            ' Array.Resize creates a new array when given Nothing, so a caller may pass an
            ' unfilled array.
            Array.Resize(strValveList, nFilesToDisplay + rows.Length)
            Dim row As DataRow
            For Each row In rows
                strValveList(nFilesToDisplay) = row(2).ToString
                nFilesToDisplay += 1
            Next
        End If

        'If this component id is merged with another orifice i.e. the actual SW component ID is
        'the pass thru Orifice component ID instead of what we have in the HI file, then look for
        'attached CAD model as per the data in the HI file
        If MergeOrificeID IsNot Nothing Then
            ' The same doubling of quotes protects the CavityID filter; the matching rows are
            ' appended after the component's own files.
            rows = ComponentDataTableHI.Select("CavityID = '" & Replace(MergeOrificeID, "'", "''") & "'")
            If rows.Length > 0 Then
                If strValveList Is Nothing Then
                    Array.Resize(strValveList, rows.Length)
                Else
                    Array.Resize(strValveList, strValveList.Length + rows.Length)
                End If
                Dim row As DataRow
                For Each row In rows
                    strValveList(nFilesToDisplay) = row(2).ToString
                    nFilesToDisplay += 1
                Next row
            End If
        End If
    End Function
End Class
