' Applies pending model changes to the 2D balancing diagram, a Lassalle.Flow canvas whose nodes
' are tracked in m_dictScreenObjects and looked up by each data object's OID. Each lUpdateCausedBy
' routine walks the shared m_dictChanges dictionary, takes only entries of one class (outside
' corner, material relation, process, workplace or station), and dispatches on the entry's hint to
' update, create or remove nodes. Station changes cascade into workplaces, both container areas
' and, with advanced material planning, their outside corners through lUpdateContainerArea and
' lUpdateOutsideCorner. Those two helpers create any missing container nodes and reposition them,
' and they remove the matching change entries so a later container pass does not build the same
' node again. Routines that move stations or corners read the horizontal scroll and zoom first and
' reapply them afterwards.
Imports Lassalle.Flow


Partial Friend Class CV_Balancing2D
	Inherits CV_AbstractView

#Region "Variables"
#End Region

#Region "Methods"
#Region "Updates"
	''' <summary>
	''' Only update hints are applied to outside corners. Insert, delete or any other hint reaches
	''' gDebugStop and leaves its entry in m_dictChanges.
	''' </summary>
	Private Sub lUpdateCausedByOutsideCorner()
		Const sFctName As String = "CV_Balancing2D::lUpdateCausedByOutsideCorner"
		Dim oOC As CD_OutsideCorner
		Dim oElement As CV_DataObjectDict.C_Element
		Dim Zoom As Double
		Dim scrollPosition As System.Drawing.Point
		On Error GoTo ErrorHandler

		UpdateStatusbar()
		' The scroll position and zoom are read before any node is redrawn, so they can be
		' reapplied after the loop.
		scrollPosition = oForm.AddFlowALB.ScrollPosition
		Dim iScrollPos As Integer = scrollPosition.X
		Zoom = oForm.AddFlowALB.Zoom.X

		For Each oElement In m_dictChanges
			If oElement.DataObject.eClass = modMain.enumClassType.CT_OUTSIDECORNER Then
				' The outside corner is fetched again from the model by OID rather than taken from
				' the change entry. Nothing means it no longer exists, so its pending change is
				' simply dropped.
				oOC = CType(oCDAta.GetObjFromOID(oElement.DataObject.sOID), CD_OutsideCorner)
				If oOC Is Nothing Then 'deleted object
					m_dictChanges.RemoveObject(oElement.DataObject)
					Continue For
				End If
				Select Case oElement.Hint
					Case modMain.enumHint.H_UPDATE
						lUpdateOutsideCorner(oOC)
						m_dictChanges.RemoveObject(oElement.DataObject)
					Case modMain.enumHint.H_INSERT
						Dim sText As String = "This should not happen!!!"
						gDebugStop(sText)
					Case modMain.enumHint.H_DELETE
						Dim sText As String = "This should not happen!!!"
						gDebugStop(sText)
					Case Else
						Dim sText As String = "This should not happen!!!"
						gDebugStop(sText)
				End Select
			End If
		Next
		' Restores the horizontal scroll and zoom read before the loop. The second and fourth
		' arguments are passed as they stand.
		modMain.oCV_Balancing.SetScrollZoom(iScrollPos, -10000, Zoom, 0)

		Exit Sub
