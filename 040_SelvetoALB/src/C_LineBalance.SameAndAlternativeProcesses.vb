' Handles processes that have a counterpart ("same process") in other product variants, or
' alternative processes, when processes are inserted, moved or unbalanced on the line.
' UnbalanceSelectedProcess wraps a process collection in an A_REMOVE_PROCESSES action for the view
' controller. lRemoveProcesses first widens a collection with counterparts and alternatives,
' asking the user where needed, and then removes each process. lInsertStandardProcesses turns each
' standard process into a process of the active model, finds a neighbour for it through
' lMoveProcessesGetReplacedProcess, simulates the placement at the target station and refreshes
' the affected workplaces. The remaining members work out insert positions, compare station order
' across variants, recompute alternative process times and drive material planning per station or
' material area.
Partial Friend Class C_LineBalance
    Implements _CDDataObject

#Region "Ask for same process in the other variants"
    ''' <summary>
    ''' The three Static locals keep their values between calls on the same object. Once "Yes, all"
    ''' or "No, all" has been chosen, the dialog is skipped and the stored answer is returned until
    ''' a call passes bReset = True.
    ''' </summary>
    Private Function AskForMoveSameProcesses(ByVal oProcess As CD_Process, Optional ByVal bReset As Boolean = False) As MsgBoxResult

        ' Starts as No, so a first dialog that returns none of the four buttons gives No.
        Static sAnswer As MsgBoxResult = MsgBoxResult.No
        Static bAskNow As Boolean = False
        Static bShowDialogSameProcs As Boolean = False

        Dim sText As String
        Dim eReturn As enumMsgBoxResult

        ' Both assignments belong to the single-line If, so both "all" flags are cleared only on a
        ' reset.
        If bReset Then bAskNow = False : bShowDialogSameProcs = False

        If Not bAskNow And Not bShowDialogSameProcs Then

            sText = TT("Move of process ") & " <" & oProcess.sNR & " - " & oProcess.sName & ">." & vbCrLf & vbCrLf _
                & TT("Should the same process be moved in the other product variants, too?")

            eReturn = dlgMsgBox.ShowDialog_Renamed(sText, TT("Move process"), enumMsgBoxIcon.MBI_QUESTION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")

            ' The buttons are tested as bit flags in the order 1 to 4, and the first set bit wins.
            ' If no bit is set, sAnswer keeps its value from the previous call.
            If eReturn And enumMsgBoxResult.MBR_BUTTON1 Then
                sAnswer = MsgBoxResult.Yes
            ElseIf eReturn And enumMsgBoxResult.MBR_BUTTON2 Then
                sAnswer = MsgBoxResult.Yes
                ' "Yes, all" sets bAskNow, which suppresses every later dialog and keeps returning
                ' Yes.
                bAskNow = True
            ElseIf eReturn And enumMsgBoxResult.MBR_BUTTON3 Then
                sAnswer = MsgBoxResult.No
            ElseIf eReturn And enumMsgBoxResult.MBR_BUTTON4 Then
                sAnswer = MsgBoxResult.No
                ' "No, all" sets the other suppress flag, so later calls return No without asking.
                bShowDialogSameProcs = True
            End If

        End If

        ' With either flag set, this returns the answer stored by the earlier call that set it.
        AskForMoveSameProcesses = sAnswer

    End Function
#End Region

#Region "lMoveProcessesGetReplacedProcess"
    'Find the replaced (preceding) process for the same process in the other variants.
    Private Function lMoveProcessesGetReplacedProcess(ByVal oProcess As CD_Process, ByVal oReplacedProcess As CD_Process, ByVal oOriginalProcess As CD_Process, ByVal oWorkplace As CD_Workplace, ByVal bInsertAsFirst As Boolean) As CD_Process

        Dim oReplacedProcessINVariant As CD_Process = Nothing
        Dim oTempProcess As CD_Process
        Dim oTempProcess2 As CD_Process
        Dim lMainProcSeq As Integer
        Dim oMainVariant As CD_ProductVariant
        Dim oProcessVariant As CD_ProductVariant
        Dim iSeq As Integer

        'When the preceding process is know in the original variant, 
        'try to find the identical predecessor process in the other variant.
        'i.e. a migration step should have been performed.
        If oReplacedProcess IsNot Nothing Then

            'The replacing process should not be a same process in the same variant
            If oProcess.oProductVariant Is oReplacedProcess.oProductVariant Then
                ' When the replaced process is in the same variant as the moved process, it is
                ' used as the neighbour unchanged.
                lMoveProcessesGetReplacedProcess = oReplacedProcess
            Else

                'Try to find a same process that is migrated in the workplace of the replacing process.
                For Each oTempProcess In oReplacedProcess.GetSameProcsInVariants
                    If oTempProcess.oProductVariant Is oProcess.oProductVariant And oTempProcess.oWorkplace Is oReplacedProcess.oWorkplace Then
                        lMoveProcessesGetReplacedProcess = oTempProcess
                        GoTo END_NO_ERROR
                    End If
                Next
                oTempProcess = Nothing

                'Search appropriate process in the next process after the replaced in the other variant.
                lMainProcSeq = oReplacedProcess.GetSeqInWP
                oProcessVariant = oProcess.oProductVariant
                oMainVariant = oReplacedProcess.oProductVariant
                For iSeq = lMainProcSeq + 1 To oReplacedProcess.oWorkplace.colRelRWList(oReplacedProcess.oProductVariant.sOID).colProcessWorkplace.Count
                    oTempProcess2 = oReplacedProcess.oWorkplace.colRelRWList(oReplacedProcess.oProductVariant.sOID).colProcessWorkplace.Item(iSeq).oProcess
                    oReplacedProcessINVariant = oTempProcess2.GetIdenticalProcessInWorkplace(oProcessVariant, oReplacedProcess.oWorkplace)
                    If IsSomething(oReplacedProcessINVariant) Then
                        lMoveProcessesGetReplacedProcess = oReplacedProcessINVariant
                        GoTo END_NO_ERROR
                    End If
                Next iSeq

                'Get the same previous process. If the previous process in the same variant is an equal one, then
                'find the previous process
                'Search appropriate process in the next process before the replaced in the other variant.
                lMainProcSeq = oReplacedProcess.GetSeqInWP
                ' A predecessor exists only from position 2 onward. Position 1 goes to the branch
                ' below.
                If lMainProcSeq >= 2 Then
                    ' Walks the predecessors from lMainProcSeq - 1 backwards and stops at the first
                    ' one that has an identical process in the workplace.
                    For iSeq = lMainProcSeq - 1 To 1 Step -1
                        oTempProcess2 = oReplacedProcess.oWorkplace.colRelRWList(oReplacedProcess.oProductVariant.sOID).colProcessWorkplace.Item(iSeq).oProcess
                        oReplacedProcessINVariant = oTempProcess2.GetIdenticalProcessInWorkplace(oProcessVariant, oReplacedProcess.oWorkplace)
                        If IsSomething(oReplacedProcessINVariant) Then Exit For
                    Next iSeq
                    ' A predecessor's counterpart was found at position k in its own list. The
                    ' result is the process at k+1, which is the one right after that counterpart.
                    If IsSomething(oReplacedProcessINVariant) Then
                        'Replaced process is in the same workplace of the replace process.
                        lMainProcSeq = oReplacedProcessINVariant.GetSeqInWP
                        If lMainProcSeq < oReplacedProcessINVariant.oWorkplace.colRelRWList(oReplacedProcessINVariant.oProductVariant.sOID).colProcessWorkplace.Count Then
                            lMoveProcessesGetReplacedProcess = oReplacedProcessINVariant.oWorkplace.colRelRWList(oReplacedProcessINVariant.oProductVariant.sOID).colProcessWorkplace.Item(lMainProcSeq + 1).oProcess
                            ' The moved process must not be returned as its own neighbour, so the
                            ' process at k+2 is taken instead. For example, with the counterpart
                            ' at 3 of 4 and item 4 being oProcess, 4 < 4 fails and Nothing is
                            ' returned.
                            If lMoveProcessesGetReplacedProcess Is oProcess Then
                                If lMainProcSeq + 1 < oReplacedProcessINVariant.oWorkplace.colRelRWList(oReplacedProcessINVariant.oProductVariant.sOID).colProcessWorkplace.Count Then
                                    lMoveProcessesGetReplacedProcess = oReplacedProcessINVariant.oWorkplace.colRelRWList(oReplacedProcessINVariant.oProductVariant.sOID).colProcessWorkplace.Item(lMainProcSeq + 2).oProcess
                                Else
                                    lMoveProcessesGetReplacedProcess = Nothing
                                End If
                            Else
                            End If
                        Else
                            ' The counterpart is last in its list, so there is no following
                            ' process to return.
                            lMoveProcessesGetReplacedProcess = Nothing
                        End If
                    Else
                        lMoveProcessesGetReplacedProcess = Nothing
                    End If
                Else
                    'Replaced Process is the first in the workplace
                    If oReplacedProcess.oWorkplace.colRelRWList(oProcess.oProductVariant.sOID).colProcessWorkplace.Count > 0 Then
                        lMoveProcessesGetReplacedProcess = oReplacedProcess.oWorkplace.colRelRWList(oProcess.oProductVariant.sOID).colProcessWorkplace.Item(1).oProcess
                    Else
                        'The replacing process is inserted as first
                        lMoveProcessesGetReplacedProcess = Nothing
                    End If
                End If
            End If
        Else
            'If No replaced process is known, try to find the one that have been last used (can only be done when the process has been
            'balanced previously when dragged.

            'Last replaced process is a process that have been planned in the same workplace at the same time. So we must search
            'in the same workplace for identical processes.
            If bInsertAsFirst Then

                ' No replaced process is known here. In insert-as-first mode, the workplace's list
                ' for the original process's variant is scanned from the front. The first process
                ' that has an identical process in the moved variant, within that process's own
                ' workplace, is returned.
                If IsSomething(oWorkplace) Then

                    oProcessVariant = oOriginalProcess.oProductVariant
                    oMainVariant = oProcess.oProductVariant

                    For iSeq = 1 To oWorkplace.colRelRWList(oOriginalProcess.oProductVariant.sOID).colProcessWorkplace.Count
                        oTempProcess2 = oWorkplace.colRelRWList(oOriginalProcess.oProductVariant.sOID).colProcessWorkplace.Item(iSeq).oProcess
                        oReplacedProcessINVariant = oTempProcess2.GetIdenticalProcessInWorkplace(oMainVariant, oTempProcess2.oWorkplace)

                        If IsSomething(oReplacedProcessINVariant) Then
                            lMoveProcessesGetReplacedProcess = oReplacedProcessINVariant
                            GoTo END_NO_ERROR
                        End If

                    Next iSeq

                    lMoveProcessesGetReplacedProcess = Nothing
                Else
                    'original and new workplace are the same, the new process should be inserted as first.
                    lMoveProcessesGetReplacedProcess = Nothing
                End If
            Else
                'The last process is inserted when the new one should be inserted as last.
                lMoveProcessesGetReplacedProcess = Nothing
            End If
        End If

' Each successful search jumps here after setting the result, so the later searches are skipped.
END_NO_ERROR:

    End Function
#End Region

#Region "DetermineInsertPosition"
    ''' <summary>
    ''' The results are returned through the two ByRef flags, and at most one of them is True. If a
    ''' process was not balanced before, it is never inserted first, and it is inserted last only
    ''' when no replaced process is given.
    ''' </summary>
    Public Sub DetermineInsertPosition(ByVal oProcess As CD_Process, ByVal oReplacedProcess As CD_Process, ByVal oNewWorkplace As CD_Workplace, ByRef bInsertAsFirst As Boolean, ByRef bInsertAsLast As Boolean)
        'Determine the insert position. If oProcess has been balanced previously, then the 'bInsertAsFirst' should be
        'determined depending the stations sequence numbers.
        If oProcess.IsBalanced Then
            ' Moves within one station, or moves with a known replaced process, leave both flags
            ' False.
            If oProcess.oWorkplace.oStation IsNot oNewWorkplace.oStation Then
                ' A move towards a later station inserts as first. For example, moving from
                ' station sequence 2 to station 5 sets bInsertAsFirst. A move from 5 to 2, or
                ' between two stations with equal sequence numbers, inserts as last.
                Dim bOldStationLessThanCurrent As Boolean = IIf(oProcess.oWorkplace.oStation.GetSequenceNumber < oNewWorkplace.oStation.GetSequenceNumber, True, False)
                If oReplacedProcess Is Nothing Then
                    If bOldStationLessThanCurrent Then
                        bInsertAsFirst = True
                        bInsertAsLast = False
                    Else
                        bInsertAsFirst = False
                        bInsertAsLast = True
                    End If
                Else
                    bInsertAsFirst = False
                    bInsertAsLast = False
                End If
            Else
                bInsertAsFirst = False
                bInsertAsLast = False
            End If
        Else
            bInsertAsFirst = False
            If oReplacedProcess Is Nothing Then
                bInsertAsLast = True
            Else
                bInsertAsLast = False
            End If
        End If
    End Sub
