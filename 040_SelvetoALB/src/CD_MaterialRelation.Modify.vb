' Carries out the modify step of the data-object interface for a material relation, which is a
' container or a shelf placed at a station, by branching on the action kind. Each branch changes
' the model: it moves the relation between container areas, outside corners and shelves, or
' toggles its fix-position and fix-side flags. It then recalculates layouts and submits update or
' delete hints to the view controller so views redraw. RV_TRUE reports success, RV_UNDO asks the
' caller to roll back, and RV_FALSE is left for a cancelled edit, a copy and unknown actions. Most
' branches follow the same order: remove from the old holder, add to the new one, recalculate
' fixed positions, then free positions, then submit hints.
Option Explicit On

Imports Lassalle.Flow

Partial Friend Class CD_MaterialRelation
	Implements _CDDataObject

	''' <summary>
	''' The action carries eAction, which selects the branch, and oObject, the relation being
	''' changed; A_IN_NEW_SHELF and A_IN_NEW_SHELF_NEW also read a shelf from oObject2.
	''' </summary>
	Private Function CD_MaterialRelation_Modify(ByRef oAction As CD_Action) As modMain.enumReturnValue Implements _CDDataObject.Modify
		Dim oStation As CD_Station = Nothing
		Dim oContainerAreaPrevious As CD_ContainerArea
		Dim oContainerAreaNext As CD_ContainerArea
		Dim oStationPrevious As CD_Station
		Dim oStationNext As CD_Station
		Dim oMaterialRelationTmp As CD_MaterialRelation
		Dim oMaterialRelation As CD_MaterialRelation
		Dim lCounter1 As Integer
		Dim lCounter2 As Integer
		Dim bFixPosOld As Boolean
		Dim oShelf As CD_Shelf
		Dim oContainerArea As CD_ContainerArea
		Dim msgRet As MsgBoxResult
		Dim ecSide As modMain.enumSide
		Dim oNode As Node
		Dim newNodeSize As SizeF
		Dim oShelfBefore As CD_Shelf
		Dim lShelfLevelsCount As Integer
		Dim strPageCount As String
		Dim oOutside As CD_OutsideCorner
		Dim p() As Object
		'---------------------------------------------------
		' handling for the different actions
		'---------------------------------------------------
		CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_FALSE

		Select Case oAction.eAction
			Case modMain.enumAction.A_EDIT
				' GetStation fills oStation through its argument and may leave it Nothing, which
				' is why the station is checked with IsSomething before any layout work.
				Me.GetStation(oStation)
				If Me.bIsShelf Then
					' A shelf is edited through its own dialog, and no layout recalculation or
					' view hint follows in this branch.
					If ShowShelfPlanningDialog() Then
						CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
					End If
				ElseIf Me.ShowMaterialPlanningDialog(False, True) Then
					' Without a station nothing is recalculated, but a confirmed dialog still
					' yields RV_TRUE below.
					If modS_HelperFunctions.IsSomething(oStation) Then
						' The fixed-position layout is recalculated before the general layout, the
						' same order used in the other branches.
						If Me.bFixPos Then
							If modS_HelperFunctions.IsSomething(Me.oContainerArea) Then
								' The area is reached through the station, indexed by the side of
								' the relation's own area.
								oStation.oContainerArea(Me.oContainerArea.eSide).CalcFixContainerPositions(-1)
							End If
						End If

						If modS_HelperFunctions.IsSomething(Me.oContainerArea) Then
							oStation.oContainerArea(Me.oContainerArea.eSide).CalcContainerPositions(False, Nothing)
						End If

						' Under advanced material planning, an outside corner holding this
						' relation is laid out and redrawn as well.
						If modMain.oFeature.IsAdvMatPlan Then
							If Not Me.oOutsideCorner Is Nothing Then
								Me.oOutsideCorner.CalcContainerPositions(False, Nothing)
								oCViewController.Submit(Me.oOutsideCorner, modMain.enumHint.H_UPDATE)
							End If
						End If

						If modS_HelperFunctions.IsSomething(Me.oContainerArea) Then
							oCViewController.Submit(oStation.oContainerArea(Me.oContainerArea.eSide), modMain.enumHint.H_UPDATE)
						End If
					End If

					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
				End If

				' This resize runs whether or not the dialog was confirmed. It only runs when the
				' relation belongs to an outside corner and is longer than the project's default
				' station length; the selected flow node is then narrowed to that default length,
				' converted to view units by lScaleViewLength.
				If modMain.oFeature.IsAdvMatPlan Then
					If Me.GetTotalLength > modMain.oCDAta.oCSettings.oProject.DefaultStationLength Then
						If Not Me.oOutsideCorner Is Nothing Then
							oNode = modMain.oCV_Balancing.oForm.AddFlowALB.SelectedItem
							If Not oNode Is Nothing Then
								' The size is copied and only Width is replaced, so the node keeps
								' its height.
								newNodeSize = New SizeF(oNode.Size)
								newNodeSize.Width = CSng(modMain.oCV_Balancing.lScaleViewLength(modMain.oCDAta.oCSettings.oProject.DefaultStationLength, Me))
								oNode.Size = newNodeSize
							End If
						End If
					End If
				End If

			Case modMain.enumAction.ACT_COPY
				' The dialog result is ignored here and the method returns RV_FALSE.
				Me.ShowMaterialPlanningDialog(True, True)

