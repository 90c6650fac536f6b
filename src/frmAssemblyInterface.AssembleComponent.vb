Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

#Region " *********************** Veriable Decleration **********************"

    'Collection for Cavity Information Each Cavity as Object of CBHInfo Class

    'Declarations for SolidWorks Assembly

#End Region

    ''' <summary>
    ''' Assembles a single coil 
    ''' </summary>
    ''' <param name="oManifoldComp">Reference to Manifold Component</param>
    ''' <param name="oCavityInfo">Cavity Information</param>
    ''' <param name="strValveFile">Valve File Path</param>
    ''' <param name="strCoilFile">Coil File Path</param>
    ''' <returns>Returns True if Success False otherwise</returns>
    ''' <remarks></remarks>
    Public Function AssembleComponent(ByRef oManifoldComp As Component2, ByRef oCavityInfo As CavityInfo, ByRef strValveFile As String, ByRef strCoilFile As String, ByRef strOverrideFile As String) As Boolean
        ' Stays False unless the chosen placement routine returns True without throwing; a
        ' routine that exits early with False leaves it False here.
        Dim Success As Boolean
        ' The branches are tested in order, so a footprint cavity is patterned even when
        ' IsSunCavity is also set.
        Try
            'Four special cases
            'BH and LP Footprint pattern assembly 
            ' Condition 1 : check pattern footprint
            ' In case of Footprint, first component should be Superbase
            If oCavityInfo.IsFootPrint = True Then
                If Not AssemblePattern(oManifoldComp, oCavityInfo, strValveFile, strCoilFile, strOverrideFile) Then Exit Try
            ElseIf oCavityInfo.IsSunCavity = True Then
                If Not AssembleValvesWithSpotFaceOfCavity(oManifoldComp, oCavityInfo, strValveFile, strCoilFile, strOverrideFile) Then Exit Try
            ElseIf (Math.Abs(oCavityInfo.Step0Angle - 90) < 0.00001) Then
                ' A step angle within 0.00001 of 90 counts as square and gets the spot-face
                ' placement, e.g. 89.999995 qualifies but 89.9999 (difference 0.0001) falls
                ' through to the expander-plug path.
                If Not AssembleValvesWithSpotFaceOfCavity(oManifoldComp, oCavityInfo, strValveFile, strCoilFile, strOverrideFile) Then Exit Try
            Else
                If Not AssembleExpanderPlug(oManifoldComp, oCavityInfo, strValveFile, strCoilFile, strOverrideFile) Then Exit Try
            End If
            ' Lets the form repaint and process pending messages after the long SolidWorks
            ' calls.
            System.Windows.Forms.Application.DoEvents()
            'Sucessfully said that function is completed
            Success = True
            'Function failed 
        Catch ex As Exception
            ' Err.Description is filled by the caught exception, so the box shows that
            ' exception's message and the function returns False.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools 960")
        End Try
        AssembleComponent = Success
    End Function
    ''' <summary>
    ''' Same routing as the overload above, but takes an ordered list of part or assembly paths.
    ''' The expander-plug branch uses only the first entry, with empty coil and override paths.
    ''' A Nothing array throws there and returns False; the footprint and spot-face routines
    ''' return False for it, and so does this function.
    ''' </summary>
    Public Function AssembleComponent(ByVal oManifoldComp As Component2, ByVal oCavityInfo As CavityInfo, ByVal strValveList As String()) As Boolean
        Dim Success As Boolean
        Try
            'Four special cases
            'BH and LP Footprint pattern assembly 
            ' Condition 1 : check pattern footprint
            ' In case of Footprint, first component should be Superbase
            If oCavityInfo.IsFootPrint = True Then
                If Not AssemblePattern(oManifoldComp, oCavityInfo, strValveList) Then Exit Try
            ElseIf oCavityInfo.IsSunCavity = True Then
                If Not AssembleValvesWithSpotFaceOfCavity(oManifoldComp, oCavityInfo, strValveList) Then Exit Try
            ElseIf (Math.Abs(oCavityInfo.Step0Angle - 90) < 0.00001) Then
                If Not AssembleValvesWithSpotFaceOfCavity(oManifoldComp, oCavityInfo, strValveList) Then Exit Try
            Else
                If Not AssembleExpanderPlug(oManifoldComp, oCavityInfo, strValveList(0), "", "") Then Exit Try
            End If
            System.Windows.Forms.Application.DoEvents()
            'Sucessfully said that function is completed
            Success = True
            'Function failed 
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools 960")
        End Try
        AssembleComponent = Success
    End Function

    ''' <summary>
    ''' Gets Footprint Cavity Names
    ''' </summary>
    ''' <param name="strCavName">Cavity Name</param>
    ''' <param name="strCavNameColl">Footprint Cavity Name Collection</param>
    ''' <returns>Returns True if Success False otherwise</returns>
    ''' <remarks></remarks>
    Private Function GetFootPrintCavityNameCollection(ByRef strCavName As String, ByRef strCavNameColl As Collection) As Boolean
        ' Fills strCavNameColl with the CompID of every cavity sharing the given cavity's
        ' footprint ID, including the given cavity itself.
        Dim i As Integer
        Dim Success As Boolean
        Dim strFootPrintID As String
        Try
            'Get Footprint ID
            strFootPrintID = oCavInfoList.Item(Trim(strCavName)).FootPrintID
            ' A blank or all-space footprint ID leaves the function here with False and adds
            ' nothing.
            If Trim(strFootPrintID) = "" Then Exit Function
            'Loops for every Cavity
            For i = 1 To oCavInfoList.Count
                'If is same footprint ID
                If oCavInfoList.Item(i).FootPrintID = strFootPrintID Then
                    'Add Component Name to Footprint Collection
                    strCavNameColl.Add(oCavInfoList.Item(i).CompID)
                End If
            Next i
            ' Items are appended to whatever the caller's collection already holds, in
            ' oCavInfoList order. For example, IDs FP1, FP2 and FP1 at positions 1 to 3 with
            ' FP1 selected add the CompIDs of positions 1 and 3. The ID match is exact,
            ' untrimmed text.
            System.Windows.Forms.Application.DoEvents()
            Success = True
        Catch ex As Exception
            'Function failed 
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
        GetFootPrintCavityNameCollection = Success
    End Function

    'Gets Cavity Center
    Private Function GetCavityCenterAxis(ByRef oCavityInfo As CavityInfo, ByRef oCompOcc As Component2, ByRef oCylinderAxis As SketchSegment, _
      Optional ByRef oPlaneFace As Entity = Nothing, Optional ByRef oCavFace As Entity = Nothing, Optional ByRef isEdge As Boolean = False, Optional ByRef oSelEdge As Entity = Nothing) As Boolean
        ' Returns True only when the whole lookup completes. The cavity face and edge are
        ' filled only for non-footprint cavities, the plane face only for footprint ones, and
        ' oCylinderAxis is left untouched if the sketch has no segments.
        Dim Success As Boolean
        Dim i As Integer
        Dim swEdge As Edge
        Dim swFace As Face2
        Dim swSketch As Sketch
        Dim oFeat As Feature
        Dim oPartFeat As Feature
        Dim swModelDoc As ModelDoc2
        Dim oCavFeat As Feature
        Dim swSketchFeat As Sketch
        Dim swEnt As Entity

        Try
            oCavFeat = oCavityInfo.Cavity
            ' Looks the cavity feature up by name on the given component occurrence, so the
            ' returned feature and its geometry belong to that occurrence rather than to the
            ' part document.
            oFeat = oCompOcc.FeatureByName(oCavFeat.Name)
            oCavFeat = Nothing

            If Not oCavityInfo.IsFootPrint Then
                swModelDoc = CType(oCompOcc.GetModelDoc(), ModelDoc2)
                ' Step index 0 is always used here; a False result just leaves oCavFace and
                ' oSelEdge unchanged and the axis search still runs.
                If (GetFaceInCavityFeature(oApp, oFeat, swModelDoc, swFace, isEdge, swEdge, 0)) Then
                    oCavFace = swFace
                    oSelEdge = swEdge
                    swFace = Nothing
                    swEdge = Nothing
                    swModelDoc = Nothing
                End If
            End If
            If oCavityInfo.IsFootPrint = True Then
                If Not GetSelectionSketch(swSketch, oCavityInfo.CavityID, oFeat) Then Exit Function
                ' i has not been assigned yet, so reference entity 0 of the selection sketch
                ' is taken as the plane face.
                swEnt = swSketch.GetReferenceEntity(i)
                oPlaneFace = swEnt
            End If
            ' The cavity feature's first sub-feature must be a sketch; if it is not, the cast
            ' throws and the function returns False.
            oPartFeat = oFeat.GetFirstSubFeature
            swSketchFeat = CType(oPartFeat.GetSpecificFeature2, Sketch)
            oPartFeat = Nothing
            Dim aSketchSeg As Object = swSketchFeat.GetSketchSegments
            If Not IsNothing(aSketchSeg) Then
                ' Keeps the first segment whose curve is a line; if none is a line,
                ' oCylinderAxis ends as the last segment examined.
                For i = LBound(aSketchSeg) To UBound(aSketchSeg)
                    oCylinderAxis = CType(aSketchSeg(i), SketchSegment)
                    If (CType(oCylinderAxis.GetCurve(), Curve)).IsLine = True Then
                        Exit For
                    End If
                Next
            End If
            ' Drops the local COM references once the results have been copied to the ByRef
            ' outputs.
            oCavFeat = Nothing
            swEnt = Nothing
            swModelDoc = Nothing
            swFace = Nothing
            swEdge = Nothing
            swSketchFeat = Nothing
            oFeat = Nothing
            swSketch = Nothing
            Success = True
        Catch ex As Exception
            'Function failed 
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
        GetCavityCenterAxis = Success
    End Function

    Private Function GetCavityCenterAxisAandEdgeForStep(ByRef oCavityInfo As CavityInfo, ByRef oCompOcc As Component2, ByRef oCylinderAxis As SketchSegment, _
                                             Optional ByRef oPlaneFace As Entity = Nothing, Optional ByRef oCavFace As Entity = Nothing, Optional ByRef isEdge As Boolean = False, Optional ByRef oSelEdge As Entity = Nothing, Optional StepIndex As Int16 = 0) As Boolean
        ' Variant of GetCavityCenterAxis for a chosen cavity step. The face and edge lookup
        ' runs for every cavity type, using StepIndex rather than 0, and the axis is simply
        ' the lowest-index sketch segment with no test for a straight line.
        Dim Success As Boolean
        Dim i As Integer
        Dim swEdge As Edge
        Dim swFace As Face2
        Dim swSketch As Sketch
        Dim oFeat As Feature
        Dim oPartFeat As Feature
        Dim swModelDoc As ModelDoc2
        Dim oCavFeat As Feature
        Dim swSketchFeat As Sketch
        Dim swEnt As Entity

        Try
            oCavFeat = oCavityInfo.Cavity
            oFeat = oCompOcc.FeatureByName(oCavFeat.Name)
            oCavFeat = Nothing


            swModelDoc = CType(oCompOcc.GetModelDoc(), ModelDoc2)
            If (GetFaceInCavityFeature(oApp, oFeat, swModelDoc, swFace, isEdge, swEdge, StepIndex)) Then
                oCavFace = swFace
                oSelEdge = swEdge
                swFace = Nothing
                swEdge = Nothing
                swModelDoc = Nothing
            End If
            If oCavityInfo.IsFootPrint = True Then
                If Not GetSelectionSketch(swSketch, oCavityInfo.CavityID, oFeat) Then Exit Function
                swEnt = swSketch.GetReferenceEntity(i)
                oPlaneFace = swEnt
            End If
            oPartFeat = oFeat.GetFirstSubFeature
            swSketchFeat = CType(oPartFeat.GetSpecificFeature2, Sketch)
            oPartFeat = Nothing
            Dim aSketchSeg As Object = swSketchFeat.GetSketchSegments
            If Not IsNothing(aSketchSeg) Then
                ' The segment is taken without checking its curve type, so it is used as the
                ' axis whatever kind of segment it is.
                oCylinderAxis = CType(aSketchSeg(LBound(aSketchSeg)), SketchSegment)
            End If
            oCavFeat = Nothing
            swEnt = Nothing
            swModelDoc = Nothing
            swFace = Nothing
            swEdge = Nothing
            swSketchFeat = Nothing
            oFeat = Nothing
            swSketch = Nothing
            Success = True
        Catch ex As Exception
            'Function failed 
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
        GetCavityCenterAxisAandEdgeForStep = Success
    End Function

    ''' <summary>
    ''' Places each listed valve in order and mates it to the cavity or to the valve placed
    ''' before it. It returns False if the list is Nothing, the cavity axis cannot be found, a
    ''' file fails to load, plane lookup fails or placing a valve throws; valves already added
    ''' remain in the assembly.
    ''' </summary>
    Private Function AssembleValvesWithSpotFaceOfCavity(ByVal oComponent As Component2, ByVal oCavInfo As CavityInfo, ByVal strValveList As String()) As Boolean
        Dim Success As Boolean, bRet As Boolean
        Dim swSelData As SelectData, swSelMgr As SelectionMgr
        Dim oFirstValveMateAxis As Entity, oCylinderAxis As SketchSegment, oCylinderAxisRef As Entity, oFirstValveMatePlane As Entity, oPlaneRef As Entity, oValveAxis2 As Entity, oPrevTopPlane As Entity, oValveTopPlane As Entity
        Dim errcode As Integer
        Dim swMate As Mate2
        Dim oCompValveToAssemble As Component2, oPrevComp As Component2
        Dim oValveAxis1 As Entity, oPrevValveAxis1 As Entity
        Dim swModelDoc As ModelDoc2
        Dim warnings As Integer


        Try
            If strValveList Is Nothing Then
                AssembleValvesWithSpotFaceOfCavity = False
                Exit Function
            End If

            ' SelectionManager belongs to the ModelDoc2 interface, so it is reached late-bound
            ' through CObj rather than through AssemblyDoc.
            swSelMgr = CObj(oAssDoc).SelectionManager
            swSelData = swSelMgr.CreateSelectData

            'Combining setmark and setmark value in one line caused an error 
            swSelData.Mark = 1

            'Get Cavity Center Axis
            If Not GetCavityCenterAxis(oCavInfo, oComponent, oCylinderAxis, Nothing, oCylinderAxisRef, False, Nothing) Then
                MsgBox(resManager.GetString("UnableToGetAxisAndCenterOfCavity"), MsgBoxStyle.Information, "MDTools 960")
                Exit Function
            End If
            'Iterate through Component List
            oPlaneRef = Nothing
            oPrevTopPlane = Nothing
            oPrevValveAxis1 = Nothing
            oFirstValveMateAxis = Nothing
            ' Only the first valve placed gets the cavity mates; empty entries before it are
            ' skipped, and each later valve is chained to the one placed before it.
            For i As Integer = LBound(strValveList) To UBound(strValveList)
                ' An exception for one valve closes its document, is shown, and ends the
                ' placement with False.
                Try
                    Dim strValveFilePath As String
                    strValveFilePath = strValveList(i)
                    If strValveFilePath <> String.Empty Then


                        ' The file's extension, in any case, picks the type. For example,
                        ' C:\Valves.New\V1.sldasm opens as an assembly, while any other
                        ' extension opens as a part.
                        If strValveFilePath.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                            swModelDoc = oApp.OpenDoc6(strValveFilePath, swDocumentTypes_e.swDocASSEMBLY, 0, "", errcode, warnings)
                        Else
                            swModelDoc = oApp.OpenDoc6(strValveFilePath, swDocumentTypes_e.swDocPART, 0, "", errcode, warnings)
                        End If

                        If swModelDoc Is Nothing Then
                            MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFilePath & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
                            Exit Function
                        End If

                        ' Opening the valve file makes it the active document, so the assembly
                        ' is reactivated by title and oAssDoc is rebound before the component
                        ' is added to it.
                        oAssDoc = oApp.ActivateDoc2(CObj(oAssDoc).GetTitle, True, errcode)

                        'Adds Component with derived Placement Plane
                        oCompValveToAssemble = oAssDoc.AddComponent4(strValveFilePath, "", -1, -1, -1)
                        'Adding a component sometimes fails because the file cannot be opened; opening the file before adding the component prevents this.

                        'Gets coil Planes
                        If Not GetPlaneAndAxis(oCompValveToAssemble, oFirstValveMatePlane, oValveTopPlane, oValveAxis1, oValveAxis2) Then
                            oApp.CloseDoc(strValveFilePath)
                            Exit Function
                        End If

                        ' The valve's own document is closed only after the component is in
                        ' the assembly and its planes and edges have been collected.
                        oApp.CloseDoc(strValveFilePath)
                        ' The first valve is mated to the cavity itself. Each Select4(False)
                        ' clears the selection and the following Select4(True) appends, so
                        ' every AddMate3 call sees exactly the two entities just picked, both
                        ' with mark 1.
                        If oPrevComp Is Nothing Then

                            'Add Mate
                            If Not (oCylinderAxisRef Is Nothing) And Not (oFirstValveMatePlane Is Nothing) Then
                                bRet = oCylinderAxisRef.Select4(False, swSelData)
                                bRet = oFirstValveMatePlane.Select4(True, swSelData)
                                swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, _
                                                          False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)


                            End If


                            'Add Mate
                            If Not (oCylinderAxis Is Nothing) And Not (oValveAxis1 Is Nothing) Then
                                bRet = oCylinderAxis.Select4(False, swSelData)
                                bRet = oValveAxis1.Select4(True, swSelData)

                                ' The check uses each entity's own component transform; True
                                ' gives an ALIGNED coincident mate and False gives
                                ' ANTI_ALIGNED.
                                If IsAxisNormalToLine(oValveAxis1, oCompValveToAssemble.Transform2, oCylinderAxis, oComponent.Transform2) Then

                                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignALIGNED, _
                                                          False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)

                                    ' When AddMate3 reports code 5, the mate is passed on
                                    ' together with the same two entities: ChangeMate with 1
                                    ' here, and ChangeMateforCylAxis with 0 in the
                                    ' anti-aligned branch.
                                    If errcode = 5 Then
                                        ChangeMate(swMate, 1, oCylinderAxis, oValveAxis1)
                                    End If
                                Else

                                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, _
                                                          False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)

                                    If errcode = 5 Then
                                        ChangeMateforCylAxis(swMate, 0, oCylinderAxis, oValveAxis1)
                                    End If


                                End If
                            End If

                        Else


                            'Add Mate
                            If Not (oFirstValveMatePlane Is Nothing) And Not (oPrevTopPlane Is Nothing) Then
                                ' Later valves stack on the previous one: the previous valve's
                                ' oValveTopPlane is mated to this valve's plane, anti-aligned.
                                bRet = oPrevTopPlane.Select4(False, swSelData)
                                bRet = oFirstValveMatePlane.Select4(True, swSelData)

                                swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, _
                                                          False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)

                            End If

                            'Add Mate
                            If Not (oValveAxis1 Is Nothing) And Not (oPrevValveAxis1 Is Nothing) Then

                                bRet = oValveAxis1.Select4(False, swSelData)
                                bRet = oPrevValveAxis1.Select4(True, swSelData)

                                ' oPrevValveAxis1 came from the previous valve, so that valve's
                                ' transform is passed alongside it.
                                If IsAxisNormalToAxis(oValveAxis1, oCompValveToAssemble.Transform2, oPrevValveAxis1, oPrevComp.Transform2) Then

                                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignALIGNED, _
                                                            False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)

                                    If errcode = 5 Then
                                        ChangeMate(swMate, 1, oValveAxis1, oPrevValveAxis1)
                                    End If

                                Else

                                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, _
                                                                   False, 0, 0, 0, 0, 0, 0, 0, 0, False, errcode)

                                    If errcode = 5 Then
                                        ChangeMate(swMate, 0, oValveAxis1, oPrevValveAxis1)
                                    End If

                                End If
                            End If

                        End If

                        ' Runs once per placed valve, after its mates, with the list index i.
                        SaveProperty(oApp, oAssDoc, oCompValveToAssemble, oCavInfo.CavityID, i)

                        System.Windows.Forms.Application.DoEvents()

                        ' Carries this valve's edge and plane references forward, so the next
                        ' iteration mates to this valve instead of the cavity.
                        oPrevValveAxis1 = oValveAxis1
                        oFirstValveMateAxis = oValveAxis2
                        oPrevTopPlane = oValveTopPlane
                        oPlaneRef = oFirstValveMatePlane
                        oPrevComp = oCompValveToAssemble
                    End If
                Catch ex As Exception
                    oApp.CloseDoc(strValveList(i))
                    MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
                    Exit Function
                End Try
            Next
            ' Success is set only here, after every valve was placed.
            System.Windows.Forms.Application.DoEvents()
            'Sucessfully said that function is completed
            Success = True
            swSelMgr = Nothing
            swSelData = Nothing
            oCylinderAxis = Nothing
            oCylinderAxisRef = Nothing
            oCompValveToAssemble = Nothing
            swModelDoc = Nothing
            oFirstValveMatePlane = Nothing
            oValveTopPlane = Nothing
            oValveAxis1 = Nothing
            oValveAxis2 = Nothing

            swMate = Nothing

            'Function failed 
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try

        AssembleValvesWithSpotFaceOfCavity = Success
    End Function


