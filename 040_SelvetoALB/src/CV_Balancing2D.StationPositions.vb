' Keeps the Lassalle.Flow nodes of the 2D balancing view in step with the data model by working
' through the pending entries in m_dictChanges. Each data object is found in m_dictScreenObjects
' by its OID, and the matching node is reached through oNode_NET. The locked-area and
' container-area handlers choose their action from each entry's Hint. Station positioning cascades
' from the station title to both container areas, then (when the feature is on) the outside
' corners and direction nodes, then workplaces with their processes and the material containers.
' Handled entries are removed from m_dictChanges, and the handlers restore the saved horizontal
' scroll and zoom afterwards.
Option Strict Off
Option Explicit On

Imports Lassalle.Flow
Imports System.Runtime.InteropServices
Friend Partial Class CV_Balancing2D
	Inherits CV_AbstractView

#Region "View functionality"
	''' <summary>
	''' Resets all settings for this view
	''' </summary>
	''' <remarks></remarks>
	Public Function lRemoveAll() As Boolean
		' The result is True only when all three reset steps finish; any exception is reported and
		' the function returns its default of False.
		Try
			'Remove all components
			Me.m_dictScreenObjects.Clear()
			'Remove all Lassalle.Flow nodes
			Me.oForm.AddFlowALB.Nodes.Clear()
			'Resets all view setting
			Me.oForm.ResetALBManagement()
			lRemoveAll = True
		Catch ex As Exception
			gReportErrorEx(ex, False)
		End Try
	End Function

#End Region

#Region "datamanagement"

#Region "Update Position / Format"
	''' <summary>
	''' Respond to change of coordinates
	''' </summary>
	''' <remarks></remarks>
	Private Sub lUpdateCausedByLockedArea()
		On Error GoTo ErrorHandler
		Dim oLockedArea As CD_LockedArea
		Dim dicChange As CV_DataObjectDict.C_Element
		' Scroll position and zoom are captured before any node is created, moved or removed, so
		' that SetScrollZoom after the loop can restore the horizontal view position and zoom.
		Dim spView As Point = Me.oForm.AddFlowALB.ScrollPosition
		Dim iCaretX As Integer = spView.X
		Dim dZoom As Double = Me.oForm.AddFlowALB.zoom.X
		For Each dicChange In Me.m_dictChanges ' Loop over all LockedAreas that need updating.
			' Only locked-area entries are handled here; entries of other classes stay in
			' m_dictChanges for their own handlers.
			If dicChange.DataObject.eClass = enumClassType.CT_LOCKED_AREA Then
				oLockedArea = dicChange.DataObject
				With oLockedArea
					Select Case dicChange.Hint
						Case enumHint.H_UPDATE ' Update position

							' The IsNewLockedArea feature flag selects which positioning routine
							' is used; in both cases the entry is then dropped from the change
							' list.
							If oFeature.IsNewLockedArea Then
								Call lLockedAreaPositionNew(oLockedArea)
							Else
								Call lLockedAreaPosition(oLockedArea)
							End If

							Me.m_dictChanges.RemoveObject(oLockedArea)

						Case enumHint.H_INSERT ' new locked area: create and format its node
							If oFeature.IsNewLockedArea Then
								Call lLockedAreaCreateNew(oLockedArea)
							Else
								Call lLockedAreaCreate(oLockedArea)
							End If
							' Formatting is shared by both creation routines and runs only after
							' the node exists.
							Call lLockedAreaFormat(oLockedArea)
							Me.m_dictChanges.RemoveObject(oLockedArea)

						Case enumHint.H_DELETE ' Remove components

							' The locked area's nodes are removed first, and only then is its
							' pending change discarded.
							Call lLockedAreaRemove(oLockedArea)
							Me.m_dictChanges.RemoveObject(oLockedArea)

						' Any other hint stops in debug builds and leaves the entry queued, so it
						' is seen again on the next pass.
						Case Else
							Const c_sErrorMessage As String = "This should not happen!!!"
							gDebugStop((c_sErrorMessage))

					End Select
				End With

			End If
		Next
		Call oCV_Balancing.SetScrollZoom(iCaretX, -10000, dZoom, 0)
		Exit Sub