#Region "Move To Next"
			' Moves the relation to the opposite side of the same station and pins it to that
			' side.
			Case modMain.enumAction.A_CONTAINER_SWITCH_SIDE

				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				' Setting bFixSide keeps the new side. bFixPos is cleared, and its old value
				' decides below whether the fixed layout of the side being left must be
				' recomputed.
				oMaterialRelation.bFixSide = True
				bFixPosOld = oMaterialRelation.bFixPos
				oMaterialRelation.bFixPos = False

				' The station comes from the container bunch's workplace when the relation has a
				' bunch, and from its container area otherwise.
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerBunch) Then
					oStationPrevious = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation
				Else
					oStationPrevious = oMaterialRelation.oContainerArea.oStation
				End If

				' Without a station there is nowhere to move the relation, so the action is rolled
				' back.
				If oStationPrevious Is Nothing Then
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
					Exit Function
				End If

				' The side is saved before the move so that the recalculation below still targets
				' the area the relation left.
				ecSide = oMaterialRelation.eSide
				' ---------------------------------------
				' Remove from Old Area
				' ---------------------------------------
				oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)

				' ----------------------------------------------
				' Set on new Container Area
				' ----------------------------------------------
				If ecSide = modMain.enumSide.S_LEFT Then
					' Left goes to right; every other side, including right, goes to the left
					' area. For example, eSide = S_RIGHT adds the relation to the station's left
					' area.
					oStationPrevious.oContainerArea(modMain.enumSide.S_RIGHT).AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
				Else
					oStationPrevious.oContainerArea(modMain.enumSide.S_LEFT).AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
				End If
				' S_NOTHING is passed here, whereas the other branches pass a concrete side.
				oMaterialRelation.ResetYCoordinate(modMain.enumSide.S_NOTHING)

				' For a shelf, each contained relation on levels 1 to lShelfLevelsCount takes over
				' the shelf's new area and is pinned to its side too.
				If oMaterialRelation.bIsShelf Then
					For lCounter2 = 1 To oMaterialRelation.oShelf.lShelfLevelsCount
						For Each oMaterialRelationTmp In oMaterialRelation.oShelf.collMatRelation(lCounter2)
							oMaterialRelationTmp.oContainerArea = oMaterialRelation.oContainerArea
							oMaterialRelationTmp.bFixSide = True
						Next
					Next
				End If

				' The old side's fixed layout needs recomputing only if the relation had been
				' fixed there.
				If bFixPosOld Then
					oStationPrevious.oContainerArea(ecSide).CalcFixContainerPositions(-1)
				End If

				' Recalculating the whole station lays out both sides after the move.
				oStationPrevious.CalcContainerPositions(True)

				' AcceptError is checked only after the recalculation. If it is false, RV_UNDO is
				' returned and no view hint is submitted; otherwise both sides are redrawn.
				If oMaterialRelation.AcceptError = True Then
					oCViewController.Submit(oStationPrevious.oContainerArea(modMain.enumSide.S_LEFT), modMain.enumHint.H_UPDATE)
					oCViewController.Submit(oStationPrevious.oContainerArea(modMain.enumSide.S_RIGHT), modMain.enumHint.H_UPDATE)
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
				Else
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
				End If
