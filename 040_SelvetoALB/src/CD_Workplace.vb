' Models one workplace inside a station of a line. It keeps one relation list of processes per
' product variant, plus a lock status, a multi-cycle count and limit, a work area, layout geometry
' and a container-area side. Time and capacity queries are passed on to the variant's relation
' list (found by variant OID) or to the owning station's cycle time. After processes change,
' UpdateAfterBalance works out how many consecutive workplaces this one must span. CalcPossibleMCC
' then walks and may create followers, and UpdateFollowingWorkplaces locks or reopens them before
' container positions, walkway and drift are refreshed. A new instance needs Init after
' construction, so it is announced to the view controller and gets its per-variant relation lists.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Selveto.ALB.modMain.enumFeature
Friend Class CD_Workplace
	Implements _CDDataObject
    ''' <summary>
    ''' Fixed value reported through the _CDDataObject rLevel member; it is not stored per instance.
    ''' </summary>
    Private Const m_rLevel As Single = 5
	''' <summary>
	''' Set only by Init and cleared by TearDown; dCycleTime throws when it is Nothing, so most time
	''' calculations need Init to have run first.
	''' </summary>
	Private m_oStation As CD_Station
	''' <summary>
	''' Written by SetDirty and copied by Clone through CloneSetData.
	''' </summary>
	Private m_bDirty As Boolean


	Public lE5SequenceNumber As Integer
	''' <summary>
	''' Identity used by the interface sOID, by the backup comparison in DataHasChanged and by
	''' CheckAndRepairMulticycle to recognise this instance; it is kept apart from the real OID,
	''' which Init or SetOIDReal sets.
	''' </summary>
	Private mvarsOID As String
	Private mvarsOIDReal As String

	Private mvarsName As String
	''' <summary>
	''' Writes through the LockStatus property notify the view controller; CloneSetData and the
	''' constructor write this field directly without any notification.
	''' </summary>
	Private m_LockStatus As enumLockStatus
    Private m_oWorkArea As CD_WorkArea


    ''' <summary>
    ''' S_NOTHING means the side is still undecided; the eContainerAreaSide getter resolves and
    ''' caches it lazily.
    ''' </summary>
    Private m_eContainerAreaSide As enumSide
    ''' <summary>
    ''' Holds one relation list per product variant; GetRWPListBysOID finds the entry by the
    ''' variant's OID with a linear search.
    ''' </summary>
    Private m_collRelPVList As CD_RelPWListCol


    ''' <summary>
    ''' CalcPosition fills Y, X, Width and Length for drawing; SetData may overwrite X and Y.
    ''' </summary>
    Public pGeometry As New C_GeometryL

    ''' <summary>
    ''' Number of consecutive workplaces, this one included, that one cycle of work here spans. The
    ''' constructor starts it at 1, and several readers turn a 0 back into 1.
    ''' </summary>
    Private m_lMultiCycleCount As Integer
    ''' <summary>
    ''' A value of 0 means no limit of its own; a positive value caps the count in
    ''' UpdateAfterBalance and replaces the global maximum in GetMaxCapacityTime.
    ''' </summary>
    Private m_lMultiCycleLimit As Integer


    Public lSequenceNumber As Integer
    ''' <summary>
    ''' Set by the two-argument AttachWorkingUnit and copied by Clone.
    ''' </summary>
    Private m_sNodeIdForWU As String
    ''' <summary>
    ''' Exposed as collWorkers; AttachWorkingUnit and RemoveWorkingUnit allow at most one entry in
    ''' it.
    ''' </summary>
    Private m_collWorkingUnit As CD_WorkingUnitColl
    Private m_oBehavior As CD_Behavior


    Private m_oRelWpTool As CDR_ToolWorkplace
    Private m_collToolRelations As New Dictionary(Of String, CDR_ToolWorkplace)


    Public Property oRelWpTool() As CDR_ToolWorkplace
        Get
            Return m_oRelWpTool
        End Get
        Set(ByVal Value As CDR_ToolWorkplace)
            m_oRelWpTool = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is read-only, but the collection it returns can still be changed by callers.
    ''' </summary>
    Public ReadOnly Property collWorkers() As CD_WorkingUnitColl
        Get
            Return m_collWorkingUnit
        End Get
    End Property

    Public Property oBehavior() As CD_Behavior
        Get
            Return m_oBehavior
        End Get
        Set(ByVal Value As CD_Behavior)
            m_oBehavior = Value
        End Set
    End Property
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the whole per-variant collection, so any list held by callers is no
    ''' longer the one this workplace uses.
    ''' </summary>
    Friend Property colRelRWList() As CD_RelPWListCol
        Get
            colRelRWList = m_collRelPVList
        End Get
        Set(ByVal Value As CD_RelPWListCol)
            m_collRelPVList = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter has side effects. If no process in any variant list has material, the cached side
    ''' is reset to S_NOTHING. An undecided side is then worked out by GetContainerAreaSide and
    ''' stored. When at least one process has material, a side cached earlier is kept.
    ''' </summary>
    Friend Property eContainerAreaSide() As enumSide
        Get
            Dim bModelsWithMaterial As Boolean
            Dim oRelPW As CD_RelPWList
            Dim oRelPVP As CDR_ProcessWorkplace

            For Each oRelPW In colRelRWList
                For Each oRelPVP In oRelPW.colProcessWorkplace
                    If oRelPVP.oProcess.HasMaterial Then
                        bModelsWithMaterial = True
                        ' Exit For only leaves the inner loop; the outer loop keeps running, but
                        ' the flag stays True, so the result does not change.
                        Exit For
                    End If
                Next oRelPVP
            Next oRelPW

            If bModelsWithMaterial = False Then m_eContainerAreaSide = enumSide.S_NOTHING

            If m_eContainerAreaSide = enumSide.S_NOTHING Then m_eContainerAreaSide = GetContainerAreaSide()
            eContainerAreaSide = m_eContainerAreaSide
        End Get
        Set(ByVal Value As enumSide)
            m_eContainerAreaSide = Value
        End Set
    End Property

    Friend ReadOnly Property lMultiCycleLimit() As Integer
        Get
            lMultiCycleLimit = m_lMultiCycleLimit
        End Get
    End Property

    Public ReadOnly Property oStation() As CD_Station
        Get
            oStation = m_oStation
        End Get
    End Property

    ''' <summary>
    ''' Exposes the Integer field as Short; the capacity and drift calculations read the count
    ''' through this property.
    ''' </summary>
    Friend Property lMultiCycleCount() As Short
        Get
            Return m_lMultiCycleCount
        End Get
        Set(ByVal Value As Short)
            m_lMultiCycleCount = Value
        End Set
    End Property


    ''' <summary>
    ''' Setting the value the workplace already has submits nothing. Only a real change reaches the
    ''' view controller as H_UPDATE.
    ''' </summary>
    Friend Property LockStatus() As enumLockStatus
        Get
            LockStatus = m_LockStatus
        End Get
        Set(ByVal Value As enumLockStatus)
            If m_LockStatus <> Value Then
                m_LockStatus = Value
                oCViewController.Submit(Me, enumHint.H_UPDATE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the station, so every workplace of a station shares its cycle time. Both the
    ''' variant and the station are required. When the variant is Nothing the message names it;
    ''' otherwise it names the station.
    ''' </summary>
    Public Function dCycleTime(ByRef oPV As CD_ProductVariant) As Double
        Const sPROC = "CD_Workplace::dCycleTime"

        Dim bValidParams As Boolean
        ' Both sides of And are evaluated here, so both checks always run.
        bValidParams = IsSomething(oPV) And IsSomething(m_oStation)

        If bValidParams Then
            dCycleTime = m_oStation.dCycleTime(oPV)
        Else
            Dim sMessage As String
            sMessage = TT("An error occured in CD_Workplace::dCycleTime.")
            If oPV Is Nothing Then Throw New System.Exception(sMessage & TT("No product variant provided."))
            Throw New System.Exception(sMessage & TT("Pointer to station is empty."))
        End If
    End Function

    Friend ReadOnly Property sName() As String
        Get
            sName = mvarsName
        End Get
    End Property

    Public Property oWorkArea() As CD_WorkArea
        Get
            Return m_oWorkArea
        End Get
        Set(ByVal Value As CD_WorkArea)
            m_oWorkArea = Value
        End Set
    End Property

    Public Property NodeIdForWU() As String
        Get
            Return m_sNodeIdForWU
        End Get
        Set(value As String)
            m_sNodeIdForWU = value
        End Set
    End Property

    ''' <summary>
    ''' Returns how many cycles the workplace can really span when lNecessaryMCC are wanted. A
    ''' request no larger than the current count is returned unchanged, because shrinking needs no
    ''' followers. Otherwise it walks lNecessaryMCC-1 followers. Free followers beyond the current
    ''' span are adopted, a blocked one either gets a new station inserted or ends the span, and a
    ''' missing one causes a station to be appended. Example: count 1, needed 3, first follower
    ''' empty and open, second holding processes, bDeleteEmptyStations off: result 2.
    ''' </summary>
    Private Function CalcPossibleMCC(ByVal lNecessaryMCC As Integer) As Short
        Const sPROC As String = "CD_Workplace::CalcPossibleMCC"
        oCCallStack.Add(sPROC)

        Dim bInsertBefore As Boolean
        Dim lNewMCC As Short
        Dim lCount As Integer
        Dim oNewStation As CD_Station
        Dim oActiveWorkplace As CD_Workplace

        Dim lNTILTL As Integer


        ' Only growing the span needs the walk; lNewMCC starts at the request and is lowered only
        ' when a blocked follower ends the span.
        If lNecessaryMCC > m_lMultiCycleCount Then
            oActiveWorkplace = Me
            lNewMCC = lNecessaryMCC
            lNTILTL = lNecessaryMCC - 1
            ' Each step moves one workplace forward with the matching lookup and falls back to the
            ' drift lookup, the same navigation used everywhere else in this class.
            For lCount = 1 To lNTILTL
                If IsSomething(oActiveWorkplace) Then
                    If oActiveWorkplace.GetNextWorkplace Is Nothing Then
                        oActiveWorkplace = oActiveWorkplace.GetNextWorkplaceforDrift()
                    Else
                        oActiveWorkplace = oActiveWorkplace.GetNextWorkplace()
                    End If
                End If
                If IsSomething(oActiveWorkplace) Then
                    ' Records whether the follower's station height differs from this station's;
                    ' the blocking test below uses it together with bNotDefined.
                    bInsertBefore = oActiveWorkplace.oStation.oHeight.iAllHeights <> m_oStation.oHeight.iAllHeights

                    ' Followers with lCount below the current count already belong to this span
                    ' and are left alone.
                    If lCount >= m_lMultiCycleCount Then
                        ' An empty, open follower joins the span. It takes over this station's
                        ' process type and, with F_CHECK_STATIONHEIGHT, its height as well.
                        If oActiveWorkplace.HasProcess = False And oActiveWorkplace.LockStatus = enumLockStatus.SS_OPEN Then
                            oActiveWorkplace.oStation.Processtype = oStation.Processtype
                            If oFeature.IsFeatureSet(F_CHECK_STATIONHEIGHT) Then oActiveWorkplace.oStation.oHeight.iAllHeights = oStation.oHeight.iAllHeights
                        Else
                            'Workplace is blocked
                            If oActiveWorkplace.LockStatus <> enumLockStatus.SS_OPEN Or _
                                oActiveWorkplace.HasProcess() = True Or _
                                (oActiveWorkplace.oStation.Processtype <> oStation.Processtype And _
                                 oActiveWorkplace.oStation.Processtype <> enumStationType.ST_NOTHING Or _
                                 bInsertBefore And Not oActiveWorkplace.oStation.oHeight.bNotDefined) Then
                                     'then insert new station
                                     If oGlobalSettings.bDeleteEmptyStations() Then
                                         ' A station is inserted relative to the blocked
                                         ' follower's station. The pointer then moves back one
                                         ' workplace, so the next loop step's forward move
                                         ' examines that position again.
                                         oNewStation = oActiveWorkplace.oStation.oLine.InsertStation("", "", oActiveWorkplace.oStation, -1, True, False, False)
                                         If oActiveWorkplace.GetPreviousWorkplace Is Nothing Then
                                             oActiveWorkplace = oActiveWorkplace.GetPreviousWorkplaceforDrift()
                                         Else
                                             oActiveWorkplace = oActiveWorkplace.GetPreviousWorkplace()
                                         End If
                                         oNewStation.Processtype = oStation.Processtype
                                         If oFeature.IsFeatureSet(F_CHECK_STATIONHEIGHT) Then oNewStation.oHeight.iAllHeights = oStation.oHeight.iAllHeights
                                     Else
                                         ' Without permission to insert stations, the span ends at
                                         ' the workplaces reached so far. Example: the blocked
                                         ' follower at lCount 2 gives a result of 2.
                                         lNewMCC = lCount
                                         Exit For
                                     End If
                                 End If
                        End If
                    End If
                Else
                    ' There is no follower at this position, so a station is added with no
                    ' reference station. It gets this station's process type, and its height when
                    ' the feature is set.
                    oNewStation = oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
                    If IsSomething(oActiveWorkplace) Then
                        If oActiveWorkplace.GetNextWorkplace Is Nothing Then
                            oActiveWorkplace = oActiveWorkplace.GetNextWorkplaceforDrift()
                        Else
                            oActiveWorkplace = oActiveWorkplace.GetNextWorkplace()
                        End If
                    End If
                    oNewStation.Processtype = oStation.Processtype
                    If oFeature.IsFeatureSet(F_CHECK_STATIONHEIGHT) Then oNewStation.oHeight.iAllHeights = oStation.oHeight.iAllHeights
                End If
            Next lCount
        Else
            lNewMCC = lNecessaryMCC
        End If

        ' The call-stack entry pushed at the start is removed before returning.
        oCCallStack.RemoveLast()
        CalcPossibleMCC = lNewMCC
    End Function

    ''' <summary>
    ''' Builds a copy attached to oParent. Init runs with bCloning True, so nothing is announced to
    ''' the view and no empty relation lists are created. Lock status, container side and dirty flag
    ''' go through CloneSetData to avoid the LockStatus setter's notification. Each variant list is
    ''' then cloned with the new workplace as owner. The work area and tool relation are cloned, so
    ''' this workplace must have a work area.
    ''' </summary>
    Friend Function Clone(ByRef oParent As CD_Station, ByRef ocDataClone As CD_Data) As CD_Workplace
        Dim oNewWorkplace As New CD_Workplace
        Dim oRelPVList As CD_RelPWList

        oNewWorkplace.Init(mvarsOID, mvarsOIDReal, oParent, mvarsName, m_lMultiCycleCount, m_lMultiCycleLimit, True)
        oNewWorkplace.CloneSetData(m_eContainerAreaSide, m_LockStatus, m_bDirty)
        oNewWorkplace.oWorkArea = m_oWorkArea.Clone

        oNewWorkplace.pGeometry = pGeometry.Clone()

        oNewWorkplace.lSequenceNumber = lSequenceNumber
        oNewWorkplace.m_sNodeIdForWU = m_sNodeIdForWU
        For Each oRelPVList In colRelRWList
            oNewWorkplace.colRelRWList.AddReference(oRelPVList.Clone(oNewWorkplace, ocDataClone))
        Next oRelPVList


        ' The new instance already owns a CD_Behavior from its constructor; the attributes of this
        ' one are copied into it.
        oNewWorkplace.oBehavior.CopyAttributes(m_oBehavior, oNewWorkplace)
        oNewWorkplace.oRelWpTool = m_oRelWpTool.Clone

        Return oNewWorkplace
    End Function

    ''' <summary>
    ''' Returns both multi-cycle values through ByRef parameters.
    ''' </summary>
    Friend Sub GetMultiCycleData(ByRef lCount As Integer, ByRef lLimit As Integer)
        lCount = m_lMultiCycleCount
        lLimit = m_lMultiCycleLimit
    End Sub

    ''' <summary>
    ''' Workers are counted as the multi-cycle count, one per spanned workplace. This holds only for
    ''' a workplace with processes, and either a manual process type outside PMS mode or, in PMS
    ''' mode, the name "Werker". Example: manual, count 3, processes present gives 3; an empty
    ''' workplace gives 0.
    ''' </summary>
    Friend Function GetNumberOfWorkers() As Integer
        If Me.HasProcess And ((Not oFeature.IsPMS And GetProcessType() = enumStationType.ST_MANU) Or _
           (oFeature.IsPMS And sName = "Werker")) Then
            Return m_lMultiCycleCount
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Orders two workplaces by their work-area centers of gravity: smaller Y first, then smaller X
    ''' when Y is equal. Example: (X 5, Y 2) against (X 1, Y 3) gives True. Exactly equal centers
    ''' are decided by comparing work-area names as strings, so two workplaces with equal names are
    ''' never left of each other.
    ''' </summary>
    Public Function IsLeftOf(ByRef oWorkplace As CD_Workplace) As Boolean
        Const sPROC As String = "IsLeftOf"
        oCCallStack.Add(sPROC)

        Dim oCoordinates1 As C_GeometryL
        Dim oCoordinates2 As C_GeometryL

        oCoordinates1 = oWorkArea.GetCenterOfGravity
        oCoordinates2 = oWorkplace.oWorkArea.GetCenterOfGravity

        If oCoordinates1.Y = oCoordinates2.Y And oCoordinates1.X = oCoordinates2.X Then
            If oWorkArea.GetName(False) < oWorkplace.oWorkArea.GetName(False) Then
                IsLeftOf = True
            Else
                IsLeftOf = False
            End If
        Else
            If oCoordinates1.Y < oCoordinates2.Y Or (oCoordinates1.Y = oCoordinates2.Y And oCoordinates1.X < oCoordinates2.X) Then
                IsLeftOf = True
            Else
                IsLeftOf = False
            End If
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Empties every variant's relation list, then runs UpdateAfterBalance so the multi-cycle span,
    ''' followers and containers match the now empty workplace.
    ''' </summary>
    Public Sub RemoveAllProcesses()
        Dim oRelPVP As CD_RelPWList
        Dim oRel As CDR_ProcessWorkplace

        '******************************
        '***** first remove relations
        '******************************
        For Each oRelPVP In colRelRWList
            oRelPVP.RemoveAllProcesses()
        Next oRelPVP
        UpdateAfterBalance()
    End Sub

    Friend Sub SetOIDReal(ByVal sOIDReal As String)
        mvarsOIDReal = sOIDReal
    End Sub

    ''' <summary>
    ''' Runs after UpdateAfterBalance has stored the new count; iCycleIncrease is new count minus
    ''' old count. When it grows, each follower inside the new span is checked, given this process
    ''' type, locked and redrawn. When it shrinks, followers that fall outside the new span are
    ''' reopened.
    ''' </summary>
    Private Sub UpdateFollowingWorkplaces(ByVal iCycleIncrease As Short)
        Const sPROC As String = "CD_Workplace::UpdateFollowingWorkplaces"
        oCCallStack.Add(sPROC)

        Dim lCount As Integer
        Dim oNewStation As CD_Station
        Dim oActiveWorkplace As CD_Workplace


        ' For the growing case, every follower up to count-1 must exist, because CalcPossibleMCC
        ' created or accepted them. A missing one, a different non-empty process type or an
        ' unexpected lock status raises error 9889.
        If iCycleIncrease > 0 Then
            If m_lMultiCycleCount > 1 Then
                oActiveWorkplace = Me
                For lCount = 1 To m_lMultiCycleCount - 1
                    If IsSomething(oActiveWorkplace) Then
                        If oActiveWorkplace.GetNextWorkplace Is Nothing Then
                            oActiveWorkplace = oActiveWorkplace.GetNextWorkplaceforDrift()
                        Else
                            oActiveWorkplace = oActiveWorkplace.GetNextWorkplace()
                        End If
                    End If
                    If IsSomething(oActiveWorkplace) Then
                        If Not (oActiveWorkplace.oStation.Processtype = enumStationType.ST_NOTHING Or _
                                oActiveWorkplace.oStation.Processtype = oStation.Processtype) Then
                            Err.Raise(9889, "CD_Workplace::UpdateFollowingWrkplaces", TT("Following station has wrong process type (AUTO/MANUAL)"))
                        End If
                        If Not (oActiveWorkplace.LockStatus = enumLockStatus.SS_OPEN Or _
                                oActiveWorkplace.LockStatus = enumLockStatus.SS_NOTHING Or _
                                oActiveWorkplace.LockStatus = enumLockStatus.SS_LOCKED) Then
                            Err.Raise(9889, "CD_Workplace::UpdateFollowingorkplaces", TT("Lock state of following workplace is not SS_OPEN or SS_NOTHING"))
                        End If
                        If oActiveWorkplace.oStation.Processtype = enumStationType.ST_NOTHING Then
                            oActiveWorkplace.oStation.Processtype = oStation.Processtype
                        End If

                        ' Locking goes through the property, so the workplace itself is also
                        ' notified; its station is submitted separately on the next line.
                        If Not oActiveWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                            oActiveWorkplace.LockStatus = enumLockStatus.SS_LOCKED
                        End If
                        oCViewController.Submit(oActiveWorkplace.oStation, enumHint.H_UPDATE)
                    Else
                        Err.Raise(9889, "CD_Workplace::UpdateFollowingWorkplaces", TT("CalcPossibleMCC calculated wrong result"))
                    End If
                Next lCount
            End If
        ElseIf iCycleIncrease < 0 Then
            oActiveWorkplace = Me
            ' The upper bound is the old count minus 1, because iCycleIncrease is negative.
            ' Example: old 4, new 2, increase -2 gives a loop from 1 to 3; lCount 2 and 3 are
            ' opened and lCount 1 stays locked.
            For lCount = 1 To lMultiCycleCount - iCycleIncrease - 1
                If IsSomething(oActiveWorkplace) Then
                    If oActiveWorkplace.GetNextWorkplace Is Nothing Then
                        oActiveWorkplace = oActiveWorkplace.GetNextWorkplaceforDrift()
                    Else
                        oActiveWorkplace = oActiveWorkplace.GetNextWorkplace()
                    End If
                End If
                If IsSomething(oActiveWorkplace) Then
                    If lCount >= m_lMultiCycleCount Then oActiveWorkplace.LockStatus = enumLockStatus.SS_OPEN
                Else
                    ' The walk stops early when a follower is missing, since there is nothing
                    ' further to reopen.
                    Exit For
                End If
            Next lCount
        End If
        oCCallStack.RemoveLast()
    End Sub

    Public Function sOIDReal() As String
        sOIDReal = mvarsOIDReal
    End Function

    ''' <summary>
    ''' Applies a user action. Lock, unlock and drift go through the LockStatus setter so the view
    ''' updates. A nonzero lHint turns multi-cycle suppression on. Edit and side changes return
    ''' their own result, and an unknown action shows a message and returns RV_FALSE.
    ''' </summary>
    Private Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Modify = enumReturnValue.RV_TRUE
        Select Case oAction.eAction
            Case enumAction.A_UN_LOCK
                LockStatus = enumLockStatus.SS_OPEN
            Case enumAction.A_LOCK
                LockStatus = enumLockStatus.SS_MANUALLYLOCKED
            Case enumAction.A_DRIFT
                LockStatus = enumLockStatus.SS_MANUAL_DRIFT
            Case enumAction.A_SUPPRESS_MULTICYCLE
                SuppressMulticycle(oAction.lHint <> 0)
            Case enumAction.A_PROCESSMOVE
                gDebugStop()
                oStation.MoveProcess(oAction.oObject2, oAction.oObject3, Me)
            Case enumAction.A_EDIT
                Modify = ShowRenameWorkplaceDialog()
            Case enumAction.A_SET_WORKPLACE_SIDE
                Modify = SetContainerAreaToOtherSide()
            Case enumAction.A_SET_WORKPLACE_SIDE_NEW
                Modify = SetContainerAreaToOtherSideOC()
            Case Else
                MsgBox("Wrong Case in ::CDDatObject_Modify")
                Modify = enumReturnValue.RV_FALSE
        End Select
    End Function

    Private Function CDDataObject_sName() As String Implements _CDDataObject.sName
        ' The interface name is built from the workplace's position in its station and the station
        ' name, not from mvarsName.
        CDDataObject_sName = gFPrint("workplace %1 of %2", Me.GetSequenceNumber(), oStation.sName)
    End Function

    Private Function CDDataObject_sOID() As String Implements _CDDataObject.sOID
        CDDataObject_sOID = mvarsOID
    End Function

    Private Function eClass() As enumClassType Implements _CDDataObject.eClass
        eClass = enumClassType.CT_WORKPLACE
    End Function

    Private Function CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        CDDataObject_sOIDReal = mvarsOIDReal
    End Function

    ''' <summary>
    ''' Recomputes the multi-cycle span after processes changed. It returns early when the active
    ''' model's cycle time is 0, because it is divided by below. It also returns early for any
    ''' status other than open or multi-cycle head, since locked followers are managed from their
    ''' head. In non-PMS mode it sizes the span, has CalcPossibleMCC grant it, updates status and
    ''' followers, and then refreshes containers, walkway and drift as configured.
    ''' </summary>
    Public Function UpdateAfterBalance(Optional ByVal bRecalcOnlyFloatingContainers As Boolean = True, Optional ByVal bRecalcContainerAreas As Boolean = False) As Boolean
        Const sPROC As String = "CD_Workplace::updateafterbalance"
        oCCallStack.Add(sPROC)
        Dim oWPActual As CD_Workplace


        If Me.dCycleTime(oCDAta.GetActiveModel) = 0 Then
            gDebugStop()
            ' Each early exit removes the call-stack entry itself, so Add and RemoveLast stay
            ' paired.
            oCCallStack.RemoveLast()
            Exit Function
        End If

        If Not (LockStatus = enumLockStatus.SS_OPEN Or LockStatus = enumLockStatus.SS_MULTICYCLE) Then
            oCCallStack.RemoveLast()
            Exit Function
        End If

        If Not oFeature.IsPMS Then
            '************************
            '*****Bearbeitungstzeit berechnen
            '**** aktuelle Anzahl Taktzeit durch Bearbeitungszeit
            '***** Differenz errechnen
            '*****Anzahl  taktzeit zur aktuellen Anzahl zurückgeben
            '************************
            Dim rTimeSum As Double
            Dim lHelp As Short

            Dim iCycleIncrease As Short
            Dim lNewCycleCount As Integer
            Dim lNewLastProcessMC As Integer

            ' First estimate: the last process end time as a multiple of the cycle time, passed
            ' through Cap. Way time depends on the cycle count, so this count is used to look up
            ' the way time.
            rTimeSum = GetLastProcessEndTime(False) / dCycleTime(oCDAta.GetActiveModel)
            lHelp = Cap(rTimeSum)
            ' Second estimate: way time for the first count plus the last end time, divided by the
            ' cycle time rounded to 10 decimals and passed through Cap; the difference to the
            ' current count is the increase.
            rTimeSum = lGetWayTime(lHelp) + GetLastProcessEndTime(False)
            rTimeSum = rTimeSum / Math.Round(dCycleTime(oCDAta.GetActiveModel), 10)
            lHelp = Cap(rTimeSum)
            iCycleIncrease = lHelp - m_lMultiCycleCount

            If iCycleIncrease < 0 Then
                If m_lMultiCycleCount - iCycleIncrease < 1 Then
                    iCycleIncrease = -1 * (m_lMultiCycleCount - 1)
                End If
            End If
            ' A limit of 0 means no cap. A positive limit caps the new count. Example: count 3,
            ' increase +2, limit 4 gives min(5, 4) = 4.
            If m_lMultiCycleLimit = 0 Then
                lNewCycleCount = m_lMultiCycleCount + iCycleIncrease
            ElseIf m_lMultiCycleLimit > 0 Then
                lNewCycleCount = Math.Round(Minimum(m_lMultiCycleCount + iCycleIncrease, m_lMultiCycleLimit))
            End If
            If lNewCycleCount = 0 Then lNewCycleCount = 1 'defect when splitting?
            ' CalcPossibleMCC may grant fewer cycles than requested, so the increase is worked out
            ' again from what was actually granted before the followers are updated.
            lNewLastProcessMC = CalcPossibleMCC(lNewCycleCount)
            iCycleIncrease = lNewLastProcessMC - m_lMultiCycleCount

            m_lMultiCycleCount = lNewLastProcessMC
            ' A count above 1 marks this workplace as multi-cycle head; falling back to 1 from
            ' multi-cycle reopens it.
            If m_lMultiCycleCount > 1 Then
                LockStatus = enumLockStatus.SS_MULTICYCLE
            ElseIf iCycleIncrease < 0 And LockStatus = enumLockStatus.SS_MULTICYCLE And m_lMultiCycleCount = 1 Then
                LockStatus = enumLockStatus.SS_OPEN
            End If

            ' A single-cycle workplace keeps no limit, the same rule RepairMultiCycleLimit
            ' enforces on loaded data.
            If m_lMultiCycleCount = 1 Then
                m_lMultiCycleLimit = 0
            End If
            UpdateFollowingWorkplaces(iCycleIncrease)
        End If

        ' Container positions are recalculated unless the caller asked not to or advanced material
        ' planning is on with more than one variant. The argument passed is the inverse of
        ' bRecalcOnlyFloatingContainers.
        If bRecalcContainerAreas = False Then
            If oFeature.IsAdvMatPlan And oCDAta.colProductVariant.Count > 1 Then
            Else
                m_oStation.CalcContainerPositions(Not bRecalcOnlyFloatingContainers)
            End If
        End If

        ' The walkway is skipped while a balancing run is active; drift is updated only when
        ' automatic drift insertion is switched on.
        If oFeature.IsFeatureSet(F_WALKWAY_VIEW) And Not oCBalancing.bIsRunning Then CalcWalkway()
        If oFeature.IsFeatureSet(F_AUTO_INSERT_DRIFT) Then UpdateDrift()
        oCCallStack.RemoveLast()
    End Function

    Public Function sOID() As String
        sOID = mvarsOID
    End Function

    Public Function GetMediumPosition_UNUSED() As Double
        Dim pSide As typePoint


        GetSide(pSide)
        GetMediumPosition_UNUSED = VB6.Format(pSide.Y, "000") & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & VB6.Format(pSide.X, "000")
    End Function

    ''' <summary>
    ''' Returns the cached side when one is set. Without a work area the result is S_NOTHING.
    ''' Otherwise the work area's side is used, and if that is undecided too, the station's
    ''' container area with more remaining length wins. On a tie, 1 or 2 is drawn at random and cast
    ''' to enumSide. The result is not stored here; the eContainerAreaSide getter does that.
    ''' </summary>
    Friend Function GetContainerAreaSide() As enumSide
        Dim pSide As typePoint

        If m_eContainerAreaSide <> enumSide.S_NOTHING Then
            GetContainerAreaSide = m_eContainerAreaSide
        Else
            If IsSomething(oWorkArea) Then
                GetContainerAreaSide = oWorkArea.GetSide(pSide)
                If GetContainerAreaSide = enumSide.S_NOTHING Then
                    If m_eContainerAreaSide = enumSide.S_NOTHING Then
                        If m_oStation.oContainerArea(enumSide.S_LEFT).GetRemainingLength(True, Nothing) > m_oStation.oContainerArea(enumSide.S_RIGHT).GetRemainingLength(True, Nothing) Then
                            GetContainerAreaSide = enumSide.S_LEFT
                        ElseIf m_oStation.oContainerArea(enumSide.S_LEFT).GetRemainingLength(True, Nothing) = m_oStation.oContainerArea(enumSide.S_RIGHT).GetRemainingLength(True, Nothing) Then
                            GetContainerAreaSide = CInt(Int(Rnd() * 2) + 1)
                        Else
                            GetContainerAreaSide = enumSide.S_RIGHT
                        End If
                    Else
                        GetContainerAreaSide = m_eContainerAreaSide
                    End If
                End If
            Else
                GetContainerAreaSide = enumSide.S_NOTHING
            End If
        End If
    End Function

    ''' <summary>
    ''' The work area fills pSide and returns the side; with no work area the result is S_NOTHING
    ''' and pSide stays as passed.
    ''' </summary>
    Friend Function GetSide(ByRef pSide As typePoint) As enumSide
        If IsSomething(oWorkArea) Then
            GetSide = oWorkArea.GetSide(pSide)
        Else
            GetSide = enumSide.S_NOTHING
        End If
    End Function


    ''' <summary>
    ''' Sets identity, station and optional values. Passing -1 or an empty name keeps the
    ''' constructor's value. The Static flag is kept per instance, so only the first call on an
    ''' instance has any effect; a repeated call goes to gDebugStop. Outside cloning, the new
    ''' workplace is announced to the view and gets one relation list for each variant of its line's
    ''' data.
    ''' </summary>
    Friend Sub Init(ByRef sOID As String, _
                    ByRef sOIDReal As String, _
                    ByRef oStation As CD_Station, _
                    Optional ByRef sName As String = "", _
                    Optional ByRef lMultiCycleCount As Integer = -1, _
                    Optional ByRef lMultiCycleLimit As Integer = -1, _
                    Optional ByRef bCloning As Boolean = False)

        Const sPROC As String = "CD_Workplace::init"
        Static bIsRunning As Boolean
        If Not bIsRunning Then
            bIsRunning = True

            mvarsOID = sOID
            mvarsOIDReal = sOIDReal
            m_oStation = oStation
            If Len(sName) > 0 Then mvarsName = sName

            If lMultiCycleCount > -1 Then m_lMultiCycleCount = lMultiCycleCount

            If lMultiCycleLimit > -1 Then m_lMultiCycleLimit = lMultiCycleLimit


            If Not bCloning Then
                oCViewController.Submit(Me, enumHint.H_INSERT)
                Dim oPV As CD_ProductVariant
                ' Uses the parameter oStation, which hides the property of the same name, so the
                ' relation lists follow the station just passed in.
                For Each oPV In oStation.oLine.oCDataInLine.colProductVariant
                    colRelRWList.Add(oPV.sOID, Me)
                Next oPV
            End If
        Else
            gDebugStop()
        End If
    End Sub

    ''' <summary>
    ''' Updates only the values that are given. An empty name, Nothing work area, SS_NOTHING, lX of
    ''' 0 or less, and -1 counts or side leave the current value unchanged. Y is applied only
    ''' together with a positive X.
    ''' </summary>
    Friend Sub SetData(Optional ByRef sName As String = "", _
                        Optional ByRef oWorkArea As CD_WorkArea = Nothing, _
                        Optional ByRef LockStatus As enumLockStatus = enumLockStatus.SS_NOTHING, _
                        Optional ByRef lX As Integer = -1, _
                        Optional ByRef lY As Integer = -1, _
                        Optional ByRef lMultiCycleCount As Integer = -1, _
                        Optional ByRef lMultiCycleLimit As Integer = -1, _
                        Optional ByRef eContainerAreaSide As enumSide = -1, _
                        Optional ByRef bSubmit As Boolean = True)

        If Len(sName) > 0 Then mvarsName = sName
        If IsSomething(oWorkArea) Then m_oWorkArea = oWorkArea

        ' Goes through the LockStatus property, so a real change is also submitted to the view.
        If LockStatus <> enumLockStatus.SS_NOTHING Then Me.LockStatus = LockStatus

        If lX > 0 Then
            pGeometry.X = lX
            pGeometry.Y = lY
        End If

        ' Counts above 32000 are reset to 1 and 0 becomes 1. Example: 40000 gives 1, 0 gives 1, 3
        ' gives 3.
        If lMultiCycleCount > 32000 Then
            m_lMultiCycleCount = 1
        ElseIf lMultiCycleCount > -1 Then

            m_lMultiCycleCount = IIf(lMultiCycleCount > 0, lMultiCycleCount, 1)

        End If

        ' Limits above 32000 are reset to 0, which means no limit.
        If lMultiCycleLimit > 32000 Then
            m_lMultiCycleLimit = 0
        ElseIf lMultiCycleLimit > -1 Then
            m_lMultiCycleLimit = lMultiCycleLimit
        End If
        ' The update is submitted before the container side is stored on the next statement.
        If bSubmit Then oCViewController.Submit(Me, enumHint.H_UPDATE)

        If eContainerAreaSide <> -1 Then m_eContainerAreaSide = eContainerAreaSide

    End Sub

    ''' <summary>
    ''' Finds, in the next station, the workplace whose work area IsMatching this one. It returns
    ''' Nothing for the last station or when nothing matches, and callers then try
    ''' GetNextWorkplaceforDrift.
    ''' </summary>
    Friend Function GetNextWorkplace() As CD_Workplace
        Const sPROC As String = "CD_Workplace::GetNextWorkplace"
        Dim oNextStation As CD_Station
        Dim oWorkplace As CD_Workplace

        oNextStation = oStation.GetNextStation()
        If oNextStation Is Nothing Then Exit Function

        For Each oWorkplace In oNextStation.collWorkPlace
            If oWorkArea.IsMatching(oWorkplace.oWorkArea) Then
                GetNextWorkplace = oWorkplace
                Exit For
            End If
        Next oWorkplace
    End Function


    ''' <summary>
    ''' Fallback lookup: a workplace in the next station qualifies only when IsMatchingforDrift
    ''' holds and its sequence number inside its station equals this one's.
    ''' </summary>
    Friend Function GetNextWorkplaceforDrift() As CD_Workplace
        Const sPROC As String = "CD_Workplace::GetNextWorkplaceforDrift"
        Dim oNextStation As CD_Station
        Dim oWorkplace As CD_Workplace

        oNextStation = oStation.GetNextStation()
        If oNextStation Is Nothing Then Exit Function

        For Each oWorkplace In oNextStation.collWorkPlace
            'Anruehren: Der Geometrie
            'Anruehren: Den SequenceNumber bezogen auf das gesamte Band
            If oWorkArea.IsMatchingforDrift(oWorkplace.oWorkArea) And _
                GetSequenceNumber() = oWorkplace.GetSequenceNumber() Then
                GetNextWorkplaceforDrift = oWorkplace
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Mirror of GetNextWorkplace on the previous station; Nothing when this is the first station
    ''' or no work area matches.
    ''' </summary>
    Friend Function GetPreviousWorkplace() As CD_Workplace
        Dim oPreviousStation As CD_Station
        Dim oWorkplace As CD_Workplace

        oPreviousStation = oStation.GetPreviousStation()
        If IsSomething(oPreviousStation) Then
            For Each oWorkplace In oPreviousStation.collWorkPlace
                If oWorkArea.IsMatching(oWorkplace.oWorkArea) Then
                    GetPreviousWorkplace = oWorkplace
                    Exit For
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' Mirror of GetNextWorkplaceforDrift on the previous station, with the same drift-matching and
    ''' equal-sequence-number rule.
    ''' </summary>
    Friend Function GetPreviousWorkplaceforDrift() As CD_Workplace
        Dim oPreviousStation As CD_Station
        Dim oWorkplace As CD_Workplace

        oPreviousStation = oStation.GetPreviousStation()
        If IsSomething(oPreviousStation) Then
            For Each oWorkplace In oPreviousStation.collWorkPlace
                'Anruehren: Der Geometrie
                'Anruehren: Den SequenceNumber bezogen auf das gesamte Band
                If oWorkArea.IsMatchingforDrift(oWorkplace.oWorkArea) And _
                    GetSequenceNumber() = oWorkplace.GetSequenceNumber() Then
                    GetPreviousWorkplaceforDrift = oWorkplace
                    Exit For
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' Weighted sums use the current count; every other sum type uses the limit instead.
    ''' GetMaxCapacityTime passes -1, so it gets the limit-based way time.
    ''' </summary>
    Public Function GetWayTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double
        Dim sMessage As String
        Dim lMultiCycleCount As Short
        If eTimeSumType = enumTimeSumType.TST_WEIGHTED Then
            lMultiCycleCount = m_lMultiCycleCount
        Else
            lMultiCycleCount = m_lMultiCycleLimit
        End If

        ' A zero count is repaired to 1 and this call returns 0.
        If m_lMultiCycleCount = 0 Then
            sMessage = "lMultiCycleCount = 0"
            gDebugStop(sMessage)
            GetWayTime = 0
            m_lMultiCycleCount = 1
        Else
            GetWayTime = lGetWayTime(lMultiCycleCount)
        End If
    End Function


    ''' <summary>
    ''' Way time grows with the number of cycles. Manual stations use setup time plus reduced setup
    ''' time for each extra cycle, automatic ones use way time plus reduced way time, and other
    ''' types get 0. Example: automatic, dWayTime 6, dWayTimeReduced 2, three cycles gives 6 + 2*2 =
    ''' 10.
    ''' </summary>
    Private Function lGetWayTime(ByVal lMCC As Integer) As Double
        Select Case oStation.Processtype
            Case enumStationType.ST_MANU ' +ZUSATZ
                lGetWayTime = oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTime + (lMCC - 1) * oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTimeReduced
            Case enumStationType.ST_AUTO
                lGetWayTime = oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime + (lMCC - 1) * oCDAta.oCSettings.oBalancing.oTimePremises.dWayTimeReduced
            Case Else
                lGetWayTime = 0
        End Select
        ' Rounding to 10 decimals matches the rounding of the cycle time in UpdateAfterBalance.
        lGetWayTime = Math.Round(lGetWayTime, 10)
    End Function


    Public Function RemoveProcess(ByVal oProcess As CD_Process, Optional ByRef bUpdateWP As Boolean = False) As Boolean
        ' Needs a relation list for the process's variant, because the call is chained on the
        ' lookup result.
        RemoveProcess = GetRWPListBysOID(oProcess.oProductVariant.sOID).RemoveProcess(oProcess, bUpdateWP)
    End Function


    Public Function MoveProcess_MAYBE_USED(ByVal oProcess As CD_Process, ByVal dStartTime As Double) As Boolean
        Dim lSeqNumber As Integer

        MoveProcess_MAYBE_USED = False
        If IsSomething(oProcess) Then
            ' A sequence number of -1 means the process is not in this workplace's list; nothing
            ' is changed and False is returned.
            lSeqNumber = GetSequenceNumber(oProcess)
            If Not lSeqNumber = -1 Then
                GetRWPListBysOID(oProcess.oProductVariant.sOID).colProcessWorkplace(lSeqNumber).dStartTime = dStartTime
                MoveProcess_MAYBE_USED = True
            End If
        End If
    End Function


    ''' <summary>
    ''' Whatever value is passed, the global data is always marked dirty.
    ''' </summary>
    Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
        m_bDirty = bSetValue
        oCDAta.SetDirty(True)
    End Sub

    Public Function GetErgoString(ByRef sOID As String) As String
        GetErgoString = GetRWPListBysOID(sOID).GetErgoString()
    End Function


    ''' <summary>
    ''' Lays out the workplace inside the station between the two container areas. The usable width
    ''' is shared among GetMaxNumberofVisibleWPs slots with 10-unit gaps; a slot narrower than 10
    ''' becomes 100. Example: station width 500, container areas 50 each, 3 slots: (400 - 40) / 3 =
    ''' 120; slot 2 gets Y = 50 + 120 + 20 = 190.
    ''' </summary>
    Friend Function CalcPosition(ByVal lSequenceNumber As Integer, Optional ByRef bWalkway2D As Boolean = False) As Boolean
        Const A = 10

        Dim OVERLAP As Double
        Dim WORKPLACE_WIDTH As Double
        Dim lOverlap As Long

        lOverlap = oCDAta.oLine.GetMaxNumberofVisibleWPs


        WORKPLACE_WIDTH = oStation.pGeometry.Width - oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width - oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Width

        If Not bWalkway2D Then
            ' With no visible slots it returns False and leaves the geometry as it was.
            If lOverlap <= 0 Then Exit Function
            OVERLAP = WORKPLACE_WIDTH - (lOverlap + 1) * 10
            OVERLAP = OVERLAP / lOverlap

            If (OVERLAP < 10) Then OVERLAP = 100

            pGeometry.Y = oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + (lSequenceNumber - 1) * OVERLAP + lSequenceNumber * 10
        Else

            ' In 2D walkway mode one workplace fills the usable width minus 10 units margin on
            ' each side.
            OVERLAP = WORKPLACE_WIDTH - 20
            pGeometry.Y = oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + 10

        End If

        ' A negative width, from container areas wider than the station, is clamped to 0.
        If OVERLAP < 0 Then OVERLAP = 0
        pGeometry.X = 0
        pGeometry.Width = OVERLAP
        pGeometry.Length = oStation.pGeometry.Length

        CalcPosition = True
    End Function

    ''' <summary>
    ''' Without a process, the start is the station's position in the line times the variant's cycle
    ''' time. Example: station 3, cycle 60 gives 120. With a process, it is the start time stored in
    ''' that process's relation.
    ''' </summary>
    Public Function GetStartTime(ByRef oProductVariant As CD_ProductVariant, _
                                    Optional ByRef oProcess As CD_Process = Nothing) As Double
        Dim oRel As CD_RelPWList
        Dim lSeqNum As Short

        If oProcess Is Nothing Then
            GetStartTime = (oStation.GetSequenceNumber - 1) * dCycleTime(oProductVariant)
        Else
            oRel = GetRWPListBysOID(oProcess.oProductVariant.sOID)
            lSeqNum = oRel.GetSequenceNumber(oProcess)
            GetStartTime = oRel.colProcessWorkplace.Item(lSeqNum).dStartTime
        End If
    End Function


    ''' <summary>
    ''' Adds a process to its variant's relation list and creates the list if the variant has none
    ''' yet. A process that still belongs to a workplace is refused with a debug message and returns
    ''' False. lStep records how far the method got so an error report can name the step.
    ''' </summary>
    Public Function AddProcess(ByRef oProcessToAdd As CD_Process, _
                                ByVal lBeforePosition As Integer, _
                                ByVal dStartTime As Double, _
                                Optional ByRef bUpdateWP As Boolean = False, _
                                Optional ByRef bAbsolutePosition As Boolean = False, _
                                Optional ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation = Nothing, _
                                Optional ByRef bLoadFromE5 As Boolean = False) As Boolean


        Const sPROC As String = "CD_Workplace::AddProcess"
        oCCallStack.Add(sPROC)
        On Error GoTo ErrorHandler
        Dim lStep As Integer

        lStep = 10
        If IsSomething(oProcessToAdd.oWorkplace) Then
            gDebugMsgBox("Add process to workplace, but the process is still balanced!!!")
        Else
            Dim oRelPVL As CD_RelPWList
            lStep = 20
            oRelPVL = GetRWPListBysOID(oProcessToAdd.oProductVariant.sOID)
            If oRelPVL Is Nothing Then
                oRelPVL = colRelRWList.Add(oProcessToAdd.oProductVariant.sOID, Me)
            End If
            lStep = 30
            AddProcess = oRelPVL.AddProcess(oProcessToAdd, lBeforePosition, dStartTime, bUpdateWP, bAbsolutePosition, oRelServerRepresentation, bLoadFromE5, True, False)
            ' The process is in a workplace again, so its simulated-removal flag is cleared.
            oProcessToAdd.bSimRemoved = False
        End If

