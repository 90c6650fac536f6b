Option Strict Off
Option Explicit On

Imports VESTDatabaseutility960
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports Scripting

Partial Public Class frmAssemblyInterface
  Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

#Region "<Variables>"
#End Region
#Region "<functions>"


	''' <summary>
	''' Returns whether the component needs updating and, if so, first removes its previously
	''' assembled parts from the assembly. A blank id, or a row whose status cell (column 3) is
	''' False, gives False. An id with no matching row, or with no entry in AssembledCompColl, still
	''' gives True, so the caller treats it as needing an update.
	''' </summary>
	Private Function UpdateRequiredForCompoentID(ByVal CompID As String) As Boolean
		'Get if the update is required for the given component id of the part document
		'Return true if update is required and false if update is not required
		Dim DataGridRow As DataGridViewRow
		Dim CurrentComponentFiles As AssembledComponent
		Dim oCurCompModeldoc As ModelDoc2
    Dim CurCompPartFile As PartFile


		If CompID Is Nothing Then
			Return False
		End If
		If CompID.Trim = String.Empty Then
			Return False
		End If
		DataGridRow = GetCompListRowByID(CompID)
		If DataGridRow IsNot Nothing Then
			If DataGridRow.Cells(3).Value = False Then
          'If status is false then there is no need to update the part file
          Return False
			End If


			' AssembledCompColl is keyed by component id. Only ids already assembled have parts to
			' delete; for any other id the method skips the delete and still returns True.
			If AssembledCompColl.Contains(CompID) Then
        CurrentComponentFiles = CType(AssembledCompColl.Item(CompID), AssembledComponent)
				If CurrentComponentFiles.PartFiles IsNot Nothing Then
					'Delete the parts from assembly
					oCurCompModeldoc = CType(oAssDoc, ModelDoc2)
          ' Clearing the selection first means EditDelete removes only the parts selected in the
          ' loop below, and nothing the user had selected before.
          oCurCompModeldoc.ClearSelection2(True)
          

					' Select(True) appends to the selection, so after the loop every part of this
					' component is selected at once and one EditDelete removes them all. A part
					' that fails to select is skipped silently.
					For Each CurCompPartFile In CurrentComponentFiles.PartFiles
						Try
							CurCompPartFile.CurComponent.Select(True)
						Catch ex As Exception
						End Try
					Next

					' A failed delete is swallowed, and the method still reports that an update is
					' required.
					Try
            oCurCompModeldoc.EditDelete()
					Catch ex As Exception
					End Try

				End If
			End If
		End If

		Return True
	End Function
	''' <summary>
	''' Same decision as UpdateRequiredForCompoentID, with the same return values, but leaves the
	''' assembly untouched. Use it when the caller only needs the answer and must not lose the
	''' existing parts.
	''' </summary>
	Private Function UpdateRequiredForCompoentIDWithOutDelete(ByVal CompID As String) As Boolean
		'Get if the update is required for the given component id of the part document
		'Return true if update is required and false if update is not required
		Dim DataGridRow As DataGridViewRow

		If CompID Is Nothing Then
			Return False
		End If
		If CompID.Trim = String.Empty Then
			Return False
		End If
		DataGridRow = GetCompListRowByID(CompID)
		If DataGridRow IsNot Nothing Then
			If DataGridRow.Cells(3).Value = False Then
          'If status is false then there is no need to update the part file
          Return False
			End If

			If AssembledCompColl.Contains(CompID) Then
			End If
		End If

		Return True
	End Function
	''' <summary>
	''' Returns True when a row with this id exists, whatever its status. A row whose status is not
	''' False is written back as True, which turns an unset cell into True. A blank or unknown id
	''' falls through to the default False.
	''' </summary>
	Private Function UpdateStatusForCompoentID(ByVal CompID As String) As Boolean
		'Return true if the given component id is found in the component list
		Dim DataGridRow As DataGridViewRow


		If CompID Is Nothing Then
			Return False
		End If
		If CompID.Trim = String.Empty Then
			Return False
		End If
		DataGridRow = GetCompListRowByID(CompID)
		If DataGridRow IsNot Nothing Then
			If DataGridRow.Cells(3).Value = False Then
          'If status is false then there is no need to update the part file
          Return True
			Else
				DataGridRow.Cells(3).Value = True
				Return True
			End If
		End If

	End Function
	''' <summary>
	''' Finds the first row whose column 0 matches the id, ignoring case. For example, "v1" matches
	''' a row holding "V1". Returns Nothing when no row matches.
	''' </summary>
	Private Function GetCompListRowByID(ByVal CompID As String) As DataGridViewRow
		Dim CompRow As DataGridViewRow

    For Each CompRow In datagridCompList.Rows
			If CompRow.Cells(0).Value.ToString.ToLower = CompID.ToLower Then
				Return CompRow
			End If
		Next
		Return Nothing
    
  End Function
