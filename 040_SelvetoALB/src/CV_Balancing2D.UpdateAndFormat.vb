' Rebuilds and styles the nodes of the 2D balancing diagram on a flow-chart control. lUpdateAll
' clears the diagram, recreates stations, processes, process links and containers in that order,
' and then restores scroll and zoom. lStationCreate builds a station's title node, its two
' container-area nodes and its workplace nodes, and registers the title and workplace nodes in
' m_dictScreenObjects under their OIDs. The format methods then set colour, text, icon and
' movability from the data objects and the oFeature flags. Workplace formatting also styles a
' companion "info" node that is stored under the workplace OID with "@COMMAND" appended.
Imports Lassalle.Flow
Imports System.Drawing.Drawing2D

Partial Friend Class CV_Balancing2D
	Inherits CV_AbstractView
	
	''' <summary>
	''' Rebuilds the whole view from the data model and keeps the user's horizontal scroll position
	''' and zoom across the rebuild. Any runtime error jumps to lERROR, which reports it through
	''' gReportError and skips every remaining step.
	''' </summary>
	Private Sub lUpdateAll()
		Const C_sPROCEDURE As String = "CV_Balancing2D.lUpdateAll"
		On Error GoTo lERROR
		Dim iOldScrollX, iOldScrollY As Integer
		Dim dOldZoom As Double
		Dim oItem As CV_DataObjectDict.C_Element
		oForm.Text = gFPrint(TT("Balancing [%1]"), Trim(oCDAta.oCSettings.oProject.sResName))
		UpdateStatusbar()			
		
		'Daten abspeichern
		With oForm.AddFlowALB.ScrollPosition
			' Only the X scroll position is kept; the Y position is passed as the fixed value
			' -10000 to SetScrollZoom below.
			iOldScrollX = .X
		End With
		' The zoom is read before lRemoveAll so that the old value survives the removal of all
		' nodes.
		dOldZoom = oForm.AddFlowALB.Zoom.X
		lRemoveAll()
		'Alle Objekte wieder neu erzeugen
		lCreateStations()
		lCreateProcesses()
		lCreateProcessLinks()
		lCreateContainers() 
		oCV_Balancing.SetScrollZoom(iOldScrollX, -10000, dOldZoom, 0)
		oCViewController.UpdatePVComboBox()
		gSetChangeMode(oCDAta.lViewMode)
			
		'Alle als verändert markierten Objekte entmarkieren
		For Each oItem In m_dictChanges
			m_dictChanges.RemoveObject(oItem.DataObject)
		Next oItem
		' While the view is loading, the restored scroll and zoom are overridden by fixed values
		' with zoom 75.
		If m_bLoading Then
			oCV_Balancing.SetScrollZoom(-10000, -10000, 75, 0)
		End If
		Exit Sub			'Kein Fehler, Exit
lERROR: 
		gReportError(C_sPROCEDURE, Err.Number, Err.Description, False, 16, "")
	End Sub
	
	''' <summary>
	''' Chooses the icon and icon position of a workplace node. ImageIndex starts at -1 and is then
	''' overwritten by the checks in order, so a later check wins. A workplace counts as multi-cycle
	''' overflowed when lMultiCycleCount &gt; lMultiCycleLimit and the count is above 1. For
	''' example, count 3 and limit 2 is overflowed and gives index 8 or 2, while count 1 and limit 0
	''' is not, because the count must exceed 1. With PMS the special workplace is the one named
	''' "Maschine"; without PMS it is any workplace of the ST_AUTO process type.
	''' </summary>
	Private Sub lUpdateWorkplaceBMP(ByRef oNode As Node, ByRef oWorkplace As CD_Workplace)
		Dim oNextWorkplace As CD_Workplace
		oNode.ImageIndex = - 1
		oNode.AutoSize = AutoSize.UseFontAndBitmap
		If oFeature.IsPMS Then
			If oWorkplace.sName = "Maschine" And Not (oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1) Then
				If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
					oNode.ImageIndex = 12
				End If
				If (oWorkplace.lMultiCycleLimit > 0 Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED) > 1) Then
				End If
				oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_TOP_LEFT
			End If
		ElseIf ((oWorkplace.GetProcessType = enumStationType.ST_AUTO) And Not (oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1)) Then 
			If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
				oNode.ImageIndex = 12
			Else
				oNode.ImageIndex = 11
			End If
			If (oWorkplace.lMultiCycleLimit > 0 Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED) > 1) Then
				oNode.ImageIndex = 13
			End If
			oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_TOP_LEFT
		End If
		If (oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1) Then
			If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO) Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
				oNode.ImageIndex = 8
			Else
				oNode.ImageIndex = 2
			End If
			oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_TOP_LEFT
		End If
' Only locked workplaces get an edge icon. The successor is the regular next workplace, or the
' drift successor when there is none.
lRetry:
		If oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
               If oWorkplace.GetNextWorkplace Is Nothing Then
                   oNextWorkplace = oWorkplace.GetNextWorkplaceforDrift
               Else
                   oNextWorkplace = oWorkplace.GetNextWorkplace
               End If
               If IsSomething(oNextWorkplace) Then
				'wen das Label angezeigt wird, dann ist die verschiebung ung. mehr reversibel
				'Pfeil wird gezeichnet, wenn Nachfolgestation Multistation ist
				Dim oPrev As CD_Workplace
				oPrev = oWorkplace 'Vorgaenger sICH
                   ' Walks back through the predecessors, using the drift predecessor where no
                   ' regular one exists, until it reaches a multi-cycle workplace. If the chain
                   ' ends first, the multi-cycle data is repaired and the whole lock check starts
                   ' again from lRetry.
                   Do
                       If oPrev.GetPreviousWorkplace Is Nothing Then
                           oPrev = oPrev.GetPreviousWorkplaceforDrift
					Else
						oPrev = oPrev.GetPreviousWorkplace
					End If
                       If oPrev Is Nothing Then
						oWorkplace.CheckAndRepairMulticycle()
						GoTo lRetry
					End If
				Loop While oPrev.LockStatus <> enumLockStatus.SS_MULTICYCLE
				If oWorkplace.GetNextWorkplace Is Nothing Then
                       oNextWorkplace = oWorkplace.GetNextWorkplaceforDrift
                   Else
                       oNextWorkplace = oWorkplace.GetNextWorkplace
                   End If
                   ' A locked successor means the chain continues, which gives a bottom-right
                   ' icon. Otherwise this is the last locked workplace, which gives a right-centre
                   ' icon.
                   If oNextWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
					If Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
						oNode.ImageIndex = 9
					Else
						oNode.ImageIndex = 3
					End If
					oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_RIGHT_BOTTOM
				Else
					If Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
						oNode.ImageIndex = 10
					Else
						oNode.ImageIndex = 4
					End If
					oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_RIGHT_CENTER
				End If
			Else
				' Without any successor the icon is placed at a fixed image location of (10, 10).
				oNode.ImageIndex = 4
				oNode.ImagePosition = ImagePosition.INAREA_ORPHAN_RIGHT_CENTER
				Dim oIMG As PointF
				oIMG.X = 10
				oIMG.Y = 10
				oNode.ImageLocation = oIMG
			End If
		End If
	End Sub
	
	''' <summary>
	''' Positions and formats the existing node of a process that has a workplace, then sets link
	''' visibility by time view mode. Processes without a workplace are left untouched. In max-time
	''' mode, ShowLinks gets False when all variants are shown or the given variant is active, and
	''' True otherwise. In the time and fixed-length modes it always gets True.
	''' </summary>
	Private Sub lDrawProcesses(ByRef oProcess As CD_Process, Optional ByRef oProductVariant As CD_ProductVariant = Nothing)
		Dim oNode As Node
		Dim oSO As CV_ScreenObject
		If IsSomething(oProcess.oWorkplace) Then
			oSO = m_dictScreenObjects.ItemByOID(oProcess.sOID)
			oNode = oSO.oNode_NET
			Call lProcessPosition(oNode, oProcess)
			Call lProcessFormat(oNode, oProcess)
			Select Case eViewModeALBZeit
				Case enumViewMode.VM_MAXTIME 
					If oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE Then 
						oForm.ShowLinks(oNode, False)
					ElseIf oProductVariant.bActive Then 
						oForm.ShowLinks(oNode, False)
					Else
						oForm.ShowLinks(oNode, True)
					End If
				Case enumViewMode.VM_TIME 
					If oProcess.bIsMaxCarProcess Then
						oForm.ShowLinks(oNode, True)
					Else
						oForm.ShowLinks(oNode, True)
					End If
				Case enumViewMode.VM_FIXEDLENGTH 
					oForm.ShowLinks(oNode, True)
			End Select
		End If
	End Sub
	
	''' <summary>
	''' Returns True when the process's model is not active or the process is not shown in the
	''' current time mode. For example, with active-mode display, separated mix mode and an inactive
	''' variant, the result is hidden. In average mix mode the model counts as active whatever the
	''' variant's state. In max-time mode only max-car processes stay visible.
	''' </summary>
	Private Function bHideProcess(ByRef oProcess As CD_Process) As Boolean
		Dim bHide As Boolean
		Dim bModelActive, bCar As Boolean
		bHide = False
		If eViewModeMult = enumViewMultMode.VMM_SHOWACTIVEMODE Then
			If (eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED And oProcess.oProductVariant.bActive) Or (eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE) Then
				bModelActive = True
			End If
		Else
			bModelActive = True
		End If
		
		If (eViewModeALBZeit = enumViewMode.VM_MAXTIME And oProcess.bIsMaxCarProcess) Or (eViewModeALBZeit <> enumViewMode.VM_MAXTIME) Then
			bCar = True
		End If
		
		If Not bModelActive Or Not bCar Then
			bHide = True
		End If
		bHideProcess = bHide
	End Function
	
	
	Private Sub RemoveScreenObject(ByRef oDO As _CDDataObject)
		Dim oCVDO As CV_ScreenObject
		Dim strKey As String
		Dim oCVCOM As CV_ScreenObject
		
		oCVDO = m_dictScreenObjects.ItemByOID(oDO.sOID)
		If oDO.eClass = enumClassType.CT_WORKPLACE Then
			oCVCOM = m_dictScreenObjects.ItemByOID(oDO.sOID & "@COMMAND")
			If Not oCVCOM Is Nothing Then
				m_dictScreenObjects.RemoveByKey(oCVCOM.sKey)
				oForm.AddFlowALB.Nodes.Remove(oCVCOM.oNode_NET)
			End If
		End If
		m_dictScreenObjects.RemoveByKey(oCVDO.sKey)
	End Sub
	
	''' <summary>
	''' Marks the area node with its OID and class type and fixes it at z-order 0, neither movable
	''' nor selectable. The text alignment faces the station, so a left-side area aligns
	''' MiddleRight. Each locked area of the container area is then positioned with the new or the
	''' old method, as oFeature selects.
	''' </summary>
	Private Sub lContainerAreaFormat(ByRef oUnlockedNode As Node, ByRef oContainerArea As CD_ContainerArea)
		Dim oLockedArea As CD_LockedArea
		With oUnlockedNode
			.Properties.Item("Key").Value = oContainerArea.sOID
			.Tag = oContainerArea.sOID
			.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA
			.FillColor = ColorTranslator.FromWin32(GREEN)
			.Text = ""
			If oContainerArea.eSide = enumSide.S_LEFT Then
				.Alignment = Alignment.MiddleRight
			Else
				.Alignment = Alignment.MiddleLeft
			End If
			.Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
			.Shape.Style = ShapeStyle.UserDefined
			.XMoveable = False
			.YMoveable = False
			.ZOrder = 0
			.Selectable = False
		End With
		For	Each oLockedArea In oContainerArea.collLockedAreas
			If oFeature.IsNewLockedArea Then
				lLockedAreaPositionNew(oLockedArea)
			Else
				lLockedAreaPosition(oLockedArea)
			End If
		Next oLockedArea
	End Sub
	
	''' <summary>
	''' Errors are reported under this procedure's name. The title is registered before the
	''' workplaces because the final positioning step fetches its node back from m_dictScreenObjects
	''' by station OID. The container-area nodes are created and formatted but not registered here.
	''' </summary>
	Private Function lStationCreate(ByRef oStation As CD_Station) As Boolean
		On Error GoTo lERROR 
		Dim Cnt As Integer
		Dim oObj As CV_ScreenObject
		Dim oNode As Node
		Dim oWorkplace As CD_Workplace
		oNode = lStationTitleCreate(oStation)
		Call lStationTitleFormat(oNode, oStation)
		
		'Screenobjekt anlegen und zu Datenbank
		oObj = New CV_ScreenObject
		oObj.SetData_NET(oNode, -1, oStation.sOID, oStation, enumView.V_ALB, enumHint.H_NOTHING)
		m_dictScreenObjects.Add(oObj)
		
		m_dictChanges.RemoveObject(oStation)

		oNode = lContainerAreaCreate(oStation.oContainerArea(enumSide.S_LEFT))
		Call lContainerAreaFormat(oNode, oStation.oContainerArea(enumSide.S_LEFT))
		oNode = lContainerAreaCreate(oStation.oContainerArea(enumSide.S_RIGHT))
		Call lContainerAreaFormat(oNode, oStation.oContainerArea(enumSide.S_RIGHT))
		
		'Loop over all workplaces
		If oFeature.IsPMS Then
			' With PMS the workplaces are sorted first, so their nodes are created in sorted
			' order.
			oStation.SortWorkplaces()
		End If
		For	Each oWorkplace In oStation.collWorkPlace
			' With PMS, workplaces that are locked in any way get no node and no screen object.
			If Not (oFeature.IsPMS And oWorkplace.IsLockedSomehow) Then
				oNode = lWorkplaceCreate(oWorkplace)
				Call lWorkplaceFormat(oNode, oWorkplace)
				
				'Screenobjekt anlegen und zu Datenbank
				oObj = New CV_ScreenObject
				oObj.SetData_NET(oNode, -1, oWorkplace.sOID, oWorkplace, enumView.V_ALB, enumHint.H_NOTHING)
				m_dictScreenObjects.Add(oObj)
				m_dictChanges.RemoveObject(oWorkplace)
			End If
		Next oWorkplace

		Call lStationTitlePosition(m_dictScreenObjects.ItemByOID(oStation.sOID).oNode_NET, oStation)

		Exit Function
