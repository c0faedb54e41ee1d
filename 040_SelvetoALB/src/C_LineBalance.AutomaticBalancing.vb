Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports Lassalle.Flow
Imports Serializer

Imports ERGOPLANDOIMPLLib

Partial Friend Class C_LineBalance
	Implements _CDDataObject

	'------------------------------------------------------------------------
	'++++++++++++++++++++ NEW BALANCING ++++++++++++++++++++++
	'------------------------------------------------------------------------
	
    '*******************************************************************************
    'Module:  C_LineBalancing
    'Function: lCreateOrSelectNextStation
    '
    'Description: lCreateOrSelectNextStation erzeugt oder wählt die nächste Station
    '
    'Parameters: oActualStation As CD_Station
    '
    'Returns: CD_Station
    '*******************************************************************************
    Private Function lCreateOrSelectNextStation(ByRef oActualStation As CD_Station) As CD_Station
        '''**********************************************************
        ''' 1.CHECK IF THERE IS ALREADY A SUCCCESSIVE TASK
        ''' 2.CREATE OR SELECT TASK
        '''**********************************************************
        If Not oActualStation.GetNextStation() Is Nothing Then
            ' An existing following station is reused before a new one is inserted.
            lCreateOrSelectNextStation = oActualStation.GetNextStation()
        ElseIf oGlobalSettings.bDeleteEmptyStations Then
            ' Both insertion branches use the same call. The function returns Nothing only when
            ' there is no next station, bDeleteEmptyStations is off and the line is PMS. Callers
            ' take Nothing as the end of balancing.
            lCreateOrSelectNextStation = oActualStation.oLine().InsertStation("", "", Nothing, -1, True, False, False)
        ElseIf Not oFeature.IsPMS Then
            lCreateOrSelectNextStation = oActualStation.oLine().InsertStation("", "", Nothing, -1, True, False, False)
        End If
    End Function
    '*************************END****************************
	
    '*******************************************************************************
    'Module:  C_LineBalancing
    'Function: lDoAutomaticBalancing
    '
    'Description: lDoAutomaticBalancing taktet die Prozesse einer Produktvariante automatisch ab
    '
    'Returns: enumReturnValue
    '*******************************************************************************
    Private Function lDoAutomaticBalancing(ByVal oActualStation As CD_Station, ByRef oProductVariant As CD_ProductVariant) As enumReturnValue
        Dim colProcAvailablePVB As CD_ProcessColl
        Dim colProcSorted As CD_ProcessColl

        Dim oProcess As CD_Process

        Dim oMaterialRelation As CD_MaterialRelation

        Dim oStation As CD_Station
        Dim lCycle As Integer
        Dim bNewStationFlag As Boolean

        Dim bHeightCheck As Boolean

        Dim oLastStation As CD_Station

        Dim oUsability As C_Usability

        Dim oBestSignature As CD_WorkPlaceAssignmentColl
        Dim oWPA As CD_WorkPlaceAssignment
        Dim sError As String
        Dim lCycleTime As Integer
        Dim lStep As Short

        Const sFctName As String = "lDoAutomaticBalancing"
        oCCallStack.Add(sFctName)
        On Error GoTo ErrorHandler
        ' Height is handled only when both the global setting and the station height feature are
        ' on.
        bHeightCheck = oGlobalSettings.bAutomaticHeightHandling And oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT)
        lStep = 5
        'Line balancing with no VariantFlow (old balancing method)
        If oProductVariant.collProcessGraph.Count = 0 Then
            lDoAutomaticBalancing = enumReturnValue.RV_TRUE
            oCCallStack.RemoveLast()

            Return enumReturnValue.RV_TRUE
        End If

        lStep = 10
        '''**********************************************************
        ''' SETUP VARIABLES AND OBJECTS '''
        '''**********************************************************
        lCycleTime = 0

        bNewStationFlag = True
        oStation = Nothing

        colProcAvailablePVB = New CD_ProcessColl

        oUsability = New C_Usability
        lStep = 20
        '''**********************************************************
        ''' CALCULATE RANKING VALUE '''
        '''**********************************************************
        oCApp.ShowProgress(True, 0, TT("Ranking value calculation"), 0, oProductVariant.collProcessGraph.Count, _
                            TT("Ranking values are being calculated"), TT("Edited Nodes"), -10)
        ' True selects maximum weighting, and every other selection mode passes False.
        lWeightNodes(CBool(IIf(oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_WEIGHT_MAX, True, False)), oProductVariant)

        lStep = 30
        oCApp.ShowProgress(True, 0, TT("Ranking value calculation"), 0, oProductVariant.collProcessGraph.Count, _
                            TT("Ranking values are being calculated"), TT("Edited Nodes") & "...", -10)
        '''**********************************************************
        ''' SORT PROCESS LIST DECEND. TO RANKING VALUE '''
        '''**********************************************************
        Select Case oCDAta.oCSettings.oBalancing.eProcSelection
            Case enumProcessSelection.SR_WEIGHT_SUM, enumProcessSelection.SR_WEIGHT_MAX
                ' Weight-based modes sort with True, and the way-time mode sorts with False.
                colProcSorted = lSortProcesses(oProductVariant.collProcessGraph, True)
            Case enumProcessSelection.SR_RANDOM
                colProcSorted = lSortProcesses(oProductVariant.collProcessGraph, False)
            Case Else
        End Select
        ' delete already balanced processes
        For Each oProcess In colProcSorted
            ' Processes that already have a workplace are dropped, so only unassigned work is
            ' balanced.
            If Not oProcess.oWorkplace Is Nothing Then
                colProcSorted.Remove(oProcess.sOID)
            End If
        Next

        If colProcSorted.Count = 0 Then
            'no unbalanced processes. everything already balanced
        Else
            '''**********************************************************
            ''' SHOW WARNING IF MAX. CYCLETIME IS TOO NARROW
            '''**********************************************************
            For Each oProcess In colProcSorted
                ' A process longer than the maximum multi-cycle span could never be placed. The
                ' limit is raised before balancing rather than failing later.
                If oProcess.dTime + oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime > _
                            oProcess.oProductVariant.dDefaultCylceTime * oCDAta.oCSettings.oBalancing.lMultiCycleMaximum Then

                    ' The new maximum is one more than the whole part of time divided by cycle
                    ' time, so it always exceeds what the process needs. For example, 5.5 min plus
                    ' 0.5 min way time at a 2 min cycle gives Int(3 + 1) = 4, which allows 8 min.
                    oCDAta.oCSettings.oBalancing.lMultiCycleMaximum = CInt(Int((oProcess.dTime + oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime) _
                                                            / oProcess.oProductVariant.dDefaultCylceTime + 1))
                    MsgBox(gFPrint(TT("The time of the process %1 is %2 min. which is larger than the maximum cycle time!"), _
                                                oProcess.sNR, Round(oProcess.dTime, 3)) & vbNewLine & _
                                                gFPrint(TT("The max. multi cycle count will be raised to %1 to be able to balance the process."), _
                                                oCDAta.oCSettings.oBalancing.lMultiCycleMaximum))
                End If
            Next

            lStep = 40
            oCApp.ShowProgress(True, 0, TT("Automatic Line Balancing"), 0, colProcSorted.Count, _
                                TT("Balancing processes"), TT("Balanced processes..."), -10)
            '''**********************************************************
            ''' DO AUTOMATIC BALANCING
            '''**********************************************************
            Do

                lStep = 45
                'mögliche Prozesse erzeugen
                lInitColProcAvailable(colProcSorted, colProcAvailablePVB)

                'Error if there are less Available process than specified - due to errors in the lInitColProcAvailable s.u.
                If colProcSorted.Count > 0 And colProcAvailablePVB.Count = 0 Then

                    sError = TT("Unresolvable Process Graph!") & vbNewLine & TT("Please check the following processes (precedence and alternative relations, etc.):") & vbNewLine
                    For Each oProcess In colProcSorted
                        sError = sError & oProcess.sName & "/" & oProcess.sNR & vbNewLine
                    Next

                    ' Error 9889 is caught below and shows sError, which lists every process still
                    ' unbalanced, instead of the generic error report.
                    Err.Raise(9889, "C_LineBalance::lInitColProcAvailable", sError)
                End If

                lStep = 50
                ' Counts outer passes and is shown as the progress value while processes are
                ' assigned.
                lCycle += 1

                Do
                    lStep = 51
                    lDAB_SetHeight(oActualStation, colProcSorted, bNewStationFlag, bHeightCheck)
                    ' Usability is rebuilt for the current station on every pass, because height
                    ' or station may have changed since the last one.
                    oUsability.Reset(oActualStation)
                    For Each oProcess In colProcAvailablePVB
                        lCheckProcessInStation(oProcess, oActualStation, oUsability)
                    Next

                    lStep = 55

                    '''**********************************************************
                    ''' IF HIGHT IS ENOUGH SELECT PROCESS
                    '''**********************************************************
                    If oUsability.IsAtLeastOneUsable Then
                        ' The height-change counter restarts once a process fits.
                        lCycleTime = 0
                    Else

                        'heightstep
                        If oActualStation.oLine.collStations.Count > 500 Then
                            MsgBox(gFPrint(TT("Not all processes could be balanced!%1%2 stations were created!"), vbNewLine, oActualStation.oLine.collStations.Count))
                            colProcAvailablePVB.Dump()
                            GoTo ErrorHandler
                        End If

                        lDAB_UpdateDrift(oActualStation)
                        lCycleTime = lDAB_ChangeHeight(oActualStation, bHeightCheck, lCycleTime)

                        lStep = 58
                        ' Moves to another station when the counter from lDAB_ChangeHeight exceeds
                        ' 2 * (lNumLevel - 1), or at once if the station already holds work. For
                        ' example, 3 levels give a limit of 4.
                        If lCycleTime > 2 * (oActualStation.oHeight.lNumLevel - 1) _
                                      Or Not oActualStation.IsEmpty() Then
                            ' A False result from lCheckEmptyStation aborts balancing through the
                            ' error handler.
                            If Not lCheckEmptyStation(oActualStation, colProcAvailablePVB) Then
                                GoTo ErrorHandler
                            End If

                            'trigger to create new station
                            oLastStation = oActualStation
                            oActualStation = lCreateOrSelectNextStation(oActualStation)

                            ' Nothing means lCreateOrSelectNextStation could neither reuse nor
                            ' insert a station. The unbalanced processes stay in colProcSorted and
                            ' are reported at the end.
                            If oActualStation Is Nothing Then
                                'no more stations can be created (Work Plan / Road Map)
                                GoTo BalancingLoopEnd
                            End If
                            '''** Set flag for new station **'''
                            bNewStationFlag = True

                            lCycleTime = 0
                        End If
                    End If
                Loop Until oUsability.IsAtLeastOneUsable


                '''**********************************************************
                '''WORK PLACE ASSIGNMENT
                '''**********************************************************
                'If a station was changed calculate best fitting assignment
                If bNewStationFlag Then
                Else
                    lStep = 60
                    '''**********************************************************
                    ''' WORK PLACE ASSIGNMENT
                    '''**********************************************************
                    oBestSignature = oUsability.GetBestFittingAssignment()

                    For Each oWPA In oBestSignature
                        oWPA.oWorkplace.AddProcess(oWPA.oProcess, -1, oWPA.dStartTime, True, False, Nothing, False)

                        ' Remove only when present, so that processes absent from colProcSorted
                        ' are skipped.
                        If colProcSorted.IsItem(oWPA.oProcess.sOID) Then
                            colProcSorted.Remove(oWPA.oProcess.sOID)
                        End If

                        If oWPA.oProcess.HasMaterial Then
                            For Each oMaterialRelation In oWPA.oProcess.oContainerBunch.collMaterialRelation
                                ' Material Y positions are cleared here because container
                                ' positions are recalculated for every station after the loop.
                                oMaterialRelation.ResetYCoordinate(enumSide.S_NOTHING)
                            Next

                        End If

                        ' Shows the number of processes still to be balanced after each
                        ' assignment.
                        oCApp.ShowProgress(True, lCycle, "", 0, 0, "", gFPrint(TT("No. of processes left: %1"), colProcSorted.Count), -10)

                    Next

                    lStep = 70
                    ' No process fits the current station but work remains, so balancing continues
                    ' on the next station. If none can be created, the loop ends with processes
                    ' left over.
                    If oBestSignature.Count = 0 And colProcSorted.Count > 0 Then
                        oActualStation = lCreateOrSelectNextStation(oActualStation)

                        If oActualStation Is Nothing Then
                            Exit Do
                        Else
                            ' Set variable for new station
                            bNewStationFlag = True
                        End If
                    End If

                End If

            Loop While colProcSorted.Count > 0
BalancingLoopEnd:
            lStep = 71
            '''**********************************************************
            'If setting is set to all same parts on same station set the master part to all other processes of the same
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                If oFeature.IsAdvMatPlan Then
                    oCDAta.InitMaterialPlanningAttributesForAllProcsNew(True)
                End If
            End If

            '''**********************************************************
            lStep = 72
            'Functions that need to be performed on each station
            For Each oStation In oCDAta.oLine.collStations
                'recalc the container positions
                oStation.CalcContainerPositions(True)
                If oFeature.IsAdvMatPlan Then
                    oStation.oContainerArea(enumSide.S_LEFT).CalcContainerPositionsNew(False, Nothing, False, True, False, True)
                    oStation.oContainerArea(enumSide.S_RIGHT).CalcContainerPositionsNew(False, Nothing, False, True, False, True)
                End If
            Next

            lStep = 73
        End If
        Beep()
        Application.DoEvents()
        Beep()
        Application.DoEvents()
        Beep()

        ' Normal completion falls through into ErrorHandler with Err.Number 0, so only the shared
        ' cleanup runs.
        lDoAutomaticBalancing = enumReturnValue.RV_TRUE
ErrorHandler:
        If Err.Number <> 0 Then
            lDoAutomaticBalancing = enumReturnValue.RV_UNDO

            If Err.Number = 9889 Then
                'TT not translated yet, currently English only
                sError = TT("Automatic Balancing cannot be executed! Reason:") & vbNewLine & sError

                MsgBox(sError, MsgBoxStyle.Critical)
                oCApp.Log(sError, "AUTOMATIC_BALANCING")
            Else
                ' lStep names the phase that failed.
                gReportError(gFPrint("CD_LineBalancing::lDoAutomaticBalancing, Step %1", lStep), Err.Number, Err.Description, False, vbCritical, "")
            End If


        End If

        oCApp.ShowProgress(False, 0, "", 0, 0, "", "", -10)
        ' Any process left in colProcSorted was not placed, whether because no station could be
        ' created or because of an abort.
        If colProcSorted.Count > 0 Then
            MsgBox(gFPrint(TT("Product variant") & ": " & oProductVariant.sName & " (" & oProductVariant.dDefaultCycleTime & " min)" & vbCr & TT("%1 processes could not be balanced."), colProcSorted.Count), MsgBoxStyle.OkOnly)
        End If
        ' The call stack entry added at the start is removed here or at the early return, once per
        ' call.
        oCCallStack.RemoveLast()
        Exit Function
    End Function
    '*************************END****************************
    
    Private Sub lInitColProcAvailable(ByRef colProcSorted As CD_ProcessColl, ByRef colProcAvailable As CD_ProcessColl)
        Dim oTempProcess As CD_Process
        Dim oAlternativeProc As CD_Process
        Dim bCheckedProcessPossible As Boolean
        Dim colAlternativeProcesses As CD_ProcessColl
        Dim bFirstTry As Boolean
        Const sFctName As String = "lInitColProcAvailable"

        oCCallStack.Add(sFctName)
        Do
            ' Cleared on each pass so the second pass does not keep entries from the first.
            colProcAvailable.RemoveAll()
            If Not oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                For Each oTempProcess In colProcSorted
                    If oTempProcess.IsAvailable Then
                        colProcAvailable.AddReference(oTempProcess, -1, False)
                    End If
                Next

            Else
                For Each oTempProcess In colProcSorted
                    If oTempProcess.IsAvailable Then
                        bCheckedProcessPossible = True
                        colAlternativeProcesses = oTempProcess.GetAlternativeProc(Nothing)

                        For Each oAlternativeProc In colAlternativeProcesses

                            ' While bFirstTry is False, a process is taken only if none of its
                            ' alternatives is both unassigned and unavailable.
                            If bFirstTry Then
                                'all processes have to be checked
                            ElseIf oAlternativeProc.oWorkplace Is Nothing And Not oAlternativeProc.IsAvailable Then
                                bCheckedProcessPossible = False
                                Exit For
                            End If
                        Next

                        If bCheckedProcessPossible Then
                            If Not colProcAvailable.IsItem(oTempProcess.sOID) Then
                                colProcAvailable.AddReference(oTempProcess, -1, False)
                            End If

                            'add parallel processes for the case that processes get identical and have to be balanced together
                            For Each oAlternativeProc In colAlternativeProcesses
                                If oAlternativeProc.IsAvailable Then
                                    If Not colProcAvailable.IsItem(oAlternativeProc.sOID) Then
                                        colProcAvailable.AddReference(oAlternativeProc, -1, False)
                                    End If
                                End If
                            Next
                        End If


                    End If
                Next
            End If

            ' Runs at most twice. If the strict pass finds nothing, bFirstTry is set to True and
            ' the second pass skips the alternative check. If the second pass is also empty, the
            ' caller raises error 9889.
            If colProcAvailable.Count = 0 And bFirstTry = False Then
                bFirstTry = True
            Else
                Exit Do
            End If
        Loop
        oCCallStack.RemoveLast()

        Exit Sub

    End Sub
    '*************************END****************************	
	
	Public Function DoAutomaticBalancing(Optional ByRef bAllPRocesses As Boolean = True, Optional ByRef oProVarToBalance As CD_ProductVariant = Nothing, Optional ByRef bWithoutQustions As Boolean = False, Optional ByRef bAddUnbalancedProcs As Boolean = False) As enumReturnValue
		Dim oActualStation As CD_Station
		Dim oProductVariant As CD_ProductVariant
		Dim bDeleteEmptyStationVar_fBAB As Boolean
		Dim bAutoDelTmpStnVar_fBAB As Boolean
		Dim enRet As enumReturnValue
		
        Dim oActStation As CD_Station
		Dim oWorkplace As CD_Workplace
		Dim lNotFullBalancedPV As Integer


        bDeleteEmptyStationVar_fBAB = False 'Initzialization for Warning
        bAutoDelTmpStnVar_fBAB = False
        'use delete empty stations and automatic shelves new type always for new balancing
        If oCDAta.IsNewBalancing() Then
            'remember automatic deletion of empty stations setting
            bDeleteEmptyStationVar_fBAB = oGlobalSettings.bDeleteEmptyStations
            'automatic delete temp stations set to true
            bAutoDelTmpStnVar_fBAB = oGlobalSettings.bAutomaticShelfHandling
            ' Shelf handling and empty-station deletion are forced on for the new balancing. The
            ' saved values are written back after the Try block, which also runs after Exit Try or
            ' an exception.
            oGlobalSettings.bAutomaticShelfHandling = True 'automatic delete temp stations set is activated
            If oFeature.IsPMS Then
                oGlobalSettings.bDeleteEmptyStationsValue = False 'activate new deletion type
            Else
                oGlobalSettings.bDeleteEmptyStationsValue = True 'activate new deletion type
            End If
        End If

        Try
            ' to avoid usability checks
            m_bIsRunning = True
            'get boolean if material or shelves exist for decision if all related mat rel can be assigned
            m_bFixedShelvesExisting = oCDAta.AreFixedShelvesExisting

            ' Without a given variant, preparation unbalances every variant and shows the setting
            ' dialogs. With a variant, only that variant is reset, and only when bAllPRocesses is
            ' True.
            If oProVarToBalance Is Nothing Then
                'prepare Balancing: set the height modify attributes
                enRet = lPrepareAutomaticBalancing(oActualStation, bAllPRocesses, bWithoutQustions, Nothing)
                If enRet <> enumReturnValue.RV_TRUE Then
                    Exit Try
                End If
            Else
                If bAllPRocesses Then
                    'Reset all procs to unbalanced -> logic of eval of machines, apparatus and containers. also to remove unbalanced material
                    oProVarToBalance.collProcessGraph.UnbalanceAll()
                End If
                'find or create next (empty) station after main model
                oActualStation = lCreateOrSelectActualStation(bAllPRocesses, True)
            End If

            'reset heightchange flags
            ResetHeightModAttribs()
            'balance automatically
            If oProVarToBalance Is Nothing Then
                ' Stops at the first variant that does not return RV_TRUE. enRet keeps that value,
                ' and walkways, view update and the consistency check are skipped.
                For Each oProductVariant In oCDAta.colProductVariant
                    enRet = lDoAutomaticBalancing(oActualStation, oProductVariant)
                    If enRet <> enumReturnValue.RV_TRUE Then
                        Exit Try
                    End If
                Next
            Else 'when only a Pv is selected the evaluation for adding is activated or line was extended for a not balanced PV
                If bAllPRocesses Then
                    'once more automatic balancing for all connected unbalanced processes
                    If oFeature.IsAddPVAuto Then
                        oActualStation = lCreateOrSelectActualStation(True, True)
                        enRet = lDoAutomaticBalancing(oActualStation, oProVarToBalance)
                        If enRet <> enumReturnValue.RV_TRUE Then
                            Exit Try
                        End If
                    Else
                        'balances identical processes also back at the stations where other processes are used.
                        enRet = lBalanceIdenticalProcesses(oProVarToBalance)
                        If enRet <> enumReturnValue.RV_TRUE Then
                            Exit Try
                        End If

                        'sort so that the processes are balanced in correct order on the station in case of identical proce
                        For Each oActStation In oCDAta.oLine.collStations
                            For Each oWorkplace In oActStation.collWorkPlace
                                oWorkplace.ReorganizeProcesses(oProVarToBalance.lSequenceNumber)
                            Next
                        Next

                        lNotFullBalancedPV = oProVarToBalance.GetNoOfUnbalancedProcs
                        ' Newly balanced count is the graph size minus the processes still
                        ' unbalanced.
                        MsgBox(gFPrint(TT("%1 identical processes were newly balanced."), oProVarToBalance.collProcessGraph.Count - lNotFullBalancedPV) & vbNewLine & gFPrint(TT("%1 new processes are unbalanced."), lNotFullBalancedPV))
                    End If
                Else
                    enRet = lDoAutomaticBalancing(oActualStation, oProVarToBalance)
                    If enRet <> enumReturnValue.RV_TRUE Then
                        Exit Try
                    End If
                End If
            End If

            'reset the modify flags for all height modify attributes
            ResetHeightModAttribs()

            'calculate walkways
            oCDAta.CalcWalkways()
            oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

            ' The consistency dialog is suppressed when the caller is only adding unbalanced
            ' processes.
            If enRet = enumReturnValue.RV_TRUE And Not bAddUnbalancedProcs Then
                Call dlgShowConsistencyErrors.ShowConsistencyCheckDlg(False)
            End If
            ' Only reached when every step inside the Try succeeded.
            enRet = enumReturnValue.RV_TRUE

        Catch ex As Exception
            gReportErrorEx(ex, False, vbCritical)
            enRet = enumReturnValue.RV_UNDO
        End Try

        'newly copied logic from 23.01.07
        If oCDAta.IsNewBalancing() Then
            'reset automatic deletion of empty stations to original setting if started in new way!!!!!!!
            oGlobalSettings.bDeleteEmptyStationsValue = bDeleteEmptyStationVar_fBAB
            'reset automatically delete temp stations setting to original value
            oGlobalSettings.bAutomaticShelfHandling = bAutoDelTmpStnVar_fBAB
        End If

        oCApp.ShowProgress(False, 0, "", 0, 0, "", "", -10)
        m_bIsRunning = False
        m_bFixedShelvesExisting = True

        DoAutomaticBalancing = enRet
	End Function
    Private Function lPrepareAutomaticBalancing(ByRef oActualStation As CD_Station, _
                                                ByRef bAllPRocesses As Boolean, _
                                                ByRef bWithoutQustions As Boolean, _
                                                Optional ByVal oProVarToBalance As CD_ProductVariant = Nothing) As enumReturnValue

        Dim oProductVariant As CD_ProductVariant
        Dim enRet As enumReturnValue
        Dim dDefaultCycleTimeTMP As Double

        If bAllPRocesses Then
            'Reset all procs to unbalanced -> logic of eval of machines, apparatus and containers. also to remove unbalanced material
            '(It changes dwayTime and therefore also the flow time.)
            For Each oProductVariant In oCDAta.colProductVariant
                ' Unbalancing changes dWayTime and with it the flow time, so it must run before
                ' shelves and stations are reset.
                oProductVariant.collProcessGraph.UnbalanceAll()
            Next
            'Delete all shelves
            lRemoveShelves()
            'Reset all stations to empty
            lResetStationStates()
        End If
        
        'if no main model exists before shift dialog to skip the basic settings
		If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) And bAllPRocesses And Not bWithoutQustions Then
            ' Cancelling the body direction dialog returns RV_UNDO before any station is deleted
            ' or created.
            If oCDAta.ShowBodyDirectionDialog() <> enumReturnValue.RV_TRUE Then
                lPrepareAutomaticBalancing = enumReturnValue.RV_UNDO
                Exit Function
            End If
        End If

        'Empty station deletion code
        'complete deletion (where eliminating an empty station in the last cycle
        'shifts another station ("the fully balanced one") from the previous
        'cycle forward, leaving an empty station that needs to be deleted in the
        'previous cycle).
        oCDAta.oLine.DeleteAllEmptyStations(True)

        'Transform the process times of alternative processes for the default cycle time
        lSetAlternativeProcsTime()

        'If the default cycle time is not defined or if automatic balancing for all processes is done, the process balancing speed levels
        'have to be arranged
        Do
            dDefaultCycleTimeTMP = 0
            ' DoAutomaticBalancing passes Nothing, so the cycle time comes from the main model.
            If Not oProVarToBalance Is Nothing Then
                dDefaultCycleTimeTMP = oProVarToBalance.dDefaultCycleTime
            ElseIf IsSomething(oCDAta.GetMainModel()) Then
                dDefaultCycleTimeTMP = oCDAta.GetMainModel.dDefaultCycleTime
            End If

            ' The dialogs are forced even for partial balancing while no default cycle time
            ' exists. Balancing cannot proceed with a cycle time of 0.
            If bAllPRocesses Or dDefaultCycleTimeTMP = 0 Then
                'Show project settings dialog to define the balancing rules
                If Not oCDAta.ShowProjectSettingDialog() Then
                    Return enumReturnValue.RV_FALSE
                End If

                enRet = lShowSettingsDialog(True)

                If enRet = enumReturnValue.RV_FALSE Then Return enumReturnValue.RV_FALSE
                ' RV_BACK from the settings dialog restarts the loop. It re-reads the cycle time
                ' and shows the project settings dialog again.
                If enRet = enumReturnValue.RV_BACK Then Continue Do

            End If
            Exit Do
        Loop
        'Show station management dialog for the automatic balance if station are existing
        'for power and free because no shift dialog is shown
        If Not oFeature.IsPMS And bAllPRocesses And oCDAta.oLine.collStations.Count > 0 Then
            ' Cancelling station management aborts with RV_UNDO after the settings dialogs were
            ' accepted.
            If Not oCDAta.ShowStationManagementDialog = enumReturnValue.RV_TRUE Then
                Return enumReturnValue.RV_UNDO
            End If
        End If

        'If a balancing is done for all processes always a new single product variant besides the main model will be created with processes for automatic balancing
        oActualStation = lCreateOrSelectActualStation(bAllPRocesses, False)

        enRet = enumReturnValue.RV_TRUE
        Return enRet
    End Function

End Class
