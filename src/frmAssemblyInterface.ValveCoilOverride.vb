Option Strict Off
Option Explicit On

Imports SolidWorks.Interop
Imports System.IO
Imports VestMdtSysDb1

Partial Public Class frmAssemblyInterface
        Inherits System.Windows.Forms.Form
#Region "Functions"

    '* Name:         AssemblePatternWithBHAndLP
    '*
    '* Inputs:       oMCompont - Component to be used as reference just to Determine all the parameter
    '*               oCavInfoColl - Contains all the Holes Present in Footprint
    '*               strValveList - Valve List contains the Valve Files Path from MD Components
    '*               LpVal - Contains the Loop Parameter

    '* Purpose:      Assembles Valves on Non Circular

    '**************************************************************************************
    Private Function AssemblePatternWithBHAndLP(ByVal oMCompont As SolidWorks.Interop.sldworks.Component2, ByVal oCavInfoColl As CavCollect, ByVal strValveList() As String, ByVal LpVal As Integer) As Boolean
        ' Any exception is caught below and its text is shown. The result stays False because the
        ' function name is set to True only after the loop.
        Try
            ' A missing list returns False at once and leaves the assembly untouched.
            If strValveList Is Nothing Then
                Exit Function
            End If

            Dim vLine As SolidWorks.Interop.sldworks.SketchSegment
            Dim vFace As SolidWorks.Interop.sldworks.SketchSegment
            Dim vPlane As SolidWorks.Interop.sldworks.Entity
            Dim vAxis As SolidWorks.Interop.sldworks.Entity
            Dim vCenter As SolidWorks.Interop.sldworks.Entity

            ' vCenter, vLine and vFace are the manifold-side entities used only for the first
            ' valve, chosen for the given loop value. If the helper returns False, nothing is
            ' inserted and the function returns False.
            If Not GetAxisAndPlaneForPattern(oMCompont, oCavInfoColl, vCenter, vLine, vFace, LpVal) Then
                MsgBox(resManager.GetString("UnableToGetFaceAndAxisFromManifold"), vbInformation, "MDTools 960")
                Exit Function
            End If

            Dim Errors As Integer
            Dim Warnings As Integer
            Dim boolstatus As Boolean
            ' Brings the assembly to the front before the loop, and the returned document replaces
            ' oAssDoc.
            oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, Errors)
            Dim FPID As String
            ' The footprint ID is read from the first item, since the collection is indexed from
            ' 1. It is then stored on every inserted component through SaveProperty. An empty
            ' collection throws here and ends in the Catch.
            FPID = oCavInfoColl(1).FootPrintID
            Dim oCurComp, oPrevComp As SolidWorks.Interop.sldworks.Component2
            Dim oAxis1, oAxis2, oPlane1, oPlane2 As SolidWorks.Interop.sldworks.Entity
            Dim vAxis2, vPlane2 As SolidWorks.Interop.sldworks.Entity
            Dim oDocSpec As SolidWorks.Interop.sldworks.ModelDoc2

            ' These hold the previous valve's entities. They start as Nothing so that only the
            ' manifold branch can add mates on the first pass.
            vAxis2 = Nothing
            vPlane2 = Nothing
            oAxis2 = Nothing
            oPlane2 = Nothing
            Dim Mate2 As SolidWorks.Interop.sldworks.Mate2

            ' Each non-empty path becomes one component. Example with three paths: the first valve
            ' is mated to the manifold, the second to the first, and the third to the second.
            For iCnt As Integer = LBound(strValveList) To UBound(strValveList)
                Dim strValveFilePath As String
                strValveFilePath = strValveList(iCnt)

                ' Empty entries are skipped and do not update the previous-valve variables, so the
                ' next valve is mated to the last one actually inserted.
                If Not strValveFilePath = String.Empty Then
                    ' The file's extension is compared with SLDASM ignoring case, and anything
                    ' else is opened as a part. Example: "Valve.SLDASM" and "Valve.sldasm" open as
                    ' assemblies, even in a folder whose name holds a dot.
                    If strValveFilePath.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                        oDocSpec = oApp.OpenDoc6(strValveFilePath, swconst.swDocumentTypes_e.swDocASSEMBLY, 0, "", Errors, Warnings)
                    Else
                        oDocSpec = oApp.OpenDoc6(strValveFilePath, swconst.swDocumentTypes_e.swDocPART, 0, "", Errors, Warnings)
                    End If
                    ' A file that fails to open stops the whole pattern. Components already
                    ' inserted stay in the assembly.
                    If oDocSpec Is Nothing Then
                        MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFilePath & " " & resManager.GetString("IntoAssembly"), vbInformation, "MDTools 960")
                        Exit Function
                    End If

                    ' AddComponent4 needs the document loaded in memory, which is why it was
                    ' opened first. The -1 values are only the initial X, Y, Z position; the mates
                    ' below move the component into place.
                    oCurComp = oAssDoc.AddComponent4(strValveFilePath, "", -1, -1, -1)

                    ' The four entities passed here are the component-side references used in the
                    ' mates below. A False result closes the document, stops the pattern and leaves
                    ' later entries uninserted.
                    If Not GetPlaneAndAxis(oCurComp, vAxis, vPlane, oAxis1, oPlane1) Then
                        oApp.CloseDoc(strValveFilePath)
                        Exit Function
                    End If

                    ' Clears any selection left over from the insertion. The part document is
                    ' closed once its references are taken, and the component remains in the
                    ' assembly.
                    oAssDoc.ClearSelection2(True)
                    oApp.CloseDoc(strValveFilePath)

                    ' Only the first component inserted is mated to the manifold; later entries
                    ' are mated to the component inserted before them.
                    If oPrevComp Is Nothing Then
                        If Not vCenter Is Nothing And Not vAxis Is Nothing Then
                            ' Select4 with False replaces the selection and with True appends to
                            ' it, so AddMate3 always receives exactly the pair selected just
                            ' before it.
                            boolstatus = vCenter.Select4(False, Nothing)
                            boolstatus = vAxis.Select4(True, Nothing)
                            Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                        End If

                        If Not vLine Is Nothing And Not oAxis1 Is Nothing Then
                            boolstatus = vLine.Select4(False, Nothing)
                            boolstatus = oAxis1.Select4(True, Nothing)
                            ' The alignment is chosen from geometry. IsAxisNormalToLine receives
                            ' both entities with their components' Transform2 values. True gives
                            ' ALIGNED and False gives ANTI_ALIGNED.
                            If IsAxisNormalToLine(oAxis1, oCurComp.Transform2, vLine, oMCompont.Transform2) Then
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                ' When AddMate3 returns error code 5, the mate is passed to
                                ' ChangeMateForFP with flag 1, the value paired with ALIGNED; the
                                ' ANTI_ALIGNED branch passes 0.
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMateForFP(Mate2, 1, vLine, oAxis1)
                                End If
                            Else
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMateForFP(Mate2, 0, vLine, oAxis1)
                                End If
                            End If

                            ' Clears the line/axis pair before the face mate. The center/axis mate
                            ' above relies on the next Select4(False) to replace its selection.
                            oAssDoc.ClearSelection2(True)
                        End If

                        ' Third mate for the first valve: the manifold face segment against the
                        ' valve's plane entity. Its alignment choice and repair path match the
                        ' line mate.
                        If Not vFace Is Nothing And Not oPlane1 Is Nothing Then
                            boolstatus = vFace.Select4(False, Nothing)
                            boolstatus = oPlane1.Select4(True, Nothing)
                            If IsAxisNormalToLine(oPlane1, oCurComp.Transform2, vFace, oMCompont.Transform2) Then
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMateForFP(Mate2, 1, vFace, oPlane1)
                                End If
                            Else
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMateForFP(Mate2, 0, vFace, oPlane1)
                                End If
                            End If

                        End If
                    Else
                        ' For later valves, the previous valve's vPlane entity is mated coincident
                        ' and anti-aligned with this valve's vAxis.
                        If Not vPlane2 Is Nothing And Not vAxis Is Nothing Then
                            boolstatus = vPlane2.Select4(False, Nothing)
                            boolstatus = vAxis.Select4(True, Nothing)
                            Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                        End If

                        If Not oAxis1 Is Nothing And Not oAxis2 Is Nothing Then
                            boolstatus = oAxis1.Select4(False, Nothing)
                            boolstatus = oAxis2.Select4(True, Nothing)
                            ' IsAxisNormalToAxis compares the current entity under oCurComp's
                            ' transform with the previous one under oPrevComp's. On code 5 this
                            ' branch repairs the mate with ChangeMate instead of ChangeMateForFP.
                            If IsAxisNormalToAxis(oAxis1, oCurComp.Transform2, oAxis2, oPrevComp.Transform2) Then
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMate(Mate2, 1, oAxis1, oAxis2)
                                End If
                            Else
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMate(Mate2, 0, oAxis1, oAxis2)
                                End If
                            End If
                        End If

                        ' Plane-to-plane mate with the previous valve. It uses the same alignment
                        ' test and repair path as the axis pair above.
                        If Not oPlane1 Is Nothing And Not oPlane2 Is Nothing Then
                            boolstatus = oPlane1.Select4(False, Nothing)
                            boolstatus = oPlane2.Select4(True, Nothing)
                            If IsAxisNormalToAxis(oPlane1, oCurComp.Transform2, oPlane2, oPrevComp.Transform2) Then
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMate(Mate2, 1, oPlane1, oPlane2)
                                End If
                            Else
                                Mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, Errors)
                                If Errors = 5 Then
                                    'Redraw Mate
                                    ChangeMate(Mate2, 0, oPlane1, oPlane2)
                                End If
                            End If
                        End If
                    End If


                    ' Stores the footprint ID and this entry's list index on the new component,
                    ' together with the application and assembly it belongs to.
                    SaveProperty(oApp, oAssDoc, oCurComp, FPID, iCnt)
                    ' Lets Windows Forms process pending messages between insertions, so the form
                    ' keeps repainting during a long list.
                    System.Windows.Forms.Application.DoEvents()
                    ' The current valve's entities and component become the previous set for the
                    ' next non-empty entry. This must happen after all mates of this pass have
                    ' used the old values.
                    oAxis2 = oAxis1
                    oPlane2 = oPlane1
                    vPlane2 = vPlane
                    vAxis2 = vAxis
                    oPrevComp = oCurComp
                End If
            Next iCnt
            System.Windows.Forms.Application.DoEvents()
            ' Set only after every entry was processed. Mates that failed without throwing do not
            ' change it.
            AssemblePatternWithBHAndLP = True
            vLine = Nothing
            vFace = Nothing
            vCenter = Nothing
            oDocSpec = Nothing
            Mate2 = Nothing
        Catch ex As Exception
            ' Err.Description carries the caught exception's message. The caller receives False.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function
    '* Name:         AssembleValvesWithSpotFaceOfCavity
    '*
    '* Inputs:       oComponent - Component that holds the Cavity
    '*               oCavInfo - Cavity Info of the Cavity to assemble into
    '*               strValveFile - Valve File path
    '*               strCoilFile -  Coil File path
    '*               strOverrideFile - Override File Path

    '* Purpose:      Assembles Valves, Override in the Cavity SpotFace Hole

    '**************************************************************************************
    Private Function AssembleValvesWithSpotFaceOfCavity _
                (ByRef oComponent As SolidWorks.Interop.sldworks.Component2, ByRef oCavInfo As CavityInfo _
                , ByRef strValveFile As String, ByRef strCoilFile As String, ByRef strOverrideFile As String) As Boolean
        ' The chain is cavity, then valve, then an optional coil, then an optional override, with
        ' each part mated by center and axis to the one below it. Any early exit or exception
        ' returns False.
        Try
            Dim boolstatus As Boolean
            Dim vEntity As SolidWorks.Interop.sldworks.SelectData
            Dim ierror As Integer
            Dim iwarning As Integer
            Dim swselection As SolidWorks.Interop.sldworks.SelectionMgr
            Dim oValveComp As SolidWorks.Interop.sldworks.Component2
            Dim oAxis1, oAxis2, oAxis3, oAxis4, oAxis5, oAxis6 As SolidWorks.Interop.sldworks.Entity
            Dim oCenter1, oCenter2, oCenter3, oCenter4, oCenter5, oCenter6 As SolidWorks.Interop.sldworks.Entity
            Dim oSkSegment As SolidWorks.Interop.sldworks.SketchSegment
            Dim mate2 As SolidWorks.Interop.sldworks.Mate2
            Dim oSpotCenter As SolidWorks.Interop.sldworks.Entity
            Dim oOverrideComp As SolidWorks.Interop.sldworks.Component2
            Dim oCoilComp As SolidWorks.Interop.sldworks.Component2
            Dim oDocSpec As SolidWorks.Interop.sldworks.ModelDoc2

            ' vEntity is a selection data object with Mark 1. It is passed to every Select4 call
            ' here, so all selected entities carry that mark.
            swselection = oAssDoc.SelectionManager
            vEntity = swselection.CreateSelectData
            vEntity.Mark = 1
            ' Gets the cavity's sketch segment and center from the manifold component. On failure,
            ' a message is shown and the function returns False before any file is opened.
            If Not GetCavityCenterAxis(oCavInfo, oComponent, oSkSegment, Nothing, oCenter1, False, Nothing) Then
                MsgBox(resManager.GetString("UnableToGetAxisAndCenterOfCavity"), vbInformation, "MDTools 960")
                Exit Function
            End If

            ' Same extension test as in the pattern method: only a file ending in SLDASM, in any
            ' case, opens as an assembly.
            If strValveFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                oDocSpec = oApp.OpenDoc6(strValveFile, swconst.swDocumentTypes_e.swDocASSEMBLY, 0, "", ierror, iwarning)
            Else
                oDocSpec = oApp.OpenDoc6(strValveFile, swconst.swDocumentTypes_e.swDocPART, 0, "", ierror, iwarning)
            End If
            If oDocSpec Is Nothing Then
                MsgBox(resManager.GetString("UnableToLoadPart") & " " & strValveFile & " " & resManager.GetString("IntoAssembly"), vbInformation, "MDTools 960")
                Exit Function
            End If

            ' Opening the file makes its document active, so the assembly is activated again
            ' before AddComponent4 inserts the valve.
            oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, ierror)

            oValveComp = oAssDoc.AddComponent4(strValveFile, "", -1, -1, -1)

            ' oAxis2 and oCenter2 are the valve's first pair of references, and oAxis3 and
            ' oCenter3 its second. oCenter2 later anchors the coil or override, and oAxis3 later
            ' sets their rotation.
            If Not GetPlaneAndAxis(oValveComp, oAxis2, oCenter2, oAxis3, oCenter3) Then
                oApp.CloseDoc(strValveFile)
                Exit Function
            End If

            ' The cavity center is mated to the valve's oAxis2, coincident and anti-aligned, which
            ' seats the valve in the cavity.
            If Not oCenter1 Is Nothing And Not oAxis2 Is Nothing Then
                boolstatus = oCenter1.Select4(False, vEntity)
                boolstatus = oAxis2.Select4(True, vEntity)
                mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
            End If
            ' The valve document is closed once its component is inserted. The component's
            ' entities are still used for the rotation mate and the parts that follow.
            oApp.CloseDoc(strValveFile)
            If Not oSkSegment Is Nothing And Not oAxis3 Is Nothing Then
                boolstatus = oSkSegment.Select4(False, vEntity)
                boolstatus = oAxis3.Select4(True, vEntity)
                ' The cavity sketch segment and the valve's oAxis3 fix the valve's rotation, with
                ' alignment taken from IsAxisNormalToLine in assembly space. On code 5, the
                ' ALIGNED case calls ChangeMate with 1 and the ANTI_ALIGNED case calls
                ' ChangeMateforCylAxis with 0.
                If IsAxisNormalToLine(oAxis3, oValveComp.Transform2, oSkSegment, oComponent.Transform2) Then
                    mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                    If ierror = 5 Then
                        'Redraw Mate
                        ChangeMate(mate2, 1, oSkSegment, oAxis3)
                    End If
                Else
                    mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                    If ierror = 5 Then
                        'Redraw Mate
                        ChangeMateforCylAxis(mate2, 0, oSkSegment, oAxis3)
                    End If
                End If
            End If


            ' The coil is optional: a blank or whitespace-only path skips it, and the override
            ' then sits on the valve. A Nothing path throws at Trim and ends in the Catch.
            If Not strCoilFile.Trim = "" Then
                If strCoilFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                    oDocSpec = oApp.OpenDoc6(strCoilFile, swconst.swDocumentTypes_e.swDocASSEMBLY, 0, "", ierror, iwarning)
                Else
                    oDocSpec = oApp.OpenDoc6(strCoilFile, swconst.swDocumentTypes_e.swDocPART, 0, "", ierror, iwarning)
                End If
                If oDocSpec Is Nothing Then
                    MsgBox(resManager.GetString("UnableToLoadPart") & " " & strCoilFile & " " & resManager.GetString("IntoAssembly"), vbInformation, "MDTools 960")
                    Exit Function
                End If

                ' Re-activates the assembly after opening the coil file, for the same reason as
                ' for the valve.
                oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, ierror)

                oCoilComp = oAssDoc.AddComponent4(strCoilFile, "", -1, -1, -1)

                If Not GetPlaneAndAxis(oCoilComp, oAxis4, oCenter4, oAxis5, oCenter5) Then
                    oApp.CloseDoc(strCoilFile)
                    Exit Function
                End If

                ' The valve's oCenter2 is mated with the coil's oAxis4, coincident and
                ' anti-aligned, stacking the coil on the valve.
                If Not oCenter2 Is Nothing And Not oAxis4 Is Nothing Then
                    boolstatus = oCenter2.Select4(False, vEntity)
                    boolstatus = oAxis4.Select4(True, vEntity)
                    mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                End If

                ' The coil's oAxis5 is oriented against the valve's oAxis3. Alignment comes from
                ' IsAxisNormalToAxis with each component's transform, and ChangeMate repairs the
                ' mate on code 5.
                If Not oAxis5 Is Nothing And Not oAxis3 Is Nothing Then
                    boolstatus = oAxis5.Select4(False, vEntity)
                    boolstatus = oAxis3.Select4(True, vEntity)
                    If IsAxisNormalToAxis(oAxis5, oCoilComp.Transform2, oAxis3, oValveComp.Transform2) Then
                        mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                        If ierror = 5 Then
                            'Redraw the Mate
                            ChangeMate(mate2, 1, oAxis5, oAxis3)
                        End If
                    Else
                        mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                        If ierror = 5 Then
                            'Redraw Mate
                            ChangeMate(mate2, 0, oAxis5, oAxis3)
                        End If
                    End If
                End If


                ' The coil document is closed only after both of its mates were added.
                oApp.CloseDoc(strCoilFile)
            End If

            ' The override is optional too; a blank path leaves the valve, or valve and coil, as
            ' the final stack.
            If Not strOverrideFile.Trim = "" Then
                If strOverrideFile.EndsWith(".SLDASM", StringComparison.OrdinalIgnoreCase) Then
                    oDocSpec = oApp.OpenDoc6(strOverrideFile, swconst.swDocumentTypes_e.swDocASSEMBLY, 0, "", ierror, iwarning)
                Else
                    oDocSpec = oApp.OpenDoc6(strOverrideFile, swconst.swDocumentTypes_e.swDocPART, 0, "", ierror, iwarning)
                End If
                If oDocSpec Is Nothing Then
                    MsgBox(resManager.GetString("UnableToLoadPart") & " " & strOverrideFile & " " & resManager.GetString("IntoAssembly"), vbInformation, "MDTools 960")
                    Exit Function
                End If

                oAssDoc = oApp.ActivateDoc2(oAssDoc.GetTitle, True, ierror)

                oOverrideComp = oAssDoc.AddComponent4(strOverrideFile, "", -1, -1, -1)

                ' The override's oAxis1 is mated to the center of the part below it, and oAxis6
                ' sets its rotation.
                If Not GetPlaneAndAxis(oOverrideComp, oAxis1, oSpotCenter, oAxis6, oCenter6) Then
                    oApp.CloseDoc(strOverrideFile)
                    Exit Function
                End If

                ' The override goes on the coil when a coil path was given and on the valve
                ' otherwise. Both branches add the same pair of mates with different partner
                ' entities.
                If Not strCoilFile.Trim = "" Then
                    ' The coil's oCenter4 anchors the override's oAxis1, coincident and
                    ' anti-aligned.
                    If Not oCenter4 Is Nothing And Not oAxis1 Is Nothing Then
                        boolstatus = oCenter4.Select4(False, vEntity)
                        boolstatus = oAxis1.Select4(True, vEntity)
                        mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                    End If

                    ' The coil's oAxis5 is reused here, now as the reference for the override's
                    ' rotation.
                    If Not oAxis6 Is Nothing And Not oAxis5 Is Nothing Then
                        boolstatus = oAxis6.Select4(False, vEntity)
                        boolstatus = oAxis5.Select4(True, vEntity)
                        If IsAxisNormalToAxis(oAxis6, oOverrideComp.Transform2, oAxis5, oCoilComp.Transform2) Then
                            mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                            If ierror = 5 Then
                                'Redraw Mate
                                ChangeMate(mate2, 1, oAxis6, oAxis5)
                            End If
                        Else
                            mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                            If ierror = 5 Then
                                'Redraw Mate
                                ChangeMate(mate2, 0, oAxis6, oAxis5)
                            End If
                        End If
                    End If
                Else
                    ' Without a coil, the valve's oCenter2 is the anchor, kept as a mate as on
                    ' the coil.
                    If Not oCenter2 Is Nothing And Not oAxis1 Is Nothing Then
                        boolstatus = oCenter2.Select4(False, vEntity)
                        boolstatus = oAxis1.Select4(True, vEntity)
                        mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                    End If

                    ' The override's rotation is taken from the valve's oAxis3, with the same
                    ' alignment test and repair path as on the coil.
                    If Not oAxis6 Is Nothing And Not oAxis3 Is Nothing Then
                        boolstatus = oAxis6.Select4(False, vEntity)
                        boolstatus = oAxis3.Select4(True, vEntity)
                        If IsAxisNormalToAxis(oAxis6, oOverrideComp.Transform2, oAxis3, oValveComp.Transform2) Then
                            mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                            If ierror = 5 Then
                                'Redraw Mate
                                ChangeMate(mate2, 1, oAxis6, oAxis3)
                            End If
                        Else
                            mate2 = oAssDoc.AddMate3(swconst.swMateType_e.swMateCOINCIDENT, swconst.swMateAlign_e.swMateAlignANTI_ALIGNED, False, 0, 0, 0, 0, 0, 0, 0, 0, False, ierror)
                            If ierror = 5 Then
                                'Redraw Mate
                                ChangeMate(mate2, 0, oAxis6, oAxis3)
                            End If
                        End If
                    End If
                End If

                ' The override document is closed after its mates, as with the valve and coil.
                oApp.CloseDoc(strOverrideFile)

            End If
            System.Windows.Forms.Application.DoEvents()
            ' Reached only when every requested part was opened and inserted; an early exit
            ' anywhere above leaves the result False.
            AssembleValvesWithSpotFaceOfCavity = True
            ' Drops this call's references to the SolidWorks objects it used.
            swselection = Nothing
            vEntity = Nothing
            oSkSegment = Nothing
            oCenter1 = Nothing
            oValveComp = Nothing
            oCoilComp = Nothing
            oOverrideComp = Nothing
            oDocSpec = Nothing
            oAxis2 = Nothing
            oCenter2 = Nothing
            oAxis3 = Nothing
            oCenter3 = Nothing
            mate2 = Nothing
            oAxis4 = Nothing
            oCenter4 = Nothing
            oAxis5 = Nothing
            oCenter5 = Nothing
            oAxis1 = Nothing
            oSpotCenter = Nothing
            oAxis6 = Nothing
            oCenter6 = Nothing
        Catch ex As Exception
            ' Shows the caught exception's message; the caller receives False.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function