#End Region

			' Toggles bFixPos. Fixing a container only flags it; releasing it may move it back to
			' the station and side its workplace uses.
			Case modMain.enumAction.A_CONTAINER_SWITCH_FIXPOSFLAG
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)

				' ----------------------------------------------------
				'if Shelve son -> set all containers in shelve
				' --> fix side is an entry on the left click
				' --> if one is set so the other must be set
				' ----------------------------------------------------
				If oMaterialRelation.bIsShelf Then
					' Releasing a shelf clears the flag and relays out the container area of Me,
					' fixed positions first.
					If oMaterialRelation.bFixPos Then
						oMaterialRelation.bFixPos = False ' handled for all fathers and sons 

						Me.oContainerArea.CalcFixContainerPositions(-1)
						Me.oContainerArea.CalcContainerPositions(False, Nothing)
					Else
						' Fixing a shelf copies its side to every relation on every level so that
						' the contents stay with the shelf.
						oMaterialRelation.bFixPos = True

						'--------------------------------------------------
						' set all containers on the same side as father
						'  --
						' !!!!!! this code doesn't work if the '.bFixPos' Value is changed in a MVC Action
						'		A second time the handler is executed again with the origin values
						'		because the clients handling methods are given the actions
						'		if they are Undo/Redo actions
						'   ~~ so if you adjust some more stuff in this method you have to capture the call !!!!!!
						'---------------------------------------------------
						For lCounter1 = 1 To oMaterialRelation.oShelf.lShelfLevelsCount
							For Each oMaterialRelationTmp In oMaterialRelation.oShelf.collMatRelation(lCounter1)
								oMaterialRelationTmp.eSide = oMaterialRelation.eSide
							Next
						Next
					End If
					oCViewController.Submit(Me.oContainerArea, modMain.enumHint.H_UPDATE)
				Else
					' A relation that is neither shelf nor container changes nothing here, yet the
					' branch still returns RV_TRUE.
					If oMaterialRelation.bIsContainer Then
						' sStationOID names the station where the fixed container currently sits
						' (oStationNext). oStationPrevious is the station of the workplace that
						' owns its bunch.
						oStationNext = CType(modMain.oCDAta.GetObjFromOID(oMaterialRelation.sStationOID), CD_Station)
						oStationPrevious = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation
						ecSide = oMaterialRelation.eSide
						If oMaterialRelation.bFixPos Then
							' The current side is kept because both the source and target areas
							' below are looked up with it.
							Dim ecSideTo = oMaterialRelation.eSide
							oMaterialRelation.bFixPos = False ' handled for all fathers and sons 
							' Releasing sends the container home, so its station reference is
							' reset to the workplace's station.
							oMaterialRelation.sStationOID = oStationPrevious.sOID
							' A move is needed when the side differs from the workplace's area
							' side or the station differs, unless the side is fixed. Example: the
							' container sits on the left of another station and the workplace uses
							' the right; it leaves that station's left area and joins the
							' workplace station's right area.
							If ((oMaterialRelation.eSide <> oMaterialRelation.oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide) Or (oStationPrevious.sOID <> oStationNext.sOID)) And Not oMaterialRelation.bFixSide Then ' and not yet fixside
								oContainerAreaNext = oStationNext.oContainerArea(ecSideTo)
								oContainerAreaPrevious = oStationPrevious.oContainerArea(oMaterialRelation.oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide)
								If oMaterialRelation.bIsInShelf Then
									oMaterialRelation.oShelf.Remove(oMaterialRelation)
								End If
								' bFixPos is briefly set to True around RemoveContainer and
								' cleared again before AddMatRel, so each call sees the flag it
								' needs.
								oMaterialRelation.bFixPos = True ' just to keep track (:-)) of the state throughout all the operations
								oContainerAreaNext.RemoveContainer(oMaterialRelation.sOID, False, False)
								oMaterialRelation.bFixPos = False
								oContainerAreaPrevious.AddMatRel(oMaterialRelation, False, True, True, False, False, True, False)
								' When the relation is flagged as being in a shelf, its own view
								' gets a delete hint.
								If oMaterialRelation.bIsInShelf Then
									oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)
								End If
								oCViewController.Submit(oContainerAreaNext, modMain.enumHint.H_UPDATE)
								oCViewController.Submit(oContainerAreaPrevious, modMain.enumHint.H_UPDATE)
								' The fixed layout is rebuilt on the area the container left
								' before both stations are relaid.
								oStationNext.oContainerArea(ecSideTo).CalcFixContainerPositions(-1)

								oStationNext.CalcContainerPositions(True)
								oStationPrevious.CalcContainerPositions(True)
							Else
								' When no move is needed, the reference is shifted directly
								' between the two area collections, keyed by sOID, without the
								' RemoveContainer/AddMatRel steps.
								Dim ctArTo = oStationNext.oContainerArea(ecSideTo)
								Dim ctArFrom = oStationPrevious.oContainerArea(ecSideTo)
								oContainerAreaNext = ctArTo
								oContainerAreaPrevious = ctArFrom
								oContainerAreaNext.collMatRelation.Remove(oMaterialRelation.sOID)
								oContainerAreaPrevious.collMatRelation.AddReference(oMaterialRelation, False, False)
								oCViewController.Submit(oContainerAreaNext, modMain.enumHint.H_UPDATE)
								oCViewController.Submit(oContainerAreaPrevious, modMain.enumHint.H_UPDATE)
								oStationNext.oContainerArea(ecSideTo).CalcFixContainerPositions(-1)

								oStationNext.CalcContainerPositions(True)
								oStationPrevious.CalcContainerPositions(True)
							End If
							' The Y position is reset after either path so that the layout can
							' place the container again.
							oMaterialRelation.ResetYCoordinate(modMain.enumSide.S_NOTHING)
						Else
							' Fixing only sets the flag and redraws the relation's own area, or
							' the workplace station's area on its side when it has none.
							oMaterialRelation.bFixPos = True
							If modS_HelperFunctions.IsSomething(m_oContainerArea) Then
								oCViewController.Submit(m_oContainerArea, modMain.enumHint.H_UPDATE)
							Else
								oCViewController.Submit(oStationPrevious.oContainerArea(oMaterialRelation.eSide), modMain.enumHint.H_UPDATE)
							End If
						End If
					End If
				End If
				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

			' Toggles bFixSide. This mirrors the fix-position branch, but the target side is taken
			' from the workplace rather than kept.
			Case modMain.enumAction.A_CONTAINER_SWITCH_FIXSIDEFLAG
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				' ----------------------------------------------------
				'if Shelve son -> set all containers in shelve
				' --> fix side is an entry on the left click
				' --> if one is set so the other must be set
				' ----------------------------------------------------
				If oMaterialRelation.bIsShelf Then
					' Releasing a shelf clears only its own flag. Fixing it also sets bFixSide on
					' every contained relation.
					If oMaterialRelation.bFixSide Then
						oMaterialRelation.bFixSide = False ' handled for all fathers and sons
					Else
						oMaterialRelation.bFixSide = True

						'--------------------------------------------------
						' set all containers on the same side as father
						'  --
						' !!!!!! this code doesn't work if the '.bFixPos' Value is changed in a MVC Action
						'		A second time the handler is executed again with the origin values
						'		because the clients handling methods are given the actions
						'		if they are Undo/Redo actions
						'   ~~ so if you adjust some more stuff in this method you have to capture the call !!!!!!
						'---------------------------------------------------
						For lCounter1 = 1 To oMaterialRelation.oShelf.lShelfLevelsCount
							For Each oMaterialRelationTmp In oMaterialRelation.oShelf.collMatRelation(lCounter1)
								oMaterialRelationTmp.bFixSide = True
							Next
						Next
					End If
					oCViewController.Submit(Me.oContainerArea, modMain.enumHint.H_UPDATE)
				Else
					If oMaterialRelation.bIsContainer Then
						oStationPrevious = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation
						oStationNext = CType(modMain.oCDAta.GetObjFromOID(oMaterialRelation.sStationOID), CD_Station)

						ecSide = oMaterialRelation.eSide
						' The lookups are in the reverse order to the fix-position branch, but the
						' roles are the same: oStationPrevious is the workplace's station and
						' oStationNext is the station where the container currently sits.
						If oMaterialRelation.bFixSide Then
							oMaterialRelation.bFixSide = False ' handled for all fathers and sons
							If Not oMaterialRelation.bFixPos Then
								' On release the container returns to the side the workplace uses,
								' and its Y coordinate is reset for that side.
								Dim ecSideTo As modMain.enumSide = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide
								oMaterialRelation.ResetYCoordinate(ecSideTo)
								oMaterialRelation.ResetYCoordinate(ecSideTo)
								' Example: the container sits on the right of station B and the
								' workplace is at station A on the left. It is removed from B's
								' right area, added to A's left area, and eSide becomes left.
								If (oStationNext.sOID <> oStationPrevious.sOID) Or (ecSide <> ecSideTo) Then ' and not yet fixside
									oContainerAreaNext = oStationNext.oContainerArea(ecSide)
									oContainerAreaPrevious = oStationPrevious.oContainerArea(ecSideTo)
									If oMaterialRelation.bIsInShelf Then
										oMaterialRelation.oShelf.Remove(oMaterialRelation)
									End If
									oContainerAreaNext.RemoveContainer(oMaterialRelation.sOID, False, False)
									oContainerAreaPrevious.AddMatRel(oMaterialRelation, False, True, True, False, False, True, False)
									If oMaterialRelation.bIsInShelf Then
										oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)
									End If
									' eSide is updated only after AddMatRel has run with the old
									' value.
									oMaterialRelation.eSide = ecSideTo
									oCViewController.Submit(oStationNext.oContainerArea(ecSide), modMain.enumHint.H_UPDATE)
									oCViewController.Submit(oStationPrevious.oContainerArea(ecSideTo), modMain.enumHint.H_UPDATE)
									' Both affected areas get their fixed layouts rebuilt before
									' both stations are relaid.
									oContainerAreaNext.CalcFixContainerPositions(-1)
									oContainerAreaPrevious.CalcFixContainerPositions(-1)
									oStationNext.CalcContainerPositions(True)
									oStationPrevious.CalcContainerPositions(True)
								Else
									' With the same station and side there is nothing to move;
									' only the layout is refreshed.
									oCViewController.Submit(oStationNext.oContainerArea(ecSide), modMain.enumHint.H_UPDATE)
									oCViewController.Submit(oStationPrevious.oContainerArea(ecSideTo), modMain.enumHint.H_UPDATE)
									oStationNext.oContainerArea(ecSide).CalcFixContainerPositions(-1)
									oStationNext.oContainerArea(ecSideTo).CalcFixContainerPositions(-1)
									oStationNext.CalcContainerPositions(True)
								End If
							Else
								oCViewController.Submit(oStationNext.oContainerArea(oMaterialRelation.eSide), modMain.enumHint.H_UPDATE)
							End If
						Else
							' Fixing the side redraws only when the position is not fixed as well.
							oMaterialRelation.bFixSide = True
							If Not oMaterialRelation.bFixPos Then
								If modS_HelperFunctions.IsSomething(m_oContainerArea) Then
									oCViewController.Submit(m_oContainerArea, modMain.enumHint.H_UPDATE)
								Else
									oCViewController.Submit(oStationPrevious.oContainerArea(oMaterialRelation.eSide), modMain.enumHint.H_UPDATE)
								End If
							End If
						End If
					End If
				End If

				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

