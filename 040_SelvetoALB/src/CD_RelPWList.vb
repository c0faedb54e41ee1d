' Keeps, for one workplace and one product variant, the ordered list of process-workplace
' relations and everything that depends on it. Adding or removing a process updates the station
' process type, container placement, tool reference counts and the view. The list also yields net,
' gross, idle, value-adding and ergonomic times, plus a walkway routed around occlusion graphs.
' The Sim methods reschedule by setting a process's absolute start through SimMoveMyself and
' storing it relative to the workplace start. They then cascade: SimMoving recurses down the rest
' of the list, and linked or Mehrmann processes are re-placed through other workplaces' lists in
' the same station.
Option Strict Off
Option Explicit On

Imports Lassalle
Imports Lassalle.Flow
Imports GeometryLibrary
Imports Graph
Imports Router
Imports Selveto
Imports Selveto.base
Imports Selveto.flo
Imports Selveto.CostEstimation
Imports Selveto.APS


''' <summary>
''' One instance belongs to a single workplace (oWorkplace) and a single variant. Other code reaches
''' the list for a variant through the workplace's GetRWPListBysOID with the variant OID, as the Sim
''' methods below do.
''' </summary>
Friend Class CD_RelPWList

    ''' <summary>
    ''' The variant whose processes this list holds. Its cycle time drives GetStartTime and
    ''' GetIdleTime, and Clone looks up the matching variant by its OID in the cloned data.
    ''' </summary>
    Private mvaroProductVariant As CD_ProductVariant
    ''' <summary>
    ''' The owning workplace. Many methods dereference it and its station without a check, so it
    ''' must be assigned before use; TearDown clears it.
    ''' </summary>
    Public oWorkplace As CD_Workplace

    ''' <summary>
    ''' Relations in workplace order. The 1-based index is the sequence number that
    ''' GetSequenceNumber returns for a process, and the last item is read as the process that ends
    ''' the workplace's work.
    ''' </summary>
    Private mvarcolProcessWorkplace As New CDR_ProcessWorkplaceCol
    Private m_collWalkwayPoints As New CD_WalkwayPointColl() 'Contains the determined way points and the process they belong to
    ''' <summary>
    ''' When True, CalcWalkway rebuilds the per-process walkway length list; CalcWalkway resets it
    ''' to False after a pass over a non-empty list.
    ''' </summary>
    Private m_currentStation As Boolean = False

    Private Const CLASS_NAME As String = "CD_RelPWList"

    ''' <summary>
    ''' Clone replaces this with a cloned point collection, while CalcWalkway clears and refills the
    ''' current one in place.
    ''' </summary>
    Public Property collWalkwayPoints() As CD_WalkwayPointColl
        Get
            Return m_collWalkwayPoints
        End Get
        Set(ByVal value As CD_WalkwayPointColl)
            m_collWalkwayPoints = value
        End Set
    End Property

    Friend Property oProductVariant() As CD_ProductVariant
        Get
            Return mvaroProductVariant
        End Get
        Set(ByVal value As CD_ProductVariant)
            mvaroProductVariant = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by reference. The Sim methods of other lists read this collection directly after
    ''' fetching the list through its workplace.
    ''' </summary>
    Friend Property colProcessWorkplace() As CDR_ProcessWorkplaceCol
        Get
            Return mvarcolProcessWorkplace
        End Get
        Set(ByVal value As CDR_ProcessWorkplaceCol)
            mvarcolProcessWorkplace = value
        End Set
    End Property


    ''' <summary>
    ''' Detaches oProcess from this list and undoes its side effects. It returns False without
    ''' changes if oProcess is Nothing or not in the list. After a successful removal a view update
    ''' is submitted for this workplace and bSimRemoved is set, so the Sim methods skip the process
    ''' until AddProcess clears the flag again.
    ''' </summary>
    Public Function RemoveProcess(ByVal oProcess As CD_Process, Optional ByRef bUpdateWP As Boolean = False) As Boolean

        Dim lSeqNo As Integer
        Dim oWP As CD_Workplace
        Dim bRemovingSuccessfully As Boolean
        Dim oTool As CD_Tool
        Dim index As Integer
        Dim dictTempIDExist As Dictionary(Of Integer, String)
        Dim sWPSeqNo As String
        Dim strKey As String
        Dim oStationTool As CDR_ToolStation
        Dim oData As _CDDataObject
        Dim oHint As modMain.enumHint

        bRemovingSuccessfully = True

        If oProcess Is Nothing Then
            RemoveProcess = False
            GoTo Leave
        End If

        lSeqNo = GetSequenceNumber(oProcess)

        If lSeqNo <> -1 Then
            ' Recorded before the relation is removed, because the station type check and the tool
            ' bookkeeping below navigate through oOldWorkplace.
            oProcess.oOldWorkplace = oProcess.oWorkplace
            'remove the Process from this workplace
            mvarcolProcessWorkplace(lSeqNo).oProcess.oWorkplaceRelation = Nothing
            mvarcolProcessWorkplace.Remove(lSeqNo)
            oWorkplace.SetDirty(True)

            ' This runs after the removal, so this workplace only counts its remaining processes.
            ' If no workplace of the station still has a process, the station's type goes back to
            ' ST_NOTHING and AddProcess picks it again from the next process's bAuto.
            For Each oWP In oProcess.oOldWorkplace.oStation.collWorkPlace
                If oWP.HasProcess(True) Then
                    bRemovingSuccessfully = False
                End If
            Next

            ' Changing the processtype if we remove the last process
            If bRemovingSuccessfully Then
                oProcess.oOldWorkplace.oStation.Processtype = enumStationType.ST_NOTHING
            End If

            If oWorkplace.HasProcess(True) = False Then oWorkplace.eContainerAreaSide = enumSide.S_NOTHING

            ' Optional rebalance. RemoveAllProcesses and the Sim methods pass False;
            ' RemoveAllProcesses updates once at the end instead.
            If bUpdateWP Then oWorkplace.UpdateAfterBalance()

            oData = oWorkplace
            oHint = enumHint.H_UPDATE
            oCViewController.Submit(oData, oHint)

            For Each oTool In oProcess.dictTools.Values
                ' Tool usage is reference counted per workplace: a count above 1 is just
                ' decremented. At 1 the entry is dropped and the station's tool entries for this
                ' tool at this workplace's sequence number are marked unused. A tool shared by two
                ' processes therefore stays used until both are removed.
                If oProcess.oOldWorkplace.oRelWpTool.dictToolUsed.ContainsKey(oTool.sOID) Then

                    If oProcess.oOldWorkplace.oRelWpTool.dictToolUsed(oTool.sOID) > 1 Then
                        oProcess.oOldWorkplace.oRelWpTool.dictToolUsed(oTool.sOID) -= 1
                    Else
                        oProcess.oOldWorkplace.oRelWpTool.dictToolUsed.Remove(oTool.sOID)
                        dictTempIDExist = New Dictionary(Of Integer, String)
                        sWPSeqNo = oWorkplace.lSequenceNumber
                        index = 0

                        For Each strKey In oWorkplace.oStation.colTools.Keys
                            ' Matching is by tool OID plus workplace sequence number, the same key
                            ' AddProcess uses when it creates or reactivates station tool entries.
                            oStationTool = oWorkplace.oStation.colTools(strKey)
                            If oStationTool.oTool.sOID = oTool.sOID And oStationTool.sWPSequenceNumber = sWPSeqNo Then
                                oWorkplace.oStation.colTools(strKey).bUsed = False
                                ' remember temp id
                                If oCDataMan.IsTempID(strKey) Then
                                    dictTempIDExist.Add(index, strKey)
                                    index += 1
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            RemoveProcess = True
            oProcess.bSimRemoved = True
        Else
            RemoveProcess = False
        End If