#End Region

#Region "SetEnhancedMatPlanningFlags"
    'Set the Enhanced Material Planning flag for all the processes.
    Private Sub SetEnhancedMatPlanningFlags(Optional ByRef colMovedProcess As CD_ProcessColl = Nothing)
        ' One list is reused for every call to ProcessMaterials and is emptied between calls.
        Dim colListAreaMaterials As New ArrayList
        Dim oLeftMA As CD_ContainerArea
        Dim oRightMA As CD_ContainerArea
        Dim oMatRelation As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim eSide As enumSide
        Dim oSTation As CD_Station

        ' The flags are only set in the two "use master" logistics modes. Every other mode leaves
        ' the data untouched.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
            oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then

            For Each oSTation In oCDAta.oLine.collStations
                Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                    ' In station mode, the material relations of the left and right container
                    ' areas are merged and processed together in one call per station.
                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                        oLeftMA = oSTation.oContainerArea(enumSide.S_LEFT)
                        oRightMA = oSTation.oContainerArea(enumSide.S_RIGHT)
                        For Each oMatRelation In oLeftMA.collMatRelation
                            colListAreaMaterials.Add(oMatRelation)
                        Next
                        For Each oMatRelation In oRightMA.collMatRelation
                            colListAreaMaterials.Add(oMatRelation)
                        Next
                        oCDAta.ProcessMaterials(colListAreaMaterials, True, False)
                    ' In material-area mode, each side is processed on its own. The loop covers
                    ' every enumSide value from S_LEFT through S_RIGHT.
                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                        For eSide = enumSide.S_LEFT To enumSide.S_RIGHT
                            oLeftMA = oSTation.oContainerArea(eSide)
                            For Each oMatRelation In oLeftMA.collMatRelation
                                colListAreaMaterials.Add(oMatRelation)
                            Next
                            oCDAta.ProcessMaterials(colListAreaMaterials, True, False)
                            ' The list is emptied so that the next side starts with only its own
                            ' relations.
                            If colListAreaMaterials IsNot Nothing Then colListAreaMaterials.Clear()
                        Next
                End Select

                ' The list is emptied so that the next station does not inherit relations from the
                ' previous one.
                If colListAreaMaterials IsNot Nothing Then colListAreaMaterials.Clear()
            Next
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Returns False as soon as any counterpart in another variant sits in a different workplace
    ''' whose station has a sequence number equal to or greater than the target's. For example, with
    ''' a target station at 4, a counterpart in another workplace of station 4 gives False, while
    ''' one at station 3 keeps True. Counterparts without a workplace are ignored.
    ''' </summary>
    Private Function lCheckProcessInStation_MultiModel(ByRef oWorkplace As CD_Workplace, ByRef oProcess As CD_Process) As Boolean
        lCheckProcessInStation_MultiModel = True
        Dim oTempProcess As CD_Process = oProcess
        For Each oTempProcess In oTempProcess.GetSameProcsInVariants
            If oTempProcess.oWorkplace IsNot Nothing Then
                If oTempProcess.oWorkplace.sOID() <> oWorkplace.sOID() Then
                    If oTempProcess.oWorkplace.oStation.GetSequenceNumber >= oWorkplace.oStation.GetSequenceNumber Then
                        lCheckProcessInStation_MultiModel = False
                        Exit For
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Applies the same station-order test to alternative processes, but only when the
    ''' F_ALTER_OPTION_PROC feature is set. Without that feature the result is always True.
    ''' </summary>
    Private Function lCheckProcessInStation_IsAlternative(ByRef oWorkplace As CD_Workplace, ByRef oProcess As CD_Process) As Boolean
        lCheckProcessInStation_IsAlternative = True
        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
            Dim oTempProcess As CD_Process
            For Each oTempProcess In oProcess.GetAlternativeProc
                If oTempProcess.oWorkplace Is Nothing Then Continue For
                If oTempProcess.oWorkplace.sOID() <> oWorkplace.sOID() Then
                    If oTempProcess.oWorkplace.oStation.GetSequenceNumber >= oWorkplace.oStation.GetSequenceNumber Then
                        lCheckProcessInStation_IsAlternative = False
                        Exit For
                    End If
                End If
            Next
        End If
    End Function

    Public Function IsSameProcessInVariantOk() As Boolean
        Return True
    End Function

    ''' <summary>Input of user: Balance user defined processes</summary>
    Public Property bIsRunning() As Boolean
        Get
            Return m_bIsRunning
        End Get
        Set(ByVal value As Boolean)
            m_bIsRunning = value
        End Set
    End Property

    Public Property bFixedShelvesExisting() As Boolean
        Get
            Return m_bFixedShelvesExisting
        End Get
        Set(ByVal value As Boolean)
            m_bFixedShelvesExisting = value
        End Set
    End Property

    ''' <summary>
    ''' The level reported through _CDDataObject is the constant 8.
    ''' </summary>
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            Return 8
        End Get
    End Property