#Region "Remove from shelf"
			' Takes the container out of its shelf level and places it loose in its area at X = 0,
			' Z = 0 and no rotation, fixed in position and marked as manually removed.
			Case modMain.enumAction.A_CONTAINER_REMOVE_FROM_SHELF

				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)

				' The shelf is saved first, because the checks below still need it after the
				' container has left.
				oShelf = oMaterialRelation.oShelf
				' The level collection is keyed by sOID and indexed by the container's own
				' lShelfLevel, so that level must still be set at this point.
				oMaterialRelation.oShelf.collMatRelation(oMaterialRelation.lShelfLevel).Remove(oMaterialRelation.sOID)
				oMaterialRelation.bIsInShelf = False
				oMaterialRelation.lShelfLevel = 0
				oMaterialRelation.bFixPos = True
				oMaterialRelation.pGeometry.X = 0
				oMaterialRelation.ResetYCoordinate(oMaterialRelation.eSide)
				oMaterialRelation.pGeometry.Z = 0
				oMaterialRelation.pGeometry.dRotationX = 0
				oMaterialRelation.pGeometry.dRotationY = 0
				oMaterialRelation.bManuallyRemovedFromShelf = True

				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					oMaterialRelation.oContainerArea.CalcFixContainerPositions(-1)
					oMaterialRelation.oContainerArea.CalcContainerPositions(False, Nothing)
					oCViewController.Submit(oMaterialRelation.oContainerArea, modMain.enumHint.H_UPDATE)
				End If

				' Success is set before the cleanup below, and the cleanup does not change it.
				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
				' IsEmpty is used as a count of held relations, so 0 means the shelf is now empty.
				' With automatic shelf handling, the empty shelf's father relation is removed from
				' its area and from view, and the shelf is dropped from collShelves.
				If oShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling = True Then
					If modS_HelperFunctions.IsSomething(oShelf.oFatherMatRel) Then
						oShelf.oFatherMatRel.oContainerArea.RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
						oCViewController.Submit(oShelf.oFatherMatRel, modMain.enumHint.H_DELETE)
						modMain.oCDAta.collShelves.Remove(oShelf.sOID)
					End If
				End If
				oShelf = Nothing

