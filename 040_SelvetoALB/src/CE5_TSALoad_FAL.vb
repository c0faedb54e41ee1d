''' <summary>
''' Loads the TSA data of a workplace from the object store into the in-memory model, for the case
''' chosen by IsCorrectType. Before TSAs are read, LoadTSARelatedResourceObjects has to run: it
''' fills the workplace's worker collection and behavior OIDs, and the TSA pass reads both.
''' lLoadWorkplaceTSAAssignment first builds every TSA found under the behavior and links it to its
''' process. It then fills the shared m_collTempTSAs/m_collTempBDOs maps, which the recursive
''' sequence-number calculation reads, and clears them afterwards. LoadTSAPrecedenceAndPartRelations
''' walks all product variants later and needs each process's oTSA link set by that earlier pass.
''' Stored relations with no match in the model are deleted only when saving is possible and the
''' project filter is unchanged.
''' </summary>
Friend Class CE5_TSALoad_FAL
    Inherits C_TSALoad
#Region "attributes"
    ''' <summary>
    ''' Client used to lock loaded objects and to fetch stored objects by OID through its query
    ''' machine.
    ''' </summary>
    Private m_oClient As CE5_Client
    ''' <summary>
    ''' Loader that reads the process attributes of each new TSA in lCreateTSA.
    ''' </summary>
    Private m_oLoad As CE5_Load
#End Region

    Sub New(ByVal oClient As CE5_Client, ByVal oLoad As CE5_Load)
        m_oClient = oClient
        m_oLoad = oLoad
    End Sub

    ''' <summary>
    ''' Does no work and reports success; the actual loading happens through the three relation
    ''' overrides below.
    ''' </summary>
    Public Overrides Function Load() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Because Not binds tighter than And, this is (Not IsPMS) And (option = TSA_SaveTSAs). Both
    ''' operands are always evaluated, and only that combination selects this loader.
    ''' </summary>
    Public Overrides Function IsCorrectType() As Boolean
        If Not oFeature.IsPMS And oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function LoadTSARelatedResourceObjects(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace) As Boolean
        Return lLoadWorkplaceChildren(bdoWorkplace, oWorkplace)
    End Function

    Public Overrides Function LoadTSAWithResourceRelationsAndImplementsRelations(ByVal oWorkplace As CD_Workplace) As Boolean
        Return lLoadWorkplaceTSAAssignment(oWorkplace)
    End Function

    Public Overrides Function LoadTSAPrecedenceAndPartRelations() As Boolean
        Return LoadTSARelations()
    End Function

