' Opens graphics for a selected object, shows the balancing view's form, refreshes workplace and
' process nodes and the toolbar captions, and maps model coordinates into the drawing. Show runs
' UpdateView, displays the form, forces a layout pass and then calls SwitchProcessDisplay.
' SwitchProcessDisplay reformats workplace nodes, redraws the processes of visible product
' variants and then sets captions on the main form. Nodes are found through m_dictScreenObjects by
' OID, and each AddFlow node's UserData property holds the class type used to filter selections.
' lScaleViewYCoordinateNew converts twip coordinates to pixels for the current scale mode, and
' GetCAFromOID finds a container area node by its key.
Imports Lassalle.Flow
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CV_Balancing2D
	Inherits CV_AbstractView



    ''' <summary>
    ''' Picks the graphic identifier for the passed object, or for the pointed node when nothing is
    ''' passed, and hands it to StartDPEShowGraphic; a successful run falls through to ErrHandler,
    ''' where Err.Number is zero, so nothing is reported.
    ''' </summary>
    Public Sub ShowGraphic(Optional ByRef oObject As Object = Nothing)
        On Error GoTo ErrHandler
		
		Dim oLinkedData As CD_MaterialRelation
		Dim sOID As String
		Dim sEPGraphic As String
		Dim sObject As _CDDataObject
		
		Const sFunctionName As String = ""
		gDebugStop(sFunctionName)
		
		' A pointed node is used only when its UserData says it is a container; any other node
		' leaves sObject Nothing and the method returns silently.
		If Not oObject Is Nothing Then
			sObject = CType(oObject, _CDDataObject)
		Else
			If Not oCV_Balancing.oPointedNode Is Nothing Then
				If (oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER) Then
					sOID = CStr(oCV_Balancing.oPointedNode.Tag)
					sObject = m_dictScreenObjects.ItemByOID(sOID).oDataObject
				End If
			End If
		End If
		
		If Not sObject Is Nothing Then
			If (TypeOf sObject Is CD_MaterialRelation) Then
				oLinkedData = CType(sObject, CD_MaterialRelation)
				' A shelf uses its own real OID, while a container uses the OID of its material; a
				' container without a material leaves the identifier empty and leads to the
				' message below.
				If oLinkedData.bIsShelf Then
					sEPGraphic = oLinkedData.sOIDReal
				ElseIf oLinkedData.bIsContainer Then 
					If Not oLinkedData.oMaterial Is Nothing Then
						sEPGraphic = oLinkedData.oMaterial.sOID
					End If
				End If
				
			ElseIf (TypeOf sObject Is CD_Material) Then 
				sEPGraphic = sObject.sOIDReal
			ElseIf (TypeOf sObject Is CD_Line) Then 
				sEPGraphic = sObject.sOIDReal
			ElseIf (TypeOf sObject Is CD_Station) Then 
				sEPGraphic = sObject.sOIDReal
			End If

			' Any other object type also reaches this point with an empty identifier and gets the
			' same message.
			If Len(sEPGraphic) > 0 Then
				StartDPEShowGraphic(sEPGraphic)
			Else
				MsgBox(TT("The selected object type is not able to be showed as graphic!"), MsgBoxStyle.Information)
			End If
		Else
			' Exit Sub skips ErrHandler, so no error report is made when nothing is selected.
			Exit Sub
		End If
		
ErrHandler: 
		If Err.Number Then gReportError("CV_Balancing2D::ShowGraphic", Err.Number, Err.Description, False, 16, "")
		
	End Sub
	
	''' <summary>
	''' Resolves the pointed container's material, reads its graphic name from the client's query
	''' machine and opens it with StartCATIAWithCATProduct.
	''' </summary>
	Public Sub ShowGraphicR16_up_to_SP3()
		On Error GoTo ErrHandler
		
		Dim d As ERGOPLANDOIMPLLib.DOProjectRoot
		Dim oLinkedData As CD_Action
		Dim oLinkedData2 As CD_MaterialRelation
		Dim sOID As String
		Dim EPGraphic As String
		
		' The CD_Action instance only carries the screen object's data object so its OID can be
		' resolved again through oCDAta.
		oLinkedData = New CD_Action
		If IsSomething(oCV_Balancing.oPointedNode) Then
			
			If (oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER) Then
				sOID = CStr(oCV_Balancing.oPointedNode.Tag)
				oLinkedData.oObject = m_dictScreenObjects.ItemByOID(sOID).oDataObject
				oLinkedData2 = CType(oCDAta.GetObjFromOID(oLinkedData.oObject.sOID), CD_MaterialRelation)
				
				' Shelves have no branch body, so the name stays empty and the user gets the "No
				' graphic available" message.
				If oLinkedData2.bIsShelf Then
				ElseIf oLinkedData2.bIsContainer Then 
					If IsSomething(oLinkedData2.oMaterial) Then
						d = CType(oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oLinkedData2.oMaterial.sOID), ERGOPLANDOIMPLLib.DOProjectRoot)
						' The graphic name comes from the m_graphicname attribute of the queried
						' project object.
						EPGraphic = d.GetAttribute("m_graphicname")
					End If
				End If
				
				If Len(EPGraphic) = 0 Then
					MsgBox(TT("No graphic available!"), MsgBoxStyle.Information)
				Else
					StartCATIAWithCATProduct(EPGraphic)
				End If
				
			Else
				Exit Sub
			End If
		End If
		
ErrHandler: 
		If Err.Number Then gReportError("CV_Balancing2D::ShowGraphic", Err.Number, Err.Description, False, 16, "")
	End Sub
	
	''' <summary>
	''' Shows the form and, when all four geometry strings are given, restores it to those bounds;
	''' strstate is not read.
	''' </summary>
	Public Sub Show(Optional ByVal strstate As String = "", _
					Optional ByVal strtop As String = "", _
					Optional ByVal strleft As String = "", _
					Optional ByVal strheight As String = "", _
					Optional ByVal strwidth As String = "")

        ' m_bLoading is set only when the form was hidden, and is cleared at the end in every
        ' case.
        If oForm.Visible = False Then m_bLoading = True

		' The view is rebuilt before the form is shown, so it first appears with current content.
		UpdateView(Nothing)
		oForm.Show()
		
		' Geometry is applied only if all four values are present, and CInt raises an error on
		' non-numeric text.
		If (strtop <> "") AndAlso (strleft <> "") AndAlso (strheight <> "") AndAlso (strwidth <> "") Then
			oForm.WindowState = Windows.Forms.FormWindowState.Normal
			oForm.Top = CInt(strtop)
			oForm.Left = CInt(strleft)
			oForm.Height = CInt(strheight)
			oForm.Width = CInt(strwidth)
		End If
		
		With oForm
			' Widening and then narrowing by one forces a resize, and the paired Suspend/Resume
			' calls make the form and the AddFlow control lay out again.
			.Width +=1
			.Width -=1
			.SuspendLayout()
			oForm.AddFlowALB.SuspendLayout()
			oForm.AddFlowALB.ResumeLayout()
			.ResumeLayout()
		End With
		
		SwitchProcessDisplay()
		
		m_bLoading = False
		
	End Sub
	
	''' <summary>
	''' Refreshes the drawing and the main form's mode captions; with bUpdateProcesses False only
	''' the status bar and captions are updated.
	''' </summary>
	Public Sub SwitchProcessDisplay(Optional ByRef bUpdateProcesses As Boolean = True)

        oCApp.SetHourglass(True)

        ' The hourglass is reset before the early return so that it never stays on for a hidden
        ' view.
        If Me.Visible = False Then
            oCApp.SetHourglass(False)
            Exit Sub
        End If

		UpdateStatusbar()
		
		If bUpdateProcesses Then
			Dim oNode As Node
			Dim oProcess As CD_Process
			Dim oPV As CD_ProductVariant
			Dim oObjectData As CV_ScreenObject
			Dim oStation As CD_Station
			Dim oWorkplace As CD_Workplace
			
			' Workplaces that have no screen object are skipped.
			For Each oStation In oCDAta.oLine.collStations
				For Each oWorkplace In oStation.collWorkPlace
					oObjectData = m_dictScreenObjects.ItemByOID(oWorkplace.sOID)
					If Not oObjectData Is Nothing Then
						oNode = oObjectData.oNode_NET
						lWorkplaceFormat(oNode, oWorkplace, False)
					End If
				Next oWorkplace
			Next oStation
			
			For Each oPV In oCDAta.colProductVariant
				If (oPV.bVisible) Then
					For Each oProcess In oPV.collProcessGraph
						' Standard processes are drawn only when the global setting allows them;
						' all non-standard processes of visible variants are drawn.
						If oProcess.bIsStandardProcess = False Or oGlobalSettings.bShowStandardProcesses Then
							lDrawProcesses(oProcess, oPV)
						End If
					Next oProcess
				End If
			Next oPV
			
		End If
		
		' Mode values not listed here leave the button captions unchanged.
		Select Case oCV_Balancing.eViewModeALBZeit
			Case enumViewMode.VM_MAXTIME
                oCApp.frmmain.cmdAVOBreite.Text = TT("100%")
			Case enumViewMode.VM_TIME
                oCApp.frmmain.cmdAVOBreite.Text = TT("Normal")
			Case enumViewMode.VM_FIXEDLENGTH
                oCApp.frmmain.cmdAVOBreite.Text = TT("Fixed")
		End Select
		
		Select Case oCV_Balancing.eProcessModeALBZeit
			Case enumProcessMode.PM_WORKAREA
                oCApp.frmmain.cmdProcessColor.Text = TT("Work area")
			Case enumProcessMode.PM_HEIGHT
                oCApp.frmmain.cmdProcessColor.Text = TT("Work height")
		End Select
		
		SetViewModeText()

        oCApp.SetHourglass(False)
		
	End Sub
	
	''' <summary>
	''' Sets the mix-mode button caption; other enum values leave it unchanged.
	''' </summary>
	Sub SetViewModeText()
		
		Select Case oCV_Balancing.eViewModeALBMixmode
			Case enumViewModeMixMode.VG_AVERAGE
                oCApp.frmmain.cmdMode.Text = TT("PVs together")
			Case enumViewModeMixMode.VG_SEPERATED
                oCApp.frmmain.cmdMode.Text = TT("PVs separated")
		End Select
		
	End Sub
	
	''' <summary>
	''' Reformats and relinks the nodes of processes that have a workplace, in visible product
	''' variants only.
	''' </summary>
	Public Sub SwitchProcessHeightDisplay()


		If Visible Then
			
			Dim oProcess As CD_Process
			Dim oPV As CD_ProductVariant
			Dim oProcessDataNew As CDR_ProcessWorkplace
			Dim oObjectData As CV_ScreenObject
			Dim oNode As Node
			Dim oStation As CD_Station
			Dim oWorkplace As CD_Workplace

			
			For Each oPV In oCDAta.colProductVariant
				
				If oPV.bVisible Then
					For Each oProcess In oPV.collProcessGraph
						If IsSomething(oProcess.oWorkplace) Then
							oObjectData = m_dictScreenObjects.ItemByOID(oProcess.sOID)
							oNode = oObjectData.oNode_NET
							lProcessFormat(oNode, oProcess)
							oForm.ShowLinks(oNode, eViewModeALBZeit)
						End If
					Next oProcess
				End If
			Next oPV
			
		End If
		
		' Fixed-length mode also needs the full redraw, which returns early by itself when the
		' view is hidden.
		If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_FIXEDLENGTH Then
			SwitchProcessDisplay(True)
		End If
		
	End Sub
	
	''' <summary>
	''' Writes every AddFlow node and then the process list of visible variants to a fixed text
	''' file, replacing any earlier content.
	''' </summary>
	Public Sub CreateNodesDump()
		
		Dim lngFile As Integer
		
		lngFile = FreeFile
		Const FILEPATH As String = "c:\output.txt"
		FileOpen(lngFile, FILEPATH, OpenMode.Output)
		
		Dim strText As String
		Dim oNode As Node
        For Each oNode In oForm.AddFlowALB.Nodes
            ' With gFPrint filling %n from the nth argument, each line reads Tag, then UserData,
            ' then node text, separated by tabs.
            strText = gFPrint("Tag %5%4 UD %3%2 NODE %1", oNode.Text, vbTab, oNode.Properties("UserData").Value, vbTab, oNode.Tag)
            ' Line breaks in the node text are replaced by spaces so that each node takes one
            ' line; WriteLine writes strings in quotes.
            WriteLine(lngFile, strText.Replace(vbCrLf, " "))
        Next
		' Two empty lines separate the node section from the process table that follows.
		WriteLine(lngFile, "")
		WriteLine(lngFile, "")
		WriteLine(lngFile, gFPrint("AVO-Nr.%1APlatz%2AnfZeit", vbTab, vbTab))
		
        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            If oPV.bVisible Then
                For Each oProcess As CD_Process In oPV.collProcessGraph
                    ' Processes without a workplace get an empty workplace column.
                    strText = gFPrint("%1%2%3%4%5", oProcess.sNR, vbTab, If(oProcess.oWorkplace Is Nothing, "", oProcess.oWorkplace.sOID), vbTab, oProcess.GetStartTime(False))
                    WriteLine(lngFile, strText)
                Next
            End If
		Next
		
		FileClose(lngFile)
		
	End Sub
	
	''' <summary>
	''' The value is stored before the visibility check, so it is kept even when the form is hidden;
	''' any exception during reformatting is swallowed.
	''' </summary>
	Public Sub SwitchWorkstationDisplay(ByRef eDisplayValue As modMain.enumDisplayWPValue)
		Try
			m_eDisplayedWPValue = eDisplayValue
			
			If oForm.Visible = False Then Exit Sub
			
			Dim oStation As CD_Station
			Dim oWorkplace As CD_Workplace
			Dim oNode As Node
			Dim oObjectData As CV_ScreenObject
			For Each oStation In oCDAta.oLine.collStations
				
				For Each oWorkplace In oStation.collWorkPlace
					oObjectData = m_dictScreenObjects.ItemByOID(oWorkplace.sOID)
					If Not oObjectData Is Nothing Then
						oNode = oObjectData.oNode_NET
						lWorkplaceFormat(oNode, oWorkplace, False)
					End If
				Next oWorkplace
				
			Next oStation
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Starts from lCoordinate, changes it only when the scale factor is above 1, converts the
	''' result from twips to pixels and clamps negative values to 0.
	''' </summary>
	Public Function lScaleViewYCoordinateNew(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
		
		Dim lFinalCoord As Integer
		lFinalCoord = lCoordinate
		
		Select Case eBalancing2DScaleMode
			Case enumBalancing2DScaleModes.SB_NONE
				
			' Whole-view mode scales every coordinate, subtracting gap terms of 10 per visible
			' workplace for right-side items.
			Case enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW
				If (dBalancing2DScaleFactor > 1) Then
					If (oObjectType.eClass = enumClassType.CT_PROCESS) Then
						Dim oProcess As CD_Process
						oProcess = CType(oObjectType, CD_Process)
						' Example: left area width 200, factor 2, workplace width 300, sequence 3,
						' four workplaces, station Y 1000 give 400 + 1200 + 120 + 2000 = 3720.
						lFinalCoord = CInt(oProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * dBalancing2DScaleFactor + _
								oProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oProcess.oWorkplace.lSequenceNumber - 1) + _
								oProcess.oWorkplace.lSequenceNumber * (oProcess.oWorkplace.oStation.collWorkPlace.Count * 10) + _
								oProcess.oWorkplace.oStation.pGeometry.Y * dBalancing2DScaleFactor)
						oProcess = Nothing
						
					ElseIf (oObjectType.eClass = enumClassType.CT_WORKPLACE) Then 
						Dim oWorkplace As CD_Workplace
						oWorkplace = CType(oObjectType, CD_Workplace)
						lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor - (oCDAta.oLine.GetMaxNumberofVisibleWPs * 10))
						oWorkplace = Nothing
						
					ElseIf (oObjectType.eClass = enumClassType.CT_CONTAINER_AREA) Then 
						Dim oContainerArea As CD_ContainerArea
						oContainerArea = CType(oObjectType, CD_ContainerArea)
						lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor)
						If oContainerArea.eSide = enumSide.S_RIGHT Then
							lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor - (oCDAta.oLine.GetMaxNumberofVisibleWPs * 10))
						End If
						oContainerArea = Nothing
					ElseIf (oObjectType.eClass = enumClassType.CT_MATERIALRELATION) Then 
						Dim oMatRel As CD_MaterialRelation
						
						oMatRel = CType(oObjectType, CD_MaterialRelation)
						If oMatRel.eSide = enumSide.S_RIGHT Then
							lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor - ((oCDAta.oLine.GetMaxNumberofVisibleWPs - 1) * 10))
						Else
							lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor)
						End If
					Else
						lFinalCoord = CInt(lCoordinate * dBalancing2DScaleFactor)
					End If
				End If
				
			' Workplaces-only mode leaves unlisted classes and left-side areas and relations at
			' their input value.
			Case enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
				If (dBalancing2DScaleFactor > 1) Then
					Select Case oObjectType.eClass
						Case enumClassType.CT_CONTAINER_AREA
							Dim oContainerArea As CD_ContainerArea
							oContainerArea = CType(oObjectType, CD_ContainerArea)
							
							If oContainerArea.eSide = enumSide.S_RIGHT Then
								' A right area is placed after twice its own unscaled width plus
								' all scaled workplace widths and 10 per workplace; Item(1) is the
								' first workplace of the 1-based collection.
								lFinalCoord = CInt(2 * oContainerArea.pGeometry.Width + oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oCDAta.oLine.GetMaxNumberofVisibleWPs + oContainerArea.oStation.collWorkPlace.Count * 10)
								
							End If
							
							oContainerArea = Nothing
						Case enumClassType.CT_MATERIALRELATION
							
							Dim oMatRel As CD_MaterialRelation
							oMatRel = CType(oObjectType, CD_MaterialRelation)
							
							If oMatRel.eSide = enumSide.S_RIGHT Then
								
								If Not oMatRel.oContainerArea Is Nothing Then
									
									Dim lMaxWPNum As Integer
									Dim lOriginalWidth As Integer
									Dim lPreviousWidth As Double
									Dim lnewSpaceforWP As Integer
									
									' PMS counts the line's maximum visible workplaces, other
									' modes count the station's own workplaces; lMaxWPNum is the
									' unscaled total width and lOriginalWidth the scaled one.
									If oFeature.IsPMS Then
										lMaxWPNum = oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oCDAta.oLine.GetMaxNumberofVisibleWPs
										lOriginalWidth = CInt(oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oCDAta.oLine.GetMaxNumberofVisibleWPs)
									Else
										lMaxWPNum = oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oMatRel.oContainerArea.oStation.collWorkPlace.Count
										lOriginalWidth = CInt(oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oMatRel.oContainerArea.oStation.collWorkPlace.Count)
									End If
									' The available width is the station width minus two left-area
									' widths, and lnewSpaceforWP is the share per workplace after
									' gaps of 10.
									lPreviousWidth = oMatRel.oContainerArea.oStation.pGeometry.Width - oMatRel.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2
									
									If oFeature.IsPMS Then
										lnewSpaceforWP = CInt((lPreviousWidth - ((oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10)) / oCDAta.oLine.GetMaxNumberofVisibleWPs)
									Else
										lnewSpaceforWP = CInt((lPreviousWidth - ((oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10)) / oMatRel.oContainerArea.oStation.collWorkPlace.Count)
									End If
									
									' Example (non-PMS): width 300, three workplaces, factor 2
									' give 900 and 1800; a station of 1500 with a 200 area leaves
									' (1100 - 40) / 3 = 353, so the offset is 1800 - 900 - 30 =
									' 870.
									If lnewSpaceforWP < 10 Then
										' When the per-workplace space is under 10, the unscaled
										' width is replaced by 100 and 30 per workplace is added
										' rather than subtracted.
										lMaxWPNum = 100
										If oFeature.IsPMS Then
											lFinalCoord = lCoordinate + ((lOriginalWidth - lMaxWPNum) + ((10 * oCDAta.oLine.GetMaxNumberofVisibleWPs) * 3))
										Else
											lFinalCoord = lCoordinate + ((lOriginalWidth - lMaxWPNum) + ((10 * oMatRel.oContainerArea.oStation.collWorkPlace.Count) * 3))
										End If
									Else
										If oFeature.IsPMS Then
											lFinalCoord = lCoordinate + (lOriginalWidth - lMaxWPNum - ((10 * oCDAta.oLine.GetMaxNumberofVisibleWPs) * 3))
										Else
											lFinalCoord = lCoordinate + (lOriginalWidth - lMaxWPNum - (10 * oMatRel.oContainerArea.oStation.collWorkPlace.Count))
										End If
									End If
									
								ElseIf Not oMatRel.oOutsideCorner Is Nothing Then 
									' Same calculation as above, reached through the outside
									' corner's container area; a relation with neither area nor
									' corner keeps its coordinate.
									Dim lMaxWPNum As Integer
									Dim lOriginalWidth As Integer
									Dim lPreviousWidth As Double
									Dim lnewSpaceforWP As Integer
									
									If oFeature.IsPMS Then
										lMaxWPNum = oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oCDAta.oLine.GetMaxNumberofVisibleWPs
										lOriginalWidth = CInt(oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oCDAta.oLine.GetMaxNumberofVisibleWPs)
									Else
										lMaxWPNum = oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count
										lOriginalWidth = CInt(oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count)
									End If
									lPreviousWidth = oMatRel.oOutsideCorner.oContainerArea.oStation.pGeometry.Width - oMatRel.oOutsideCorner.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2
									
									If oFeature.IsPMS Then
										lnewSpaceforWP = CInt((lPreviousWidth - ((oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10)) / oCDAta.oLine.GetMaxNumberofVisibleWPs)
									Else
										lnewSpaceforWP = CInt((lPreviousWidth - ((oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10)) / oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count)
									End If
									
									If lnewSpaceforWP < 10 Then
										lMaxWPNum = 100
										If oFeature.IsPMS Then
											lFinalCoord = lCoordinate + ((lOriginalWidth - lMaxWPNum) + ((10 * oCDAta.oLine.GetMaxNumberofVisibleWPs) * 3))
										Else
											lFinalCoord = lCoordinate + ((lOriginalWidth - lMaxWPNum) + ((10 * oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count) * 3))
										End If
									Else
										If oFeature.IsPMS Then
											lFinalCoord = lCoordinate + (lOriginalWidth - lMaxWPNum - ((10 * oCDAta.oLine.GetMaxNumberofVisibleWPs) * 3))
										Else
											lFinalCoord = lCoordinate + (lOriginalWidth - lMaxWPNum - (10 * oMatRel.oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count))
										End If
									End If

								End If
								
							End If
							
							oMatRel = Nothing
							
						Case enumClassType.CT_PROCESS
							Dim oProcess As CD_Process
							oProcess = CType(oObjectType, CD_Process)
							' Processes start after twice the left-area width plus the scaled
							' widths of the workplaces before them.
							lFinalCoord = CInt(2 * oProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + _
									oProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oProcess.oWorkplace.lSequenceNumber - 1))
							oProcess = Nothing
						Case enumClassType.CT_STATION
							Dim oStation As CD_Station
							oStation = CType(oObjectType, CD_Station)
							' The station extent uses four left-area widths plus all scaled
							' workplace widths and 10 per workplace.
							lFinalCoord = CInt(oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 4 + _
									oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oCDAta.oLine.GetMaxNumberofVisibleWPs + oStation.collWorkPlace.Count * 10)
							oStation = Nothing
						Case enumClassType.CT_WORKPLACE
							Dim oWorkplace As CD_Workplace
							oWorkplace = CType(oObjectType, CD_Workplace)
							' Workplaces after the first add 10 per sequence number; the first is
							' just shifted by 10, and a sequence number below 1 leaves the input.
							If oWorkplace.lSequenceNumber > 1 Then
								lFinalCoord = CInt(2 * oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + _
										oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oWorkplace.lSequenceNumber - 1) + oWorkplace.lSequenceNumber * 10)
							ElseIf oWorkplace.lSequenceNumber = 1 Then 
								lFinalCoord = lCoordinate + 10
							End If
							oWorkplace = Nothing
						Case enumClassType.CT_OUTSIDECORNER
							Dim oOutsideCorner As CD_OutsideCorner
							oOutsideCorner = CType(oObjectType, CD_OutsideCorner)
							
							If Not oOutsideCorner Is Nothing Then
								If oOutsideCorner.oContainerArea.eSide = enumSide.S_RIGHT Then
									' A right-side corner sits one more area width beyond the
									' right container area's position computed above.
									lFinalCoord = CInt((2 * oOutsideCorner.oContainerArea.pGeometry.Width + oOutsideCorner.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oCDAta.oLine.GetMaxNumberofVisibleWPs + oOutsideCorner.oContainerArea.oStation.collWorkPlace.Count * 10 + oOutsideCorner.oContainerArea.pGeometry.Width))
								End If
							End If
							
					End Select
				End If
		End Select
		
		If lFinalCoord >= 0 Then
            ' Only non-negative results are converted, so items pushed left of the origin land at
            ' pixel 0.
            Return CInt(VB6.TwipsToPixelsY(lFinalCoord))
		Else
			Return 0
		End If
		
	End Function
	
	''' <summary>
	''' Returns the first node whose UserData marks a container area and whose Key equals sOID.
	''' </summary>
	Public Function GetCAFromOID(ByVal sOID As String) As Lassalle.Flow.Item
		
		Dim oItem As Lassalle.Flow.Item
		Dim oCA As Node = Nothing
		Dim oNode As Node
		
        For i As Integer = 0 To oForm.AddFlowALB.Items.Count - 1
            oItem = CType(oForm.AddFlowALB.Items(i), Lassalle.Flow.Item)
            ' Links and other non-node items are skipped.
            If Not TypeOf oItem Is Node Then Continue For
            oNode = CType(oItem, Node)
            If oNode.Properties("UserData").Value = enumClassType.CT_CONTAINER_AREA Then
                If oNode.Properties("Key").Value = sOID Then
                    oCA = oNode
                    Exit For
                End If
            End If
        Next

		' When no key matches, this is Nothing.
		Return oCA
		
	End Function
End Class
