Partial Friend Class C_LineBalance
    Implements _CDDataObject

    Private Const m_rLevel As Single = 8
    Private m_bIsRunning As Boolean
    Private m_bFixedShelvesExisting As Boolean


#Region "Helper Functions"

    Private Function lBalanceIdenticalProcesses(ByRef oProVarToBalance As CD_ProductVariant) As modMain.enumReturnValue

        'The method checks all operations with more than one station (using GetSameProcsInVariants) and puts the operations together to save money (less equipment needs to be used)
        'The logic of the method is as follows: it searched for all products variants that have identical processes. Then it sets the highest priority process to the workplace of all products.
        'During the creation of shelves and height-balancing, only the workplace of the Iop-process with the highest priority is used
        'During the detemination of the drift, only the drift of the workplace with the hightest priority is considered

        Dim lCnt As Short
        Dim colLinkedProcs As CD_ProcessColl
        Dim oProc As CD_Process
        Dim oProcessWithHighestPrio As CD_Process

        oCCallStack.Add("CD_LineBalancing::lBalanceIdenticalProcesses")

        On Error GoTo ErrorHandler
        lBalanceIdenticalProcesses = enumReturnValue.RV_TRUE

        For Each oProcessToCheck As CD_Process In oProVarToBalance.collProcessGraph
            ' lCnt records the step reached, and the error report prints it.
            lCnt = 10 'for errorhandling
            colLinkedProcs = oProcessToCheck.GetSameProcsInVariants
            If colLinkedProcs.Count > 0 Then
                lCnt = 20
                oProcessWithHighestPrio = Nothing

                'find the process with the highest priority
                For Each oProc In colLinkedProcs
                    ' Priority order: the process in the main variant first, then the checked
                    ' process itself if it is in the list, then the first linked process.
                    If oProc.oProductVariant.bMainVariant Then
                        oProcessWithHighestPrio = oProc
                        Exit For
                    End If
                Next oProc

                'first check if original process is in collection
                If oProcessWithHighestPrio Is Nothing Then
                    For Each oProc In colLinkedProcs
                        If oProc.sOIDReal = oProcessToCheck.sOIDReal Then
                            oProcessWithHighestPrio = oProc
                            Exit For
                        End If
                    Next oProc
                End If

                'if process with highest prio not set already take first one from collection
                'example: In all other variants the linked processes of oProcessToCheck are assigned to new workplaces. Later some linked processes might exist for which no process exists in the main variant
                'then take the first process of the collection
                If oProcessWithHighestPrio Is Nothing Then
                    For Each oProc In colLinkedProcs
                        oProcessWithHighestPrio = oProc
                        Exit For
                    Next oProc
                End If
                lCnt = 30

                ' This is never Nothing here. The collection is non-empty, so the last fallback
                ' always picks an element, although the process may still have no workplace.
                Dim oWP As CD_Workplace = oProcessWithHighestPrio.oWorkplace
                lCnt = 31

                'bForce: this option must be switch off, as otherwise variable-processtypes would always take the same free-place
                If Not oWP Is Nothing Then
                    ' oProc still holds the chosen process here, because every loop that assigns
                    ' oProcessWithHighestPrio leaves with Exit For while oProc points at that same
                    ' element.
                    oWP.AddProcess(oProcessToCheck, oProc.GetSeqInWP, oProc.GetStartTime, False, , , True)
                End If
                lCnt = 32
            End If
        Next oProcessToCheck

        lCnt = 33
        'end of program