#Region "Load workplace children(workers, behavior)"
    ''' <summary>
    ''' Makes two passes over the object's children. Each "nodes" child is a relation whose
    ''' "relationobject2" is a worker. Each "resource_owns_behavior" child carries the behavior in
    ''' "ergocompbase". Objects failing the type check are skipped, and the result is True whatever
    ''' was found.
    ''' </summary>
    Private Function lLoadWorkplaceChildren(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace) As Boolean
        Dim oEnumOfWorkers As ERGOPLANDOIMPLLib.IEnumBaseDataObject
        Dim bdoWorker As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoWorkerNode As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoBehaviorNode As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim iPTType As enumConfiguration
        Dim bResult As Boolean

        ' The worker pass must finish first, because lLoadTSAWorkerRelations later keeps only
        ' relations whose worker is in collWorkers.
        oEnumOfWorkers = bdoWorkplace.GetChildren("nodes")
        If Not (oEnumOfWorkers Is Nothing) Then
            bdoWorkerNode = oEnumOfWorkers.GetSingleNext
            While Not (bdoWorkerNode Is Nothing)
                bdoWorker = bdoWorkerNode.GetAttribute("relationobject2")
                iPTType = enumConfiguration.PT_WORKER
                ' gIsTypeOk receives bResult by reference, so it is reset before each check.
                bResult = False
                If gIsTypeOk(bdoWorker, iPTType, bResult) Then
                    Call lCreateWorker(bdoWorker, oWorkplace)
                End If
                bdoWorkerNode = oEnumOfWorkers.GetSingleNext
            End While
        End If

        ' The same enumerator variable is reused for the behavior pass. If several behaviors pass
        ' the type check, each call overwrites oWorkplace.oBehavior, so the last one wins.
        oEnumOfWorkers = bdoWorkplace.GetChildren("resource_owns_behavior")
        If Not (oEnumOfWorkers Is Nothing) Then
            bdoBehaviorNode = oEnumOfWorkers.GetSingleNext
            While Not (bdoBehaviorNode Is Nothing)
                bdoWorker = bdoBehaviorNode.GetAttribute("ergocompbase")
                iPTType = enumConfiguration.PT_BEHAVIOR
                bResult = False
                If gIsTypeOk(bdoWorker, iPTType, bResult) Then
                    Call lCreateBehavior(bdoWorker, oWorkplace)
                End If
                bdoBehaviorNode = oEnumOfWorkers.GetSingleNext
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates a working unit owned by the workplace, registers it by its store OID, and locks the
    ''' source object with mode 18, the mode the behavior also uses.
    ''' </summary>
    Private Sub lCreateWorker(ByVal bdoWorker As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace)
        Dim oWorkingUnit As CD_WorkingUnit
        Dim sWOID As String

        oWorkingUnit = CD_Worker.Create(oWorkplace)

        sWOID = bdoWorker.GetAttribute("OID")
        ' The store OID is passed for both of the first two arguments, so the worker can be found
        ' later by the OID read from a uses-worker relation.
        oWorkingUnit.SetData(sWOID, sWOID, "")
        oWorkplace.collWorkers.AddReference(oWorkingUnit)

        Call m_oClient.LockObject(bdoWorker, CType(18, EPIPDCLIENTLib.EPLockMode), True)
    End Sub

    ''' <summary>
    ''' Records the behavior's store OID as both the working and the real OID, then looks for a
    ''' reverse behavior-to-behavior relation.
    ''' </summary>
    Private Sub lCreateBehavior(ByVal bdoBehavior As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace)
        Dim bdoRelBehaviorToBehavior As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oChildrenEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim sPTType As String

        oWorkplace.oBehavior.sOID = bdoBehavior.GetAttribute("OID")
        oWorkplace.oBehavior.sOIDReal = oWorkplace.oBehavior.sOID

        'Check if behavior has relation to a previous behavior
        sPTType = oConfig.GetPTType(enumConfiguration.PT_RELATION_BEHAVIOR_TO_BEHAVIOR, "") & "_reverse"
        oChildrenEnum = bdoBehavior.GetChildren(sPTType)
        ' Only the first reverse relation is used. If the count is positive but GetSingleNext
        ' yields Nothing, sRelationPrevBehaviorOID is left unchanged.
        If Not (oChildrenEnum Is Nothing) AndAlso (oChildrenEnum.GetCount > 0) Then
            bdoRelBehaviorToBehavior = oChildrenEnum.GetSingleNext
            If Not (bdoRelBehaviorToBehavior Is Nothing) Then
                oWorkplace.oBehavior.sRelationPrevBehaviorOID = bdoRelBehaviorToBehavior.GetAttribute("OID")
            End If
        Else
            'Relation between the two behaviors does not exist yet.
            'Use the behavior oid as temp. one. This temp. oid will be used in the temp. relation when preparing the save action.
            oWorkplace.oBehavior.sRelationPrevBehaviorOID = oCDataMan.GetTempOID
        End If

        ' The lock is taken whichever branch ran above.
        Call m_oClient.LockObject(bdoBehavior, CType(18, EPIPDCLIENTLib.EPLockMode), True)
    End Sub
#End Region

#Region "Load Workplace TSA relations"
    'Store TSAs with aasigned Behaviors 
    Dim m_collTempTSAs As New CD_TSAColl
    ''' <summary>
    ''' The two maps are keyed by the same TSA sOID: one holds the model TSA, the other its store
    ''' object. lGetTSASequenceNumber reads both while the TSA pass is running.
    ''' </summary>
    Dim m_collTempBDOs As New Hashtable