' Success also falls through this label; Err.Number is 0 then, so nothing is reported, and the
' call-stack entry is removed on both paths.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError(gFPrint("CD_Workplace::AddProcess, Step %1", lStep), Err.Number, Err.Description, False, 16, "")
        End If
        oCCallStack.RemoveLast()
    End Function

    Public Sub Tell()
        MsgBox(oStation.GetSequenceNumber() & " / " & oWorkArea.GetName(True))
    End Sub

    ''' <summary>
    ''' With a variant OID, that variant's gross time is returned. Without one, the largest gross
    ''' time over all variants is returned; the result starts at 0, so negative values never win.
    ''' </summary>
    Public Function GetGrossTime(Optional ByVal sOID As String = "") As Double
        Dim rTime As Double
        Dim oRelPVList As CD_RelPWList

        If Len(sOID) Then
            GetGrossTime = GetRWPListBysOID(sOID).GetGrossTime() '### multicycle
        Else
            For Each oRelPVList In colRelRWList
                rTime = oRelPVList.GetGrossTime '### multicycle
                If rTime > GetGrossTime Then GetGrossTime = rTime
            Next
        End If
    End Function

    Public Function GetProcessType() As enumStationType
        GetProcessType = oStation.Processtype
    End Function

    Public Function GetIdleTime(ByVal sOID_PV As String, Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double
        GetIdleTime = GetRWPListBysOID(sOID_PV).GetIdleTime(eTimeSumType) '### multicycle
    End Function

    Public Function GetUtilisation(ByVal oPV As CD_ProductVariant, _
                                    Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, _
                                    Optional ByRef bValueAdded As Boolean = False) As Double '### multicycle
        ' Utilisation is net time over net capacity, rounded to 5 places. Example: net 45,
        ' capacity 60 gives 0.75. GetCapacityTime returns 0 for a locked workplace, and then
        ' utilisation is 0.
        If GetCapacityTime(oPV, enumTimeType.TT_NET) > 0 Then
            GetUtilisation = Math.Round(GetNetTime(oPV.sOID, eTimeSumType, bValueAdded) / GetCapacityTime(oPV, enumTimeType.TT_NET), 5)
        Else
            GetUtilisation = 0
        End If
    End Function

    Public Function GetNetTime(ByVal sOID_PV As String, Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, Optional ByRef bValueAdded As Boolean = False) As Double
        GetNetTime = GetRWPListBysOID(sOID_PV).GetNetTime(eTimeSumType, bValueAdded)  '### multicycle
    End Function

    Public Function GetNetTimeVA_UNUSED(ByRef sOID As String, Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double '### multicycle
        GetNetTimeVA_UNUSED = GetRWPListBysOID(sOID).GetNetTime(eTimeSumType, True)
    End Function

    ''' <summary>
    ''' Capacity if the workplace spanned as many cycles as possible. It walks up to the global
    ''' maximum minus 1 followers. A follower with processes, a manually locked one or another
    ''' multi-cycle head stops the span at lCount. Example: maximum 4, second follower holding
    ''' processes gives 2. A missing follower leaves the span open here; the limit or maximum then
    ''' caps it.
    ''' </summary>
    Public Function GetMaxCapacityTime(ByVal eTimeType As enumTimeType) As Double
        '***** TT is in calculated
        Const A = "A"
        Const Z = "Z"
        Dim lMCC As Integer
        Dim lCount As Short
        Dim lLocked As Integer
        Dim oObj As Object
        Dim oNextWorkplace As CD_Workplace

        lMCC = oCDAta.oCSettings.oBalancing.lMultiCycleMaximum

        oNextWorkplace = Me
        For lCount = 1 To oCDAta.oCSettings.oBalancing.lMultiCycleMaximum - 1
            If oNextWorkplace.GetNextWorkplace() Is Nothing Then
                oNextWorkplace = oNextWorkplace.GetNextWorkplaceforDrift()
            Else
                oNextWorkplace = oNextWorkplace.GetNextWorkplace()
            End If

            oObj = oNextWorkplace
            If IsSomething(oObj) Then
                If oNextWorkplace.HasProcess Then
                    lMCC = lCount
                    Exit For
                End If
                ' Followers in the statuses of the first branch do not stop the walk.
                Select Case oNextWorkplace.LockStatus
                    Case enumLockStatus.SS_DRIFT, enumLockStatus.SS_LOCKED, enumLockStatus.SS_MANUAL_DRIFT, enumLockStatus.SS_NO_DRIFT, enumLockStatus.SS_OPEN
                    ' Manually locked and multi cycle followers cap the span at lCount and end
                    ' the walk.
                    Case enumLockStatus.SS_MANUALLYLOCKED, enumLockStatus.SS_MULTICYCLE
                        lMCC = lCount
                        Exit For
                End Select
            Else
                ' No follower left: the large value stands for an unbounded span until the Minimum
                ' below caps it.
                lMCC = 1000000
                Exit For
            End If
        Next lCount

        If m_lMultiCycleLimit > 0 Then
            lMCC = Math.Round(Minimum(lMCC, m_lMultiCycleLimit))
        Else
            lMCC = Math.Round(Minimum(lMCC, oCDAta.oCSettings.oBalancing.lMultiCycleMaximum))
        End If

        ' Gross capacity is cycle time times span; net subtracts the way time for the limit,
        ' through the -1 sum type.
        GetMaxCapacityTime = dCycleTime(oCDAta.GetActiveModel) * lMCC

        Select Case eTimeType
            Case enumTimeType.TT_GROSS
            Case enumTimeType.TT_NET
                GetMaxCapacityTime = GetMaxCapacityTime - GetWayTime(-1)
        End Select
    End Function

    ''' <summary>
    ''' Only an open workplace or a multi-cycle head has capacity; every other status returns 0.
    ''' Gross is cycle time times count, and net also subtracts the weighted way time. Example:
    ''' cycle 60, count 2, way time 10 gives gross 120 and net 110. A count of 0 is repaired to 1
    ''' first.
    ''' </summary>
    Public Function GetCapacityTime(ByVal oPV As CD_ProductVariant, ByVal eTimeType As enumTimeType) As Double
        '***** TT is in calculated
        '***** Zeit => auf alle Zeiten anwenden
        '***** dann bearbeitungszeit bzw. Vornahme zeit abziehen

        If m_lMultiCycleCount = 0 Then m_lMultiCycleCount = 1
        If Not (m_LockStatus = enumLockStatus.SS_OPEN Or m_LockStatus = enumLockStatus.SS_MULTICYCLE) Then
        Else
            GetCapacityTime = dCycleTime(oPV) * lMultiCycleCount
            Select Case eTimeType
                Case enumTimeType.TT_GROSS
                Case enumTimeType.TT_NET
                    GetCapacityTime = GetCapacityTime - GetWayTime()
            End Select
        End If

    End Function

    ''' <summary>
    ''' Uses the limit when one is set, otherwise the count; a zero count is repaired first.
    ''' </summary>
    Public Function GetGrossCapacityTime() As Double
        If lMultiCycleCount = 0 Then
            lMultiCycleCount = 1

            gDebugStop()
        End If
        'Taktzeit für CapacityTime NICHT NETTO also TT_NET ausgeschaltet
        If m_lMultiCycleLimit > 0 Then
            GetGrossCapacityTime = dCycleTime(oCDAta.GetActiveModel) * lMultiCycleLimit
        Else
            GetGrossCapacityTime = dCycleTime(oCDAta.GetActiveModel) * lMultiCycleCount
        End If
    End Function

    ''' <summary>
    ''' Turning suppression on sets the limit one below the current count, so the rebalance that
    ''' follows shrinks the span by one. Example: count 3 gives limit 2. Turning it off clears a
    ''' positive limit. The workplace is then rebalanced and redrawn.
    ''' </summary>
    Public Sub SuppressMulticycle(ByVal bValue As Boolean) '###multicycle
        If bValue Then
            m_lMultiCycleLimit = m_lMultiCycleCount - 1
        Else
            If m_lMultiCycleLimit > 0 Then
                m_lMultiCycleLimit = 0
            End If
        End If


        UpdateAfterBalance()
        oCViewController.Submit(Me, enumHint.H_UPDATE)
    End Sub


    ''' <summary>
    ''' A single-cycle workplace must not keep a limit; a stale one is cleared and the data marked
    ''' dirty.
    ''' </summary>
    Public Sub RepairMultiCycleLimit()
        'this sub will be used during the data conversion

        'scenario 1: MCC limit set when MCC is set
        If m_lMultiCycleLimit <> 0 AndAlso m_lMultiCycleCount = 1 Then
            m_lMultiCycleLimit = 0
            oCDAta.SetDirty(True)
        End If
    End Sub


    ''' <summary>
    ''' With a process, returns its position in its variant's list. Without one, returns this
    ''' workplace's position in its station.
    ''' </summary>
    Public Function GetSequenceNumber(Optional ByRef oProcess1 As CD_Process = Nothing) As Integer
        Dim oRel As CD_RelPWList

        GetSequenceNumber = -1
        If IsSomething(oProcess1) Then
            oRel = GetRWPListBysOID(oProcess1.oProductVariant.sOID)
            GetSequenceNumber = oRel.GetSequenceNumber(oProcess1)
        Else
            GetSequenceNumber = oStation.GetSequenceNumber(Me)
        End If
    End Function

    ''' <summary>
    ''' Defaults: open, single cycle, undecided container side, and empty collections, behavior and
    ''' tool relation owned by this instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_LockStatus = enumLockStatus.SS_OPEN
        m_lMultiCycleCount = 1
        m_eContainerAreaSide = enumSide.S_NOTHING
        m_collRelPVList = New CD_RelPWListCol
        m_collWorkingUnit = New CD_WorkingUnitColl
        m_oBehavior = New CD_Behavior
        m_oBehavior.Init(Me)
        m_oRelWpTool = New CDR_ToolWorkplace
    End Sub

    Private Sub Class_Terminate()
        m_oStation = Nothing
        m_oWorkArea = Nothing
        pGeometry = Nothing
        m_collRelPVList = Nothing
        m_oRelWpTool = Nothing
    End Sub

#Region "Workplace OOTV"

    ''' <summary>
    ''' Simulation Unbalance process
    ''' </summary>
    ''' <param name="oProcess">Process to unbalance</param>
    ''' <param name="dSimStartTime">remaining free time after movement</param>
    Public Sub SimInsert(ByRef oProcess As CD_Process, _
                         ByRef dSimStartTime As Double, ByRef bIsMust As Boolean, ByRef bMehrmann As Boolean)
        ' Delegates the simulated insert to the relation list of the process's variant; that list
        ' must exist.
        Const sPROC As String = "CD_Workplace::SimInsert"
        oCCallStack.Add(sPROC)

        '*****Anruf nachschlagen
        GetRWPListBysOID(oProcess.oProductVariant.sOID).SimInsert(oProcess, dSimStartTime, bIsMust, bMehrmann) '### multicycle

        oCCallStack.RemoveLast()
    End Sub

    ''' <summary>
    ''' Simulation Unbalance process from all rows/ProductVariants
    ''' </summary>
    ''' <param name="oProcess">Process to remove</param>
    Public Sub SimRemovePro(ByRef oProcess As CD_Process)
        ' Delegates simulated removal to the variant's relation list, between the call-stack push
        ' and pop.
        Const sPROC As String = "CD_Workplace::SimRemovePro"
        oCCallStack.Add(sPROC)

        GetRWPListBysOID(oProcess.oProductVariant.sOID).SimRemovePro(oProcess) '### multicycle

        oCCallStack.RemoveLast()
    End Sub


    Public Sub SimMoveInside(ByRef oProcess As CD_Process, ByRef oReplacedProcess As CD_Process, ByRef bMoveMehrmann As Boolean)
        Const sPROC As String = "CD_Workplace::SimMoveInside"
        Dim oRelPWL As CD_RelPWList

        oCCallStack.Add(sPROC)

        ' The relation list is chosen by the process's variant; the replaced process is passed
        ' through to it unchanged.
        oRelPWL = GetRWPListBysOID(oProcess.oProductVariant.sOID)
        oRelPWL.SimMoveInside(oProcess, oReplacedProcess, bMoveMehrmann) '### multicycle

        oCCallStack.RemoveLast()
    End Sub


    Public Function SimMoving(ByRef oProcess As CD_Process, _
                              ByRef dNewStartTime As Double) As Boolean
        Const sPROC As String = "CD_Workplace::SimMoving"
        oCCallStack.Add(sPROC)

        ' Registers the process once in the controller's moved-process collection; the IsItem
        ' check keeps it from being added twice.
        If Not oCViewController.collMovedProcesses.IsItem(oProcess.sOID) Then
            oCViewController.collMovedProcesses.AddReference(oProcess, -1, False)
        End If
        SimMoving = GetRWPListBysOID(oProcess.oProductVariant.sOID).SimMoving(oProcess, dNewStartTime)

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Returns -1 when there are no relation lists. Without a variant, it returns the latest end
    ''' time over all variants. With a variant, it returns that variant's end time.
    ''' </summary>
    Public Function GetLastProcessEndTime(ByRef bAbsolute As Boolean, Optional ByRef oPV As CD_ProductVariant = Nothing) As Double  '### multicycle
        Dim oRelWPList As CD_RelPWList

        GetLastProcessEndTime = -1
        If oPV Is Nothing Then ' all models
            For Each oRelWPList In colRelRWList
                If oRelWPList.GetLastProcessEndTime(bAbsolute) > GetLastProcessEndTime Then GetLastProcessEndTime = oRelWPList.GetLastProcessEndTime(bAbsolute)
            Next oRelWPList
        Else
            For Each oRelWPList In colRelRWList
                If oRelWPList.oProductVariant.sOID = oPV.sOID Then
                    GetLastProcessEndTime = oRelWPList.GetLastProcessEndTime(bAbsolute)
                End If
            Next oRelWPList
        End If
    End Function

    ''' <summary>
    ''' With oRelProcess given, the relation list places the process at a position relative to it
    ''' and the start time is passed as 0. Without one, the start-time based placement is used.
    ''' </summary>
    Public Sub SimMoveOutside(ByRef oProcess As CD_Process, ByRef bMoveMehrmann As Boolean, Optional ByRef dSimStartTime As Double = 0, Optional ByRef bIsMust As Boolean = False, Optional ByRef oRelProcess As CD_Process = Nothing, _
                                Optional ByVal bInsertAsLast As Boolean = False)
        'First absolute position algorithm to avoid transmission errors from OOTV
        Const sPROC As String = "CD_Workplace::SimMoveOutside"
        oCCallStack.Add(sPROC)

        Dim oRelPWL As CD_RelPWList

        oRelPWL = GetRWPListBysOID(oProcess.oProductVariant.sOID)
        If oRelProcess Is Nothing Then
            'previous algorithm to make compatible with the previous Lassalle OOTV
            oRelPWL.SimMoveOutside(oProcess, bMoveMehrmann, dSimStartTime, False, Nothing, bInsertAsLast) '### multicycle
        Else
            'new absolute position algorithm
            oRelPWL.SimMoveOutside(oProcess, bMoveMehrmann, 0, False, oRelProcess, bInsertAsLast)
        End If

        oCCallStack.RemoveLast()
    End Sub


#End Region

    ''' <summary>
    ''' Writes the fields directly, so cloning raises no lock-status notification.
    ''' </summary>
    Friend Sub CloneSetData(ByVal eContainerAreaSide As enumSide, ByVal vData As enumLockStatus, ByVal bDirty As Boolean)
        m_eContainerAreaSide = eContainerAreaSide
        m_LockStatus = vData
        m_bDirty = bDirty
    End Sub
    ''' <summary>
    ''' Without an OID, it scans every variant list. When a list's TotalMaxTime exceeds the current
    ''' result and its variant is active, the result becomes that list's MAXCAR net time. It stays
    ''' -1 when no list qualifies. With an OID, it returns only that variant's MAXCAR net time.
    ''' </summary>
    Public Function TotalMaxTime(Optional ByVal sOID As String = "") As Double
        Dim oRelPVL As CD_RelPWList

        TotalMaxTime = -1
        If IsNothing(sOID) Or sOID = "" Then
            '-----All Models (Roles Row)
            For Each oRelPVL In colRelRWList
                If oRelPVL.TotalMaxTime() > TotalMaxTime Then
                    If oRelPVL.oProductVariant.bActive Then
                        TotalMaxTime = oRelPVL.GetNetTime(enumTimeSumType.TST_MAXCAR, False)
                    End If
                End If
            Next
            Exit Function
        End If
        '----------Just one Model
        TotalMaxTime = GetRWPListBysOID(sOID).GetNetTime(enumTimeSumType.TST_MAXCAR, False) '## multicycle
    End Function

    ''' <summary>
    ''' PMS mode does no walkway work and reports True. Without an OID every variant's walkway is
    ''' recalculated; with one only that variant's, and its result is returned. Any error is
    ''' reported and the function returns False.
    ''' </summary>
    Friend Function CalcWalkway(Optional ByRef sOID As String = "") As Boolean
        Dim oRelPVL As CD_RelPWList

        On Error GoTo ErrorHandler

        If oFeature.IsPMS Then
            Return True
        End If

        If IsNothing(sOID) Or sOID = "" Then
            '********************
            '***ROW-Betrieb ---no OID is given  Aufruf aus allen Durchläufen (sOID Leer)
            '********************
            For Each oRelPVL In colRelRWList
                oRelPVL.CalcWalkway()
            Next
        Else
            '*******Just one Model
            '***** Try to fnd out which RelPVL is meant, call by refference
            CalcWalkway = GetRWPListBysOID(sOID).CalcWalkway
        End If

' Common exit reached after the error handler resumes.
Exit_function:
        Exit Function

ErrorHandler:
        CalcWalkway = False
        If Err.Number <> 0 Then
            gReportError("CalcWalkway", Err.Number, Err.Description, False, 16, "")
        End If
        Resume Exit_function
    End Function

    ''' <summary>
    ''' Reserves drift workplaces after this one when its work goes past the threshold dSchranke;
    ''' PMS mode returns False. The number is Fix of TotalMaxTime divided by cycle (or gross
    ''' capacity) times dSchranke. Example: TotalMaxTime 150, cycle 60, dSchranke 1.2 gives
    ''' Fix(2.08) = 2 followers. That many followers are marked SS_DRIFT, with stations appended
    ''' when none exist. A stale drift mark after them is then released.
    ''' </summary>
    Public Function UpdateDrift(Optional ByRef bOnlyCheck As Boolean = False) As Boolean
        Dim ilauf As Integer
        Dim iZahlDrift As Integer
        Dim oWorkplace As CD_Workplace
        Dim oOldWorkplace As CD_Workplace

        If oFeature.IsPMS Then
            Return False
        End If

        iZahlDrift = 0
        oOldWorkplace = Me
        oWorkplace = GetNextWorkplace()
        If IsSomething(Me) Then
            If GetNextWorkplace() Is Nothing Then
                oWorkplace = GetNextWorkplaceforDrift()
            Else
                oWorkplace = GetNextWorkplace()
            End If
        End If

        ' Only open workplaces and multi-cycle heads can need drift; any other status returns
        ' False at once.
        Select Case LockStatus
            Case enumLockStatus.SS_OPEN
                ' In time and fixed-length view modes the trigger compares gross time with the
                ' cycle; other modes use TotalMaxTime. Both use the main model's cycle time.
                If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_TIME Or _
                      oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_FIXEDLENGTH Then
                    If GetGrossTime / dCycleTime(oCDAta.GetMainModel) > oCDAta.oCSettings.oBalancing.dSchranke Then '### multicycle
                        iZahlDrift = Fix(TotalMaxTime() / (dCycleTime(oCDAta.GetMainModel) * oCDAta.oCSettings.oBalancing.dSchranke))
                    End If
                Else
                    If TotalMaxTime() / dCycleTime(oCDAta.GetMainModel) > oCDAta.oCSettings.oBalancing.dSchranke Then '### multicycle
                        iZahlDrift = Fix(TotalMaxTime() / (dCycleTime(oCDAta.GetMainModel) * oCDAta.oCSettings.oBalancing.dSchranke))
                    End If
                End If
            Case enumLockStatus.SS_MULTICYCLE
                oOldWorkplace = Me
                If IsSomething(Me) Then
                    If GetNextWorkplace() Is Nothing Then
                        oWorkplace = GetNextWorkplaceforDrift()
                    Else
                        oWorkplace = GetNextWorkplace()
                    End If
                End If
                ' For a multi-cycle head, the threshold is taken against gross capacity and the
                ' drift count is multiplied by the cycle count. The starting point moves past the
                ' next workplace and then past any manually locked ones.
                If TotalMaxTime() / GetCapacityTime(oCDAta.GetMainModel, enumTimeType.TT_GROSS) > oCDAta.oCSettings.oBalancing.dSchranke Then
                    iZahlDrift = Fix(TotalMaxTime() / (GetCapacityTime(oCDAta.GetMainModel, enumTimeType.TT_GROSS) * oCDAta.oCSettings.oBalancing.dSchranke)) * lMultiCycleCount
                    oOldWorkplace = oWorkplace
                    If IsSomething(oWorkplace) Then
                        If oWorkplace.GetNextWorkplace() Is Nothing Then
                            oWorkplace = oWorkplace.GetNextWorkplaceforDrift()
                        Else
                            oWorkplace = oWorkplace.GetNextWorkplace()
                        End If
                    End If
                    Do While oWorkplace IsNot Nothing AndAlso oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED
                        If oWorkplace.GetNextWorkplace Is Nothing Then
                            oWorkplace = oWorkplace.GetNextWorkplaceforDrift()
                        Else
                            oWorkplace = oWorkplace.GetNextWorkplace()
                        End If
                        If oWorkplace Is Nothing Then Exit Do
                    Loop
                End If
            Case Else
                Exit Function
        End Select

        ' Check mode changes nothing; it returns True only when each of the next iZahlDrift
        ' followers exists and is in drift or manual drift.
        If bOnlyCheck Then
            For ilauf = 1 To iZahlDrift 'ununsed option, so this lines are only here for later use
                If ilauf = 1 Then
                    If GetNextWorkplace() Is Nothing Then
                        oWorkplace = GetNextWorkplaceforDrift()
                    Else
                        oWorkplace = GetNextWorkplace()
                    End If
                Else
                    If oWorkplace.GetNextWorkplace Is Nothing Then
                        oWorkplace = oWorkplace.GetNextWorkplaceforDrift()
                    Else
                        oWorkplace = oWorkplace.GetNextWorkplace()
                    End If
                End If
                If oWorkplace Is Nothing Then
                    Return False
                Else
                    If Not oWorkplace.LockStatus = enumLockStatus.SS_DRIFT Then
                        If Not oWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT Then
                            Return False
                        End If
                    End If
                End If
            Next ilauf
            Return True
        Else
            'only usage at the moment
            For ilauf = 1 To iZahlDrift
                ' When the line ends, a station is appended and its matching workplace becomes the
                ' drift slot.
                If oWorkplace Is Nothing Then
                    'Insert Station
                    oOldWorkplace.oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
                    If oOldWorkplace.GetNextWorkplace Is Nothing Then
                        oWorkplace = oOldWorkplace.GetNextWorkplaceforDrift()
                    Else
                        oWorkplace = oOldWorkplace.GetNextWorkplace()
                    End If
                    'Lock Workplace
                    oWorkplace.LockStatus = enumLockStatus.SS_DRIFT
                Else
                    ' An empty open follower or a manually locked one becomes SS_DRIFT; a follower
                    ' with processes or any other status keeps its status but still uses up one
                    ' slot.
                    If oWorkplace.LockStatus = enumLockStatus.SS_OPEN And Not oWorkplace.HasProcess Then
                        'Lock Workplace
                        oWorkplace.LockStatus = enumLockStatus.SS_DRIFT
                    ElseIf oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                        oWorkplace.LockStatus = enumLockStatus.SS_DRIFT
                    End If
                End If
                oOldWorkplace = oWorkplace
                If oWorkplace.GetNextWorkplace Is Nothing Then
                    oWorkplace = oWorkplace.GetNextWorkplaceforDrift()
                Else
                    oWorkplace = oWorkplace.GetNextWorkplace()
                End If
            Next ilauf
            ' After the slots, followers in SS_LOCKED are skipped. The first one in SS_DRIFT is
            ' reopened, and the walk then stops at it or at any other status.
            While IsSomething(oWorkplace)
                If oWorkplace.LockStatus = enumLockStatus.SS_DRIFT Then
                    oWorkplace.LockStatus = enumLockStatus.SS_OPEN
                ElseIf oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                    If oWorkplace.GetNextWorkplace() Is Nothing Then
                        oWorkplace = oWorkplace.GetNextWorkplaceforDrift()
                    Else
                        oWorkplace = oWorkplace.GetNextWorkplace()
                    End If
                Else
                    Exit While
                End If
            End While

            If iZahlDrift > 0 Then Return True Else Return False
        End If
    End Function

    ''' <summary>
    ''' Breaks references so the object graph can be released: relation lists and the work area are
    ''' torn down before being dropped. The station reference is cleared first.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        Dim oRel As CD_RelPWList

        m_oStation = Nothing

        If IsSomething(m_collRelPVList) Then
            For Each oRel In m_collRelPVList
                oRel.TearDown()
            Next
            m_collRelPVList = Nothing
        End If
        If IsSomething(oWorkArea) Then
            m_oWorkArea.TearDown()
            m_oWorkArea = Nothing
        End If


        pGeometry = Nothing
        TearDown = True
    End Function

    ''' <summary>
    ''' Linear search by variant OID; returns Nothing when this workplace has no list for that
    ''' variant, so callers that chain a call on the result depend on the list existing.
    ''' </summary>
    Public Function GetRWPListBysOID(ByVal sPV_OID As String) As CD_RelPWList
        Dim oRel As CD_RelPWList

        GetRWPListBysOID = Nothing
        For Each oRel In colRelRWList
            If oRel.oProductVariant.sOID = sPV_OID Then
                GetRWPListBysOID = oRel
                Exit For
            End If
        Next oRel
    End Function


    ''' <summary>
    ''' For all models, True as soon as any variant list has entries. For one model, an existing
    ''' list for sOID is required, otherwise ArgumentException is thrown. The result is False when
    ''' nothing is found.
    ''' </summary>
    Public Function HasProcess(Optional ByRef bForAllModel As Boolean = True, Optional ByRef sOID As String = "") As Boolean
        Dim oRelPWList As CD_RelPWList

        If bForAllModel Then
            For Each oRelPWList In colRelRWList
                If oRelPWList.colProcessWorkplace.Count Then
                    Return True
                End If
            Next
        Else
            If GetRWPListBysOID(sOID) IsNot Nothing Then
                If GetRWPListBysOID(sOID) IsNot Nothing Then
                    If GetRWPListBysOID(sOID).colProcessWorkplace.Count Then
                        Return True
                    End If

                Else
                    Throw New ArgumentException("second argument wrong")
                End If
            Else
                Throw New ArgumentException("second argument omitted")
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the list of the first active variant in collection order, or Nothing when no variant
    ''' is active.
    ''' </summary>
    Public Function GetActiveRelWPList() As CD_RelPWList
        Dim oRel As CD_RelPWList

        For Each oRel In colRelRWList
            If oRel.oProductVariant.bActive Then
                GetActiveRelWPList = oRel
                Exit For
            End If
        Next oRel
    End Function

    ''' <summary>
    ''' Numbers the process across all variants: processes of lists whose variant sequence is lower
    ''' are counted first, then its index in its own list is added. Example: variant 1 holds 5
    ''' processes and the process is third in variant 2, so the result is 8.
    ''' </summary>
    Public Function GetSeqNumberOfAll(ByRef oProcess As CD_Process) As Integer
        Dim lSeqNumber As Integer
        Dim oRelPWList As CD_RelPWList

        lSeqNumber = oProcess.oProductVariant.GetSequence

        For Each oRelPWList In colRelRWList
            If oRelPWList.oProductVariant.GetSequence < lSeqNumber Then
                GetSeqNumberOfAll = GetSeqNumberOfAll + oRelPWList.colProcessWorkplace.Count
            End If
        Next
        GetSeqNumberOfAll = GetSeqNumberOfAll + GetSequenceNumber(oProcess)
    End Function

    ''' <summary>
    ''' Weighted sum: the net time of each earlier variant, by sum type -1, times its weight, plus
    ''' the process's max-time start times its own weight. Example: earlier net 40 at weight 0.5 and
    ''' max start 10 at weight 0.5 gives 25.
    ''' </summary>
    Public Function GetMaxStartTime(ByRef oProcess As CD_Process) As Double
        Dim oRelPWList As CD_RelPWList
        Dim dSum As Double

        dSum = 0
        For Each oRelPWList In colRelRWList
            If oRelPWList.oProductVariant.GetSequence < oProcess.oProductVariant.GetSequence Then
                dSum = dSum + GetNetTime(oRelPWList.oProductVariant.sOID, -1, False) * oRelPWList.oProductVariant.dWeight  '### multicycle
            End If
        Next oRelPWList
        dSum = dSum + oProcess.dGetMaxTimeStartTime * oProcess.oProductVariant.dWeight

        GetMaxStartTime = dSum
    End Function

    ''' <summary>
    ''' Like GetMaxStartTime, but uses each earlier variant's last process end time and the
    ''' process's own start time, each weighted.
    ''' </summary>
    Public Function GetProcessStartTime(ByRef oProcess As CD_Process) As Double
        '***** dosnt give exactly the processStarttime but makes a sum for alle demand models an weights it
        Dim oRelPWList As CD_RelPWList
        Dim dSum As Double 'rückgabetyp

        dSum = 0
        For Each oRelPWList In colRelRWList
            If oRelPWList.oProductVariant.GetSequence < oProcess.oProductVariant.GetSequence Then
                dSum = dSum + GetLastProcessEndTime(False, oRelPWList.oProductVariant) * oRelPWList.oProductVariant.dWeight  '### multicycle
            End If
        Next oRelPWList
        dSum = dSum + oProcess.GetStartTime(False) * oProcess.oProductVariant.dWeight  '### multicycle

        GetProcessStartTime = dSum
    End Function

    Public Sub removeRelPWListBysOID(ByRef sOID As String)
        Dim i As Short
        Dim oRel As CD_RelPWList

        ' Collection indexes start at 1; only the first match is removed, and the loop stops right
        ' after the removal.
        For i = 1 To colRelRWList.Count
            oRel = colRelRWList.Item(i)
            If oRel.oProductVariant.sOID = sOID Then
                colRelRWList.Remove(i)
                Exit For
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Walks back over SS_LOCKED predecessors to the head of the multi-cycle; error 999 is raised
    ''' if the chain breaks. True when the head's last process end exceeds this station's cycle time
    ''' times the head's count. Example: cycle 60, count 2, end 130 gives True.
    ''' </summary>
    Public Function IsOverclocked(Optional ByRef bAt100 As Boolean = False) As Boolean
        Dim oPreviousWorkplace As CD_Workplace

        IsOverclocked = False

        oPreviousWorkplace = Me
        'Check all preceding workplaces, until the first item that is not locked is found
        Do While oPreviousWorkplace.LockStatus = enumLockStatus.SS_LOCKED
            If oPreviousWorkplace.GetPreviousWorkplace Is Nothing Then
                oPreviousWorkplace = oPreviousWorkplace.GetPreviousWorkplaceforDrift()
            Else
                oPreviousWorkplace = oPreviousWorkplace.GetPreviousWorkplace()
            End If
            If oPreviousWorkplace Is Nothing Then Err.Raise(999, "CD_Workplace::IsOverclocked", TT("Preceding workplace was not found!"))
        Loop

        If oPreviousWorkplace.GetLastProcessEndTime(False) > oStation.dCycleTime(oCDAta.GetActiveModel) * oPreviousWorkplace.lMultiCycleCount Then IsOverclocked = True '### multicycle

    End Function


    ''' <summary>
    ''' Sums each variant's net time weighted by the variant's dWeight, over every variant in the
    ''' data. Example: 40 at 0.6 plus 50 at 0.4 gives 44.
    ''' </summary>
    Public Function GetTotalnetTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, Optional ByRef bValueAdded As Boolean = False) As Double
        Dim oPV As CD_ProductVariant

        For Each oPV In oCDAta.colProductVariant
            GetTotalnetTime = GetTotalnetTime + oPV.dWeight * GetNetTime(oPV.sOID, eTimeSumType, bValueAdded)  '### multicycle
        Next oPV
    End Function

    ''' <summary>
    ''' Weighted sum of per-variant utilisation, with the same weights as GetTotalnetTime.
    ''' </summary>
    Public Function GetTotalUtilization(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, Optional ByRef bValueAdded As Boolean = False) As Double
        Dim oPV As CD_ProductVariant

        For Each oPV In oCDAta.colProductVariant
            GetTotalUtilization = GetTotalUtilization + oPV.dWeight * GetUtilisation(oPV, eTimeSumType, bValueAdded)
        Next oPV
    End Function

    Public Function GetTotalUtilizationVA_UNUSED(Optional ByRef bAt100 As Boolean = False) As Double
        Dim oPV As CD_ProductVariant

        For Each oPV In oCDAta.colProductVariant
        Next oPV

    End Function

    ''' <summary>
    ''' For each variant list, idle time is cycle times count minus total weighted net time minus
    ''' way time. Only positive values are averaged. Example: cycle 60, count 1, net 40, way 5 gives
    ''' 15. A result equal to the default takt time is reported as 0.
    ''' </summary>
    Public Function GetTotalIdleTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double
        Dim iCount As Integer
        Dim rIdleTime As Double
        Dim oRel As CD_RelPWList

        For Each oRel In colRelRWList
            If oStation.dCycleTime(oRel.oProductVariant) * lMultiCycleCount - GetTotalnetTime(eTimeSumType) - GetWayTime(eTimeSumType) > 0# Then

                rIdleTime = rIdleTime + oStation.dCycleTime(oRel.oProductVariant) * lMultiCycleCount - GetTotalnetTime(eTimeSumType) - GetWayTime(eTimeSumType)
                iCount = iCount + 1
            End If
        Next oRel
        If iCount > 0 Then rIdleTime = rIdleTime / iCount
        If rIdleTime = oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime Then rIdleTime = 0
        GetTotalIdleTime = rIdleTime
    End Function


    ''' <summary>
    ''' Returns SaveData's result only when the dialog's Tag is "OK"; otherwise the enum's default
    ''' is returned. The dialog is closed in every case.
    ''' </summary>
    Public Function ShowRenameWorkplaceDialog() As enumReturnValue
        dlgRenameWorkplace.LoadData(Me)
        gShowDialog((dlgRenameWorkplace))
        If dlgRenameWorkplace.Tag <> "" Then
            If dlgRenameWorkplace.Tag = "OK" Then
                ShowRenameWorkplaceDialog = dlgRenameWorkplace.SaveData
            End If
        End If
        dlgRenameWorkplace.Close()
    End Function

    ''' <summary>
    ''' Checks a locked follower by walking back over locked predecessors to a multi-cycle head.
    ''' When the chain ends or hits another status, the user is warned and a head is chosen: the
    ''' first locked workplace of the chain, or the one after the offending predecessor. If that
    ''' head is this workplace, it becomes multi-cycle when its follower is locked and open
    ''' otherwise; any other head becomes multi-cycle.
    ''' </summary>
    Public Sub CheckAndRepairMulticycle()
        Const sMSG As String = "The beginning of the multi cycle was not found for workplace '%1-%2'."
        Dim oPreviousWorkplace As CD_Workplace
        Dim oNextWorkplace As CD_Workplace


        Dim oMulticyleHead As CD_Workplace
        Dim oMulticyleTail As CD_Workplace

        Dim bMulticycleStartFound As Boolean
        Dim bInconsistentData As Boolean
        Dim sMessage As String

        If Me.m_LockStatus = enumLockStatus.SS_LOCKED Then
            '*****Current Workplace is locked, try to find, if it is a multicylde
            If GetPreviousWorkplace() Is Nothing Then
                oPreviousWorkplace = GetPreviousWorkplaceforDrift()
            Else
                oPreviousWorkplace = GetPreviousWorkplace()
            End If

            oNextWorkplace = Me
            Do Until oPreviousWorkplace Is Nothing
                Select Case oPreviousWorkplace.LockStatus
                    Case enumLockStatus.SS_MULTICYCLE
                        bMulticycleStartFound = True
                        Exit Do
                    Case enumLockStatus.SS_LOCKED
                        oNextWorkplace = oPreviousWorkplace
                        If oPreviousWorkplace.GetPreviousWorkplace() Is Nothing Then
                            oPreviousWorkplace = oPreviousWorkplace.GetPreviousWorkplaceforDrift()
                        Else
                            oPreviousWorkplace = oPreviousWorkplace.GetPreviousWorkplace()
                        End If
                    Case Else
                        bInconsistentData = True
                        Exit Do
                End Select
            Loop

            If bInconsistentData Or Not bMulticycleStartFound Then
                'inconsistent data, error-meldung, letzte line des multicyles fixen
                sMessage = gFPrint(TT(sMSG), m_oStation.sName, m_oWorkArea.GetName(False)) & vbCrLf & TT("Try to solve the problem.")
                MsgBox(sMessage, MsgBoxStyle.Exclamation, TT("Corrupt data in multi cycle"))
                ' With no predecessor left, oNextWorkplace holds the earliest locked workplace
                ' reached, which becomes the head.
                If oPreviousWorkplace Is Nothing Then
                    oMulticyleHead = oNextWorkplace
                ElseIf oPreviousWorkplace.GetNextWorkplace() Is Nothing Then
                    oMulticyleHead = oPreviousWorkplace.GetNextWorkplaceforDrift()
                Else
                    oMulticyleHead = oPreviousWorkplace.GetNextWorkplace()
                End If
                If oMulticyleHead.sOID = mvarsOID Then
                    'first line of multi cycle found
                    If GetNextWorkplace() Is Nothing Then
                        oMulticyleTail = GetNextWorkplaceforDrift()
                    Else
                        oMulticyleTail = GetNextWorkplace()
                    End If
                    If IsSomething(oMulticyleTail) Then
                        If oMulticyleTail.LockStatus = enumLockStatus.SS_LOCKED Then
                            oMulticyleHead.LockStatus = enumLockStatus.SS_MULTICYCLE
                        Else
                            oMulticyleHead.LockStatus = enumLockStatus.SS_OPEN
                        End If
                    Else
                        oMulticyleHead.LockStatus = enumLockStatus.SS_OPEN
                    End If
                Else
                    oMulticyleHead.LockStatus = enumLockStatus.SS_MULTICYCLE
                End If
            End If
        Else
        End If
    End Sub


    ''' <summary>
    ''' -1 reorganises every variant list; otherwise only the list whose variant's lSequenceNumber
    ''' matches. The result is always True.
    ''' </summary>
    Public Function ReorganizeProcesses(Optional ByRef lPVNumber As Integer = -1) As Boolean
        Const sPROC As String = "CD_Workplace::ReorganizeProcesses"
        Dim iCount As Integer
        Dim oRelPWL As CD_RelPWList
        Dim bRelevant As Boolean


        oCCallStack.Add(sPROC)

        For Each oRelPWL In m_collRelPVList
            bRelevant = False
            If lPVNumber = -1 Then
                bRelevant = True
            ElseIf oRelPWL.oProductVariant.lSequenceNumber = lPVNumber Then
                bRelevant = True
            End If
            If bRelevant Then
                oRelPWL.ReorganizeProcessesInVariant()
            End If
        Next oRelPWL

        ReorganizeProcesses = True
        oCCallStack.RemoveLast()
    End Function


    ''' <summary>
    ''' A temporary OID marks a newly added workplace as changed. A station or workplace missing
    ''' from the backup also counts as a change. Otherwise position, work-area number, lock status,
    ''' count, limit, container side, colour and name are compared. Without a backup the result is
    ''' False.
    ''' </summary>
    Public Function DataHasChanged() As Boolean
        Dim oSourceData As CD_Data
        Dim oSourceStation As CD_Station
        Dim oWorkplace As CD_Workplace


        DataHasChanged = False
        If oCDataMan.IsTempID(mvarsOID) Then
            'added line
            DataHasChanged = True
        Else
            oSourceData = oCDataMan.GetDataBackup
            If IsSomething(oSourceData) Then
                If oSourceData.oLine.collStations.IsItem(m_oStation.sOID()) Then
                    oSourceStation = oSourceData.oLine.collStations.Item(m_oStation.sOID())
                    If oSourceStation.collWorkPlace.IsItem(mvarsOID) Then
                        oWorkplace = oSourceStation.collWorkPlace.Item(mvarsOID)
                        If oWorkplace.oStation.GetSequenceNumber(oWorkplace) <> oStation.GetSequenceNumber(oWorkplace) Or _
                            oWorkplace.oWorkArea.GetNumber <> oWorkArea.GetNumber Or _
                            oWorkplace.LockStatus <> LockStatus Or _
                           oWorkplace.lMultiCycleCount <> lMultiCycleCount Or _
                            oWorkplace.lMultiCycleLimit <> lMultiCycleLimit Or _
                            oWorkplace.GetContainerAreaSide <> GetContainerAreaSide Or _
                            oWorkplace.oWorkArea.lColor <> oWorkArea.lColor Or _
                            oWorkplace.oWorkArea.GetName(False) <> oWorkArea.GetName(False) Then
                            DataHasChanged = True
                        End If
                    Else
                        DataHasChanged = True
                    End If
                Else
                    DataHasChanged = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Moves this workplace's containers to the opposite side; the side has to be left or right
    ''' after the getter resolves it. Each process switches its containers. When one sets bRetValue,
    ''' the method returns RV_FALSE at once, leaves the side as it was, and does not undo switches
    ''' already made. RV_TRUE means at least one process reported a switch.
    ''' </summary>
    Public Function SetContainerAreaToOtherSide() As enumReturnValue
        Const sPROC As String = "move container area (avoid container ref)"
        Dim bRetValue As Boolean
        Dim eOldSide As enumSide
        Dim eNewSide As enumSide
        Dim oRelProcess As CDR_ProcessWorkplace
        Dim oRelPW As CD_RelPWList
        Dim oAction As New CD_Action
        bRetValue = False

        SetContainerAreaToOtherSide = enumReturnValue.RV_FALSE

        If Me.eContainerAreaSide = enumSide.S_LEFT Then
            eOldSide = enumSide.S_LEFT
            eNewSide = enumSide.S_RIGHT
        ElseIf Me.eContainerAreaSide = enumSide.S_RIGHT Then
            eOldSide = enumSide.S_RIGHT
            eNewSide = enumSide.S_LEFT
        Else
            SetContainerAreaToOtherSide = enumReturnValue.RV_FALSE
            Exit Function
        End If

        For Each oRelPW In colRelRWList
            For Each oRelProcess In oRelPW.colProcessWorkplace
                If oRelProcess.oProcess.SwitchContainersSide(oRelProcess.oProcess, oStation, eOldSide, eNewSide, bRetValue) Then
                    SetContainerAreaToOtherSide = enumReturnValue.RV_TRUE
                End If
                If bRetValue Then
                    SetContainerAreaToOtherSide = enumReturnValue.RV_FALSE
                    Exit Function
                End If
            Next
        Next
        Me.eContainerAreaSide = eNewSide
    End Function

    ''' <summary>
    ''' Same flow as SetContainerAreaToOtherSide, using the OC switch. Under advanced material
    ''' planning with master parts per material area, containers on both sides are merged before the
    ''' side is flipped.
    ''' </summary>
    Public Function SetContainerAreaToOtherSideOC() As enumReturnValue
        Const sPROC As String = "move container area (avoid container ref)"
        Dim bRetValue As Boolean
        Dim eOldSide As enumSide
        Dim eNewSide As enumSide
        Dim oRelProcess As CDR_ProcessWorkplace
        Dim oRelPW As CD_RelPWList
        Dim oAction As New CD_Action
        bRetValue = False

        SetContainerAreaToOtherSideOC = enumReturnValue.RV_FALSE

        If Me.eContainerAreaSide = enumSide.S_LEFT Then
            eOldSide = enumSide.S_LEFT
            eNewSide = enumSide.S_RIGHT
        ElseIf Me.eContainerAreaSide = enumSide.S_RIGHT Then
            eOldSide = enumSide.S_RIGHT
            eNewSide = enumSide.S_LEFT
        Else
            SetContainerAreaToOtherSideOC = enumReturnValue.RV_FALSE
            Exit Function
        End If

        For Each oRelPW In colRelRWList
            For Each oRelProcess In oRelPW.colProcessWorkplace
                If oRelProcess.oProcess.SwitchContainersToOtherContainerAreaOC(oRelProcess.oProcess, oStation, eOldSide, eNewSide, bRetValue) Then
                    SetContainerAreaToOtherSideOC = enumReturnValue.RV_TRUE
                End If
                If bRetValue Then
                    SetContainerAreaToOtherSideOC = enumReturnValue.RV_FALSE
                    Exit Function
                End If
            Next
        Next

        If oFeature.IsAdvMatPlan = True Then
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                oStation.oContainerArea(eOldSide).MergeContainers(True, False, False)
                oStation.oContainerArea(eNewSide).MergeContainers(True, False, False)
            End If
        End If

        Me.eContainerAreaSide = eNewSide
    End Function

    ''' <summary>
    ''' Creates a worker bound to this workplace and adds it to the collection; relations to TSAs
    ''' are built only on request.
    ''' </summary>
    Public Function CreateNewWorker(ByVal bCreateRelationsToTSAs As Boolean) As CD_Worker
        Dim oWorker As CD_Worker
        oWorker = (CD_Worker.Create(Me))
        Me.collWorkers.AddReference(oWorker)
        If bCreateRelationsToTSAs = True Then
            oWorker.UpdateRelationsToTSAs()
        End If
        CreateNewWorker = oWorker
    End Function

    ''' <summary>
    ''' Removes the worker's TSA relations before dropping it from the collection by OID; the ByRef
    ''' argument is set to Nothing for the caller.
    ''' </summary>
    Public Sub DeleteWorker(ByRef oWorker As CD_Worker)
        If IsSomething(oWorker) Then
            oWorker.RemoveAllRelationsToTSAs()
            m_collWorkingUnit.Remove(oWorker.sOID())
            oWorker = Nothing
        End If
    End Sub

    ''' <summary>
    ''' True for the drift, manual drift, locked and manually locked statuses; open and multi-cycle
    ''' head count as not locked.
    ''' </summary>
    Friend Function IsLockedSomehow() As Boolean
        If m_LockStatus = enumLockStatus.SS_DRIFT Or m_LockStatus = enumLockStatus.SS_MANUAL_DRIFT Or _
           m_LockStatus = enumLockStatus.SS_LOCKED Or m_LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Sub UnbalanceAllProcesses()
        Dim oRelPVL As CD_RelPWList
        Dim oProcess As CD_Process

        For Each oRelPVL In m_collRelPVList
            ' Always takes the first entry; the loop ends only because each BalanceRemoveProcess
            ' call removes that process from this list.
            While oRelPVL.colProcessWorkplace.Count > 0
                oProcess = oRelPVL.colProcessWorkplace(1).oProcess
                oProcess.BalanceRemoveProcess(True, True)
            End While
        Next oRelPVL
    End Sub

    ''' <summary>
    ''' For Point of Use Workplaces. A Workingunit is attached. It is not allowed to attach several WorkingUnits per workplace
    ''' </summary>
    ''' <param name="oWU"></param>
    Friend Sub AttachWorkingUnit(ByRef oWU As CD_WorkingUnit)
        If Not oFeature.IsFeatureSet(F_PART_AND_MODULE_SUPPLIER) Then
            'throw new exception is case this function is called in NON PMS mode
            Throw New NotInPMSmodeException("AttachWorkingUnit used outside PMS mode")
        End If

        ' At most one working unit is allowed: an existing one is replaced, and more than one
        ' throws.
        Select Case Me.collWorkers.Count
            Case 0
            Case 1
                Me.collWorkers.Remove(1)
            Case Else
                Throw New NotInPMSmodeException("AttachWorkingUnit used outside PMS mode")
        End Select

        Me.collWorkers.AddReference(oWU)

        ' The working unit supplies the work area. The workplace is reopened, takes the work
        ' area's name, and the whole data is redrawn.
        Me.oWorkArea = oWU.CreateWorkArea()
        Me.LockStatus = enumLockStatus.SS_OPEN
        mvarsName = Me.oWorkArea.GetName(False)
        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
    End Sub

    Friend Sub AttachWorkingUnit(ByRef oWU As CD_WorkingUnit, ByRef nodeOIDForWU As String)
        ' Attaches first, then stores the node id, so the id survives the attach.
        AttachWorkingUnit(oWU)
        Me.m_sNodeIdForWU = nodeOIDForWU
    End Sub

    Friend Sub RemoveWorkingUnit()
        If Not oFeature.IsFeatureSet(F_PART_AND_MODULE_SUPPLIER) Then
            'throw new exception is case this function is called in NON PMS mode
            Throw New NotInPMSmodeException("RemoveWorkingUnit used outside PMS mode")
        End If
        Select Case Me.collWorkers.Count
            Case 0
            Case 1
                Me.collWorkers.Remove(1)
                ' Manual lock is set before the processes are removed, so the UpdateAfterBalance
                ' inside RemoveAllProcesses returns at its lock-status check without resizing the
                ' span.
                Me.LockStatus = enumLockStatus.SS_MANUALLYLOCKED
                Me.RemoveAllProcesses()
            Case Else
                Throw New NotInPMSmodeException("RemoveWorkingUnit used outside PMS mode")
        End Select

        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

    End Sub
End Class