#Region "Remove processes"
    ''' <summary>
    ''' The call stack entry pushed here is popped at the end. The result is RV_TRUE if at least one
    ''' removal succeeded.
    ''' </summary>
    Private Function lRemoveProcesses(ByVal collProcessToUnbalance As CD_ProcessColl) As enumReturnValue
        oCCallStack.Add("C_LineBalance::lRemoveProcesses")
        lRemoveProcesses = enumReturnValue.RV_FALSE

        Dim oProcess As CD_Process
        ' The collection is extended in place before the loop, so the counterparts and
        ' alternatives the user accepted are removed in the same pass.
        Call lGetSameAndAlternativeProcesses(collProcessToUnbalance)

        For Each oProcess In collProcessToUnbalance
            ' With advanced material planning, the newer removal routine is used with an extra
            ' third flag.
            If oFeature.IsAdvMatPlan Then
                If oProcess.BalanceRemoveProcessNew(False, True, True) = True Then
                    lRemoveProcesses = enumReturnValue.RV_TRUE
                End If
            Else
                If oProcess.BalanceRemoveProcess(False, True) = True Then
                    lRemoveProcesses = enumReturnValue.RV_TRUE
                End If
            End If
        Next

        oCCallStack.RemoveLast()
    End Function
#End Region


    '**************************************'
    ' Name: lGetSameAndAlternativeProcesses
    ' Description: Finds the same and alternative processes of a given processcoll.
    ' Parameters:  Process coll with the processes to check.
    ' Decisions: Question if also the same or alternative processes should
    '            be processed.
    '**************************************
    Private Sub lGetSameAndAlternativeProcesses(ByRef collProcess As CD_ProcessColl)
        Dim i As Integer
        Dim oProcess As CD_Process
        Dim oParallelProc As CD_Process
        Dim MsgRes As Long
        Dim sMessage As String

        ' The For upper bound is read once. Counterparts added during this loop are therefore not
        ' expanded themselves, so only direct counterparts of the original processes are offered.
        For i = 1 To collProcess.Count
            oProcess = collProcess.Item(i)

            For Each oParallelProc In oProcess.GetSameProcsInVariants
                ' Processes already in the collection, matched by sOID, and unbalanced ones are
                ' skipped. This prevents duplicates and pointless questions.
                If Not collProcess.IsItem(oParallelProc.sOID) And oParallelProc.IsBalanced() Then
                    ' With bMoveIdenticalProcess set, the user is asked for each counterpart.
                    ' Otherwise every balanced counterpart is added without asking.
                    If oGlobalSettings.bMoveIdenticalProcess Then
                        sMessage = TT("Unbalance of process") & " <" & oProcess.sNR & " - " & oProcess.sName & ">." & vbCrLf _
                                & TT("Should the same process be unbalanced in the other product variants, too?")
                        MsgRes = MsgBox(sMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TT("Unbalance"))
                    Else
                        MsgRes = MsgBoxResult.Yes
                    End If

                    If MsgRes = MsgBoxResult.Yes Then
                        collProcess.AddReference(oParallelProc)
                    End If
                End If
            Next
        Next

        ' This second pass reads Count again, so counterparts added in the first pass also have
        ' their alternatives offered.
        For i = 1 To collProcess.Count
            oProcess = collProcess.Item(i)

            ' Alternatives are not offered while the balancing view shows maximum time.
            If Not oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then
                For Each oParallelProc In oProcess.GetAlternativeProc
                    If Not collProcess.IsItem(oParallelProc.sOID) And oParallelProc.IsBalanced() Then
                        sMessage = TT("Unbalancing of alternative Process '%1':") & vbNewLine _
                                    & TT("Should the alternative Process '%2' be unbalanced, too?")

                        ' The two placeholders are filled with the process name and the
                        ' alternative's name.
                        sMessage = gFPrint(sMessage, New Object() {oProcess.sName, oParallelProc.sName})
                        MsgRes = MsgBox(sMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TT("Unbalance"))

                        If MsgRes = MsgBoxResult.Yes Then
                            collProcess.AddReference(oParallelProc)
                        End If
                    End If
                Next
            End If
        Next
    End Sub