Leave:

    End Function


    ''' <summary>
    ''' With a process, returns its 1-based position found by OID comparison, or -1 when absent;
    ''' RemoveProcess and SimRemovePro use -1 as the not-found signal. Without a process it returns
    ''' the position of this workplace within its station instead, so the two forms answer different
    ''' questions.
    ''' </summary>
    Public Function GetSequenceNumber(Optional ByRef oProcess1 As CD_Process = Nothing) As Integer

        Dim oProcessWorkplace As CDR_ProcessWorkplace
        Dim i As Integer
        Dim iMax As Integer

        GetSequenceNumber = -1
        If IsSomething(oProcess1) Then
            iMax = mvarcolProcessWorkplace.Count
            For i = 1 To iMax
                oProcessWorkplace = mvarcolProcessWorkplace(i)
                If oProcessWorkplace.oProcess.sOID = oProcess1.sOID() Then
                    Return i
                End If
            Next
        Else
            Return oWorkplace.oStation.GetSequenceNumber(oWorkplace)
        End If

    End Function


    'if someone calls this function you have to balanced all processes again for the product variant!!!
    Public Sub RemoveAllProcesses()
        ' Removes through RemoveProcess with bUpdateWP False, so the workplace is rebalanced by a
        ' single UpdateAfterBalance at the end rather than once per process.
        Dim oProcess As CDR_ProcessWorkplace

        For Each oProcess In colProcessWorkplace
            RemoveProcess(oProcess.oProcess, False)
        Next

        oWorkplace.UpdateAfterBalance()

    End Sub


    ''' <summary>
    ''' Average of GetErgoWeight over the processes in the list, or 0 for an empty list; for
    ''' example, weights 0.2 and 0.4 give 0.3. GetErgoString maps this average to a letter.
    ''' </summary>
    Public Function GetErgomicValue() As Double
        Dim i As Integer
        Dim dSumme As Double
        Dim dErgoValue As Double
        Dim oProcess As CD_Process
        Dim oProcRel As CDR_ProcessWorkplace

        i = colProcessWorkplace.Count
        dErgoValue = 0.0#

        For Each oProcRel In colProcessWorkplace
            oProcess = oProcRel.oProcess
            dSumme = dSumme + oProcess.GetErgoWeight
        Next

        If i <> 0 Then
            dErgoValue = dSumme / i
        End If

        Return dErgoValue
    End Function

    ''' <summary>
    ''' Without a process, returns the absolute start of this workplace's work: (station sequence
    ''' number - 1) times the workplace cycle time for the variant. For example, station 3 with
    ''' cycle 60 gives 120. With a process, returns the stored dStartTime of its relation, which the
    ''' Sim methods keep relative to the workplace start.
    ''' </summary>
    Public Function GetStartTime(Optional ByRef oProcess As CD_Process = Nothing) As Double
        Dim oProcessWorkplace As CDR_ProcessWorkplace
        If oProcess Is Nothing Then
            GetStartTime = CDbl((oWorkplace.oStation.GetSequenceNumber()) - 1) * oWorkplace.dCycleTime(mvaroProductVariant)
        Else
            Dim lSeqNo As Short
            lSeqNo = GetSequenceNumber(oProcess)
            oProcessWorkplace = colProcessWorkplace.Item(lSeqNo)
            GetStartTime = oProcessWorkplace.dStartTime
            Exit Function

        End If
    End Function

    'If above = -1, Add the Process After the last one in List
    'IF lBeforePosition <> -1 insert with this position but after first step
    'Called by: ReorganizeProcessesInVariant with Param: 1
    Public Function AddProcess( _
        ByRef oProcessToAdd As CD_Process, _
        ByVal lBeforePosition As Integer, _
        ByVal dStartTime As Double, _
        Optional ByRef bUpdateWP As Boolean = False, _
        Optional ByRef bAbsolutePosition As Boolean = False, _
        Optional ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation = Nothing, _
        Optional ByRef bLoadFromE5 As Boolean = False, _
        Optional ByRef bResetManualRemoved As Boolean = True, _
        Optional ByRef bCalcOnly As Boolean = False) As Boolean

        ' Workaround
        ' Use AddProcessNew until everything is tested 
        ' And replace this function after testing is completed
        If oFeature.IsAdvMatPlan Then
            ' When oFeature.IsAdvMatPlan is set, the whole call is handed to AddProcessNew with
            ' the same arguments; the code below is the flow without that feature.
            Return AddProcessNew(oProcessToAdd, lBeforePosition, dStartTime, bUpdateWP, _
                                 bAbsolutePosition, oRelServerRepresentation, bLoadFromE5, _
                                 bResetManualRemoved, bCalcOnly)
        End If

        ' Pushes a call-stack entry that every exit path pops. The early exit for an already
        ' balanced process pops it explicitly, and the normal path falls through into ErrorHandl,
        ' where Err.Number is 0 and only the pop runs. lStep records the last stage reached, so a
        ' runtime error is reported with its step number.
        oCCallStack.Add("CD_RelPWList::AddProcess")

        On Error GoTo ErrorHandl

        Dim lStep As Integer
        lStep = 1

        ' A process that still has a workplace must be removed from it first; otherwise nothing
        ' changes and the default False is returned.
        If IsSomething(oProcessToAdd.oWorkplace) Then
            gDebugMsgBox("Add process to workplace, but the process is still balanced!!!")
            oCCallStack.RemoveLast()
            Exit Function
        End If

        Dim lApsBeforePos As Integer
        lStep = 2
        ' The collection works out the real insert index from the requested position and
        ' bAbsolutePosition. lBeforePosition itself is still handed to the relation's Build.
        lApsBeforePos = colProcessWorkplace.GetBeforePos(lBeforePosition, bAbsolutePosition)

        lStep = 3
        ' A start of -1 means derive it. Appending (position -1 or past the end) starts after the
        ' last process ends: last start 20 plus time 15 gives 35, and an empty list gives 0.
        ' Inserting at position p between 2 and Count takes the start of the process currently at
        ' p, which the new one displaces. Position 1 gives 0. Any other start value is used as
        ' given.
        If dStartTime = -1 And (lBeforePosition = -1 Or lBeforePosition > colProcessWorkplace.Count) Then
            If colProcessWorkplace.Count > 0 Then
                dStartTime = colProcessWorkplace.Item(colProcessWorkplace.Count).dStartTime + _
                    colProcessWorkplace.Item(colProcessWorkplace.Count).oProcess.dTime
            Else
                dStartTime = 0
            End If
        Else
            If dStartTime = -1 And lBeforePosition > -1 Then
                If lBeforePosition > 1 And lBeforePosition <= colProcessWorkplace.Count Then
                    dStartTime = colProcessWorkplace.Item(lBeforePosition).dStartTime
                Else
                    If lBeforePosition = 1 Then
                        dStartTime = 0
                    End If
                End If
            End If
        End If

        ' set processType
        lStep = 20
        ' The first process placed in an untyped station decides whether it is automatic or
        ' manual; later processes do not change the type.
        If oWorkplace.oStation.Processtype = enumStationType.ST_NOTHING Then
            oWorkplace.oStation.Processtype = IIf(oProcessToAdd.bAuto = True, enumStationType.ST_AUTO, enumStationType.ST_MANU)
        End If

        'if you change something here. Check also  CreateProcessWorkplaceRelation
        lStep = 30
        ' The dirty state tells persistence what happened: PDS_INSERTED when the process comes
        ' from a different workplace, PDS_UPDATE otherwise. A process with no previous workplace
        ' gets this one as its old workplace and so stays PDS_UPDATE.
        oProcessToAdd.eDirtyState = enumProDirtyState.PDS_UPDATE
        If IsSomething(oProcessToAdd.oOldWorkplace) Then
            If oProcessToAdd.oOldWorkplace.sOID <> oWorkplace.sOID Then
                oProcessToAdd.eDirtyState = enumProDirtyState.PDS_INSERTED
            End If
        Else
            oProcessToAdd.oOldWorkplace = oWorkplace
        End If

        Dim oProcessWP As CDR_ProcessWorkplace
        lStep = 40
        ' The relation links process and workplace in both directions. Build stores the process,
        ' workplace, server representation and start time, and the process points back through
        ' oWorkplaceRelation, which RemoveProcess clears.
        oProcessWP = New CDR_ProcessWorkplace
        oProcessWP.Build(oProcessToAdd, oWorkplace, oRelServerRepresentation, dStartTime, lBeforePosition)
        oProcessToAdd.oWorkplaceRelation = oProcessWP
        colProcessWorkplace.AddReference(oProcessWP, lApsBeforePos)

        Dim oMaterialRelation As CD_MaterialRelation
        Dim eSide As enumSide
        Dim oTmpContainer As CD_ContainerArea
        Dim oSecondMatRelation As CD_MaterialRelation

        lStep = 50
        ' Material is placed only for a process with material, and only when the layout is not
        ' fixed or an E5 connection exists. It is further limited to the master process of a
        ' material group or a process that plans its own material.
        If oProcessToAdd.HasMaterial() And (oCDAta.bFixLayout = False Or oCDataMan.oCE5_Client.eE5Status <> enumE5ConnectionStatus.SS_NO_E5_CONNECTION) Then
            If oProcessToAdd.bIsMasterProcessForMaterialPlanning Or oProcessToAdd.bUseMasterProcessForMaterialPlanning = False Then
                For Each oMaterialRelation In oProcessToAdd.oContainerBunch.collMaterialRelation
                    ' When loading from E5, a relation with a station sequence number and a side
                    ' is attached to that station's container area on that side. Any other
                    ' relation gets the container area of this process's station on the bunch's
                    ' side. A relation that then has an area is merged with a mergeable part bin
                    ' found there.
                    If bLoadFromE5 Then
                        If oMaterialRelation.lStationSequenceNumber > 0 And (oMaterialRelation.eSide <> enumSide.S_NOTHING) Then
                            If oCDAta.GetStationFromSequenceNumber(oMaterialRelation.lStationSequenceNumber) IsNot Nothing Then
                                lStep = 51
                                oMaterialRelation.oContainerArea = oCDAta.GetStationFromSequenceNumber(oMaterialRelation.lStationSequenceNumber).oContainerArea(oMaterialRelation.eSide)
                            End If
                        Else

                            lStep = 52
                            ' We have stations that can have parts on both sides,
                            ' but FasE5 does not know nothing -> set the default side
                            oMaterialRelation.oContainerArea = oProcessToAdd.oWorkplace. _
                                    oStation.oContainerArea(oProcessToAdd.oContainerBunch.eSide)
                        End If

                        If IsSomething(oMaterialRelation.oContainerArea) Then
                            oSecondMatRelation = oMaterialRelation.oContainerArea.CanPartBinBeMerged(oMaterialRelation)
                            If IsSomething(oSecondMatRelation) Then
                                oMaterialRelation.MergePartBin(oSecondMatRelation)
                            End If
                        End If
                    Else
                        ' Outside E5 loading, only relations that are not position-fixed and have
                        ' a side are moved. A side-fixed relation goes to the container area on
                        ' its own side, and any other goes to the bunch's side. Each is removed
                        ' from its previous area before AddMatRel, so it is not left there.
                        If oMaterialRelation.bFixPos = False And Not (oMaterialRelation.eSide = enumSide.S_NOTHING) Then

                            ' check if position is fixed
                            If oMaterialRelation.bFixSide = True And Not (oMaterialRelation.eSide = enumSide.S_NOTHING) Then
                                lStep = 53
                                oTmpContainer = oProcessToAdd.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide)
                                'remove
                                lStep = 54
                                oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID)
                                oMaterialRelation.bFixSide = True
                                ' if the fix length and fix width is defined, set these dimensions
                                lStep = 55
                                oTmpContainer.AddMatRel(oMaterialRelation, , , bResetManualRemoved)
                            Else
                                eSide = oProcessToAdd.oContainerBunch.eSide
                                oTmpContainer = oProcessToAdd.oWorkplace.oStation.oContainerArea(eSide)
                                oProcessToAdd.oContainerBunch.eSide = eSide
                                If IsSomething(oMaterialRelation.oContainerArea) Then
                                    oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID)
                                End If
                                oTmpContainer.AddMatRel(oMaterialRelation, , , bResetManualRemoved)
                            End If
                        End If
                    End If
                Next
            End If

            lStep = 70
        End If

        lStep = 80
        ' Optional rebalance of the workplace after the insert; the Sim methods pass False.
        If bUpdateWP = True Then
            lStep = 81
            oWorkplace.UpdateAfterBalance()
        End If

        Dim oTool As CD_Tool
        Dim oStationTool As CDR_ToolStation
        Dim strTempOID As String
        Dim sWPSeqNo As String
        Dim bExist As Boolean

        'not when loading from E5 !
        'because Integration Point A01 is updating the ContainerAreaSide Property
        If bLoadFromE5 = False Then
            ' An unset container area side is derived once from the workplace; a side already set
            ' is kept when further processes arrive.
            If oWorkplace.eContainerAreaSide = enumSide.S_NOTHING Then
                lStep = 85
                oWorkplace.eContainerAreaSide = oWorkplace.GetContainerAreaSide()
            End If
        End If

        'by 2000-12-15
        Dim oCardData As _CDDataObject
        Dim oCardHint As enumHint
        oCardData = oWorkplace
        oCardHint = enumHint.H_UPDATE
        ' Submitted with H_UPDATE so views showing this workplace refresh; RemoveProcess does the
        ' same after a removal.
        oCViewController.Submit(oCardData, oCardHint)


        'add reference to tool
        For Each oTool In oProcessToAdd.dictTools.Values
            ' Mirror of RemoveProcess. The first process needing a tool at this workplace starts
            ' its count at 1 and either reactivates the station's existing entry for this tool and
            ' workplace sequence number or creates one under a new temporary OID. Further
            ' processes only raise the count, so two processes using tool T leave count 2 and one
            ' station entry.
            If oWorkplace.oRelWpTool.dictToolUsed.ContainsKey(oTool.sOID) = False Then
                oWorkplace.oRelWpTool.dictToolUsed.Add(oTool.sOID, 1)
                strTempOID = ""
                ' find next free sequence number
                sWPSeqNo = oWorkplace.lSequenceNumber
                bExist = False
                For Each oStationTool In oWorkplace.oStation.colTools.Values
                    If oStationTool.oTool.sOID = oTool.sOID And oStationTool.sWPSequenceNumber = sWPSeqNo Then
                        bExist = True
                        oStationTool.bUsed = True
                        Exit For
                    End If
                Next

                If bExist = False Then
                    oStationTool = New CDR_ToolStation
                    strTempOID = oCDataMan.GetTempOID()
                    oStationTool.Build(strTempOID, oWorkplace.lSequenceNumber, oTool, oWorkplace.oStation)
                    oStationTool.bUsed = True
                    oWorkplace.oStation.colTools.Add(strTempOID, oStationTool)
                End If
            Else
                oWorkplace.oRelWpTool.dictToolUsed(oTool.sOID) += 1
            End If
        Next

        lStep = 90
        ' Success path: the workplace is marked dirty, True is returned, and bSimRemoved is
        ' cleared so the Sim methods treat the process as present again.
        oWorkplace.SetDirty(True)
        AddProcess = True
        oProcessToAdd.bSimRemoved = False

