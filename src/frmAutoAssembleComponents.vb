#Region "References"
Imports SolidWorks.Interop.sldworks
Imports VESTManifold960
Imports System.Data.OleDb
Imports System.Data
Imports VESTReadCavityData960.Extensions.classes
Imports SolidWorks.Interop.swconst
Imports VestLocalization

#End Region

''' <summary>
''' A borderless "Please wait..." window that does all its work from its Shown event. It finds the
''' manifold component and loads the schematic data stored in that part. It resolves the part files
''' linked to each cavity's component and asks frmAssemblyInterface to place orifices, plugs and
''' valves into the cavities. The fields below carry state between those steps, so manifoldComponent
''' and ComponentDataTable must be filled before the lookup helpers run.
''' </summary>
Public Class frmAutoAssembleComponents

#Region "Global Variables"
    ''' <summary>
    ''' Passed through unchanged to the frmAssemblyInterface helper created for each run.
    ''' </summary>
    Dim AccessCode As String
    Dim swApp As SldWorks
    Dim assemblyDoc As ModelDoc2
    ''' <summary>
    ''' Gates the error and missing-data message boxes; it starts True and nothing in this class
    ''' changes it.
    ''' </summary>
    Dim ShowMsg As Boolean = True
    ''' <summary>
    ''' Set to the first assembly component whose cavity list can be read. CavityCheck and
    ''' GetStoredManifoldDataHI reach their documents through it, so it must be set before they run.
    ''' </summary>
    Dim manifoldComponent As Component2
    Dim oManifoldXML As Manifold
    ''' <summary>
    ''' Holds one row per linked CAD file of a component: ComponentID, file name and resolved full
    ''' path. PopulatePartModelLinkedCADFilesData builds it and ComponentPartModelCheck queries it,
    ''' so that order is required.
    ''' </summary>
    Private ComponentDataTable As DataTable
    Dim InvalidCompColl As Collection
    ''' <summary>
    ''' Shared by all instances. The constructor creates it only when it is Nothing, FormClosed
    ''' clears it again, and SetResourceManager can supply one from outside.
    ''' </summary>
    Private Shared resManager As ResManager
#End Region

#Region "Form Constructor Overload"
    ''' <summary>
    ''' Stores the SolidWorks application, the assembly document and the access code; nothing is
    ''' read from the assembly until the form is shown.
    ''' </summary>
    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal strAccessCode As String)

        MyBase.New()
        InitializeComponent()

        ' Needed because FormClosed sets the shared manager to Nothing, so a later window would
        ' otherwise find none.
        If IsNothing(resManager) Then
            resManager = New VestLocalization.ResManager
        End If
        ' Localizes the label text and caption before the form appears.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        swApp = Value
        assemblyDoc = oDocument
        AccessCode = strAccessCode
    End Sub
#End Region

#Region "Public Subs"
    Sub ShowForm()

        ' Shown modeless with the SolidWorks main frame as owner; showing it raises Shown, which
        ' starts AutoAssemble.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd()))

    End Sub
    ''' <summary>
    ''' Wraps the whole pass between StartRecordingUndoObject and FinishRecordingUndoObject, so
    ''' every component added or deleted on the way undoes as one step. It then rebuilds the
    ''' assembly and closes the form, which runs the FormClosed cleanup.
    ''' </summary>
    Private Sub AutoAssemble()

        assemblyDoc.Extension.StartRecordingUndoObject()
        AutoAssembleComponents()
        assemblyDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AutoAssemble"))
        assemblyDoc.EditRebuild3()
        Me.Close()
    End Sub
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Walks the manifold's cavities once and skips those whose component is already correctly
    ''' mated. For the rest it gathers orifice plug, orifice disk and valve file paths and hands
    ''' them to frmAssemblyInterface. Any exception not caught inside ends the whole pass with a
    ''' single message.
    ''' </summary>
    Private Function AutoAssembleComponents() As Boolean
        Try

            Dim bPlugValveAssembled As Boolean
            Dim strPlugValveCompID As String
            Dim vComponentArr As Object
            Dim strPlugValveList() As String
            Dim bStatus As Boolean
            Dim strFilePath As String
            Dim oManifoldComponents As Collection
            Dim i As Integer
            ' Used only as a helper for its cavity and assembly methods; this code never shows it.
            Dim frmAssemblyInterface As New frmAssemblyInterface(swApp, assemblyDoc, AccessCode)
            Dim CavityList As CavCollect
            Dim strOrificeDiskList() As String
            Dim strOrificePlugList() As String
            Dim bIsOrificeDisk As Boolean
            Dim CavColl As CavCollect
            Dim oComponent As Component2
            CavityList = New CavCollect()
            CADModelsTypeList = New SortedList(Of String, AssembleFileType)
            ' False asks for components at every level, not just the top level; the result is
            ' Nothing when the assembly has none.
            vComponentArr = assemblyDoc.GetComponents(False)
            If (IsNothing(vComponentArr)) Then
                MsgBox(resManager.GetString("NoManifoldFoundInTheAssembly"), MsgBoxStyle.Information, "MDTools 960")
                Return False
            End If
            Dim j As Integer
            ' The first component whose cavity list GetCavList can fill is taken as the manifold,
            ' and the remaining components are not checked. CavityList keeps that component's
            ' cavities.
            For j = LBound(vComponentArr) To UBound(vComponentArr)
                oComponent = vComponentArr(j)
                If frmAssemblyInterface.GetCavList(CavityList, oComponent, False) Then
                    manifoldComponent = oComponent
                    Exit For
                End If
            Next j
            ' When no component yields a cavity list the pass reports that no manifold was found
            ' and returns False; the form is then closed by AutoAssemble.
            If (manifoldComponent Is Nothing) Then
                MsgBox(resManager.GetString("NoManifoldFoundInTheAssembly"), MsgBoxStyle.Information, "MDTools 960")
                Return False
            End If
            ' Virtual cavity design is refused before any library or schematic data is read; Exit
            ' Function returns False.
            If (LayoutVariables.IsVirtualMode(swApp, manifoldComponent.GetModelDoc, False)) Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.Information, "MDTools")
                Exit Function
            End If
            Dim oLayoutVar As New LayoutVariables(swApp, manifoldComponent.GetModelDoc)
            Dim strLibraryPath As String = oLayoutVar.GetAssemblyLibraryPath
            oLayoutVar = Nothing
            ' Without at least one linked CAD file in the stored schematic there is nothing to
            ' place, so the pass stops here.
            If (PopulatePartModelLinkedCADFilesData(strLibraryPath)) Then
                Application.DoEvents()
            Else
                Exit Function
            End If

            'Material property
            If Not manifoldComponent Is Nothing Then
                Dim objMatProperty As Object
                ' The component's own appearance values are tried first; when it has none, the
                ' part document's values are used instead.
                objMatProperty = manifoldComponent.MaterialPropertyValues
                If (IsNothing(objMatProperty)) Then
                    Dim oPartDoc As ModelDoc2
                    oPartDoc = manifoldComponent.GetModelDoc
                    objMatProperty = oPartDoc.MaterialPropertyValues
                    oPartDoc = Nothing
                End If
                ' The values follow the SolidWorks layout of nine doubles with index 7 as
                ' transparency. The manifold is therefore applied fully opaque, while the array
                ' gets the original transparency back after the assignment.
                dManifoldMaterialProps(0) = objMatProperty(0)
                dManifoldMaterialProps(1) = objMatProperty(1)
                dManifoldMaterialProps(2) = objMatProperty(2)
                dManifoldMaterialProps(3) = objMatProperty(3)
                dManifoldMaterialProps(4) = objMatProperty(4)
                dManifoldMaterialProps(5) = objMatProperty(5)
                dManifoldMaterialProps(6) = objMatProperty(6)
                dManifoldMaterialProps(7) = 0
                dManifoldMaterialProps(8) = objMatProperty(8)
                manifoldComponent.MaterialPropertyValues = dManifoldMaterialProps
                dManifoldMaterialProps(7) = objMatProperty(7)
                assemblyDoc.GraphicsRedraw2()
            End If


            ' Lets the wait window repaint between the long SolidWorks calls.
            Application.DoEvents()


            ' Collection of components already in place, keyed by component ID, so
            ' IsAlreadyAssembled can skip or clean up each cavity.
            oManifoldComponents = GetExistingAssembledComponents(swApp, assemblyDoc, manifoldComponent, frmAssemblyInterface.GUIDCavityColl, InvalidCompColl)
            Application.DoEvents()
            For i = 1 To CavityList.Count
                ''------------
                ' If the cavity item is footprint and if its not "SUN" cavity item .. then assembly of this cavity item is not required.
                ' This will ignore assembly of all cavities except first cavity.
                '------------
                If (Not CavityList.Item(i).IsFootPrint) Or (CavityList.Item(i).CavityID = CavityList.Item(i).FootPrintID) Then
                    strPlugValveList = Nothing : strOrificePlugList = Nothing : strOrificeDiskList = Nothing : bIsOrificeDisk = False
                    ' Every chosen cavity gets a fresh copy of the full cavity list keyed by
                    ' CompID. If two cavities share a CompID, Add throws and the outer Catch ends
                    ' the pass.
                    CavColl = New CavCollect()
                    For j = 1 To CavityList.Count
                        Dim oCavInfo As CavityInfo
                        oCavInfo = New CavityInfo()
                        oCavInfo.Cavity = CavityList.Item(j).Cavity
                        oCavInfo.CavityID = CavityList.Item(j).CavityID
                        oCavInfo.CavityNameInLibrary = CavityList.Item(j).CavityNameInLibrary
                        oCavInfo.CavityType = CavityList.Item(j).CavityType
                        oCavInfo.CompID = CavityList.Item(j).CompID
                        oCavInfo.FootPrintID = CavityList.Item(j).FootPrintID
                        oCavInfo.IsFootPrint = CavityList.Item(j).IsFootPrint
                        oCavInfo.IsSunCavity = CavityList.Item(j).IsSunCavity
                        oCavInfo.IsXPort = CavityList.Item(j).IsXPort
                        oCavInfo.PortApplicationName = CavityList.Item(j).PortApplicationName
                        oCavInfo.Step0Angle = CavityList.Item(j).Step0Angle
                        oCavInfo.SunLSRadius = CavityList.Item(j).SunLSRadius
                        oCavInfo.CavityTypeForOrifice = CavityList.Item(j).CavityTypeForOrifice
                        oCavInfo.OrificeStartIndex = CavityList.Item(j).OrificeStartIndex
                        oCavInfo.ThreadedStepIndex = CavityList.Item(j).ThreadedStepIndex
                        CavColl.Add(oCavInfo, oCavInfo.CompID)
                    Next
                    ' frmAssemblyInterface uses this copy during the Assemble calls that follow.
                    frmAssemblyInterface.oCavInfoList = CavColl
                    strPlugValveCompID = CavityList.Item(i).CompID

                    ' A cavity whose component is mated correctly is skipped. An invalid one has
                    ' its parts deleted first and is then assembled again.
                    bPlugValveAssembled = IsAlreadyAssembled(strPlugValveCompID, oManifoldComponents)
                    If (bPlugValveAssembled) Then
                        Continue For
                    End If
                    ' Cross-port cavities take their part from the plug library, looked up by the
                    ' cavity's library name, rather than from the schematic's linked files.
                    If (CavityList.Item(i).IsXPort) Then
                        bStatus = CavityCheck(CavityList.Item(i).CavityNameInLibrary, strFilePath)
                        If (bStatus) Then
                            ' Orifice models in a cavity whose CavityTypeForOrifice is not 1, and
                            ' orifice disks in any cavity, are placed at once. An orifice plug in
                            ' a type 1 cavity is written to slot 0 of the valve list instead.
                            If (IsCADModelOrifice(swApp, assemblyDoc, strFilePath, bIsOrificeDisk, True)) Then
                                If (CavityList.Item(i).CavityTypeForOrifice <> 1) Then
                                    frmAssemblyInterface.AssembleOrifice(manifoldComponent, CavityList.Item(i), strFilePath, "", "", bIsOrificeDisk)
                                Else
                                    If (bIsOrificeDisk) Then
                                        frmAssemblyInterface.AssembleOrifice(manifoldComponent, CavityList.Item(i), strFilePath, "", "", bIsOrificeDisk)
                                    Else
                                        If strPlugValveList Is Nothing Then
                                            Array.Resize(strPlugValveList, 1)
                                        Else
                                            Array.Resize(strPlugValveList, strPlugValveList.Length + 1)
                                        End If
                                        strPlugValveList(0) = strFilePath
                                    End If
                                    '------------
                                    ' Storing valve cad file names ... 
                                    '------------

                                End If
                            Else
                                ' A non-orifice plug file replaces the whole valve list with this
                                ' single path.
                                ReDim strPlugValveList(0)
                                strPlugValveList(0) = strFilePath
                            End If
                        End If

                    Else
                        ' Fills the ByRef path arrays from this component's rows in
                        ' ComponentDataTable.
                        bStatus = ComponentPartModelCheck(CavityList.Item(i), strFilePath, strPlugValveList, strOrificePlugList, strOrificeDiskList)
                    End If

                    ' Three independent attempts follow: orifice plug, then orifice disk, then
                    ' valves. When a list was never filled it is Nothing, so indexing it throws
                    ' and the empty Catch moves on to the next attempt.
                    If (bStatus) Then
                        Try
                            frmAssemblyInterface.AssembleOrifice(manifoldComponent, CavityList.Item(i), strOrificePlugList(0), "", "", False)
                        Catch Ex As Exception

                        End Try
                        Try
                            frmAssemblyInterface.AssembleOrifice(manifoldComponent, CavityList.Item(i), strOrificeDiskList(0), "", "", True)
                        Catch Ex As Exception

                        End Try


                        Try
                            If strPlugValveList IsNot Nothing Then frmAssemblyInterface.AssembleComponent(manifoldComponent, CavityList.Item(i), strPlugValveList)
                        Catch Ex As Exception

                        End Try

                        ' Cleared so the next cavity starts with a blank ID and path.
                        strPlugValveCompID = ""
                        strFilePath = ""
                    End If

                End If

            Next i
            frmAssemblyInterface = Nothing
        Catch ex As Exception
            If (ShowMsg) Then
                MsgBox(resManager.GetString("FollowingErrorOccurred") & Environment.NewLine & ex.Message, , "MDTools 960")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the ID is in the collection with status OK. With status Invalid it
    ''' selects every part component recorded for it, deletes them in one EditDelete and returns
    ''' False, so the caller places the component again; selection and delete failures are ignored.
    ''' An ID not in the collection, or any other status, returns False.
    ''' </summary>
    Private Function IsAlreadyAssembled(ByVal CompID As String, ByVal AssembledCompColl As Collection) As Boolean
        IsAlreadyAssembled = False
        If (AssembledCompColl.Contains(CompID)) Then
            Dim assembCompInfo As AssembledComponent
            assembCompInfo = AssembledCompColl.Item(CompID)
            If (assembCompInfo.Status = MateStatus.OK) Then
                IsAlreadyAssembled = True
            ElseIf (assembCompInfo.Status = MateStatus.Invalid) Then
                Dim assemblyDocument As ModelDoc2
                If Not assembCompInfo.PartFiles Is Nothing Then
                    assemblyDocument = assemblyDoc
                    ' Clearing first keeps unrelated selections out of the delete; Select(True)
                    ' then appends each part to the selection.
                    assemblyDocument.ClearSelection2(True)
                    For Each PartFileInfo As PartFile In assembCompInfo.PartFiles
                        Try
                            PartFileInfo.CurComponent.Select(True)
                        Catch Ex As Exception

                        End Try
                    Next
                    Try
                        assemblyDocument.EditDelete()
                    Catch Exe As Exception

                    End Try

                End If
                IsAlreadyAssembled = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the manifold XML stored in the manifold part and builds ComponentDataTable from the
    ''' linked CAD files of each cavity's component. Returns True only when at least one file row
    ''' was added. Missing data, unreadable XML and any exception all return False.
    ''' </summary>
    Private Function PopulatePartModelLinkedCADFilesData(ByVal StrLibPath As String) As Boolean
        Try
            Dim strManifoldData As String
            Dim strText As String
            Dim i As Integer
            Dim strFile() As String
            ' This is empty when the part has no schematic attribute or reading it fails.
            strManifoldData = GetStoredManifoldDataHI(manifoldComponent.GetModelDoc2)
            If (strManifoldData <> "") Then
                oManifoldXML = New Manifold
                ' A failed parse leaves the function with its default value of False.
                If (Not oManifoldXML.ReadFromXMLString(strManifoldData)) Then
                    Exit Function
                End If
                ComponentDataTable = New DataTable("ComponentParts")
                ComponentDataTable.Columns.Add("ComponentID")
                ComponentDataTable.Columns.Add("PartFileName")
                ComponentDataTable.Columns.Add("PartFolderPath")
                ComponentDataTable.Columns.Add("CavityTypeForOrifice")
                Dim j As Integer = 0
                Dim k As Integer = 0
                Dim s As Integer
                Dim cavity As Cavity
                Dim bFlag As Boolean
                Dim linkedCADFiles As Collection
                For i = 1 To oManifoldXML.NumberOfCavities

                    cavity = oManifoldXML.GetCavity(i)
                    bFlag = True
                    ' A footprint cavity is kept only when it is the footprint's own cavity
                    ' (CavityID equals FootPrintID), which matches the filter used in
                    ' AutoAssembleComponents.
                    If (cavity.IsFootPrint) Then
                        If (cavity.CavityID <> cavity.FootPrintID) Then
                            bFlag = False
                        End If
                    End If
                    If (bFlag) Then
                        ReDim Preserve strFile(j)
                        strFile(j) = Trim(cavity.ComponentID)
                        j = j + 1
                        linkedCADFiles = cavity.ComponentProperties.LinkedCADFiles
                        If Not linkedCADFiles Is Nothing Then
                            For s = 1 To linkedCADFiles.Count
                                ' Rows are only ever appended, so k always indexes the row just
                                ' added. A cavity with two linked files fills rows k and k+1 and
                                ' leaves k two higher.
                                ComponentDataTable.Rows.Add()
                                ComponentDataTable.Rows(k).Item(0) = cavity.ComponentID
                                ComponentDataTable.Rows(k).Item(1) = linkedCADFiles(s).FileName
                                ' Tries the stored folder first, then the library path. If neither
                                ' file exists, the stored folder path is kept, so every row gets a
                                ' path even when the file is missing. With folder F, library L and
                                ' file N, where only L\N exists, the row holds L\N.
                                strText = FileIO.FileSystem.CombinePath(linkedCADFiles(s).FolderPath, linkedCADFiles(s).FileName)
                                If Not System.IO.File.Exists(strText) Then
                                    strText = FileIO.FileSystem.CombinePath(StrLibPath, linkedCADFiles(s).FileName)
                                    If Not System.IO.File.Exists(strText) Then
                                        strText = FileIO.FileSystem.CombinePath(linkedCADFiles(s).FolderPath, linkedCADFiles(s).FileName)
                                    End If
                                End If
                                ComponentDataTable.Rows(k).Item(2) = strText
                                k = k + 1
                            Next s
                        End If
                    End If

                Next i

                If (k > 0) Then
                    PopulatePartModelLinkedCADFilesData = True
                Else
                    PopulatePartModelLinkedCADFilesData = False
                End If
            Else
                If (ShowMsg) Then
                    MsgBox(resManager.GetString("HydrawSchematicDataDoesNotExist"), MsgBoxStyle.OkOnly, "MDTools 960")
                End If
                PopulatePartModelLinkedCADFilesData = False
            End If
        Catch ex As Exception
            PopulatePartModelLinkedCADFilesData = False
        End Try
    End Function

    ''' <summary>
    ''' Looks up every row for the cavity's component and sorts each file using IsCADModelOrifice.
    ''' Where CavityTypeForOrifice is not 1, orifice files go to the disk or plug list. Where it is
    ''' 1, disks go to the disk list and other orifice files to the valve list. Non-orifice files
    ''' always go to the valve list. Returns False when the component has no rows.
    ''' </summary>
    Private Function ComponentPartModelCheck(ByVal oCavityInfo As CavityInfo, ByRef PlugFile As String, ByRef strValveList() As String, ByRef strOrificePlugValveList() As String, ByRef strOrificeDiscValveList() As String) As Boolean
        ComponentPartModelCheck = False
        ' Single quotes are doubled for the filter expression, so the ID A'1 becomes the filter
        ' ComponentID = 'A''1'.
        Dim rows() As DataRow = ComponentDataTable.Select("ComponentID = '" & Replace(oCavityInfo.CompID, "'", "''") & "'")
        Dim i As Short, iOrificePlugIndex As Short, iOrificeDiscIndex As Short
        Dim bIsOrificeDisk As Boolean
        If (rows.Length > 0) Then
            i = 0
            iOrificePlugIndex = 0
            iOrificeDiscIndex = 0
            For Each row As DataRow In rows
                ' PlugFile is overwritten on every row, so after the loop it holds the last row's
                ' path.
                PlugFile = row.Item(2).ToString
                '---------------------------------------------------------------------------------
                'Check for Orifice and its type
                '--------------------------------------------------------------------------------------
                If (IsCADModelOrifice(swApp, assemblyDoc, PlugFile, bIsOrificeDisk, True)) Then
                    'CavityType = 1.0 is Threaded 
                    'CavityType = 2.0 is Valve
                    If (CDbl(oCavityInfo.CavityTypeForOrifice) <> 1.0) Then
                        '------------
                        ' Storing THREADED only orifice cad file names ... 
                        '------------
                        If (bIsOrificeDisk) Then
                            '------------
                            ' Storing Orifice disk only  cad file names ... 
                            '------------
                            If strOrificeDiscValveList Is Nothing Then
                                ' Array.Resize on Nothing creates a one-element array; otherwise
                                ' it grows the array by one and keeps the existing entries. The
                                ' index counter picks the slot to write.
                                Array.Resize(strOrificeDiscValveList, 1)
                            Else
                                Array.Resize(strOrificeDiscValveList, strOrificeDiscValveList.Length + 1)
                            End If
                            strOrificeDiscValveList(iOrificeDiscIndex) = PlugFile
                            iOrificeDiscIndex = iOrificeDiscIndex + 1
                        Else
                            '------------
                            ' Storing Orifice plug only  cad file names ... 
                            '------------
                            If strOrificePlugValveList Is Nothing Then
                                Array.Resize(strOrificePlugValveList, 1)
                            Else
                                Array.Resize(strOrificePlugValveList, strOrificePlugValveList.Length + 1)
                            End If
                            strOrificePlugValveList(iOrificePlugIndex) = PlugFile
                            iOrificePlugIndex = iOrificePlugIndex + 1
                        End If
                        ' Any orifice file found in a cavity that is not type 1 makes the result
                        ' True.
                        ComponentPartModelCheck = True

                    Else
                        If (bIsOrificeDisk) Then
                            '------------
                            ' Storing Orifice disk only  cad file names ... 
                            '------------
                            If strOrificeDiscValveList Is Nothing Then
                                Array.Resize(strOrificeDiscValveList, 1)
                            Else
                                Array.Resize(strOrificeDiscValveList, strOrificeDiscValveList.Length + 1)
                            End If
                            strOrificeDiscValveList(iOrificeDiscIndex) = PlugFile
                            iOrificeDiscIndex = iOrificeDiscIndex + 1
                        Else
                            '------------
                            ' Storing VALVE cad file names ... 
                            '------------
                            If strValveList Is Nothing Then
                                Array.Resize(strValveList, 1)
                            Else
                                Array.Resize(strValveList, strValveList.Length + 1)
                            End If

                            strValveList(i) = row.Item(2).ToString
                            i = i + 1
                        End If
                        ComponentPartModelCheck = True
                    End If

                Else
                    '--------------
                    ' Storing valve cad file names ... 
                    '--------------
                    If strValveList Is Nothing Then
                        Array.Resize(strValveList, 1)
                    Else
                        Array.Resize(strValveList, strValveList.Length + 1)
                    End If

                    ' The valve slot comes from i, which counts the rows written to the valve list.
                    ' The list's first row also sets PlugFile and makes the result True.
                    strValveList(i) = row.Item(2).ToString
                    If (i = 0) Then
                        PlugFile = row.Item(2).ToString
                        ComponentPartModelCheck = True
                    End If
                    i = i + 1
                End If
            Next row
        End If
    End Function

    ''' <summary>
    ''' Resolves a cavity's library name to a part file through the plug library at the layout's
    ''' library path and database unit. Returns True with PlugFile set when a non-empty path comes
    ''' back. Returns False when the name is unknown or the library cannot be opened; in that case
    ''' PlugFile is left unchanged.
    ''' </summary>
    Private Function CavityCheck(ByVal CavityItem As String, ByRef PlugFile As String) As Boolean
        Dim oPlugLibrary As VESTDatabaseutility960.PlugLibrary

        Dim oVarClass As New LayoutVariables(swApp, manifoldComponent.GetModelDoc2)
        Dim database_unit As String
        Dim strLibPath As String

        database_unit = oVarClass.GetDatabaseUnit(swApp, manifoldComponent.GetModelDoc2, True)
        ' The trailing backslash is stripped before the path reaches PlugLibrary.
        strLibPath = UnqualifyPath(Trim(oVarClass.LibraryPath))
        Try
            oPlugLibrary = New VESTDatabaseutility960.PlugLibrary(strLibPath, database_unit)
        Catch ex As Exception
            If (ShowMsg) Then
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbNewLine & resManager.GetString("SpecifyTheCorrectLibraryPath"), MsgBoxStyle.OkOnly, "MDTools 960")
            End If
            Exit Function
        End Try
        PlugFile = oPlugLibrary.GetFilePath(CavityItem)
        If (PlugFile = "") Then
            CavityCheck = False
        Else
            CavityCheck = True
        End If
        oPlugLibrary = Nothing
    End Function

    ''' <summary>
    ''' Drops one trailing backslash: "C:\Lib\" gives "C:\Lib", "C:\Lib\\" gives "C:\Lib\", and an
    ''' empty string comes back empty.
    ''' </summary>
    Function UnqualifyPath(spath As String) As String

        If Len(spath) > 0 AndAlso Strings.Right(spath, 1) = "\" Then
            UnqualifyPath = Strings.Left(spath, Len(spath) - 1)
        Else
            UnqualifyPath = spath
        End If
    End Function

    ''' <summary>
    ''' Returns the ManifoldData string parameter of the attribute feature named VESTSchematicData.
    ''' Returns an empty string when the feature is absent or any step throws, for example when the
    ''' feature has no such parameter.
    ''' </summary>
    Private Function GetStoredManifoldDataHI(ByVal oPartDoc As ModelDoc2) As String


        Dim myParameter As Parameter
        Dim myAttribute As Attribute
        Try
            ' The feature is checked on the passed document but read from the manifold component's
            ' document; the call in this class passes that same document.
            If (oPartDoc.FeatureByName("VESTSchematicData") Is Nothing) Then
                Return String.Empty
            End If

            myAttribute = manifoldComponent.GetModelDoc2.FeatureByName("VESTSchematicData").GetSpecificFeature2
            myParameter = myAttribute.GetParameter("ManifoldData")
            Return myParameter.GetStringValue
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
#End Region