#Region "<cmd btn>"
  Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
    ' strLibPath starts from the typed text, so cancelling the dialog still keeps whatever the
    ' user typed.
    strLibPath = Trim(txtPartFileDirectory.Text)

    ' Seeds the dialog with the current text so it opens at that folder.
    folderBrowserDialog.SelectedPath = Trim(txtPartFileDirectory.Text)
    If folderBrowserDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      strLibPath = folderBrowserDialog.SelectedPath
      txtPartFileDirectory.Text = strLibPath
    End If
    If Trim(strLibPath) <> "" Then
      ' Removes one trailing backslash, so "Parts\" is stored as "Parts", before the path is shown
      ' and saved.
      If Strings.Right(strLibPath, 1) = "\" Then strLibPath = Strings.Left(strLibPath, Len(strLibPath) - 1)
      txtPartFileDirectory.Text = strLibPath
      ' Saves the chosen library path through oLayoutVariables, so it is stored outside this form.
      oLayoutVariables.SetAssemblyLibraryPath(strLibPath)
    Else
      ' An empty or blank path is kept as the raw text and is not saved, so the assemble buttons
      ' will reject it.
      strLibPath = txtPartFileDirectory.Text
    End If
  End Sub

  Private Sub AssembleCoil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AssembleCoil.Click
    Dim frmSelectFileOld As frmSelectPartFileOld
    Dim oFSO As FileSystemObject

    ' strSelectedFile is seeded with the current coil file and read back after the dialog closes.
    ' That is how the dialog's choice reaches this form. If the dialog leaves it unchanged,
    ' strCoil keeps its previous value.
    strSelectedFile = strCoil

    ' The library folder must be set and must exist before the part picker opens. Otherwise the
    ' user is told why and focus returns to the path box.
    If Trim(strLibPath) = "" Then
      MsgBox(resManager.GetString("SelectThePartFilePath"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
      txtPartFileDirectory.Focus()
      Exit Sub
    Else
      oFSO = CreateObject("Scripting.FileSystemObject")
      ' -- Check if the directory exists
      If oFSO.FolderExists(strLibPath) = True Then
        'Do Nothing
      Else
        MsgBox(resManager.GetString("ThePartFilePathDoesNotExist"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
        txtPartFileDirectory.Focus()
        Exit Sub
      End If
      oFSO = Nothing
    End If

    ' The picker is built on the library folder and gets the SolidWorks application object before
    ' it is shown modally.
    frmSelectFileOld = New frmSelectPartFileOld(strLibPath)
    frmSelectFileOld.oApp = oApp
    frmSelectFileOld.ShowDialog(Me)
    strCoil = strSelectedFile
    frmSelectFileOld.Dispose()
    frmSelectFileOld = Nothing
  End Sub

  Private Sub cmdOVerride_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOVerride.Click
    Dim frmSelectFileOld As frmSelectPartFileOld
    Dim oFSO As FileSystemObject

    ' Uses the same shared strSelectedFile exchange as the coil button, here for the override
    ' file.
    strSelectedFile = strOverride
    If Trim(strLibPath) = "" Then
      MsgBox(resManager.GetString("SelectThePartFilePath"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
      txtPartFileDirectory.Focus()
      Exit Sub
    Else
      oFSO = CreateObject("Scripting.FileSystemObject")
      ' -- Check if the directory exists
      If oFSO.FolderExists(strLibPath) = True Then
        'Do Nothing
      Else
        MsgBox(resManager.GetString("ThePartFilePathDoesNotExist"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
        txtPartFileDirectory.Focus()
        Exit Sub
      End If
      oFSO = Nothing
    End If
    ' Processes pending window messages before the modal picker is built and shown.
    Application.DoEvents()
    frmSelectFileOld = New frmSelectPartFileOld(strLibPath)
    frmSelectFileOld.oApp = oApp
    frmSelectFileOld.ShowDialog(Me)
    strOverride = strSelectedFile
    frmSelectFileOld.Dispose()
    frmSelectFileOld = Nothing
  End Sub

  Private Sub cmdSelectPartOld_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectPartOld.Click

    Dim frmSelectFileOld As frmSelectPartFileOld
    Dim oFSO As FileSystemObject

    ' Uses the same shared strSelectedFile exchange, here for the valve file. The checks below
    ' match the coil and override buttons.
    strSelectedFile = strValve

    If Trim(strLibPath) = "" Then
      MsgBox(resManager.GetString("SelectThePartFilePath"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
      txtPartFileDirectory.Focus()
      Exit Sub

    Else
      oFSO = CreateObject("Scripting.FileSystemObject")
      ' -- Check if the directory exists
      If oFSO.FolderExists(strLibPath) = True Then
        'Do Nothing

      Else
        MsgBox(resManager.GetString("ThePartFilePathDoesNotExist"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools 960")
        txtPartFileDirectory.Focus()
        Exit Sub
      End If
      oFSO = Nothing
    End If

    frmSelectFileOld = New frmSelectPartFileOld(strLibPath)
    frmSelectFileOld.oApp = oApp
    frmSelectFileOld.ShowDialog(Me)
    strValve = strSelectedFile
    frmSelectFileOld.Dispose()
    frmSelectFileOld = Nothing
  End Sub
#End Region

  Private Sub frmAssemblyInterface_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
    ' oCavInfoList must be filled before the form is shown. With no cavities the form closes as
    ' soon as it is activated.
    If oCavInfoList.Count <= 0 Then Me.Close()
  End Sub
  ''' <summary>
  ''' Fills oCavList with one CavityInfo per listed cavity of the part behind oComp, keyed by
  ''' CompID. It also rebuilds GUIDCavityColl, keyed by cavity id. It returns True only when the
  ''' list ends non-empty. Any exception is swallowed and the function returns its default, False.
  ''' </summary>
  Public Function GetCavList(ByRef oCavList As CavCollect, ByRef oComp As Component2, Optional ByVal OnlyXDrills As Boolean = False) As Boolean
    Dim oCavityInfo As CavityInfo
    Dim oCavityColl As Collection, oCavData As VESTReadCavityData960.Extensions.classes.CavityData
    Dim oCavity As Feature

    Dim iIndex As Short
    Dim oModDoc As ModelDoc2
    Dim iCount As Short, swLenUnit As swLengthUnit_e
    Dim bOrificeProvided As Boolean, OrificeStartStep As Short
    Dim OrificeCavityName As String, OrificeNodeID As String
    Dim IsOrificeFromHydraw As Boolean
    Dim OrificePortsCount As Short
    Dim OrificePlanePortCount As Short
    Dim OrificePlaneDepth As Double
    Dim OrificeThreadedStepIndex As Short
    Try
      oModDoc = oComp.GetModelDoc

      ' Only part documents carry cavities; any other document type returns False without touching
      ' the lists.
      If oModDoc.GetType = swDocumentTypes_e.swDocPART Then

        oCavityColl = New Collection
        swLenUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(oApp, oModDoc, True)
        oCavityColl = oLayoutVariables.GetAllCavityCollection(oApp, oModDoc, False, CType(-1, swLengthUnit_e))

        ' Old entries are removed, walking back from the end, only when more than one cavity
        ' feature was read. With one or none, the existing entries stay and new ones are added
        ' after them.
        If oCavityColl.Count > 1 Then
          For iCount = oCavList.Count To 1 Step -1
            oCavList.Remove(iCount)
          Next
        End If
        ' GUIDCavityColl is rebuilt on every call and receives every active, readable,
        ' current-version cavity except slot, undercut and O-ring ones. It is filled even when the
        ' OnlyXDrills filter keeps a cavity out of oCavList.
        GUIDCavityColl = New Microsoft.VisualBasic.Collection
        For Each oCavity In oCavityColl
          oCavData = New VESTReadCavityData960.Extensions.classes.CavityData(oApp, oCavity, oModDoc, swLenUnit)
          ' A cavity whose data cannot be prepared is skipped; an inactive one is skipped on the
          ' next line.
          If Not oCavData.PrepareCavityForRead Then
            GoTo NextAction 'If error in reading data of current cavity , skip all calculations for this cavity
          End If
          If Not oCavData.IsActiveCavity Then Continue For
          ' One cavity below version 2 stops the whole read with a message and returns False.
          ' Entries already added stay in both collections.
          If oCavData.CavityVersion < 2 Then
            MsgBox(resManager.GetString("OldVersionCavities") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Critical, "MDTools 960")
            Return False
          End If

          'Slot, undercut and O-ring cavities are not listed
          Try
            If Not Trim(oCavData.CavityType).ToUpper(New System.Globalization.CultureInfo(1)) = "SLOT" And Not Trim(oCavData.CavityType).ToUpper(New System.Globalization.CultureInfo(1)) = "UNDERCUT" And Not Trim(oCavData.CavityType).ToUpper(New System.Globalization.CultureInfo(1)) = "ORING" Then
              ' Both Add calls are keyed. A duplicate cavity id here, or a duplicate CompID at the
              ' final Add, throws; the Catch below then drops only that cavity.
              GUIDCavityColl.Add(oCavData, oCavData.CavityID)
              oCavityInfo = New CavityInfo
              ' With OnlyXDrills False every cavity passes. With it True, only cavities whose
              ' Free6 is "1" are listed.
              If Not OnlyXDrills Or oCavData.Free6 = "1" Then
                oCavityInfo.Cavity = oCavity
                oCavityInfo.CavityID = oCavData.CavityID
                oCavityInfo.IsFootPrint = oCavData.IsFootPrint
                oCavityInfo.FootPrintID = oCavData.FootPrintID
                oCavityInfo.CavityType = oCavData.CavityType
                oCavityInfo.PortApplicationName = oCavData.PortApplicationName
                oCavityInfo.Step0Angle = CDbl(oCavData.Circle0Angle)

                oCavityInfo.IsSunCavity = oCavData.IsSunCavity
                ' For a sun cavity, LSCircleNumber picks which circle's diameter is stored in
                ' SunLSRadius.
                If oCavData.IsSunCavity Then
                  iIndex = CShort(oCavData.LSCircleNumber)
                  oCavityInfo.SunLSRadius = CDbl(oCavData.GetCircleDia(iIndex))
                End If
                'Store name of currently placed cavity
                oCavityInfo.CavityNameInLibrary = oCavData.CavityName
                ' Non-footprint cavities, and the footprint cavity whose own id equals its
                ' FootPrintID, are keyed by ComponentID. Any other cavity in a footprint is keyed
                ' by its DisplayName, which keeps the keys distinct within one component.
                If (Not oCavData.IsFootPrint) Or (oCavData.FootPrintID = oCavData.CavityID) Then
                  oCavityInfo.CompID = oCavData.ComponentID
                Else
                  oCavityInfo.CompID = oCavData.DisplayName
                End If
                ' Free6 = "1" marks an X port; only a Port cavity that is not an X port counts as
                ' a work port.
                oCavityInfo.IsXPort = IIf(oCavData.Free6 = "1", True, False)
                If (Not oCavityInfo.IsXPort) And (oCavData.CavityType.ToLower = "Port".ToLower) Then
                  oCavityInfo.IsWorkPort = True
                Else
                  oCavityInfo.IsWorkPort = False
                End If

                'Get the orifice related info
                If oCavData.CavityType.ToUpper = "CV".ToUpper Or oCavData.CavityType.ToUpper = "Port".ToUpper Then
                  bOrificeProvided = False
                  OrificeStartStep = 0
                  OrificePortsCount = 0
                  ' Attached orifice XML takes priority. A parsed XML gives type 2 when the
                  ' two-port flag is set, otherwise type 3 with a plug for footprints, otherwise
                  ' type 0. It also supplies the start step and cavity name.
                  If GetAttachedOrificeData(oCavData, bOrificeProvided, OrificeStartStep, OrificePortsCount, IsOrificeFromHydraw, OrificeNodeID, OrificeCavityName) Then
                    If bOrificeProvided Then
                      oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.TwoPortOrifice
                    Else
                      If oCavData.IsFootPrint Then
                        oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.UnMergedOrifice
                        oCavityInfo.IsOrificePlug = True
                      Else
                        oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.CVExPortsWithOrifice
                      End If
                    End If
                    If IsOrificeFromHydraw Then
                      oCavityInfo.MergeOrificeNodeID = OrificeNodeID
                    End If
                    oCavityInfo.OrificeStartIndex = OrificeStartStep
                    oCavityInfo.MergeOrificeCavityName = OrificeCavityName
                  ElseIf (oCavData.CavityType.ToUpper = "Port".ToUpper Or oCavData.CavityType.ToUpper = "CV".ToUpper) And oCavData.Free1.Trim <> "" Then

                    oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.UnMergedOrifice
                    If oCavData.CavityType.ToUpper = "CV".ToUpper And oCavData.Free1.Trim <> "" Then 'Get the orifice start index for a 2 port orifice in a slot CV collar
                      If oCavData.ThreadCircle.Trim <> "" Then
                        oCavityInfo.OrificeStartIndex = oCavData.ThreadCircle
                      End If
                      oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.TwoPortOrifice
                    Else
                      oCavityInfo.OrificeStartIndex = 0
                    End If

                    oCavityInfo.IsOrificePlug = True
                  Else
                    oCavityInfo.CavityTypeForOrifice = CavityTypeOrifice.CVExPortsWithOutOrifice
                  End If
                  'In case of port set the threading step
                  If oCavData.CavityType.ToUpper = "Port".ToUpper And oCavData.Free1.Trim = "" Then
                    If oCavData.ThreadCircle.Trim <> "" Then
                      oCavityInfo.ThreadedStepIndex = oCavData.ThreadCircle
                    ElseIf oCavData.PlugHeadHeight > 0 Then
                      OrificeThreadedStepIndex = GetPrevStepIndexAtThisDepth(oCavData, EvaluateToDouble(oCavData.PlugHeadHeight) + EvaluateToDouble(oCavData.InsertionDepth), TolerenceValueForOrificeStep)
                      oCavityInfo.ThreadedStepIndex = OrificeThreadedStepIndex
                    End If
                  ElseIf oCavData.CavityType.ToUpper = "CV".ToUpper Then
                    OrificePlaneDepth = 0
                    OrificePlanePortCount = 0
                    ' The port that fixes the orifice plane depends on whether port 1 has a
                    ' diameter. If it is blank or zero, the plane port is the orifice port count
                    ' plus one, so 2 orifice ports give port 3. Otherwise it counts back from the
                    ' total, so 4 ports minus 1 gives port 3. That port's depth then gives the
                    ' threaded step.
                    If oCavData.GetPortDiameter(1).Trim = "" Or EvaluateToDouble(oCavData.GetPortDiameter(1)) = 0 Then 'Entered value is in ports.
                      OrificePlanePortCount = OrificePortsCount + 1
                    Else
                      OrificePlanePortCount = CShort(oCavData.NumberOfPorts - OrificePortsCount)
                    End If
                    OrificePlaneDepth = EvaluateToDouble(oCavData.GetPortDepth(OrificePlanePortCount))
                    OrificeThreadedStepIndex = GetPrevStepIndexAtThisDepth(oCavData, OrificePlaneDepth, TolerenceValueForOrificeStep)
                    oCavityInfo.ThreadedStepIndex = OrificeThreadedStepIndex
                  End If
                End If
                oCavList.Add(oCavityInfo, oCavityInfo.CompID)
                oCavityInfo = Nothing
              End If
            End If
          Catch ex As Exception
          End Try
NextAction:
          oCavData = Nothing
        Next
        If oCavList.Count > 0 Then
          GetCavList = True
        Else
          GetCavList = False
        End If
        oCavityInfo = Nothing
        oCavity = Nothing
        oCavityColl = Nothing
        oModDoc = Nothing
        oCavData = Nothing

      Else
        Return False
      End If

    Catch ex As Exception
    End Try
  End Function
  ''' <summary>
  ''' Searches the cavity's parent features for its placement sketch and returns it through oSketch.
  ''' It returns True when found, and then oSketch is set; otherwise oSketch is left as passed.
  ''' </summary>
  Private Function GetSelectionSketch(ByRef oSketch As Sketch, ByRef strCavityID As String, ByRef oCavity As Feature) As Boolean
    Dim strSketchName As String
    Dim vFeatures As Object
    Dim oParFeature As Feature
    Dim i As Object
    Dim bSketchFound As Boolean
    Dim oAttribute As SolidWorks.Interop.sldworks.Attribute
    Dim oParameter As Parameter
    Dim oSketchFeature As Feature


    strSketchName = "PLANEPLACEMENTSKETCH"

    oParFeature = oCavity
    vFeatures = oParFeature.GetParents
    ' bSketchFound works inverted: True means still searching. The loop stops at the first match.
    bSketchFound = True
    If Not IsNothing(vFeatures) Then
      i = LBound(vFeatures)
      Do While i <= UBound(vFeatures) And bSketchFound
        oParFeature = vFeatures(i)
        If oParFeature.GetTypeName = "ProfileFeature" Then
          ' A match needs a profile feature whose first sub-feature is an attribute. That
          ' attribute's REFFEATUREID must equal the cavity id, and its name must start with the
          ' 20-character marker. Names with any suffix after the marker still match.
          oSketchFeature = oParFeature.GetFirstSubFeature
          If Not oSketchFeature Is Nothing Then
            oAttribute = oSketchFeature.GetSpecificFeature2
            If Not oAttribute Is Nothing Then
              oParameter = oAttribute.GetParameter("REFFEATUREID")
              If Not oParameter Is Nothing Then
                Dim strTempSketchName As String
                strTempSketchName = Strings.Left(oSketchFeature.Name, 20)
                If oParameter.GetStringValue = strCavityID And strTempSketchName = strSketchName Then
                  bSketchFound = False
                  oSketch = oParFeature.GetSpecificFeature2
                End If
              End If
            End If
          End If
        End If
        i = i + 1
      Loop
    End If
    If bSketchFound Then
      GetSelectionSketch = False
    Else
      GetSelectionSketch = True
    End If

    oParFeature = Nothing
    oAttribute = Nothing
    oParameter = Nothing
    oSketchFeature = Nothing
  End Function

  ''' <summary>
  ''' Reads the orifice XML stored on a CV or Port cavity into the ByRef arguments. It returns True
  ''' only when the text parses and its root is OrificeData, ignoring case. Any other cavity type
  ''' returns False at once and leaves the arguments untouched.
  ''' </summary>
  Private Function GetAttachedOrificeData(ByVal oCavityData As VESTReadCavityData960.Extensions.classes.CavityData, ByRef IsTwoPortOrifice As Boolean, ByRef StartStepIndex As Short, ByRef PortsCount As Short, ByRef IsOrificeFromHydraw As Boolean, ByRef MergedOrificeID As String, ByRef OrificeCavityName As String) As Boolean
    If Not (Trim(oCavityData.CavityType).ToLower = "CV".ToLower Or Trim(oCavityData.CavityType).ToLower = "Port".ToLower) Then
      Return False
    End If
    Dim IsOrificeProvided As Boolean = False
    Try
      Dim xmlDoc1 As New Xml.XmlDocument
      ' With no resolver set, the XML document does not load external resources while parsing.
      xmlDoc1.XmlResolver = Nothing
      Dim AddedOrificeData As String = oCavityData.AddedOrificeData
      If AddedOrificeData Is Nothing Then
        IsOrificeProvided = False
      ElseIf AddedOrificeData.Trim = String.Empty Then
        IsOrificeProvided = False
      Else
        Try
          xmlDoc1.LoadXml(AddedOrificeData)
          If Not xmlDoc1.DocumentElement.Name.ToLower = "OrificeData".ToLower Then
            IsOrificeProvided = False
            ' A well-formed document with a different root leaves the inner Try at this point with
            ' the result False.
            Exit Try
          End If
          IsOrificeProvided = True
        Catch ex As Exception
          IsOrificeProvided = False
        End Try
      End If

      If IsOrificeProvided Then
        Dim xmlNode1 As Xml.XmlNode
        ' Every child node is read in turn, so a later child overwrites values from an earlier
        ' one. For example, a child with PortsCount="2", IsTwoPortOrifice="True" and
        ' StartStepIndex="3" yields 2, True and 3. Missing attributes leave the arguments as the
        ' caller passed them.
        For Each xmlNode1 In xmlDoc1.DocumentElement.ChildNodes
          If Not xmlNode1.Attributes.GetNamedItem("PortsCount") Is Nothing Then
            PortsCount = CShort(xmlNode1.Attributes.GetNamedItem("PortsCount").Value)
          End If
          If Not xmlNode1.Attributes.GetNamedItem("IsTwoPortOrifice") Is Nothing Then
            IsTwoPortOrifice = CBool(xmlNode1.Attributes.GetNamedItem("IsTwoPortOrifice").Value)
          End If
          If Not xmlNode1.Attributes.GetNamedItem("StartStepIndex") Is Nothing Then
            StartStepIndex = CShort(xmlNode1.Attributes.GetNamedItem("StartStepIndex").Value)
          End If

          If Not xmlNode1.Attributes.GetNamedItem("IsOrificeFromHydraw") Is Nothing Then
            IsOrificeFromHydraw = CBool(xmlNode1.Attributes.GetNamedItem("IsOrificeFromHydraw").Value)
          End If

          If Not xmlNode1.Attributes.GetNamedItem("CavityName") Is Nothing Then
            OrificeCavityName = xmlNode1.Attributes.GetNamedItem("CavityName").Value
          End If
          ' OrificeNodeID is read only when IsOrificeFromHydraw is True after this child's
          ' attributes are read, which may be a value left from an earlier child or from the
          ' caller.
          If IsOrificeFromHydraw Then 'If orifice is from hydraw then get the merge cavity node id
            If Not xmlNode1.Attributes.GetNamedItem("OrificeNodeID") Is Nothing Then
              MergedOrificeID = xmlNode1.Attributes.GetNamedItem("OrificeNodeID").Value
            End If
          End If
        Next
      End If
    Catch ex As Exception
    End Try
    ' The result reports that valid orifice XML exists, even if none of the expected attributes
    ' were present.
    Return IsOrificeProvided
  End Function

  ''' <summary>
  ''' Looks up four named reference features on the component. For each one it checks the
  ''' attribute's REFFEATUREID tag and returns that attribute's entity through the matching
  ''' argument. A missing feature or a different tag leaves that argument unchanged.
  ''' </summary>
  Private Function GetPlaneAndAxis(ByRef oCC As Component2, ByRef oBottomPlane As Entity, ByRef oTopPlane As Entity, ByRef oAxis1 As Entity, ByRef oAxis2 As Entity) As Boolean
    Dim oAttribute As SolidWorks.Interop.sldworks.Attribute
    Dim oEnt As Entity
    Dim oParameter As Parameter
    Dim oFtr As Feature
    Try
      oFtr = oCC.FeatureByName("VESTMDToolBottomFace")
      If Not oFtr Is Nothing Then
        oAttribute = oFtr.GetSpecificFeature2
        If Not oAttribute Is Nothing Then
          oParameter = oAttribute.GetParameter("REFFEATUREID")
          If Not oParameter Is Nothing Then
            If oParameter.GetStringValue = "BOTTOMPLANE" Then
              oBottomPlane = oAttribute.GetEntity2
            End If
          End If
        End If
      End If
      oFtr = oCC.FeatureByName("VESTMDToolTopFace")
      If Not oFtr Is Nothing Then
        oAttribute = oFtr.GetSpecificFeature2
        If Not oAttribute Is Nothing Then
          oParameter = oAttribute.GetParameter("REFFEATUREID")
          If Not oParameter Is Nothing Then
            If oParameter.GetStringValue = "TOPPLANE" Then
              oTopPlane = oAttribute.GetEntity2
            End If
          End If
        End If
      End If
      oFtr = oCC.FeatureByName("VESTMDToolFirstAxis")
      If Not oFtr Is Nothing Then
        oAttribute = oFtr.GetSpecificFeature2
        If Not oAttribute Is Nothing Then
          oParameter = oAttribute.GetParameter("REFFEATUREID")
          If Not oParameter Is Nothing Then
            If oParameter.GetStringValue = "FIRSTREFAXIS" Then
              oAxis1 = oAttribute.GetEntity2
            End If
          End If
        End If
      End If
      oFtr = oCC.FeatureByName("VESTMDToolSecondAxis")
      If Not oFtr Is Nothing Then
        oAttribute = oFtr.GetSpecificFeature2
        If Not oAttribute Is Nothing Then
          oParameter = oAttribute.GetParameter("REFFEATUREID")
          If Not oParameter Is Nothing Then
            If oParameter.GetStringValue = "SECONDREFAXIS" Then
              oAxis2 = oAttribute.GetEntity2
            End If
          End If
        End If
      End If

      oAttribute = Nothing
      oParameter = Nothing
      oFtr = Nothing
      oEnt = Nothing
      ' True means the lookups ran without error, not that all four entities were found; callers
      ' must check each argument for Nothing.
      Return True
    Catch ex As Exception
      ' On an exception the error text is shown and the function returns its default, False.
      MsgBox(Err.Description, MsgBoxStyle.Information, "MDTools 960")
    End Try
  End Function
#End Region

End Class