#End Region

#Region "Remove from Corner"
			' Variant for shelves in outside corners: the container leaves the shelf and is handed
			' from its area to that area's outside corner.
			Case modMain.enumAction.A_CONTAINER_REMOVE_FROM_SHELF_NEW

				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				oShelf = oMaterialRelation.oShelf

				oMaterialRelation.oShelf.collMatRelation(oMaterialRelation.lShelfLevel).Remove(oMaterialRelation.sOID)
				oMaterialRelation.bIsInShelf = False
				oMaterialRelation.lShelfLevel = 0
				oMaterialRelation.bManuallyRemovedFromShelf = True
				' strWasInShelf records the father's OID only when the father belongs to an
				' outside corner.
				If Not oShelf.oFatherMatRel.oOutsideCorner Is Nothing Then oMaterialRelation.strWasInShelf = oShelf.oFatherMatRel.sOID
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					' The corner is read from the area before the area reference is cleared;
					' reversing these lines would lose the corner.
					oMaterialRelation.oOutsideCorner = oMaterialRelation.oContainerArea.oOutsideCorner
					oMaterialRelation.oContainerArea = Nothing
				End If
				If oShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling = True Then
					If modS_HelperFunctions.IsSomething(oShelf.oFatherMatRel) Then
						' The father may sit either in a container area or directly in an outside
						' corner, so removal tries both.
						If modS_HelperFunctions.IsSomething(oShelf.oFatherMatRel.oContainerArea) Then
							oShelf.oFatherMatRel.oContainerArea.RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
						ElseIf modS_HelperFunctions.IsSomething(oShelf.oFatherMatRel.oOutsideCorner) Then
							oShelf.oFatherMatRel.oOutsideCorner.RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
						End If
						oCViewController.Submit(oShelf.oFatherMatRel, modMain.enumHint.H_DELETE)
						modMain.oCDAta.collShelves.Remove(oShelf.sOID)
					End If
				End If

				If modS_HelperFunctions.IsSomething(oMaterialRelation.oOutsideCorner) Then
					oMaterialRelation.oOutsideCorner.CalcContainerPositions(False, Nothing)
				End If

				' The father is refreshed even when the shelf was kept, because its contents
				' changed.
				If modS_HelperFunctions.IsSomething(oShelf.oFatherMatRel) Then
					oCViewController.Submit(oShelf.oFatherMatRel, modMain.enumHint.H_UPDATE)
				End If
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oOutsideCorner) Then
					oCViewController.Submit(oMaterialRelation.oOutsideCorner, modMain.enumHint.H_UPDATE)
				End If

				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

				oShelf = Nothing