#Region "lSetAlternativeProcsTime"
    'Alternative processes: replace the sum of alternative
    'processes by the processes (i.e. calculate the time for alternative processes)
    'Set the OccupancyTime% to 0 for alternative or unused processes, 
    'so they cannot be selected for the gantt diagramm.
    Private Sub lSetAlternativeProcsTime()
        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant

        'Alter processes: Reset time to original time
        For Each oProductVariant In oCDAta.colProductVariant
            ' Every process in every variant is reset before any process sets its alternative time
            ' again, so the second pass always starts from reset values across all variants.
            For Each oProcess In oProductVariant.collProcessGraph
                oProcess.ResetAlternativeProcsTime()
            Next
        Next

        For Each oProductVariant In oCDAta.colProductVariant
            For Each oProcess In oProductVariant.collProcessGraph
                oProcess.SetAlternativeProcsTime()
            Next
        Next

    End Sub
#End Region

#Region "ionoCD_Process"

    ''' <summary>
    ''' An empty collection produces no action and leaves the view controller untouched.
    ''' </summary>
    Public Sub UnbalanceSelectedProcess(ByVal collProcessToUnbalance As CD_ProcessColl)

        Dim oAction As New CD_Action
        ' Set objects
        If collProcessToUnbalance.Count > 0 Then
            oAction.eAction = enumAction.A_REMOVE_PROCESSES
            oAction.oObject = oCBalancing
            oAction.oObject2 = collProcessToUnbalance
            oCViewController.Modify(oAction)
        End If
        oAction = Nothing
    End Sub
#End Region

#Region "Process is balanced from standard processes"
    'Set the assing mode and call the unbalanced process function
    Private Function lInsertStandardProcesses(ByRef collProcess As Object, ByRef oReplacedProcess As CD_Process, ByRef oNewWorkplace As CD_Workplace) As enumReturnValue

        Dim oPatternProcess As CD_Process
        Dim oOriginalProcess As CD_Process
        Dim bInsertAsFirst As Boolean
        Dim bProcessSimulated As Boolean = False
        Dim bAnyProcessSimulated As Boolean = False
        Dim oStdProc As CD_StandardProcess
        Dim colListStandardProcesses As New List(Of CD_StandardProcess)
        Dim collProcessAffected As New CD_ProcessColl
        Dim colStationAffected As New CD_StationColl
        Dim oModel As New CD_ProductVariant
        Dim oTempStation As CD_Station
        Dim lCounter As Long
        Dim oWorkplace As CD_Workplace

        oModel = oCDAta.GetActiveModel

        ' The caller must pass a List(Of CD_StandardProcess). Any other type makes DirectCast
        ' throw.
        colListStandardProcesses = DirectCast(collProcess, List(Of CD_StandardProcess))

        If IsSomething(colListStandardProcesses) = True Then
            For Each oStdProc In colListStandardProcesses
                oPatternProcess = New CD_Process
                ' Each standard process becomes a new process of the active model before it is
                ' placed.
                oPatternProcess = oStdProc.CreateCD_Process(oModel)

                If bInsertAsFirst Then
                    oOriginalProcess = oPatternProcess
                End If

                ' Finds the process to place the new one against, using the caller's replaced
                ' process and target workplace.
                Dim oMovedProcess As CD_Process = lMoveProcessesGetReplacedProcess(oPatternProcess, oReplacedProcess, oOriginalProcess, oNewWorkplace, bInsertAsFirst)

                'Unbalanced process should not be planned before the predecessor.
                bProcessSimulated = oNewWorkplace.oStation.SimMoveOneUnbalancedProcess(oPatternProcess, oMovedProcess, oNewWorkplace, colStationAffected, collProcessAffected)

                If bProcessSimulated Then
                    For Each oTempStation In colStationAffected
                        lCounter = 1
                        For Each oWorkplace In oTempStation.collWorkPlace
                            ' Each workplace of an affected station is updated. The second
                            ' argument is False only for the last workplace in the station; with 3
                            ' workplaces it is True, True, False.
                            oWorkplace.UpdateAfterBalance(False, IIf(lCounter = oTempStation.collWorkPlace.Count, False, True))
                            lCounter += 1
                        Next
                    Next
                End If
                ' The view controller is told about each inserted process, one by one.
                If bProcessSimulated Then oCViewController.Submit(oPatternProcess, enumHint.H_INSERT)
                If bProcessSimulated Then bAnyProcessSimulated = True
            Next
        End If

        ' The result is RV_TRUE if any standard process in the list was inserted. An empty list gives
        ' RV_FALSE.
        If bAnyProcessSimulated Then
            lInsertStandardProcesses = enumReturnValue.RV_TRUE
        Else
            lInsertStandardProcesses = enumReturnValue.RV_FALSE
        End If

    End Function
#End Region

    Private Function lShowMoreContainers(ByRef oOutsideCorner As CD_OutsideCorner, ByRef eDirection As enumDirection)

        ' With no outside corner given, the function returns without setting a result. Otherwise
        ' it returns RV_TRUE only when another page of containers could be shown in eDirection,
        ' and then the corner is also submitted for a view update.
        If IsSomething(oOutsideCorner) Then
            If oOutsideCorner.ShowContainersInNextPage(eDirection) Then
                oCViewController.Submit(oOutsideCorner, enumHint.H_UPDATE)
                lShowMoreContainers = enumReturnValue.RV_TRUE
            Else
                lShowMoreContainers = enumReturnValue.RV_FALSE
            End If
        End If
    End Function

End Class
