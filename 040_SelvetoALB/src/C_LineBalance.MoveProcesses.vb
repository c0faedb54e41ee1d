Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class C_LineBalance
	Implements _CDDataObject
	''' <summary>
	''' Moves colProcess to oNewWorkplace, optionally with identical and alternative processes.
	''' Returns RV_TRUE_NO_DATA_CHANGE for an empty collection, and RV_UNDO when a container update
	''' fails, a simulation fails or the planner declines a reported violation. Otherwise it returns
	''' RV_TRUE.
	''' </summary>
	Private Function lMoveProcesses(ByRef colProcess As CD_ProcessColl, ByRef oReplacedProcess As CD_Process, ByRef oNewWorkplace As CD_Workplace) As enumReturnValue
		Const sFUNCNAME As String = "C_LineBalance::lMoveProcesses"
		Dim bInsertAsFirst As Boolean
		Dim k As Integer
		Dim bFixLayoutMessageAlreadyShown As Boolean
		Dim oMoveProcess As C_MoveProcess
		Dim bInsertAsLast As Boolean
		Dim oNewWPInChangeProcess As CD_Workplace
		Dim oWPBeforeMove As CD_Workplace
		Dim sMessage As String
		Dim ENDROUTE As Boolean
		Dim oMoveProcess2 As C_MoveProcess
		Dim oMoveProcessFromAltProc As C_MoveProcess
		Dim oMatRel As CD_MaterialRelation
		Dim oContainerArea As CD_ContainerArea
		Dim oContainerArea1 As CD_ContainerArea
		Dim oOutsideCorner As CD_OutsideCorner
		Dim oContArea As CD_ContainerArea
		Dim oRource As CD_ContainerArea
		Dim lMarkerExt As Long
		Dim oProcess As CD_Process
		Dim oStation As CD_Station
		Dim oActWP As CD_Workplace
		Dim lmovecounter As Integer
		Dim lCheckCounter As Integer

		oCCallStack.Add(sFUNCNAME)

		Dim cProcOrder As New CD_ProcessColl
		Dim colLayerLevel As New Collection
		Dim lRepForInsertFirst As Integer

		If colProcess.Count = 0 Then
			lMoveProcesses = enumReturnValue.RV_TRUE_NO_DATA_CHANGE
			Call oCCallStack.RemoveLast()
		Else
			' Cleared at the start; the sequence check later reads and empties it.
			oCViewController.collMovedProcesses.RemoveAll()

			'UPGRADE_WARNING: Couldn't resolve default property of object oNewWPInChangeProcess. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			oNewWPInChangeProcess = oNewWorkplace
			If oNewWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
				' While the target workplace is locked, step back through previous workplaces, or
				' the drift predecessor where there is none, until one with SS_MULTICYCLE status
				' is reached. Container updates use that workplace, while the process itself still
				' goes to oNewWorkplace.
				Do While Not oNewWPInChangeProcess.LockStatus = enumLockStatus.SS_MULTICYCLE
					If oNewWPInChangeProcess.GetPreviousWorkplace Is Nothing Then
						oNewWPInChangeProcess = oNewWPInChangeProcess.GetPreviousWorkplaceforDrift
					Else
						oNewWPInChangeProcess = oNewWPInChangeProcess.GetPreviousWorkplace
					End If
				Loop
			End If

			Dim oStationColl As New CD_StationColl
			Dim bMoveSameStation As Boolean = False

			Dim bOrderPropertyChanged As Boolean

			Dim oError As New C_Error

			Dim oMoveProcessColl2 As New C_MoveProcessColl
			Dim oMoveProcessColl4 As C_MoveProcessColl
			Dim bAskMoveSameProcesses As Boolean

			bAskMoveSameProcesses = True

			lMoveProcesses = enumReturnValue.RV_TRUE


			' 1.Step: Sort the Moving Processes and check the Process Subtype.
			For k = 1 To colProcess.Count
				oMoveProcess = Nothing

				oProcess = colProcess.Item(k)

				' to get reason for unbalanced
				colLayerLevel.Add(oProcess.IsBalanced, oProcess.sOID)

				If oProcess.collAssemblyProcessRelations.Count > 0 Then
					For lLayerID As Integer = 1 To oProcess.collAssemblyProcessRelations.Count
						Dim oAssemblyProcess As CDR_Process = oProcess.collAssemblyProcessRelations.Item(lLayerID)
						' Start times are captured before any process is moved, so they reflect
						' the schedule before the move.
						oAssemblyProcess.oIn.dStartTimeBeforeProcessMove = oAssemblyProcess.oIn.GetStartTime(True)
						oAssemblyProcess.oOut.dStartTimeBeforeProcessMove = oAssemblyProcess.oOut.GetStartTime(True)
					Next lLayerID
				End If

				'Determine the position in which the process is inserted into the new workplace and
				'the replaced process in the new workplace.
				Dim oReplacedProcOfProc As CD_Process = oReplacedProcess
				DetermineInsertPosition(oProcess, oReplacedProcOfProc, oNewWorkplace, bInsertAsFirst, bInsertAsLast)

				'If process will be inserted at the beginning AND there is no replaced process
				If (oReplacedProcOfProc Is Nothing) And (Not oNewWorkplace Is Nothing) Then
					' Each process starts from the caller's replaced process, so the first process
					' of its own variant found here is used for this process only.
					If bInsertAsFirst Then
						If oNewWorkplace.colRelRWList.Item(oProcess.oProductVariant.sOID).colProcessWorkplace.Count > 0 Then
							oReplacedProcOfProc = oNewWorkplace.colRelRWList.Item(oProcess.oProductVariant.sOID).colProcessWorkplace.Item(1).oProcess
						End If
					End If
				End If

				'UPGRADE_NOTE: Object oMoveProcess may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				oMoveProcess = New C_MoveProcess
				Call oMoveProcess.SetData(oProcess, oReplacedProcOfProc, oNewWorkplace, bInsertAsFirst, bInsertAsLast)
				Call oMoveProcessColl2.AddReference(oMoveProcess, Nothing, Nothing)
			Next k

			'If the first process is added at the beginning then oMoveProcessColl2 sorted 'ASC' else 'DSC'
			If oMoveProcessColl2.Item(1).bInsertAsFirst Then
				' The first entry's bInsertAsFirst decides the order for the whole list. The same
				' flag later decides whether identical and alternative processes are linked before
				' or after their source entry.
				bOrderPropertyChanged = False
			Else
				bOrderPropertyChanged = True
			End If

			'Sorts the oMoveProcessColl2 ASC or DSC
			Call oMoveProcessColl2.Sort(bOrderPropertyChanged)

			' Add the concurrent processes in the moving process collection
			For Each oMoveProcess2 In oMoveProcessColl2
				'UPGRADE_WARNING: Couldn't resolve default property of object oProcess. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				oProcess = oMoveProcess2.oProcess
				' Captured before this process is simulated, so it still holds the pre-move start
				' time.
				oProcess.dStartTimeBeforeProcessMove = oProcess.GetStartTime(True)
				''''''''''''''''''''''''''''''''''''''''''
				'' Add concurrent processes ''
				''''''''''''''''''''''''''''''''''''''''''

				For Each oConProcess As CD_Process In oProcess.GetSameProcsInVariants(Nothing)
					' Skip identical processes that are already selected or already queued, so
					' none is added twice.
					If (Not colProcess.IsItem(oConProcess.sOID)) AndAlso (Not oMoveProcessColl2.IsItem(oConProcess)) Then
						If oGlobalSettings.bMoveIdenticalProcess Then
							' The dialog is asked with True only on its first call, so the planner
							' answers at most once per call. k is reused here as a dialog result.
							k = AskForMoveSameProcesses(oProcess, bAskMoveSameProcesses)
							bAskMoveSameProcesses = False
						Else
							k = MsgBoxResult.Yes
						End If

						If k = MsgBoxResult.Yes Then

							Dim oReplacedProcOfSameProc As CD_Process
							Dim oConMoveProcess As C_MoveProcess

							oReplacedProcOfSameProc = lMoveProcessesGetReplacedProcess(oConProcess, oMoveProcess2.oReplacedProcess, oProcess, oNewWorkplace, bInsertAsFirst)

							' With no replaced process and no front insertion, the identical
							' process is appended at the end. bInsertAsLast stays True for later
							' entries.
							If (oReplacedProcOfSameProc Is Nothing) And (Not bInsertAsFirst) Then
								bInsertAsLast = True
							End If

							'UPGRADE_NOTE: Object oConMoveProcess may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
							oConMoveProcess = New C_MoveProcess
							Call oConMoveProcess.SetData(oConProcess, oReplacedProcOfSameProc, oNewWorkplace, bInsertAsFirst, bInsertAsLast)

							' colLayerLevel gets an entry, keyed by process OID, for every process
							' added to the list.
							If bOrderPropertyChanged Then
								'' Alle concurrenten Prozesse entweder vorne oder hinten einfügen '' 'V0.98b
								Call colLayerLevel.Add(oConMoveProcess.oProcess.IsBalanced, oConMoveProcess.oProcess.sOID)
								Call oMoveProcessColl2.AddReference(oConMoveProcess, oMoveProcess2, Nothing)
							Else
								Call colLayerLevel.Add(oConMoveProcess.oProcess.IsBalanced, oConMoveProcess.oProcess.sOID)
								Call oMoveProcessColl2.AddReference(oConMoveProcess, Nothing, oMoveProcess2)
							End If
						End If
					End If
				Next oConProcess
			Next oMoveProcess2

			'Start moving the processes
			lmovecounter = 1
			Do While lmovecounter <= oMoveProcessColl2.Count

				' The loop bound is read on every pass, so alternatives added to
				' oMoveProcessColl2 below extend this loop; the counter is advanced past each one.
				oMoveProcess = oMoveProcessColl2.Item(lmovecounter)
				oProcess = oMoveProcess.oProcess
				oMoveProcessColl4 = New C_MoveProcessColl
				Call oMoveProcessColl4.AddReference(oMoveProcess, Nothing, Nothing)


				' Alternatives are offered only when the view is not in VM_MAXTIME mode.
				If Not oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then

					' move as well all processes in the alternative group
					For Each oProdPro As CD_Process In oProcess.GetAlternativeProc(Nothing)

						If Not colProcess.IsItem(oProdPro.sOID) Then
							sMessage = gFPrint(TT("Moving of alternative Process '%1':") & vbCrLf & TT("Should the alternative Process '%2' be moved too?"), oProcess.sName, oProdPro.sName)

							k = MsgBox(sMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Question, TT("Move process"))

							If k = MsgBoxResult.Yes Then

								'UPGRADE_NOTE: Object oMoveProcessFromAltProc may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
								oMoveProcessFromAltProc = New C_MoveProcess
								Call oMoveProcessFromAltProc.SetData(oProdPro, oMoveProcess.oReplacedProcess, oNewWorkplace, bInsertAsFirst, bInsertAsLast)
								Call oMoveProcessColl4.AddReference(oMoveProcessFromAltProc, oMoveProcess, Nothing)

								If Not colLayerLevel.Contains(oMoveProcessFromAltProc.oProcess.sOID) Then Call colLayerLevel.Add(oMoveProcessFromAltProc.oProcess.IsBalanced, oMoveProcessFromAltProc.oProcess.sOID)

							End If
						End If
					Next oProdPro
				End If

				' move as well all processes in the alternative group
				oMoveProcessColl4.Sort(True)
				' The source process is already in oMoveProcessColl2, so only accepted
				' alternatives pass the IsItem check.
				For Each oMoveProcess4 As C_MoveProcess In oMoveProcessColl4

					If Not oMoveProcessColl2.IsItem(oMoveProcess4.oProcess) Then
						If bOrderPropertyChanged Then
							Call oMoveProcessColl2.AddReference(oMoveProcess4, oMoveProcess, Nothing)
						Else
							Call oMoveProcessColl2.AddReference(oMoveProcess4, Nothing, oMoveProcess)
						End If

						' Step past the entry just inserted next to the current one, so an
						' accepted alternative is not treated as a source and asked about again.
						lmovecounter += 1
					End If
				Next oMoveProcess4

				oMoveProcessColl4.RemoveAll()

				lmovecounter += 1
			Loop

			' Keys come from GetOIDWithStationSequenceNumber, and iteration follows key order.
			' SortedList.Add throws on a key that is already present, so each Add below is guarded
			' by a ContainsValue check.
			Dim colContainerArea As New SortedList(Of String, CD_ContainerArea)()
			Dim colRefMatrelContArea As New SortedList(Of String, CD_ContainerArea)()
			Dim colOutsideCorner As New SortedList(Of String, CD_OutsideCorner)()

			'2.Step Move the Process
			For Each oMoveProcess In oMoveProcessColl2
				'UPGRADE_WARNING: Couldn't resolve default property of object oProcess. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				oProcess = oMoveProcess.oProcess
				oReplacedProcess = oMoveProcess.oReplacedProcess
				bInsertAsFirst = oMoveProcess.bInsertAsFirst
				bInsertAsLast = oMoveProcess.bInsertAsLast


				'' UpdateContainerPositionsOnMove must be called before 'oProcess.oWorkplace = oNewWorkplace' !! ''

				If oProcess.IsBalanced Then

					If Not oCDAta.bFixLayout Then 'get info only if layout is not fixed
						'Update all container positions for MatOnTheFly
						'UPGRADE_WARNING: Couldn't resolve default property of object oNewWPInChangeProcess. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If Not oProcess.UpdateContainerOnMoveProcess(oNewWPInChangeProcess, colContainerArea) Then
							' Processes earlier in the list have already been moved when this
							' returns. Reverting them is left to the caller through RV_UNDO.
							lMoveProcesses = enumReturnValue.RV_UNDO
							Call oCCallStack.RemoveLast()
							Exit Function
						ElseIf oFeature.IsAdvMatPlan Then
							For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
								' this is duplicate material relation which is to be shown in sce (merge on the fly)=> ignore this
								If Not String.IsNullOrEmpty(oMatRel.sMasterMatRelationOID) Then
									' A merged duplicate is handled through its master relation.
									' If the master cannot be found, the relation is skipped.
									oMatRel = oCDAta.GetMatRelFromOID(oMatRel.sMasterMatRelationOID)
									If oMatRel Is Nothing Then Continue For
								End If
								If oMatRel.oOutsideCorner IsNot Nothing Then
									If Not colOutsideCorner.ContainsValue(oMatRel.oOutsideCorner) Then
										colOutsideCorner.Add(oMatRel.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oMatRel.oOutsideCorner)
										If Not colContainerArea.ContainsValue(oMatRel.oOutsideCorner.oContainerArea) Then colContainerArea.Add(oMatRel.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oMatRel.oOutsideCorner.oContainerArea)
									End If
								ElseIf oMatRel.oContainerArea IsNot Nothing Then
									If Not colContainerArea.ContainsValue(oMatRel.oContainerArea) Then colContainerArea.Add(oMatRel.oContainerArea.GetOIDWithStationSequenceNumber, oMatRel.oContainerArea)
								End If
							Next
						End If
					Else
						' Shown at most once per call. The checkbox turns the message off in the
						' project settings.
						If (Not oProcess.HasMaterial = Nothing) And (Not bFixLayoutMessageAlreadyShown) And oCDAta.oCSettings.oProject.bShowMessageLayoutFixed Then
							dlgMsgBox.ShowDialog_Renamed(TT("The layout is set fixed, therefore the parts bins that are assigned to the process are not moved!"), TT("Layout fixed"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")
							If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
								oCDAta.oCSettings.oProject.bShowMessageLayoutFixed = False
							End If
							bFixLayoutMessageAlreadyShown = True
						End If

					End If
				End If


				'this part of code has been used to fix VB6 #208 =======START========
				cProcOrder.AddReference(oProcess, -1, False)
				'this part of code has been used to fix VB6 #208 =======END========

				'## V5.8.006 / V5.18.001 MOVED to get Config
				oWPBeforeMove = Nothing
				If oProcess.IsBalanced Then
					oWPBeforeMove = oProcess.oWorkplace 'note to know if procs change WP

					oCViewController.ManuallyMovedProcess = oProcess
				End If
				If oProcess.IsBalanced Then
					ENDROUTE = oNewWorkplace.oStation.SimMoveOneProcess(oProcess, oReplacedProcess, oNewWorkplace, oStationColl, cProcOrder, bInsertAsFirst, bInsertAsLast)
				Else
					ENDROUTE = oNewWorkplace.oStation.SimMoveOneUnbalancedProcess(oProcess, oReplacedProcess, oNewWorkplace, oStationColl, cProcOrder)
					'Here we update containers for unbalanced Processes
					If oFeature.IsAdvMatPlan Then
						lUpdateContainersOnMoveUnbalancedProcess(oProcess)
					End If
				End If

				' ManuallyMovedProcess is set only while a balanced process is simulated.
				oCViewController.ManuallyMovedProcess = Nothing

				If oFeature.IsAdvMatPlan And (Not oWPBeforeMove Is Nothing) Then
					If Not oWPBeforeMove.sOID = oNewWorkplace.sOID Then
						oContArea = oNewWorkplace.oStation.oContainerArea(oNewWorkplace.GetContainerAreaSide)
						oCDAta.UpdateMergeContainerPosOnMove(oProcess, oContArea)
						'to update material relation belongs to other processes but from same station sop grpup
						For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
							' Outside the two master logistics modes, relations with neither a
							' container area nor an outside corner are left untouched.
							If Not (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) And (oMatRel.oContainerArea Is Nothing And oMatRel.oOutsideCorner Is Nothing) Then Continue For

							' A relation already in the target container area is left where it is.
							If Not oMatRel.oContainerArea Is Nothing AndAlso oContArea.sOID = oMatRel.oContainerArea.sOID Then Continue For
							'directly called RemoveContainer function, because bUpdateOriginalCAOC was becoming false =================
							If Not oMatRel.oOutsideCorner Is Nothing Then
								oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID, False, False)
							ElseIf Not oMatRel.oContainerArea Is Nothing Then
								oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID, False, False)
							ElseIf Not String.IsNullOrEmpty(oMatRel.sContAreaOID) Then
								Dim oContArea3 As CD_ContainerArea
								oContArea3 = CType(oCDAta.GetObjFromOID(oMatRel.sContAreaOID), CD_ContainerArea)
								If Not oContArea3 Is Nothing Then
									oContArea3.collDupMatRelation.Remove(oMatRel.sOID)
									oMatRel.sContAreaOID = Nothing
								End If
							End If
							oMatRel.oContainerArea = Nothing
							oMatRel.oOutsideCorner = Nothing
							' The old container area and outside corner are cleared first so that
							' the relation has only the target holder. If AddMatRel leaves the
							' corner unset, it is set explicitly.
							oContArea.oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, True)
							If oMatRel.oOutsideCorner Is Nothing Then oMatRel.oOutsideCorner = oContArea.oOutsideCorner

						Next
						If IsSomething(oContArea) And Not colRefMatrelContArea.ContainsValue(oContArea) Then colRefMatrelContArea.Add(oContArea.GetOIDWithStationSequenceNumber, oContArea)
					End If
				End If
				' A failed simulation stops further moves. Container recalculation still runs, but
				' the checks are skipped and the result is RV_UNDO.
				If Not ENDROUTE Then Exit For
			Next oMoveProcess

			If oFeature.IsAdvMatPlan Then
				'Cancel all containers which are touched by the moved process bevor calculating container positions after the move
				If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
					' In the master modes, containers in source and target are merged instead of
					' being recalculated per area.
					oCDAta.MergeContainersInSourceAndTarget(colContainerArea, colRefMatrelContArea)
				Else
					For Each oContainerArea In colRefMatrelContArea.Values
						oContainerArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
						oCViewController.Submit(oContainerArea.oOutsideCorner, enumHint.H_UPDATE)
					Next
					For Each oOutsideCorner In colOutsideCorner.Values
						oOutsideCorner.CalcContainerPositions(False, Nothing)
						oCViewController.Submit(oOutsideCorner.oContainerArea, enumHint.H_UPDATE)
						oCViewController.Submit(oOutsideCorner, enumHint.H_UPDATE)

					Next
					For Each oRource In colContainerArea.Values
						oCViewController.Submit(oRource, enumHint.H_UPDATE)
					Next

				End If
			End If
			' Fixed positions are calculated before free positions, for every touched area and in
			' every mode.
			For Each oContainerArea1 In colContainerArea.Values
				oContainerArea1.CalcFixContainerPositions(-1)
				oContainerArea1.CalcContainerPositions(False, Nothing)
			Next

			If ENDROUTE Then
				For Each oStation In oStationColl
					'If the workplace is not locked the locking date of the workplace will be updated
					lMarkerExt = 1
					For Each oActWP In oStation.collWorkPlace
						' Only the last workplace of each station gets False. For example, a
						' station with three workplaces gets True, True, False.
						Call oActWP.UpdateAfterBalance(False, IIf(lMarkerExt = oStation.collWorkPlace.Count, False, True))
						lMarkerExt = lMarkerExt + 1
					Next oActWP
				Next oStation

				' teste auf Restriktionsverletzung
				lCheckCounter = 0
				' lCheckCounter counts only processes of active variants. The balanced flag is
				' looked up in colLayerLevel by process OID, which holds one entry per process
				' queued above.
				For Each oProcess In cProcOrder
					If oProcess.oProductVariant.bActive Then

						oError.Reset()

						' True when the old workplace's station is a different object from the
						' target station.
						bMoveSameStation = Not (oProcess.oOldWorkplace.oStation Is oNewWorkplace.oStation)
						lCheckCounter = lCheckCounter + 1

						If If(colLayerLevel.Contains(oProcess.sOID), colLayerLevel.Item(oProcess.sOID), oProcess.IsBalanced) Then
							If Not oProcess.CheckProcessMovement(bMoveSameStation, oError, False, False) Then
								ENDROUTE = False
								MsgBox("Process can not be moved because it is violating 'Process Assembly Process' link", MsgBoxStyle.OkOnly, "Process Movement Constraint")
								Exit For
							End If
						End If

						oProcess.AcceptErrors(bMoveSameStation, oError, False, False)

						oError.oProcess = oProcess
						If oError.HasError(False) Then
							' The planner's answer to the report decides whether the move stands.
							' False ends the checks and leads to RV_UNDO.
							ENDROUTE = oCApp.ReportError(oError)

						End If
						If Not ENDROUTE Then Exit For
					End If
				Next oProcess
			End If

			If ENDROUTE Then
				For Each oStation In oStationColl
					oStation.UpdateStation()
				Next oStation

				' Empty stations are deleted only after the move has been accepted.
				Call oCDAta.oLine.DeleteAllEmptyStations(False)

				Dim breturnbool As Boolean

				For Each oProcess In cProcOrder
					lRepForInsertFirst = oCViewController.collMovedProcesses.Count
					' collMovedProcesses is emptied from the end during the check and is empty
					' afterwards. Once a violation is found, the remaining entries are only
					' removed.
					While lRepForInsertFirst >= 1
						Dim oMovedProcess As CD_Process
						oMovedProcess = oCViewController.collMovedProcesses.Item(lRepForInsertFirst)

						If Not breturnbool Then

							Dim asMoveProcCoericeStart As New Collection
							Dim aProcCoericeStartON As New Collection
							'V5.01
							If (oMovedProcess.oWorkplace Is oProcess.oWorkplace) Then
								If Not oMovedProcess.CheckSequence(oMovedProcess.GetStartTime(True), asMoveProcCoericeStart, aProcCoericeStartON) Then
									If asMoveProcCoericeStart.Count > 0 Or aProcCoericeStartON.Count > 0 Then breturnbool = True
								End If
							End If

						End If
						'UPGRADE_WARNING: Couldn't resolve default property of object lRepForInsertFirst. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						oCViewController.collMovedProcesses.Remove(lRepForInsertFirst)
						lRepForInsertFirst = lRepForInsertFirst - 1
					End While
				Next oProcess

				If breturnbool Then
					sMessage = TT("A restriction violation has occurred inside a workplace when moving the process.") & vbCrLf & TT("This violation will not be corrected automatically!") & vbCrLf & TT("Show consistency check now?")

					' Yes opens the consistency check, Cancel undoes the move, and No keeps the
					' move together with the violation.
					k = MsgBox(sMessage, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Nothing)
					Select Case k
						Case MsgBoxResult.Yes
							' ye refresh consistency results
							Call dlgShowConsistencyErrors.ShowConsistencyCheckDlg(True)
						Case MsgBoxResult.Cancel
							ENDROUTE = False
						Case Else
							' Do nothing
					End Select
				End If

			End If

			If ENDROUTE Then
				lMoveProcesses = enumReturnValue.RV_TRUE
			Else
				lMoveProcesses = enumReturnValue.RV_UNDO
			End If


			' Material planning is reinitialised in the master modes even when the move is undone.
			' cProcOrder is not empty here because each process is added before it is simulated.
			If enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION = oCDAta.oCSettings.oBalancing.eLogisticsPlanning Or enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA = oCDAta.oCSettings.oBalancing.eLogisticsPlanning Then

				oCViewController.collMovedProcesses.AddReference(cProcOrder.Item(1), -1, False)
				' V5.01.003 initialize new logistic stuff
				Call oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
				oCViewController.collMovedProcesses.RemoveAll()
			End If
			Call oCCallStack.RemoveLast()
			Exit Function

		End If
	End Function
End Class