ErrorHandl:
        ' Reached both after an error and on normal completion; only a positive error number is
        ' reported, with the step in the message.
        If Err.Number > 0 Then
            gReportError("CD_RelPWList::AddProcess", Err.Number, gFPrint("%1, Step %2", Err.Description, lStep))
        End If

        oCCallStack.RemoveLast()

    End Function


    ''' <summary>
    ''' Same contract and steps as AddProcess, except for material placement. Nothing is placed
    ''' while the view controller holds a manually moved process or when bCalcOnly is set. bCalcOnly
    ''' is also passed on to AddMatRel, and E5 loading does not merge part bins. Errors are reported
    ''' under the AddProcess name.
    ''' </summary>
    Public Function AddProcessNew( _
        ByRef oProcessToAdd As CD_Process, _
        ByVal lBeforePosition As Integer, _
        ByVal dStartTime As Double, _
        Optional ByRef bUpdateWP As Boolean = False, _
        Optional ByRef bAbsolutePosition As Boolean = False, _
        Optional ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation = Nothing, _
        Optional ByRef bLoadFromE5 As Boolean = False, _
        Optional ByRef bResetManualRemoved As Boolean = True, _
        Optional ByRef bCalcOnly As Boolean = False) As Boolean

        oCCallStack.Add("CD_RelPWList::AddProcessNew")

        On Error GoTo ErrorHandl

        Dim lStep As Integer
        lStep = 1

        If IsSomething(oProcessToAdd.oWorkplace) Then
            gDebugMsgBox("Add process to workplace, but the process is still balanced!!!")
            oCCallStack.RemoveLast()
            Exit Function
        End If

        Dim lApsBeforePos As Integer
        lStep = 2
        lApsBeforePos = colProcessWorkplace.GetBeforePos(lBeforePosition, bAbsolutePosition)

        lStep = 3
        If dStartTime = -1 And (lBeforePosition = -1 Or lBeforePosition > colProcessWorkplace.Count) Then
            If colProcessWorkplace.Count > 0 Then
                dStartTime = colProcessWorkplace.Item(colProcessWorkplace.Count).dStartTime + _
                    colProcessWorkplace.Item(colProcessWorkplace.Count).oProcess.dTime
            Else
                dStartTime = 0
            End If
        Else
            If dStartTime = -1 And lBeforePosition > -1 Then
                If lBeforePosition > 1 And lBeforePosition <= colProcessWorkplace.Count Then
                    dStartTime = colProcessWorkplace.Item(lBeforePosition).dStartTime
                Else
                    If lBeforePosition = 1 Then
                        dStartTime = 0
                    End If
                End If
            End If
        End If

        ' set processType
        lStep = 20
        If oWorkplace.oStation.Processtype = enumStationType.ST_NOTHING Then
            oWorkplace.oStation.Processtype = IIf(oProcessToAdd.bAuto = True, enumStationType.ST_AUTO, enumStationType.ST_MANU)
        End If

        'if you change something here. Check also  CreateProcessWorkplaceRelation
        lStep = 30
        oProcessToAdd.eDirtyState = enumProDirtyState.PDS_UPDATE
        If IsSomething(oProcessToAdd.oOldWorkplace) Then
            If oProcessToAdd.oOldWorkplace.sOID <> oWorkplace.sOID Then
                oProcessToAdd.eDirtyState = enumProDirtyState.PDS_INSERTED
            End If
        Else
            oProcessToAdd.oOldWorkplace = oWorkplace
        End If

        Dim oProcessWP As CDR_ProcessWorkplace
        lStep = 40
        oProcessWP = New CDR_ProcessWorkplace
        oProcessWP.Build(oProcessToAdd, oWorkplace, oRelServerRepresentation, dStartTime, lBeforePosition)
        oProcessToAdd.oWorkplaceRelation = oProcessWP
        colProcessWorkplace.AddReference(oProcessWP, lApsBeforePos)

        Dim oMaterialRelation As CD_MaterialRelation
        Dim eSide As enumSide
        Dim oTmpContainer As CD_ContainerArea

        lStep = 50
        ' In both skip cases the relation, tool counts, dirty flag and view update below are still
        ' handled; only container placement is left out.
        If Not oCViewController.ManuallyMovedProcess Is Nothing Then
            ' Nothing, placing is done in CallSeq_MoveProcess
        Else
            If bCalcOnly Then
                ' Nothing, placing is skipped e.g. by an load if EasyPlan is active
            Else
                If oProcessToAdd.HasMaterial() And (oCDAta.bFixLayout = False Or oCDataMan.oCE5_Client.eE5Status <> enumE5ConnectionStatus.SS_NO_E5_CONNECTION) Then
                    If oProcessToAdd.bIsMasterProcessForMaterialPlanning Or oProcessToAdd.bUseMasterProcessForMaterialPlanning = False Then
                        For Each oMaterialRelation In oProcessToAdd.oContainerBunch.collMaterialRelation
                            If bLoadFromE5 Then
                                If oMaterialRelation.lStationSequenceNumber > 0 And (oMaterialRelation.eSide <> enumSide.S_NOTHING) Then
                                    If oCDAta.GetStationFromSequenceNumber(oMaterialRelation.lStationSequenceNumber) IsNot Nothing Then
                                        lStep = 51
                                        oMaterialRelation.oContainerArea = oCDAta.GetStationFromSequenceNumber(oMaterialRelation.lStationSequenceNumber).oContainerArea(oMaterialRelation.eSide)
                                    End If
                                Else

                                    lStep = 52
                                    ' We have stations that can have parts on both sides,
                                    ' but FasE5 does not know nothing -> set the default side
                                    oMaterialRelation.oContainerArea = oProcessToAdd.oWorkplace. _
                                            oStation.oContainerArea(oProcessToAdd.oContainerBunch.eSide)
                                End If
                            Else
                                If oMaterialRelation.bFixPos = False And Not (oMaterialRelation.eSide = enumSide.S_NOTHING) Then

                                    ' check if position is fixed
                                    If oMaterialRelation.bFixSide = True And Not (oMaterialRelation.eSide = enumSide.S_NOTHING) Then
                                        lStep = 53
                                        oTmpContainer = oProcessToAdd.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide)
                                        'remove
                                        lStep = 54
                                        oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID)
                                        oMaterialRelation.bFixSide = True
                                        ' if the fix length and fix width is defined, set these dimensions
                                        lStep = 55
                                        oTmpContainer.AddMatRel(oMaterialRelation, bCalcOnly, , bResetManualRemoved)
                                    Else
                                        eSide = oProcessToAdd.oContainerBunch.eSide
                                        oTmpContainer = oProcessToAdd.oWorkplace.oStation.oContainerArea(eSide)
                                        oProcessToAdd.oContainerBunch.eSide = eSide
                                        If IsSomething(oMaterialRelation.oContainerArea) Then
                                            oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID)
                                        End If
                                        oTmpContainer.AddMatRel(oMaterialRelation, bCalcOnly, , bResetManualRemoved)
                                    End If
                                End If
                            End If
                        Next
                    End If

                    lStep = 70
                End If
            End If
        End If

        lStep = 80
        If bUpdateWP = True Then
            lStep = 81
            oWorkplace.UpdateAfterBalance()
        End If

        Dim oTool As CD_Tool
        Dim oStationTool As CDR_ToolStation
        Dim strTempOID As String
        Dim sWPSeqNo As String
        Dim bExist As Boolean

        'not when loading from E5 !
        'because Integration Point A01 is updating the ContainerAreaSide Property
        If bLoadFromE5 = False Then
            If oWorkplace.eContainerAreaSide = enumSide.S_NOTHING Then
                lStep = 85
                oWorkplace.eContainerAreaSide = oWorkplace.GetContainerAreaSide()
            End If
        End If

        'by 2000-12-15
        Dim oCardData As _CDDataObject
        Dim oCardHint As enumHint
        oCardData = oWorkplace
        oCardHint = enumHint.H_UPDATE
        oCViewController.Submit(oCardData, oCardHint)


        'add reference to tool
        For Each oTool In oProcessToAdd.dictTools.Values
            If oWorkplace.oRelWpTool.dictToolUsed.ContainsKey(oTool.sOID) = False Then
                oWorkplace.oRelWpTool.dictToolUsed.Add(oTool.sOID, 1)
                strTempOID = ""
                ' find next free sequence number
                sWPSeqNo = oWorkplace.lSequenceNumber
                bExist = False
                For Each oStationTool In oWorkplace.oStation.colTools.Values
                    If oStationTool.oTool.sOID = oTool.sOID And oStationTool.sWPSequenceNumber = sWPSeqNo Then
                        bExist = True
                        oStationTool.bUsed = True
                        Exit For
                    End If
                Next

                If bExist = False Then
                    oStationTool = New CDR_ToolStation
                    strTempOID = oCDataMan.GetTempOID()
                    oStationTool.Build(strTempOID, oWorkplace.lSequenceNumber, oTool, oWorkplace.oStation)
                    oStationTool.bUsed = True
                    oWorkplace.oStation.colTools.Add(strTempOID, oStationTool)
                End If
            Else
                oWorkplace.oRelWpTool.dictToolUsed(oTool.sOID) += 1
            End If
        Next

        lStep = 90
        oWorkplace.SetDirty(True)
        AddProcessNew = True
        oProcessToAdd.bSimRemoved = False

