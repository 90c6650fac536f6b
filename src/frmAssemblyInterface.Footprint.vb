Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData960
Imports VESTManifold960
Imports VESTDatabaseUtility960
Imports VestLocalization


Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

#Region "Global Declarations"
#End Region

	''' <summary>
	''' Fills the manifold face and two footprint sketch lines for one pattern. The first port name
	''' of the chosen pair sets oLpFace1 and oManiFace, and the second sets oLpFace2. Returns True
	''' only when the loop finishes. On the first failed lookup it shows a message and returns the
	''' default False. Ports that match neither name are skipped, so a pattern without them leaves
	''' the outputs as passed in.
	''' </summary>
	Private Function GetAxisAndPlaneForPattern(ByRef oMCompont As Component2, ByRef oCavFPColl As CavCollect, _
	 ByRef oManiFace As Entity, ByRef oLpFace1 As SketchSegment, ByRef oLpFace2 As SketchSegment, ByRef nLpval As Byte) As Boolean
		Dim oCylAxis As SketchSegment = Nothing
		Dim i As Integer
		Dim strPortName As String

		For i = 1 To oCavFPColl.Count
			Application.DoEvents()
			strPortName = oCavFPColl(i).PortApplicationName
			' nLpval picks the port-name pair: 0 gives BH1 then BH2, 1 gives LP then BH1, and any
			' other value gives LP1 then LP2.
			If nLpval = 0 Then
				If strPortName = "BH1" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace1) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfBh1OfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
					' Only the first port of the pair sets oManiFace, which later takes the
					' face-to-face mate with the valve.
					If Not GetCavityCenterAxis(oCavFPColl(i), oMCompont, oCylAxis, oManiFace, Nothing, False, Nothing) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfManifoldContainingThePattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				ElseIf strPortName = "BH2" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace2) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfBh2OfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				End If
			ElseIf nLpval = 1 Then
				If strPortName = "LP" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace1) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfLpOfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
					If Not GetCavityCenterAxis(oCavFPColl(i), oMCompont, oCylAxis, oManiFace, Nothing, False, Nothing) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfManifoldContainingThePattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				ElseIf strPortName = "BH1" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace2) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfBh1OfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				End If
			Else
				' Any nLpval other than 0 or 1 lands here, for example 2 or 255.
				If strPortName = "LP1" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace1) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfLp1OfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
					If Not GetCavityCenterAxis(oCavFPColl(i), oMCompont, oCylAxis, oManiFace, Nothing, False, Nothing) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfManifoldContainingThePattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				ElseIf strPortName = "LP2" Then
					If Not GetAxisAndFaceOfFootPrint(oMCompont, oCavFPColl(i), oLpFace2) Then
						MsgBox(resManager.GetString("UnableToGetTheFaceOfLp2OfPattern"), MsgBoxStyle.Information, "MDTools 960")
						Exit Function
					End If
				End If
			End If
		Next

		' Reached only when no lookup failed, including when no port name matched.
		GetAxisAndPlaneForPattern = True
		oCylAxis = Nothing
	End Function

	''' <summary>
	''' Places the valve, then the coil and then the override into the active assembly, mating each
	''' to the part before it. The valve mates to the manifold pattern. The coil mates to the valve.
	''' The override mates to the coil, or to the valve when strCoilFile is empty. Each stage opens
	''' the file, reactivates the assembly, adds the component and collects its faces and axes with
	''' GetPlaneAndAxis. It then adds the mates. Any early exit or caught exception returns False.
	''' </summary>
	Private Function AssemblePatternWithBHAndLP(ByRef oMCompont As Component2, ByRef oCavInfoColl As CavCollect,
	 ByRef strValveFile As String, ByRef strCoilFile As String, ByRef strOverrideFile As String, ByRef LpVal As Byte) As Boolean
		Dim nErrors As Integer
		Dim oCoilFace As Entity = Nothing, oOverrideFace As Entity = Nothing, oValveFace As Entity = Nothing
		Dim oCoilAxis1 As Entity = Nothing, oCoilAxis2 As Entity = Nothing
		Dim oCoilComp As Component2 = Nothing
		Dim oLpAxis1 As SketchSegment = Nothing
		Dim oManiFace As Entity = Nothing, oOverrideAxis1 As Entity = Nothing, oOverrideAxis2 As Entity = Nothing
		Dim oLpAxis2 As SketchSegment = Nothing
		Dim oCoilOverrideFace As Entity = Nothing, oOverrideTopFace As Entity = Nothing, oValveCoilFace As Entity = Nothing
		Dim oValveAxis1 As Entity = Nothing, oValveAxis2 As Entity = Nothing
		Dim nWarnings As Integer
		Dim blnRet As Boolean
		Dim oMate As Mate2
		Dim oOverrideComp As Component2, oValveComp As Component2
		Dim oModelDoc As ModelDoc2

		Try
			' Must run first, because every valve mate below uses the manifold face and pattern
			' lines it returns.
			If Not GetAxisAndPlaneForPattern(oMCompont, oCavInfoColl, oManiFace, oLpAxis1, oLpAxis2, LpVal) Then
				MsgBox(resManager.GetString("UnableToGetFaceAndAxisFromManifold"), MsgBoxStyle.Information, "MDTools 960")
				Exit Function
			End If

			' Chooses the OpenDoc6 document type from the file's extension: 2 opens an assembly
			' and 1 opens a part. "valve.SLDASM" and "valve.sldasm" both use type 2, whatever
			' dots the folder names hold.
			If strValveFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
				oModelDoc = oApp.OpenDoc6(strValveFile, 2, 0, "", nErrors, nWarnings)
			Else
				oModelDoc = oApp.OpenDoc6(strValveFile, 1, 0, "", nErrors, nWarnings)
			End If
			If oModelDoc Is Nothing Then
				MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFile & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
				Exit Function
			End If
			oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, nErrors)
			' The component is added at (-1, -1, -1). Only the mates below position it.
			oValveComp = oAssDoc.AddComponent4(strValveFile, "", -1, -1, -1)
			If Not GetPlaneAndAxis(oValveComp, oValveFace, oValveCoilFace, oValveAxis1, oValveAxis2) Then
				oApp.CloseDoc(strValveFile)
				Exit Function
			End If
			oAssDoc.ClearSelection2(True)

			' Coincident mate with the manifold face selected first and the valve face appended,
			' using anti-aligned alignment (1). Both faces must exist, or no mate is made.
			If Not oManiFace Is Nothing And Not oValveFace Is Nothing Then
				blnRet = oManiFace.Select4(False, Nothing)
				blnRet = oValveFace.Select4(True, Nothing)
				oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
			End If

			' Mates the valve axis to a footprint sketch line as coincident. The alignment depends
			' on IsAxisNormalToLine: aligned (0) when it is true, anti-aligned (1) otherwise. When
			' AddMate3 reports code 5, ChangeMateForFP gets the opposite alignment value.
			If Not oLpAxis1 Is Nothing And Not oValveAxis1 Is Nothing Then
				blnRet = oLpAxis1.Select4(False, Nothing)
				blnRet = oValveAxis1.Select4(True, Nothing)
				' The parentheses turn the manifold transform into an expression, so it is passed
				' by value whatever the parameter declaration.
				If IsAxisNormalToLine(oValveAxis1, oValveComp.Transform2, oLpAxis1, (oMCompont.Transform2)) Then
					oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					If nErrors = 5 Then
						ChangeMateForFP(oMate, 1, oLpAxis1, oValveAxis1)
					End If
				Else
					oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					If nErrors = 5 Then
						ChangeMateForFP(oMate, 0, oLpAxis1, oValveAxis1)
					End If
				End If
				oAssDoc.ClearSelection2(True)
			End If

			' Same test and fallback as the first axis, using the second sketch line and the
			' second valve axis.
			If Not oLpAxis2 Is Nothing And Not oValveAxis2 Is Nothing Then
				blnRet = oLpAxis2.Select4(False, Nothing)
				blnRet = oValveAxis2.Select4(True, Nothing)
				If IsAxisNormalToLine(oValveAxis2, oValveComp.Transform2, oLpAxis2, (oMCompont.Transform2)) Then
					oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					If nErrors = 5 Then
						ChangeMateForFP(oMate, 1, oLpAxis2, oValveAxis2)
					End If
				Else
					oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					If nErrors = 5 Then
						ChangeMateForFP(oMate, 0, oLpAxis2, oValveAxis2)
					End If
				End If
			End If
			oApp.CloseDoc(strValveFile)

			' The coil stage is optional. An empty path skips it, and the override then mates to
			' the valve.
			If strCoilFile <> "" Then
				If strCoilFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
					oModelDoc = oApp.OpenDoc6(strCoilFile, 2, 0, "", nErrors, nWarnings)
				Else
					oModelDoc = oApp.OpenDoc6(strCoilFile, 1, 0, "", nErrors, nWarnings)
				End If
				If oModelDoc Is Nothing Then
					MsgBox(resManager.GetString("UnableToLoadPart") & " " & strCoilFile & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
					Exit Function
				End If
				' The assembly is reactivated for the same reason as in the valve stage, before
				' the coil component is added.
				oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, nErrors)
				oCoilComp = oAssDoc.AddComponent4(strCoilFile, "", -1, -1, -1)
				If Not GetPlaneAndAxis(oCoilComp, oCoilFace, oCoilOverrideFace, oCoilAxis1, oCoilAxis2) Then
					oApp.CloseDoc(strCoilFile)
					Exit Function
				End If

				' The coil's first face mates anti-aligned to the valve's second face, the one
				' GetPlaneAndAxis returns for the coil seat.
				If Not oValveCoilFace Is Nothing And Not oCoilFace Is Nothing Then
					blnRet = oValveCoilFace.Select4(False, Nothing)
					blnRet = oCoilFace.Select4(True, Nothing)
					oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
				End If

				' Axis-to-axis mates use IsAxisNormalToAxis with both component transforms, and
				' ChangeMate is the fallback for code 5 instead of ChangeMateForFP. The swapped
				' alignment value follows the same 0/1 rule as the valve mates.
				If Not oCoilAxis1 Is Nothing And Not oValveAxis1 Is Nothing Then
					blnRet = oCoilAxis1.Select4(False, Nothing)
					blnRet = oValveAxis1.Select4(True, Nothing)
					If IsAxisNormalToAxis(oCoilAxis1, oCoilComp.Transform2, oValveAxis1, oValveComp.Transform2) Then
						oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
						If nErrors = 5 Then
							ChangeMate(oMate, 1, oCoilAxis1, oValveAxis1)
						End If
					Else
						oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
						If nErrors = 5 Then
							ChangeMate(oMate, 0, oCoilAxis1, oValveAxis1)
						End If
					End If
				End If

				If Not oCoilAxis2 Is Nothing And Not oValveAxis2 Is Nothing Then
					blnRet = oCoilAxis2.Select4(False, Nothing)
					blnRet = oValveAxis2.Select4(True, Nothing)
					If IsAxisNormalToAxis(oCoilAxis2, oCoilComp.Transform2, oValveAxis2, oValveComp.Transform2) Then
						oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
						If nErrors = 5 Then
							ChangeMate(oMate, 1, oCoilAxis2, oValveAxis2)
						End If
					Else
						oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
						If nErrors = 5 Then
							ChangeMate(oMate, 0, oCoilAxis2, oValveAxis2)
						End If
					End If
				End If
				oApp.CloseDoc(strCoilFile)
			End If

			' The override stage is optional, and it runs after the coil stage so the coil
			' geometry already exists.
			If strOverrideFile <> "" Then
				If strOverrideFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
					oModelDoc = oApp.OpenDoc6(strOverrideFile, 2, 0, "", nErrors, nWarnings)
				Else
					oModelDoc = oApp.OpenDoc6(strOverrideFile, 1, 0, "", nErrors, nWarnings)
				End If
				If oModelDoc Is Nothing Then
					MsgBox(resManager.GetString("UnableToLoadPart") & " " & strOverrideFile & " " & resManager.GetString("IntoAssembly"), MsgBoxStyle.Information, "MDTools 960")
					Exit Function
				End If
				oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, nErrors)
				oOverrideComp = oAssDoc.AddComponent4(strOverrideFile, "", -1, -1, -1)
				If Not GetPlaneAndAxis(oOverrideComp, oOverrideFace, oOverrideTopFace, oOverrideAxis1, oOverrideAxis2) Then
					oApp.CloseDoc(strOverrideFile)
					Exit Function
				End If

				' The target is chosen by whether a coil path was given. With a coil, the override
				' mates to the coil's override face and axes. Without one, it mates to the valve's
				' coil face and axes.
				If strCoilFile <> "" Then
					If Not oCoilOverrideFace Is Nothing And Not oOverrideFace Is Nothing Then
						blnRet = oCoilOverrideFace.Select4(False, Nothing)
						blnRet = oOverrideFace.Select4(True, Nothing)
						oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					End If

					If Not oOverrideAxis1 Is Nothing And Not oCoilAxis1 Is Nothing Then
						blnRet = oOverrideAxis1.Select4(False, Nothing)
						blnRet = oCoilAxis1.Select4(True, Nothing)
						If IsAxisNormalToAxis(oOverrideAxis1, oOverrideComp.Transform2, oCoilAxis1, oCoilComp.Transform2) Then
							oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 1, oOverrideAxis1, oCoilAxis1)
							End If
						Else
							oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 0, oOverrideAxis1, oCoilAxis1)
							End If
						End If
					End If

					If Not oOverrideAxis2 Is Nothing And Not oCoilAxis2 Is Nothing Then
						blnRet = oOverrideAxis2.Select4(False, Nothing)
						blnRet = oCoilAxis2.Select4(True, Nothing)
						If IsAxisNormalToAxis(oOverrideAxis2, oOverrideComp.Transform2, oCoilAxis2, oCoilComp.Transform2) Then
							oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 1, oOverrideAxis2, oCoilAxis2)
							End If
						Else
							oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 0, oOverrideAxis2, oCoilAxis2)
							End If
						End If
					End If
				Else
					If Not oValveCoilFace Is Nothing And Not oOverrideFace Is Nothing Then
						blnRet = oValveCoilFace.Select4(False, Nothing)
						blnRet = oOverrideFace.Select4(True, Nothing)
						oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
					End If

					If Not oOverrideAxis1 Is Nothing And Not oValveAxis1 Is Nothing Then
						blnRet = oOverrideAxis1.Select4(False, Nothing)
						blnRet = oValveAxis1.Select4(True, Nothing)
						If IsAxisNormalToAxis(oOverrideAxis1, oOverrideComp.Transform2, oValveAxis1, oValveComp.Transform2) Then
							oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 1, oOverrideAxis1, oValveAxis1)
							End If
						Else
							oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 0, oOverrideAxis1, oValveAxis1)
							End If
						End If
					End If

					If Not oOverrideAxis2 Is Nothing And Not oValveAxis2 Is Nothing Then
						blnRet = oOverrideAxis2.Select4(False, Nothing)
						blnRet = oValveAxis2.Select4(True, Nothing)
						If IsAxisNormalToAxis(oOverrideAxis2, oOverrideComp.Transform2, oValveAxis2, oValveComp.Transform2) Then
							oMate = oAssDoc.AddMate3(0, 0, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 1, oOverrideAxis2, oValveAxis2)
							End If
						Else
							oMate = oAssDoc.AddMate3(0, 1, False, 0, 0, 0, 0, 0, 0, 0, 0, False, nErrors)
							If nErrors = 5 Then
								ChangeMate(oMate, 0, oOverrideAxis2, oValveAxis2)
							End If
						End If
					End If
				End If
				oApp.CloseDoc(strOverrideFile)
			End If

			' Lets pending window messages run before reporting success.
			Application.DoEvents()
			AssemblePatternWithBHAndLP = True
			oLpAxis1 = Nothing
			oLpAxis2 = Nothing
			oManiFace = Nothing
			oValveComp = Nothing
			oCoilComp = Nothing
			oOverrideComp = Nothing
			oModelDoc = Nothing
			oValveFace = Nothing
			oValveCoilFace = Nothing
			oValveAxis1 = Nothing
			oValveAxis2 = Nothing
			oMate = Nothing
			oCoilFace = Nothing
			oCoilOverrideFace = Nothing
			oCoilAxis1 = Nothing
			oCoilAxis2 = Nothing
			oOverrideFace = Nothing
			oOverrideTopFace = Nothing
			oOverrideAxis1 = Nothing
			oOverrideAxis2 = Nothing
		Catch ex As Exception
			' Any exception from the CAD calls ends up here. The message is shown and the
			' function returns False.
			MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
		End Try
	End Function

	''' <summary>
	''' Returns, through oCylinderAxis, the first segment of the sketch that sits under the cavity's
	''' feature. The feature is looked up by name on the component occurrence, so the segment
	''' belongs to that occurrence in the assembly.
	''' </summary>
	Private Function GetAxisAndFaceOfFootPrint(ByRef oCompOcc As Component2, ByRef oCavityInfo As CavityInfo, ByRef oCylinderAxis As SketchSegment) As Boolean
		Dim oCompFeat As Feature, oSubFeat As Feature, oCavFeat As Feature
		Dim oSketch As Sketch
		Dim vSegments As Object

		Try
			oCavFeat = oCavityInfo.Cavity
			oCompFeat = oCompOcc.FeatureByName(oCavFeat.Name)
			' The first sub-feature is taken to be a sketch. GetSpecificFeature2 yields the Sketch
			' interface from that feature.
			oSubFeat = oCompFeat.GetFirstSubFeature()
			oSketch = oSubFeat.GetSpecificFeature2()
			vSegments = oSketch.GetSketchSegments()
			oSubFeat = Nothing
			' Without segments, oCylinderAxis keeps its incoming value, yet the function still
			' returns True.
			If Not IsNothing(vSegments) Then
				' LBound is used so the lower bound of the returned array does not have to be
				' known in advance.
				oCylinderAxis = vSegments(LBound(vSegments, 1))
			End If
			GetAxisAndFaceOfFootPrint = True
			oSketch = Nothing
			oCavFeat = Nothing
			oCompFeat = Nothing
		Catch ex As Exception
			MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
		End Try
	End Function

	''' <summary>
	''' Gathers every footprint record that shares oCavityInfo's trimmed FootPrintID into
	''' oCavInfoColl. Counts how many of them have cavity type LP, then removes the whole group from
	''' oCavInfoList. nLpCount is only incremented, so the caller sets its starting value. A cavity
	''' that is not a footprint returns False and leaves everything unchanged.
	''' </summary>
	Private Function GetFootprintCavityInfoList(ByVal oCavityInfo As CavityInfo, ByRef oCavInfoColl As CavCollect, ByRef nLpCount As Integer) As Boolean
		Dim i As Integer
		Dim strFootPrintID As String

		Try
			If Not oCavityInfo.IsFootPrint Then
				Exit Function
			End If
			strFootPrintID = Trim(oCavityInfo.FootPrintID)
			Application.DoEvents()
			' Matching uses trimmed IDs on both sides, so "FP1 " and "FP1" fall into the same
			' group.
			For i = 1 To oCavInfoList.Count
				If oCavInfoList(i).IsFootPrint AndAlso Trim(oCavInfoList(i).FootPrintID) = strFootPrintID Then
					oCavInfoColl.Add(oCavInfoList(i), "")
					' Cavity type is trimmed and uppercased before the comparison, so " lp" counts
					' as LP.
					If Trim(oCavInfoList(i).CavityType).ToUpper(New System.Globalization.CultureInfo(1)) = "LP" Then
						nLpCount = nLpCount + 1
					End If
				End If
			Next

			Application.DoEvents()
			' Removal runs backwards so that removing an item does not shift entries that have not
			' been visited yet. With matches at indices 2 and 4, index 4 goes first and index 2
			' still points at the same record. Going forwards, removing 2 would move the old index
			' 3 into slot 2, and that slot would be skipped.
			For i = oCavInfoList.Count To 1 Step -1
				If oCavInfoList(i).IsFootPrint AndAlso Trim(oCavInfoList(i).FootPrintID) = strFootPrintID Then
					oCavInfoList.Remove(i)
				End If
			Next
			' Returns True even when no record matched, in which case oCavInfoColl and nLpCount
			' are unchanged.
			GetFootprintCavityInfoList = True
		Catch ex As Exception
			MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
		End Try
	End Function

End Class