#End Region

#Region "Remove Shelve from co"
			' Dissolves a shelf held in a container area. Every contained relation is released,
			' then the shelf's own relation is removed.
			Case modMain.enumAction.A_SHELF_REMOVE

				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				' ----------------------------------------------
				' save Shelve and Container Area
				' ----------------------------------------------
				oContainerArea = oMaterialRelation.oContainerArea
				' Rearrange runs first, then levels are drained from the top down.
				oMaterialRelation.oShelf.Rearrange()

				For lShelfLevelsCount = oMaterialRelation.oShelf.lNumberOfLevels To 1 Step -1
					' Each pass takes item 1 until the level is empty. This needs
					' lModify_RemoveFromShelf to take the item out of the level collection, or the
					' loop cannot end.
					Do While oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count > 0
						oMaterialRelationTmp = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount)(1)
						lModify_RemoveFromShelf(oMaterialRelationTmp)
						oMaterialRelationTmp.lShelfLevel = 0
					Loop
				Next

				'----------------------------------------------
				' delete placed co remained in shelve from Container Area
				'----------------------------------------------
				oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)

				'----------------------------------------------
				' delete the shelve from collection
				'----------------------------------------------
				modMain.oCDAta.collShelves.Remove(Me.oShelf.sOID)

				'----------------------------------------------
				' calculate COArea positions
				'----------------------------------------------
				If modS_HelperFunctions.IsSomething(oContainerArea) Then
					' The area saved before the loop is relaid after the shelf's own relation has
					' gone.
					oContainerArea.CalcFixContainerPositions(-1)
					oContainerArea.CalcContainerPositions(False, Nothing)
				End If

				oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)

				If modS_HelperFunctions.IsSomething(oContainerArea) Then
					oCViewController.Submit(oContainerArea, modMain.enumHint.H_UPDATE)
				End If
				oContainerArea = Nothing

				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

#End Region

#Region "Remove Shelve from oc"
			' Dissolves a shelf held in an outside corner; released contents end up attached to
			' that corner instead of an area.
			Case modMain.enumAction.A_SHELF_REMOVE_NEW

				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				Dim oldOutsidecorner As CD_OutsideCorner

				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					' The corner is captured first, because the shelf's area or corner references
					' are cleared further down.
					oldOutsidecorner = oMaterialRelation.oContainerArea.oOutsideCorner
				Else
					oldOutsidecorner = oMaterialRelation.oOutsideCorner
				End If

				oMaterialRelation.oShelf.Rearrange()
				' remove the outertshelf
				For lShelfLevelsCount = oMaterialRelation.oShelf.lNumberOfLevels To 1 Step -1
					Do While oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count > 0
						oMaterialRelationTmp = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount)(1)
						' Each released relation remembers the shelf's OID when the shelf belongs
						' to an outside corner.
						If Not oMaterialRelation.oOutsideCorner Is Nothing Then oMaterialRelationTmp.strWasInShelf = oMaterialRelation.sOID
						lModify_RemoveFromShelf(oMaterialRelationTmp)
						oMaterialRelationTmp.lShelfLevel = 0
						' Any released relation that landed in an area is moved over to the old
						' outside corner.
						If modS_HelperFunctions.IsSomething(oMaterialRelationTmp.oContainerArea) Then
							oMaterialRelationTmp.oOutsideCorner = oldOutsidecorner
							oMaterialRelationTmp.oContainerArea = Nothing
						End If
					Loop

				Next

				'----------------------------------------------
				' delete placed co remained in shelve from Container Area or the OC
				'----------------------------------------------
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					' The shelf relation is removed from whichever holder it has, and that
					' reference is cleared.
					oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)
					oMaterialRelation.oContainerArea = Nothing
				ElseIf modS_HelperFunctions.IsSomething(oMaterialRelation.oOutsideCorner) Then
					oMaterialRelation.oOutsideCorner.RemoveContainer(oMaterialRelation.sOID, False, False)
					oMaterialRelation.oOutsideCorner = Nothing
				End If
				'----------------------------------------------
				' delete the shelve from collection
				'----------------------------------------------
				oContainerArea = Nothing
				' The shelf is looked up by the sOID of Me.oShelf when it is dropped from
				' collShelves.
				modMain.oCDAta.collShelves.Remove(Me.oShelf.sOID)

				'----------------------------------------------
				' calculate OC positions
				'----------------------------------------------
				oldOutsidecorner.CalcContainerPositions(False, Nothing)

				' The shelf relation's view is deleted, then the corner is redrawn after its
				' layout was recalculated.
				oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)

				oCViewController.Submit(oldOutsidecorner, modMain.enumHint.H_UPDATE)

				'----------------------------------------------
				' update
				'----------------------------------------------
				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

#End Region