ErrorHandl:
        If Err.Number > 0 Then
            gReportError("CD_RelPWList::AddProcess", Err.Number, gFPrint("%1, Step %2", Err.Description, lStep))
        End If

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Maps the average ergonomic weight to a class: below 0.25 is A, below 0.5 is B, and anything
    ''' else is C. For example, 0.3 gives B, and an empty list (average 0) gives A.
    ''' </summary>
    Public Function GetErgoString() As String
        Dim dAvgErgo As Double

        dAvgErgo = GetErgomicValue()

        Select Case dAvgErgo
            Case Is < 0.25
                Return "A"
            Case Is < 0.5
                Return "B"
            Case Else
                Return "C"
        End Select
    End Function

    ''' <summary>
    ''' End of the last process relative to the workplace start, plus the weighted way time, rounded
    ''' to 5 decimals; last start 40, time 12 and way time 3 give 55. Only the last relation is
    ''' read, so gaps between processes count toward the gross time. An empty list yields the way
    ''' time alone.
    ''' </summary>
    Public Function GetGrossTime() As Double
        Dim iProcessCount As Integer
        Dim dTime As Double
        Dim oProcess As CD_Process

        dTime = 0.0#

        iProcessCount = colProcessWorkplace.Count

        If iProcessCount > 0 Then
            oProcess = colProcessWorkplace.Item(iProcessCount).oProcess
            dTime = oProcess.oWorkplaceRelation.dStartTime + oProcess.dTime
        End If

        ' add way time
        ' the gross time value includes already way time
        ' under the assumption that WayTime > 0 means moving and assembly simultanious
        Return System.Math.Round((dTime + oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)), 5)

    End Function

    ''' <summary>
    ''' Sums process times without gaps. TST_WEIGHTED adds dTime, TST_UNWEIGHTED adds dMaxTime, and
    ''' TST_MAXCAR adds dMaxTime only for bMaxCar processes. With bValueAdding each term is scaled
    ''' by dValueAdding/100, so time 20 at 75 percent adds 15. The result is rounded to 5 decimals.
    ''' </summary>
    Public Function GetNetTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, Optional ByRef bValueAdding As Boolean = False) As Double

        ' add process times of each process in this active workplace relation row - it's only one active
        Dim i As Short
        Dim iProCount As Short
        Dim dTime As Double
        Dim oProcess As CD_Process
        Dim oAltProcess As CD_Process
        Dim oAltProcessMaxCar As CD_Process
        Dim dAltProcessMaxCar As Double
        ' Alternative processes already counted in the TST_MAXCAR case, so that each alternative
        ' group adds its time only once.
        Dim colProcessesConsidered As New CD_ProcessColl
        Dim dValueAdd As Double


        dTime = 0.0#
        iProCount = colProcessWorkplace.Count

        For i = 1 To iProCount

            oProcess = colProcessWorkplace.Item(i).oProcess

            dValueAdd = IIf(bValueAdding = True, oProcess.dValueAdding / 100, 1)

            Select Case eTimeSumType
                Case enumTimeSumType.TST_WEIGHTED
                    dTime += oProcess.dTime * dValueAdd
                Case enumTimeSumType.TST_UNWEIGHTED
                    dTime += oProcess.dMaxTime * dValueAdd
                Case enumTimeSumType.TST_MAXCAR
                    If oProcess.bMaxCar = True Then
                        ' With alternative options enabled, a group of alternatives counts as one.
                        ' The largest scaled dMaxTime among the process and its balanced bMaxCar
                        ' alternatives on the same workplace is added, and the group is marked as
                        ' considered. Example: A with 10 and alternative B with 14 add 14 when A
                        ' is reached, and B adds nothing later.
                        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                            ' Für die Prozesse die heute arbeiten dauert die Arbeit Dap "Dauer ALternativ Prozesse".
                            If oProcess.GetAlternativeProc().Count > 0 Then
                                If colProcessesConsidered.IsItem(oProcess.sOID) Then
                                    ' this process was already analyzed
                                Else
                                    oAltProcessMaxCar = oProcess
                                    dAltProcessMaxCar = oProcess.dMaxTime * dValueAdd

                                    ' determine the process with the highest work time 
                                    ' alternative processes
                                    For Each oAltProcess In oProcess.GetAlternativeProc()
                                        ' Alternatives are compared using the current process's
                                        ' value-adding factor, not their own.
                                        If oAltProcess.IsBalanced() Then
                                            If oAltProcess.bMaxCar And dAltProcessMaxCar < oAltProcess.dMaxTime * dValueAdd _
                                               And oAltProcess.oWorkplace.sOID = oProcess.oWorkplace.sOID Then
                                                dAltProcessMaxCar = oAltProcess.dMaxTime * dValueAdd
                                                oAltProcessMaxCar = oAltProcess
                                            End If
                                        End If
                                    Next

                                    ' mark all process of the group as analyzed
                                    For Each oAltProcess In oProcess.GetAlternativeProc()
                                        If oAltProcess.IsBalanced() Then
                                            If colProcessesConsidered.IsItem(oAltProcess.sOID) = False Then
                                                colProcessesConsidered.AddReference(oAltProcess)
                                            End If
                                        End If
                                    Next

                                    ' add the highest time of the group to the time sum
                                    dTime += dAltProcessMaxCar
                                End If
                            Else
                                dTime += oProcess.dMaxTime * dValueAdd
                            End If
                        Else
                            dTime += oProcess.dMaxTime * dValueAdd
                        End If
                    End If
                Case Else ' TST_NO_ITEMS
                    ' TST_NO_ITEMS and any unknown type add nothing; gDebugStop only flags them in
                    ' debugging.
                    gDebugStop("this case should never happen!")
            End Select

        Next

        ' round off to 5 decimal digits
        GetNetTime = System.Math.Round(dTime, 5)

    End Function


    ''' <summary>
    ''' Value-adding net time. Without bAt100, every process adds dTime times dValueAdding/100. With
    ''' bAt100, only bMaxCar processes count, using dMaxTime. When alternative options are enabled,
    ''' the first process with alternatives adds the largest scaled time of its group, and later
    ''' processes with alternatives add nothing, whichever group they belong to.
    ''' </summary>
    Public Function GetNetTimeVA_UNUSED(Optional ByRef bAt100 As Boolean = False) As Double

        Dim bAltProFound As Boolean
        Dim dAltProcessMaxCar As Double
        Dim dTime As Double
        Dim i As Short
        Dim iProCount As Short
        Dim oAltProcess As CD_Process
        Dim oProcess As CD_Process

        ' add process times of each process in this active workplace relation row - it's only one

        ' start time of calculation
        dTime = 0.0#

        bAltProFound = False

        iProCount = colProcessWorkplace.Count

        For i = 1 To iProCount
            oProcess = colProcessWorkplace.Item(i).oProcess

            If bAt100 = False Then
                dTime += oProcess.dTime * oProcess.dValueAdding / 100
            Else
                If oProcess.bMaxCar Then
                    If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                        ' Für die Prozesse die heute arbeiten dauert die Arbeit Dap "Dauer ALternativ Prozesse".
                        If oProcess.GetAlternativeProc().Count > 0 And Not bAltProFound Then
                            ' Alternatives are scaled with this process's dValueAdding, not their
                            ' own.
                            dAltProcessMaxCar = oProcess.dMaxTime * oProcess.dValueAdding / 100

                            For Each oAltProcess In oProcess.GetAlternativeProc()
                                If oAltProcess.bMaxCar And dAltProcessMaxCar < oAltProcess.dMaxTime * oProcess.dValueAdding / 100 Then
                                    dAltProcessMaxCar = oAltProcess.dMaxTime * oProcess.dValueAdding / 100
                                End If
                            Next

                            ' max car time of all processes
                            dTime += dAltProcessMaxCar

                            bAltProFound = True
                        Else
                            ' A process with alternatives reached after the first such group adds
                            ' nothing; only processes without alternatives keep adding their own
                            ' scaled time.
                            If oProcess.GetAlternativeProc().Count = 0 Then
                                dTime += oProcess.dMaxTime * oProcess.dValueAdding / 100
                            End If
                        End If
                    Else
                        dTime += oProcess.dMaxTime * oProcess.dValueAdding / 100
                    End If
                End If
            End If
        Next

        ' round off to 5 decimal digits
        GetNetTimeVA_UNUSED = System.Math.Round(dTime, 5)
    End Function

    ''' <summary>
    ''' Idle time is the available time minus net and way time, rounded to 5 decimals. The available
    ''' time is the station cycle time times the workplace's multi-cycle count. For example, cycle
    ''' 60, count 2, net 90 and way 10 give 20.
    ''' </summary>
    Public Function GetIdleTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double
        Dim dIdleTime As Double
        ' in a multi cycle the cycle time depends on the size of the multi cycle
        dIdleTime = oWorkplace.oStation.dCycleTime(mvaroProductVariant) * oWorkplace.lMultiCycleCount - GetNetTime(eTimeSumType) - oWorkplace.GetWayTime(eTimeSumType)
        ' round off to 5 decimal digits
        dIdleTime = System.Math.Round(dIdleTime, 5)

        ' A result equal to exactly one station cycle is reported as 0. With a multi-cycle count
        ' of 1 this covers a workplace with no net and no way time, e.g. 60 - 0 - 0.
        If dIdleTime = oWorkplace.oStation.dCycleTime(mvaroProductVariant) Then
            dIdleTime = 0.0#
        End If

        GetIdleTime = dIdleTime
    End Function

    ''' <summary>
    ''' End of the last process, absolute or relative to the workplace start depending on bAbsolute,
    ''' using the process's own GetStartTime. Without processes it is the list's start time when
    ''' absolute, and 0 otherwise. It is rounded to 10 decimals, finer than the 5 used for the time
    ''' sums.
    ''' </summary>
    Public Function GetLastProcessEndTime(ByRef bAbsolute As Boolean) As Double

        Dim oProcess As CD_Process

        If colProcessWorkplace.Count > 0 Then
            ' with processes

            oProcess = colProcessWorkplace.Item(colProcessWorkplace.Count).oProcess

            If bAbsolute Then
                GetLastProcessEndTime = oProcess.GetStartTime(True) + oProcess.dTime
            Else
                GetLastProcessEndTime = oProcess.GetStartTime(False) + oProcess.dTime
            End If
        Else
            ' without processes
            If bAbsolute Then
                GetLastProcessEndTime = GetStartTime()
            Else
                GetLastProcessEndTime = 0
            End If
        End If

        GetLastProcessEndTime = System.Math.Round(GetLastProcessEndTime, 10)
    End Function

    ''' <summary>
    ''' Plain sum of dMaxTime over all processes, without MaxCar filtering or value-adding scaling,
    ''' rounded to 5 decimals.
    ''' </summary>
    Public Function TotalMaxTime() As Double
        Dim i As Short
        Dim iProCount As Short
        Dim oProcess As CD_Process

        TotalMaxTime = 0.0#
        iProCount = colProcessWorkplace.Count

        For i = 1 To iProCount
            oProcess = colProcessWorkplace.Item(i).oProcess
            TotalMaxTime = TotalMaxTime + oProcess.dMaxTime
        Next

        ' round off to 5 decimal digits
        TotalMaxTime = System.Math.Round(TotalMaxTime, 5)
    End Function


    ''' <summary>
    ''' Rebuilds the walkway points from scratch and returns True, or False when the cycle time is 0
    ''' or an exception is reported. For each process it walks from the previous point to each
    ''' reachable container, routes to the process start target, records the start and end targets,
    ''' and continues from the end target. Finally it routes from the last end back to the first
    ''' recorded point, closing the loop.
    ''' </summary>
    Friend Function CalcWalkway() As Boolean

        Try

            Dim collOfProces As CDR_ProcessWorkplaceCol
            Dim currentProcess As CDR_ProcessWorkplace
            Dim product As CD_Product
            Dim previousTarget As Vector2D = Nothing
            Dim occlusionGraph As UndirectedGraph(Of Vector2D) = Nothing
            Dim oCurrentProcess As CD_Process
            Dim currentTarget As Vector2D
            Dim endTarget As Vector2D

            m_collWalkwayPoints.RemoveAll()

            Dim MaterialTransferSpeed As Double
            Try
                ' Read here to detect a zero cycle time: a DivideByZeroException from this call is
                ' shown as a data error, and the function returns its default False.
                MaterialTransferSpeed = oWorkplace.oStation.dProductSpeed(mvaroProductVariant)
            Catch exp As DivideByZeroException
                MsgBox(TT("Incorrect data, the cycle time is 0!"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, TT("Error"))
                Exit Function
            End Try

            collOfProces = colProcessWorkplace

            previousTarget = Nothing
            occlusionGraph = Nothing

            ' Init Walkway lengths only for the current station
            ' For all other stations the values from the database must be used as they were not recalculated
            ' when products were added to station.
            If m_currentStation Then
                ' Cleared before the loop so the list gets one entry per process: the running
                ' dWalkWaySum after that process.
                m_collWalkwayPoints.mCollectionOfWalkwayLength.Clear()
            End If

            For Each currentProcess In collOfProces
                ' Each process gets its own CD_Product, and with it its own occlusion graph, start
                ' target and end-of-task target.
                product = New CD_Product(currentProcess)
                occlusionGraph = product.getOcclusionGraph()

                oCurrentProcess = currentProcess.oProcess
                ' WalkToContainers takes previousTarget ByRef and moves it to the last container
                ' visited, so the route to the process start begins there.
                WalkToContainers(oCurrentProcess, previousTarget, occlusionGraph)

                currentTarget = product.getTargetPoint()

                'calculates target for the first process of second station
                'this will be written into the database and will be the start of the second walkway
                endTarget = product.getTargetPointAtEndOfTask()

                ' previousTarget is Nothing for the first process unless containers were visited,
                ' and AddRouteBetween then adds no route before the first point.
                AddRouteBetween(previousTarget, currentTarget, occlusionGraph, oCurrentProcess)
                m_collWalkwayPoints.Add(currentTarget, enumWalkwayPoint.WWP_PROCESS_START, oCurrentProcess)

                m_collWalkwayPoints.Add(endTarget, enumWalkwayPoint.WWP_PROCESS_END, oCurrentProcess)

                'set the previous target as the end of task
                previousTarget = endTarget

                ' Init Walkway lengths only for the current station
                ' For all other stations the values from the database must be used as they were not recalculated
                ' when products were added to station.
                If m_currentStation Then
                    m_collWalkwayPoints.mCollectionOfWalkwayLength.Add(m_collWalkwayPoints.dWalkWaySum)
                End If
            Next

            'Make 'IF' conditon for up and down station
            If collOfProces.Count > 0 Then
                'Second station, the end Of task takes the point of SecLinkdown
                currentProcess = collOfProces(1)
                ' The closing route uses the first process's occlusion graph and ends at a copy of
                ' the first point recorded in this pass. That point is added as a waypoint
                ' belonging to the first process.
                product = New CD_Product(currentProcess)
                occlusionGraph = product.getOcclusionGraph()
                Dim walkingDown As Vector2D = New Vector2D()
                Dim pr As CD_Process
                pr = currentProcess.oProcess

                walkingDown.X = m_collWalkwayPoints(1).X
                walkingDown.Y = m_collWalkwayPoints(1).Y
                AddRouteBetween(previousTarget, walkingDown, occlusionGraph, pr)
                m_collWalkwayPoints.Add(walkingDown, enumWalkwayPoint.WWP_WAYPOINT, pr)
                ' Both current-station flags are cleared, so later calls keep the length list
                ' unless bIsCurrentStation is set again. With an empty list the flags stay as they
                ' are.
                m_collWalkwayPoints.bIsCurrentStation = False

                ' Init Walkway lengths only for the current station
                ' For all other stations the values from the database must be used as they were not recalculated
                ' when products were added to station.
                m_currentStation = False

            End If
            CalcWalkway = True

        Catch ex As Exception
            ' Errors are reported without rethrowing and turn into a False result.
            gReportErrorEx(ex, False)
            GoTo CalcWalkwayFailure
        End Try

        Exit Function
CalcWalkwayFailure:
        CalcWalkway = False

    End Function


    ''' <summary>
    ''' True only when the relation has a container, is assigned to a container area, and the
    ''' container geometry has positive length and width.
    ''' </summary>
    Private Function HasContainer(ByRef oMatRelation As CD_MaterialRelation) As Boolean
        HasContainer = False

        If oMatRelation.HasContainer And IsSomething(oMatRelation.oContainerArea) Then
            If oMatRelation.oMaterial.oContainer.pGeometry.Length > 0 And oMatRelation.oMaterial.oContainer.pGeometry.Width > 0 Then
                HasContainer = True
            End If
        End If
    End Function

    ''' <summary>
    ''' True when the relation is fixed (bFix) with a positive fixed length and width; such a
    ''' relation is walked to even without a container.
    ''' </summary>
    Private Function HasFixedArea(ByRef oMatRelation As CD_MaterialRelation) As Boolean

        HasFixedArea = oMatRelation.dFixLength > 0 And oMatRelation.dFixWidth > 0 And oMatRelation.bFix

    End Function


    ''' <summary>
    ''' Appends a waypoint for each container the worker walks to for this process, in the bunch's
    ''' relation order, routing from oFrom each time. A relation planned by its master uses the
    ''' master's relation for the walk flag, area and position. Because oFrom is ByRef, the caller
    ''' continues from the last container. A bunch of zero length adds nothing.
    ''' </summary>
    Private Sub WalkToContainers(ByVal oProcess As CD_Process, ByRef oFrom As Vector2D, ByVal oObstacle As UndirectedGraph(Of Vector2D))

        If oProcess.oContainerBunch.GetLength() <= 0.0# Then Exit Sub

        Dim oContainerBunch As CD_ContainerBunch = oProcess.oContainerBunch
        Dim oMatRelation As CD_MaterialRelation
        For Each oMatRelation In oContainerBunch.collMaterialRelation
            Dim oUsedMatRelation As CD_MaterialRelation
            If oMatRelation.bUseMasterForMaterialPlanning Then
                oUsedMatRelation = oMatRelation.GetMaterialForMaterialPlanning(True)
            Else
                oUsedMatRelation = oMatRelation
            End If

            If oUsedMatRelation.bWalkToContainer = False Then
                Continue For
            End If

            If oUsedMatRelation.oContainerArea Is Nothing Then
                Continue For
            End If


            If HasContainer(oUsedMatRelation) Or HasFixedArea(oUsedMatRelation) Then
                ' Even when oFrom is Nothing, the target is recorded and becomes the start of the
                ' next leg.
                Dim target As Vector2D = DetermineDestinationPoint(oUsedMatRelation, oProcess.oWorkplace.oStation)
                AddRouteBetween(oFrom, target, oObstacle, oProcess)
                m_collWalkwayPoints.Add(target, enumWalkwayPoint.WWP_WAYPOINT, oProcess)
                oFrom = target
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the intermediate points of the shortest path around the obstacle graph as waypoints;
    ''' any Nothing argument means nothing is added. The first and last path points are dropped
    ''' because the callers record start and destination themselves, so a path S, A, B, D adds A and
    ''' B. Exceptions are reported and swallowed, leaving no intermediate points for that leg.
    ''' </summary>
    Private Sub AddRouteBetween(ByRef pStart As Vector2D, _
                                            ByRef pDest As Vector2D, _
                                            ByRef oObstacle As UndirectedGraph(Of Vector2D), _
                                            ByRef oCurrentProcess As CD_Process)

        If (pStart Is Nothing) Or (pDest Is Nothing) Or (oObstacle Is Nothing) Or (oCurrentProcess Is Nothing) Then Exit Sub

        Try

            Dim calculator As RouteCalculator = New RouteCalculator(pStart)

            calculator.Obstacle = oObstacle
            Dim route As IList(Of Vector2D) = calculator.getShortestPathTo(pDest)

            If Not route Is Nothing Then

                route.RemoveAt(0)
                Dim index As Integer = route.Count - 1
                If index >= 0 Then
                    route.RemoveAt(index)
                End If

                Dim cur As Vector2D
                For Each cur In route
                    m_collWalkwayPoints.Add(cur, enumWalkwayPoint.WWP_WAYPOINT, oCurrentProcess)
                Next
            End If

        Catch exp As Exception
            gReportErrorEx(exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Computes where the worker stands in front of a container, in the coordinates of the current
    ''' station. X is the container's centre along the line, taken from the shelf's father relation
    ''' and outer length for shelf items, plus the X offset between the two stations. Y starts at
    ''' the container area's edge less half the default node height. The left side adds the
    ''' relation's Y and total width, the right side adds only its Y, and other sides add nothing.
    ''' </summary>
    Private Function DetermineDestinationPoint(ByVal oUsedMatRelation As CD_MaterialRelation, ByRef oCurrentStation As CD_Station) As Vector2D
        Dim eSide As enumSide
        Dim oStation As CD_Station
        Dim lOffSetX As Integer
        Dim oVector As New Vector2D

        oStation = oUsedMatRelation.oContainerArea.oStation
        ' Example: a container station at X 1000 and a current station at 400 give an offset of
        ' 600. A relation at X 50 with fixed length 80 then yields 50 + 40 + 600 = 690.
        lOffSetX = oStation.pGeometry.X - oCurrentStation.pGeometry.X
        If oUsedMatRelation.bIsInShelf Then
            oVector.X = oUsedMatRelation.oShelf.oFatherMatRel.pGeometry.X + oUsedMatRelation.oShelf.pOuterGeometry.Length / 2
        Else
            oVector.X = oUsedMatRelation.pGeometry.X + oUsedMatRelation.dFixLength / 2
        End If
        oVector.X += lOffSetX
        eSide = oUsedMatRelation.eSide
        ' The node height is converted to Integer before halving, so the offset is half of the
        ' rounded height.
        Dim lDeltaY As Integer = CInt(oGlobalSettings.dDefaultNodeHeight)
        oVector.Y = oStation.pGeometry.Y + (oStation.oContainerArea(eSide).pGeometry.Y) - lDeltaY / 2

        Select Case eSide
            Case enumSide.S_LEFT
                If oUsedMatRelation.bIsInShelf Then
                    oVector.Y = oVector.Y + (oUsedMatRelation.oShelf.oFatherMatRel.pGeometry.Y + oUsedMatRelation.oShelf.pOuterGeometry.Width)
                Else
                    oVector.Y = oVector.Y + (oUsedMatRelation.pGeometry.Y + oUsedMatRelation.GetTotalWidth)
                End If
            Case enumSide.S_RIGHT
                If oUsedMatRelation.bIsInShelf Then
                    oVector.Y = oVector.Y + oUsedMatRelation.oShelf.oFatherMatRel.pGeometry.Y
                Else
                    oVector.Y = oVector.Y + oUsedMatRelation.pGeometry.Y
                End If
        End Select

        DetermineDestinationPoint = oVector
    End Function

    ''' <summary>
    ''' Drops the workplace and variant references and tears down both collections. The instance
    ''' cannot be used afterwards, since the collection fields become Nothing.
    ''' </summary>
    Public Function TearDown() As Boolean
        oWorkplace = Nothing
        oProductVariant = Nothing
        TearDown = True
        mvarcolProcessWorkplace.TearDown()
        mvarcolProcessWorkplace = Nothing
        m_collWalkwayPoints.TearDown()
        m_collWalkwayPoints = Nothing
    End Function

    ''' <summary>
    ''' Builds a copy attached to oParent inside the cloned data. The variant is looked up by OID in
    ''' ocDataClone. Each process is cloned, registered in that variant's process graph and added
    ''' through CloneAddProcess with its start time and server representation, and then its E5
    ''' sequence numbers are copied. That copy works only after CloneAddProcess, because
    ''' CloneAddProcess sets oWorkplaceRelation on the cloned process.
    ''' </summary>
    Friend Function Clone(ByRef oParent As CD_Workplace, ByRef ocDataClone As CD_Data) As CD_RelPWList

        Dim newRelPWList As CD_RelPWList
        Dim oProcess As CD_Process
        Dim oProcessWP As CDR_ProcessWorkplace

        newRelPWList = New CD_RelPWList
        newRelPWList.oWorkplace = oParent
        newRelPWList.oProductVariant = ocDataClone.GetProductVariantFromsOID(mvaroProductVariant.sOID)

        For Each oProcessWP In colProcessWorkplace
            oProcess = oProcessWP.oProcess.Clone(ocDataClone, True)
            newRelPWList.oProductVariant.collProcessGraph.AddReference(oProcess)
            newRelPWList.CloneAddProcess(oProcess, oProcessWP.dStartTime, oProcessWP.oServerRepresentation)
            oProcess.oWorkplaceRelation.lE5SequenceNumber = oProcessWP.lE5SequenceNumber
            oProcess.oWorkplaceRelation.lE5SequenceNumberTSA = oProcessWP.lE5SequenceNumberTSA
        Next

        newRelPWList.collWalkwayPoints = collWalkwayPoints.Clone

        Clone = newRelPWList

    End Function

    ''' <summary>
    ''' Appends a relation directly, without the side effects of AddProcess: no station type, dirty
    ''' state, material placement, tool counts or view update. The server representation is cloned
    ''' from the given one, or a new relation is created when none is given.
    ''' </summary>
    Public Function CloneAddProcess(ByRef oProcessToAdd As CD_Process, ByVal dStartTime As Double, ByVal oServerRepresentation As C_ProcessWorkplaceRelation) As Boolean
        Dim oProcessWP As CDR_ProcessWorkplace

        oProcessWP = New CDR_ProcessWorkplace

        If oServerRepresentation Is Nothing Then
            oProcessWP.oServerRepresentation = C_ProcessWorkplaceRelation.CreateRelation
        Else
            oProcessWP.oServerRepresentation = oServerRepresentation.Clone()
        End If

        oProcessWP.oProcess = oProcessToAdd
        oProcessWP.oWorkplace = oWorkplace
        oProcessWP.dStartTime = dStartTime

        oProcessToAdd.oWorkplaceRelation = oProcessWP

        colProcessWorkplace.AddReference(oProcessWP)

        CloneAddProcess = True

    End Function

    ''' <summary>
    ''' Returns the sum held by the walkway point collection as filled by CalcWalkway. On an error
    ''' it reports and returns the default 0.
    ''' </summary>
    Public Function GetWalkWayLength() As Double

        On Error GoTo ErrorHandl

        GetWalkWayLength = collWalkwayPoints.dWalkWaySum

