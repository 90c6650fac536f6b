Imports VestLocalization
Imports VESTLockCheck960
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math

''' <summary>
''' Tags each placed component with its cavity GUID and an assembly order in a registered attribute,
''' then reads those tags back to group components per cavity with a mate status, and moves orifice
''' parts of footprint cavities into per-port groups. GetFaceInCavityFeature moves and rotates a
''' cavity's tessellated faces so that its axis runs along the first coordinate, then picks the flat
''' face or circular edge at a given step depth as a mate target. Orifice CAD models are classified
''' by a marker feature, cached by lower-cased path in CADModelsTypeList, and checked against the
''' cavity type. Commands are gated by an access code or a lock check. Small helpers parse
''' fractional sizes, compare values within tolerances and pad text columns with tabs.
''' </summary>
Module Globals

    Public formLoaded As Boolean = False
    ''' <summary>
    ''' Caption of the information message boxes that GetFaceInCavityFeature shows when cavity data
    ''' cannot be read or is too old.
    ''' </summary>
    Public Const DIALOGCAPTION As String = "MDTools 960"
    Public Const LB_FINDSTRING As Short = 399
    Public strSelectedFile As String
    Public Const Pi As Double = 3.14159265358979

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function SetFocusA Lib "user32" Alias "SetFocus" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' OK is 0, so a newly created PartFile structure starts as OK until
    ''' GetExistingAssembledComponents reads its mates.
    ''' </summary>
    Public Enum MateStatus
        OK = 0
        Invalid
    End Enum

    ''' <summary>
    ''' One group per cavity key. CompID is the key used in the grouping Collection, and CavGUID is
    ''' the cavity GUID read from the component attribute. Because this is a structure kept in a
    ''' Collection, reading it back gives a copy. PartFiles is a List reference, though, so parts
    ''' added or removed through that copy reach the stored group.
    ''' </summary>
    Public Structure AssembledComponent

        Public CompID As String
        Public CavGUID As String
        Public PartFiles As List(Of PartFile)

        ''' <summary>
        ''' Returns Invalid - If anyone of the component not having EMPTY Mate status else OK
        ''' </summary>
        Public Function Status() As MateStatus
            ' A PartFiles of Nothing counts as Invalid, while an empty list has no Invalid part
            ' and so returns OK.
            If PartFiles Is Nothing Then
                Return MateStatus.Invalid
            End If

            For Each curComp As PartFile In PartFiles
                If curComp.Status = MateStatus.Invalid Then
                    Return MateStatus.Invalid
                End If
            Next
            Return MateStatus.OK
        End Function

    End Structure

    ''' <summary>
    ''' Orders a cavity's parts by ascending AssemblyOrder, and parts with equal orders by Path
    ''' using VB string comparison under the project's Option Compare setting. Equal order and equal
    ''' path compare as 0. For example, orders 2, 1, 1 where the two ones have paths b and a sort to
    ''' 1/a, 1/b, 2.
    ''' </summary>
    Private Class PartFileComparer
        Implements IComparer(Of PartFile)

        Public Function Compare(ByVal x As PartFile, ByVal y As PartFile) As Integer Implements System.Collections.Generic.IComparer(Of PartFile).Compare
            If x.AssemblyOrder > y.AssemblyOrder Then
                Return 1
            ElseIf x.AssemblyOrder < y.AssemblyOrder Then
                Return -1
            Else
                If x.Path > y.Path Then
                    Return 1
                ElseIf x.Path < y.Path Then
                    Return -1
                End If
            End If
            Return 0
        End Function

    End Class

    ''' <summary>
    ''' One placed component. Path is its model file and CurComponent the live assembly component.
    ''' Status comes from its mates, AssemblyOrder from the attribute written by SaveProperty, and
    ''' PartFileType from the orifice marker check.
    ''' </summary>
    Public Structure PartFile
        Public Path As String
        Public CurComponent As Component2
        Public Status As MateStatus
        Public AssemblyOrder As Integer
        Public PartFileType As AssembleFileType
    End Structure

    ''' <summary>
    ''' ValidateOrificeCADModel turns its cavity-type text into this enum with CInt, so the declared
    ''' positions matter: 0 is CVExPortsWithOrifice, 1 CVExPortsWithOutOrifice, 2 TwoPortOrifice and
    ''' 3 UnMergedOrifice. Reordering the members changes which models are accepted.
    ''' </summary>
    Public Enum CavityTypeOrifice
        CVExPortsWithOrifice            'TWO PIECE'
        CVExPortsWithOutOrifice         'SINGLE PIECE'
        TwoPortOrifice                  'ORIFICE IS DEFIND IN 2 PIECES'
        UnMergedOrifice
    End Enum

    ''' <summary>
    ''' Set from CheckComponentIsOrifice. A model carrying the orifice marker feature is OrificeDisc
    ''' when its REFFEATUREID parameter reads OrificeDisc, and OrificePlug otherwise. Every model
    ''' without the marker is OtherType.
    ''' </summary>
    Public Enum AssembleFileType
        OrificePlug         'SINGLE PIECE ORIFICE OR BLASTED PLUG'
        OrificeDisc         'DISC ASSEMBLY PART-1 FOR TWO PIECE ORIFICE'
        OtherType           'OTHER SCREWS OR PLUG SCREW'
    End Enum

    Private oresManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Title passed to the lock check in IsOperationAllowed. It is built once, when the module is
    ''' first used, from the localized EvalVersion string.
    ''' </summary>
    Private CavityLimitMsgTitle As String = "MDTools" & (oresManager.GetString("EvalVersion"))

    Public dManifoldMaterialProps(8) As Double
    ''' <summary>
    ''' Parameter names of the attribute definition. PropNameCavityGUID holds the cavity GUID as a
    ''' string and PropNameAssemblyOrder the assembly order as a double. SaveProperty, GetAttributeDef
    ''' and GetPropertyValue must all use the same names.
    ''' </summary>
    Public Const PropNameCavityGUID As String = "CavityGUID"
    Public Const PropNameAssemblyOrder As String = "AssemblyOrder"
    Public Const PropNameFree1 As String = "Free1"
    ''' <summary>
    ''' Cache from lower-cased model path to its AssembleFileType, shared by ValidateOrificeCADModel
    ''' and IsCADModelOrifice so that each model file is opened only once. Nothing in this module
    ''' creates it, so it must be assigned before either function is called. Models that fail to
    ''' open are not added and are tried again on the next call.
    ''' </summary>
    Friend CADModelsTypeList As SortedList(Of String, AssembleFileType)

    ''' <summary>
    ''' Writes the cavity GUID and assembly order onto a component. It reuses the attribute instance
    ''' already found on the component, so a repeat call overwrites the old tag instead of adding a
    ''' second one. Every failure, including a missing parameter, is swallowed, so the caller gets
    ''' no sign when nothing was written.
    ''' </summary>
    Public Sub SaveProperty(ByVal swApp As SldWorks, ByVal oAssDoc As ModelDoc2, ByRef oComp As Component2, ByVal CavityGUID As String, ByVal AssemblyOrder As Integer)
        Try
            Dim attribute As Attribute = Nothing
            Dim attributedef As AttributeDef = GetAttributeDef(swApp)
            attribute = CType(oComp.FindAttribute(attributedef, 0), Attribute)
            If attribute Is Nothing Then

                ' With no instance yet, tries the names VESTAssemblyData1 to VESTAssemblyData100
                ' in turn until CreateInstance5 returns one, passing over names that throw. If all
                ' hundred fail, attribute stays Nothing and nothing is written.
                Dim iAttributeIndex As Integer = 1
                While attribute Is Nothing And iAttributeIndex <= 100
                    Try
                        attribute = attributedef.CreateInstance5(oAssDoc, oComp, "VESTAssemblyData" + iAttributeIndex.ToString, 1, 2)
                    Catch ex As Exception
                    End Try
                    iAttributeIndex = iAttributeIndex + 1
                End While

            End If

            If (attribute IsNot Nothing) Then
                Dim parameter As Parameter
                Dim bValue As Boolean
                parameter = attribute.GetParameter(PropNameCavityGUID)
                bValue = parameter.SetStringValue(CavityGUID)
                ' The order is written with SetDoubleValue and read back in GetPropertyValue with
                ' CInt, so 2 is stored as 2.0 and comes back as 2.
                parameter = attribute.GetParameter(PropNameAssemblyOrder)
                bValue = parameter.SetDoubleValue(AssemblyOrder)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Defines the attribute type with its three parameters, registers it and returns the
    ''' definition that FindAttribute and CreateInstance5 work with. SaveProperty and
    ''' GetPropertyValue call this on every use, so the definition is rebuilt and registered again
    ''' each time.
    ''' </summary>
    Public Function GetAttributeDef(ByVal swApp As SldWorks) As AttributeDef
        Dim iAttrDef As AttributeDef = swApp.DefineAttribute("VESTDefineAssemblyData")
        Dim bRet As Boolean

        bRet = iAttrDef.AddParameter(PropNameCavityGUID, 1, 0, 0)
        bRet = iAttrDef.AddParameter(PropNameAssemblyOrder, 2, 0, 0)
        bRet = iAttrDef.AddParameter(PropNameFree1, 1, 0, 0)
        bRet = iAttrDef.Register

        Return iAttrDef
    End Function

    ''' <summary>
    ''' Reads back what SaveProperty wrote: it returns the cavity GUID and passes the assembly order
    ''' out. A component without the attribute, or any exception, gives an empty string and order 0.
    ''' GetExistingAssembledComponents treats that as a component not placed by this tool and
    ''' ignores it.
    ''' </summary>
    Public Function GetPropertyValue(ByVal swApp As SldWorks, ByVal oAssDoc As ModelDoc2, ByVal oComp As Component2, ByRef AssemblyOrder As Integer) As String
        Try
            Dim parameter As Parameter
            Dim attribute As Attribute = CType(oComp.FindAttribute(GetAttributeDef(swApp), 0), Attribute)
            If (attribute IsNot Nothing) Then
                parameter = attribute.GetParameter(PropNameAssemblyOrder)
                AssemblyOrder = CInt(parameter.GetDoubleValue)
                parameter = attribute.GetParameter(PropNameCavityGUID)
                Return parameter.GetStringValue
            Else
                AssemblyOrder = 0
                Return String.Empty
            End If
        Catch ex As Exception
            AssemblyOrder = 0
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    '''  RETURNS VALID ASSEMBLED COMPONENTS. SO ONE COMP DATA CAN HAVE MULTIPLE COMPONENTS. INVALID COMPONENTS WILL BE STORED IN InvalidComps
    '''  CALLER MUST FREE MEMORY FOR InvalidComps OBJECT
    ''' </summary>
    Public Function GetExistingAssembledComponents(ByVal swApp As SldWorks, ByVal oAssDoc As AssemblyDoc, ByVal oManifoldComp As Component2, ByVal GUIDCavityColl As Collection, ByRef InvalidCompColl As Collection) As Collection
        ' Scans the assembly's components and skips both the manifold and any component whose
        ' attribute has no cavity GUID. The rest are grouped in a Collection keyed by cavity ID,
        ' and each group's parts are kept sorted. Tagged components whose GUID is not in
        ' GUIDCavityColl, or whose cavity yields no ComponentID, go to InvalidCompColl instead.
        Dim cavColl As New Collection
        Dim curOrder As Integer
        Dim comp As Object = Nothing

        ' InvalidCompColl is ByRef. Any collection passed in is emptied and replaced by a new one,
        ' so the caller always gets back a fresh object holding only this scan's rejects.
        If Not (InvalidCompColl Is Nothing) Then
            Try
                InvalidCompColl.Clear()
                InvalidCompColl = Nothing
            Catch ex As Exception
            End Try
        End If
        InvalidCompColl = New Collection

        ' GetComponents(True) returns only top-level components, so parts inside sub-assemblies
        ' are never grouped. The manifold is recognised by matching Name2.
        comp = oAssDoc.GetComponents(True)
        If Not (comp Is Nothing) Then
            For iComp As Integer = LBound(comp) To UBound(comp)
                Dim oCec As Component2 = comp(iComp)
                Dim CavGuid As String
                If oCec.Name2 <> oManifoldComp.Name2 Then
                    CavGuid = GetPropertyValue(swApp, oAssDoc, oCec, curOrder).Trim()
                    If CavGuid <> String.Empty Then
                        Dim CurPartFile As New PartFile
                        CurPartFile.AssemblyOrder = curOrder

                        ' A component with no mates at all is Invalid. Otherwise it starts as OK,
                        ' and any Mate2 reporting a nonzero error code makes it Invalid. Mate
                        ' objects of other types are not examined.
                        Dim oMates As Object = oCec.GetMates()
                        If (oMates Is Nothing) Then
                            CurPartFile.Status = MateStatus.Invalid
                        Else
                            CurPartFile.Status = MateStatus.OK
                            For Each oMate As Object In oMates
                                If TypeOf (oMate) Is Mate2 Then
                                    Dim oMate2 As Mate2 = oMate
                                    Dim errcode As Boolean = False
                                    If (oMate2.GetErrorCode2(errcode) <> 0) Then
                                        CurPartFile.Status = MateStatus.Invalid
                                    End If
                                End If
                            Next
                        End If
                        CurPartFile.CurComponent = oCec
                        CurPartFile.Path = oCec.GetPathName()
                        Dim CavId As String = String.Empty
                        Dim bIsOrificeDisc As Boolean = False
                        Dim bIsDisc As Boolean = False
                        Try
                            ' The component's model is classified by its orifice marker. If that
                            ' check throws, the part is treated as OtherType.
                            If Globals.CheckComponentIsOrifice(oCec.GetModelDoc2(), bIsDisc) Then
                                If (bIsDisc) Then
                                    CurPartFile.PartFileType = AssembleFileType.OrificeDisc
                                Else
                                    CurPartFile.PartFileType = AssembleFileType.OrificePlug
                                End If
                                bIsOrificeDisc = True
                            Else
                                CurPartFile.PartFileType = AssembleFileType.OtherType
                            End If

                        Catch ex As Exception
                            CurPartFile.PartFileType = AssembleFileType.OtherType
                        End Try


                        ' Orifice parts in a footprint cavity are keyed by ComponentID plus port
                        ' name, so C12 and P2 give C12-P2 and each port forms its own group. All
                        ' other parts use ComponentID alone. A GUID missing from GUIDCavityColl
                        ' throws here and leaves CavId empty.
                        Try
                            If bIsOrificeDisc And CType(GUIDCavityColl(CavGuid), VESTReadCavityData960.Extensions.classes.CavityData).IsFootPrint Then
                                CavId = GUIDCavityColl(CavGuid).ComponentID & "-" & GUIDCavityColl(CavGuid).PortApplicationName
                            Else
                                Try
                                    CavId = GUIDCavityColl(CavGuid).ComponentID
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex As Exception

                        End Try

                        ' Collection keys are matched without regard to case, so IDs that differ
                        ' only in case join one group. An existing group receives the part through
                        ' its shared PartFiles list and is then resorted. A new group starts with
                        ' just this part.
                        If CavId <> String.Empty Then
                            If cavColl.Contains(CavId) Then
                                cavColl(CavId).PartFiles.Add(CurPartFile)

                                Try
                                    cavColl(CavId).PartFiles.Sort(New PartFileComparer)
                                Catch ex As Exception
                                End Try
                            Else
                                Dim item As New AssembledComponent
                                item.PartFiles = New List(Of PartFile)
                                item.PartFiles.Add(CurPartFile)
                                item.CavGUID = CavGuid
                                item.CompID = CavId
                                cavColl.Add(item, CavId)
                            End If

                        Else
                            ' Tagged components whose cavity could not be resolved are handed back
                            ' here for the caller to handle.
                            InvalidCompColl.Add(oCec)

                        End If

                    End If
                End If
            Next
        End If
        Return cavColl
    End Function

    ''' <summary>
    ''' Returns the highest step index from 0 to 12 that has a nonzero diameter and a depth no
    ''' greater than DepthVal plus the step-0 depth plus the tolerance, or 0 if none qualifies.
    ''' DepthVal is therefore measured from the step-0 depth. Steps 1 to 11 store depths relative to
    ''' step 0, so that depth is added back to them, while steps 0 and 12 are used as stored.
    ''' Example: step-0 depth 10 and DepthVal 5 give a limit of 15. Step 3 at 4 (14) qualifies, step
    ''' 5 at 6 (16) does not, so 3 is returned.
    ''' </summary>
    Public Function GetPrevStepIndexAtThisDepth(ByVal oCavityData As VESTReadCavityData960.Extensions.classes.CavityData, ByVal DepthVal As Double, Optional ByVal tolerenceValue As Double = 0.0) As Short
        Dim curdepth As Double

        DepthVal += EvaluateToDouble(oCavityData.GetCircleDepth(0))
        Dim PrevStepIndex As Short = 0

        For i = 0 To 12

            ' A step whose values throw while being read is skipped and does not end the scan.
            Try
                If EvaluateToDouble(oCavityData.GetCircleDia(i)) <= 0 Then
                    Continue For
                End If


                If i = 0 Or i = 12 Then
                    curdepth = EvaluateToDouble(oCavityData.GetCircleDepth(i))
                Else
                    curdepth = EvaluateToDouble(oCavityData.GetCircleDepth(i)) + EvaluateToDouble(oCavityData.GetCircleDepth(0))
                End If


                If curdepth <= DepthVal + tolerenceValue Then
                    PrevStepIndex = i
                End If

            Catch ex As Exception

            End Try

        Next

        Return PrevStepIndex
    End Function

    ''' <summary>
    ''' Walks down from index-1 to the nearest step with a nonzero diameter. It returns -1 for index
    ''' 0 or when every lower step is empty. For example, with diameters set only at steps 0 and 3,
    ''' index 5 gives 3 and index 3 gives 0.
    ''' </summary>
    Private Function PrevStepIndex(ByVal oCavity As VESTReadCavityData960.Extensions.classes.CavityData, ByVal index As Integer) As Integer
        If index = 0 Then
            Return -1
        End If

        For i As Integer = index - 1 To 0 Step -1
            If EvaluateToDouble(oCavity.GetCircleDia(i)) <> 0 Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Parses a size string. Empty gives 0, a plain number is converted directly, a mixed fraction
    ''' such as 1-1/2 gives 1.5, and a simple fraction such as 3/4 gives 0.75. A negative number
    ''' such as -2 passes IsNumeric first, so its hyphen never reaches the split. Any string that
    ''' fits none of these forms throws and returns 0, so a bad entry reads like an empty step.
    ''' </summary>
    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        Select Case CDia
            Case ""
                Return 0
            Case Else
                If IsNumeric(CDia) Then
                    Return CDbl(CDia)
                ElseIf Not IsNumeric(CDia) Then
                    Try
                        Dim Val() As String = Split(CDia, "-")
                        Dim Val1 As String
                        Dim Val2 As String
                        ' Exactly one hyphen means a whole part followed by a fraction. With two
                        ' or more hyphens the text falls through to the simple-fraction parse,
                        ' where CDbl fails on the hyphens and 0 is returned.
                        If UBound(Val) = 1 Then
                            Dim one As String = Val(0)
                            Val = Split(Val(1), "/")
                            Val1 = Val(0)
                            Val2 = Val(1)
                            Return CDbl(one) + (CDbl(Val1) / CDbl(Val2))
                        End If

                        ' Only the first two pieces of the split on slash are used, so 1/2/4 reads
                        ' as 0.5.
                        Val = Split(CDia, "/")
                        Val1 = Val(0)
                        Val2 = Val(1)
                        Return (CDbl(Val1) / CDbl(Val2))

                    Catch ex As Exception
                        Return 0
                    End Try
                End If
        End Select
    End Function

    ''' <summary>
    ''' Finds the mate target in a cavity feature at step StepIndex. With isEdge False it looks for
    ''' a flat face whose whole extent along the cavity axis sits at the step depth, returned in
    ''' oSelFace. With isEdge True it looks for a circular edge at that depth with the step's
    ''' radius, returned in oSelEdge. oSelFace and oSelEdge are not reset here, so they must arrive
    ''' as Nothing. A cavity feature with a nonzero error code returns False without any message.
    ''' </summary>
    Public Function GetFaceInCavityFeature(ByRef oApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oCavity As Feature, ByVal oPartDoc As SolidWorks.Interop.sldworks.PartDoc, ByRef oSelFace As Face2, Optional ByRef isEdge As Boolean = False, Optional ByRef oSelEdge As Edge = Nothing, Optional ByVal StepIndex As Short = 0) As Boolean
        Dim oCavityData As VESTReadCavityData960.Extensions.classes.CavityData
        Dim oMU As MathUtility
        oMU = oApp.GetMathUtility
        If (oCavity.GetErrorCode() = 0) Then
            'TO CHECK COMPONENT TRANSFORM BY CAVITY
            Dim mtTransofrm As MathTransform

            Dim oCavitySketchFeat As Feature
            Dim oCavityAxis As MathVector
            Dim swEntity As Entity

            oCavitySketchFeat = oCavity.GetFirstSubFeature()
            Dim odatCavitySKDef As Sketch = oCavitySketchFeat.GetSpecificFeature2
            mtTransofrm = odatCavitySKDef.ModelToSketchTransform
            oCavitySketchFeat = Nothing
            odatCavitySKDef = Nothing


            '****************************************************||
            '**********************#CHECK AXIS*******************|| Rotate transforms Around X or Y axis.
            '****************************************************||

            Dim tmpUnitArray() As Double
            Dim tempTransform As MathTransform

            Dim Max As Double

            Dim MaxZ As Double

            Dim swUtil As VESTReadCavityData960.Extensions.classes.Utility = New VESTReadCavityData960.Extensions.classes.Utility
            Dim oLayoutVariables As VESTReadCavityData960.Extensions.classes.LayoutVariables = New VESTReadCavityData960.Extensions.classes.LayoutVariables(Nothing, Nothing)
            Dim iCurUnit As Integer
            ' Measured extents are converted into the document's database unit, millimetres when
            ' it reports MM and inches otherwise, so that they can be compared with Max, which is
            ' built from the cavity's own depth values.
            If (oLayoutVariables.GetDatabaseUnit(oApp, oPartDoc, True) = "MM") Then iCurUnit = swLengthUnit_e.swMM Else iCurUnit = swLengthUnit_e.swINCHES
            oLayoutVariables = Nothing

            ' The cavity data is created with metres as its unit. If it cannot be prepared, or the
            ' cavity version is below 2, a message is shown and the function returns False.
            oCavityData = New VESTReadCavityData960.Extensions.classes.CavityData(oApp, oCavity, oPartDoc, swLengthUnit_e.swMETER)
            If (oCavityData.PrepareCavityForRead) Then
                If (oCavityData.CavityVersion >= 2) Then
                    '1] Check for Max location of cordinates and transfer Cavity

                    If (isEdge = False) Then


                        ' Max is the target depth measured from the cavity centre. It is the step
                        ' depth, plus the step-0 depth for steps 1 to 11 (whose depths are
                        ' relative to step 0), plus the depth of circle LSCircleNumber when
                        ' IsSunCavity is set. For example, step 3 at 4 with step 0 at 10 gives 14.
                        If (oCavityData.IsSunCavity = True) Then
                            Max = swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(oCavityData.LSCircleNumber)) + swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(StepIndex))

                            If (StepIndex > 0) And (StepIndex < 12) Then
                                Max = Max + swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0))
                            End If

                        Else
                            Max = swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(StepIndex))
                            If (StepIndex > 0) And (StepIndex < 12) Then
                                Max = Max + swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0))
                            End If

                        End If
                    Else
                        ' Edge mode uses the plain step depth whether or not IsSunCavity is set.
                        Max = swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(StepIndex))
                        If (StepIndex > 0) And (StepIndex < 12) Then
                            Max = Max + swUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0))
                        End If

                        ' adding this code as for cavity all 12 depth is set to Zero
                        MaxZ = swUtil.EvaluateCircleDia(oCavityData.GetCircleDia(StepIndex)) / 2
                        ' MaxZ is the step radius, half its diameter, and is used only for edge
                        ' matching. If the step depth rounds to zero, circle 1 is used instead
                        ' when it has a diameter, otherwise circle 12, and both depth and radius
                        ' are taken from that circle.
                        If (Math.Round(Max, 4) = 0) Then
                            If (swUtil.EvaluateCircleDia(oCavityData.Circle1Dia) > 0) Then
                                Max = swUtil.EvaluateCircleDia(oCavityData.Circle1Depth)
                                MaxZ = swUtil.EvaluateCircleDia(oCavityData.Circle1Dia) / 2
                            ElseIf (swUtil.EvaluateCircleDia(oCavityData.Circle12Dia) > 0) Then
                                Max = swUtil.EvaluateCircleDia(oCavityData.Circle12Depth)
                                MaxZ = swUtil.EvaluateCircleDia(oCavityData.Circle12Dia) / 2
                            End If
                        End If

                    End If


                    ' Both targets are rounded to four places, the same rounding that is applied
                    ' to the measured extents below, so the tolerance checks compare like with
                    ' like.
                    Max = Math.Round(Max, 4)
                    MaxZ = Math.Round(MaxZ, 4)

                    ' Transform arrays follow the SolidWorks layout: nine rotation terms, three
                    ' translation terms, a scale at index 12 and three unused values. This first
                    ' array is a pure translation by minus the cavity centre, which moves the
                    ' centre to the origin so that depths become distances from it.
                    ReDim tmpUnitArray(15)
                    Dim tempCorrdinates As MathPoint


                    ' The centre point and the axis vector are both filled through ByRef
                    ' arguments. If either cannot be read, the function stops with False.
                    If (oCavityData.CavityCenterModelCord(tempCorrdinates) = False) Then
                        Return False
                    End If

                    If Not (oCavityData.CavityAxis(oCavityAxis)) Then
                        Return False
                    End If


                    tmpUnitArray(0) = 1
                    tmpUnitArray(1) = 0
                    tmpUnitArray(2) = 0
                    tmpUnitArray(3) = 0
                    tmpUnitArray(4) = 1
                    tmpUnitArray(5) = 0
                    tmpUnitArray(6) = 0
                    tmpUnitArray(7) = 0
                    tmpUnitArray(8) = 1
                    tmpUnitArray(9) = -tempCorrdinates.ArrayData(0)
                    tmpUnitArray(10) = -tempCorrdinates.ArrayData(1)
                    tmpUnitArray(11) = -tempCorrdinates.ArrayData(2)

                    tmpUnitArray(12) = 0
                    tmpUnitArray(13) = 0
                    tmpUnitArray(14) = 0
                    tmpUnitArray(15) = 1

                    ''''AXIS CHECK AND FIX STARTS

                    tempTransform = oMU.CreateTransform(tmpUnitArray)

                    ' The first rotation is about the first coordinate axis. Its cosine and sine
                    ' come from the axis's second and third components divided by their combined
                    ' length, and the sign choices for each quadrant turn the axis so that its
                    ' third component becomes zero and its second is not negative. An axis already
                    ' along the first coordinate (combined length 0) gets the identity. For
                    ' example, axis (0,0,1) gives cosine 0 and sine -1 and becomes (0,1,0).
                    Dim tempdoubleval As Double
                    tempdoubleval = (oCavityAxis.ArrayData(1) ^ 2 + oCavityAxis.ArrayData(2) ^ 2) ^ 0.5

                    Dim Rot_sin As Double
                    Dim Rot_cos As Double
                    If (tempdoubleval <> 0) Then
                        Rot_cos = Math.Abs(oCavityAxis.ArrayData(1)) / tempdoubleval
                        Rot_sin = Math.Abs(oCavityAxis.ArrayData(2)) / tempdoubleval

                        If (oCavityAxis.ArrayData(1) > 0) Then
                            If (oCavityAxis.ArrayData(2) > 0) Then
                                Rot_sin = -Rot_sin
                            End If
                        ElseIf (oCavityAxis.ArrayData(2) > 0) Then
                            Rot_cos = -Rot_cos
                            Rot_sin = -Rot_sin
                        Else
                            Rot_cos = -Rot_cos
                        End If
                    Else
                        Rot_cos = 1
                        Rot_sin = 0
                    End If

                    tmpUnitArray(0) = 1
                    tmpUnitArray(1) = 0
                    tmpUnitArray(2) = 0
                    tmpUnitArray(3) = 0
                    tmpUnitArray(4) = Rot_cos
                    tmpUnitArray(5) = Rot_sin
                    tmpUnitArray(6) = 0
                    tmpUnitArray(7) = -Rot_sin
                    tmpUnitArray(8) = Rot_cos
                    tmpUnitArray(9) = 0
                    tmpUnitArray(10) = 0
                    tmpUnitArray(11) = 0
                    tmpUnitArray(12) = 0
                    tmpUnitArray(13) = 0
                    tmpUnitArray(14) = 0
                    tmpUnitArray(15) = 1

                    Dim tempTempTransform As MathTransform
                    tempTempTransform = oMU.CreateTransform(tmpUnitArray)


                    Dim RotAxis As MathVector
                    RotAxis = oCavityAxis.MultiplyTransform(tempTempTransform)

                    ' The second rotation, about the third axis, uses the turned axis's first and
                    ' second components in the same way and brings the axis onto the positive
                    ' first coordinate, so (0,1,0) becomes (1,0,0). After this, depth along the
                    ' cavity is simply the first coordinate, which is what ProcessTessTriangles
                    ' reads.
                    tempdoubleval = (RotAxis.ArrayData(0) ^ 2 + RotAxis.ArrayData(1) ^ 2) ^ 0.5

                    'VER/ROTATION AROUND Y

                    If (tempdoubleval <> 0) Then
                        Rot_cos = Math.Abs(RotAxis.ArrayData(0)) / tempdoubleval
                        Rot_sin = Math.Abs(RotAxis.ArrayData(1)) / tempdoubleval

                        If (RotAxis.ArrayData(0) > 0) Then
                            If (RotAxis.ArrayData(1) > 0) Then
                                Rot_sin = -Rot_sin
                            End If
                        ElseIf (RotAxis.ArrayData(1) > 0) Then
                            Rot_sin = -Rot_sin
                            Rot_cos = -Rot_cos
                        Else
                            Rot_cos = -Rot_cos
                        End If
                    Else
                        Rot_cos = 1
                        Rot_sin = 0
                    End If

                    tmpUnitArray(0) = Rot_cos
                    tmpUnitArray(1) = Rot_sin
                    tmpUnitArray(2) = 0
                    tmpUnitArray(3) = -Rot_sin
                    tmpUnitArray(4) = Rot_cos
                    tmpUnitArray(5) = 0
                    tmpUnitArray(6) = 0
                    tmpUnitArray(7) = 0
                    tmpUnitArray(8) = 1
                    tmpUnitArray(9) = 0
                    tmpUnitArray(10) = 0
                    tmpUnitArray(11) = 0
                    tmpUnitArray(12) = 0
                    tmpUnitArray(13) = 0
                    tmpUnitArray(14) = 0
                    tmpUnitArray(15) = 1

                    Dim tempVerTransform As MathTransform
                    tempVerTransform = oMU.CreateTransform(tmpUnitArray)

                    RotAxis = RotAxis.MultiplyTransform(tempVerTransform)


                    'COMBINE TRANSFORMS
                    tempTransform = tempTransform.Multiply(tempTempTransform)
                    tempTransform = tempTransform.Multiply(tempVerTransform)

                    ''''AXIS CHECK AND FIX ENDS


                    Dim oCavFeat As Face2

                    '** IT SHOULD BE MAX OF 2 FACES
                    Dim oCavFeatFaces As Object = oCavity.GetFaces()

                    ' When GetFaces gives Nothing, no face or edge can be found and the result is
                    ' False.
                    If Not (IsNothing(oCavFeatFaces)) Then


                        For Each oCavFeatFace As Object In oCavFeatFaces

                            oCavFeat = oCavFeatFace
                            Dim oCavFeatTess As Object = oCavFeat.GetTessTriangles(True)

                            'Transform Cavity Faces
                            If Not (IsNothing(oCavFeatTess)) Then
                                ' Each face's tessellation is moved into the aligned frame and its
                                ' extent along the axis is measured in the current unit. temp1
                                ' comes from the smallest first coordinate and temp2 from the
                                ' largest, both taken as magnitudes.
                                Dim transformedtesselations As Object
                                transformedtesselations = TransformTesselations(oMU, oCavFeatTess, tempTransform)
                                Dim transformedMaxY As Double = 0
                                Dim transformedMinY As Double = 0

                                ProcessTessTriangles(transformedtesselations, transformedMaxY, transformedMinY)

                                Dim temp1 As Double = Math.Round(swUtil.GetValueFromInternalUnit(Math.Abs(transformedMinY), iCurUnit), 4)

                                Dim temp2 As Double = Math.Round(swUtil.GetValueFromInternalUnit(Math.Abs(transformedMaxY), iCurUnit), 4)

                                ' A face counts when both ends of its extent equal Max within
                                ' 0.000002, meaning it is flat and perpendicular to the axis at
                                ' the step depth.
                                If (isEdge = False) Then
                                    If (IsTendsToZero(temp1 - temp2) And IsTendsToZero(temp1 - Max)) Then
                                        oSelFace = oCavFeat
                                        Exit For
                                    End If
                                Else
                                    ' For an edge, any face touching the step depth at either end
                                    ' is searched for a circle with two properties, both within
                                    ' 0.000041. Its centre must lie Max from the cavity centre,
                                    ' and its radius (CircleParams index 6) must equal MaxZ
                                    ' converted to internal units. The Exit For here leaves only
                                    ' the edge loop; the check below then ends the face loop.
                                    If (IsTendsToZero(temp1 - Max) Or IsTendsToZero(temp2 - Max)) Then
                                        Dim oEdges As Object = oCavFeat.GetEdges()
                                        If Not (IsNothing(oEdges)) Then
                                            Dim i As Short
                                            For i = LBound(oEdges) To UBound(oEdges)
                                                Dim oEdge As Edge = oEdges(i)
                                                If Not (oEdge Is Nothing) Then
                                                    Dim BCurv As Curve = oEdge.GetCurve()
                                                    If BCurv.IsCircle Then
                                                        Dim cparams As Object = BCurv.CircleParams
                                                        If Not (IsNothing(cparams)) Then
                                                            If IsTendsToZeroForCavityEdge(Max - swUtil.GetValueFromInternalUnit(GetDistanceBetweenPoints(tempCorrdinates.ArrayData(0), tempCorrdinates.ArrayData(1), tempCorrdinates.ArrayData(2), cparams(0), cparams(1), cparams(2)), iCurUnit)) And IsTendsToZeroForCavityEdge(swUtil.ChangeValueInInternalUnit(MaxZ, iCurUnit) - cparams(6)) Then
                                                                oSelEdge = oEdge
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                    BCurv = Nothing
                                                End If
                                                oEdge = Nothing

                                            Next
                                        End If


                                    End If

                                End If

                                If (isEdge = True) And (oSelEdge IsNot Nothing) Then
                                    Exit For
                                End If

                            End If

                        Next

                        ' When the first pass finds nothing, the faces are scanned again in the
                        ' same way. The only difference is that edge matching now uses the wider
                        ' orifice tolerance of 0.00012 for both the face test and the circle
                        ' tests.
                        If (oSelFace Is Nothing) And (oSelEdge Is Nothing) Then


                            For Each oCavFeatFace As Object In oCavFeatFaces

                                oCavFeat = oCavFeatFace
                                Dim oCavFeatTess As Object = oCavFeat.GetTessTriangles(True)


                                '*************************************************************||
                                '******#FIND FACE IN THE BASIC - 1104***************************||
                                '******** IF NO FACE FOUND WITH TESSELATION IN BASE
                                '*************************************************************||


                                'Transform Cavity Faces
                                If Not (IsNothing(oCavFeatTess)) Then
                                    Dim transformedtesselations As Object
                                    transformedtesselations = TransformTesselations(oMU, oCavFeatTess, tempTransform)
                                    Dim transformedMaxY As Double = 0
                                    Dim transformedMinY As Double = 0

                                    ProcessTessTriangles(transformedtesselations, transformedMaxY, transformedMinY)

                                    Dim temp1 As Double = Math.Round(swUtil.GetValueFromInternalUnit(Math.Abs(transformedMinY), iCurUnit), 4)

                                    Dim temp2 As Double = Math.Round(swUtil.GetValueFromInternalUnit(Math.Abs(transformedMaxY), iCurUnit), 4)

                                    If (isEdge = False) Then
                                        If (IsTendsToZero(temp1 - temp2) And IsTendsToZero(temp1 - Max)) Then
                                            oSelFace = oCavFeat
                                            Exit For
                                        End If
                                    Else
                                        If (IsTendsToZeroForOrifice(temp1 - Max) Or IsTendsToZeroForOrifice(temp2 - Max)) Then
                                            Dim oEdges As Object = oCavFeat.GetEdges()
                                            If Not (IsNothing(oEdges)) Then
                                                Dim i As Short
                                                For i = LBound(oEdges) To UBound(oEdges)
                                                    Dim oEdge As Edge = oEdges(i)
                                                    If Not (oEdge Is Nothing) Then
                                                        Dim BCurv As Curve = oEdge.GetCurve()
                                                        If BCurv.IsCircle Then
                                                            Dim cparams As Object = BCurv.CircleParams
                                                            If Not (IsNothing(cparams)) Then
                                                                If IsTendsToZeroForOrifice(Max - swUtil.GetValueFromInternalUnit(GetDistanceBetweenPoints(tempCorrdinates.ArrayData(0), tempCorrdinates.ArrayData(1), tempCorrdinates.ArrayData(2), cparams(0), cparams(1), cparams(2)), iCurUnit)) And IsTendsToZeroForOrifice(swUtil.ChangeValueInInternalUnit(MaxZ, iCurUnit) - cparams(6)) Then
                                                                    oSelEdge = oEdge
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                        BCurv = Nothing
                                                    End If
                                                    oEdge = Nothing

                                                Next
                                            End If


                                        End If

                                    End If
                                    If (isEdge = True) And (oSelEdge IsNot Nothing) Then
                                        Exit For
                                    End If

                                End If

                            Next


                            '*************************************************************||
                            '******#FIND FACE IN THE BASIC - 1104***************************||
                            '*************************************************************||

                        End If
                    End If

                    ' The selection is cleared before returning. Without a match the result is
                    ' False, and in edge mode a face alone does not count as a match.
                    oPartDoc.ClearSelection2(True)

                    '*************************************************************||
                    '*********#if Face is found********************************||
                    '*************************************************************||
                    If (oSelFace Is Nothing And oSelEdge Is Nothing) Then
                        GetFaceInCavityFeature = False
                    Else
                        If (oSelEdge Is Nothing And isEdge = True) Then
                            GetFaceInCavityFeature = False
                        Else
                            GetFaceInCavityFeature = True
                        End If
                    End If
                    '*************************************************************||
                    '************************************************************||

                    oCavityData = Nothing
                    swUtil = Nothing
                    swEntity = Nothing
                    oCavFeat = Nothing
                    mtTransofrm = Nothing
                    odatCavitySKDef = Nothing
                    oCavitySketchFeat = Nothing
                    tempCorrdinates = Nothing
                    oCavityAxis = Nothing
                    tempTransform = Nothing
                    tempTempTransform = Nothing
                    tempVerTransform = Nothing
                    RotAxis = Nothing
                    oMU = Nothing
                Else
                    MsgBox(oresManager.GetString("OldVersionCavities") & vbCrLf & (oresManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand")), MsgBoxStyle.Information, DIALOGCAPTION)
                    Return False
                End If
            Else
                MsgBox(oresManager.GetString("CannotCreateCavityData"), MsgBoxStyle.Information, DIALOGCAPTION)
                Return False
            End If
        End If

    End Function


    '******************************************************************************************'
    '******************************************************************************************'

    Private Function GetDistanceBetweenPoints(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double) As Double
        ' Straight-line distance between two points in whatever unit they share; here both are in
        ' internal model units.
        Return ((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2 + (Z1 - Z2) ^ 2) ^ 0.5
    End Function


    ''' <summary>
    ''' Treats the array as nine values per triangle (three vertices of x, y, z) and replaces each
    ''' vertex with its image under Transform. tempobj refers to the same array as vtess, so the
    ''' input is changed in place; each vertex is read before it is overwritten, which keeps the
    ''' result correct. The loop bound (UBound/9)-1 is a Double rounded to Integer: with 2 triangles
    ''' UBound is 17, giving about 0.89, which rounds to 1, so both triangles are processed.
    ''' </summary>
    Private Function TransformTesselations(ByRef swMathUtil As MathUtility, ByRef vtess As Object, ByRef Transform As MathTransform) As Object
        Dim tempobj As Object = vtess
        Dim temppoint As MathPoint
        Dim p(2) As Double
        For i As Integer = 0 To ((UBound(vtess) / 9) - 1)
            p(0) = vtess(9 * i + 0)
            p(1) = vtess(9 * i + 1)
            p(2) = vtess(9 * i + 2)
            temppoint = swMathUtil.CreatePoint(p)
            temppoint = temppoint.MultiplyTransform(Transform)
            tempobj(9 * i + 0) = temppoint.ArrayData(0)
            tempobj(9 * i + 1) = temppoint.ArrayData(1)
            tempobj(9 * i + 2) = temppoint.ArrayData(2)

            p(0) = vtess(9 * i + 3)
            p(1) = vtess(9 * i + 4)
            p(2) = vtess(9 * i + 5)
            temppoint = swMathUtil.CreatePoint(p)
            temppoint = temppoint.MultiplyTransform(Transform)
            tempobj(9 * i + 3) = temppoint.ArrayData(0)
            tempobj(9 * i + 4) = temppoint.ArrayData(1)
            tempobj(9 * i + 5) = temppoint.ArrayData(2)

            p(0) = vtess(9 * i + 6)
            p(1) = vtess(9 * i + 7)
            p(2) = vtess(9 * i + 8)
            temppoint = swMathUtil.CreatePoint(p)
            temppoint = temppoint.MultiplyTransform(Transform)
            tempobj(9 * i + 6) = temppoint.ArrayData(0)
            tempobj(9 * i + 7) = temppoint.ArrayData(1)
            tempobj(9 * i + 8) = temppoint.ArrayData(2)

        Next

        TransformTesselations = tempobj

        temppoint = Nothing
    End Function

    ''' <summary>
    ''' Reads only the first coordinate of each vertex (offsets 0, 3 and 6 of each triangle), which
    ''' after the alignment is the position along the cavity axis, and returns its largest and
    ''' smallest values over all triangles. The counter i is 0 only for the first triangle, so
    ''' GetMax and GetMin ignore the incoming 0 seeds there. Without that, a face lying entirely on
    ''' one side of the centre would report 0 as one of its ends.
    ''' </summary>
    Private Sub ProcessTessTriangles(ByRef vtess As Object, ByRef Xmax As Double, ByRef Xmin As Double)
        Dim i As Short = 0
        For laCount As Integer = 0 To ((UBound(vtess) / 9) - 1)
            Xmax = GetMax(vtess(9 * laCount + 0), vtess(9 * laCount + 3), vtess(9 * laCount + 6), Xmax, i)

            Xmin = GetMin(vtess(9 * laCount + 0), vtess(9 * laCount + 3), vtess(9 * laCount + 6), Xmin, i)

            i += 1

        Next
    End Sub

    '******************************************************************************************'
    '******************************************************************************************'
    Private Function GetMax(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        ' Largest of the three vertex values, also counting the running value Val4 except when i
        ' is 0. For example, 3, 7, 5 with a running value of 9 gives 9 when i is 1 and 7 when i is
        ' 0.
        GetMax = Val1
        If (Val2 > GetMax) Then GetMax = Val2
        If (Val3 > GetMax) Then GetMax = Val3
        If (Val4 > GetMax And i <> 0) Then GetMax = Val4

        Return GetMax
    End Function

    '******************************************************************************************'
    '******************************************************************************************'
    Private Function GetMin(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        ' Mirror of GetMax for the smallest value. For example, 3, 7, 5 with a running value of -2
        ' gives -2 when i is 1 and 3 when i is 0.
        GetMin = Val1
        If (Val2 < GetMin) Then GetMin = Val2
        If (Val3 < GetMin) Then GetMin = Val3
        If (Val4 < GetMin And i <> 0) Then GetMin = Val4

        Return GetMin
    End Function

    ''' <summary>
    ''' Grants the command only when AccessCode is 1000. Both sides are upper-cased with the same
    ''' culture, which leaves digits unchanged, so surrounding spaces or other characters are not
    ''' accepted. Any other code goes to the lock check for unlimited access, which receives the
    ''' evaluation title built above, and its result is returned as is.
    ''' </summary>
    Public Function IsOperationAllowed(ByRef oApp As SldWorks, ByVal AccessCode As String) As Boolean
        Dim bRetVal As Boolean = False

        If AccessCode.ToUpper(New System.Globalization.CultureInfo(1)) = "1000".ToUpper(New System.Globalization.CultureInfo(1)) Then
            bRetVal = True
            Return bRetVal
        End If

        Dim ologout As New VESTLockCheck960.CLockCheck

        Dim otype As VESTLockCheck960.CLockCheck.AccessType = VESTLockCheck960.CLockCheck.AccessType.UnLimitedAccess


        If (ologout.CheckAccess(otype, CavityLimitMsgTitle, oApp)) Then
            bRetVal = True
        Else
            bRetVal = False
        End If

        ologout = Nothing

        Return bRetVal
    End Function

    ''' <summary>
    ''' Three absolute tolerances, all tested with a strict less-than. The general one, 0.000002, is
    ''' used for face extents; 0.000041 for the first edge pass; and 0.00012 for the second, orifice
    ''' pass. For example, a difference of 0.00005 passes only IsTendsToZeroForOrifice, and a
    ''' difference of exactly 0.000002 fails IsTendsToZero.
    ''' </summary>
    Private Const IsTendsToZeroConst As Double = 0.000002
    Private Const IsTendsToZeroConstForCavityEdge As Double = 0.000041
    Private Const IsTendsToZeroConstForOrifice As Double = 0.00012
    Public Function IsTendsToZero(ByVal value As Double) As Boolean
        If Math.Abs(value) < IsTendsToZeroConst Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsTendsToZeroForCavityEdge(ByVal value As Double) As Boolean
        If Math.Abs(value) < IsTendsToZeroConstForCavityEdge Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsTendsToZeroForOrifice(ByVal value As Double) As Boolean
        If Math.Abs(value) < IsTendsToZeroConstForOrifice Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A model is an orifice exactly when it has a feature named VESTMDToolOrificeType. That
    ''' feature's attribute only decides disc versus plug, by comparing REFFEATUREID with
    ''' OrificeDisc without regard to case. IsOrificeDisc is only ever set to True, so callers must
    ''' start it as False. Without the feature, or when any call throws before True is assigned, the
    ''' function returns its default of False.
    ''' </summary>
    Public Function CheckComponentIsOrifice(ByVal oCC As ModelDoc2, ByRef IsOrificeDisc As Boolean) As Boolean
        Try
            Dim oCavFeat As Feature = oCC.FeatureByName("VESTMDToolOrificeType")
            Dim VestFeatAttrib As Attribute
            Dim VestAttrParam As Parameter
            If Not (oCavFeat Is Nothing) Then
                VestFeatAttrib = oCavFeat.GetSpecificFeature2()
                If Not (VestFeatAttrib Is Nothing) Then
                    VestAttrParam = VestFeatAttrib.GetParameter("REFFEATUREID")
                    If Not (VestAttrParam Is Nothing) Then
                        If VestAttrParam.GetStringValue.ToUpper = ("OrificeDisc".ToUpper) Then
                            IsOrificeDisc = True
                        End If
                    End If
                End If
                CheckComponentIsOrifice = True
            End If
            VestFeatAttrib = Nothing
            VestAttrParam = Nothing
            oCavFeat = Nothing
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Acceptance table. CVExPortsWithOutOrifice takes discs and other parts, CVExPortsWithOrifice
    ''' takes all three types, TwoPortOrifice takes plugs and other parts, and UnMergedOrifice takes
    ''' only plugs. A cavity value outside the four members returns False. For example,
    ''' TwoPortOrifice with OrificeDisc gives False.
    ''' </summary>
    Public Function ValidateCompModelWithCavity(ByVal CavityType As CavityTypeOrifice, ByVal ComponentType As AssembleFileType) As Boolean
        Select Case CavityType
            Case CavityTypeOrifice.CVExPortsWithOutOrifice
                If ComponentType = AssembleFileType.OrificeDisc Or ComponentType = AssembleFileType.OtherType Then
                    Return True
                End If
            Case CavityTypeOrifice.CVExPortsWithOrifice
                If ComponentType = AssembleFileType.OrificeDisc Or ComponentType = AssembleFileType.OrificePlug Or ComponentType = AssembleFileType.OtherType Then
                    Return True
                End If
            Case CavityTypeOrifice.TwoPortOrifice
                If ComponentType = AssembleFileType.OrificePlug Or ComponentType = AssembleFileType.OtherType Then
                    Return True
                End If
            Case CavityTypeOrifice.UnMergedOrifice
                If ComponentType = AssembleFileType.OrificePlug Then
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Classifies the model at FullComponentPath and caches its type by lower-cased path, so later
    ''' calls use the cache without opening the file. The model is opened silently and read-only, as
    ''' an assembly when the path ends in sldasm and as a part otherwise. A model that fails to open
    ''' counts as OtherType and is not cached. An empty path returns True.
    ''' </summary>
    Public Function ValidateOrificeCADModel(ByVal oapp As SldWorks, ByVal oAssDoc As ModelDoc2, ByVal CavityType As String, ByVal FullComponentPath As String, Optional ByRef bIsOrificePlug As Boolean = False, _
                                      Optional ByVal CloseCADModelDoc As Boolean = False) As Boolean

        If FullComponentPath <> "" Then
            Dim ErrorCode As Integer
            Dim compModel As ModelDoc2
            Dim ComponentType As AssembleFileType = AssembleFileType.OtherType
            Dim bIsOrificeDisc As Boolean = False
            If CADModelsTypeList.ContainsKey(FullComponentPath.ToLower) = False Then
                If (FullComponentPath.ToLower.EndsWith("SLDASM".ToLower)) Then
                    compModel = oapp.OpenDoc6(FullComponentPath, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent Or swOpenDocOptions_e.swOpenDocOptions_ReadOnly, "", ErrorCode, ErrorCode)
                Else
                    compModel = oapp.OpenDoc6(FullComponentPath, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent Or swOpenDocOptions_e.swOpenDocOptions_ReadOnly, "", ErrorCode, ErrorCode)

                End If
                If Not (compModel Is Nothing) Then

                    If Globals.CheckComponentIsOrifice(compModel, bIsOrificeDisc) Then
                        If (bIsOrificeDisc) Then
                            ComponentType = AssembleFileType.OrificeDisc
                        Else
                            ComponentType = AssembleFileType.OrificePlug
                            ' bIsOrificePlug is only set to True and never cleared, so it must
                            ' start as False.
                            bIsOrificePlug = True
                        End If
                    End If
                    CADModelsTypeList.Add(FullComponentPath.ToLower, ComponentType)
                    ' Closing is optional: the document stays open unless the caller asks for it
                    ' to be closed, and a failed close is ignored.
                    Try
                        If (CloseCADModelDoc) Then
                            oapp.CloseDoc(FullComponentPath)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                ComponentType = CADModelsTypeList.Item(FullComponentPath.ToLower)
                If ComponentType = AssembleFileType.OrificeDisc Then
                    bIsOrificeDisc = True
                ElseIf ComponentType = AssembleFileType.OrificePlug Then
                    bIsOrificePlug = True
                End If
            End If

            ' A cavity type given as text is converted with CInt to CavityTypeOrifice, so 2 means
            ' TwoPortOrifice. Text that is not a number makes CInt throw, and nothing here catches
            ' it. A blank cavity type accepts only non-orifice models.
            If CavityType.Trim() <> "" Then
                Return ValidateCompModelWithCavity(CInt(CavityType), ComponentType)
            Else
                If ComponentType = AssembleFileType.OrificeDisc Or ComponentType = AssembleFileType.OrificePlug Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same open-and-cache logic as ValidateOrificeCADModel and shares CADModelsTypeList
    ''' with it, but returns whether the model is an orifice (plug or disc) and passes the disc flag
    ''' out. It returns False for an empty path, a model that fails to open, or a non-orifice model.
    ''' bIsOrificeDisc is only set to True, so it must start as False.
    ''' </summary>
    Public Function IsCADModelOrifice(ByVal oapp As SldWorks, ByVal oAssDoc As ModelDoc2, ByVal FullComponentPath As String, ByRef bIsOrificeDisc As Boolean, _
                                      Optional ByVal CloseCADModelDoc As Boolean = False) As Boolean

        If FullComponentPath <> "" Then
            Dim ErrorCode As Integer
            Dim compModel As ModelDoc2
            Dim ComponentType As AssembleFileType = AssembleFileType.OtherType
            If CADModelsTypeList.ContainsKey(FullComponentPath.ToLower) = False Then
                If (FullComponentPath.ToLower.EndsWith("SLDASM".ToLower)) Then
                    compModel = oapp.OpenDoc6(FullComponentPath, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent Or swOpenDocOptions_e.swOpenDocOptions_ReadOnly, "", ErrorCode, ErrorCode)
                Else
                    compModel = oapp.OpenDoc6(FullComponentPath, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent Or swOpenDocOptions_e.swOpenDocOptions_ReadOnly, "", ErrorCode, ErrorCode)

                End If
                If Not (compModel Is Nothing) Then
                    If Globals.CheckComponentIsOrifice(compModel, bIsOrificeDisc) Then
                        If (bIsOrificeDisc) Then
                            ComponentType = AssembleFileType.OrificeDisc
                        Else
                            ComponentType = AssembleFileType.OrificePlug
                        End If
                        IsCADModelOrifice = True
                    End If
                    CADModelsTypeList.Add(FullComponentPath.ToLower, ComponentType)
                    Try
                        If (CloseCADModelDoc) Then
                            oapp.CloseDoc(FullComponentPath)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                ComponentType = CADModelsTypeList.Item(FullComponentPath.ToLower)
                If ComponentType = AssembleFileType.OrificeDisc Or ComponentType = AssembleFileType.OrificePlug Then
                    If ComponentType = AssembleFileType.OrificeDisc Then
                        bIsOrificeDisc = True
                    End If
                    IsCADModelOrifice = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Moves orifice parts out of a cavity group into a per-port group when the cavity's info marks
    ''' it as a footprint whose CavityID equals its FootPrintID. The new key is CompID plus
    ''' PortApplicationName, such as C12-P2, which matches the key GetExistingAssembledComponents
    ''' gives orifice parts, so both places must build it the same way. A moved part joins or
    ''' creates that group, the group is resorted, and the source group is removed once it is empty.
    ''' </summary>
    Public Sub UpdateAssembledCollForrifice(ByRef AssembledCompColl As Collection, ByVal CavInfoList As CavCollect)
        For i As Short = AssembledCompColl.Count To 1 Step -1
            ' Each group and each part has its own Try, so a failure on one does not stop the
            ' others from being processed. Both loops run backwards, so a removed part or group
            ' does not shift one that is still to be visited.
            Try
                ' CurComp is a copy of the stored structure, but its PartFiles list is shared, so
                ' removing the part below also changes the stored group. The same holds for
                ' existingPortGroup when a part is added to an existing group.
                Dim CurComp As AssembledComponent = AssembledCompColl(i)
                Dim CompId As String = CurComp.CompID
                For j As Short = CurComp.PartFiles.Count - 1 To 0 Step -1
                    Dim CurPart As PartFile = CurComp.PartFiles(j)
                    Try
                        If CurPart.PartFileType = AssembleFileType.OrificePlug Or CurPart.PartFileType = AssembleFileType.OrificeDisc Then
                            If CavInfoList IsNot Nothing Then
                                Dim CavInfo As CavityInfo = CavInfoList.Item(CompId)
                                If (Not (CavInfo Is Nothing)) Then
                                    If (CavInfo.IsFootPrint = True) And (CavInfo.CavityID = CavInfo.FootPrintID) Then
                                        Dim portGroup As New AssembledComponent
                                        portGroup.CompID = CavInfo.CompID & "-" & CavInfo.PortApplicationName
                                        portGroup.CavGUID = CurComp.CavGUID
                                        If AssembledCompColl.Contains(portGroup.CompID) Then
                                            Dim existingPortGroup As AssembledComponent = AssembledCompColl.Item(portGroup.CompID)

                                            existingPortGroup.PartFiles.Add(CurPart)
                                            Try
                                                existingPortGroup.PartFiles.Sort(New PartFileComparer)
                                            Catch ex As Exception
                                            End Try

                                        Else

                                            portGroup.PartFiles = New List(Of PartFile)
                                            portGroup.PartFiles.Add(CurPart)

                                            AssembledCompColl.Add(portGroup, portGroup.CompID)

                                        End If


                                        CurComp.PartFiles.Remove(CurPart)
                                        If CurComp.PartFiles.Count = 0 Then
                                            AssembledCompColl.Remove(CompId)
                                        End If

                                    End If
                                End If
                            End If

                        End If
                    Catch ex As Exception
                    End Try

                Next
            Catch ex As Exception
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Pads a column's text with tabs: three when it is shorter than 8 characters, two when shorter
    ''' than 16, otherwise one. Each limit is one character higher when the text contains a hyphen.
    ''' For example, ABC gets three tabs, 12345678 two, 1234567- three, and a 20-character text one.
    ''' </summary>
    Public Function AddColumnSeparator(ByVal PreviousColumnText As String) As String

        'ADD TAB AS PER LENGTH
        If PreviousColumnText.Length < 8 Or (PreviousColumnText.Length < 9 And PreviousColumnText.Contains("-")) Then
            Return PreviousColumnText & vbTab & vbTab & vbTab
        ElseIf PreviousColumnText.Length < 16 Or (PreviousColumnText.Length < 17 And PreviousColumnText.Contains("-")) Then
            Return PreviousColumnText & vbTab & vbTab
        Else
            Return PreviousColumnText & vbTab
        End If

    End Function

End Module