' Any runtime error in the routine jumps here and abandons the remaining entries. The error is
' then passed to gReportError under this routine's name.
ErrorHandler: 
		If Err.Number <> 0 Then
			Call gReportError(sFctName, Err.Number, Err.Description, False, 16, "")
		End If
	End Sub

	Private Sub lUpdateCausedByContainerBunch()
		Const sFctName As String = "CV_Balancing2D::lUpdateCausedByContainerBunch"
		Dim oContRel As CD_MaterialRelation
		Dim oElement As CV_DataObjectDict.C_Element
		Dim oSO As CV_ScreenObject
		' Stays Nothing unless advanced material planning finds a node for the left container area
		' of the first station. Every CheckForHugeContainers call in this routine receives this
		' node.
		Dim oMaxContNode_NET As Node = Nothing
		Dim oNode As Node
		Dim oNewSO As CV_ScreenObject
		On Error GoTo ErrorHandler

		UpdateStatusbar()
		If modMain.oFeature.IsAdvMatPlan Then
			Dim oSO2 As CV_ScreenObject
			If modMain.oCDAta.oLine.collStations.Count > 0 Then
				' collStations is 1-based, so Item(1) is the first station on the line.
				oSO2 = modMain.oCV_Balancing.ScreenObjects.ItemByOID(modMain.oCDAta.oLine.collStations.Item(1).oContainerArea(modMain.enumSide.S_LEFT).sOID())
				If IsSomething(oSO2) Then
					oMaxContNode_NET = modMain.oCV_Balancing.ScreenObjects.ItemByOID(modMain.oCDAta.oLine.collStations.Item(1).oContainerArea(modMain.enumSide.S_LEFT).sOID()).oNode_NET
				End If
			End If
			' Cleared before the loop, so the flag starts false for every CheckForHugeContainers
			' call in this pass.
			bDoNotShowHugeContMessage = False
		End If

		For Each oElement In m_dictChanges
			' Earlier iterations remove entries, so once the dictionary is empty the remaining
			' iterations do nothing.
			If m_dictChanges.Count = 0 Then Continue For
			If oElement.DataObject.eClass = modMain.enumClassType.CT_MATERIALRELATION Then
				oContRel = CType(oElement.DataObject, CD_MaterialRelation)
				Select Case oElement.Hint
					Case modMain.enumHint.H_UPDATE
						Dim oSO2 As CV_ScreenObject

						' An update only reformats a container that already has a node. A relation
						' without a screen object gets no node here, but its change is still
						' removed.
						oSO2 = m_dictScreenObjects.ItemByOID(oContRel.sOID())
						If Not (oSO2 Is Nothing) Then

							oNode = oSO2.oNode_NET
							lContainerFormat(oNode, oContRel, True)
							' A container is positioned in its container area only when it has an
							' area and no outside corner, and in the outside corner only in the
							' reverse case. With both or neither it is formatted but not moved.
							If Not (oContRel.oContainerArea Is Nothing) And (oContRel.oOutsideCorner Is Nothing) Then
								lContainerPosition(oNode, oContRel)
							ElseIf (oContRel.oContainerArea Is Nothing) And Not (oContRel.oOutsideCorner Is Nothing) Then
								lContainerPositionInOC(oNode, oContRel)
							End If
							CheckForHugeContainers(oMaxContNode_NET, oNode, oSO2, oContRel, False)
						End If
						m_dictChanges.RemoveObject(oContRel)
					Case modMain.enumHint.H_INSERT
						' In advanced material planning, an inserted relation that belongs to
						' neither a container area nor an outside corner is discarded without
						' creating a node.
						If modMain.oFeature.IsAdvMatPlan And Not (IsSomething(oContRel.oContainerArea)) And Not (IsSomething(oContRel.oOutsideCorner)) Then
							m_dictChanges.RemoveObject(oElement.DataObject)
							Continue For
						End If
						' The node may already exist, for example when lUpdateContainerArea or
						' lUpdateOutsideCorner created it earlier. In that case it is reused
						' instead of being duplicated.
						oNewSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
						If oNewSO Is Nothing Then
							oNode = lContainerCreate(oContRel)
							oSO = New CV_ScreenObject
							oSO.SetData_NET(oNode, -1, oContRel.sOID(), oContRel, modMain.enumView.V_ALB, modMain.enumHint.H_NOTHING)
							m_dictScreenObjects.Add(oSO)
						Else
							oNode = oNewSO.oNode_NET
						End If

						lContainerFormat(oNode, oContRel, True)
						If Not (oContRel.oContainerArea Is Nothing) And (oContRel.oOutsideCorner Is Nothing) Then
							lContainerPosition(oNode, oContRel)
						ElseIf (oContRel.oContainerArea Is Nothing) And Not (oContRel.oOutsideCorner Is Nothing) Then
							lContainerPositionInOC(oNode, oContRel)
						End If

						' The size check receives whichever screen object owns the node: the one
						' found before insertion or the one just created.
						If Not (oNewSO Is Nothing) Then
							CheckForHugeContainers(oMaxContNode_NET, oNode, oNewSO, oContRel, False)
						ElseIf Not (oSO Is Nothing) Then
							CheckForHugeContainers(oMaxContNode_NET, oNode, oSO, oContRel, False)
						End If
						m_dictChanges.RemoveObject(oElement.DataObject)
					Case modMain.enumHint.H_DELETE
						' Deleting removes the node from the AddFlow canvas and from
						' m_dictScreenObjects. The change entry is dropped even if no node was
						' found.
						oSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
						If Not (oSO Is Nothing) Then
							oForm.AddFlowALB.Nodes.Remove(oSO.oNode_NET)
							m_dictScreenObjects.RemoveByKey(oSO.sKey)
						End If
						m_dictChanges.RemoveObject(oElement.DataObject)
				End Select
			ElseIf oElement.DataObject.eClass = modMain.enumClassType.CT_MATERIALRELATION Then
				m_dictChanges.RemoveObject(oElement.DataObject)
			End If
		Next oElement
		Exit Sub