#Region "Pattern Feature Functions"
    ''' <summary>
    ''' Assembles Pattern of Coils and Accessories
    ''' </summary>
    ''' <param name="oComp">Valve to be Mated</param>
    ''' <param name="oCavityInfo">Selected Cavity's Information</param>
    ''' <param name="strValveList">Valve File List</param>
    ''' <returns>Returns True if Success False otherwise</returns>
    ''' <remarks></remarks>
    Private Function AssemblePattern(ByVal oComp As Component2, ByVal oCavityInfo As CavityInfo, ByVal strValveList As String()) As Boolean
        ' Returns True once the pattern routine has returned True.
        Dim Success As Boolean
        Dim iTotalLayout As Integer
        Try
            Dim oFootPrintCavInfoColl As New CavCollect

            'Get Footprint Component Collection
            If Not GetFootprintCavityInfoList(oCavityInfo, oFootPrintCavInfoColl, iTotalLayout) Then Exit Function
            System.Windows.Forms.Application.DoEvents()
            ' A footprint with no matching cavities ends here with False before any part is
            ' placed.
            If oFootPrintCavInfoColl.Count = 0 Then Exit Function

            If Not AssemblePatternWithBHAndLP(oComp, oFootPrintCavInfoColl, strValveList, iTotalLayout) Then Exit Function
            Success = True
            oFootPrintCavInfoColl = Nothing
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
        AssemblePattern = Success
    End Function

#End Region

End Class
