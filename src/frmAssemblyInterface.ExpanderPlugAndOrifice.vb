Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData960
Imports VESTReadCavityData960.Extensions
Imports VESTReadCavityData960.Extensions.classes
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places one expander plug. It finds the cavity's mating edge, inserts the plug file and turns
    ''' it so its bore-plane normal follows the cavity axis. It then adds a concentric and a
    ''' coincident mate and tags the component with the cavity ID. Returns True only when it reaches
    ''' the end; every Exit Try and the Catch leave the default False.
    ''' </summary>
    Private Function AssembleExpanderPlug(ByRef oManiComponent As Component2, ByRef oCavityInfo As CavityInfo, ByRef strValveFile As String, ByRef strCoilFile As String, ByRef strOverrideFile As String) As Boolean
        Try
            Dim oEdgeOfSystem As Entity = Nothing
            Dim oSketchSegmentForNormal As SketchSegment = Nothing
            ' The True argument asks for the cavity edge in oEdgeOfSystem. Both a False return and
            ' a Nothing edge stop the method before any file is opened, so the assembly is left
            ' untouched.
            If Not GetCavityCenterAxis(oCavityInfo, oManiComponent, oSketchSegmentForNormal, Nothing, Nothing, True, oEdgeOfSystem) Then
                MsgBox(resManager.GetString("UnableToGetEdgeOfCavity") & oCavityInfo.CompID & resManager.GetString("ToConstrainTheExpanderPlug"), MsgBoxStyle.Exclamation, "MDTools 960")
                Exit Try
            End If
            If oEdgeOfSystem Is Nothing Then
                MsgBox(resManager.GetString("UnableToGetEdgeOfCavity") & oCavityInfo.CompID & resManager.GetString("ToConstrainTheExpanderPlug"), MsgBoxStyle.Exclamation, "MDTools 960")
                Exit Try
            End If
            Dim errors As Integer
            Dim intWarnings As Integer

            Dim oCompOcc As Component2
            Dim swModel As ModelDoc2
            ' Picks the document type from the file's extension, compared with SLDASM ignoring
            ' case; anything else, a name with no extension too, is opened as a part.
            If strValveFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                swModel = oApp.OpenDoc6(strValveFile, swDocumentTypes_e.swDocASSEMBLY, 0, "", errors, intWarnings)
            Else
                swModel = oApp.OpenDoc6(strValveFile, swDocumentTypes_e.swDocPART, 0, "", errors, intWarnings)
            End If
            If swModel Is Nothing Then
                MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFile & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
                Exit Try
            End If
            ' Opening the file makes it the active document, so the assembly is activated again by
            ' its title before the insert. AddComponent4 then adds the file that was just loaded.
            oAssDoc = oApp.ActivateDoc2(CObj(oAssDoc).GetTitle, True, errors)
            ' The three -1 values are the insert position in meters. The later Transform2
            ' assignment and the mates override it.
            oCompOcc = oAssDoc.AddComponent4(strValveFile, "", -1, -1, -1) 'in meters

            Dim swMate As Mate2
            swModel = Nothing
            ' The plug's own window is closed once it has been inserted; later steps work only
            ' through oCompOcc.
            oApp.CloseDoc(strValveFile)

            Dim boolstatus As Boolean
            Dim oPlugEdge As Entity
            Dim oBorePlane As Entity
            ' This fails only when the plug edge is missing. The bore plane may still come back
            ' Nothing, which skips the rotation and the coincident mate below.
            If Not GetEdgeOfPlugToConstraint(oCompOcc, oPlugEdge, oBorePlane) Then
                MsgBox(resManager.GetString("CouldNotLocateTheEdgeOfPlugToConstrain"), MsgBoxStyle.Information, "MDTools 960")
                Exit Try
            End If

            ' rotate the assembly so the plug is inside the expander tube
            If Not oBorePlane Is Nothing Then
                ' axis of bore
                Dim oBoreAxisComp As Double() = New Double(2) {}
                ' Unit Z. Carried through the plane's transform, it becomes the bore-plane normal.
                oBoreAxisComp = Nothing
                oBoreAxisComp = New Double(2) {}
                oBoreAxisComp(2) = 1
                Dim oBoreAxis As MathVector
                oBoreAxis = swMathUtil.CreateVector(oBoreAxisComp)

                Dim swBoreTransform As MathTransform
                swBoreTransform = CObj(oBorePlane).GetSpecificFeature2().Transform
                oBoreAxis = oBoreAxis.MultiplyTransform(swBoreTransform)

                Dim oCavityData As CavityData
                ' Reads the cavity geometry from the manifold's model in meters. If preparing or
                ' reading the axis fails, the plug keeps its insert orientation but is still
                ' mated.
                oCavityData = New CavityData(oApp, oCavityInfo.Cavity, oManiComponent.GetModelDoc2, swLengthUnit_e.swMETER)
                Dim swCavityAxis As MathVector
                ' AndAlso makes CavityAxis run only after PrepareCavityForRead succeeds.
                If oCavityData.PrepareCavityForRead AndAlso oCavityData.CavityAxis(swCavityAxis) Then
                    Dim swComponentToCavityTransform As MathTransform
                    ' The bore normal is the source and the cavity axis the target, so the
                    ' rotation carries the plug onto the cavity direction.
                    swComponentToCavityTransform = GetTransformationMatrix(oBoreAxis, swCavityAxis)
                    ' The transform only rotates: its translation is zero and its scale 1, so the
                    ' component turns about the origin. EditRebuild applies it before the mates
                    ' below compare directions.
                    oCompOcc.Transform2 = swComponentToCavityTransform
                    oAssDoc.EditRebuild()
                End If
            End If


            'Mate the plug with bore of the system
            If Not oPlugEdge Is Nothing And Not oEdgeOfSystem Is Nothing Then
                ' AddMate3 mates the current selection. The first Select4 with False clears
                ' anything selected and the second with True appends, leaving exactly the two mate
                ' entities.
                boolstatus = oEdgeOfSystem.Select4(False, Nothing)
                boolstatus = oPlugEdge.Select4(True, Nothing)
                ' Alignment follows IsEdgeNormalToEdgeNew, evaluated with each component's current
                ' transform, so it must run after the rotation above.
                If IsEdgeNormalToEdgeNew(oEdgeOfSystem, oManiComponent.Transform2, oPlugEdge, oCompOcc.Transform2) Then
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCONCENTRIC, swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                Else
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCONCENTRIC, swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                End If

            End If

            'Mate the bottom face or plug to the distance of the vesting tool
            If Not oEdgeOfSystem Is Nothing And Not oBorePlane Is Nothing Then
                ' Same selection pattern, this time for the coincident mate between the cavity
                ' edge and the plug's bore plane.
                boolstatus = oEdgeOfSystem.Select4(False, Nothing)
                boolstatus = oBorePlane.Select4(True, Nothing)
                ' IsEdgeNormalToPlaneNew chooses aligned or anti-aligned, again from both
                ' components' current transforms.
                If IsEdgeNormalToPlaneNew(oEdgeOfSystem, oManiComponent.Transform2, oBorePlane, oCompOcc.Transform2) Then
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                Else
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                End If
            End If
            ' Tags the new component with the cavity ID so it can be traced back to its cavity.
            ' Expander plugs are stored as Nocycle.
            SaveProperty(oApp, oAssDoc, oCompOcc, oCavityInfo.CavityID, CyclingFeature_e.Nocycle)

            oSketchSegmentForNormal = Nothing
            swModel = Nothing
            swMate = Nothing
            oEdgeOfSystem = Nothing
            oBorePlane = Nothing
            oCompOcc = Nothing
            oPlugEdge = Nothing
            AssembleExpanderPlug = True
        Catch ex As Exception
            ' Any exception is shown to the user and the function returns False. Mates added
            ' before the failure remain in the assembly.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as AssembleExpanderPlug for an orifice plug or, when IsOrificeDisc is True, an
    ''' orifice disc. What differs is which cavity step supplies the mating edge, the message text
    ''' and the cycling value stored.
    ''' </summary>
    Public Function AssembleOrifice(ByRef oManiComponent As Component2, ByRef oCavityInfo As CavityInfo, ByRef strValveFile As String, ByRef strCoilFile As String, ByRef strOverrideFile As String, ByVal IsOrificeDisc As Boolean) As Boolean
        Try
            Dim orificestartstep As Short = 0 'flag for getting cavity details of orifice startstep
            ' A CV cavity of orifice type 2 with no start index gets no plug: the function leaves
            ' quietly with False and no message. Discs are never skipped here.
            If (oCavityInfo.CavityType = "CV") And (oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.TwoPortOrifice) And (oCavityInfo.OrificeStartIndex <= 0) And Not IsOrificeDisc Then
                Exit Try
            End If
            'If orifice is present and we need to use the coordinates of startstep
            If oCavityInfo.OrificeStartIndex > 0 And Not IsOrificeDisc Then
                orificestartstep = oCavityInfo.OrificeStartIndex
            End If
            ' Resource key for the end of the edge-error message; it is switched to the disc text
            ' below.
            Dim thirdline As String = "ToConstrainTheOrificePlug"
            'If valve ,dsc
            If IsOrificeDisc Then
                ' For discs the threaded step always wins, even when an orifice start index is
                ' set.
                orificestartstep = oCavityInfo.ThreadedStepIndex
                thirdline = "ToConstrainTheOrificeDisc"
            End If
            Dim oEdgeOfSystem As Entity = Nothing
            Dim oSketchSegmentForNormal As SketchSegment = Nothing
            ' Takes the edge at the chosen step rather than the cavity's default edge.
            If Not GetCavityCenterAxisAandEdgeForStep(oCavityInfo, oManiComponent, oSketchSegmentForNormal, Nothing, Nothing, True, oEdgeOfSystem, orificestartstep) Then
                MsgBox(resManager.GetString("UnableToGetEdgeOfCavity") & oCavityInfo.CompID & " " & resManager.GetString(thirdline), MsgBoxStyle.Exclamation, "MDTools 960")
                Exit Try
            End If
            If oEdgeOfSystem Is Nothing Then
                MsgBox(resManager.GetString("UnableToGetEdgeOfCavity") & oCavityInfo.CompID & " " & resManager.GetString(thirdline), MsgBoxStyle.Exclamation, "MDTools 960")
                Exit Try
            End If
            Dim errors As Integer
            Dim intWarnings As Integer

            Dim oCompOcc As Component2
            Dim swModel As ModelDoc2
            If strValveFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                swModel = oApp.OpenDoc6(strValveFile, swDocumentTypes_e.swDocASSEMBLY, 0, "", errors, intWarnings)
            Else
                swModel = oApp.OpenDoc6(strValveFile, swDocumentTypes_e.swDocPART, 0, "", errors, intWarnings)
            End If
            If swModel Is Nothing Then
                MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFile & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
                Exit Try
            End If
            oAssDoc = oApp.ActivateDoc2(CObj(oAssDoc).GetTitle, True, errors)
            oCompOcc = oAssDoc.AddComponent4(strValveFile, "", -1, -1, -1) 'in meters

            Dim swMate As Mate2
            swModel = Nothing
            oApp.CloseDoc(strValveFile)

            Dim boolstatus As Boolean
            Dim oPlugEdge As Entity
            Dim oBorePlane As Entity
            If Not GetEdgeOfPlugToConstraint(oCompOcc, oPlugEdge, oBorePlane) Then
                MsgBox(resManager.GetString("CouldNotLocateTheEdgeOfPlugToConstrain"), MsgBoxStyle.Information, "MDTools 960")
                Exit Try
            End If

            ' rotate the assembly so the plug is inside the tool
            If Not oBorePlane Is Nothing Then
                ' axis of bore
                Dim oBoreAxisComp As Double() = New Double(2) {}
                oBoreAxisComp = Nothing
                oBoreAxisComp = New Double(2) {}
                oBoreAxisComp(2) = 1
                Dim oBoreAxis As MathVector
                oBoreAxis = swMathUtil.CreateVector(oBoreAxisComp)

                Dim swBoreTransform As MathTransform
                swBoreTransform = CObj(oBorePlane).GetSpecificFeature2().Transform
                oBoreAxis = oBoreAxis.MultiplyTransform(swBoreTransform)

                Dim oCavityData As CavityData
                oCavityData = New CavityData(oApp, oCavityInfo.Cavity, oManiComponent.GetModelDoc2, swLengthUnit_e.swMETER)
                Dim swCavityAxis As MathVector
                If oCavityData.PrepareCavityForRead AndAlso oCavityData.CavityAxis(swCavityAxis) Then
                    Dim swComponentToCavityTransform As MathTransform
                    swComponentToCavityTransform = GetTransformationMatrix(oBoreAxis, swCavityAxis)
                    oCompOcc.Transform2 = swComponentToCavityTransform
                    oAssDoc.EditRebuild()
                End If
            End If

            'Mate the plug with bore of the system
            If Not oPlugEdge Is Nothing And Not oEdgeOfSystem Is Nothing Then
                boolstatus = oEdgeOfSystem.Select4(False, Nothing)
                boolstatus = oPlugEdge.Select4(True, Nothing)
                If IsEdgeNormalToEdgeNew(oEdgeOfSystem, oManiComponent.Transform2, oPlugEdge, oCompOcc.Transform2) Then
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCONCENTRIC, swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                Else
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCONCENTRIC, swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                End If

            End If

            'Mate the bottom face or plug to the distance of the vesting tool
            If Not oEdgeOfSystem Is Nothing And Not oBorePlane Is Nothing Then
                boolstatus = oEdgeOfSystem.Select4(False, Nothing)
                boolstatus = oBorePlane.Select4(True, Nothing)
                If IsEdgeNormalToPlaneNew(oEdgeOfSystem, oManiComponent.Transform2, oBorePlane, oCompOcc.Transform2) Then
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                Else
                    swMate = oAssDoc.AddMate3(swMateType_e.swMateCOINCIDENT, swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, errors)
                End If
            End If
            ' Orifice components are tagged with Undefined instead of Nocycle.
            SaveProperty(oApp, oAssDoc, oCompOcc, oCavityInfo.CavityID, CyclingFeature_e.Undefined)
            oSketchSegmentForNormal = Nothing
            swModel = Nothing
            swMate = Nothing
            oEdgeOfSystem = Nothing
            oBorePlane = Nothing
            oCompOcc = Nothing
            oPlugEdge = Nothing
            AssembleOrifice = True
        Catch ex As Exception
            ' Failures are reported and return False, as in AssembleExpanderPlug.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function

    ''' <summary>
    ''' Builds a rotation-only transform that turns oVect1 onto oVect2 about their common normal.
    ''' Both inputs are normalised first. The axis is their normalised cross product; for parallel
    ''' or opposite vectors, which have none, an axis square to oVect1 stands in.
    ''' </summary>
    Private Function GetTransformationMatrix(ByVal oVect1 As MathVector, ByVal oVect2 As MathVector) As MathTransform
        Dim swTransMatrix(15) As Double

        oVect1 = oVect1.Normalise
        oVect2 = oVect2.Normalise
        Dim swMathVectNormal As MathVector = oVect1.Cross(oVect2)
        ' Crossing oVect1 with X, or with Y when oVect1 lies near X, gives such an axis.
        If oUtility.IsTendsToZero(Sqrt(swMathVectNormal.Dot(swMathVectNormal))) Then swMathVectNormal = oVect1.Cross(swMathUtil.CreateVector(If(Abs(oVect1.ArrayData(0)) < 0.7, New Double() {1, 0, 0}, New Double() {0, 1, 0})))
        swMathVectNormal = swMathVectNormal.Normalise

        ' Acos returns 0 to π, so the angle alone cannot tell the turning direction; the 45° probe
        ' below settles it. The dot is held to -1 to 1, which rounding can pass, giving NaN.
        Dim angle As Double = Acos(Max(-1, Min(1, oVect1.Dot(oVect2))))
        Dim tempVector(2) As Double
        Dim tempMathVector As MathVector
        tempMathVector = swMathUtil.CreateVector(tempVector)
        tempVector(0) = oVect1.ArrayData(0)
        tempVector(1) = oVect1.ArrayData(1)
        tempVector(2) = oVect1.ArrayData(2)
        tempMathVector.ArrayData = tempVector

        ' Probe: a copy of oVect1 is turned 45° about the normal, and oVect1 crossed with the
        ' result shows which way that routine turns. If the cross points against the normal, the
        ' angle becomes 2π minus itself. Example: oVect1 (0,0,1) and oVect2 (1,0,0) give normal
        ' (0,1,0) and angle π/2. The probe yields (-0.707,0,0.707) and the cross (0,-1,0), so the
        ' dot is -1 and the angle becomes 3π/2.
        RotateVectorAbtAnAxis(tempMathVector, swMathVectNormal, PI / 4)
        tempMathVector = oVect1.Cross(tempMathVector).Normalise

        If swMathVectNormal.Dot(tempMathVector) < 0 Then
            angle = 360 * PI / 180 - angle
        End If

        ' Axis-angle terms. Indices 0 to 8 hold the 3×3 rotation row by row.
        Dim c As Double = Cos(angle)
        Dim s As Double = Sin(angle)
        Dim t As Double = 1 - c

        ' Continuing the example: c 0, s -1 and t 1 with normal (0,1,0) give element 4 = 1,
        ' element 2 = -1 and element 6 = 1. All other rotation entries are 0.
        swTransMatrix(0) = c + swMathVectNormal.ArrayData(0) * swMathVectNormal.ArrayData(0) * t
        swTransMatrix(4) = c + swMathVectNormal.ArrayData(1) * swMathVectNormal.ArrayData(1) * t
        swTransMatrix(8) = c + swMathVectNormal.ArrayData(2) * swMathVectNormal.ArrayData(2) * t

        Dim tmp1 As Double = swMathVectNormal.ArrayData(0) * swMathVectNormal.ArrayData(1) * t
        Dim tmp2 As Double = swMathVectNormal.ArrayData(2) * s
        swTransMatrix(1) = tmp1 - tmp2
        swTransMatrix(3) = tmp1 + tmp2

        tmp1 = swMathVectNormal.ArrayData(0) * swMathVectNormal.ArrayData(2) * t
        tmp2 = swMathVectNormal.ArrayData(1) * s
        swTransMatrix(2) = tmp1 + tmp2
        swTransMatrix(6) = tmp1 - tmp2

        tmp1 = swMathVectNormal.ArrayData(1) * swMathVectNormal.ArrayData(2) * t
        tmp2 = swMathVectNormal.ArrayData(0) * s
        swTransMatrix(5) = tmp1 - tmp2
        swTransMatrix(7) = tmp1 + tmp2
        ' Index 12 is the scale in the 16-value SolidWorks transform layout. Indices 9 to 11, the
        ' translation, stay 0, so the result rotates about the origin.
        swTransMatrix(12) = 1
        GetTransformationMatrix = swMathUtil.CreateTransform(swTransMatrix)
    End Function


    ''' <summary>
    ''' Rotates VectorToRotate by Angle about RotationalAxis, which must be a unit vector for the
    ''' result to keep its length. Each output component is the input dotted with one row of the
    ''' matrix in the comment below. Example: (0,0,1) turned about (0,1,0) by π/4 gives
    ''' (-0.707,0,0.707).
    ''' </summary>
    Private Sub RotateVectorAbtAnAxis(ByRef VectorToRotate As MathVector, ByVal RotationalAxis As MathVector, ByVal Angle As Double)
        Dim tempVector(2) As Double
        Dim tempRotAxis(2) As Double
        Dim tempVectorRotated(2) As Double
        Dim RotationMatrix(2, 2) As Double

        tempVector = VectorToRotate.ArrayData
        tempRotAxis = RotationalAxis.ArrayData

        Dim pha As Double = Angle
        Dim c As Double = Cos(pha)
        Dim s As Double = Sin(pha)
        Dim t As Double = 1 - c

        ''x*x*(1-c)+c ''x*y*(1-c)+zs ''x*z*(1-c)-ys
        ''y*x*(1-c)-zs ''y*y*(1-c)+c  ''y*z*(1-c)+xs
        ''z*x*(1-c)+ys ''z*y*(1-c)-xs ''z*z*(1-c)+c

        RotationMatrix(0, 0) = tempRotAxis(0) * tempRotAxis(0) * t + c
        RotationMatrix(0, 1) = tempRotAxis(1) * tempRotAxis(0) * t + tempRotAxis(2) * s
        RotationMatrix(0, 2) = tempRotAxis(2) * tempRotAxis(0) * t - tempRotAxis(1) * s
        RotationMatrix(1, 0) = tempRotAxis(1) * tempRotAxis(0) * t - tempRotAxis(2) * s
        RotationMatrix(1, 1) = tempRotAxis(1) * tempRotAxis(1) * t + c
        RotationMatrix(1, 2) = tempRotAxis(2) * tempRotAxis(1) * t + tempRotAxis(0) * s
        RotationMatrix(2, 0) = tempRotAxis(0) * tempRotAxis(2) * t + tempRotAxis(1) * s
        RotationMatrix(2, 1) = tempRotAxis(2) * tempRotAxis(1) * t - tempRotAxis(0) * s
        RotationMatrix(2, 2) = tempRotAxis(2) * tempRotAxis(2) * t + c

        tempVectorRotated(0) = tempVector(0) * RotationMatrix(0, 0) + tempVector(1) * RotationMatrix(0, 1) + tempVector(2) * RotationMatrix(0, 2)
        tempVectorRotated(1) = tempVector(0) * RotationMatrix(1, 0) + tempVector(1) * RotationMatrix(1, 1) + tempVector(2) * RotationMatrix(1, 2)
        tempVectorRotated(2) = tempVector(0) * RotationMatrix(2, 0) + tempVector(1) * RotationMatrix(2, 1) + tempVector(2) * RotationMatrix(2, 2)

        ' The result goes back through the vector's ArrayData, changing the object the caller
        ' passed in.
        VectorToRotate.ArrayData = tempVectorRotated
    End Sub

    ''' <summary>
    ''' Finds the plug's mating references through attribute features stored in the part.
    ''' VESTMDToolBottomFace must carry REFFEATUREID BOTTOMPLANE to supply oBottomPlane, and
    ''' VESTMDToolPLugEdge must carry PLUGEDGE to supply oPlugEdge. Only the plug edge decides the
    ''' True result; a missing bottom plane stays Nothing.
    ''' </summary>
    Private Function GetEdgeOfPlugToConstraint(ByRef oCompOcc As Component2, ByRef oPlugEdge As Entity, ByRef oBottomPlane As Entity) As Boolean
        Try
            Dim oAttribute As SolidWorks.Interop.sldworks.Attribute
            Dim oParameter As Parameter
            Dim swFeat As Feature
            ' Feature names and parameter values are compared exactly, so plug files must use
            ' these spellings and cases.
            swFeat = oCompOcc.FeatureByName("VESTMDToolBottomFace")
            If Not swFeat Is Nothing Then
                oAttribute = swFeat.GetSpecificFeature2()
                If Not oAttribute Is Nothing Then
                    oParameter = oAttribute.GetParameter("REFFEATUREID")
                    If Not oParameter Is Nothing Then
                        If oParameter.GetStringValue() = "BOTTOMPLANE" Then
                            oBottomPlane = oAttribute.GetEntity2
                        End If
                    End If
                End If
            End If
            swFeat = oCompOcc.FeatureByName("VESTMDToolPLugEdge")
            If Not swFeat Is Nothing Then
                oAttribute = swFeat.GetSpecificFeature2()
                If Not oAttribute Is Nothing Then
                    oParameter = oAttribute.GetParameter("REFFEATUREID")
                    If Not oParameter Is Nothing Then
                        If oParameter.GetStringValue() = "PLUGEDGE" Then
                            oPlugEdge = oAttribute.GetEntity2
                            GetEdgeOfPlugToConstraint = True
                        End If
                    End If
                End If
            End If
            oAttribute = Nothing
            oParameter = Nothing
            swFeat = Nothing
        Catch ex As Exception
            ' Errors are shown and the function returns False, so the caller's own "could not
            ' locate" message follows as well.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function
End Class