' An error jumps here mid-loop, so later entries stay in m_dictChanges and the scroll position is
' not restored.
ErrorHandler:
		If Err.Number <> 0 Then
			gReportError("CV_Balancing2D.lUpdateCausedByLockedArea", Err.Number, Err.Description)
		End If
	End Sub

	''' <summary>
	''' Handles the container area changes
	''' </summary>
	''' <remarks></remarks>
	Private Sub lUpdateCausedByContainerArea()
		Const c_sMODULE As String = "CV_Balancing2D::lUpdateCausedByContainerArea"
		On Error GoTo ErrorHandler
		Dim dicChange As CV_DataObjectDict.C_Element
		Dim oContainerArea As CD_ContainerArea
		Dim oStation As CD_Station
		Dim spView As Point
		Dim sErrorMessage As String
		Dim iCaretX As Integer
		Dim dZoom As Double
		' The status bar is refreshed before any container area is processed.
		UpdateStatusbar()
		'' Nach Update dazu ScrollZoomChanged ausloesen !!!
		spView = Me.oForm.AddFlowALB.ScrollPosition
		iCaretX = spView.X
		dZoom = Me.oForm.AddFlowALB.zoom.X

		For Each dicChange In Me.m_dictChanges
			If dicChange.DataObject.eClass = enumClassType.CT_CONTAINER_AREA Then
				oContainerArea = dicChange.DataObject
				oStation = oContainerArea.oStation

				Select Case dicChange.Hint ' Do different things depending on the change
					Case enumHint.H_INSERT ' Container Area has been created

						' An insert on either side refreshes both container areas of the owning
						' station. Only the inserted object is removed at the next step, so if the
						' left and right areas are both inserted in one batch, the pair is updated
						' twice, once per entry.
						Call Me.lUpdateContainerArea(oStation.oContainerArea(enumSide.S_LEFT))
						Call Me.lUpdateContainerArea(oStation.oContainerArea(enumSide.S_RIGHT))
						Me.m_dictChanges.RemoveObject(dicChange.DataObject)

					' Container areas are only expected as inserts here; updates, deletes and
					' unknown hints stop in debug builds and remain queued.
					Case enumHint.H_UPDATE
						sErrorMessage = "This should not happen!!!"
						gDebugStop((sErrorMessage))
					Case enumHint.H_DELETE
						sErrorMessage = "This should not happen!!!"
						gDebugStop((sErrorMessage))
					Case Else
						sErrorMessage = "This should not happen!!!"
						gDebugStop((sErrorMessage))
				End Select
			End If
		Next
		Call oCV_Balancing.SetScrollZoom(iCaretX, -10000, dZoom, 0)
		Exit Sub
ErrorHandler:
		If Err.Number <> 0 Then
			gReportError(c_sMODULE, Err.Number, Err.Description)
		End If
	End Sub