Leave:
        Exit Function

ErrorHandl:
        If Err.Number <> 0 Then
            gReportError("CD_RelPWList::GetWalkWayLength", Err.Number, Err.Description)
        End If

        Resume Leave

    End Function


    '----SimInsert----
    'Should be used to insert one process to a workplace during simulation
    'Attention:
    'Please don't use SimInsert before StartSimulation has been used
    '
    'Details regarding the cases specifying the logic/behavior of SimInsert can be found in the
    'english Specification in the chapter 'Inserting a Process into a workplace (SimInsert)'
    Public Sub SimInsert(ByRef oProcess As CD_Process, Optional ByRef dSimStartTime As Double = 0, Optional ByRef bIsMust As Boolean = False, Optional ByRef bMehrmann As Boolean = False)
        ' Inserts through SimInsertProcess, which may shift the requested start (ByRef) to fit the
        ' list. SimMoveMyself then places the process at that absolute time, and the start is
        ' stored relative to the workplace start. The rest of the list is moved to follow it.
        ' Incoming-linked processes in other workplaces of this station that start before it ends
        ' are re-inserted at its end. Outgoing-linked ones are pulled earlier where the gap
        ' allows, and its Mehrmann is aligned.
        Dim collRemoveOP As Collection = New Collection()
        Dim colInLinkProcesses As Collection = New Collection() 'processes that come into oProcess
        oCCallStack.Add("CD_RelPWList::SimInsert")

        Dim colOutLinkProcesses As Collection 'processes that go out from oProcess
        Dim dNewMMStartTime As Double
        Dim dNewOPStartTime As Double
        Dim dNewPStartTime As Double
        Dim lTargetIndex As Short
        Dim lMehrmannIndex As Short
        Dim iSourceIndex As Integer
        Dim iTargetIndex As Integer
        Dim oRepVorgangLastProcess As CD_Process
        Dim oInLinkProcessRelation As CDR_Process
        Dim oRWPList As CD_RelPWList
        Dim oCurrentProcess As CD_Process
        Dim oTargetWP As CD_Workplace

        If Not IsNothing(dSimStartTime) And Not IsNothing(bIsMust) Then
            dNewPStartTime = dSimStartTime
            iSourceIndex = SimInsertProcess(oProcess, dNewPStartTime, bIsMust, bMehrmann, False, False)
            oProcess.SimMoveMyself(oWorkplace, dNewPStartTime, collRemoveOP, colInLinkProcesses)
            ' Example: an absolute start of 130 in a workplace starting at 120 is stored as 10.
            oProcess.oWorkplaceRelation.dStartTime = dNewPStartTime - oProcess.oWorkplaceRelation.oWorkplace.GetStartTime(oProcess.oProductVariant)
        Else
            Exit Sub
        End If

        ' Only processes after the inserted one are shifted, each to start where the previous one
        ' ends, through the recursion in SimMoving.
        If iSourceIndex < colProcessWorkplace.Count Then
            'Now move all following processes
            oCurrentProcess = colProcessWorkplace(iSourceIndex + 1).oProcess
            SimMoving(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime)
        End If

        ' SimMoveMyself fills colInLinkProcesses with relations whose oIn process feeds into this
        ' one. Such a process on another workplace of the same station that still starts before
        ' this one ends is removed there and re-inserted as a must insert at this end time.
        For lTargetIndex = 1 To CShort(colInLinkProcesses.Count)
            oInLinkProcessRelation = colInLinkProcesses.Item(lTargetIndex)
            oCurrentProcess = oInLinkProcessRelation.oIn

            If Not oCurrentProcess.bSimRemoved Then
                If (oCurrentProcess.oWorkplace.sOID <> oWorkplace.sOID) And (oCurrentProcess.oWorkplace.oStation.sOID = oWorkplace.oStation.sOID) Then
                    ' Times are compared after rounding to 5 decimals, so values that differ only
                    ' by floating-point noise count as equal.
                    If System.Math.Round(oCurrentProcess.GetStartTime(), 5) < System.Math.Round(oProcess.GetStartTime() + oProcess.dTime, 5) Then
                        oTargetWP = oCurrentProcess.oWorkplace
                        oTargetWP.SimRemovePro(oCurrentProcess)
                        oTargetWP.SimInsert(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime, True, False)
                    End If
                End If
            End If
        Next

        'check the boundaries of constrains and change redirect the process if needed
        colOutLinkProcesses = oProcess.GetOutlinks(False)
        ' Successors in this station without a Mehrmann are only ever pulled forward. Their
        ' earliest start is the end of their predecessor in their own list, or their workplace's
        ' start when first, and they move only if that is earlier than their current start.
        For Each oCurrentProcess In colOutLinkProcesses
            If oCurrentProcess.IsBalanced Then
                If (oCurrentProcess.GetMehrMann Is Nothing) And (oCurrentProcess.bSimRemoved = False) Then
                    If oCurrentProcess.oWorkplace.oStation.sOID = oWorkplace.oStation.sOID Then
                        iTargetIndex = oCurrentProcess.oWorkplace.GetSequenceNumber(oCurrentProcess)
                        oRWPList = oCurrentProcess.oWorkplace.GetRWPListBysOID(oCurrentProcess.oProductVariant.sOID)
                        If iTargetIndex > 1 Then
                            dNewOPStartTime = oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.GetStartTime() + oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.dTime
                        Else
                            dNewOPStartTime = oRWPList.GetStartTime()
                        End If

                        If System.Math.Round(dNewOPStartTime, 5) < System.Math.Round(oCurrentProcess.GetStartTime(), 5) Then
                            oCurrentProcess.oWorkplace.SimMoving(oCurrentProcess, dNewOPStartTime)
                        End If
                    End If
                End If
            End If
        Next

        ' Mehrmann alignment applies only to a balanced Mehrmann on the same station but another
        ' workplace. If it starts earlier, it is moved to this process's start. If it starts
        ' later, it is moved to its earliest possible start, but not before this process starts.
        oRepVorgangLastProcess = oProcess.GetMehrMann
        If IsSomething(oRepVorgangLastProcess) AndAlso oRepVorgangLastProcess.IsBalanced() Then
            If oProcess.bSimRemoved = False Then
                'a mehrmann exists
                If IsSomething(oRepVorgangLastProcess.oWorkplaceRelation) Then
                    If System.Math.Round(oRepVorgangLastProcess.GetStartTime(), 5) < System.Math.Round(oProcess.GetStartTime(), 5) _
                        And oRepVorgangLastProcess.oWorkplace.oStation.sOID = oProcess.oWorkplace.oStation.sOID _
                        And oProcess.oWorkplace.sOID <> oRepVorgangLastProcess.oWorkplace.sOID _
                        Then
                        oRepVorgangLastProcess.oWorkplace.SimMoving(oRepVorgangLastProcess, oProcess.GetStartTime())
                    Else
                        If oRepVorgangLastProcess.GetStartTime() > oProcess.GetStartTime() _
                            And oRepVorgangLastProcess.oWorkplace.oStation.sOID = oProcess.oWorkplace.oStation.sOID _
                            And oProcess.oWorkplace.sOID <> oRepVorgangLastProcess.oWorkplace.sOID _
                            Then
                            'get last process in mehrmann operation
                            lMehrmannIndex = oRepVorgangLastProcess.oWorkplace.GetSequenceNumber(oRepVorgangLastProcess)
                            oRWPList = oRepVorgangLastProcess.oWorkplace.GetRWPListBysOID(oRepVorgangLastProcess.oProductVariant.sOID)
                            If lMehrmannIndex > 1 Then
                                dNewMMStartTime = oRWPList.colProcessWorkplace(lMehrmannIndex - 1).oProcess.GetStartTime() + _
                                                  oRWPList.colProcessWorkplace(lMehrmannIndex - 1).oProcess.dTime
                            Else
                                dNewMMStartTime = oRepVorgangLastProcess.oWorkplace.GetStartTime(oRepVorgangLastProcess.oProductVariant)
                            End If

                            ' Example: an earliest start of 50 with the process starting at 70
                            ' moves the Mehrmann to 70.
                            If System.Math.Round(dNewMMStartTime, 5) < System.Math.Round(oProcess.GetStartTime(), 5) Then
                                dNewMMStartTime = oProcess.GetStartTime()
                            End If
                            oRepVorgangLastProcess.oWorkplace.SimMoving(oRepVorgangLastProcess, dNewMMStartTime)
                        End If
                    End If
                End If
            End If
        End If

        oCCallStack.RemoveLast()

    End Sub

    'Inserts oProcess into the workplace list at the position given by dProRelStartTime
    'and returns the position where the process was inserted
    Public Function SimInsertProcess(ByRef oProcess As CD_Process, ByRef dProRelStartTime As Double, ByRef bIsMust As Boolean, ByRef bMehrmann As Boolean, Optional ByRef bSimMM As Boolean = False, Optional ByVal bInsertAsLast As Boolean = False) As Integer
        ' Chooses the list position for a start time, adds the process there through AddProcess
        ' (which derives the relative start), and returns the 1-based position. dProRelStartTime
        ' is adjusted to the start the process will actually get.
        oCCallStack.Add("CD_RelPWList::SimInsertProcess")

        Dim iTargetIndex As Integer
        Dim iSourceIndex As Integer
        Dim oProcessNext As CD_Process
        Dim oRepVorgangLastProcess As CD_Process

        ' set sim removed flag to remove the mehrmenn if necessary
        oProcess.bSimRemoved = False

        ' find the position for the process
        If colProcessWorkplace.Count > 0 Then
            ' bInsertAsLast appends without touching dProRelStartTime; the returned index equals
            ' the new Count.
            If bInsertAsLast Then
                iTargetIndex = colProcessWorkplace.Count + 1
                AddProcess(oProcess, iTargetIndex, -1, False, False, Nothing, False, False, False)
                iSourceIndex = iTargetIndex
                GoTo Leave
            End If

            ' Inserts before the first process whose start is at or after the requested time. At a
            ' position above 1 the start becomes the end of the process before it: processes at 0,
            ' 10 (8 long) and 25 with a request of 12 insert at 3, starting at 18. At position 1
            ' the start becomes the list start, unless bMehrmann keeps the requested time.
            For i As Integer = 1 To colProcessWorkplace.Count
                If System.Math.Round(colProcessWorkplace(i).oProcess.GetStartTime(), 5) >= System.Math.Round(dProRelStartTime, 5) Then
                    If i > 1 Then
                        'you add the process after another process Or after the relation time 
                        dProRelStartTime = colProcessWorkplace(i - 1).oProcess.GetStartTime() + colProcessWorkplace(i - 1).oProcess.dTime
                        iSourceIndex = i
                    Else
                        'time back you only have to go when no mehrmann
                        If bMehrmann = False Then
                            dProRelStartTime = GetStartTime()
                        End If
                        iSourceIndex = 1
                    End If

                    If i > 1 Then
                        AddProcess(oProcess, i, -1, False, False, Nothing, False, False, False)
                    Else
                        AddProcess(oProcess, 1, -1, False, False, Nothing, False, False, False)
                    End If

                    GoTo Leave
                End If
            Next
        Else
            'there is no process in the workplace simulation list
            'add the first process at the first place
            AddProcess(oProcess, 1, -1, False, False, Nothing, False, True, False)
            'time back you only have to go when no mehrmann
            If bMehrmann = False Then
                dProRelStartTime = GetStartTime()
            End If
            ' An empty list receives the process at position 1, and this is the only AddProcess
            ' call in this method with bResetManualRemoved True.
            iSourceIndex = 1

            GoTo Leave
        End If

        ' Reached only when every process starts before the requested time; the process is then
        ' appended after the last one.
        oProcessNext = colProcessWorkplace(colProcessWorkplace.Count).oProcess

        oRepVorgangLastProcess = oProcess.GetMehrMann

        ' A must insert keeps its requested time unless it would overlap the last process, while a
        ' free insert always starts at the last process's end. With the last process ending at 40,
        ' a must request of 50 keeps 50, one of 30 becomes 40, and a free one becomes 40.
        If bIsMust Then
            'if the processTime ends within the last process
            If System.Math.Round(dProRelStartTime, 5) < System.Math.Round(oProcessNext.GetStartTime() + oProcessNext.dTime, 5) Then
                'the new ProRelStartTime should be new defined on the endtime of the Variant
                dProRelStartTime = oProcessNext.GetStartTime() + oProcessNext.dTime
            End If
        Else 'in free insert case
            dProRelStartTime = oProcessNext.GetStartTime() + oProcessNext.dTime
        End If

        'INSERT(actually add) THE PROCESS AT VARIANT LIST ENDPOSITION)
        AddProcess(oProcess, colProcessWorkplace.Count + 1, -1, False, False, Nothing, False, False, False)
        iSourceIndex = colProcessWorkplace.Count