#Region "Change Shelve dialog"
			' Replaces a shelf in a container area with one chosen in dlgChangeShelf. If no shelf
			' is selected, the dialog was cancelled and RV_UNDO is returned.
			Case modMain.enumAction.A_SHELF_REPLACE
				' all meters are in twwips
				' ---------------------------------------------------
				dlgChangeShelf.InitDialog(False, Nothing, oAction.oObject)
				modS_HelperFunctions.gShowDialog(dlgChangeShelf)

				If dlgChangeShelf.oSelectedShelf Is Nothing Then
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
					Exit Function
				End If

				oShelfBefore = dlgChangeShelf.oSelectedShelf

				dlgChangeShelf.Close()
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				' AddShelf returns the shelf instance to fill, which replaces the dialog's
				' selection.
				oShelfBefore = oMaterialRelation.oContainerArea.AddShelf(oShelfBefore)
				' The outer loop repeats while the old shelf still holds relations. Each relation
				' is taken off its level before it is offered to the new shelf.
				Do While oMaterialRelation.oShelf.IsEmpty > 0
					For lShelfLevelsCount = oMaterialRelation.oShelf.lShelfLevelsCount To 1 Step -1
						lCounter2 = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count
						Do While oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count > 0
							oMaterialRelationTmp = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount)(1)
							oMaterialRelation.oShelf.collMatRelation(oMaterialRelationTmp.lShelfLevel).Remove(oMaterialRelationTmp.sOID)

							' When a container does not fit, the user decides. No aborts the whole
							' action with RV_UNDO even if some containers were already moved; Yes
							' leaves that container loose in the area.
							If oMaterialRelationTmp.bPutIntoReplacedShelf(oShelfBefore, False) <> modMain.enumShelfReturnValue.SRV_OK Then
								strPageCount = modS_Language.TT("The container %1 does not fit into new shelf.") & vbCrLf & modS_Language.TT("Do you want to change the shelf anyway?")
								' p holds the single value that gFPrint substitutes for %1 in the
								' message held in strPageCount.
								p = New Object(0) {}
								p(0) = oMaterialRelationTmp.GetID
								msgRet = MsgBox(modS_HelperFunctions.gFPrint(strPageCount, p), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, modS_Language.TT("New shelf is too small"))
								If msgRet = vbNo Then
									CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
									Exit Function
								Else
									' The container that does not fit leaves the shelf and is placed
									' loose in the area.
									oMaterialRelationTmp.oShelf = Nothing
									oMaterialRelation.oContainerArea.AddMatRel(oMaterialRelationTmp, False, False, True, False, False, False, True)
								End If
							End If
						Loop
					Next
				Loop

				' The area is redrawn and the old shelf's view deleted before the old shelf is
				' removed from the model.
				oCViewController.Submit(oMaterialRelation.oContainerArea, modMain.enumHint.H_UPDATE)
				oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)

				'----------------------------------------------
				' delete the shelve from eventually the container area where
				' the shelve is (at this point the shelf is still there maybe in the wrong area)
				' and from the collection
				'----------------------------------------------
				oContainerArea = oMaterialRelation.oContainerArea
				oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)
				modMain.oCDAta.collShelves.Remove(Me.oShelf.sOID)

				'----------------------------------------------
				' calculate ContainerArea positions
				'----------------------------------------------
				If modS_HelperFunctions.IsSomething(oContainerArea) Then
					oContainerArea.CalcFixContainerPositions(-1)
					oContainerArea.CalcContainerPositions(False, Nothing)
				End If

				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

#End Region