lERROR: 
		gReportError("CV_Balancing2D.lStationCreate", Err.Number, Err.Description, False, 16, "")
	End Function
	
	''' <summary>
	''' Styles a material-relation node; relations marked as locked areas are left unchanged. Fill
	''' rules: a shelf is light blue up to the project's default width and orange above it, and any
	''' shelf level with a negative filled length also forces orange. For example, with default 1000
	''' and width 800, a level value of -50 still turns the shelf orange.
	''' </summary>
	Private Sub lContainerFormat(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation, Optional ByRef bMoveable As Boolean = True)
		Dim dWidth As Double
		Dim lLevel As Integer
		Dim sLength As String
		
		dWidth = oMatRelation.GetTotalWidth
		
		If oMatRelation.bIsLockedArea Then
			Exit Sub
		End If
		
		With oNode
			If Not oMatRelation.bIsShelf Then
				If oMatRelation.eSide = enumSide.S_LEFT Then
					.Alignment = Alignment.MiddleRight
				Else
					.Alignment = Alignment.MiddleLeft
				End If
			Else
				.Alignment = Alignment.MiddleCenter
			End If
			.DashStyle = DashStyle.Solid
			.Hidden = False
               .Shape.Style = ShapeStyle.UserDefined
               .TextColor = ColorTranslator.FromWin32(BLACK)
			.Tooltip = oMatRelation.sToolTip
			If oMatRelation.bIsShelf Then
				If dWidth <= CDbl(oCDAta.oCSettings.oProject.DefaultMatAreaWidth) Then
					.FillColor = ColorTranslator.FromWin32(HELLBLAU)
				Else
					.FillColor = ColorTranslator.FromWin32(ORANGE)
				End If
				For lLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
					sLength = oMatRelation.oShelf.dFilledLenghtforlevels(lLevel)
					If CDbl(sLength) < 0 Then
						.FillColor = ColorTranslator.FromWin32(ORANGE)
						Exit For
					End If
				Next lLevel
			Else
				' For a non-shelf relation, an inactive variant is grey. An active one is yellow
				' on the logistics tab or light blue elsewhere while within the default width, and
				' orange when wider.
				If oMatRelation.oContainerBunch.oProcess.oProductVariant.bActive Then
					If dWidth <= CDbl(oCDAta.oCSettings.oProject.DefaultMatAreaWidth) Then
						If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
							.FillColor = ColorTranslator.FromWin32(HELLGELB)
						Else
							.FillColor = ColorTranslator.FromWin32(LIGHT_BLUE)
						End If
					Else
						.FillColor = ColorTranslator.FromWin32(ORANGE)
					End If
				Else
					.FillColor = ColorTranslator.FromWin32(HELLGRAU)
				End If
			End If
			
			' Advanced material planning uses a thin black outline and turns an outside-corner
			' relation orange when its total length exceeds the default station length. Otherwise
			' the outline shows fixing: red for a fixed position, yellow for a fixed side, and
			' black for neither.
			If oFeature.IsAdvMatPlan Then
				.DrawColor = ColorTranslator.FromWin32(BLACK)
				.DrawWidth = 1
                   If Not oMatRelation.oOutsideCorner Is Nothing Then
                       If oMatRelation.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength Then
                           .FillColor = ColorTranslator.FromWin32(ORANGE)
                       End If
                   End If
               Else
                   If oMatRelation.bFixPos Then
                       .DrawColor = ColorTranslator.FromWin32(RED)
                       .DrawWidth = 2
                   ElseIf oMatRelation.bFixSide Then
                       .DrawColor = ColorTranslator.FromWin32(YELLOW)
                       .DrawWidth = 2
                   Else
                       .DrawColor = ColorTranslator.FromWin32(BLACK)
                       .DrawWidth = 1
                   End If
               End If
			.Selectable = True
			' Switches the typeface to Arial Narrow and keeps the node's current size and style.
			.Font = New Font(C_Font.ArialNarrow, .Font.Size, .Font.Style)
			.Hidden = False
			' The node can be dragged only when the move-container feature is on, the caller
			' allows moving and the layout is not fixed.
			If oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) And bMoveable And Not oCDAta.bFixLayout Then
				.XMoveable = True
				.YMoveable = True
			Else
				.XMoveable = False
				.YMoveable = False
			End If
			' The label is the shelf name, the material number, or the container number, depending
			' on the type and the global display setting.
			If oMatRelation.bIsShelf Then
				.Text = oMatRelation.oShelf.sName
			Else
                   If oGlobalSettings.bShowPartsName Then
                       .Text = If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sNumber, "")
                   Else
                       If IsSomething(oMatRelation.oMaterial.oContainer) Then
                           .Text = IIf(oMatRelation.HasContainer, oMatRelation.oMaterial.oContainer.sNummer, "")
                       Else
                           .Text = ""
                       End If
                   End If
			End If
			.Properties.Item("Key").Value = oMatRelation.sOID()
			.Tag = oMatRelation.sOID()
			.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER
			.LabelEdit = False
		End With
	End Sub
	
	''' <summary>
	''' Sets the icon first, then the fill colour and text suffix from the lock status. bOverTime is
	''' set only for SS_LOCKED and stops the overload colour from replacing the grey. bMLocked
	''' together with PMS hides both this node and its info node.
	''' </summary>
	Private Sub lWorkplaceFormat(ByRef oWorkplaceNode As Node, ByRef oWorkplace As CD_Workplace, Optional ByRef bAt100 As Boolean = False)
		Dim bOverTime As Boolean
		Dim bMLocked As Boolean
		bOverTime = False
		bMLocked = False
		lUpdateWorkplaceBMP(oWorkplaceNode, oWorkplace)
		With oWorkplaceNode
			.Properties.Item("Key").Value = oWorkplace.sOID
			.Tag = oWorkplace.sOID
			.Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE
			.Alignment = Alignment.MiddleRight
			.Text = oWorkplace.oWorkArea.GetName
			Select Case oWorkplace.LockStatus
				Case enumLockStatus.SS_MULTICYCLE
					.Shape.Style = ShapeStyle.UserDefined
					.FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)
					.Text = .Text & TT(" - Multi-Cycle")
				Case enumLockStatus.SS_DRIFT, enumLockStatus.SS_MANUAL_DRIFT
					.Shape.Style = ShapeStyle.UserDefined
					.FillColor = ColorTranslator.FromWin32(GREY)
					.Text = .Text & TT(" - Drift area")
				Case enumLockStatus.SS_LOCKED
					.Shape.Style = ShapeStyle.UserDefined
					.FillColor = ColorTranslator.FromWin32(GREY)
					.Text = .Text & TT(" - blocked")
					bOverTime = True
				Case enumLockStatus.SS_MANUALLYLOCKED
					.Shape.Style = ShapeStyle.UserDefined
					.FillColor = ColorTranslator.FromWin32(FARBE_STATION_GESPERRT)
					.Text = .Text & TT(" - manually locked")
					bMLocked = True
				Case Else
					.Shape.Style = ShapeStyle.UserDefined
					.FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)
					.Text = .Text
			End Select
			' Overload check: a multi-cycle limit, weighted utilisation above 1, overclocking, or
			' the max-car feature combined with ValbAV100. The station colour then applies only
			' when the weighted net time exceeds the cycle time, for example 65 against 60.
			If IsSomething(oWorkplace.GetActiveRelWPList) Then
                   If oWorkplace.lMultiCycleLimit > 0 _
          Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED) > 1 _
          Or oWorkplace.IsOverclocked() _
          Or (oFeature.IsFeatureSet(enumFeature.F_SHOW_OVERCLOCKED_MAXCAR) And ValbAV100) Then
                       .Shape.Style = ShapeStyle.UserDefined
                       Dim dNetTimeZiel As Double = oWorkplace.GetRWPListBysOID(oCDAta.GetActiveModel.sOID).GetNetTime(enumTimeSumType.TST_WEIGHTED)
                       If dNetTimeZiel > oWorkplace.dCycleTime(oCDAta.GetActiveModel) Then
                           If Not bOverTime Then
                               .FillColor = ColorTranslator.FromWin32(FARBE_STATION)
                           End If
                       End If
                       ' This overrides any icon index chosen by lUpdateWorkplaceBMP.
                       If oWorkplace.lMultiCycleCount > 1 Then
                           .ImageIndex = 14
                       End If
                   End If
               End If
			.DrawWidth = 3
			.DrawColor = ColorTranslator.FromWin32(oWorkplace.oWorkArea.lColor)
			.Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
			If oFeature.IsPMS And bMLocked Then
				.Hidden = True
			Else
				.Hidden = False
			End If
			.XMoveable = False
			.YMoveable = False
			.Selectable = False
			' The workplace text is appended last, after any status suffix.
			.Text = .Text & lWorkplaceGetText(oWorkplace)
			.LabelEdit = False
			.ZOrder = 0
		End With
		' Must run after the workplace node is styled, because the info node copies its fill and
		' text colours.
		lWorkplaceCommandButtonFormat(oWorkplaceNode, oWorkplace, oFeature.IsPMS And bMLocked)
		oCV_WPList.lUpdateInitHeader()
	End Sub
	
	Private Sub lWorkplaceCommandButtonFormat(ByRef oWorkplaceNode As Node, ByRef oWorkplace As CD_Workplace, ByRef bHidden As Boolean)
		Dim oNodeCOM As Node
		
		Dim oScreenObjCOM As CV_ScreenObject
		oScreenObjCOM = m_dictScreenObjects.ItemByOID(oWorkplace.sOID & "@COMMAND")
		If Not oScreenObjCOM Is Nothing Then
			oNodeCOM = oScreenObjCOM.oNode_NET
			With oNodeCOM
				.Tag = oWorkplace.sOID
				.Font = New Font(New FontFamily("Arial"), 6, FontStyle.Bold)
				.Text = "info"
				.Alignment = Alignment.MiddleLeft
				.FillColor = oWorkplaceNode.FillColor
				.TextColor = oWorkplaceNode.TextColor
				.Shape.Style = ShapeStyle.UserDefined
				.DrawColor = Color.Black
				.DrawWidth = 1
				.Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE_COMMAND
				If bHidden Then
					.Hidden = True
				Else
					.Hidden = False
				End If
				.XMoveable = False
				.YMoveable = False
				.Selectable = False
				.Selected = True
				.Tooltip = TT("Shows process list of workplace")
			End With
		Else
			gDebugStop("WorkplaceCommandNode not Found!!")
		End If
	End Sub
End Class