#End Region
#End Region

	''' <summary>
	''' Repositions and reformats every node that belongs to one station and removes each handled
	''' object from m_dictChanges. The return value is not assigned anywhere in the shown code.
	''' </summary>
	Private Function lStationPosition(ByRef oStation As CD_Station) As Boolean
		On Error GoTo ErrorHandler
		Dim oNode As CV_ScreenObject
		Dim oMaterialRelation As CD_MaterialRelation
		Dim oFlowNode As Node
		Dim oProcess As CD_Process
		Dim oRelPWList As CD_RelPWList
		Dim oPWFow As CDR_ProcessWorkplace
		Dim oWorkPlace As CD_Workplace
		Dim sErrorMessage As String
		Dim eSide As enumSide
		' Without the station's own screen object the function exits before touching any child
		' object, so all of those children stay in the change list.
		oNode = Me.m_dictScreenObjects.ItemByOID(oStation.sOID)
		If (oNode Is Nothing) Then
			sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
			Call gDebugStop((sErrorMessage))
			Exit Function
		End If
		oFlowNode = oNode.oNode_NET

		' The title node is positioned before it is formatted, and then the station itself is
		' marked as handled.
		Call lStationTitlePosition(oFlowNode, oStation)
		Call lStationTitleFormat(oFlowNode, oStation)
		Me.m_dictChanges.RemoveObject(oStation)

		'update TP containerarea
		oNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID)
		If (oNode IsNot Nothing) Then
			oFlowNode = oNode.oNode_NET
			Call Me.lContainerAreaPosition(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT))
			Call Me.lContainerAreaFormat(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT))
		Else
			sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
			Call gDebugStop((sErrorMessage))
			' A missing container-area node aborts everything after this point: outside corners,
			' workplaces and materials are not refreshed and stay queued.
			Exit Function
		End If
		Me.m_dictChanges.RemoveObject(oStation.oContainerArea(enumSide.S_LEFT))

		oNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID)
		If (oNode IsNot Nothing) Then
			oFlowNode = oNode.oNode_NET
			Call Me.lContainerAreaFormat(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT))
			Call Me.lContainerAreaPosition(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT))
		Else
			sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
			Call gDebugStop((sErrorMessage))
			Exit Function
		End If
		Me.m_dictChanges.RemoveObject(oStation.oContainerArea(enumSide.S_RIGHT))

		'update OutsideCorner
		If (oFeature.IsAdvMatPlan) Then
			'LEFT CORNER
			oNode = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.sOID)
			If (oNode IsNot Nothing) Then
				oFlowNode = oNode.oNode_NET
				Call lOutsideCornerPosition(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner)
				Call lOutsideCornerFormat(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner)
			Else
				sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
				Call gDebugStop((sErrorMessage))
				Exit Function
			End If
			Me.m_dictChanges.RemoveObject(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner)


			oNode = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.sOID)
			If (oNode IsNot Nothing) Then
				oFlowNode = oNode.oNode_NET
				Call lOutsideCornerPosition(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner)
				Call lOutsideCornerFormat(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner)
			Else
				sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
				Call gDebugStop((sErrorMessage))
				Exit Function
			End If
			Me.m_dictChanges.RemoveObject(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner)

			'update DIRECTION
			' LEFT

			oFlowNode = oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.oLeftDirection
			If (oFlowNode IsNot Nothing) Then
				oNode = m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))

				If (oNode IsNot Nothing) Then
					oFlowNode = oNode.oNode_NET
					Call lDirectionPosition(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumDirection.DT_LEFT)
					Call lDirectionFormat(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumDirection.DT_LEFT)
				End If

			End If

			oFlowNode = oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.oRightDirection
			If (oFlowNode IsNot Nothing) Then
				oNode = m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
				If (oNode IsNot Nothing) Then
					oFlowNode = oNode.oNode_NET
					Call lDirectionPosition(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumDirection.DT_RIGHT)
					Call lDirectionFormat(oFlowNode, oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumDirection.DT_RIGHT)
				End If
			End If

			'RIGHT
			oFlowNode = oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.oLeftDirection
			If (oFlowNode IsNot Nothing) Then
				oNode = m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
				If (oNode IsNot Nothing) Then
					oFlowNode = oNode.oNode_NET
					Call lDirectionPosition(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumDirection.DT_LEFT)
					Call lDirectionFormat(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumDirection.DT_LEFT)
				End If
			End If
			oFlowNode = oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.oRightDirection
			If (oFlowNode IsNot Nothing) Then
				oNode = m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
				If (oNode IsNot Nothing) Then
					oFlowNode = oNode.oNode_NET
					Call lDirectionPosition(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumDirection.DT_RIGHT)
					Call lDirectionFormat(oFlowNode, oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumDirection.DT_RIGHT)
				End If
			End If
		End If


		' For workplaces, a missing node is reported but does not abort. The workplace is still
		' removed from the change list and its processes are still visited.
		For Each oWorkPlace In oStation.collWorkPlace
			oNode = Me.m_dictScreenObjects.ItemByOID(oWorkPlace.sOID)
			If (oNode IsNot Nothing) Then
				oFlowNode = oNode.oNode_NET
				Call lWorkplacePosition(oFlowNode, oWorkPlace)
				Call lWorkplaceFormat(oFlowNode, oWorkPlace, False)
			Else
				sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
				Call gDebugStop((sErrorMessage))
			End If
			Me.m_dictChanges.RemoveObject(oWorkPlace)

			'Update RelPWLists
			For Each oRelPWList In oWorkPlace.colRelRWList
				'Update Processes
				For Each oPWFow In oRelPWList.colProcessWorkplace
					' Processes are reached through each workplace's RelPW lists. A process listed
					' under several workplaces or lists is positioned and formatted once per
					' occurrence.
					oProcess = oPWFow.oProcess
					oNode = m_dictScreenObjects.ItemByOID(oProcess.sOID)
					If (oNode IsNot Nothing) Then
						oFlowNode = oNode.oNode_NET
						Call lProcessPosition(oFlowNode, oProcess)
						Call lProcessFormat(oFlowNode, oProcess)
					Else
						sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
						Call gDebugStop((sErrorMessage))
					End If
					Me.m_dictChanges.RemoveObject(oProcess)
				Next oPWFow
			Next oRelPWList
		Next

		'update Material
		For eSide = enumSide.S_LEFT To enumSide.S_RIGHT
			' The loop walks the enum range from left to right, and this check limits the work to
			' exactly those two sides, skipping any enum values that lie between them.
			If eSide = enumSide.S_LEFT Or eSide = enumSide.S_RIGHT Then
				For Each oMaterialRelation In oStation.oContainerArea(eSide).collMatRelation
					' Materials kept in a shelf have no node refreshed here, but they are still
					' removed from the change list below.
					If Not oMaterialRelation.bIsInShelf Then
						oNode = Me.m_dictScreenObjects.ItemByOID(oMaterialRelation.sOID)
						If (oNode IsNot Nothing) Then
							oFlowNode = oNode.oNode_NET
							Call lContainerPosition(oFlowNode, oMaterialRelation)
							Call lContainerFormat(oFlowNode, oMaterialRelation, True)
						Else
							sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
							Call gDebugStop((sErrorMessage))
						End If
					End If
					Me.m_dictChanges.RemoveObject(oMaterialRelation)
				Next
			End If
		Next eSide

		'update Material in OC
		If (oFeature.IsAdvMatPlan) Then
			For eSide = enumSide.S_LEFT To enumSide.S_RIGHT
				If eSide = enumSide.S_LEFT Or eSide = enumSide.S_RIGHT Then
					For Each oMaterialRelation In oStation.oContainerArea(eSide).oOutsideCorner.collMatRelation
						If Not oMaterialRelation.bIsInShelf Then
							oNode = Me.m_dictScreenObjects.ItemByOID(oMaterialRelation.sOID)
							If (oNode IsNot Nothing) Then
								oFlowNode = oNode.oNode_NET

								' Materials inside an outside corner use the corner-specific
								' positioning routine; formatting is the same as for
								' container-area materials.
								Call lContainerPositionInOC(oFlowNode, oMaterialRelation)
								Call lContainerFormat(oFlowNode, oMaterialRelation, True)

							Else
								sErrorMessage = "ScreenObject was not found on update!!!" & vbNewLine & "This should not happen!!!"
								Call gDebugStop((sErrorMessage))
							End If

						End If
						Me.m_dictChanges.RemoveObject(oMaterialRelation)
					Next
				End If
			Next eSide

		End If