ErrorHandler: 
		If Err.Number <> 0 Then
			Call gReportError(sFctName, Err.Number, Err.Description, False, 16, "")
		End If
	End Sub

	''' <summary>
	''' Dispatches each process change to lUpdateProcess, lCreateProcess or lProcessRemove. Entries
	''' are not removed from m_dictChanges here, and entries whose data object is Nothing are
	''' skipped.
	''' </summary>
	Private Sub lUpdateCausedByProcess()
		Const sFctName As String = "CV_Balancing2D::lUpdateCausedByProcess"
		Dim oProcess As CD_Process
		Dim oElement As CV_DataObjectDict.C_Element
		On Error GoTo ErrorHandler

		UpdateStatusbar()
		For Each oElement In m_dictChanges
			If oElement.DataObject.eClass = modMain.enumClassType.CT_PROCESS Then
				oProcess = CType(oElement.DataObject, CD_Process)
				If IsSomething(oProcess) Then
					Select Case oElement.Hint
						Case modMain.enumHint.H_UPDATE
							lUpdateProcess(oProcess)
						Case modMain.enumHint.H_INSERT
							lCreateProcess(oProcess)
						Case modMain.enumHint.H_DELETE
							lProcessRemove(oProcess)
					End Select
				End If
			End If
		Next oElement
		Exit Sub
ErrorHandler: 
		If Err.Number <> 0 Then
			Call gReportError(sFctName, Err.Number, Err.Description, False, 16, "")
		End If
	End Sub

	''' <summary>
	''' Only workplace updates are applied through lUpdateWorkplace. Insert and delete hints reach
	''' gDebugStop.
	''' </summary>
	Private Sub lUpdateCausedByWorkplace()
		Const sFctName As String = "CV_Balancing2D::lUpdateCausedByWorkplace"
		Dim oWorkPlace As CD_Workplace
		Dim oStation As CD_Station
		Dim oElement As CV_DataObjectDict.C_Element
		On Error GoTo ErrorHandler

		UpdateStatusbar()
		For Each oElement In m_dictChanges
			If oElement.DataObject.eClass = modMain.enumClassType.CT_WORKPLACE Then
				oWorkPlace = CType(oElement.DataObject, CD_Workplace)
				oStation = oWorkPlace.oStation
				Select Case oElement.Hint
					Case modMain.enumHint.H_UPDATE
						lUpdateWorkplace(oWorkPlace)
					Case modMain.enumHint.H_INSERT
						Dim sText As String = ""
						gDebugStop(sText)
					Case modMain.enumHint.H_DELETE
						Dim sText As String = ""
						gDebugStop(sText)
				End Select
			End If
		Next oElement
ErrorHandler: 
		If Err.Number <> 0 Then
			Call gReportError(sFctName, Err.Number, Err.Description, False, 16, "")
		End If
	End Sub

	''' <summary>
	''' Updates redraw the station title, its workplaces, both container areas and, with advanced
	''' material planning, both outside corners. Inserts and deletes also shift the stations that
	''' follow, and lUpdateAll runs once after the loop.
	''' </summary>
	Private Sub lUpdateCausedByStation()
		Const sFctName As String = "CV_Balancing2D::lUpdateCausedByStation"
		Dim oStation As CD_Station
		Dim oWorkPlace As CD_Workplace
		Dim iStationNr As Integer
		Dim oSO As CV_ScreenObject
		Dim oElement As CV_DataObjectDict.C_Element
		Dim Zoom As Double
		Dim scrollPosition As System.Drawing.Point
		On Error GoTo ErrorHandler

		UpdateStatusbar()
		scrollPosition = oForm.AddFlowALB.ScrollPosition
		Dim iXscrollPos As Integer = scrollPosition.X
		Zoom = oForm.AddFlowALB.Zoom.X

		For Each oElement In m_dictChanges
			If oElement.DataObject.eClass = modMain.enumClassType.CT_STATION Then
				oStation = CType(oElement.DataObject, CD_Station)
				Select Case oElement.Hint
					Case modMain.enumHint.H_UPDATE
						oSO = m_dictScreenObjects.ItemByOID(oStation.sOID())
						If Not (oSO Is Nothing) Then
							lStationTitleFormat(oSO.oNode_NET, oStation)
						End If
						m_dictChanges.RemoveObject(oStation)

						For Each oWorkPlace In oStation.collWorkPlace
							' A workplace is skipped only when the PMS feature is on and the
							' workplace is locked. If either condition is false, the workplace is
							' refreshed.
							If Not (modMain.oFeature.IsPMS And oWorkPlace.IsLockedSomehow) Then
								lUpdateWorkplace(oWorkPlace)
							End If
						Next

						' Each side follows the same steps. First the area node is formatted and
						' positioned, if one exists. Then lUpdateContainerArea refreshes the
						' containers inside that area.
						oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_LEFT).sOID())
						If Not (oSO Is Nothing) Then
							lContainerAreaFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT))
							lContainerAreaPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT))
						End If
						lUpdateContainerArea(oStation.oContainerArea(modMain.enumSide.S_LEFT))

						oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_RIGHT).sOID())
						If Not (oSO Is Nothing) Then
							lContainerAreaFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT))
							lContainerAreaPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT))
						End If
						lUpdateContainerArea(oStation.oContainerArea(modMain.enumSide.S_RIGHT))

						If modMain.oFeature.IsAdvMatPlan Then
							' Reads oOutsideCorner through the side's container area, so each area
							' must have an outside corner whenever advanced material planning is
							' on.
							oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_LEFT).oOutsideCorner.sOID())
							If Not (oSO Is Nothing) Then
								lOutsideCornerFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT).oOutsideCorner)
								lOutsideCornerPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT).oOutsideCorner)
							End If
							lUpdateOutsideCorner(oStation.oContainerArea(modMain.enumSide.S_LEFT).oOutsideCorner)
						End If
						If modMain.oFeature.IsAdvMatPlan Then
							oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_RIGHT).oOutsideCorner.sOID())
							If Not (oSO Is Nothing) Then
								lOutsideCornerFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT).oOutsideCorner)
								lOutsideCornerPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT).oOutsideCorner)
							End If
							lUpdateOutsideCorner(oStation.oContainerArea(modMain.enumSide.S_RIGHT).oOutsideCorner)
						End If
					Case modMain.enumHint.H_INSERT
						' The position is calculated before lStationCreate builds the nodes. The
						' stations after the new one are shifted starting at its sequence number
						' plus one, so for a new station numbered 3, shifting begins at 4.
						oStation.CalcPosition(False, 0, False)
						lStationCreate(oStation)
						iStationNr = oStation.GetSequenceNumber()
						lMoveFollowingStations(iStationNr + 1)

						oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_LEFT).sOID())
						If Not (oSO Is Nothing) Then
							lContainerAreaFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT))
							lContainerAreaPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_LEFT))
						End If
						lUpdateContainerArea(oStation.oContainerArea(modMain.enumSide.S_LEFT))

						oSO = m_dictScreenObjects.ItemByOID(oStation.oContainerArea(modMain.enumSide.S_RIGHT).sOID())
						If Not (oSO Is Nothing) Then
							lContainerAreaFormat(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT))
							lContainerAreaPosition(oSO.oNode_NET, oStation.oContainerArea(modMain.enumSide.S_RIGHT))
						End If
						lUpdateContainerArea(oStation.oContainerArea(modMain.enumSide.S_RIGHT))
					Case modMain.enumHint.H_DELETE
						' The sequence number is read before lStationRemove runs. Shifting then
						' starts at that same number, not one past it as in the insert case.
						iStationNr = oStation.GetSequenceNumber()
						lStationRemove(oStation)
						lMoveFollowingStations(iStationNr)
				End Select
			End If
		Next
		modMain.oCV_Balancing.SetScrollZoom(iXscrollPos, -10000, Zoom, 0)

		lUpdateAll()
		Exit Sub