Leave:
        oCCallStack.RemoveLast()
        Return iSourceIndex

    End Function

    ''' <summary>
    ''' Moves oProcess to an absolute start and propagates. The next process in the list is moved to
    ''' this one's end by recursion, so the whole tail shifts with one nested call per following
    ''' process. Incoming-linked processes on other workplaces of the same station that start too
    ''' early are re-inserted after it. Outgoing-linked ones are re-placed and pulled forward, and
    ''' the Mehrmann is aligned.
    ''' </summary>
    Public Function SimMoving(ByRef oProcess As CD_Process, ByRef dNewStartTime As Double) As Boolean
        Dim collRemoveOP As Collection = New Collection()
        Dim colInLinkProcesses As Collection = New Collection() 'processes that come into oProcess
        Dim colOtherProcesses As Collection
        Dim collInsertOP As Collection
        Dim colOutLinkProcesses As Collection 'processes that go out from oProcess
        Dim dNewMMStartTime As Double
        Dim dNewOPStartTime As Double
        Dim dNewPStartTime As Double
        Dim lTargetIndex As Short
        Dim lMehrmannIndex As Short
        Dim iSourceIndex As Integer
        Dim iTargetIndex As Integer
        Dim oRepVorgangLastProcess As CD_Process = oProcess.GetMehrMann 'get the Mehrmann
        Dim oInLinkProcessRelation As CDR_Process
        Dim oCurrentProcess As CD_Process
        Dim oTargetWP As CD_Workplace

        oCCallStack.Add("CD_RelPWList::SimMoving")

        'Move the given process
        dNewPStartTime = dNewStartTime
        oProcess.SimMoveMyself(oWorkplace, dNewPStartTime, collRemoveOP, colInLinkProcesses)
        oProcess.oWorkplaceRelation.dStartTime = dNewPStartTime - oProcess.oWorkplaceRelation.oWorkplace.GetStartTime(oProcess.oProductVariant)

        ' The process must be in this list; its position after the move selects which process
        ' follows.
        iSourceIndex = GetSequenceNumber(oProcess)

        If iSourceIndex + 1 <= colProcessWorkplace.Count Then
            'Now move all following processes
            oCurrentProcess = colProcessWorkplace(iSourceIndex + 1).oProcess

            SimMoving(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime)
        End If
        'All following processes moved

        ' for predecessors without process time
        If colInLinkProcesses.Count <> 0 Then
            For lTargetIndex = 1 To CShort(colInLinkProcesses.Count)
                oInLinkProcessRelation = colInLinkProcesses.Item(lTargetIndex)
                oCurrentProcess = oInLinkProcessRelation.oIn

                If Not oCurrentProcess.bSimRemoved Then
                    If IsSomething(oCurrentProcess.oWorkplace) Then
                        ' Unlike SimInsert, workplaces are told apart here by sequence number and
                        ' stations by reference.
                        If (oCurrentProcess.oWorkplace.GetSequenceNumber() <> oWorkplace.GetSequenceNumber()) And (oCurrentProcess.oWorkplace.oStation Is oWorkplace.oStation) Then
                            If System.Math.Round(oCurrentProcess.GetStartTime(), 5) < System.Math.Round(oProcess.GetStartTime() + oProcess.dTime, 5) Then
                                oTargetWP = oCurrentProcess.oWorkplace
                                oTargetWP.SimRemovePro(oCurrentProcess)
                                oTargetWP.SimInsert(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime, True, False)
                            End If
                        End If
                    End If
                End If

            Next
        End If

        colOtherProcesses = New Collection
        collInsertOP = New Collection

        'check the boundaries of constrains and change redirect the process if needed
        colOutLinkProcesses = oProcess.GetOutlinks(False)
        For Each oCurrentProcess In colOutLinkProcesses
            ' For each such successor, SimMoveMyself is first called with its earliest start,
            ' using scratch collections that are discarded afterwards. SimMoving follows only when
            ' that start is earlier than the successor's current one.
            If (oCurrentProcess.IsBalanced) And (oCurrentProcess.GetMehrMann Is Nothing) And (oCurrentProcess.bSimRemoved = False) Then
                If oCurrentProcess.oWorkplace.oStation.sOID = oWorkplace.oStation.sOID Then
                    iTargetIndex = oCurrentProcess.oWorkplace.GetSequenceNumber(oCurrentProcess)
                    With oCurrentProcess.oWorkplace.GetRWPListBysOID(oCurrentProcess.oProductVariant.sOID)
                        If iTargetIndex > 1 Then
                            'oProcess is not the first process.
                            dNewOPStartTime = (.colProcessWorkplace(iTargetIndex - 1).oProcess).GetStartTime + .colProcessWorkplace(iTargetIndex - 1).oProcess.dTime
                        Else
                            dNewOPStartTime = oCurrentProcess.oWorkplace.GetStartTime(oCurrentProcess.oProductVariant)
                        End If

                        'first the orginal process has to moved
                        oCurrentProcess.SimMoveMyself(oWorkplace, dNewOPStartTime, colOtherProcesses, collInsertOP)

                        'then move the connected processes
                        If System.Math.Round(dNewOPStartTime, 5) < System.Math.Round(oCurrentProcess.GetStartTime(), 5) Then
                            oCurrentProcess.oWorkplace.SimMoving(oCurrentProcess, dNewOPStartTime)
                        End If
                    End With
                End If
            End If
        Next
        colOtherProcesses = Nothing
        collInsertOP = Nothing

        If IsSomething(oRepVorgangLastProcess) Then
            If oRepVorgangLastProcess.bSimRemoved = False Then
                'a mehrmann exists
                If IsSomething(oRepVorgangLastProcess.oWorkplaceRelation) Then
                    ' if mehrmann exists in WP relation
                    If System.Math.Round(oRepVorgangLastProcess.GetStartTime(), 5) < System.Math.Round(oProcess.GetStartTime(), 5) _
                        And oRepVorgangLastProcess.oWorkplace.oStation.sOID = oProcess.oWorkplace.oStation.sOID _
                        And oProcess.oWorkplace.sOID <> oRepVorgangLastProcess.oWorkplace.sOID _
                        Then
                        oRepVorgangLastProcess.oWorkplace.SimMoving(oRepVorgangLastProcess, oProcess.GetStartTime())
                    Else
                        ' Here the later-start check compares rounded values, while the floor at
                        ' this process's start below compares unrounded ones.
                        If System.Math.Round(oRepVorgangLastProcess.GetStartTime(), 5) > System.Math.Round(oProcess.GetStartTime(), 5) _
                            And oRepVorgangLastProcess.oWorkplace.oStation.sOID = oProcess.oWorkplace.oStation.sOID _
                            And oProcess.oWorkplace.sOID <> oRepVorgangLastProcess.oWorkplace.sOID _
                            Then
                            'get last process in mehrmann operation
                            lMehrmannIndex = oRepVorgangLastProcess.oWorkplace.GetSequenceNumber(oRepVorgangLastProcess)
                            With oRepVorgangLastProcess.oWorkplace.GetRWPListBysOID(oRepVorgangLastProcess.oProductVariant.sOID)
                                If lMehrmannIndex > 1 Then
                                    'oProcess is not the first process.
                                    dNewMMStartTime = (.colProcessWorkplace(lMehrmannIndex - 1).oProcess).GetStartTime + _
                                                      .colProcessWorkplace(lMehrmannIndex - 1).oProcess.dTime
                                Else
                                    dNewMMStartTime = oRepVorgangLastProcess.oWorkplace.GetStartTime(oRepVorgangLastProcess.oProductVariant)
                                End If
                            End With
                            'if the new mehrmann process time is smaller than newprocessime,

                            If dNewMMStartTime < oProcess.GetStartTime Then
                                dNewMMStartTime = oProcess.GetStartTime
                            End If
                            oRepVorgangLastProcess.oWorkplace.SimMoving(oRepVorgangLastProcess, dNewMMStartTime)
                        End If
                    End If

                End If
            End If
        End If

        oCCallStack.RemoveLast()

    End Function

    'oProcess is a mehrmann and might have to be moved to a different workplace
    'bMoveMehrmann is used to mark if the mehrmann should be moved inside the workplace or not for a displacement of the current process
    Public Sub SimMoveInside(ByRef oProcess As CD_Process, ByRef oRepProcess As CD_Process, ByRef bMoveMehrmann As Boolean)
        ' Re-places a process within this workplace. It is removed, then inserted just before its
        ' Mehrmann counterpart of the same variant if that counterpart sits in the Mehrmann's
        ' workplace, or appended at the end otherwise, and the list is re-timed. If no counterpart
        ' exists in this variant, only oOldWorkplace is set and nothing moves.
        Dim oMehrmannSameVariant As CD_Process
        oCCallStack.Add("CD_RelPWList::SimMoveInside")

        Dim oMehrmann As CD_Process
        Dim oPrevProcess As CD_Process
        Dim oCurrentProcess As CD_Process
        Dim dNewPStartTime As Double
        Dim iSourceIndex As Integer
        Dim iTargetIndex As Integer
        Dim oTargetWP As CD_Workplace

        'get the Mehrmann
        Dim oRepVorgangLastProcess As CD_Process = oProcess.GetMehrMann

        ' The Mehrmann stays marked as removed during the re-timing below, so link handling skips
        ' it until the flag is cleared right before its own re-insert. The process's flag is reset
        ' by AddProcess.
        If IsSomething(oRepVorgangLastProcess) And bMoveMehrmann Then
            oProcess.bSimRemoved = True
            oRepVorgangLastProcess.bSimRemoved = True
        End If

        'find the same process for the mehrmann (might be in different variant)
        If IsSomething(oRepProcess) Then
            If oRepProcess.IsInSameVariant(oProcess) Then
                oMehrmannSameVariant = oRepProcess
            Else
                ' The counterpart is the same process in this process's variant. One found in a
                ' different workplace from oRepProcess is ignored, and the process then goes to
                ' the end.
                oMehrmannSameVariant = oRepProcess.GetSameProcInVariant(oProcess.oProductVariant)
                If IsSomething(oMehrmannSameVariant) Then
                    If oMehrmannSameVariant.oWorkplace.sOID <> oRepProcess.oWorkplace.sOID Then
                        'the mehrmann is not in the correct workplace
                        oMehrmannSameVariant = Nothing
                    End If
                Else
                    ' we do not have a mehrmann
                    oProcess.oOldWorkplace = oProcess.oWorkplace
                    GoTo Leave
                End If
            End If
        End If

        ' remember sequence number before remove
        iSourceIndex = GetSequenceNumber(oProcess)

        'Remove the Process from the workplace
        RemoveProcess(oProcess, False)

        If oMehrmannSameVariant Is Nothing Then
            ' Appended at the current end; the absolute end is converted to a relative start by
            ' subtracting the list start. bCalcOnly True lets the AddProcessNew path skip material
            ' placement.
            dNewPStartTime = GetLastProcessEndTime(True) 'Am Ende der Arbeit p anhängen.

            'add the process at the end of this workplace
            AddProcess(oProcess, colProcessWorkplace.Count + 1, dNewPStartTime - GetStartTime(), False, False, Nothing, False, False, True)
            ' set target indicator to last process
            iTargetIndex = colProcessWorkplace.Count
        Else
            ' add the process before the mehrmann in the workplace
            iTargetIndex = GetSequenceNumber(oMehrmannSameVariant)
            ' calculate the insert start time
            If iTargetIndex > 1 Then
                ' the process is not the first one in this workplace
                oMehrmann = colProcessWorkplace.Item(iTargetIndex - 1).oProcess
                ' dNewPStartTime is the end of the process before the counterpart, or the list
                ' start when the counterpart is first. AddProcess itself receives the process's
                ' current relative start.
                dNewPStartTime = oMehrmann.GetStartTime + oMehrmann.dTime
            Else
                ' the process is added as the new first element
                dNewPStartTime = GetStartTime()
            End If
            AddProcess(oProcess, iTargetIndex, oProcess.GetStartTime() - GetStartTime(), False, False, Nothing, False, True, True)
        End If

        ' If the process moved forward or stayed (source at or after target), it is moved to the
        ' computed start and SimMoving re-times everything after it. If it moved backward, the gap
        ' left at the old position is closed instead by moving whatever now sits there to the end
        ' of its predecessor. For example, moving from 2 to 5 moves the former third process to
        ' the end of the first.
        If iSourceIndex >= iTargetIndex Then
            SimMoving(oProcess, dNewPStartTime)
        ElseIf iSourceIndex < iTargetIndex Then
            If iSourceIndex > 1 Then
                'oProcess is not the first process.
                oPrevProcess = colProcessWorkplace.Item(iSourceIndex - 1).oProcess
                dNewPStartTime = oPrevProcess.GetStartTime() + oPrevProcess.dTime
            Else
                dNewPStartTime = GetStartTime()
            End If

            ' Move the following processes
            oCurrentProcess = colProcessWorkplace(iSourceIndex).oProcess
            SimMoving(oCurrentProcess, dNewPStartTime)

            'connections between movingProcesses of the mehrmann and destination workplace will be checked by the moving func.

        End If

        If bMoveMehrmann Then
            If IsSomething(oRepVorgangLastProcess) AndAlso IsSomething(oRepVorgangLastProcess.oWorkplace) Then
                If Not (oRepVorgangLastProcess.oWorkplace.oStation.sOID = oProcess.oWorkplace.oStation.sOID _
                        And System.Math.Round(oRepVorgangLastProcess.GetStartTime(), 5) = System.Math.Round(oProcess.GetStartTime(), 5)) Then
                    If IsSomething(oRepVorgangLastProcess) Then
                        ' Unless the Mehrmann is already on this station at the same start, it is
                        ' removed and re-inserted as a must insert with bMehrmann. The target is
                        ' the workplace at the same position within this station, starting at this
                        ' process's start.
                        oTargetWP = oWorkplace.oStation.collWorkPlace(oRepVorgangLastProcess.oWorkplace.GetSequenceNumber())
                        oRepVorgangLastProcess.oWorkplace.SimRemovePro(oRepVorgangLastProcess)
                        oProcess.bSimRemoved = False
                        oRepVorgangLastProcess.bSimRemoved = False
                        oTargetWP.SimInsert(oRepVorgangLastProcess, oProcess.GetStartTime(), True, True)
                    End If
                End If
            End If
        End If

Leave:
        oCCallStack.RemoveLast()
    End Sub

    'The Sub SimRemovePro Removes a given process and determines if a moving of the remaining processes is necessary
    'Because oProcess reserves gap and bufferzone this is automatically done when performing relpwlist.removeprocess
    Public Sub SimRemovePro(ByRef oProcess As CD_Process)
        ' Does nothing for a process not in this list. Example: removing the third of five
        ' processes moves the former fourth to the end of the second, and SimMoving re-times the
        ' rest; removing the last process moves nothing.
        oCCallStack.Add("CD_RelPWList::SimRemovePro")

        Dim dNewWPEndTime As Double
        Dim oPrevProcess As CD_Process
        Dim iSeqNum As Integer
        Dim oNxtProcess As CD_Process

        iSeqNum = GetSequenceNumber(oProcess)
        If (iSeqNum = -1) Then GoTo Leave

        RemoveProcess(oProcess, False)
        oProcess.bSimRemoved = True

        If (iSeqNum <= colProcessWorkplace.Count) Then
            oNxtProcess = colProcessWorkplace.Item(iSeqNum).oProcess

            If iSeqNum > 1 Then
                oPrevProcess = colProcessWorkplace.Item(iSeqNum - 1).oProcess
                dNewWPEndTime = oPrevProcess.GetStartTime() + oPrevProcess.dTime
            Else
                'iSeqNum = 1. New EndTime = StartTime of list
                dNewWPEndTime = GetStartTime()
            End If
            SimMoving(oNxtProcess, dNewWPEndTime)

        End If

Leave:
        oCCallStack.RemoveLast()
    End Sub

    'oProcess is inserted into this workplace during simulation
    'bMoveMehrmann is used to mark if the mehrmann should be moved together with the process
    'dSimStartTime is used to indicate which time should be used for inserting the Process (With variant start)
    Public Sub SimMoveOutside(ByRef oProcess As CD_Process, ByRef bMoveMehrmann As Boolean, Optional ByRef dSimStartTime As Double = 0, Optional ByRef bIsMust As Boolean = False, Optional ByRef oRepProcess As CD_Process = Nothing, Optional ByVal bInsertAsLast As Boolean = False)
        ' Inserts a process arriving from elsewhere into this workplace: before its Mehrmann
        ' counterpart if found, as in SimMoveInside, or else at the position SimInsertProcess
        ' picks for dSimStartTime. Following processes, links and the Mehrmann are then handled as
        ' in SimInsert, with two differences. Outgoing-linked processes on other stations are
        ' moved to their earliest start. A Mehrmann without a workplace goes to another workplace
        ' of this station.
        Dim iSourceIndex As Integer
        Dim oMehrmannSameVariant As CD_Process
        Dim collRemoveOP As Collection = New Collection()
        Dim colInLinkProcesses As Collection = New Collection() 'processes that come into oProcess
        Dim colOutLinkProcesses As Collection 'processes that go out from oProcess
        Dim dNewOPStartTime As Double
        Dim dNewPStartTime As Double
        Dim lTargetIndex As Short
        Dim lWPIndex As Short
        Dim iTargetIndex As Integer
        Dim oRepVorgangLastProcess As CD_Process = oProcess.GetMehrMann 'get the Mehrmann
        Dim oTargetWP As CD_Workplace
        Dim oInLinkProcessRelation As CDR_Process
        Dim oRWPList As CD_RelPWList
        Dim oCurrentProcess As CD_Process
        Dim oOtherWP As CD_Workplace
        Dim sMehrmannStationOID As String
        Dim sProcessStationOID As String

        If IsSomething(oRepVorgangLastProcess) And bMoveMehrmann Then
            oProcess.bSimRemoved = True
            oRepVorgangLastProcess.bSimRemoved = True
        End If

        'find the same process for the mehrmann (might be in different variant)
        If IsSomething(oRepProcess) Then
            If oRepProcess.IsInSameVariant(oProcess) Then
                oMehrmannSameVariant = oRepProcess
            Else
                oMehrmannSameVariant = oRepProcess.GetSameProcInVariant(oProcess.oProductVariant)
                If IsSomething(oMehrmannSameVariant) Then
                    If oMehrmannSameVariant.oWorkplace.sOID <> oRepProcess.oWorkplace.sOID Then
                        'the mehrmann is not in the correct workplace
                        oMehrmannSameVariant = Nothing
                    End If
                End If
            End If
        End If

        If oMehrmannSameVariant Is Nothing Then
            If Not IsNothing(dSimStartTime) And Not IsNothing(bIsMust) Then
                dNewPStartTime = dSimStartTime
                iSourceIndex = SimInsertProcess(oProcess, dNewPStartTime, bIsMust, False, False, bInsertAsLast)
                oProcess.SimMoveMyself(oWorkplace, dNewPStartTime, collRemoveOP, colInLinkProcesses)
                oProcess.oWorkplaceRelation.dStartTime = dNewPStartTime - oProcess.oWorkplaceRelation.oWorkplace.GetStartTime(oProcess.oProductVariant)
            End If
        Else
            ' add the process before the mehrmann in the workplace
            iSourceIndex = GetSequenceNumber(oMehrmannSameVariant)
            ' Inserted before the counterpart with bResetManualRemoved True. The start is the end
            ' of the process now before it, or the list start at position 1. oMehrmannSameVariant
            ' is reused to hold that preceding process.
            AddProcess(oProcess, iSourceIndex, -1, False, False, Nothing, False, True, False)
            If iSourceIndex > 1 Then
                oMehrmannSameVariant = colProcessWorkplace(iSourceIndex - 1).oProcess
                dNewPStartTime = oMehrmannSameVariant.GetStartTime() + oMehrmannSameVariant.dTime
            Else
                dNewPStartTime = GetStartTime()
            End If
            oProcess.SimMoveMyself(oWorkplace, dNewPStartTime, collRemoveOP, colInLinkProcesses)
            oProcess.oWorkplaceRelation.dStartTime = dNewPStartTime - oProcess.oWorkplaceRelation.oWorkplace.GetStartTime(oProcess.oProductVariant)
        End If

        If iSourceIndex < colProcessWorkplace.Count Then
            'Now move all following processes
            oCurrentProcess = colProcessWorkplace(iSourceIndex + 1).oProcess
            SimMoving(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime)
        End If

        For lTargetIndex = 1 To CShort(colInLinkProcesses.Count)
            oInLinkProcessRelation = colInLinkProcesses.Item(lTargetIndex)
            oCurrentProcess = oInLinkProcessRelation.oIn

            If Not oCurrentProcess.bSimRemoved Then
                If IsSomething(oCurrentProcess.oWorkplace) Then
                    If (oCurrentProcess.oWorkplace.sOID <> oWorkplace.sOID) And (oCurrentProcess.oWorkplace.oStation.sOID = oWorkplace.oStation.sOID) Then
                        If System.Math.Round(oCurrentProcess.GetStartTime(), 5) < System.Math.Round(oProcess.GetStartTime() + oProcess.dTime, 5) Then
                            oOtherWP = oCurrentProcess.oWorkplace
                            oOtherWP.SimRemovePro(oCurrentProcess)
                            oOtherWP.SimInsert(oCurrentProcess, oProcess.GetStartTime() + oProcess.dTime, True, False)
                        End If
                    End If
                End If
            End If
        Next

        'check the boundaries of constrains and change redirect the process if needed
        colOutLinkProcesses = oProcess.GetOutlinks(False)
        For Each oCurrentProcess In colOutLinkProcesses
            If oCurrentProcess.IsBalanced Then
                If (oCurrentProcess.GetMehrMann Is Nothing) And (oCurrentProcess.bSimRemoved = False) Then
                    If oCurrentProcess.oWorkplace.oStation.sOID = oWorkplace.oStation.sOID Then
                        iTargetIndex = oCurrentProcess.oWorkplace.GetSequenceNumber(oCurrentProcess)
                        oRWPList = oCurrentProcess.oWorkplace.GetRWPListBysOID(oCurrentProcess.oProductVariant.sOID)
                        If iTargetIndex > 1 Then
                            dNewOPStartTime = oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.GetStartTime() + oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.dTime
                        Else
                            dNewOPStartTime = oCurrentProcess.oWorkplace.GetStartTime(oCurrentProcess.oProductVariant)
                        End If

                        If System.Math.Round(dNewOPStartTime, 5) < System.Math.Round(oCurrentProcess.GetStartTime(), 5) Then
                            oCurrentProcess.oWorkplace.SimMoving(oCurrentProcess, dNewOPStartTime)
                        End If
                    Else
                        ' Successors on other stations are moved to their earliest start even when
                        ' that is later than their current start.
                        oOtherWP = oCurrentProcess.oWorkplace
                        iTargetIndex = oCurrentProcess.oWorkplace.GetSequenceNumber(oCurrentProcess)
                        oRWPList = oCurrentProcess.oWorkplace.GetRWPListBysOID(oCurrentProcess.oProductVariant.sOID)
                        If iTargetIndex > 1 Then
                            dNewOPStartTime = oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.GetStartTime() + oRWPList.colProcessWorkplace(iTargetIndex - 1).oProcess.dTime
                        Else
                            dNewOPStartTime = oCurrentProcess.oWorkplace.GetStartTime(oCurrentProcess.oProductVariant)
                        End If
                        oCurrentProcess.oWorkplace.SimMoving(oCurrentProcess, dNewOPStartTime)
                    End If
                End If
            End If
        Next

        ' A missing workplace is represented by an empty station OID in the comparison below.
        If bMoveMehrmann Then
            If IsSomething(oRepVorgangLastProcess) Then
                If Not oRepVorgangLastProcess.oWorkplace Is Nothing Then
                    sMehrmannStationOID = oRepVorgangLastProcess.oWorkplace.oStation.sOID
                Else
                    sMehrmannStationOID = ""
                End If
                If Not oProcess.oWorkplace Is Nothing Then
                    sProcessStationOID = oProcess.oWorkplace.oStation.sOID
                Else
                    sProcessStationOID = ""
                End If

                If Not (sMehrmannStationOID = sProcessStationOID _
                        And System.Math.Round(oRepVorgangLastProcess.GetStartTime(), 5) = System.Math.Round(oProcess.GetStartTime(), 5)) Then
                    If Not oRepVorgangLastProcess.oWorkplace Is Nothing Then
                        lWPIndex = oRepVorgangLastProcess.oWorkplace.GetSequenceNumber()
                        oTargetWP = oWorkplace.oStation.collWorkPlace(lWPIndex)
                        oRepVorgangLastProcess.oWorkplace.SimRemovePro(oRepVorgangLastProcess)
                        oProcess.bSimRemoved = False
                        oRepVorgangLastProcess.bSimRemoved = False
                        oTargetWP.SimInsert(oRepVorgangLastProcess, oProcess.GetStartTime(), True, True)
                    Else
                        lWPIndex = 0
                        ' lFindOtherWPInStation returns the first workplace of the station other
                        ' than this one; with a single workplace nothing is inserted.
                        oTargetWP = lFindOtherWPInStation(oWorkplace.oStation, oWorkplace)
                        If Not oTargetWP Is Nothing Then
                            oTargetWP.SimInsert(oRepVorgangLastProcess, oProcess.GetStartTime(), True, True)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sum of value-adding time: each process's dTime (or dMaxTime with bAt100) times
    ''' dValueAdding/100, so 30 at 40 percent adds 12. An automatic station reports 0 regardless of
    ''' its processes.
    ''' </summary>
    Public Function GetValueAddingTime(Optional ByRef bAt100 As Boolean = False) As Double
        Dim oProcess As CDR_ProcessWorkplace
        GetValueAddingTime = 0.0#

        If oWorkplace.oStation.Processtype <> enumStationType.ST_AUTO Then
            For Each oProcess In colProcessWorkplace
                If bAt100 = True Then
                    GetValueAddingTime = GetValueAddingTime + ((oProcess.oProcess.dMaxTime) * (oProcess.oProcess.dValueAdding) / 100)
                Else
                    GetValueAddingTime = GetValueAddingTime + ((oProcess.oProcess.dTime) * (oProcess.oProcess.dValueAdding) / 100)
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' Reorganizes a non-empty list by adding a temporary process with a fresh temporary OID at the
    ''' end. It then hands that process and the current first process to the station's MoveProcess,
    ''' and finally removes the temporary process through the workplace with an update. An empty
    ''' list is left alone, and True is returned in every case.
    ''' </summary>
    Public Function ReorganizeProcessesInVariant() As Boolean
        oCCallStack.Add("CD_RelPWList::ReorganizeProcessesInVariant")

        'Reorganize Processes at the workplace
        If mvarcolProcessWorkplace.Count > 0 Then
            Dim tempOID As String = oCDataMan.GetTempOID()
            Dim proTemp As CD_Process = New CD_Process()

            proTemp.Init(tempOID, tempOID, oCDAta)
            proTemp.oProductVariant = oProductVariant

            Dim index As Integer = mvarcolProcessWorkplace.Count + 1
            AddProcess(proTemp, index, oWorkplace.GetLastProcessEndTime(True), False, False, Nothing, False, True)
            oWorkplace.oStation.MoveProcess(proTemp, mvarcolProcessWorkplace.Item(1).oProcess, oWorkplace)
            oWorkplace.RemoveProcess(proTemp, True)
        End If
        ReorganizeProcessesInVariant = True

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Checks that processes with a persisted TSA (real OID not temporary) carry
    ''' lE5SequenceNumberTSA 1, 2, 3 and so on in list order. Processes without one are skipped and
    ''' use no number. Example: numbers 1, 2, 4 fail at the third TSA process.
    ''' </summary>
    Friend Function CheckTSAConsistencyOnLoad() As Boolean
        Dim countTSA As Integer = 1
        For Each cPro As CDR_ProcessWorkplace In mvarcolProcessWorkplace
            If IsSomething(cPro.oProcess.oTSA) AndAlso Not oCDataMan.IsTempID(cPro.oProcess.oTSA.sOIDReal) Then
                If cPro.lE5SequenceNumberTSA <> countTSA Then
                    Return False
                End If
                countTSA += 1
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares by reference, not by OID, and returns Nothing when the station has no other
    ''' workplace.
    ''' </summary>
    Private Function lFindOtherWPInStation(ByVal oStation As CD_Station, ByVal oNotThisWP As CD_Workplace) As CD_Workplace

        For Each oWP As CD_Workplace In oStation.collWorkPlace
            If Not oWP Is oNotThisWP Then
                Return oWP
            End If
        Next oWP

        Return Nothing
    End Function

    ''' <summary>
    ''' Set by callers so that the next CalcWalkway rebuilds the per-process walkway lengths;
    ''' CalcWalkway clears it again.
    ''' </summary>
    Public Property bIsCurrentStation() As Boolean
        Get
            Return m_currentStation
        End Get
        Set(ByVal value As Boolean)
            m_currentStation = value
        End Set
    End Property

End Class