' Normal completion also falls through to this label. Err.Number is 0 in that case, so nothing is
' reported.
ErrorHandler:
		If (Err.Number <> 0) Then
			Call gReportError("CV_Balancing2D.lStationPosition", Err.Number, Err.Description)
		End If
		Exit Function
	End Function
	''' <summary>
	''' Clean method for station deletion
	''' </summary>
	''' <param name="oStation">Station to be deleted</param>
	''' <returns>success</returns>
	''' <remarks>10.11.2010</remarks>
	Private Function lStationRemove(ByRef oStation As CD_Station) As Boolean
		' Deletes every node of a station and removes its screen-object entries in this order:
		' workplaces, left area with its locked areas, right area with its locked areas, the
		' station, then (with IsAdvMatPlan) outside corners and directions. The result is True
		' only if every step succeeds.
		Dim oLockedArea As CD_LockedArea
		Dim oFlowNode As Lassalle.Flow.Node
		Dim oWorkPlace As CD_Workplace

		Dim oScreenObject As CV_ScreenObject
		Dim oScreenObject2 As CV_ScreenObject
		Dim oScreenObject3 As CV_ScreenObject
		Dim oScreenObject4 As CV_ScreenObject
		Dim oScreenObject5 As CV_ScreenObject
		Dim oScreenObject6 As CV_ScreenObject
		Try

			For Each oWorkPlace In oStation.collWorkPlace

				'Remove 2D-Display of Workplace
				oScreenObject = Me.m_dictScreenObjects.ItemByOID(oWorkPlace.sOID)
				If Not (oScreenObject Is Nothing) Then
					' The node is removed from the diagram before RemoveScreenObject, because this
					' lookup needs the map entry that RemoveScreenObject deletes.
					Me.oForm.AddFlowALB.Nodes.Remove(oScreenObject.oNode_NET)
				End If
				Call Me.RemoveScreenObject(oWorkPlace)
				Me.m_dictChanges.RemoveObject(oWorkPlace)
			Next 'oWorkPlace

			' Remove Left W/O Area
			'Remove 2D-Display of Area
			oFlowNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID).oNode_NET
			Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)
			Call Me.RemoveScreenObject(oStation.oContainerArea(enumSide.S_LEFT))
			'Remove LeftLockedAreas
			For Each oLockedArea In oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas
				' lLockedAreaRemove takes down each locked area's nodes, and then its pending
				' change is discarded so that lUpdateCausedByLockedArea does not act on it later.
				Call lLockedAreaRemove(oLockedArea)
				Me.m_dictChanges.RemoveObject(oLockedArea)
			Next oLockedArea

			'Remove Right W/O Area
			'Remove 2D-Display of Area
			oFlowNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID).oNode_NET
			Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)
			Call Me.RemoveScreenObject(oStation.oContainerArea(enumSide.S_RIGHT))
			'Remove RightLockedAreas
			For Each oLockedArea In oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas
				Call lLockedAreaRemove(oLockedArea)
				Me.m_dictChanges.RemoveObject(oLockedArea)
			Next oLockedArea


			'Remove 2D-Display of Station
			oFlowNode = Me.m_dictScreenObjects.ItemByOID(oStation.sOID).oNode_NET
			' The station node is removed only after its workplaces and both areas are gone.
			Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)
			Call Me.RemoveScreenObject(oStation)
			Me.m_dictChanges.RemoveObject(oStation)

			If (oFeature.IsAdvMatPlan) Then
				' Remove 2D-Display of OutsideCorners and Directions
				oFlowNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.sOID).oNode_NET
				' Unlike workplaces and areas, outside corners and directions are not removed from
				' m_dictChanges here.
				Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)
				Call Me.RemoveScreenObject(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner)
				oFlowNode = Me.m_dictScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.sOID).oNode_NET
				Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)
				Call Me.RemoveScreenObject(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner)

				'Left OC


				oFlowNode = oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.oLeftDirection
				' Direction nodes are removed straight from the corner's stored flow node. Their
				' map entries are then dropped by key, using the OID held in the node's Tag,
				' instead of going through RemoveScreenObject.
				If Not (oFlowNode Is Nothing) Then
					Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)

					oScreenObject = Me.m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
					If Not (oScreenObject Is Nothing) Then
						Me.m_dictScreenObjects.RemoveByKey(oScreenObject.sKey)
					End If

				End If
				oFlowNode = oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.oRightDirection
				If Not (oFlowNode Is Nothing) Then
					Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)

					oScreenObject2 = Me.m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
					If Not (oScreenObject2 Is Nothing) Then
						Me.m_dictScreenObjects.RemoveByKey(oScreenObject2.sKey)
					End If

				End If
				oFlowNode = oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.oLeftDirection
				If Not (oFlowNode Is Nothing) Then
					Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)

					oScreenObject3 = Me.m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
					If Not (oScreenObject3 Is Nothing) Then
						Me.m_dictScreenObjects.RemoveByKey(oScreenObject3.sKey)
					End If

				End If

				oFlowNode = oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.oRightDirection
				If Not (oFlowNode Is Nothing) Then
					Me.oForm.AddFlowALB.Nodes.Remove(oFlowNode)

					oScreenObject4 = Me.m_dictScreenObjects.ItemByOID(CStr(oFlowNode.Tag))
					If Not (oScreenObject4 Is Nothing) Then
						Me.m_dictScreenObjects.RemoveByKey(oScreenObject4.sKey)
					End If
				End If


			End If
			'CLEAN OBJECT
			oWorkPlace = Nothing

			oScreenObject = Nothing
			oScreenObject2 = Nothing
			oScreenObject3 = Nothing
			oScreenObject4 = Nothing
			oScreenObject5 = Nothing
			oScreenObject6 = Nothing

			' This line is reached only when no step threw; any exception skips it and the default
			' False is returned.
			lStationRemove = True
		Catch ex As Exception
			Call gReportErrorEx(ex)
		End Try
	End Function
End Class