ErrorHandler:
        ' Success also falls through to this label, with Err.Number 0, so only a real error turns
        ' the result into RV_UNDO.
        If Err.Number Then
            lBalanceIdenticalProcesses = enumReturnValue.RV_UNDO
            gReportError(gFPrint("CD_LineBalancing::lBalanceIdenticalProcesses, Step %1", lCnt), Err.Number, Err.Description, False)
        End If
        ' The progress bar is reset on both the success and the error path.
        oCApp.ShowProgress(False) 'Reset ProgressBar!
        oCCallStack.RemoveLast()
        'end of program
    End Function

    ''' <summary>
    ''' Checks for a given workplace and proc which fits in how uch material do we need
    ''' </summary>
    ''' <param name="oWorkplace">Parameter must be S_LEFT or S_RIGHT in order to know bE1OP1M or bE2OP1M! Don;t pass OP1EL or E1OP1M in here</param>
    ''' <param name="oProc"></param>
    ''' <param name="eContainerAreaSide"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function lCheckProcessInStation_ContainerArea(ByRef oWorkplace As CD_Workplace, ByRef oProc As CD_Process, ByRef eContainerAreaSide As enumSide) As Boolean

        ' Returns: bool oK

        'Method checks the possibility to pass a given CD_ContainerBunch-object into the Workplace
        'it copies the functionality of CD_ContainerArea::AddContainerBunch but doesn't execute
        'the scripts to pass the container. This is just calculated and output is given back
        'as return-value

        'The logic to calculate in case the workplace is in the FEEDING-station, for whcih "lCheckFingProcess_ContainerArea" is used

        Dim oContainerArea As CD_ContainerArea
        Dim rAvailableSpace As Double


        ' The side is written back to the caller before any early exit, so it is set even when the
        ' process has no material.
        eContainerAreaSide = oWorkplace.GetContainerAreaSide()

        ' Processes without material, or planned through their master process, need no space and
        ' always count as fitting.
        lCheckProcessInStation_ContainerArea = True
        'just check if current proc has materials, if not, then we don't need to check if we would have enough place for it
        If oProc.HasMaterial() = False Then Exit Function
        If oProc.bUseMasterProcessForMaterialPlanning Then Exit Function

        oContainerArea = oWorkplace.oStation.oContainerArea(eContainerAreaSide)
        ' The free length is measured on the station geometry minus the locked length, not on the
        ' container area's own length.
        rAvailableSpace = oContainerArea.oStation.pGeometry.Length - oContainerArea.GetOverallLockLength()

        ' A bunch longer than the whole area can never fit by length, so it is accepted as soon as
        ' the station has any unlocked length left.
        If oProc.oContainerBunch.GetLength() > oContainerArea.pGeometry.Length Then
            lCheckProcessInStation_ContainerArea = rAvailableSpace > 0
        Else
            ' With no containers yet, a plain length comparison is enough. Otherwise the area's
            ' own placement logic decides whether the bunch fits.
            If oContainerArea.GetContainerQuantity() = 0 Then
                lCheckProcessInStation_ContainerArea = (rAvailableSpace - oProc.oContainerBunch.GetLength()) >= 0
            Else
                lCheckProcessInStation_ContainerArea = oContainerArea.AddContainerBunch(oProc.oContainerBunch, True)
            End If

            Dim oMatRel As CD_MaterialRelation
            'sonst checken ob es reinpasst, evt. noch nebeneinander stellen!
            For Each oMatRel In oProc.oContainerBunch.collMaterialRelation
                If oMatRel.bIsContainer Then
                    If oMatRel.HasContainer Then
                        If oMatRel.GetTotalWidth() > oContainerArea.pGeometry.Width Then
                            oMatRel.RecalcMaterialAreaSize()
                        End If
                    End If
                End If

            Next oMatRel

        End If

        'End of check for length is longer than width

    End Function

    'Note: no stack-functions inside to save time!
    Private Function lDAB_ChangeHeight(ByRef oActualStation As CD_Station, ByVal bCheckHeight As Boolean, ByVal lLevelChangedTime As Integer) As Integer
        Dim bAtLeastoOneStationLocked As Boolean
        Dim oWorkplace As CD_Workplace
        'If the station shall not be modified (command-parameter) we set the lLevelChangedTime to 1000, so that no height-changes are executed

        If bCheckHeight Then
            If oActualStation.IsEmpty Then
                ' Only empty stations advance the counter, and it is returned so the caller can
                ' keep counting across stations.
                lLevelChangedTime = lLevelChangedTime + 1

                'change height only if:                 if no workplace is locked
                'OK 990826, HQ Comment
                bAtLeastoOneStationLocked = False
                For Each oWorkplace In oActualStation.collWorkPlace
                    If oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                        bAtLeastoOneStationLocked = True
                        Exit For
                    End If
                Next oWorkplace

                ' A single locked workplace blocks the height change for the whole station.
                If Not bAtLeastoOneStationLocked Then   'Chaange Height No Locked (TimeStep)
                    lChangeStationHeight(oActualStation)
                End If
            End If
        Else
            ' This must stay above the minimum time between height changes so that no height
            ' change is triggered while heights are not checked.
            lLevelChangedTime = 1000         'make lLevelChangedTime>modMain.oGlobalSettings.lMinTimeBetweenHeightChanges
        End If
        Return lLevelChangedTime
    End Function

    Private Sub lDAB_SetHeight(ByRef oActualStation As CD_Station, ByRef colProcSorted As CD_ProcessColl, ByRef bCreateNewSta As Boolean, ByVal bCheckHeight As Boolean)
        'If we come here, we always have a processed block, a processed station and a different side
        Dim eStaHeight As enumStationHeight
        Dim oWorkplace As CD_Workplace
        Dim bAtLeastoOneStationLocked As Boolean
        Dim oTestStation As CD_Station


        oCCallStack.Add("lDAB_SetHeight")
        'Change Height after processing each Block
        If bCreateNewSta Then        '1
            If bCheckHeight Then        '2
                bAtLeastoOneStationLocked = False
                'OK 990826, HQ Comment
                For Each oWorkplace In oActualStation.collWorkPlace
                    If oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                        bAtLeastoOneStationLocked = True
                        Exit For
                    End If
                Next oWorkplace

                ' The height is only set once, while still undefined, and never on a station with
                ' a locked workplace.
                If Not bAtLeastoOneStationLocked And oActualStation.oHeight.bNotDefined Then   'SetHeight

                    eStaHeight = lDetermineStationHeight(oTestStation, oActualStation, colProcSorted)
                    oActualStation.oHeight.SetHeight(eStaHeight)

                End If
            End If      '2
            ' This is reset even when heights are not checked, and the caller sees it because it
            ' is passed ByRef.
            bCreateNewSta = False       'Reset Station_Flag After CheckingHeightChanges

        End If      '1
        oCCallStack.RemoveLast()
    End Sub

    'Helper Function to calculate Drift in lRunInitialSetup, when only one block IS involved
    'can be called at two locations: 'Initial Setup: Determine Block Height after each block

    Private Sub lDAB_UpdateDrift(ByRef oActualStation As CD_Station)

        Dim lLockStat As Boolean, bIgnoreElse As Boolean
        Dim oWorkplace As CD_Workplace

        oCCallStack.Add("lDAB_UpdateDrift")

        If oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) Then
            bIgnoreElse = False
            lLockStat = False
            For Each oWorkplace In oActualStation.collWorkPlace
                ' Drift is updated on every workplace whatever its lock state.
                oWorkplace.UpdateDrift(False)

                'calculate Drift above ONLY if the user doesn't require automatic Setting of Drift, that can be found with Option:
                If oWorkplace.LockStatus = enumLockStatus.SS_DRIFT And Not bIgnoreElse Then
                    lLockStat = True
                ElseIf oWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT And Not bIgnoreElse Then
                    lLockStat = True
                Else
                    lLockStat = False
                    bIgnoreElse = True
                End If
            Next oWorkplace
        End If

        oCCallStack.RemoveLast()

    End Sub

    Private Sub lRemoveShelves()


        Dim oContainerArea As CD_ContainerArea
        Dim oMatRel As CD_MaterialRelation
        Dim oShelf As CD_Shelf
        Dim oStation As CD_Station
        Dim eSide As enumSide
        Dim bIsRemoved As Boolean

        For Each oStation In oCDAta.oLine.collStations
            'remove Shelves from collection (if the casll="" then shelves will be removed from variants)
            'remove left shelves
            For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                If oMatRel.bIsShelf Then
                    oShelf = oMatRel.oShelf
                    ' The shelf is emptied and its relation removed from the area before the shelf
                    ' leaves the global shelf collection, which is keyed by its sOID.
                    oShelf.RemoveAll()
                    oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID)
                    oCDAta.collShelves.Remove(oShelf.sOID)
                End If
            Next oMatRel
            'remove right shelves
            For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                If oMatRel.bIsShelf Then
                    oShelf = oMatRel.oShelf
                    oShelf.RemoveAll()
                    oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID, , False)
                    oCDAta.collShelves.Remove(oShelf.sOID)
                End If
            Next oMatRel
        Next oStation
    End Sub

    'reset all processes in stations and the stations
    Private Sub lResetStationStates()
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace

        For Each oStation In oCDAta.oLine.collStations
            If True Then
                oStation.Processtype = enumStationType.ST_NOTHING
            End If
            For Each oWorkplace In oStation.collWorkPlace
                ' With empty-station deletion on, even manually locked workplaces are reopened.
                ' Otherwise manual locks survive the reset.
                If oGlobalSettings.bDeleteEmptyStations Then
                    If Not oWorkplace.LockStatus = enumLockStatus.SS_OPEN Then
                        oWorkplace.LockStatus = enumLockStatus.SS_OPEN
                    End If
                Else
                    If Not oWorkplace.LockStatus = enumLockStatus.SS_OPEN And _
                        Not oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                        oWorkplace.LockStatus = enumLockStatus.SS_OPEN
                    End If

                End If
                oWorkplace.SetData("", Nothing, enumLockStatus.SS_NOTHING, -1, -1, 1, 0, CType(-1, enumSide), True)
            Next oWorkplace
            ' start drift from start of station
            oStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = 0
            oStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = 0
            oStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = 0
            oStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = 0
        Next oStation

    End Sub

    'bAllProcesses, and the user want to insert a product variant
    'create the first station or
    Private Function lCreateOrSelectActualStation(ByVal bAllPRocesses As Boolean, ByVal bAddVariant As Boolean) As CD_Station
        Dim oActualStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim i As Integer
        Dim bHasProcess As Boolean

        ' An empty line always gets a new station, whatever the flags are.
        If oCDAta.oLine.collStations.Count = 0 Then
            Return oCDAta.oLine.InsertStation("", "", Nothing, -1, True, False, False)

        ElseIf bAllPRocesses Then
            ' Collections are 1-based, so Item(1) is the first station.
            lCreateOrSelectActualStation = oCDAta.oLine.collStations.Item(1)
            'exit function!
        Else

            For i = oCDAta.oLine.collStations.Count To 1 Step -1
                oActualStation = oCDAta.oLine.collStations.Item(i)

                bHasProcess = False
                For Each oWorkplace In oActualStation.collWorkPlace
                    If oWorkplace.HasProcess(True, "") Then
                        bHasProcess = True
                        Exit For
                    End If
                Next oWorkplace

                If bHasProcess Then Exit For
            Next i

            ' A Step -1 loop that runs to completion leaves i at 0. For example, with three
            ' stations and none holding a process, i ends as 0, while Exit For keeps i at the
            ' index of the last station that has a process.
            If i = 0 Then       'no workplace has processes

                Return oCDAta.oLine.InsertStation("", "", Nothing, -1, True, False, False)
            Else
                Return oCDAta.oLine.collStations(i)
            End If


        End If

    End Function

    Private Sub ResetHeightModAttribs()

        Dim oStation As CD_Station
        Dim i As Integer

        For i = oCDAta.oLine.collStations.Count To 1 Step -1
            oStation = oCDAta.oLine.collStations(i)
            ' Only stations whose height is still undefined may be changed by auto-balancing, and
            ' each change counter restarts at 0.
            oStation.oHeight.bCanBeModifiedByAutoBalancing = oStation.oHeight.bNotDefined
            oStation.oHeight.lNumChanged = 0
        Next i

    End Sub
#End Region

    Private Function eClass() As enumClassType Implements _CDDataObject.eClass
        Return enumClassType.CT_STATION
    End Function

    Private Function sName() As String Implements _CDDataObject.sName
        Return ""
    End Function

    Private Function sOID() As String Implements _CDDataObject.sOID
        Return ""
    End Function

    Private Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        Return ""
    End Function

End Class
