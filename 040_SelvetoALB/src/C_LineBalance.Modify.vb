' Applies edit actions from the balancing views to the line data model. Modify switches on the
' action kind and hands each case to a process helper, a container helper, the shelf placement
' logic here, or area rearrangement, then returns RV_TRUE, RV_FALSE or RV_UNDO so the caller can
' keep or revert the edit. Shelf cases work out the length a container needs and search the shelf
' levels for room, then push update or delete hints to the view controller and recalculate
' container positions. CheckLoop scans each product variant's process graph for cycles.
' lCheckProcessInStation_WorkplaceTime tests whether a process fits a workplace's time window and
' whether the following workplaces of a multi-cycle span share its lock status.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports Lassalle.Flow
Imports System.Collections.ObjectModel

Partial Friend Class C_LineBalance
	Implements _CDDataObject


	''' <summary>
	''' oObject2 carries the item being moved or added and oObject3 the drop target, which may be a
	''' process, workplace, material relation, container area or outside corner. Any case that never
	''' reaches a helper returns RV_FALSE.
	''' </summary>
	Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As modMain.enumReturnValue Implements _CDDataObject.Modify
		Dim lReturn As modMain.enumReturnValue
		
		Dim CADProcess As CD_Process
		Dim oWorkplace As CD_Workplace
		
		Dim oProcessColl As CD_ProcessColl
		
		Dim ContainerOrigin As CD_ContainerArea
		Dim MateriaRel1 As CD_MaterialRelation
		Dim ContainerArea1 As CD_ContainerArea
		
		Dim MatRel As CD_MaterialRelation
		
		Dim oProcess As CD_Process
		
		Dim lOverallLenght_NbOfLevel As Integer
		Dim lShelfLevelsWidth As Integer
		Dim lLevel As Integer
		
		Dim eShelfReturn As modMain.enumShelfReturnValue
		
		Dim oOCorner As CD_OutsideCorner
		
		lReturn = modMain.enumReturnValue.RV_FALSE
		
		Try
			Select Case oAction.eAction
				Case modMain.enumAction.A_PROCESSMOVE
					
					' A process target supplies its own workplace, and the process is passed on as
					' the reference point. Any other target is taken to be the workplace. If
					' oObject3 is Nothing, both stay Nothing and are still passed to
					' lMoveProcesses.
					If IsSomething(oAction.oObject3) Then
						If TypeOf oAction.oObject3 Is CD_Process Then
							CADProcess = oAction.oObject3
							oWorkplace = CADProcess.oWorkplace
						Else
							CADProcess = Nothing
							oWorkplace = oAction.oObject3
						End If
					End If
					
					' A single process is wrapped in a collection so lMoveProcesses handles single
					' and multiple moves the same way.
					oProcessColl = New CD_ProcessColl
					oProcess = oAction.oObject2
					If IsSomething(oProcess) Then
						oProcessColl.AddReference(oProcess)
						lReturn = lMoveProcesses(oProcessColl, CADProcess, oWorkplace)
					End If
					
				Case modMain.enumAction.A_CONTAINERMOVE
					
					Dim lStationLength As Integer
					' Converts between line-wide X and X inside one station.
					lStationLength = oCDAta.oCSettings.oProject.DefaultStationLength
					
					Dim lLength As Integer
					' Dropping onto another material relation takes its position from the dragged
					' screen node. Example: target area in station 3 with a station length of 5000
					' gives an offset of 10000, so a node left edge of 12300 becomes a local X of
					' 2300 before CheckContainerPosMatching adjusts it.
					If TypeOf oAction.oObject3 Is CD_MaterialRelation Then
						MateriaRel1 = CType(oAction.oObject2, CD_MaterialRelation)
						MatRel = CType(oAction.oObject3, CD_MaterialRelation)
						ContainerArea1 = MatRel.oContainerArea
						lLength = (ContainerArea1.oStation.GetStationNumber(False) - 1) * lStationLength
						Dim oNode As Node = oCV_Balancing.ScreenObjects.ItemByOID(MateriaRel1.sOID).oNode_NET
						MateriaRel1.pGeometry.X = oNode.Rect.Left - lLength
						MateriaRel1.pGeometry.X = ContainerArea1.CheckContainerPosMatching(MateriaRel1)
						' A position past the station's end rolls over to X 0 of the next
						' container area, if there is one.
						If MateriaRel1.pGeometry.X >= lStationLength And IsSomething(ContainerArea1.GetNextContainerArea()) Then
							MateriaRel1.pGeometry.X = 0
							ContainerArea1 = ContainerArea1.GetNextContainerArea()
						End If
					Else
						
						Dim oOCorner1 As CD_OutsideCorner
						MateriaRel1 = CType(oAction.oObject2, CD_MaterialRelation)
						MatRel = Nothing
						' With advanced material planning the target may be an outside corner,
						' recognised by its runtime type name. ContainerArea1 then stays Nothing,
						' so the corner overload is called.
						If oFeature.IsAdvMatPlan = True Then
							If oAction.oObject3.ToString = "Selveto.ALB.CD_OutsideCorner" Then
								oOCorner1 = CType(oAction.oObject3, CD_OutsideCorner)
							Else
								ContainerArea1 = CType(oAction.oObject3, CD_ContainerArea)
							End If
							If IsSomething(ContainerArea1) Then
								lReturn = lMoveContainer(MateriaRel1, MatRel, ContainerArea1)
								lReturn = lReturn
							Else
								lReturn = lMoveContainer(MateriaRel1, MatRel, oOCorner1)
								lReturn = lReturn
							End If
						Else
							ContainerArea1 = CType(oAction.oObject3, CD_ContainerArea)
							lReturn = lMoveContainer(MateriaRel1, MatRel, ContainerArea1)
							lReturn = lReturn
						End If
						' Leaves the Try so the shared call below runs only for the material
						' relation branch.
						Exit Try
					End If
					
					lReturn = lMoveContainer(MateriaRel1, MatRel, ContainerArea1)
					
				Case modMain.enumAction.A_PROCESSESMOVE
					
					Dim boolCheck As Boolean '# used to check if it is worth to continue doing the rest of this code because oAction.oObject3 is nothing
					boolCheck = False
					' For multiple processes oObject2 must already be a CD_ProcessColl. A target
					' that is neither a process nor a workplace leaves boolCheck False, and the
					' result stays RV_FALSE.
					If IsSomething(oAction.oObject3) Then
						If TypeOf oAction.oObject3 Is CD_Process Then
							CADProcess = oAction.oObject3
							oWorkplace = CADProcess.oWorkplace
							boolCheck = True '#ok, means that oAction.oObject3 is something
						ElseIf TypeOf oAction.oObject3 Is CD_Workplace Then
							CADProcess = Nothing
							oWorkplace = oAction.oObject3
							boolCheck = True '#ok, means that oAction.oObject3 is something
						End If
						
						If boolCheck Then
							lReturn = lMoveProcesses(CType(oAction.oObject2, CD_ProcessColl), CADProcess, oWorkplace)
						End If
					End If
					
				' oObject3 is a material relation that owns the target shelf; oObject2 is the part
				' being put into it.
				Case modMain.enumAction.A_ADD_CONTAINER_TO_SHELF
					
					MatRel = oAction.oObject3
					MateriaRel1 = oAction.oObject2
					' A part without a container is refused with RV_UNDO so the caller reverts the
					' drag.
					If Not MateriaRel1.HasContainer() Then
						MsgBox(TT("This part does not have a container.") & vbCrLf & TT("Only containers can be put into shelves."))
						lReturn = modMain.enumReturnValue.RV_UNDO
						Exit Try
					End If
					ContainerOrigin = MateriaRel1.oContainerArea
					' Reset so that no level found stays distinguishable from a fit.
					MateriaRel1.lShelfLevel = 0
					
					' Outside the fixed-area tab, the needed length is one container's overall
					' length (level 1, honouring rotation) times the containers along the line.
					' For example 400 × 3 = 1200. The fixed-area tab uses the total length
					' instead.
					If MateriaRel1.eSelectedTab <> modMain.enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
						lOverallLenght_NbOfLevel = MateriaRel1.GetOverallLength(1, MateriaRel1.bRotated) * MateriaRel1.CalcContainersAlongLine
					Else
						lOverallLenght_NbOfLevel = MateriaRel1.GetTotalLength
					End If
					
					' Levels are tried from the highest index downward, and the first whose
					' dFilledLenghtforlevels value is at least the needed length wins. Example:
					' values 800, 1500, 1000 for levels 1–3 and a need of 1200 give level 3
					' failing and level 2 chosen.
					lLevel = MatRel.oShelf.lShelfLevelsCount
					Do While lLevel >= 1
						lShelfLevelsWidth = MatRel.oShelf.dFilledLenghtforlevels(lLevel)
						If lOverallLenght_NbOfLevel <= lShelfLevelsWidth Then
							MateriaRel1.lShelfLevel = lLevel
							Exit Do
						End If
						lLevel = lLevel - 1
					Loop
					
					' If a level was found, the shelf's AddNew decides the outcome. If none was, a
					' part longer than the shelf's inner length can never fit (SRV_DOESNTFIT);
					' otherwise the shelf only lacks free room (SRV_FULL).
					If MateriaRel1.lShelfLevel > 0 Then
						eShelfReturn = MatRel.oShelf.AddNew(MateriaRel1)
					Else
						If MateriaRel1.GetTotalLength > MatRel.oShelf.pInnerGeometry.Length Then
							eShelfReturn = modMain.enumShelfReturnValue.SRV_DOESNTFIT
						ElseIf MateriaRel1.lShelfLevel = 0 Then 
							eShelfReturn = modMain.enumShelfReturnValue.SRV_FULL
						End If
					End If
					
					Select Case eShelfReturn
						Case modMain.enumShelfReturnValue.SRV_OK
							
							' These submits happen before oContainerArea is reassigned, so the
							' second update and the delete refer to the part's previous area. Both
							' areas then get their positions recalculated.
							oCViewController.Submit(MatRel.oContainerArea, modMain.enumHint.H_UPDATE)
							oCViewController.Submit(MateriaRel1.oContainerArea, modMain.enumHint.H_UPDATE)
							oCViewController.Submit(MateriaRel1, modMain.enumHint.H_DELETE)
							MateriaRel1.oContainerArea = MatRel.oContainerArea
							ContainerOrigin.CalcContainerPositions()
							MateriaRel1.oContainerArea.CalcContainerPositions()
							
							' Moving a container may leave a station empty. The whole model is
							' refreshed only when a station was actually deleted.
							If oCDAta.oLine.DeleteAllEmptyStations() = True Then
								oCViewController.Submit(oCDAta, modMain.enumHint.H_UPDATE)
							End If
							
							lReturn = modMain.enumReturnValue.RV_TRUE
						Case modMain.enumShelfReturnValue.SRV_FULL
							lReturn = modMain.enumReturnValue.RV_UNDO
							MsgBox(TT("There is not enough space for the container in the shelf"), MsgBoxStyle.Exclamation)
						Case modMain.enumShelfReturnValue.SRV_DOESNTFIT
							lReturn = modMain.enumReturnValue.RV_UNDO
							MsgBox(TT("The container does not fit in this shelf"), MsgBoxStyle.Exclamation)
					End Select
					
				' Same level search as A_ADD_CONTAINER_TO_SHELF, but source and target may each be
				' a container area or an outside corner, and a full shelf can leave the part loose
				' at a corner.
				Case modMain.enumAction.A_ADD_CONTAINER_TO_SHELF_NEW
					
					'It is called from the more Balancing view
					MatRel = oAction.oObject3
					MateriaRel1 = oAction.oObject2
					If Not MateriaRel1.HasContainer() Then
						MsgBox(TT("This part does not have a container.") & vbCrLf & TT("Only containers can be put into shelves."))
						lReturn = modMain.enumReturnValue.RV_UNDO
						Exit Try
					End If
					
					' The origin area or corner is remembered so containers can be merged from it
					' and its view refreshed once the part has moved.
					If Not MateriaRel1.oContainerArea Is Nothing Then
						ContainerOrigin = MateriaRel1.oContainerArea
					ElseIf Not MateriaRel1.oOutsideCorner Is Nothing Then 
						oOCorner = MateriaRel1.oOutsideCorner
					End If
					
					MateriaRel1.lShelfLevel = 0
					
					If MateriaRel1.eSelectedTab <> modMain.enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
						lOverallLenght_NbOfLevel = MateriaRel1.GetOverallLength(1, MateriaRel1.bRotated) * MateriaRel1.CalcContainersAlongLine
					Else
						lOverallLenght_NbOfLevel = MateriaRel1.GetTotalLength
					End If
					
					lLevel = MatRel.oShelf.lShelfLevelsCount
					Do While lLevel >= 1
						
						lShelfLevelsWidth = MatRel.oShelf.dFilledLenghtforlevels(lLevel)
						If lOverallLenght_NbOfLevel <= lShelfLevelsWidth Then
							MateriaRel1.lShelfLevel = lLevel
							Exit Do
						End If
						lLevel = lLevel - 1
					Loop
					
					If MateriaRel1.lShelfLevel > 0 Then
						eShelfReturn = MatRel.oShelf.AddNew(MateriaRel1)
					Else
						If MateriaRel1.GetTotalLength > MatRel.oShelf.pInnerGeometry.Length Then
							eShelfReturn = modMain.enumShelfReturnValue.SRV_DOESNTFIT
						ElseIf MateriaRel1.lShelfLevel = 0 Then 
							eShelfReturn = modMain.enumShelfReturnValue.SRV_FULL
						End If
					End If
					
					Select Case eShelfReturn
						Case modMain.enumShelfReturnValue.SRV_OK
							
							' The part takes the target's area or corner, and the other link is
							' cleared so it is not tied to both.
							oCViewController.Submit(MateriaRel1, modMain.enumHint.H_DELETE)
							If Not MatRel.oContainerArea Is Nothing Then
								MateriaRel1.oContainerArea = MatRel.oContainerArea
								oCViewController.Submit(MateriaRel1.oContainerArea, modMain.enumHint.H_UPDATE)
								MateriaRel1.oOutsideCorner = Nothing
								
							ElseIf Not MatRel.oOutsideCorner Is Nothing Then 
								MateriaRel1.oOutsideCorner = MatRel.oOutsideCorner
								oCViewController.Submit(MateriaRel1.oOutsideCorner, modMain.enumHint.H_UPDATE)
								MateriaRel1.oContainerArea = Nothing
							End If
							
						Case modMain.enumShelfReturnValue.SRV_FULL
							
							MsgBox(TT("There is not enough space for the container in the shelf"), MsgBoxStyle.Exclamation)
							' Under advanced planning a full shelf is not undone. The part leaves
							' any shelf it was in and is placed loose at the target's outside
							' corner (the area's own corner when the target is an area), with its
							' container area cleared. Without advanced planning the result is
							' RV_UNDO.
							If oFeature.IsAdvMatPlan Then
								If Not MateriaRel1.oShelf Is Nothing Then
									If MateriaRel1.lShelfLevel > 0 Then
										MateriaRel1.oShelf(MateriaRel1.lShelfLevel).Remove(MateriaRel1.sOID)
										MateriaRel1.oShelf = Nothing
										MateriaRel1.bIsInShelf = False
										MateriaRel1.lShelfLevel = 1
									End If
								End If
								
								If Not MatRel.oContainerArea Is Nothing Then
									MateriaRel1.oOutsideCorner = MatRel.oContainerArea.oOutsideCorner
								ElseIf Not MatRel.oOutsideCorner Is Nothing Then 
									MateriaRel1.oOutsideCorner = MatRel.oOutsideCorner
								End If
								MateriaRel1.oContainerArea = Nothing
							Else
								lReturn = modMain.enumReturnValue.RV_UNDO
								Exit Try
							End If
							
						Case modMain.enumShelfReturnValue.SRV_DOESNTFIT
							
							lReturn = modMain.enumReturnValue.RV_UNDO
							MsgBox(TT("The container does not fit in this shelf"), MsgBoxStyle.Exclamation)
							Exit Try
							
						Case Else
							' Any other shelf result leaves without refreshing anything and
							' returns RV_FALSE.
							Exit Try
					End Select
					
					' When the part ended up somewhere other than its origin area, containers are
					' merged from the origin into the new location. The same area means only a
					' reorder, so no merge is done.
					If IsSomething(ContainerOrigin) Then
						If ContainerOrigin Is MateriaRel1.oContainerArea Then
							'If just some elements are rearranged
						Else
							If Not MateriaRel1.oContainerArea Is Nothing Then
								oCDAta.MergeContainersInSourceAndTarget(ContainerOrigin, MateriaRel1.oContainerArea, True, True) 'True : Put back some containers which were removed as empty containers. False : dont apply to the data model.
							ElseIf Not MateriaRel1.oOutsideCorner Is Nothing Then 
								oCDAta.MergeContainersInSourceAndTarget(ContainerOrigin, MateriaRel1.oOutsideCorner.oContainerArea, True, True) 'True : Put back some containers which were removed as empty containers. False : dont apply to the data model.
							End If
							oCViewController.Submit(ContainerOrigin, modMain.enumHint.H_UPDATE)
						End If
					End If
					
					' Same merge for an origin corner, using the corner's container area as the
					' source, after which the corner's positions are recalculated.
					If IsSomething(oOCorner) Then
						If MateriaRel1.oOutsideCorner Is oOCorner Then
							'If just some elemts are rearranged
						Else
							If Not MateriaRel1.oContainerArea Is Nothing Then
								oCDAta.MergeContainersInSourceAndTarget(oOCorner.oContainerArea, MateriaRel1.oContainerArea, True, True)
							ElseIf Not MateriaRel1.oOutsideCorner Is Nothing Then 
								oCDAta.MergeContainersInSourceAndTarget(oOCorner.oContainerArea, MateriaRel1.oOutsideCorner.oContainerArea, True, True)
							End If
							oOCorner.CalcContainerPositions()
							oCViewController.Submit(oOCorner, modMain.enumHint.H_UPDATE)
						End If
					End If
					
					' The origin corner is recalculated and refreshed again whether or not a merge
					' happened.
					If Not oOCorner Is Nothing Then
						oOCorner.CalcContainerPositions()
						oCViewController.Submit(oOCorner, modMain.enumHint.H_UPDATE)
					End If
					If oCDAta.oLine.DeleteAllEmptyStations() = True Then
						oCViewController.Submit(oCDAta, modMain.enumHint.H_UPDATE)
					End If
					
					If Not MatRel.oContainerArea Is Nothing Then
						oCViewController.Submit(MatRel.oContainerArea, modMain.enumHint.H_UPDATE)
					ElseIf Not MatRel.oOutsideCorner Is Nothing Then 
						oCViewController.Submit(MatRel.oOutsideCorner, modMain.enumHint.H_UPDATE)
					End If
					
					If Not ContainerOrigin Is Nothing Then
						oCViewController.Submit(ContainerOrigin, modMain.enumHint.H_UPDATE)
					End If
					
					' A part left loose at a corner (not in a shelf, no area) needs that corner's
					' positions recalculated so it is laid out.
					If MateriaRel1.bIsInShelf = False And Not MateriaRel1.oOutsideCorner Is Nothing And MateriaRel1.oContainerArea Is Nothing Then
						MateriaRel1.oOutsideCorner.CalcContainerPositions()
						oCViewController.Submit(MateriaRel1.oOutsideCorner, modMain.enumHint.H_UPDATE)
					End If
					
					' Every path reaching here returns RV_TRUE, including the full-shelf path
					' under advanced planning.
					lReturn = modMain.enumReturnValue.RV_TRUE
					
				Case modMain.enumAction.A_REMOVE_PROCESSES
					
					lReturn = lRemoveProcesses(oAction.oObject2)
					
				Case modMain.enumAction.A_INSERT_STANDARD_PROCESSES
					
					Dim boolCheck As Boolean '# used to check if it is worth to continue doing the rest of this code because oAction.oObject3 is nothing
					boolCheck = False
					' Target resolution is the same as for A_PROCESSESMOVE. The result comes only
					' from lInsertStandardProcesses.
					If IsSomething(oAction.oObject3) Then
						If TypeOf oAction.oObject3 Is CD_Process Then
							CADProcess = oAction.oObject3
							oWorkplace = CADProcess.oWorkplace
							boolCheck = True '#means that oAction.oObject3 is something
						ElseIf TypeOf oAction.oObject3 Is CD_Workplace Then 
							CADProcess = Nothing
							oWorkplace = oAction.oObject3
							boolCheck = True '#means that oAction.oObject3 is something
						End If
					End If
					If boolCheck Then
						lReturn = lInsertStandardProcesses(oAction.oObject2, CADProcess, oWorkplace)
					End If
					
				Case modMain.enumAction.A_DIRECTION_CLICK
					
					' If the target is not an outside corner, oOCorner stays Nothing but
					' lShowMoreContainers is still called.
					If IsSomething(oAction.oObject3) Then
						If TypeOf oAction.oObject3 Is CD_OutsideCorner Then
							oOCorner = CType(oAction.oObject3, CD_OutsideCorner)
						End If
						lReturn = lShowMoreContainers(oOCorner, oAction.oObject2)
					End If
					
				Case modMain.enumAction.A_REARRANGE_MATAREA
					
					' This action reads oObject rather than oObject2/oObject3. An object that is
					' not a container area leaves ContainerArea1 Nothing, which is still passed
					' on.
					If IsSomething(oAction.oObject) Then
						If TypeOf oAction.oObject Is CD_ContainerArea Then
							ContainerArea1 = CType(oAction.oObject, CD_ContainerArea)
						End If
						lReturn = oCDAta.lRearrangeMatArea(ContainerArea1, False)
					End If
					
				Case Else
					' An unhandled action only shows a message and returns RV_FALSE.
					MsgBox("Wrong Case in ::CDDataObject_Modify")
			End Select
		Catch ex As Exception
			' The full exception text is logged first. For display only, one known CalcPossibleMCC
			' message is replaced by a user-oriented explanation. The result stays as it was
			' before the exception.
			Dim CSB As New StringBuilder
			With CSB
				.AppendLine(TT("There is a failure."))
				.AppendLine()
				.AppendLine("Message: " & ex.Message)
				.AppendLine("Source : " & ex.Source)
				.AppendLine("Method : " & ex.TargetSite.ToString)
				.Append("Stack  : " & ex.StackTrace)
			End With
			Dim msgToLog As String = ""
			msgToLog = CSB.ToString()
			oCApp.Log(msgToLog, "Exception")
			If ex.Message = TT("CalcPossibleMCC calculated wrong result") Then
				msgToLog = TT("Multi Cycle could not be created because the body points or the name of the next workplace is different.")
			End If
			MsgBox(msgToLog, MsgBoxStyle.Exclamation, TT("Corrupt data in multi cycle"))
		End Try
		
		_CDDataObject_Modify = lReturn
		Exit Function
		
	End Function
	
	''' <summary>
	''' Has no body, so it returns the Boolean default False.
	''' </summary>
	Private Function _CDDataObject_TearDown() As Boolean Implements _CDDataObject.TearDown
		
	End Function
	
	''' <summary>
	''' Check if any variant contains a process loop.
	''' </summary>
	''' <returns>False when a cycle is found.</returns>
	Public Function CheckLoop() As Boolean
		' Every exit pops the call stack entry pushed here.
		Dim oVariant As CD_ProductVariant
		With modMain.oCCallStack
			.Add("C_LineBalance.CheckLoop")
		End With
		
		' Runtime errors jump to CheckCycleErr, which reports them and returns False, since the
		' result is set to True only at the very end.
		On Error GoTo CheckCycleErr
		
		'### make it wrong as soon as the first cycle was found
		CheckLoop = False
		
		Dim oProcessColl As CD_ProcessColl
		Dim oProcessCollLoops As Collection
		Dim oProcessCollLoopsset As CD_ProcessColl
		Dim oProcess As CD_Process
		Dim oProcess2 As CD_Process
		
		'# initialize flag bScanned of all nodes that are NOT virtual links
		'# initialize flag bScanned of the starts and ends
		For Each oVariant In oCDAta.colProductVariant
			
			' The variant's graph is copied into a working collection. Processes still left in it
			' after scanning are treated as part of a cycle.
			oProcessColl = New CD_ProcessColl
			For i As Short = 1 To oVariant.collProcessGraph.Count
				oProcess = oVariant.collProcessGraph.Item(i)
				oProcessColl.AddReference(oProcess)
			Next
			
			' Scan flags are reset per variant so marks from earlier scans do not hide a cycle.
			For k As Short = 1 To oProcessColl.Count
				oProcess2 = oProcessColl.Item(k)
				oProcess2.bScanned = False
				oProcess2.bChecked = False
			Next
			
			'# look for the workplaces with no incoming connections
			oProcessCollLoopsset = lFindProcesses(oProcessColl, True)
			'# from each one of those workplaces scan outlinks
			'# to Scan remember:
			'# If all processes in the list are scanned = True then there are no loops
			
			For Counter As Short = 1 To oProcessCollLoopsset.Count
				' Each start process gets a fresh path collection. A start whose lStatFrom and
				' lStatTo are both 0 is scanned without being added to the path.
				oProcessCollLoops = New Collection
				oProcess = oProcessCollLoopsset.Item(Counter)
				
				If Not (oProcess.lStatFrom = 0 And oProcess.lStatTo = 0) Then
					oProcessCollLoops.Add(oProcess)
				End If
				
				' ScanOutlinks returning False means a cycle; the function returns False at once.
				If oProcess.ScanOutlinks(oProcessColl, oProcessCollLoops) = False Then
					MsgBox(TT("A cycle was found!"))
					modMain.oCCallStack.RemoveLast()
					Exit Function
				End If
			Next
			
			If oProcessColl.Count <> 0 Then
				MsgBox(TT("A cycle was found!"))
				modMain.oCCallStack.RemoveLast()
				Exit Function
			End If
			
		Next oVariant
		
		' Reached only when every variant passed both checks.
		CheckLoop = True
		