ErrorHandler: 
		If Err.Number <> 0 Then
			Call gReportError(sFctName, Err.Number, Err.Description, False, 16, "")
		End If
	End Sub

	''' <summary>
	''' Positions the area node first, then walks its material relations from 1 to Count. Locked
	''' relations get their locked area redrawn. Visible relations that are not in a shelf get a
	''' container node, created if needed. Relations in a shelf or not visible are left as they are.
	''' </summary>
	Private Sub lUpdateContainerArea(ByRef oContainerArea As CD_ContainerArea)
		Dim iIndex As Integer
		Dim oSOArea As CV_ScreenObject
		Dim oAreaNode As Node
		Dim oContRel As CD_MaterialRelation
		Dim oNode As Node
		Dim oSO As CV_ScreenObject
		Dim oExistingSO As CV_ScreenObject
		Dim oLockedSO As CV_ScreenObject
		Dim oChild As Node

		oSOArea = m_dictScreenObjects.ItemByOID(oContainerArea.sOID())
		If IsSomething(oSOArea) Then
			oAreaNode = oSOArea.oNode_NET
			If IsSomething(oAreaNode) Then lContainerAreaPosition(oAreaNode, oContainerArea)
		End If

		For iIndex = 1 To oContainerArea.collMatRelation.Count
			oContRel = oContainerArea.collMatRelation(iIndex)
			If IsSomething(oContRel) Then
				If oContRel.bIsLockedArea Then
					oLockedSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
					If oLockedSO Is Nothing Then
						gDebugStop("CHECK")
					End If
					If IsSomething(oLockedSO) Then
						' The locked-area redraw depends on the screen object's oNode, not
						' oNode_NET. IsNewLockedArea chooses which positioning routine is used.
						If Not (oLockedSO.oNode Is Nothing) Then
							lLockedAreaFormat(oContRel.oLockedArea)
							If modMain.oFeature.IsNewLockedArea Then
								lLockedAreaPositionNew(oContRel.oLockedArea)
							Else
								lLockedAreaPosition(oContRel.oLockedArea)
							End If
						End If
					End If
					If modMain.oFeature.IsAdvMatPlan Then
						If IsSomething(oLockedSO) Then
							' In advanced material planning, the locked node takes the area node's
							' ZOrder, but only when both nodes exist.
							If Not (oLockedSO.oNode Is Nothing) And Not (oAreaNode Is Nothing) Then oLockedSO.oNode.ZOrder = oAreaNode.ZOrder
						End If
					End If
				Else
					If Not oContRel.bIsInShelf And oContRel.bIsVisibleInContainerArea() Then
						oExistingSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
						If oExistingSO Is Nothing Then
							oSO = New CV_ScreenObject
							oNode = lContainerCreate(oContRel)
							oSO.SetData_NET(oNode, -1, oContRel.sOID(), oContRel, modMain.enumView.V_ALB, modMain.enumHint.H_NOTHING)
							m_dictScreenObjects.Add(oSO)
							' The change entry for a relation whose node was just created here is
							' removed, so lUpdateCausedByContainerBunch will not process it again.
							m_dictChanges.RemoveObject(oSO.oDataObject)
						Else
							oSO = Nothing
							oNode = oExistingSO.oNode_NET
						End If
						If Not (oNode Is Nothing) Then
							lContainerFormat(oNode, oContRel, True)
							lContainerPosition(oNode, oContRel)
							If Not (oSO Is Nothing) Then CheckForHugeContainers(oAreaNode, oNode, oSO, oContRel, False)
							If Not (oExistingSO Is Nothing) Then CheckForHugeContainers(oAreaNode, oNode, oExistingSO, oContRel, False)
						End If
						If modMain.oFeature.IsAdvMatPlan Then
							If Not (oNode Is Nothing) Then
								If IsSomething(oSOArea) Then
									' Items.Count - 1 is the highest index on the canvas, so the
									' container is drawn above the area and above everything added
									' before it.
									If Not (oSOArea.oNode_NET Is Nothing) Then oNode.ZOrder = oForm.AddFlowALB.Items.Count - 1
								End If
							End If
						End If
						If Not (oNode Is Nothing) Then
							' Children are raised to the same top index one by one, which keeps
							' them drawn above their container node.
							For Each oChild In oNode.Children
								oChild.ZOrder = oForm.AddFlowALB.Items.Count - 1
							Next
						End If
					End If
				End If
			End If
		Next iIndex
	End Sub

	''' <summary>
	''' Mirrors lUpdateContainerArea for an outside corner, with two differences. A container must
	''' also pass bContainerIsVisibleInOC. Any relation that fails the checks has its node and
	''' screen object removed, so hidden containers disappear from the corner.
	''' </summary>
	Private Sub lUpdateOutsideCorner(ByRef oOutsideCorner As CD_OutsideCorner)
		Dim oSOOC As CV_ScreenObject
		' Initialised to Nothing so that, when the corner has no screen object,
		' CheckForHugeContainers receives Nothing as the parent node.
		Dim oOCNode As Node = Nothing
		Dim oContRel As CD_MaterialRelation
		Dim oNode As Node
		Dim oSO As CV_ScreenObject
		Dim oExistingSO As CV_ScreenObject

		oSOOC = m_dictScreenObjects.ItemByOID(oOutsideCorner.sOID())
		If IsSomething(oSOOC) Then
			oOCNode = oSOOC.oNode_NET
			If IsSomething(oOCNode) Then lOutsideCornerPosition(oOCNode, oOutsideCorner)
		End If

		For Each oContRel In oOutsideCorner.collMatRelation
			If Not oContRel.bIsInShelf And (oContRel.bIsVisibleInContainerArea() And oContRel.bContainerIsVisibleInOC) Then
				oExistingSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
				If oExistingSO Is Nothing Then
					oSO = New CV_ScreenObject
					oNode = lContainerCreate(oContRel)
					oSO.SetData_NET(oNode, -1, oContRel.sOID(), oContRel, modMain.enumView.V_ALB, modMain.enumHint.H_NOTHING)
					m_dictScreenObjects.Add(oSO)
					m_dictChanges.RemoveObject(oSO.oDataObject)
				Else
					oSO = Nothing
					oNode = oExistingSO.oNode_NET
				End If
				If Not (oNode Is Nothing) Then
					lContainerFormat(oNode, oContRel, True)
					lContainerPositionInOC(oNode, oContRel)
					If Not (oSO Is Nothing) Then CheckForHugeContainers(oOCNode, oNode, oSO, oContRel, False)
					If Not (oExistingSO Is Nothing) Then CheckForHugeContainers(oOCNode, oNode, oExistingSO, oContRel, False)
				End If
			Else
				oSO = m_dictScreenObjects.ItemByOID(oContRel.sOID())
				If Not (oSO Is Nothing) Then
					oForm.AddFlowALB.Nodes.Remove(oSO.oNode_NET)
					m_dictScreenObjects.RemoveByKey(oSO.sKey)
				End If
			End If
		Next oContRel
	End Sub

	''' <summary>
	''' Sets both direction arrows to ZOrder 0, and only when both arrows exist. If either arrow is
	''' Nothing, neither one changes.
	''' </summary>
	Private Sub ShowDirectionArrowsOnTopofCntrs(ByRef oOutsideCorner As CD_OutsideCorner, ByVal bShowOnTop As Boolean)
		If Not (oOutsideCorner.oLeftDirection Is Nothing) And Not (oOutsideCorner.oRightDirection Is Nothing) Then
			oOutsideCorner.oLeftDirection.ZOrder = 0
			oOutsideCorner.oRightDirection.ZOrder = 0
		End If
	End Sub
#End Region
#End Region

End Class
