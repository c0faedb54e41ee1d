' Handles mouse input on the AddFlowALB diagram of the balancing form. A double-click opens an
' edit action for the data object behind a node. Moving the mouse with no button held highlights
' the diagram nodes related to the hovered node. A left-button press selects a node and records
' the start position and snapping data for a later drag. The form-level collection
' m_collHighlightedNodes carries the highlighted nodes from one MouseMove call to the next: each
' new set of highlights first restores and empties the previous set.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports Lassalle.Flow

#End Region
Partial Friend Class frmBalancing2D
	Inherits System.Windows.Forms.Form
#Region "Properties"
    'Maus

#End Region

	''' <summary>
	''' Empties m_collHighlightedNodes without restoring node appearance. Removing from the highest
	''' index down to 1 keeps every remaining index valid, because the 1-based Collection shifts
	''' later items down after each Remove.
	''' </summary>
	Public Sub ResetALBManagement()
        Dim lIndex As Integer
        If m_collHighlightedNodes.Count > 0 Then
            For lIndex = m_collHighlightedNodes.Count To 1 Step -1
                m_collHighlightedNodes.Remove((lIndex))
            Next lIndex
        End If
    End Sub
	Private Sub AddFlowALB_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlowALB.DoubleClick
		Dim enumClass As enumClassType
		Dim oAction As New CD_Action
		Dim sCurrentObjectOID As String
		Dim oCurrentObject As Object
		Dim bReturnCode As Boolean
		Dim lErrorNumber As Integer
		Dim sErrorAdditionalText As String
		Dim nAVO As Node
		Dim vOID As Object
		
		' With advanced material planning, a double-click turns off the snapping that MouseDown
		' switches on when a container is pressed.
		If oFeature.IsAdvMatPlan Then m_SnapOn = False
		
		With AddFlowALB
			
			If .PointedItem Is Nothing Then
				vOID = .SelectedItem
				If IsSomething(vOID) Then
				End If
			Else
				' Records that a double-click happened on a node; the flag is only set here, not
				' read.
				m_bIsDoubleClick = True
				' Each diagram node carries its class type in the "UserData" property and its
				' object OID in Tag. The OID finds the screen object, whose data object becomes
				' the target of the action.
				enumClass = CType(.PointedItem.Properties("UserData").Value, enumClassType)
				sCurrentObjectOID = CStr(.PointedItem.Tag)
				oAction.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sCurrentObjectOID).oDataObject
				
				' Only processes, containers and outside corners get an A_EDIT action sent to the
				' view controller. The other listed types are accepted silently, and any unlisted
				' type is reported with error 9999.
				Select Case enumClass
					Case enumClassType.CT_PROCESS
						oAction.eAction = enumAction.A_EDIT
						oCViewController.Modify(oAction)
						
					Case enumClassType.CT_ANNOTATION
						
					Case enumClassType.CT_CONTAINER
						oAction.eAction = enumAction.A_EDIT
						oCViewController.Modify(oAction)
						
					Case enumClassType.CT_CONTAINER_AREA
						
					Case enumClassType.CT_OUTSIDECORNER
						oAction.eAction = enumAction.A_EDIT
						oCViewController.Modify(oAction)
						
					Case enumClassType.CT_STORE
						
					Case enumClassType.CT_QUEUEAREA
						
					Case enumClassType.CT_LOCKED_AREA
						
					Case Else
						gReportError("AddFlowALB_DblClick", 9999, "Unbekanntes Knotenobjekt")
					
				End Select
			End If
			
		End With
	End Sub
	
	Private Sub AddFlowALB_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles AddFlowALB.MouseMove
		Dim bHighlight As Boolean
		Dim bReturnCode As Boolean
		Dim sCurrentObjectOID As String
		Dim bIsAValidItem As Boolean
		Dim bIsSomethingHighlighted As Boolean
		Dim lErrorNumber As Integer
		Dim sErrorAdditionalText As String
		Dim oProcessColl As CD_ProcessColl
		Dim sProcOID As String
		Dim oProcessCollAll As CD_ProcessColl
		Dim enumClass As enumClassType
		Dim lIndex As Integer
		Dim lIndex2 As Integer
		Dim oMatRelationP As CD_MaterialRelation
		Dim oNode As Lassalle.Flow.Node
		Dim oMatRelationC As CD_MaterialRelation
		Dim oNetNode As Lassalle.Flow.Node
		Dim oProcess As CD_Process
		Dim sMasterMatRelOID As String
		Dim oScreenObject As CV_ScreenObject
		Const sSOURCE_NAME As String = "frmBalancing2D.AddFlowALB_MouseMoveEvent"
		On Error GoTo ErrorHandler
		
		oNetNode = Nothing
		
		' Runs only while no mouse button is held, so hover highlighting does not interfere with
		' dragging.
		If eventArgs.Button <> 0 Then Return
		With AddFlowALB
			If TypeOf .PointedItem Is Lassalle.Flow.Node Then oNetNode = CType(.PointedItem, Lassalle.Flow.Node)
			If (IsSomething(oNetNode)) Then
				If Not String.IsNullOrEmpty(oNetNode.Url) And oNetNode.Url = "1" Then
					
				End If
			End If
			
			' The old highlight stays as it is while the pointer is over the node stored first in
			' the collection. Any other node clears the old highlight and builds a new set.
			If m_collHighlightedNodes.Count > 0 Then
				bIsSomethingHighlighted = True
			Else
				bIsSomethingHighlighted = False
			End If
			If (IsSomething(oNetNode)) Then
				If bIsSomethingHighlighted Then
					If oNetNode Is m_collHighlightedNodes.Item(1) Then
						bIsAValidItem = False
					Else
						bIsAValidItem = True
					End If
				Else
					bIsAValidItem = True
				End If
				If (Not bIsAValidItem) Then
					
				Else
					
					' Restores each old node to normal appearance and removes it. Resume Next lets
					' the Remove go ahead even if setting the appearance fails; the error handler
					' is switched back on before the next step.
					If m_collHighlightedNodes.Count > 0 Then
						For lIndex = m_collHighlightedNodes.Count To 1 Step -1
							On Error Resume Next
							Call oCV_Balancing.SetNodeAppearance(CType(m_collHighlightedNodes.Item(lIndex), Lassalle.Flow.Node), enumAppearance.APP_NORMAL, True)
							On Error GoTo ErrorHandler
							m_collHighlightedNodes.Remove(lIndex)
						Next lIndex
					End If
					
					' The class type and OID of the hovered node decide which related nodes are
					' collected below.
					enumClass = CType(oNetNode.Properties("UserData").Value, enumClassType)
					sCurrentObjectOID = CStr(oNetNode.Tag)
					
					Select Case enumClass
						Case enumClassType.CT_PROCESS
							oProcess = CType(oCDAta.GetObjFromOID(sCurrentObjectOID), CD_Process)
							' Only a process with a container bunch collects material nodes. Any
							' other process only updates the status bar.
							If IsSomething(oProcess.oContainerBunch) Then
								' Under these three logistics-planning modes, a process that uses
								' a master process for material planning, but is not one itself,
								' is replaced by its master. If no master exists, the sub returns,
								' leaving the highlight empty and the status bar unchanged.
								If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
									If oProcess.bUseMasterProcessForMaterialPlanning And Not oProcess.bIsMasterProcessForMaterialPlanning Then
										oProcess = oProcess.GetMasterProcessForMatPlanning
										If oProcess Is Nothing Then
											Exit Sub
										End If
									End If
								End If
								' Each material relation of the bunch adds up to two nodes: its
								' own node or its shelf, then its master relation's node or its
								' own node again. Adding under a key already in the collection
								' raises an error, which jumps to ErrorHandler.
								For Each oMatRelationC In oProcess.oContainerBunch.collMaterialRelation
									' A relation stored in a shelf is shown through the shelf's
									' father relation node. That node is added under the
									' relation's OID, unless a highlighted node's Tag already
									' equals that OID when compared without regard to case.
									If oMatRelationC.bIsInShelf Then
										bHighlight = False
										For Each oNode In m_collHighlightedNodes
											If IsSomething(oMatRelationC) Then
												If UCase(oNode.Tag) = UCase(oMatRelationC.sOID) Then
													bHighlight = True
													Exit For
												End If
											End If
										Next 
										If Not bHighlight Then
											oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelationC.oShelf.oFatherMatRel.sOID)
											If IsSomething(oScreenObject) Then m_collHighlightedNodes.Add(oScreenObject.oNode_NET, oMatRelationC.sOID)
										End If
									Else
										oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelationC.sOID)
										If IsSomething(oScreenObject) Then m_collHighlightedNodes.Add(oScreenObject.oNode_NET)
									End If
									' A relation with a master highlights the master's node. If
									' the master has no screen object, the father node of the
									' master's shelf is used instead, provided the master lies in
									' a shelf.
									If Not String.IsNullOrEmpty(oMatRelationC.sMasterMatRelationOID) Then
										oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelationC.sMasterMatRelationOID)
										If IsSomething(oScreenObject) Then
											m_collHighlightedNodes.Add(oScreenObject.oNode_NET)
										Else
											oMatRelationP = oCDAta.colMaterialRelations.GetObjFromOID(oMatRelationC.sMasterMatRelationOID)
											If IsSomething(oMatRelationP) Then
												If oMatRelationP.bIsInShelf Then
													oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelationP.oShelf.oFatherMatRel.sOID)
													If IsSomething(oScreenObject) Then m_collHighlightedNodes.Add(oScreenObject.oNode_NET)
												End If
											End If
										End If
									Else
										oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelationC.sOID)
										If IsSomething(oScreenObject) Then m_collHighlightedNodes.Add(oScreenObject.oNode_NET)
									End If
								Next 
							End If
							' The status bar gets the master process when the swap above happened.
							oCApp.frmmain.SetStatusBar(oProcess)
							
						Case enumClassType.CT_ANNOTATION
							oCApp.frmmain.UpdateActiveProductVariantLabel()
							
						Case enumClassType.CT_CONTAINER
							oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(sCurrentObjectOID)
							oMatRelationC = CType(oScreenObject.oDataObject, CD_MaterialRelation)
							
							oProcessColl = New CD_ProcessColl
							' For a shelf, the processes of every material relation on every shelf
							' level, from 1 to lShelfLevelsCount, are merged. IsItem on the OID
							' keeps each process once.
							If oMatRelationC.bIsShelf Then
								oProcessCollAll = New CD_ProcessColl
								For lIndex2 = 1 To oMatRelationC.oShelf.lShelfLevelsCount
									For Each oMatRelationP In oMatRelationC.oShelf(lIndex2)
										oProcessCollAll = oCAddFlowView.GetAllProcessesToHighlightForMatRelation(oMatRelationP)
										For Each oProcess In oProcessCollAll
											If Not oProcessColl.IsItem(oProcess.sOID) Then oProcessColl.AddReference(oProcess)
										Next 
									Next 
								Next lIndex2
								oProcessCollAll = Nothing
							Else
								oProcessColl = oCAddFlowView.GetAllProcessesToHighlightForMatRelation(oMatRelationC)
							End If
							
							For Each oProcess In oProcessColl
								oScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oProcess.sOID)
								If IsSomething(oScreenObject) Then
									oNode = oScreenObject.oNode_NET
									' Each process node is keyed by the process OID.
									m_collHighlightedNodes.Add(oNode, oProcess.sOID)
								End If
							Next 
							
							oProcessColl = Nothing
							oCApp.frmmain.UpdateActiveProductVariantLabel()
							
						Case enumClassType.CT_CONTAINER_AREA
							oCApp.frmmain.UpdateActiveProductVariantLabel()
							
						Case enumClassType.CT_OUTSIDECORNER
							
					End Select
					
					
					
					' Applies the highlighted appearance to everything collected. For annotations,
					' container areas and outside corners the collection stays empty, so nothing
					' changes.
					If m_collHighlightedNodes.Count > 0 Then
						For lIndex = m_collHighlightedNodes.Count To 1 Step -1
							Call oCV_Balancing.SetNodeAppearance(CType(m_collHighlightedNodes.Item(lIndex), Lassalle.Flow.Node), enumAppearance.APP_HIGHLIGHTED, False)
						Next lIndex
					End If
				End If
			Else
				' The pointer is not over a node, so every highlight is restored to normal and the
				' collection is emptied.
				If m_collHighlightedNodes.Count > 0 Then
					For lIndex = m_collHighlightedNodes.Count To 1 Step -1
						Call oCV_Balancing.SetNodeAppearance(CType(m_collHighlightedNodes.Item(lIndex), Lassalle.Flow.Node), enumAppearance.APP_NORMAL, True)
						m_collHighlightedNodes.Remove(lIndex)
					Next lIndex
				End If
				
				bIsAValidItem = True
			End If
			
		End With
		
' Normal completion also falls through to this label with Err.Number 0, which does nothing. Error
' number 1011 submits the data with an update hint and refreshes the views; any other error is
' reported.
ErrorHandler: 
		If Err.Number = 1011 Then
			Call oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
			Call oCViewController.UpdateViews()
		ElseIf Err.Number <> 0 Then 
			Call gReportError(sSOURCE_NAME, Err.Number, Err.Description)
		End If
		
	End Sub
	
	Private Sub AddFlowALB_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles AddFlowALB.MouseDown
		Dim bReturnCode As Boolean
		Dim enumClass As enumClassType
		Dim lFirstStation As Integer
		Dim lStation As Integer
		Dim sOIDAndZO As String
		Dim lFirstOpNumber As Integer
		Dim oProc As CD_Process
		Dim oAction As CD_Action
		Dim oOutsideCorner As CD_OutsideCorner
		Dim oMatRelationC As CD_MaterialRelation
		Dim oSO As New CV_ScreenObject
		Dim oNode As Lassalle.Flow.Node
		Const sSOURCE_NAME As String = "frmBalancing2D.AddFlowALB_MouseDownEvent"
		
		oAction = New CD_Action
		
		' Brings this form to the front before the press is handled.
		Activate()
		
		With AddFlowALB
			
			' Remembers the first non-middle button pressed. A left press that arrives while the
			' right button is recorded is ignored.
			If m_MouseButtonPressed = 0 And eventArgs.Button <> MouseButtons.Middle Then
				m_MouseButtonPressed = eventArgs.Button
			ElseIf m_MouseButtonPressed = MouseButtons.Right And eventArgs.Button = MouseButtons.Left Then 
				Exit Sub
			End If
			' Only left presses go on to selection.
			If eventArgs.Button <> MouseButtons.Left Then Exit Sub
			
			If .PointedItem Is Nothing Then
				Exit Sub
			ElseIf TypeOf .PointedItem Is Lassalle.Flow.Node Then 
				' Selects the pointed node. Its "Key" property value is then used as the OID for
				' screen-object lookups.
				.SelectedItem = .PointedItem
				oNode = CType(.SelectedItem, Lassalle.Flow.Node)
				sOIDAndZO = CStr(oNode.Properties("Key").Value)
				
				enumClass = CType(oNode.Properties("UserData").Value, enumClassType)
				
				Select Case enumClass
					Case enumClassType.CT_ANNOTATION
						' Annotations are deselected at once, so they never stay selected.
						.SelectedItem.Selected = False
						
					Case enumClassType.CT_CONTAINER
						If oFeature.IsAdvMatPlan Then
							oMatRelationC = CType(oCV_Balancing.ScreenObjects.ItemByOID(sOIDAndZO).oDataObject, CD_MaterialRelation)
							' In advanced material planning, marks the container node with Url "1"
							' the first time it is pressed.
							If oNode.Url Is Nothing Then oNode.Url = "1"
						End If
						' A movable container and its children get ZOrder Items.Count - 1, which
						' draws them on top of the other items.
						If oNode.XMoveable And oNode.YMoveable Then
							oNode.ZOrder = .Items.Count - 1
							If Not oNode.Children Is Nothing Then
								Dim oItem As Lassalle.Flow.Node
								For Each oItem In oNode.Children
									oItem.ZOrder = .Items.Count - 1
								Next 
							End If
						End If
						
						' Publishes the container as the selected object of the ALB view and
						' stores its start location for the drag.
						oSO.SetData_NET(oNode, -1, sOIDAndZO)
						Call oCViewController.SetSelectedObject(oSO, enumView.V_ALB)
						m_pContainerPos.X = CInt(oNode.Location.X)
						m_pContainerPos.Y = CInt(oNode.Location.Y)
						
						' Stores the offset from the cursor to the container origin in diagram
						' coordinates. Example: container at (200,50) and cursor at (230,60) give
						' an offset of (-30,-10). This keeps the container from jumping to the
						' cursor when it is moved.
						If oFeature.IsAdvMatPlan Then
							m_CursorPositionAtStart.X = AddFlowALB.PointToAddFlow(MousePosition).X
							m_CursorPositionAtStart.Y = AddFlowALB.PointToAddFlow(MousePosition).Y
							m_OffSetOfPointer.X = m_pContainerPos.X - m_CursorPositionAtStart.X
							m_OffSetOfPointer.Y = m_pContainerPos.Y - m_CursorPositionAtStart.Y
							m_SnapOn = True
							m_bIsContainer = False
							m_bIsContainerarea = False
							m_bIsLockedArea = False
							If Not oMatRelationC.oContainerArea Is Nothing Then
								' Snap distance is view width per model width, times the
								' configured snap distance, times 1000. Example: width 4000 scaled
								' to 400 view units, with a setting of 0.5, gives 0.1 × 0.5 × 1000
								' = 50. If the relation has neither an area nor an outside corner,
								' the previous m_SnapDist is kept.
								m_SnapDist = oCV_Balancing.lScaleViewWidth(oMatRelationC.oContainerArea.pGeometry.Width, oMatRelationC.oContainerArea) * oCDAta.oCSettings.oBalancing.m_SnapDist * 1000 / oMatRelationC.oContainerArea.pGeometry.Width
							ElseIf Not oMatRelationC.oOutsideCorner Is Nothing Then 
								m_SnapDist = oCV_Balancing.lScaleViewWidth(oMatRelationC.oOutsideCorner.pGeometry.Width, oMatRelationC.oOutsideCorner) * oCDAta.oCSettings.oBalancing.m_SnapDist * 1000 / oMatRelationC.oOutsideCorner.pGeometry.Width
							End If
						End If
						
						If oFeature.IsAdvMatPlan Then
							' A container longer than the project's default station length has its
							' node widened to its scaled total length. Its visuals are then
							' redrawn against the area's station, or with no station for an
							' outside corner.
							If oMatRelationC.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength Then
								Dim s As New SizeF(oNode.Size)
								s.Width = oCV_Balancing.lScaleViewLength(CInt(oMatRelationC.GetTotalLength), oMatRelationC)
								oNode.Size = s
								If Not oMatRelationC.oContainerArea Is Nothing Then
									Call oCV_Balancing.lContainerVisuUpdate(oNode, oMatRelationC, oMatRelationC.oContainerArea.oStation, True)
								ElseIf Not oMatRelationC.oOutsideCorner Is Nothing Then 
									Call oCV_Balancing.lContainerVisuUpdate(oNode, oMatRelationC, Nothing, True)
								End If
							End If
						End If
						' The container node's children collection is emptied at the end, after
						' the z-order loop above.
						If Not oNode Is Nothing Then
							Dim oChildren As Lassalle.Flow.Item.ChildrenCollection
							oChildren = oNode.Children
							If IsSomething(oChildren) Then
								oChildren.Clear()
							End If
						End If
						
					Case enumClassType.CT_PROCESS
						If oNode.XMoveable And oNode.YMoveable Then oNode.ZOrder = .Items.Count - 1
						' Stores the process OID and start location, for use by code that handles
						' the move later.
						m_pAVO_OID = CStr(oNode.Tag)
						m_pAVOPos.X = CInt(oNode.Location.X)
						m_pAVOPos.Y = CInt(oNode.Location.Y)
						' In the time and max-time views, the process's links are shown by calling
						' ShowLinks with bHidden False.
						If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Or oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_TIME Then
							Call ShowLinks(CType(.SelectedItem, Lassalle.Flow.Node), False)
						End If
						Dim oItem As Lassalle.Flow.Item
						oItem = .PointedItem
						If IsSomething(oItem) Then
							If oItem.Properties("UserData").Value = enumClassType.CT_PROCESS Then 'Es werden die aktuellen Prozeßdaten übergeben
								Dim oNodePointed As Node
								oNodePointed = CType(oItem, Lassalle.Flow.Node)
								If Not String.IsNullOrEmpty(sOIDAndZO) Then
									If IsSomething(oSO) Then
										' The flag is True only for the duration of the
										' SetSelectedObject call.
										m_bIsProcessSelect = True
										Call oSO.SetData_NET(oNodePointed, -1, sOIDAndZO)
										Call oCViewController.SetSelectedObject(oSO, enumView.V_ALB)
										m_bIsProcessSelect = False
									End If
								End If
								
							End If
						End If
						
					Case enumClassType.CT_QUEUEAREA
						
					Case enumClassType.CT_LOCKED_AREA
						' With the new locked-area feature, locked areas are deselected
						' immediately.
						If oFeature.IsNewLockedArea Then oNode.Selected = False
						
				End Select
				
			End If
		End With
	End Sub
	
	''' <summary>
	''' Formats every in-link and out-link of the node with lLinkFormat using bHidden. In the
	''' max-time view it then hides all links of each related process that is not a max-car process.
	''' Because that hiding runs second, a link shared with such a process ends up hidden even when
	''' bHidden is False.
	''' </summary>
	Public Sub ShowLinks(ByRef oNode As Lassalle.Flow.Node, ByVal bHidden As Boolean)
		Dim oLink As Lassalle.Flow.Link
		Dim oCDProcessRelated As CD_Process
		Dim oCDProcess As CD_Process
		Dim oCDProcess_R As CDR_Process
		Dim oCV_ScreenObject As CV_ScreenObject
		Dim oNodeFromLink As Lassalle.Flow.Node
		If oNode Is Nothing Then Exit Sub
		
		For Each oLink In oNode.InLinks
			Call oCV_Balancing.lLinkFormat(oLink, bHidden)
		Next 
		
		For Each oLink In oNode.OutLinks
			Call oCV_Balancing.lLinkFormat(oLink, bHidden)
		Next 
		
		If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then
			oCDProcess = CType(oCDAta.GetObjFromOID(CStr(oNode.Tag)), CD_Process)
			If IsSomething(oCDProcess) Then
				For Each oCDProcess_R In oCDProcess.collProcessRelations
					oCDProcessRelated = oCDProcess_R.GetRelatedObject(oCDProcess)
					If Not oCDProcessRelated.bIsMaxCarProcess Then
						oCV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oCDProcessRelated.sOID)
						If IsSomething(oCV_ScreenObject) Then
							oNodeFromLink = oCV_ScreenObject.oNode_NET
							For Each oLink In oNodeFromLink.Links
								oLink.Hidden = True
							Next oLink
						End If
					End If
				Next oCDProcess_R
			End If
		End If
		
	End Sub
	
End Class