CheckCycleErr: 
		' Normal completion also falls through this label; Err.Number 0 then skips reporting.
		' Error 9987 gets a variant-specific hint about duplicate relations.
		If Err.Number <> 0 Then
			If Err.Number = 9987 Then
				gReportError("C_LineBalance::CheckLoop", Err.Number, gFPrint(TT("It is not possible to balance because of an error in product variant '%1':"), oVariant.sName) & vbCrLf & TT("HINT: A duplicate relation exists!"))
			Else
				gReportError("C_LineBalance::CheckLoop", Err.Number, Err.Description)
			End If
		End If
		modMain.oCCallStack.RemoveLast()
	End Function
	
	''' <summary>
	''' Returns whether the process fits into the workplace. Through ByRef it also returns
	''' dStartTime, relative to the workplace start, and dGapTime, the wait caused by predecessors.
	''' </summary>
	Private Function lCheckProcessInStation_WorkplaceTime(ByRef oWorkplace As CD_Workplace, ByRef oProcess As CD_Process, ByRef dStartTime As Double, ByRef dGapTime As Double) As Boolean
		oCCallStack.Add("lCheckProcessInStation_WorkplaceTime")
		
		Dim dOriginalStart As Double
		
		Dim dProcessStartTime As Double
		Dim dCapacity As Double
		Dim lMCCDecimal As Integer
		
		Dim oNextWorkplace As CD_Workplace
		Dim bReturn As Boolean
		
		'The dStartTime is the total process time (grosszeit) + the way time which the previous processes used.
		'It means that if we are working with a combination process it will calculated based in each operator
		'0.6 (45s/75s) is operator 1 + 0.6 (45/75) operator 3
		dOriginalStart = Math.Round(oWorkplace.GetStartTime(oProcess.oProductVariant, Nothing), 5) + Math.Round(oWorkplace.GetGrossTime(oProcess.oProductVariant.sOID) - oWorkplace.GetWayTime(modMain.enumTimeSumType.TST_WEIGHTED), 5)
		
		' dOriginalStart is the workplace start plus its gross time minus its weighted way time,
		' i.e. where the next process could begin. The process starts at the later of that and its
		' own earliest start. Example: start 100, gross 40, way 5 gives 135; an earliest start of
		' 150 yields a dStartTime of 50 and a dGapTime of 15. Values are rounded to five decimals
		' so comparisons ignore floating-point noise.
		dProcessStartTime = Math.Round(Maximum(oProcess.GetEarliestStartTime, dOriginalStart), 5)
		dStartTime = dProcessStartTime - Math.Round(oWorkplace.GetStartTime(oProcess.oProductVariant, Nothing), 5)
		
		'The process can have time to start before the starttime of the workplace.
		'In that case dgaptime is negative
		'Else dGaptime is the time between the predecessor and the successor of a process
		dGapTime = Math.Round(dProcessStartTime - dOriginalStart, 5)
		' A negative gap (process could start earlier) is clamped to 0.
		If dGapTime < 0 Then
			dGapTime = 0 'No GapTime, if negative
		ElseIf dGapTime > 0 Then 
			dGapTime = dGapTime
		End If
		
		'This searchs for the next workplace. It could be the next workplace if there is no drift or the following workplace (in Drift).
		If Math.Round(oProcess.dTotalTimeAlternativeProcs, 5) > Math.Round(oWorkplace.dCycleTime(oProcess.oProductVariant) - oWorkplace.GetWayTime(modMain.enumTimeSumType.TST_WEIGHTED), 5) Then
			' A process longer than the cycle minus way time is measured against the maximum
			' capacity; otherwise the capacity for its variant is used.
			dCapacity = Math.Round(oWorkplace.GetMaxCapacityTime(modMain.enumTimeType.TT_GROSS), 5) 'When the part is is bigger than the workplace
		Else
			dCapacity = Math.Round(oWorkplace.GetCapacityTime(oProcess.oProductVariant, modMain.enumTimeType.TT_GROSS), 5)
		End If
		' Fits when start + duration + way time ends no later than the workplace start plus
		' capacity, and the workplace either already has a process or its cycle time exceeds the
		' relative start. Example: workplace start 100, capacity 60, process start 135, duration
		' 20, way 5 gives 160 ≤ 160, so it fits.
		If (Math.Round(dProcessStartTime + oProcess.dTotalTimeAlternativeProcs + oWorkplace.GetWayTime(modMain.enumTimeSumType.TST_WEIGHTED), 5) <= Math.Round(oWorkplace.GetStartTime(oProcess.oProductVariant, Nothing) + dCapacity, 5)) _
		And (oWorkplace.HasProcess(True, "") Or oWorkplace.dCycleTime(oProcess.oProductVariant) > dStartTime) Then
			bReturn = True
			
			' Number of cycles the capacity spans, from Cap of capacity over cycle time. The loops
			' below check that many minus one following workplaces.
			lMCCDecimal = Cap(dCapacity / oWorkplace.dCycleTime(oProcess.oProductVariant))
			
			' The direct successor is used, or the drift successor when there is none.
			If oWorkplace.GetNextWorkplace() Is Nothing Then
				oNextWorkplace = oWorkplace.GetNextWorkplaceforDrift
			Else
				oNextWorkplace = oWorkplace.GetNextWorkplace
			End If
			
			' A multi-cycle workplace needs every spanned follower to be SS_LOCKED, an open one
			' needs them SS_OPEN, and any other lock status is rejected. If the chain runs out,
			' the remaining iterations are skipped without rejecting.
			If oWorkplace.LockStatus = modMain.enumLockStatus.SS_MULTICYCLE Then
				For i As Integer = 1 To lMCCDecimal - 1
					If Not oNextWorkplace Is Nothing Then
						If oNextWorkplace.LockStatus <> modMain.enumLockStatus.SS_LOCKED Then
							bReturn = False
						End If
						If oNextWorkplace.GetNextWorkplace() Is Nothing Then
							oNextWorkplace = oNextWorkplace.GetNextWorkplaceforDrift
						Else
							oNextWorkplace = oNextWorkplace.GetNextWorkplace()
						End If
					End If
				Next i
			Else
				If oWorkplace.LockStatus = modMain.enumLockStatus.SS_OPEN Then
					For i As Integer = 1 To lMCCDecimal - 1
						If Not oNextWorkplace Is Nothing Then
							If oNextWorkplace.LockStatus <> modMain.enumLockStatus.SS_OPEN Then
								bReturn = False
							End If
							If oNextWorkplace.GetNextWorkplace() Is Nothing Then
								oNextWorkplace = oNextWorkplace.GetNextWorkplaceforDrift
							Else
								oNextWorkplace = oNextWorkplace.GetNextWorkplace()
							End If
						End If
					Next i
				Else
					bReturn = False 'It should be all locked or all Unlock in a MultiCYCLE
				End If
			End If
		Else
			bReturn = False
		End If
		
		' Pops the entry pushed at the start before returning.
		oCCallStack.RemoveLast()
		Return bReturn
		
	End Function
End Class