#Region " Windows Event Handlers "
    ''' <summary>
    ''' After the form closes, brings the assembly and the SolidWorks frame back to the front,
    ''' ignoring failures, then drops the references. Because resManager is Shared, clearing it
    ''' affects every instance until the next constructor recreates it.
    ''' </summary>
    Private Sub AutoAssembleComponents_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            swApp.ActivateDoc(assemblyDoc.GetTitle())
        Catch ex As Exception
        End Try
        Try
            SetForegroundWindow(swApp.IFrameObject.GetHWnd)
        Catch ex As Exception
        End Try
        resManager = Nothing
        assemblyDoc = Nothing
        swApp = Nothing
    End Sub

    Private Sub AutoAssembleComponents_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Positions the window relative to SolidWorks before it first appears.
        SetDialogPosition(Me, swApp, False, False)
    End Sub

    ''' <summary>
    ''' Shown fires after the window is first displayed, so the wait label is visible while
    ''' AutoAssemble runs.
    ''' </summary>
    Private Sub AutoAssembleComponents_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        AutoAssemble()
    End Sub
#End Region

#Region " Public Shared Methods "
    ''' <summary>
    ''' Replaces the manager shared by every instance; FormClosed later clears it again.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)

        resManager = oResourceManager

    End Sub
#End Region


End Class