#Region "Change Shelve dialog Out co"
			' Outside-corner variant of the shelf replacement. The corner comes from the
			' relation's area when it has one, otherwise from its own corner reference.
			Case modMain.enumAction.A_SHELF_REPLACE_NEW
				dlgChangeShelf.InitDialog(False, Nothing, oAction.oObject)
				modS_HelperFunctions.gShowDialog(dlgChangeShelf)

				If dlgChangeShelf.oSelectedShelf Is Nothing Then
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
					Exit Function
				End If

				oShelfBefore = dlgChangeShelf.oSelectedShelf
				dlgChangeShelf.Close()
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					oOutside = oMaterialRelation.oContainerArea.oOutsideCorner
				ElseIf modS_HelperFunctions.IsSomething(oMaterialRelation.oOutsideCorner) Then
					oOutside = oMaterialRelation.oOutsideCorner
				End If

				' The new shelf is added to the corner, and AddShelf's return value is the
				' instance to fill.
				oShelfBefore = oOutside.AddShelf(oShelfBefore)
				Do While oMaterialRelation.oShelf.IsEmpty > 0
					For lShelfLevelsCount = oMaterialRelation.oShelf.lShelfLevelsCount To 1 Step -1
						lCounter2 = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count
						Do While oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount).Count > 0
							oMaterialRelationTmp = oMaterialRelation.oShelf.collMatRelation(lShelfLevelsCount)(1)
							oMaterialRelation.oShelf.collMatRelation(oMaterialRelationTmp.lShelfLevel).Remove(oMaterialRelationTmp.sOID)

							If oMaterialRelationTmp.bPutIntoReplacedShelf(oShelfBefore, False) <> modMain.enumShelfReturnValue.SRV_OK Then
								strPageCount = modS_Language.TT("The container %1 does not fit into new shelf.") & vbCrLf & modS_Language.TT("Do you want to change the shelf anyway?")
								p = New Object(0) {}
								p(0) = oMaterialRelationTmp.GetID
								msgRet = MsgBox(modS_HelperFunctions.gFPrint(strPageCount, p), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, modS_Language.TT("New shelf is too small"))
								If msgRet = vbNo Then
									CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
									Exit Function
								Else
									' Here a container that does not fit is fully detached from
									' shelf and area before it joins the corner loose.
									oMaterialRelationTmp.oShelf = Nothing
									oMaterialRelationTmp.oContainerArea = Nothing
									oMaterialRelationTmp.bIsInShelf = False
									oOutside.AddMatRel(oMaterialRelationTmp, False, False, True, False, False, False, True)
								End If
							End If
						Loop
					Next
				Loop
				' The old shelf relation is removed from whichever holder it has, area first.
				If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
					oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)
				ElseIf modS_HelperFunctions.IsSomething(oMaterialRelation.oOutsideCorner) Then
					oMaterialRelation.oOutsideCorner.RemoveContainer(oMaterialRelation.sOID, False, False)
				End If

				modMain.oCDAta.collShelves.Remove(Me.oShelf.sOID)

				' The corner is relaid and redrawn, then the old shelf's view is deleted.
				oOutside.CalcContainerPositions(False, Nothing)
				oCViewController.Submit(oOutside, modMain.enumHint.H_UPDATE)
				oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)
				CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE

#End Region

#Region "Add Shelve"
			' Puts the container into a new shelf given in oObject2. The shelf is added to the
			' area first, then filled.
			Case modMain.enumAction.A_IN_NEW_SHELF
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				oShelf = CType(oAction.oObject2, CD_Shelf)

				oShelf = oMaterialRelation.oContainerArea.AddShelf(oShelf)

				' If the container does not fit, the user is told and RV_UNDO is returned,
				' although the shelf was already added to the area at this point.
				If oMaterialRelation.bPutIntoShelf(oShelf, False) <> modMain.enumShelfReturnValue.SRV_OK Then
					msgRet = MsgBox(modS_Language.TT("The container does not fit in the new shelf"), , Nothing)
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
				Else
					oCViewController.Submit(oMaterialRelation.oContainerArea, modMain.enumHint.H_UPDATE)
					' Once inside the shelf the container's own view gets a delete hint, and the
					' area is redrawn and relaid.
					oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)

					If modS_HelperFunctions.IsSomething(oMaterialRelation.oContainerArea) Then
						oMaterialRelation.oContainerArea.CalcContainerPositions(False, Nothing)
					End If

					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
				End If


#End Region

#Region ""
			' Outside-corner variant: the shelf is added to the corner reached through the
			' container's area, or directly to its own corner.
			Case modMain.enumAction.A_IN_NEW_SHELF_NEW
				strPageCount = Nothing
				oMaterialRelation = CType(oAction.oObject, CD_MaterialRelation)
				oShelf = CType(oAction.oObject2, CD_Shelf)

				If Not oMaterialRelation.oContainerArea Is Nothing Then
					' A container in an area uses that area's outside corner as the shelf's
					' holder.
					oShelf = oMaterialRelation.oContainerArea.oOutsideCorner.AddShelf(oShelf)
				ElseIf Not oMaterialRelation.oOutsideCorner Is Nothing Then
					strPageCount = oMaterialRelation.oOutsideCorner.GetPageCount(oMaterialRelation)

					oShelf = oMaterialRelation.oOutsideCorner.AddShelf(oShelf)
				End If

				If oMaterialRelation.bPutIntoShelf(oShelf, False) <> modMain.enumShelfReturnValue.SRV_OK Then
					msgRet = MsgBox(modS_Language.TT("The container does not fit in the new shelf"), , Nothing)
					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_UNDO
				Else
					' On success only the container's view is deleted, and the corner, if it is
					' the holder, is relaid and redrawn.
					oCViewController.Submit(oMaterialRelation, modMain.enumHint.H_DELETE)

					If Not oMaterialRelation.oOutsideCorner Is Nothing Then
						oMaterialRelation.oOutsideCorner.CalcContainerPositions(False, Nothing)
						oCViewController.Submit(oMaterialRelation.oOutsideCorner, modMain.enumHint.H_UPDATE)
					End If

					CD_MaterialRelation_Modify = modMain.enumReturnValue.RV_TRUE
				End If

#End Region


			' An unhandled action shows a message and leaves the result at RV_FALSE.
			Case Else
				MsgBox("Wrong Case in CD_MaterialRelation::CDDataObject_Modify")
		End Select


	End Function
End Class