#End Region

    ''' <summary>
    ''' Runs only when the behavior OID is a real store OID, since a temp OID has nothing stored to
    ''' read. The consistency check at the end runs either way. The Static flag keeps the user's "do
    ''' not show again" choice for later calls on this instance.
    ''' </summary>
    Private Function lLoadWorkplaceTSAAssignment(ByVal oWorkplace As CD_Workplace) As Boolean
        Static sMessageNumberOfBehaviors As Boolean = True

        Dim bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oChildrenEnumTSA As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoTSANode As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim iPTType As enumConfiguration
        Dim bOK As Boolean
        Dim oTSA As CD_TSA
        Dim oTempTSA As CD_TSA
        Dim oRelPWList As CD_RelPWList
        Dim s As String

        If Not (oCDataMan.IsTempID(oWorkplace.oBehavior.sOID)) Then
            ' The object fetched is the one with the behavior's OID; its "nodes" children lead to
            ' the TSAs.
            bdoWorkplace = m_oClient.oQueryMachine.GetObjectById(oWorkplace.oBehavior.sOID)

            ' Cleared before filling, so TSAs from a previously loaded workplace cannot be found
            ' as predecessors here.
            m_collTempTSAs.RemoveAll()
            m_collTempBDOs.Clear()

            oChildrenEnumTSA = bdoWorkplace.GetChildren("nodes")
            If Not (oChildrenEnumTSA Is Nothing) Then
                bdoTSANode = oChildrenEnumTSA.GetSingleNext
                While Not (bdoTSANode Is Nothing)
                    bdoTSA = bdoTSANode.GetAttribute("relationobject2")
                    iPTType = enumConfiguration.PT_TSA
                    bOK = False
                    If gIsTypeOk(bdoTSA, iPTType, bOK) Then
                        oTempTSA = lCreateTSA(bdoTSANode, bdoTSA, oWorkplace)
                        If IsSomething(oTempTSA) Then
                            m_collTempTSAs.AddReference(oTempTSA)
                            ' Hashtable.Add throws if two TSAs share an sOID.
                            m_collTempBDOs.Add(oTempTSA.sOID, bdoTSA)
                        End If
                    End If
                    bdoTSANode = oChildrenEnumTSA.GetSingleNext
                End While

                ' Sequence numbers are computed only after every TSA has been collected. That way
                ' a predecessor can be found whatever order the nodes were enumerated in.
                For Each oTSA In m_collTempTSAs
                    If m_collTempBDOs.Contains(oTSA.sOID) Then
                        bdoTSA = m_collTempBDOs.Item(oTSA.sOID)
                        'Calculate the new sequence number only if it was not already calculated
                        If (oTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA <= 0) Then
                            oTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA = lGetTSASequenceNumber(oTSA)
                        End If
                        Call lLoadTSAWorkerRelations(bdoTSA, oTSA, oWorkplace)
                    Else
                        ' Every TSA added to m_collTempTSAs is added to m_collTempBDOs in the same
                        ' step, so this branch signals that the two maps have diverged.
                        gDebugStop("BDO fuer TSA nicht gefunden! Obwohl erst oben eingefuegt!")
                    End If
                Next
            End If

        End If

        ' Both maps are emptied again so no store objects are held once this workplace is done.
        m_collTempTSAs.RemoveAll()
        m_collTempBDOs.Clear()


        ' When any list fails its check, the user is told (unless they suppressed it) and
        ' lLoadWorkplaceTSAAssignment_DeleteAllRelations renumbers every list of the workplace,
        ' not only the failing one.
        For Each oRelPWList In oWorkplace.colRelRWList
            If Not oRelPWList.CheckTSAConsistencyOnLoad Then
                If sMessageNumberOfBehaviors Then
                    s = gFPrint(TT("There inconsistencies in the TSA sequence in the workplace '%1-%2'. Eventually TSAs have been deleted and the sequence relations are not correct anymore."), oWorkplace.oStation.sName, oWorkplace.sName) & vbCrLf
                    s = s & tt("The correct sequence will be restored when saving.")
                    dlgMsgBox.ShowDialog_Renamed(s, TT("Corrupt TSA sequence"), 64, TT("Do not show this message anymore"), TT("Ok"), "", "", "", "")
                    ' eMsgBoxResult is a bit set, so the checkbox state is tested with a bitwise
                    ' And.
                    If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                        sMessageNumberOfBehaviors = False
                    End If
                End If

                'Alle Relationen löschen, die nicht beim Laden von allen Workplaces erzeugt werden können,
                'zu den Workplaces gehören, die nicht geladen werden und TSAs und/oder Workplaces in einem anderen Projekt darstellen, ... .
                Call lLoadWorkplaceTSAAssignment_DeleteAllRelations(oWorkplace)

            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' sciTSA is the node relation from the behavior to the TSA; its OID becomes the TSA's
    ''' behavior-relation OID. Returns Nothing when no implementing process is found, and the caller
    ''' then skips the TSA.
    ''' </summary>
    Private Function lCreateTSA(ByVal sciTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace) As CD_TSA
        Static sMessageNoProcess As Boolean = True

        Dim oTSA As CD_TSA
        Dim bSuccess As Boolean
        Dim s As String

        oTSA = New CD_TSA
        Call m_oLoad.CreateProcessGetAttributes(oTSA, bdoTSA, enumProcessType.PT_TSA_TYPE)

        'TSA Behavior OID entspricht der realen SCI-Behavior OID
        oTSA.sRelBehaviorOIDReal = CStr(sciTSA.GetAttribute("OID"))
        oTSA.sRelBehaviorOID = oTSA.sRelBehaviorOIDReal
        oTSA.sWorkplaceOID = oWorkplace.sOID()

        bSuccess = lLoadImplementLinkTSAtoProcess(bdoTSA, oTSA)

        If Not bSuccess Then
            ' The stored TSA is deleted only when saving is possible and the project filter is
            ' unchanged. Otherwise it stays in the store but is still left out of the model.
            If (oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True)) Then
                If sMessageNoProcess Then
                    s = gFPrint(TT("There was no according process found for TSA '%1'. The TSA will be deleted."), oTSA.sName)

                    dlgMsgBox.ShowDialog_Renamed(s, TT("Corrupt TSA data found"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), TT("Ok"), "", "", "", "")
                    If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                        sMessageNoProcess = False
                    End If
                End If
                Call bdoTSA.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DELETE_OPTION_DELETE_BDO)
            End If
            Return Nothing
        End If

        ' A successfully linked TSA is locked with mode 16, unlike workers and behaviors, which
        ' use 18.
        Call m_oClient.LockObject(bdoTSA, CType(16, EPIPDCLIENTLib.EPLockMode), True)
        Return oTSA
    End Function

    ''' <summary>
    ''' Walks the TSA's implements-process relations and stops at the first usable one. The
    ''' relation's "internalbalancingdata" gives the product variant number, and the target's real
    ''' OID locates the process in that variant's graph. On a match it links TSA and process both
    ''' ways, stores the relation OID and returns True; otherwise it returns False.
    ''' </summary>
    Private Function lLoadImplementLinkTSAtoProcess(ByVal bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oTSA As CD_TSA) As Boolean
        Dim oIEPEnumBaseDataObject As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoRelTSAToProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sPTType As String
        Dim iPTType As enumConfiguration
        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant
        Dim iProductVariant As Integer
        Dim bReadDataOK As Boolean
        Dim sProcessRealOID As String

        iPTType = enumConfiguration.PT_PROC_IMPLEMENTS_PROC
        sPTType = oConfig.GetPTType(iPTType, "proc_implements_proc")
        oIEPEnumBaseDataObject = bdoTSA.GetChildren(sPTType)
        If Not (oIEPEnumBaseDataObject Is Nothing) Then
            bdoRelTSAToProcess = oIEPEnumBaseDataObject.GetSingleNext
            While Not (bdoRelTSAToProcess Is Nothing)
                bdoProcess = bdoRelTSAToProcess.GetAttribute("relationobject2")
                iPTType = enumConfiguration.PT_PROCESS
                bReadDataOK = False
                If (gIsTypeOk(bdoProcess, iPTType, bReadDataOK)) Then
                    'Get product variant of the implement relation. If the relation is not valid.
                    iProductVariant = bdoRelTSAToProcess.GetAttribute("internalbalancingdata")
                    sProcessRealOID = bdoProcess.GetAttribute("OID")
                    'Get product variant by the relation
                    oProductVariant = oCDAta.GetProductVariantByNumber(iProductVariant)
                    If IsSomething(oProductVariant) Then
                        'Get process in the given product variant
                        oProcess = oProductVariant.collProcessGraph.GetObjFromRealOID(sProcessRealOID)
                        If IsSomething(oProcess) Then
                            oTSA.oProcess = oProcess
                            oProcess.oTSA = oTSA
                            oTSA.sRelProcOIDReal = CStr(bdoRelTSAToProcess.GetAttribute("OID"))
                            oTSA.sRelProcOID = oTSA.sRelProcOIDReal
                            Return True
                        End If
                    End If
                End If
                bdoRelTSAToProcess = oIEPEnumBaseDataObject.GetSingleNext
            End While
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Gives a TSA its position in the workplace sequence. With no reverse runs-before relation, it
    ''' returns the process relation's lE5SequenceNumber. Otherwise it returns the predecessor's
    ''' number plus one, computing that number recursively and storing it on the predecessor.
    ''' Example: A has no predecessor and lE5SequenceNumber 3, so A gets 3. B follows A, so B gets
    ''' 4. C follows B, so C gets 5.
    ''' </summary>
    Private Function lGetTSASequenceNumber(ByRef oTSA As CD_TSA) As Integer
        Dim oIEPEnumBaseDataObject As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoTSARunsBeforeProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sPTType As String
        Dim iPTType As enumConfiguration
        Dim oPrevTSA As CD_TSA
        Dim sTSAOID As String

        ' Stored values above zero are reused, so each TSA is computed at most once per chain.
        If oTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA > 0 Then
            Return (oTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA)
        End If

        If m_collTempBDOs.ContainsKey(oTSA.sOID) Then
            bdoTSA = m_collTempBDOs.Item(oTSA.sOID)
        End If

        'Get process of TSA relations to a process
        iPTType = enumConfiguration.PT_TSA_RUNSBEFORE_TSA
        sPTType = oConfig.GetPTType(iPTType, "proc_runs_before_proc") & "_reverse"
        ' The "_reverse" children are the runs-before relations pointing at this TSA; only the
        ' first one is considered.
        oIEPEnumBaseDataObject = bdoTSA.GetChildren(sPTType)
        If Not (oIEPEnumBaseDataObject Is Nothing) Then
            bdoTSARunsBeforeProcess = oIEPEnumBaseDataObject.GetSingleNext
        Else
            bdoTSARunsBeforeProcess = Nothing
        End If

        If (bdoTSARunsBeforeProcess Is Nothing) Then
            ' With no predecessor, both predecessor-relation OIDs are set to empty strings.
            oTSA.sRelPredecessorOID = ""
            oTSA.sRelPredecessorOIDReal = ""
            Return (oTSA.oProcess.oWorkplaceRelation.lE5SequenceNumber)
        Else
            oTSA.sRelPredecessorOID = CStr(bdoTSARunsBeforeProcess.GetAttribute("OID"))
            oTSA.sRelPredecessorOIDReal = oTSA.sRelPredecessorOID

            'Get tsa as bdo
            bdoProcess = bdoTSARunsBeforeProcess.GetAttribute("relationobject1")
            sTSAOID = bdoProcess.GetAttribute("OID")
            ' The predecessor is only found if it belongs to the TSAs collected for the current
            ' workplace.
            If m_collTempTSAs.IsItem(sTSAOID) Then
                oPrevTSA = m_collTempTSAs.Item(sTSAOID)
            End If
            'Get tsa same as process
            If IsSomething(oPrevTSA) Then
                oPrevTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA = lGetTSASequenceNumber(oPrevTSA)
                ' If the predecessor itself yields -1, it is stored as -1 and this TSA gets 0.
                Return (oPrevTSA.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA + 1)
            Else
                gDebugStop("This case must not happen! Collection m_collTempTSAs is not initialized correctly!")
            End If
        End If
        ' Reached only when the predecessor is not among the collected TSAs.
        Return (-1)
    End Function

    ''' <summary>
    ''' For each uses-worker relation, the target worker is checked against oWorkplace.collWorkers,
    ''' which lCreateWorker filled. A known worker gets a CDR_WorkerTSA record with the relation OID
    ''' and both endpoint OIDs. Relations to an unknown worker are deleted from the store under the
    ''' usual save and filter condition.
    ''' </summary>
    Private Sub lLoadTSAWorkerRelations(ByVal bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oTSA As CD_TSA, ByVal oWorkplace As CD_Workplace)
        Dim oIEPEnumBaseDataObject As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoRelTSAUsesWorker As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoWorker As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sPTType As String
        Dim iPTType As enumConfiguration
        Dim oRelWorkerTSA As CDR_WorkerTSA
        Dim oWorker As CD_WorkingUnit
        Dim sWorkerOID As String

        'WorkerOID abrufen
        'Suchen, ob Worker im Workplace vorhanden ist

        iPTType = enumConfiguration.PT_TSA_USES_WORKER
        sPTType = oConfig.GetPTType(iPTType, "")
        oIEPEnumBaseDataObject = bdoTSA.GetChildren(sPTType)
        If Not (oIEPEnumBaseDataObject Is Nothing) Then
            bdoRelTSAUsesWorker = oIEPEnumBaseDataObject.GetSingleNext
            While Not (bdoRelTSAUsesWorker Is Nothing)
                bdoWorker = bdoRelTSAUsesWorker.GetAttribute("relationobject2")
                sWorkerOID = bdoWorker.GetAttribute("OID")
                If oWorkplace.collWorkers.IsItem(sWorkerOID) Then
                    oRelWorkerTSA = New CDR_WorkerTSA
                    oRelWorkerTSA.sOID = CStr(bdoRelTSAUsesWorker.GetAttribute("OID"))
                    oRelWorkerTSA.sOIDReal = oRelWorkerTSA.sOID
                    oRelWorkerTSA.sTSAOID = oTSA.sOID
                    oRelWorkerTSA.sWorkerOID = sWorkerOID
                    oTSA.collRelWorkerTSAOIDs.AddReference(oRelWorkerTSA)
                Else
                    If (oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True)) Then
                        bdoRelTSAUsesWorker.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DELETE_OPTION_DELETE_BDO)
                    End If
                End If
                bdoRelTSAUsesWorker = oIEPEnumBaseDataObject.GetSingleNext
            End While
        End If
    End Sub

    ''' <summary>
    ''' Renumbers the process-workplace relations of each list as 1, 2, 3, … in collection order,
    ''' e.g. three entries get 1, 2 and 3. For each stored TSA, any stored predecessor relation is
    ''' deleted and replaced by a temp OID, so saving writes a fresh relation matching the new
    ''' order.
    ''' </summary>
    Private Sub lLoadWorkplaceTSAAssignment_DeleteAllRelations(ByVal oWorkplace As CD_Workplace)
        Dim oRelPWList As CD_RelPWList
        Dim oRelProcTSA As CDR_ProcessWorkplace
        Dim bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oProcess As CD_Process
        Dim iSeq As Integer

        For Each oRelPWList In oWorkplace.colRelRWList
            iSeq = 1
            For Each oRelProcTSA In oRelPWList.colProcessWorkplace
                'reale oid in tempoid setzen, wenn relation zur TSA gesetzt, um neue TSA Relationen zu speichern
                oProcess = oRelProcTSA.oProcess

                ' Only TSAs with a real OID can have a stored predecessor relation, so TSAs with
                ' temp OIDs are skipped.
                If IsSomething(oProcess.oTSA) AndAlso Not (oCDataMan.IsTempID(oRelProcTSA.oProcess.oTSA.sOIDReal)) Then

                    If Not (oCDataMan.IsTempID(oRelProcTSA.oProcess.oTSA.sRelPredecessorOIDReal)) Then
                        bdoTSA = m_oClient.oQueryMachine.GetObjectById(oRelProcTSA.oProcess.oTSA.sRelPredecessorOIDReal)
                        ' Both conditions use the non-short-circuit And, so SaveIsPossible and the
                        ' filter check run even when the lookup returned Nothing.
                        If Not (bdoTSA Is Nothing) And oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                            bdoTSA.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DELETE_OPTION_DELETE_BDO)
                            oRelProcTSA.oProcess.oTSA.sRelPredecessorOIDReal = oCDataMan.GetTempOID
                        End If
                    End If
                End If

                ' The number is set for every relation, with or without a TSA, so the counter
                ' matches the relation's position in the list.
                oRelProcTSA.lE5SequenceNumberTSA = iSeq

                iSeq = iSeq + 1
            Next
        Next
    End Sub

#Region "Kopie aus E5_TSALoad_FALSim.vb"
    ''' <summary>
    ''' Visits every process of every product variant that has a stored TSA. It fetches that TSA's
    ''' store object and loads its part relations (step 10), then its precedence relations (step
    ''' 20). Any runtime error jumps to ErrorHandler, which reports the process and step and returns
    ''' False. Step 1 means the failure came before the first TSA was handled.
    ''' </summary>
    Private Function LoadTSARelations() As Boolean
        On Error GoTo ErrorHandler

        Dim iStep As Integer = 1
        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant
        Dim bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sText As String


        For Each oProductVariant In oCDAta.colProductVariant
            For Each oProcess In oProductVariant.collProcessGraph

                If IsSomething(oProcess.oTSA) AndAlso Not (oCDataMan.IsTempID(oProcess.oTSA.sOIDReal)) Then
                    'Get bdo of process
                    bdoTSA = m_oClient.oQueryMachine.GetObjectById(oProcess.oTSA.sOIDReal)

                    iStep = 10
                    Call lLoadTSAPartRelations(bdoTSA, oProcess.oTSA)
                    iStep = 20
                    Call lLoadTSAProcessPrecedenceRelations(bdoTSA, oProcess.oTSA)
                End If

            Next
        Next
        ' This return keeps the normal path from falling into the handler below.
        Return (True)

ErrorHandler:
        If Err.Number Then
            If IsSomething(oProcess) Then
                ' The message is built only if a process was current when the error happened.
                sText = gFPrint(TT("An error has occurred when loading the TSA relations for process %1 in step %2!"), oProcess.sName, iStep)
            End If
            Call gReportError("CE5_TSALoad_FAL::LoadTSARelations", 368, sText, False, 16, "")
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' For each first-processes relation whose target passes the part type check, the part OID is
    ''' looked up in the process's material relations. A match stores the relation OID in
    ''' sRelTSAPartOID. A relation to a part the process no longer uses is deleted under the save
    ''' and filter condition.
    ''' </summary>
    Private Sub lLoadTSAPartRelations(ByVal bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oTSA As CD_TSA)
        Dim oIEPEnumBaseDataObject As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoRelTSAFirsyProcessesProduct As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProduct As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sPTType As String
        Dim iPTType As enumConfiguration
        Dim sPartOID As String
        Dim oMateralRelation As CD_MaterialRelation

        'Collect all part relations of the TSA
        iPTType = enumConfiguration.PT_TSA_FIRSTPROCESSES_PROD
        sPTType = oConfig.GetPTType(iPTType, "proc_firstprocesses_prod")
        oIEPEnumBaseDataObject = bdoTSA.GetChildren(sPTType)
        If Not (oIEPEnumBaseDataObject Is Nothing) Then
            bdoRelTSAFirsyProcessesProduct = oIEPEnumBaseDataObject.GetSingleNext
            While Not (bdoRelTSAFirsyProcessesProduct Is Nothing)

                bdoProduct = bdoRelTSAFirsyProcessesProduct.GetAttribute("relationobject2")

                ' AndAlso keeps gIsTypeOk from running on a missing target; the literal False is
                ' passed because the by-reference result is not needed.
                If Not (bdoProduct Is Nothing) AndAlso gIsTypeOk(bdoProduct, enumConfiguration.PT_PART, False) Then

                    sPartOID = bdoProduct.GetAttribute("OID")
                    oMateralRelation = oTSA.oProcess.oContainerBunch.collMaterialRelation.GetItemByMaterialID(sPartOID)
                    'Check if the relation to the part is still existing
                    If IsSomething(oMateralRelation) Then
                        oMateralRelation.sRelTSAPartOID = CStr(bdoRelTSAFirsyProcessesProduct.GetAttribute("OID"))
                    Else
                        If (oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True)) Then
                            bdoRelTSAFirsyProcessesProduct.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DELETE_OPTION_DELETE_BDO)
                        End If
                    End If

                End If
                bdoRelTSAFirsyProcessesProduct = oIEPEnumBaseDataObject.GetSingleNext
            End While
        End If
    End Sub

    'Alle RELATIONEN durchlaufen, die von TSAs ausgehend eine RELATION zu Prozessen beschreiben(Hierarchie der Prozesse zur TSA 0)
    Private Sub lLoadTSAProcessPrecedenceRelations(ByVal bdoTSA As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oTSA As CD_TSA)

        Dim oIEPEnumBaseDataObject As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoTSAMustPrecedeTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sProcessRealOID As String
        Dim oRelProcessTSA As CDR_Process
        Dim iPTType As enumConfiguration
        Dim sPTType As String
        Dim sRelationOidForTSA As String

        'Aus TSA
        'Lade alle Relationen von TSA zu Prozess
        'Prozess in Ausgangsprodukt suchen
        '    => Entweder Prozess in Prozesskette gefunden, dann HierarchieRelation gefunden
        '    => Prozess wurde gelöscht, dann ist Relation nicht zu finden


        'Collect all TSA precedence relations with a process
        iPTType = enumConfiguration.PT_TSA_MUSTPRECEDE_TSA
        sPTType = oConfig.GetPTType(iPTType, "")
        oIEPEnumBaseDataObject = bdoTSA.GetChildren(sPTType)
        If Not (oIEPEnumBaseDataObject Is Nothing) Then
            bdoTSAMustPrecedeTSA = oIEPEnumBaseDataObject.GetSingleNext

            While Not (bdoTSAMustPrecedeTSA Is Nothing)
                'Die Relation zwischen Prozess und TSA suchen: TSA Relation = Prozess-Relation0
                bdoProcess = bdoTSAMustPrecedeTSA.GetAttribute("relationobject2")
                sProcessRealOID = bdoProcess.GetAttribute("OID")
                ' The lookup goes through the TSA's own process, so it depends on oTSA.oProcess
                ' having been set in lLoadImplementLinkTSAtoProcess.
                oRelProcessTSA = oTSA.oProcess.GetProcessRelationToTSA(sProcessRealOID, enumRelation.REL_Normalrelation)

                ' The OID is read before the existence check because only the matching branch uses
                ' it.
                sRelationOidForTSA = CStr(bdoTSAMustPrecedeTSA.GetAttribute("OID"))
                'Check if the object that relates to the TSA still exists
                If IsSomething(oRelProcessTSA) Then
                    oRelProcessTSA.sOIDRealForTSA = sRelationOidForTSA
                Else
                    'Delete relation - That is not mandatory, but gives a better performance when loading the tsa as it has not to jump over the relations
                    If (oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True)) Then
                        bdoTSAMustPrecedeTSA.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DELETE_OPTION_DELETE_BDO)
                    End If

                End If


                bdoTSAMustPrecedeTSA = oIEPEnumBaseDataObject.GetSingleNext
            End While
        End If


    End Sub
#End Region


End Class
