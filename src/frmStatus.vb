Option Strict Off
Option Explicit On
Imports CommonFunctions
Imports System.Text
Imports System.Windows.Forms
Imports VestLocalization
Imports VESTReadCavityData960
Imports VESTReadCavityData960.Extensions
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Shows a borderless wait window over SolidWorks and, once it is displayed, places plugs from a
''' plug library into a manifold in the open assembly. The constructor stores the application and
''' assembly, and the Shown handler does all the work in one pass. That pass finds the manifold
''' component, asking to place one if the assembly is empty, and makes the manifold opaque. It then
''' inserts a plug into each cavity not already assembled, inside a single undo record, and reports
''' the cavities that have no plug file. FormClosed returns focus to the assembly and releases every
''' reference, including the shared resource manager.
''' </summary>
Public Class frmStatus
    Dim swApp As SldWorks
    Dim assemblyDoc As ModelDoc2
    Dim mathUtility As MathUtility
    ''' <summary>
    ''' Set only by the search in the Shown handler; the handler closes the form when it stays
    ''' Nothing.
    ''' </summary>
    Dim manifoldComponent As Component2
    Dim accessCode As String
    ''' <summary>
    ''' Exists only while the Shown handler runs its cavity loop, so GetFullPathOfPlugFile works
    ''' only during that time.
    ''' </summary>
    Dim plugLibrary As VESTDatabaseutility960.PlugLibrary
    Dim utility As Extensions.classes.Utility
    Dim layoutVariables As Extensions.classes.LayoutVariables

    ''' <summary>
    ''' Shared by all instances: SetResourceManager or the first constructor fills it, and
    ''' FormClosed clears it, so the next form builds a fresh one unless SetResourceManager is
    ''' called again.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' The SolidWorks fields are filled only when both arguments are non-null and the document is
    ''' an assembly; otherwise they stay Nothing.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal accessCode_ As String)

        InitializeComponent()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        If (Value Is Nothing = False And oDocument Is Nothing = False) Then
            ' The cast selects IModelDoc2.GetType, which returns the SolidWorks document type
            ' rather than the .NET runtime type.
            If (CType(oDocument, IModelDoc2).GetType() = swDocumentTypes_e.swDocASSEMBLY) Then
                swApp = Value
                assemblyDoc = oDocument
                mathUtility = swApp.GetMathUtility
                utility = New Extensions.classes.Utility
                layoutVariables = New Extensions.classes.LayoutVariables(swApp)
                accessCode = accessCode_
            End If
        End If
    End Sub

    Private Sub frmStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Refresh and DoEvents paint the "Please wait" label before the Shown handler starts its
        ' long blocking work.
        SetDialogPosition(Me, swApp, False, False)
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Public Sub ShowForm()
        ' Using the SolidWorks main frame as owner keeps this modeless window above SolidWorks.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub
    Public Function GetFullPathOfPlugFile(ByRef CavityName As String) As String
        GetFullPathOfPlugFile = plugLibrary.GetFilePath(CavityName)
    End Function
    ''' <summary>
    ''' If anything throws, the result stays Nothing, and Trim in the Shown handler turns that into
    ''' an empty string.
    ''' </summary>
    Public Function GetLibraryPath() As String
        Try
            Dim ThisFileLayoutVariables As New Extensions.classes.LayoutVariables()

            GetLibraryPath = ThisFileLayoutVariables.LibraryPath
            ThisFileLayoutVariables = Nothing
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Drops at most one trailing backslash, so "C:\Lib\" becomes "C:\Lib" and "C:\Lib\\" becomes
    ''' "C:\Lib\"; an empty or Nothing path is returned unchanged.
    ''' </summary>
    Function UnqualifyPath(ByRef spath As String) As String
        If Len(spath) > 0 Then
            If Strings.Right(spath, 1) = "\" Then
                UnqualifyPath = Strings.Left(spath, Len(spath) - 1)
            Else
                UnqualifyPath = spath
            End If
        Else
            UnqualifyPath = spath
        End If


    End Function
    Private Sub frmStatus_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Each step has its own Try, so a failure to activate the document does not stop
            ' SolidWorks from being brought to the front.
            Try
                swApp.ActivateDoc(assemblyDoc.GetTitle)
            Catch ex As Exception
            End Try
            Try
                SetForegroundWindow(swApp.IFrameObject.GetHWnd)
            Catch ex As Exception
            End Try
            assemblyDoc = Nothing
            swApp = Nothing
            mathUtility = Nothing
            manifoldComponent = Nothing
            utility = Nothing
            layoutVariables = Nothing
            resManager = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            GC.Collect()
        End Try
    End Sub

    Private Sub frmStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim invalidComponents As Collection
        Dim cavCounter As Integer
        Dim existingAssembledComponentsSet As Collection
        Dim libPath As String
        Dim currUOM As swLengthUnit_e
        Dim plugLibraryUOM As String
        Dim i As Integer
        Dim cavityCollection As CavCollect
        Dim cavInfo As CavityInfo
        Dim objCavityComponentModel As Component2
        Dim Materialprop As Object
        Dim AllComponentsInAssembly As Object
        Dim ex1 As System.Exception
        Dim swDoc As ModelDoc2
        Dim PartFilePath As String
        Dim PartFileObject() As String
        Dim PartFilePathFoot As String
        Dim PartFileObjectFoot() As String
        Dim undoRecording As Boolean

        Try

            cavityCollection = New CavCollect
            Dim assembleCav As New frmAssemblyInterface(swApp, assemblyDoc, accessCode)
            ' Late-bound through Option Strict Off; False asks for components at every level, and
            ' the call yields Nothing when the assembly is empty.
            AllComponentsInAssembly = assemblyDoc.GetComponents(False)
            If IsNothing(AllComponentsInAssembly) = True Then
                ' After a placement succeeds, the list is read again so the new manifold takes
                ' part in the search below.
                If PlaceManifoldInAssembly(CType(assemblyDoc, AssemblyDoc)) = False Then
                    Me.Close()
                    Exit Sub
                Else
                    swApp.ActivateDoc(assemblyDoc.GetTitle)
                    assemblyDoc.ViewZoomtofit2()
                    AllComponentsInAssembly = Nothing
                    AllComponentsInAssembly = assemblyDoc.GetComponents(False)
                End If
            End If

            ' The first pass calls GetCavList with True and the second with False; a component
            ' found only by the second pass is reported as having no port and the command stops.
            For i = LBound(AllComponentsInAssembly) To UBound(AllComponentsInAssembly)
                objCavityComponentModel = AllComponentsInAssembly(i)
                If assembleCav.GetCavList(cavityCollection, objCavityComponentModel, True) Then
                    manifoldComponent = objCavityComponentModel
                    Exit For
                End If
            Next
            If manifoldComponent Is Nothing Then
                For i = LBound(AllComponentsInAssembly) To UBound(AllComponentsInAssembly)
                    objCavityComponentModel = AllComponentsInAssembly(i)
                    If assembleCav.GetCavList(cavityCollection, objCavityComponentModel, False) Then
                        manifoldComponent = objCavityComponentModel
                        Exit For
                    End If
                Next
                If manifoldComponent Is Nothing Then
                    MsgBox(resManager.GetString("ThereIsNoManifoldInTheAssembly"), MsgBoxStyle.Information, "MDTools 960")
                Else
                    MsgBox(resManager.GetString("NoXPortFoundInTheManifold"), MsgBoxStyle.Information, "MDTools 960")
                End If
                Try
                    Me.Close()
                Catch ex1
                End Try
                Exit Sub
            End If
            If Extensions.classes.LayoutVariables.IsVirtualMode(swApp, manifoldComponent.GetModelDoc) Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.Information, "MDTools")
                Me.Close()
                Exit Sub
            End If


            If Not manifoldComponent Is Nothing Then
                ' The component's own material values are used when present, otherwise the part
                ' document's values are.
                Materialprop = manifoldComponent.MaterialPropertyValues
                If IsNothing(Materialprop) = True Then
                    With CType(manifoldComponent.GetModelDoc, ModelDoc2)
                        Materialprop = .MaterialPropertyValues
                    End With
                End If
                dManifoldMaterialProps(0) = Materialprop(0)
                dManifoldMaterialProps(1) = Materialprop(1)
                dManifoldMaterialProps(2) = Materialprop(2)
                dManifoldMaterialProps(3) = Materialprop(3)
                dManifoldMaterialProps(4) = Materialprop(4)
                dManifoldMaterialProps(5) = Materialprop(5)
                dManifoldMaterialProps(6) = Materialprop(6)
                ' In SolidWorks material value arrays, index 7 is transparency: the manifold is
                ' shown opaque, and afterwards dManifoldMaterialProps holds the original
                ' transparency again.
                dManifoldMaterialProps(7) = 0
                dManifoldMaterialProps(8) = Materialprop(8)
                manifoldComponent.MaterialPropertyValues = dManifoldMaterialProps
                dManifoldMaterialProps(7) = Materialprop(7)
                assemblyDoc.GraphicsRedraw2()
            End If
            Application.DoEvents()
            invalidComponents = New Collection
            ' Returns the existing plugs keyed by CompID, the key IsAlreadyAssembled looks up.
            existingAssembledComponentsSet = GetExistingAssembledComponents(swApp, assemblyDoc, manifoldComponent, assembleCav.GUIDCavityColl, invalidComponents)
            Application.DoEvents()

            cavInfo = New CavityInfo
            Application.DoEvents()
            ' Every insertion, and any deletion IsAlreadyAssembled makes, falls inside this
            ' record, so one undo named AssemblePlugs reverses the whole run.
            undoRecording = assemblyDoc.Extension.StartRecordingUndoObject()
            swDoc = manifoldComponent.GetModelDoc
            currUOM = layoutVariables.getMDToolsUnitOfMeasurement(swApp, swDoc)
            ' Any unit other than millimetres, such as centimetres or inches, selects the "Inch"
            ' library.
            If currUOM = swLengthUnit_e.swMM Then
                plugLibraryUOM = "MM"
            Else
                plugLibraryUOM = "Inch"
            End If
            libPath = UnqualifyPath(Trim(GetLibraryPath))
            plugLibrary = New VESTDatabaseutility960.PlugLibrary(libPath, plugLibraryUOM)
            ' Each missing library name is added on a new tab-indented line, and IsMissing records
            ' whether anything was added.
            Dim strMissingLib As String = resManager.GetString("PlugIsNotAssignedForFollowingCavities") & " : "
            Dim IsMissing As Boolean
            Dim ColNotAvail As Collection
            ColNotAvail = New Collection
            ' A footprint plug goes through the pattern placement, which takes its footprint's
            ' cavities from every cavity of the manifold.
            assembleCav.oCavInfoList = New CavCollect
            assembleCav.GetCavList(assembleCav.oCavInfoList, manifoldComponent, False)
            ' CavCollect is indexed from 1 to Count.
            For cavCounter = 1 To cavityCollection.Count
                cavInfo = cavityCollection.Item(cavCounter)

                ' Cavities whose plug is already mated correctly are skipped; plugs with invalid
                ' mates are deleted by IsAlreadyAssembled and inserted again here.
                If IsAlreadyAssembled(cavInfo.CompID, existingAssembledComponentsSet) = False Then
                    If cavInfo.IsFootPrint = False Then
                        PartFilePath = plugLibrary.GetFilePath(cavInfo.CavityNameInLibrary)
                        If Trim(PartFilePath) = "" Then
                            ' The "Name-" key makes each missing name appear once, even when
                            ' several cavities share it.
                            If ColNotAvail.Contains("Name-" & cavInfo.CavityNameInLibrary) = False Then
                                IsMissing = True
                                strMissingLib = strMissingLib & vbCrLf & vbTab & cavInfo.CavityNameInLibrary
                                ColNotAvail.Add(cavInfo.CavityNameInLibrary, "Name-" & cavInfo.CavityNameInLibrary)
                            End If
                        Else
                            ReDim PartFileObject(0)
                            PartFileObject(0) = PartFilePath
                            ' AssembleComponent receives the plug path as a one-element array.
                            assembleCav.AssembleComponent(manifoldComponent, cavInfo, PartFileObject)
                        End If
                    Else
                        ' A footprint cavity gets a plug only when its footprint group holds
                        ' exactly one DH cavity and no CV cavity.
                        If IsCavityFootPrint(cavInfo.FootPrintID, cavityCollection) = False Then
                            PartFilePathFoot = plugLibrary.GetFilePath(cavInfo.CavityNameInLibrary)
                            If Trim(PartFilePathFoot) = "" Then
                                If ColNotAvail.Contains("Name-" & cavInfo.CavityNameInLibrary) = False Then
                                    IsMissing = True
                                    strMissingLib = strMissingLib & vbCrLf & vbTab & cavInfo.CavityNameInLibrary
                                    ColNotAvail.Add(cavInfo.CavityNameInLibrary, "Name-" & cavInfo.CavityNameInLibrary)
                                End If
                            Else
                                ReDim PartFileObjectFoot(0)
                                PartFileObjectFoot(0) = PartFilePathFoot
                                assembleCav.AssembleComponent(manifoldComponent, cavInfo, PartFileObjectFoot)
                            End If
                        End If
                    End If

                End If
            Next
            plugLibrary = Nothing
            ColNotAvail.Clear()
            ColNotAvail = Nothing
            ' The selection is cleared so nothing chosen during insertion stays selected after the
            ' undo record closes.
            assemblyDoc.ClearSelection2(True)
            assemblyDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AssemblePlugs"))
            If IsMissing Then
                MsgBox(strMissingLib, MsgBoxStyle.Information, resManager.GetString("AssemblePlugs"))
            End If
            Me.Close()
        Catch ex1
            ' An error after the undo record started still closes the record.
            If undoRecording Then assemblyDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AssemblePlugs"))
            MsgBox(ex1.Message(), MsgBoxStyle.Critical, resManager.GetString("AssemblePlugs"))
            Me.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Returns True only for a CompID present with MateStatus.OK. An Invalid entry has its part
    ''' components selected together and deleted, then returns False. Any other status, or an absent
    ''' key, returns False without deleting.
    ''' </summary>
    Private Function IsAlreadyAssembled(ByVal CompID As String, ByVal AssembledCompColl As Collection) As Boolean
        IsAlreadyAssembled = False
        Dim singleAssembledComponent As AssembledComponent
        If AssembledCompColl.Contains(CompID) = True Then
            singleAssembledComponent = AssembledCompColl.Item(CompID)
            If singleAssembledComponent.Status = MateStatus.OK Then
                IsAlreadyAssembled = True
            ElseIf singleAssembledComponent.Status = MateStatus.Invalid Then
                If Not singleAssembledComponent.PartFiles Is Nothing Then
                    With assemblyDoc
                        .ClearSelection2(True)
                        For Each partfile As PartFile In singleAssembledComponent.PartFiles
                            Try
                                ' A part that cannot be selected is skipped, and the delete still
                                ' runs on the others.
                                partfile.CurComponent.Select(True)
                            Catch ex As Exception
                            End Try
                        Next
                        Try
                            .EditDelete()
                        Catch ex As Exception

                        End Try
                    End With
                End If
                IsAlreadyAssembled = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True once the chosen file has been added, which tells the Shown handler to read the
    ''' component list again; declining either prompt returns False.
    ''' </summary>
    Private Function PlaceManifoldInAssembly(ByVal oAssDoc As AssemblyDoc) As Boolean
        If MsgBox(resManager.GetString("ThereIsNoManifoldInTheAssembly") & vbCrLf & resManager.GetString("DoYouWantToPlaceAManifoldInAssembly"), MsgBoxStyle.YesNo, "MDTools 960") = MsgBoxResult.Yes Then
            If OpenSldPrtDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim errors As Integer
                Dim sPathName As String
                sPathName = OpenSldPrtDialog.FileName
                ' The file is opened silently first so that AddComponent4 finds the model already
                ' loaded; the extension decides whether it opens as an assembly or a part.
                If sPathName.ToLower().EndsWith("SLDASM".ToLower()) Then
                    swApp.OpenDocSilent(sPathName, swDocumentTypes_e.swDocASSEMBLY, errors)
                Else
                    swApp.OpenDocSilent(sPathName, swDocumentTypes_e.swDocPART, errors)
                End If
                ' An empty configuration name and the point -1, -1, -1 are passed as placement
                ' arguments.
                oAssDoc.AddComponent4(OpenSldPrtDialog.FileName, "", -1, -1, -1)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Counts the footprint cavities that share this footprint ID, by type DH or CV, ignoring case.
    ''' Only a match of exactly one DH and zero CV returns False: DH=1, CV=0 gives False, while
    ''' DH=1, CV=1 or DH=2, CV=0 gives True. An empty collection leaves the default False.
    ''' </summary>
    Private Function IsCavityFootPrint(ByVal cavityFootprintId As String, ByVal oColl As CavCollect) As Boolean
        Dim iDH As Integer = 0
        Dim iCV As Integer = 0
        Dim oCav As New CavityInfo
        If oColl.Count >= 1 Then
            For jindex As Integer = 1 To oColl.Count
                oCav = oColl.Item(jindex)
                ' Both IDs are lowercased, so the footprint IDs match ignoring case.
                If oCav.FootPrintID.ToLower() = cavityFootprintId.ToLower() And oCav.IsFootPrint = True Then
                    If oCav.CavityType.ToLower() = "DH".ToLower Then
                        iDH += 1
                    End If
                    If oCav.CavityType.ToLower() = "CV".ToLower Then
                        iCV += 1
                    End If
                End If
            Next
            If iDH = 1 And iCV = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Replaces the resource manager for every instance; call it before constructing the form,
    ''' because FormClosed resets it to Nothing.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

End Class