#End Region

#Region " Get Pattern Assembly"
    '* Name:         AssemblePattern
    '*
    '* Inputs:       oComp - Component to be used as reference just to Determine all the parameter
    '*               oCavityInfo - Cavity Info contains the information about Centre of Cavity and its Holes
    '*               strValveFile - Valve File path
    '*               strCoilFile - Coil file path
    '*               strOverrideFile - Override File Path

    '* Purpose:      Assembles the Pattern

    '**************************************************************************************
    Private Function AssemblePattern(ByRef oComp As SolidWorks.Interop.sldworks.Component2, _
                                         ByRef oCavityInfo As CavityInfo, _
                                         ByRef strValveFile As String, _
                                         ByRef strCoilFile As String, _
                                         ByRef strOverrideFile As String) As Boolean
        ' Gathers the footprint's cavities and loop value, then hands the placement to
        ' AssemblePatternWithBHAndLP. Any exception shows its message and returns False.
        Try

            ' A fresh collection for each call, filled by GetFootprintCavityInfoList from
            ' oCavityInfo together with LpVal.
            Dim oCavListColl As CavCollect
            Dim LpVal As Byte
            oCavListColl = New CavCollect

            ' If the cavity lookup fails, the function returns False and nothing is inserted.
            If Not GetFootprintCavityInfoList(oCavityInfo, oCavListColl, LpVal) Then Exit Function

            System.Windows.Forms.Application.DoEvents()

            ' A footprint with no cavities returns False before any file is opened.
            If oCavListColl.Count = 0 Then Exit Function

            ' The cavities and loop value go to the pattern method together with the three file
            ' paths. It reports its own failures to the user, and its False is passed on.
            If Not AssemblePatternWithBHAndLP(oComp, oCavListColl, strValveFile, strCoilFile, strOverrideFile, LpVal) Then Exit Function

            ' True means the cavity list was built and the pattern call returned True.
            AssemblePattern = True
            oCavListColl = Nothing
        Catch ex As Exception
            ' The caught exception's message is shown; the caller receives False.
            MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
        End Try
    End Function

#End Region 'Code end to get all the List of holes of footprint

End Class
