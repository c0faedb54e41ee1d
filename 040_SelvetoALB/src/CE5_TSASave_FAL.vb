' Writes the TSA side of a line balancing to the server's object model: behavior processes and
' workers under each workplace, one TSA object per process, and the relations between TSAs,
' processes, workers and parts. The public overrides route into private helpers, and all server
' access goes through m_oClient's query machine, CE5_Save.AddChild and the client's locking calls.
' A temp OID on a data object marks something not yet on the server; creation steps replace it
' with the real OID, and the backup data from oCDataMan is compared with the current data to find
' what to delete or relink. The relation steps in SaveTSARelations create links only between
' objects that already carry real OIDs, so they depend on the resources and TSAs having been saved
' first. The TSA and relation steps push their name on oCCallStack on entry and pop it on their
' normal way out.
Imports System.Runtime.InteropServices.Marshal                              ' DLL System 
Imports System.Windows.Forms.MessageBox
Imports System.Runtime.InteropServices
Imports ERGOPLANDOIMPLLib

''' <summary>
''' Its overrides of C_TSASave forward to the private helpers below; Save itself writes nothing.
''' </summary>
Friend Class CE5_TSASave_FAL
  Inherits C_TSASave
  '
  Private m_oClient As CE5_Client
  Private m_oSave As CE5_Save
  '
#Region "General Functions"
  Public Sub New(ByVal oClient As CE5_Client, ByVal oSave As CE5_Save)
    m_oClient = oClient
    m_oSave = oSave
  End Sub
  ''' <summary>
  ''' Reports success without writing anything; the actual writes come through the resource, TSA and
  ''' relation overrides.
  ''' </summary>
  Public Overrides Function Save() As Boolean
    Return True
  End Function
  Public Overrides Function IsCorrectType() As Boolean
    ' True only when the PMS feature is off and the TSA option asks for saving TSAs; Not binds to
    ' IsPMS alone, and both operands of And are evaluated.
    If Not oFeature.IsPMS And oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs Then Return True
    Return False
  End Function
  ''' <summary>
  ''' Behaviors are handled before workers for each workplace; the behavior's real OID set there is
  ''' what TSAs are later linked under in lSaveTSA_CreateAndUpdateTSA.
  ''' </summary>
  Public Overrides Sub SaveTSARelatedResourceObjects(ByVal bdoWorkplace As DOProjectRoot, ByVal oWorkplace As CD_Workplace)
    lSaveStationWorkplaces_Behavior(bdoWorkplace, oWorkplace)
    lSaveStationWorkplaces_Workers(bdoWorkplace, oWorkplace)
  End Sub
  ''' <summary>
  ''' Returns False when creating or updating the TSA did not complete or raised an error.
  ''' </summary>
  Public Overrides Function SaveTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    Return lSaveTSA(oTSA, oOldTSA)
  End Function
  Public Overrides Sub DeleteTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA)
    Call lSaveTSA_DeleteTSA(oTSA, oOldTSA)
  End Sub
  Public Overrides Function SaveTSARelations() As Boolean
    Return lSaveTSARelations()
  End Function
#End Region
#Region "Workplace Specific Functions"
  ''' <summary>
  ''' Creates the behavior process of a workplace when its OID is still temporary or the client is
  ''' in Save As mode, otherwise loads it only when its data changed, and then maintains the
  ''' relation to the previous workplace's behavior. A new behavior is created as a child of the
  ''' project and then attached to the workplace through a resource_owns_behavior relation, and its
  ''' real OID is written back so later saves find it.
  ''' </summary>
  Private Sub lSaveStationWorkplaces_Behavior(ByRef bdoWorkplace As DOProjectRoot, ByRef oWorkplace As CD_Workplace)
    Dim bWorkplaceOrBehaviorCreated As Boolean
    Dim bdoBehavior As DOProjectRoot
    Try
      ' In Save As mode every behavior is created again even when it already has a real OID.
      If oCDataMan.IsTempID(oWorkplace.oBehavior.sOIDReal) Or m_oClient.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
        Try
          bdoBehavior = m_oClient.oBDO_Project.NewChild("", m_oClient.PTforBehaviorProcess)
        Catch COMexception As System.Runtime.InteropServices.COMException
          ' This COM error code from NewChild is reported as a configuration problem whose advice
          ' names the plantype hierarchy; any other COM error propagates unchanged.
          If COMexception.ErrorCode = &H80070057 Then
            Dim sError As String = TT("A behavior process could not be created.")
            Dim sAdvice As String = TT("The behavior plantype must be defined as a child of the workplace plantype!")
            Throw New ConfigurationProblemException(sError, sAdvice, COMexception)
          Else
            Throw
          End If
        End Try
        bdoBehavior = CE5_Save.AddChild(bdoWorkplace, bdoBehavior, "resource_owns_behavior")
        oWorkplace.oBehavior.sOIDReal = bdoBehavior.GetAttribute("OID")
        m_oClient.LockObject_New(bdoBehavior, EPIPDCLIENTLib.EPLockMode.ceWriteLock, False)
        bWorkplaceOrBehaviorCreated = True
      ElseIf oWorkplace.oBehavior.DataHasChanged Then
        bdoBehavior = m_oClient.oQueryMachine.GetObjectById(oWorkplace.oBehavior.sOIDReal)
        bWorkplaceOrBehaviorCreated = True
      Else
        bWorkplaceOrBehaviorCreated = False
      End If
      ' lSaveBehaviorData writes nothing, so this call has no effect on the server; the flag only
      ' records that bdoBehavior was created or loaded.
      If bWorkplaceOrBehaviorCreated Then lSaveBehaviorData(bdoBehavior, oWorkplace.oBehavior)
      ' Runs even when the behavior was unchanged; in that case bdoBehavior is Nothing and the
      ' callee loads it by OID only when it has to add a relation.
      Call lSaveBehaviorPredecessorRelation(bdoBehavior, oWorkplace.oBehavior)
    Catch e As System.Exception
      ' Err.Number is filled from the caught exception; one specific number becomes a
      ' configuration problem, and everything else is rethrown with its stack intact.
      If Err.Number = &HFFFFA462 Then
        Dim msg As String = TT("Behavior processes cannot be created.")
        Throw New ConfigurationProblemException(msg, "", e)
      Else
        Throw
      End If
    End Try
  End Sub
  Private Sub lSaveBehaviorData(ByRef bdoBehavior As DOProjectRoot, ByRef oBehavior As CD_Behavior)
    ' nothing to save
  End Sub
  ''' <summary>
  ''' Maintains the relation from the previous workplace's behavior to this one. Without an old
  ''' behavior from the backup, or while the relation OID is still temporary, it creates the
  ''' relation when a predecessor exists; otherwise it compares the predecessor workplace now with
  ''' the one in the backup and relinks or deletes accordingly.
  ''' </summary>
  Private Sub lSaveBehaviorPredecessorRelation(ByVal bdoBehavior As DOProjectRoot, ByRef oBehavior As CD_Behavior)
    Dim bdoPreviousBehavior As DOProjectRoot
    Dim bdoRelPrevBehavior As DOProjectRoot
    Dim oPTypeBehaviorPredecessorRelation As String
    Dim oOldBehavior As CD_Behavior
    Dim oCDPredWorkplace As CD_Workplace
    Dim OldPrevCDPredWorkplace, InitialPrevCDPredWorkplace As CD_Workplace
    ' in backup database nachschauen, ob alte relation nötig
    oPTypeBehaviorPredecessorRelation = oConfig.GetPTType(enumConfiguration.PT_RELATION_BEHAVIOR_TO_BEHAVIOR)
    ' A new balancing is not compared with the backup, so oOldBehavior stays Nothing and the
    ' creation branch below is taken.
    If Not oCDAta.IsNewBalancing Then
      If IsSomething(oCDataMan.GetDataBackup()) Then InitialPrevCDPredWorkplace = oCDataMan.GetDataBackup().oLine.GetWorkplaceFromOID(oBehavior.oWorkplace.sOID)
      If IsSomething(InitialPrevCDPredWorkplace) Then oOldBehavior = InitialPrevCDPredWorkplace.oBehavior
    End If
    If oOldBehavior Is Nothing Or oCDataMan.IsTempID(oBehavior.sRelationPrevBehaviorOID) Then
      ' When there is no regular previous workplace the drift predecessor is used; the same rule
      ' is applied to the backup workplace below so both sides are compared alike.
      If oBehavior.oWorkplace.GetPreviousWorkplace Is Nothing Then
        oCDPredWorkplace = oBehavior.oWorkplace.GetPreviousWorkplaceforDrift()
      Else
        oCDPredWorkplace = oBehavior.oWorkplace.GetPreviousWorkplace()
      End If
      If IsSomething(oCDPredWorkplace) Then
        If bdoBehavior Is Nothing Then bdoBehavior = m_oClient.oQueryMachine.GetObjectById(oBehavior.sOIDReal)
        bdoPreviousBehavior = m_oClient.oQueryMachine.GetObjectById(oCDPredWorkplace.oBehavior.sOIDReal)
        ' The predecessor's behavior is the parent and this behavior the child of the new
        ' relation; its OID is kept so a later change can delete it.
        bdoRelPrevBehavior = CE5_Save.AddChild(bdoPreviousBehavior, bdoBehavior, oPTypeBehaviorPredecessorRelation)
        oBehavior.sRelationPrevBehaviorOID = bdoRelPrevBehavior.GetAttribute("OID")
      End If
    Else
      If oBehavior.oWorkplace.GetPreviousWorkplace Is Nothing Then
        oCDPredWorkplace = oBehavior.oWorkplace.GetPreviousWorkplaceforDrift()
      Else
        oCDPredWorkplace = oBehavior.oWorkplace.GetPreviousWorkplace()
      End If
      If oOldBehavior.oWorkplace.GetPreviousWorkplace Is Nothing Then
        OldPrevCDPredWorkplace = oOldBehavior.oWorkplace.GetPreviousWorkplaceforDrift()
      Else
        OldPrevCDPredWorkplace = oOldBehavior.oWorkplace.GetPreviousWorkplace()
      End If
      If IsSomething(oCDPredWorkplace) Then
        If IsSomething(OldPrevCDPredWorkplace) Then
          ' Example: the predecessor was workplace W1 in the backup and is W2 now, so the relation
          ' stored on the old behavior is deleted and a new one from W2's behavior is created;
          ' with the same OID on both sides nothing is written.
          If oCDPredWorkplace.sOID <> OldPrevCDPredWorkplace.sOID Then
            bdoRelPrevBehavior = m_oClient.oQueryMachine.GetObjectById(oOldBehavior.sRelationPrevBehaviorOID)
            If Not bdoRelPrevBehavior Is Nothing Then
              bdoRelPrevBehavior.Delete(EPDeleteOptions.ceDBDeleteNone)
            End If
            If bdoBehavior Is Nothing Then bdoBehavior = m_oClient.oQueryMachine.GetObjectById(oBehavior.sOIDReal)
            bdoPreviousBehavior = m_oClient.oQueryMachine.GetObjectById(oCDPredWorkplace.oBehavior.sOIDReal)
            bdoRelPrevBehavior = CE5_Save.AddChild(bdoPreviousBehavior, bdoBehavior, oPTypeBehaviorPredecessorRelation)
            oBehavior.sRelationPrevBehaviorOID = bdoRelPrevBehavior.GetAttribute("OID")
          End If
        End If
      Else
        ' The predecessor is gone: the relation is deleted only if this behavior's relation OID
        ' is real.
        If IsSomething(OldPrevCDPredWorkplace) AndAlso Not (oCDataMan.IsTempID(oBehavior.sRelationPrevBehaviorOID)) Then
          bdoRelPrevBehavior = m_oClient.oQueryMachine.GetObjectById(oBehavior.sRelationPrevBehaviorOID)
          If Not bdoRelPrevBehavior Is Nothing Then
            bdoRelPrevBehavior.Delete(EPDeleteOptions.ceDBDeleteNone)
          End If
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Creates each worker of the workplace that is new or when the client is in Save As mode, loads
  ''' changed workers, then deletes on the server every worker the backup still lists for this
  ''' workplace but the current data no longer holds. The deletion part is skipped for a new
  ''' balancing, which has no backup to compare with.
  ''' </summary>
  Private Sub lSaveStationWorkplaces_Workers(ByRef bdoWorkplace As DOProjectRoot, ByRef oWorkplace As CD_Workplace)
    Dim bWorkerCreated As Boolean
    Dim bdoWorker As DOProjectRoot
    Try
      For Each oWorker As CD_WorkingUnit In oWorkplace.collWorkers
        If oCDataMan.IsTempID(oWorker.sOIDReal) Or m_oClient.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
          Try
            ' NewChild returns the connecting node, not the worker itself; the worker is found by
            ' following relationobject2 below.
            bdoWorker = bdoWorkplace.NewChild("nodes", m_oClient.PTforWorker)
            If bdoWorker Is Nothing Then
              Dim sError As String = TT("A worker could not be created!")
              Throw New ConfigurationProblemException(sError)
            End If
          Catch COMexception As System.Runtime.InteropServices.COMException
            If COMexception.ErrorCode = &H80070057 Then
              Dim sError As String = TT("A behavior process could not be created.")
              Dim sAdvice As String = TT("The behavior plantype must be defined as a child of the workplace plantype!")
              Throw New ConfigurationProblemException(sError, sAdvice, COMexception)
            Else
              Throw
            End If
          End Try
          bdoWorker = bdoWorker.GetAttribute("relationobject2")
          Dim bdoInnerWorker As DOProjectRoot = bdoWorker.GetAttribute("ergoplantype")
          Dim sTName As String = bdoWorker.GetTableName
          Dim i As Integer
          Const maxiterationsAllowed As Integer = 10
          For i = 1 To maxiterationsAllowed
            ' Follows relationobject2 until the object's table is the worker plantype table or its
            ' ergoplantype carries the configured worker value, and never stops on a
            ' relationship_nodes table, since And binds tighter than Or. Example: if the first
            ' object reached is a relationship_nodes row and the next is the worker, the loop hops
            ' once and exits at i = 2. If none of the first ten objects reached qualifies, a
            ' configuration problem is raised.
            If sTName <> oConfig.GetPTTypeEx(enumConfiguration.PT_WORKER) And bdoInnerWorker.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_WORKER)) <> oConfig.GetPTValueEx(enumConfiguration.PT_WORKER) Or sTName = "relationship_nodes" Then
              bdoWorker = bdoWorker.GetAttribute("relationobject2")
              sTName = bdoWorker.GetTableName
              bdoInnerWorker = bdoWorker.GetAttribute("ergoplantype")
            Else
              Exit For
            End If
            If i > (maxiterationsAllowed - 1) Then
              Dim msg As String = TT("The created worker is of a wrong plantype!")
              Throw New ConfigurationProblemException(msg)
            End If
          Next
          oWorker.SetData("", bdoWorker.GetAttribute("OID"))
          Call m_oClient.LockObject_New(bdoWorker, EPIPDCLIENTLib.EPLockMode.ceWriteLock, False)
          bWorkerCreated = True
        ElseIf oWorker.DataHasChanged Then
          bdoWorker = m_oClient.oQueryMachine.GetObjectById(oWorker.sOIDReal)
          bWorkerCreated = True
        Else
          bWorkerCreated = False
        End If
        If bWorkerCreated Then Call lSaveWorkerData(bdoWorker, oWorker)
      Next oWorker
      If Not oCDAta.IsNewBalancing Then
        Dim InitialPrevCDPredWorkplace As CD_Workplace
        Dim bdoOldWorker As DOProjectRoot
        ' The backup workplace is found by the current workplace's sOID; only workers with real
        ' OIDs there that are missing from the current collection are deleted, so never-saved
        ' workers cause no server call.
        If IsSomething(oCDataMan.GetDataBackup()) Then InitialPrevCDPredWorkplace = oCDataMan.GetDataBackup().oLine.GetWorkplaceFromOID(oWorkplace.sOID)
        If IsSomething(InitialPrevCDPredWorkplace) Then
          For Each oOldWorker As CD_WorkingUnit In InitialPrevCDPredWorkplace.collWorkers
            If Not oCDataMan.IsTempID(oOldWorker.sOIDReal) Then
              If Not oWorkplace.collWorkers.IsItem(oOldWorker.sOID) Then
                bdoOldWorker = m_oClient.oQueryMachine.GetObjectById(oOldWorker.sOIDReal)
                bdoOldWorker.Delete(EPDeleteOptions.ceDBDeleteNone)
              End If
            End If
          Next
        End If
      End If
    Catch e As System.Exception
      If Err.Number = &HFFFFA462 Then
        Dim msg As String = TT("Behavior processes cannot be created.")
        Throw New ConfigurationProblemException(msg, "", e)
      Else
        Throw
      End If
    End Try
  End Sub
  Private Sub lSaveWorkerData(ByVal bdoWorker As DOProjectRoot, ByVal oWorker As CD_WorkingUnit)
    ' currently no data
  End Sub
#End Region
#Region "TSA Save Functions"
  ''' <summary>
  ''' Returns True at once when TSAs are not saved at all. Errors raised inside the
  ''' create-and-update step, including its Err.Raise calls, land at ErrorLabel and are reported
  ''' with step 1; a False from that step without an error goes to ExitLabel.
  ''' </summary>
  Private Function lSaveTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then Return True
    oCCallStack.Add("CE5_Save::lSaveTSA")
    On Error GoTo ErrorLabel
    Dim iStep As Integer = 1
    If Not lSaveTSA_CreateAndUpdateTSA(oTSA, oOldTSA) Then GoTo ExitLabel
    oCCallStack.RemoveLast()
    Return True
' Reached only through On Error, because the normal path has already returned.
ErrorLabel:
    If Err.Number <> 0 Then
      Call gReportError(gFPrint("CE5_Save::lSaveTSA %1", iStep), Err.Number, Err.Description)
      Return False
    Else
      oCCallStack.RemoveLast()
      Return True
    End If
ExitLabel:
    oCCallStack.RemoveLast()
    Return False
  End Function
  ''' <summary>
  ''' Handles three cases by the TSA's current workplace: a new TSA (temp OID or Save As) is created
  ''' under the workplace's behavior; an existing one is relinked when its workplace changed and
  ''' rewritten when its data changed; a TSA without workplace is deleted on the server and all its
  ''' OIDs go back to temp. Returns False after a message box for a failed creation or when writing
  ''' the attributes failed.
  ''' </summary>
  Private Function lSaveTSA_CreateAndUpdateTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_CreateNewTSA")
    Dim bdoWorkplace As DOProjectRoot
    Dim bdoBehavior As DOProjectRoot
    Dim bdoNewTSA As DOProjectRoot
    Dim bdoRelTSAType As DOProjectRoot
    Dim sRelTSATName As String
    Dim bdoRelTSA As DOProjectRoot
    Dim bCreateTSA As Boolean
    Dim bNewWorkplaceAssignment As Boolean
    Dim oNewCDWorkplace As CD_Workplace
    oNewCDWorkplace = oTSA.oProcess.oWorkplace
    If IsSomething(oNewCDWorkplace) Then
      ' TSAs hang under the workplace's behavior process, so the object loaded here by the
      ' behavior's OID is the parent for NewChild and AddChild.
      bdoWorkplace = m_oClient.oQueryMachine.GetObjectById(oNewCDWorkplace.oBehavior.sOIDReal)
      If Not bdoWorkplace Is Nothing Then
        If oCDataMan.IsTempID(oTSA.sOIDReal) Or oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
          ' bdoBehavior holds the connecting node returned by NewChild; its OID is stored as
          ' sRelBehaviorOIDReal, and the TSA itself is reached through relationobject2.
          bdoBehavior = bdoWorkplace.NewChild("nodes", m_oClient.PTforTSA)
          If bdoBehavior Is Nothing Then
            MsgBox(TT("A TSA could not be created! Please check your PTS."))
            GoTo ExitLabel
          End If
          oTSA.sRelBehaviorOIDReal = bdoBehavior.GetAttribute("OID")
          bdoNewTSA = bdoBehavior.GetAttribute("relationobject2")
          bdoRelTSAType = bdoNewTSA.GetAttribute("ergoplantype")
          sRelTSATName = bdoNewTSA.GetTableName
          Dim i As Integer
          Const maxiterationsAllowed As Integer = 10
          For i = 1 To maxiterationsAllowed
            ' Same walk as for workers, using the TSA plantype; here a mismatch after ten objects
            ' shows a message and returns False instead of throwing.
            If sRelTSATName <> oConfig.GetPTType(enumConfiguration.PT_TSA) And bdoRelTSAType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_TSA)) <> oConfig.GetPTValue(enumConfiguration.PT_TSA) Or sRelTSATName = "relationship_nodes" Then
              bdoNewTSA = bdoNewTSA.GetAttribute("relationobject2")
              sRelTSATName = bdoNewTSA.GetTableName
              bdoRelTSAType = bdoNewTSA.GetAttribute("ergoplantype")
            Else
              Exit For
            End If
            If i > (maxiterationsAllowed - 1) Then
              MsgBox(TT("The created behavior process is of a wrong plantype! Please check your PTS"))
              GoTo ExitLabel
            End If
          Next
          oTSA.sOIDReal = bdoNewTSA.GetAttribute("OID")
          ' Fresh temp IDs for the predecessor and process-implements relations make
          ' SaveTSARelations create both later, since the implement link and the running-before
          ' relation are each created only while their OID is temporary.
          oTSA.sRelPredecessorOIDReal = oCDataMan.GetTempOID()
          oTSA.sRelProcOIDReal = oCDataMan.GetTempOID()
          Call m_oClient.LockObject(bdoNewTSA, EPIPDCLIENTLib.EPLockMode.ceUpdateLock, True)
          bCreateTSA = True
        Else
          bdoNewTSA = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
          ' check if the workplace assignment of the tsa has changed -> change it
          Dim oOldCDWorkplace As CD_Workplace = oTSA.GetWorkplace()
          ' The current process workplace is compared with the old TSA's workplace; when it
          ' changed and the old connecting node is on the server, that node is deleted and the
          ' predecessor relation OID is reset to temp so that relation is built again.
          bNewWorkplaceAssignment = lHasTSAWorkplaceAssignmentChanged(oTSA, oOldTSA)
          If IsSomething(oOldCDWorkplace) And bNewWorkplaceAssignment _
                  And Not oCDataMan.IsTempID(oOldTSA.sRelBehaviorOIDReal) Then
            bdoBehavior = m_oClient.oQueryMachine.GetObjectById(oOldTSA.sRelBehaviorOIDReal)
            If IsSomethingBDO(bdoBehavior) Then
              bdoBehavior.Delete(EPDeleteOptions.ceDBDeleteNone)
              oTSA.sRelPredecessorOIDReal = oCDataMan.GetTempOID()
            End If
          End If
          If IsSomething(oNewCDWorkplace) And bNewWorkplaceAssignment Then
            bdoWorkplace = m_oClient.oQueryMachine.GetObjectById(oNewCDWorkplace.oBehavior.sOIDReal)
            If IsSomethingBDO(bdoWorkplace) Then
              ' Reattaches the existing TSA under the new workplace's behavior and records the new
              ' connecting node's OID.
              bdoBehavior = CE5_Save.AddChild(bdoWorkplace, bdoNewTSA, "nodes")
              If bdoBehavior Is Nothing Then
                ' The empty first format argument fills {0}, so {1} receives the TSA name and {2}
                ' the station and work-area name.
                Err.Raise(999, "CE5ClientSave::lSaveTSA_CreateAndUpdateTSA", String.Format(TT("TSA '{1}' could not be linked under workplace '{2}'"), "", oTSA.sName, oNewCDWorkplace.oStation.sName & " - " & oNewCDWorkplace.oWorkArea.GetName(False)))
              End If
              oTSA.sRelBehaviorOIDReal = bdoBehavior.GetAttribute("OID")
              bCreateTSA = True
            Else
              Err.Raise(999, "CE5ClientSave::lSaveTSA_CreateAndUpdateTSA", TT("Behavior not found."))
            End If
          End If
          ' Attributes are rewritten when the TSA changed against the old one or no longer matches
          ' its process; the process attributes are copied onto the TSA first. This result
          ' replaces any value set by the relinking above.
          If oTSA.DataHasChanged(oOldTSA) Or Not oTSA.IsDataEqualTo(oTSA.oProcess) Then
            oTSA.oProcess.CopyAttributesTo(oTSA, True)
            bCreateTSA = True
          Else
            bCreateTSA = False
          End If
        End If
        If bCreateTSA Then
          If Not lSaveProcessDataAttributes(bdoNewTSA, oTSA, enumProcessType.PT_TSA_TYPE) Then GoTo ExitLabel
          ' The connecting node is loaded by its stored OID when this call did not create or
          ' relink it, since the label below is set on it.
          If bdoBehavior Is Nothing Then bdoBehavior = m_oClient.oQueryMachine.GetObjectById(oTSA.sRelBehaviorOIDReal)

          Dim sVariable As String = "alblabels"
          ' The session value albcreatelabels under alblabels decides labeling: only the string 1
          ' creates a label from the product variant's identifier and writes its name into the
          ' connecting node's labels attribute.
          Dim sValue As String = oCDataMan.oCE5_Client.oSDMSession.GetDataVB(sVariable, "albcreatelabels", EPIPDCLIENTLib.SESSIONDATATYPE.ceSTRING)

          If IsSomething(sValue) Then
            If sValue = "1" Then
              Dim oLabel As CD_Label = CD_Label.CreateLabel(oTSA.oProcess.oProductVariant.sIdentifier)
              If IsSomething(bdoBehavior) Then
                bdoBehavior.SetAttribute("labels", oLabel.Name)
              End If
            End If
          End If

        End If
      Else
        ' Errors raised here are caught and reported by lSaveTSA.
        Err.Raise(999, TT("Error when saving the TSAs"), TT("Workplace not found."))
      End If
    Else
      ' The process no longer has a workplace: a TSA that was saved under a workplace before is
      ' deleted with its relationships, and every OID of the TSA is reset to temp so a later
      ' assignment creates it anew. The predecessor relation OIDs of the old successor and of the
      ' old TSA are reset to temp as well.
      If IsSomething(oOldTSA) AndAlso IsSomething(oOldTSA.oProcess.oWorkplace) Then
        If Not oCDataMan.IsTempID(oOldTSA.sOIDReal) Then
          bdoNewTSA = m_oClient.oQueryMachine.GetObjectById(oOldTSA.sOIDReal)
          bdoNewTSA.Delete(EPDeleteOptions.ceDBDeleteRelationships)
          oTSA.sOIDReal = oCDataMan.GetTempOID()
          oTSA.sRelBehaviorOIDReal = oCDataMan.GetTempOID()
          oTSA.sRelPredecessorOIDReal = oCDataMan.GetTempOID()
          oTSA.sRelProcOIDReal = oCDataMan.GetTempOID()
          Dim oSuccessorTSAOld As CD_TSA = oOldTSA.GetSuccessorTSA()
          If IsSomething(oSuccessorTSAOld) Then oSuccessorTSAOld.sRelPredecessorOIDReal = oCDataMan.GetTempOID()
          oOldTSA.sRelPredecessorOIDReal = oCDataMan.GetTempOID()
        End If
      End If
    End If
    oCCallStack.RemoveLast()
    Return True
ExitLabel:
    oCCallStack.RemoveLast()
    Return False
  End Function
  ''' <summary>
  ''' True when there is no old TSA, when exactly one side has a workplace, or when both have
  ''' workplaces with different sOIDs. Example: old at W1 and new at W1 gives False; old at W1 and
  ''' new without workplace gives True; neither with a workplace gives False.
  ''' </summary>
  Private Function lHasTSAWorkplaceAssignmentChanged(ByVal oTSA As CD_TSA, ByVal oOldTSA As CD_TSA) As Boolean
    If oOldTSA Is Nothing Then
      Return True
    End If
    Dim oNewCDWorkplace As CD_Workplace = oTSA.oProcess.oWorkplace
    Dim oOldCDWorkplace As CD_Workplace = oOldTSA.GetWorkplace()
    Dim bNewValue, bOldValue As Boolean
    bNewValue = IsSomething(oNewCDWorkplace)
    bOldValue = IsSomething(oOldCDWorkplace)
    If bNewValue <> bOldValue Then
      Return True
    ElseIf bNewValue And bOldValue Then
      If oNewCDWorkplace.sOID <> oOldCDWorkplace.sOID Then
        Return True
      End If
    End If
    Return False
  End Function
  ''' <summary>
  ''' Writes the descriptive attributes of a process or a TSA in one batch: attribute names are
  ''' looked up per plantype in the configuration, values are collected in a CE5_AttributeColl, and
  ''' gSetAttributes writes them to the given object. Returns False when gSetAttributes fails or an
  ''' error is raised; errors are reported with the last step number and the process's number and
  ''' name.
  ''' </summary>
  Friend Function lSaveProcessDataAttributes(ByRef bdoProcessOrTSA As DOProjectRoot, ByVal oProcessData As CD_ProcessData _
                                               , ByVal eProcessType As enumProcessType) As Boolean
    Dim sTitle As String = ""
    Dim sNumberExt As String = ""
    Dim sValidTime As String = ""
    Dim sTime As String = ""
    Dim sCalcTime As String = ""
    Dim sCodeweight As String = ""
    Dim sWertsch As String = ""
    Dim sAuto As String = ""
    Dim sMaPosX As String = ""
    Dim sStatFrom As String = ""
    Dim sStatTo As String = ""
    Dim sRule As String = ""
    Dim sProductionTreeNodeType As String = ""
    Dim sWorkheight As String = ""
    Dim sMaxCar As String = ""
    Dim sProductionline As String = ""
    Dim sModificationDate As String = "modificationdate"
    Static bLabelsOffRead As Boolean = False
    Static bCreateLabelsRead As Boolean = False
    On Error GoTo ErrorLabel
    Dim bNewCarDefFieldsAdded As Boolean = (oFeature.IsFeatureSet(enumFeature.F_MAXCAR) And oCDAta.oCSettings.lVialeVersion < 210)
    Dim bReturn As Boolean = True
    Dim ePTypeNumber As enumConfiguration
    ' Only PT_PROCESS_TYPE uses the process plantype; every other type is handled as TSA.
    If eProcessType = enumProcessType.PT_PROCESS_TYPE Then
      ePTypeNumber = enumConfiguration.PT_PROCESS
    Else
      ePTypeNumber = enumConfiguration.PT_TSA
    End If
    Dim iStep As Integer = 1
    With oConfig
      sTitle = .GetAttName(ePTypeNumber, "name", "name")
      sNumberExt = .GetAttName(ePTypeNumber, "nameshort", "nameshort")
      sValidTime = .GetAttName(ePTypeNumber, "validtime", "validtime")
      sTime = .GetAttName(ePTypeNumber, "time", "time")
      sCalcTime = .GetAttName(ePTypeNumber, "calctime", "calctime")
      sCodeweight = .GetAttName(ePTypeNumber, "coderulefrequency", "coderulefrequency")
      sWertsch = .GetAttName(ePTypeNumber, "valueaddingpercentage", "valueaddingpercentage")
      sAuto = .GetAttName(ePTypeNumber, "attribute_viale_1", "attribute_viale_1")
      sMaPosX = .GetAttName(ePTypeNumber, "carbodyposition", "carbodyposition")
      sStatFrom = .GetAttName(ePTypeNumber, "stationlinkagefrom", "stationlinkagefrom")
      sStatTo = .GetAttName(ePTypeNumber, "stationlinkageto", "stationlinkageto")
      sRule = .GetAttName(ePTypeNumber, "coderulestring", "coderulestring")
      sProductionTreeNodeType = .GetAttName(ePTypeNumber, "attribute_14", "attribute_14")
      sWorkheight = .GetAttName(ePTypeNumber, "workheight", "workheight")
      ' maxcar is looked up only for TSAs and productionline only with its feature; the names stay
      ' empty otherwise and are then not added below.
      If eProcessType = enumProcessType.PT_TSA_TYPE Then sMaxCar = .GetAttName(ePTypeNumber, "maxcar", "maxcar")
      If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then sProductionline = .GetAttName(ePTypeNumber, "productionline", "productionline")
    End With
    iStep = 10
    Dim oAttrColl As New CE5_AttributeColl

    iStep = 20
    iStep = 30

    oAttrColl.Add(sTitle, enumDataType.TYPE_STRING, oProcessData.sName)
    oAttrColl.Add(sNumberExt, enumDataType.TYPE_STRING, oProcessData.sNrMain)
    ' Stored as 1 for calculated valid time and 0 for any other.
    oAttrColl.Add(sValidTime, enumDataType.TYPE_NUMBER, IIf(oProcessData.eValidTime = enumValidTimeType.VTT_CALCULATED, 1, 0))
    ' Both times are scaled by 60 before storing, e.g. 1.5 becomes 90.
    oAttrColl.Add(sTime, enumDataType.TYPE_NUMBER, oProcessData.dEstimatedMaxTime * 60)
    oAttrColl.Add(sCalcTime, enumDataType.TYPE_NUMBER, oProcessData.dCalculatedMaxTime * 60)
    oAttrColl.Add(sCodeweight, enumDataType.TYPE_NUMBER, oProcessData.dCodeweight)
    oAttrColl.Add(sWertsch, enumDataType.TYPE_NUMBER, oProcessData.dValueAdding)
    ' CInt of a Boolean gives -1 for True and 0 for False, so bAuto is stored as -1 or 0; the same
    ' holds for bMaxCar below, and coderule_is_safe is written as a constant -1.
    oAttrColl.Add(sAuto, enumDataType.TYPE_BOOL, CInt(oProcessData.bAuto))

    ' The car body position is taken from the first body point of the work area and left out when
    ' the work area has none.
    If oProcessData.oWorkArea.collBodyPoints.Count > 0 Then oAttrColl.Add(sMaPosX, enumDataType.TYPE_NUMBER, oProcessData.oWorkArea.collBodyPoints.Item(1).lNumber)
    oAttrColl.Add(sStatFrom, enumDataType.TYPE_NUMBER, oProcessData.lStatFrom)
    oAttrColl.Add(sStatTo, enumDataType.TYPE_NUMBER, oProcessData.lStatTo)
    oAttrColl.Add(sRule, enumDataType.TYPE_STRING, oProcessData.sCoderule)

    ' With the DC configuration feature two attributes with fixed names are added regardless of
    ' plantype.
    If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
      oAttrColl.Add("orgid_1", enumDataType.TYPE_STRING, oProcessData.sAUnaming)
      oAttrColl.Add("attribute_23", enumDataType.TYPE_STRING, oProcessData.sSequencenumberFAKT)
    End If

    If oFeature.IsFeatureSet(enumFeature.F_SHOW_PROC_NR_AND_AP_NAME) Then
    End If

    If eProcessType = enumProcessType.PT_TSA_TYPE Then
      oAttrColl.Add(sMaxCar, enumDataType.TYPE_BOOL, CInt(oProcessData.bMaxCar))
      oAttrColl.Add("coderule_is_safe", enumDataType.TYPE_BOOL, -1)
    End If
    oAttrColl.Add(sWorkheight, enumDataType.TYPE_NUMBER, oProcessData.dWorkHeight)
    If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
      oAttrColl.Add(sProductionline, enumDataType.TYPE_NUMBER, oProcessData.sProductionline)
    End If
    iStep = 50
    ' On success execution falls through to ErrorLabel, where Err.Number is 0 and the initial True
    ' is returned.
    If Not oAttrColl.gSetAttributes(bdoProcessOrTSA) Then Return False

ErrorLabel:
    If Err.Number <> 0 Then
      Call gReportError(gFPrint("CE5_Load::lSaveProcessDataAttributes, %1", iStep), Err.Number, Err.Description & " | " & oProcessData.sNR & " | " & oProcessData.sName)
      bReturn = False
    End If
    Return bReturn
  End Function
  ''' <summary>
  ''' Deletes the TSA and its relationships on the server, then clears the predecessor relation OIDs
  ''' of the old successor, both on the backup object and on the matching TSA in the current data
  ''' found by sOID.
  ''' </summary>
  Private Sub lSaveTSA_DeleteTSA(ByVal oTSA As CD_TSA, ByVal oOldTSA As CD_TSA)
    oCCallStack.Add("CE5_Save::lSaveTSA_DeleteTSA")
    Dim bdoRelTSA As DOProjectRoot
    bdoRelTSA = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
    bdoRelTSA.Delete(EPDeleteOptions.ceDBDeleteRelationships)
    If IsSomething(oOldTSA) Then
      Dim oSuccessorTSA_Old As CD_TSA = oOldTSA.GetSuccessorTSA()
      If IsSomething(oSuccessorTSA_Old) Then
        Dim oSuccessorTSA As CD_TSA = oCDAta.GetTSAFromOID(oSuccessorTSA_Old.sOID)
        If IsSomething(oSuccessorTSA) Then
          oSuccessorTSA.sRelPredecessorOIDReal = ""
          oSuccessorTSA.sRelPredecessorOID = ""
          oSuccessorTSA_Old.sRelPredecessorOIDReal = ""
          oSuccessorTSA_Old.sRelPredecessorOID = ""
        End If
      End If
    End If
    oCCallStack.RemoveLast()
  End Sub
#End Region
#Region "Relation Functions"
  ''' <summary>
  ''' Runs over every process of every product variant twice. The first pass creates implement,
  ''' worker, part and must-precede relations and deletes outdated running-before relations; only
  ''' the second pass creates running-before relations, so stale ones have been removed for all TSAs
  ''' before any new one is made. The first failing step stops the whole run and returns False.
  ''' </summary>
  Public Function lSaveTSARelations() As Boolean

    Dim iStep As Integer = 0
    If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then Return True
    oCCallStack.Add("CE5_Save::SaveTSAPrecedenceRelations")
    For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
      For Each oProcess As CD_Process In oPV.collProcessGraph
        ' saving TSA precedence relation
        Dim oNewTSA As CD_TSA = oProcess.oTSA
        Dim oOldTSA As CD_TSA
        iStep = 1
        If Not oCDAta.IsNewBalancing Then
          ' The old TSA comes from the backup by the same sOID; for a new balancing it is not
          ' looked up.
          If IsSomething(oCDataMan.GetDataBackup()) Then oOldTSA = oCDataMan.GetDataBackup().GetTSAFromOID(oNewTSA.sOID)
        End If
        iStep = 10 'Saving dependency
        If Not lSaveTSA_CreateAndUpdateImplementLink(oNewTSA) Then GoTo ErrorLabel
        iStep = 20
        If Not lSaveTSA_CreateAndUpdateWorkerRelations(oNewTSA, oOldTSA) Then GoTo ErrorLabel
        iStep = 30
        If Not lSaveTSA_CreateAndUpdatePartsRelations(oNewTSA, oOldTSA) Then GoTo ErrorLabel
        iStep = 40
        If Not lSaveTSA_CreateMustPrecedeRelations(oNewTSA) Then GoTo ErrorLabel
        iStep = 50
        If Not lSaveTSA_DeleteRunningBeforeRelations(oNewTSA, oOldTSA) Then GoTo ErrorLabel
      Next oProcess
    Next oPV
    For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
      For Each oProcess As CD_Process In oPV.collProcessGraph
        Dim oNewTSA As CD_TSA = oProcess.oTSA
        Dim oOldTSA As CD_TSA
        iStep = 60
        If Not oCDAta.IsNewBalancing Then
          If IsSomething(oCDataMan.GetDataBackup()) Then oOldTSA = oCDataMan.GetDataBackup().GetTSAFromOID(oNewTSA.sOID)
        End If
        iStep = 70
        If Not lSaveTSA_CreateAndUpdateRunningBeforeRelations(oNewTSA, oOldTSA) Then GoTo ErrorLabel
      Next
    Next

    oCCallStack.RemoveLast()
    Return True
ErrorLabel:
    oCCallStack.RemoveLast()
    Return False
  End Function
  ''' <summary>
  ''' Creates the link from the TSA to its process only while the link OID is temporary and the TSA
  ''' already has a real OID. The TSA is the parent and the process the child; the product variant's
  ''' sequence number is written on the link in internalbalancingdata. Missing objects or a failed
  ''' link show a message and return False.
  ''' </summary>
  Private Function lSaveTSA_CreateAndUpdateImplementLink(ByRef oTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_CreateAndUpdateImplementLink")
    Dim bdoProc As DOProjectRoot
    Dim bdoTSA As DOProjectRoot
    Dim bdoImplIP As DOProjectRoot
    If oCDataMan.IsTempID(oTSA.sRelProcOIDReal) And Not oCDataMan.IsTempID(oTSA.sOIDReal) Then
      Dim sPTypeImpl As String = oConfig.GetPTType(enumConfiguration.PT_PROC_IMPLEMENTS_PROC, "proc_implents_proc")
      bdoTSA = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
      bdoProc = m_oClient.oQueryMachine.GetObjectById(oTSA.oProcess.sOIDReal)
      If bdoTSA Is Nothing OrElse bdoProc Is Nothing Then
        MessageBox.Show(gFPrint(TT("Error when creating the implement links from TSA to process for process '%1-%2'"), oTSA.oProcess.sNR, oTSA.oProcess.sName))
        gDebugStop()
        GoTo ExitLabel
      End If
      bdoImplIP = CE5_Save.AddChild(bdoTSA, bdoProc, sPTypeImpl)
      If bdoImplIP Is Nothing Then
        MessageBox.Show(gFPrint(TT("Implement link from process '%1-%2' to the according TSA could not be created"), oTSA.oProcess.sNR, oTSA.oProcess.sName))
        gDebugStop()
        GoTo ExitLabel
      End If
      oTSA.sRelProcOIDReal = bdoImplIP.GetAttribute("OID")
      bdoImplIP.SetAttribute("internalbalancingdata", oTSA.oProcess.oProductVariant.lSequenceNumber)
    End If
    oCCallStack.RemoveLast()
    Return True
ExitLabel:
    oCCallStack.RemoveLast()
    Return False
  End Function
  ''' <summary>
  ''' Returns True on every path that completes; a failed creation leaves the relation's OID
  ''' temporary, so it is tried again on the next save.
  ''' </summary>
  Private Function lSaveTSA_CreateAndUpdateWorkerRelations(ByVal oTSA As CD_TSA, ByVal oOldTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_CreateAndUpdateWorkerRelations")
    Dim bNewWorkplaceAssignment As Boolean
    ' When the TSA's workplace changed, old relations whose worker still exists are deleted and
    ' all current relations are created again. Relations with a temp OID are always created.
    If IsSomething(oOldTSA) AndAlso oTSA.sWorkplaceOID <> oOldTSA.sWorkplaceOID Then
      bNewWorkplaceAssignment = True
      If IsSomething(oOldTSA) Then
        For Each oRelWorkerTSA As CDR_WorkerTSA In oOldTSA.collRelWorkerTSAOIDs ' loop over worker relations
          If Not oCDataMan.IsTempID(oRelWorkerTSA.sOIDReal) And IsSomething(oCDAta.GetWorkerFromOID(oRelWorkerTSA.sWorkerOID)) Then
            Dim bdoRelWorkerTSA As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oRelWorkerTSA.sOIDReal)
            lSaveTSA_DeleteTSAWorkerRelation(oRelWorkerTSA)
          End If
        Next
      End If
    End If
    ' New relations are only made while the process has a workplace, because the worker is looked
    ' up in that workplace's worker collection.
    If IsSomething(oTSA.oProcess.oWorkplace) Then
      For Each oRelWorkerTSA As CDR_WorkerTSA In oTSA.collRelWorkerTSAOIDs
        If bNewWorkplaceAssignment Or oCDataMan.IsTempID(oRelWorkerTSA.sOIDReal) Then
          lSaveTSA_CreateTSAWorkerRelation(oRelWorkerTSA, oTSA)
        End If
      Next
    End If
    ' After a workplace change the old relations were deleted above; relations of a deleted worker
    ' went with it.
    If IsSomething(oOldTSA) And Not bNewWorkplaceAssignment Then
      For Each oRelWorkerTSA As CDR_WorkerTSA In oOldTSA.collRelWorkerTSAOIDs
        If Not oCDataMan.IsTempID(oRelWorkerTSA.sOIDReal) And IsSomething(oCDAta.GetWorkerFromOID(oRelWorkerTSA.sWorkerOID)) Then
          ' Example: the old TSA had relations R1 and R2 and the current one only R2, so R1 is
          ' deleted on the server while R2 stays.
          If Not oTSA.collRelWorkerTSAOIDs.IsItem(oRelWorkerTSA.sOID) Then
            lSaveTSA_DeleteTSAWorkerRelation(oRelWorkerTSA)
          End If
        End If
      Next
    End If
    oCCallStack.RemoveLast()
    Return True
  End Function
  ''' <summary>
  ''' Returns True on every completed path; a temporary OID or a relation not found by the query
  ''' machine means there is nothing to delete.
  ''' </summary>
  Private Function lSaveTSA_DeleteTSAWorkerRelation(ByRef oRelWorkerTSA As CDR_WorkerTSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_DeleteTSAWorkerRelation")
    If Not oCDataMan.IsTempID(oRelWorkerTSA.sOIDReal) Then
      Dim bdoTSAWorkerRelation As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oRelWorkerTSA.sOIDReal)
      If Not bdoTSAWorkerRelation Is Nothing Then
        If Not bdoTSAWorkerRelation Is Nothing Then
          Try
            bdoTSAWorkerRelation.Delete(EPDeleteOptions.ceDBDeleteNone)
          Catch e As System.Exception
            ' A relation that is no longer on the server is passed over and the save goes on. Other
            ' errors are rethrown.
            If Err.Number = &H8004082D Then
            Else
              Throw
            End If
          End Try
        End If
      End If
    End If
    oCCallStack.RemoveLast()
    Return True
  End Function
  ''' <summary>
  ''' Links the TSA to a worker of its process's workplace, found by the relation's worker OID, and
  ''' requires the TSA to have a real OID. The TSA is parent and the worker child under the
  ''' configured uses-worker plantype, and the new OID is written back onto the relation data. Every
  ''' exit returns True; when the worker or the link is missing, the relation keeps its old OID.
  ''' </summary>
  Private Function lSaveTSA_CreateTSAWorkerRelation(ByVal oRelWorkerTSA As CDR_WorkerTSA, ByVal oTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_CreateTSAWorkerRelation")
    Dim bdoWorker As DOProjectRoot
    Dim bdoTSA As DOProjectRoot
    Dim oWorker As CD_WorkingUnit
    Dim bCreateRelation As Boolean

    oWorker = oTSA.oProcess.oWorkplace.collWorkers.Item(oRelWorkerTSA.sWorkerOID)
    If IsSomething(oWorker) Then
      bdoWorker = m_oClient.oQueryMachine.GetObjectById(oWorker.sOIDReal()) ' load worker for workplace
    End If
    If bdoWorker Is Nothing Then
      GoTo ErrorLabel
    End If
    If Not oCDataMan.IsTempID(oTSA.sOIDReal) Then
      bdoTSA = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
      If Not bdoTSA Is Nothing Then
        bCreateRelation = False
        If Not bCreateRelation Then
          Dim bdoRelWorkerTSA As DOProjectRoot
          Dim sRelTSAPTypeWorker As String
          sRelTSAPTypeWorker = oConfig.GetPTType(enumConfiguration.PT_TSA_USES_WORKER, "proc_uses_plant")
          bCreateRelation = True
          bdoRelWorkerTSA = CE5_Save.AddChild(bdoTSA, bdoWorker, sRelTSAPTypeWorker)
          If bdoRelWorkerTSA Is Nothing Then
            GoTo ErrorLabel
          End If
          oRelWorkerTSA.sOIDReal = bdoRelWorkerTSA.GetAttribute("OID")
        End If
      End If
    End If
ErrorLabel:
    oCCallStack.RemoveLast()
    Return True
  End Function
  ''' <summary>
  ''' With an old TSA, relations for material relations no longer in the current container bunch are
  ''' deleted, saved relations of parts that are not the first logistic part are deleted, and every
  ''' current relation with a temporary OID is created. Without an old TSA every material relation
  ''' is created. Any exception is reported with its message and turns into False.
  ''' </summary>
  Private Function lSaveTSA_CreateAndUpdatePartsRelations(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_CreateAndUpdatePartsRelations")
    Dim oMatRelation As CD_MaterialRelation
    Try
      If IsSomething(oOldTSA) Then
        For Each oMatRelation In oOldTSA.oProcess.oContainerBunch.collMaterialRelation
          If Not oTSA.oProcess.oContainerBunch.collMaterialRelation.IsItem(oMatRelation.sOID) Then
            If Not oCDataMan.IsTempID(oMatRelation.sRelTSAPartOID) Then
              lSaveTSA_DeletePartRelation(oMatRelation)
            End If
          End If
        Next
        For Each oMatRelation In oTSA.oProcess.oContainerBunch.collMaterialRelation
          If Not oMatRelation.bIsFirstLogisticPart And Not oCDataMan.IsTempID(oMatRelation.sRelTSAPartOID) Then
            lSaveTSA_DeletePartRelation(oMatRelation)
          End If
        Next
        For Each oMatRelation In oTSA.oProcess.oContainerBunch.collMaterialRelation
          If oCDataMan.IsTempID(oMatRelation.sRelTSAPartOID) Then lSaveTSA_CreatePartRelation(oTSA, oMatRelation)
        Next
      Else
        For Each oMatRelation In oTSA.oProcess.oContainerBunch.collMaterialRelation
          lSaveTSA_CreatePartRelation(oTSA, oMatRelation)
        Next
      End If
    Catch e As System.Exception
      Dim sContext As String = "CE5_Save::lSaveTSA_CreateAndUpdatePartsRelations"
      Call gReportError(sContext, Err.Number, TT("Error when saving the relation from TSA to part.") & vbLf & e.Message)
      oCCallStack.RemoveLast()
      Return False
    End Try
    oCCallStack.RemoveLast()
    Return True

  End Function
  ''' <summary>
  ''' One error number from the delete is ignored; any other is raised again with its number, source
  ''' and description so the caller's Try sees it.
  ''' </summary>
  Private Sub lSaveTSA_DeletePartRelation(ByRef oMatRelation As CD_MaterialRelation)
    On Error GoTo LabelError
    If Not oCDataMan.IsTempID(oMatRelation.sRelTSAPartOID) Then
      Dim bdoRelTSAPart As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oMatRelation.sRelTSAPartOID)
      If Not bdoRelTSAPart Is Nothing Then bdoRelTSAPart.Delete(EPDeleteOptions.ceDBDeleteNone)
    End If
LabelError:
    If Err.Number <> 0 Then
      If Err.Number = &H8004082D Then
      Else
        Err.Raise(Err.Number, Err.Source, Err.Description)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Creates the TSA-to-part relation only for a balanced process whose TSA and material both have
  ''' real OIDs, with the TSA as parent and the material as child; when either object is not found,
  ''' nothing happens. A failed AddChild throws, and at LabelError one error number is ignored while
  ''' others are raised again.
  ''' </summary>
  Private Sub lSaveTSA_CreatePartRelation(ByRef oTSA As CD_TSA, ByRef oMatRelation As CD_MaterialRelation)
    On Error GoTo LabelError
    If oTSA.oProcess.IsBalanced Then
      Dim bdoTSA As DOProjectRoot
      Dim bdoContainer As DOProjectRoot
      Dim bdoRelation As DOProjectRoot
      Dim sRelationType As String
      If Not oCDataMan.IsTempID(oTSA.sOIDReal) AndAlso Not oCDataMan.IsTempID(oMatRelation.oMaterial.sOIDReal) Then
        bdoTSA = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
        bdoContainer = m_oClient.oQueryMachine.GetObjectById(oMatRelation.oMaterial.sOIDReal)
        If Not bdoTSA Is Nothing And Not bdoContainer Is Nothing Then
          sRelationType = oConfig.GetPTType(enumConfiguration.PT_TSA_FIRSTPROCESSES_PROD, "proc_firstprocesses_prod")
          bdoRelation = CE5_Save.AddChild(bdoTSA, bdoContainer, sRelationType)
          If Not bdoRelation Is Nothing Then
            oMatRelation.sRelTSAPartOID = bdoRelation.GetAttribute("OID")
          Else
            Throw New System.Exception(TT("Relation from TSA to part could not be created!"))
          End If
        End If
      Else
        Call gDebugStop("Temp OIDs found. Relation could not be created!!!")
      End If
    End If
LabelError:
    If Err.Number <> 0 Then
      If Err.Number = &H80040345 Then
      Else
        Err.Raise(Err.Number, Err.Source, Err.Description)
      End If
    End If
  End Sub
  ''' <summary>
  ''' For each normal process relation whose TSA-side OID is still temporary, creates a must-precede
  ''' relation with the TSA of oOut as parent and the TSA of oIn as child. Relations touching an
  ''' unbalanced process are skipped and keep their temp OID for a later save; when both processes
  ''' are balanced but a TSA has no real OID yet, a message is shown and False is returned.
  ''' </summary>
  Private Function lSaveTSA_CreateMustPrecedeRelations(ByRef oTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSAveTSA_CreateMustPrecedeRelations")

    Dim sPType As String = oConfig.GetPTType(enumConfiguration.PT_TSA_MUSTPRECEDE_TSA, "process_mustprecede_process")
    For Each oRelation As CDR_Process In oTSA.oProcess.collProcessRelations
      If oRelation.eRelationType = enumRelation.REL_Normalrelation AndAlso oCDataMan.IsTempID(oRelation.sOIDRealForTSA) Then ' save relation
        If Not oCDataMan.IsTempID(oRelation.oIn.oTSA.sOIDReal) And Not oCDataMan.IsTempID(oRelation.oOut.oTSA.sOIDReal) _
            And oRelation.oIn.IsBalanced = True And oRelation.oOut.IsBalanced = True Then
          Dim bdoPredecessor As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oRelation.oIn.oTSA.sOIDReal)
          Dim bdoSuccessor As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oRelation.oOut.oTSA.sOIDReal)
          Dim bdoRelationDP As DOProjectRoot = CE5_Save.AddChild(bdoSuccessor, bdoPredecessor, sPType)
          oRelation.sOIDRealForTSA = bdoRelationDP.GetAttribute("OID")
        ElseIf oRelation.oIn.IsBalanced = True And oRelation.oOut.IsBalanced = True Then
          MessageBox.Show(TT("must_precede relation between TSAs cannot be created because TSA has a TEMP-ID!"))
          gDebugStop()
          GoTo ExitLabel
        End If
      End If
    Next
    oCCallStack.RemoveLast()
    Return True
ExitLabel:
    oCCallStack.RemoveLast()
    Return False
  End Function
  ''' <summary>
  ''' For a balanced process with an old TSA, deletes the old running-before relation when the TSA
  ''' moved to another workplace, when its old predecessor sits on a different workplace, when it
  ''' has no predecessor any more, or when the predecessor changed. The old predecessor is looked up
  ''' again in the current data, and nothing is deleted unless that refreshed predecessor is
  ''' balanced. For an unbalanced process the TSA's workplace OID is cleared.
  ''' </summary>
  Private Function lSaveTSA_DeleteRunningBeforeRelations(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5_Save::lSaveTSA_DeleteRunningBeforeRelations")
    On Error GoTo ErrorLabel
    Dim bDeleted, bCreated As Boolean
    Dim oPredecessorTSA As CD_TSA
    Dim oOldPredecessorTSA As CD_TSA

    bDeleted = False
    bCreated = False
    If oTSA.oProcess.IsBalanced Then
      If IsSomething(oOldTSA) Then
        Dim oOldPredecessorTSARefreshed As CD_TSA
        oPredecessorTSA = oTSA.GetPredecessorTSA()
        oOldPredecessorTSA = oOldTSA.GetPredecessorTSA()
        If IsSomething(oOldPredecessorTSA) Then ' refresh predecessor tsa data
          oOldPredecessorTSARefreshed = oCDAta.GetTSAFromOID(oOldPredecessorTSA.sOID)
        End If
        If IsSomething(oOldPredecessorTSARefreshed) AndAlso oOldPredecessorTSARefreshed.oProcess.IsBalanced Then
          ' Example: old predecessor A and new predecessor B on the same workplace fail this test
          ' and reach the predecessor-changed branch below, which deletes the relation.
          If oTSA.sWorkplaceOID <> oOldTSA.sWorkplaceOID _
            Or (IsSomething(oOldPredecessorTSARefreshed) AndAlso oTSA.sWorkplaceOID <> oOldPredecessorTSARefreshed.sWorkplaceOID) Then
            If IsSomething(oOldPredecessorTSARefreshed) AndAlso oOldPredecessorTSARefreshed.oProcess.IsBalanced Then
              lSaveTSA_DeleteRunningBeforeRelation(oOldTSA, oTSA)
            Else
              ' reset predecessor information because the old predecessor cannot be deleted since it is not balanced
              oTSA.sRelPredecessorOIDReal = ""
            End If
            bDeleted = True
          ElseIf IsSomething(oOldPredecessorTSA) Then
            If oPredecessorTSA Is Nothing And IsSomething(oOldPredecessorTSARefreshed) Then
              If oOldPredecessorTSARefreshed.oProcess.IsBalanced Then
                lSaveTSA_DeleteRunningBeforeRelation(oOldTSA, oTSA)
              Else
                ' reset predecessor information because the old predecessor cannot be deleted since it is not balanced
                oTSA.sRelPredecessorOIDReal = ""
              End If
              bDeleted = True
            ElseIf IsSomething(oPredecessorTSA) AndAlso oPredecessorTSA.sOID <> oOldPredecessorTSA.sOID Then
              If IsSomething(oOldPredecessorTSARefreshed) AndAlso oOldPredecessorTSARefreshed.oProcess.IsBalanced Then
                lSaveTSA_DeleteRunningBeforeRelation(oOldTSA, oTSA)
              Else
                ' reset predecessor information because the old predecessor cannot be deleted since it is not balanced
                oTSA.sRelPredecessorOIDReal = ""
              End If
              bDeleted = True
            End If
          End If
        End If
      Else ' created new TSA
      End If
    Else
      oTSA.sWorkplaceOID = ""
    End If
' Errors raised during the checks or the deletion are reported here and return False.
ErrorLabel:
    If Err.Number <> 0 Then
      Call gReportError("CE5_Save::lSaveTSA_DeleteRunningBeforeRelations", Err.Number, TT("Error when saving the running-before relations between TSAs."))
      oCCallStack.RemoveLast()
      Return False
    End If
    oCCallStack.RemoveLast()
    Return True
  End Function
  ''' <summary>
  ''' Deletes the relation recorded on the old TSA when its OID is real, then clears the current
  ''' TSA's predecessor relation OID whether or not the delete raised the ignored code.
  ''' </summary>
  Private Sub lSaveTSA_DeleteRunningBeforeRelation(ByRef oOldTSA As CD_TSA, ByRef oTSA As CD_TSA)
    If Not oCDataMan.IsTempID(oOldTSA.sRelPredecessorOIDReal) Then
      Dim bdoOldRelation As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oOldTSA.sRelPredecessorOIDReal)
      Dim COMexError As System.Runtime.InteropServices.COMException
      Try
        bdoOldRelation.Delete(EPDeleteOptions.ceDBDeleteNone)
      Catch COMexError
        If COMexError.ErrorCode = &H8004082D Then
          ' no delete permission -> do nothing
        Else
          Throw
        End If
      End Try
      oTSA.sRelPredecessorOIDReal = ""
    End If
  End Sub
  ''' <summary>
  ''' Second-pass step: for a balanced process with a predecessor TSA, creates the running-before
  ''' relation while its OID is still temporary.
  ''' </summary>
  Private Function lSaveTSA_CreateAndUpdateRunningBeforeRelations(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
    oCCallStack.Add("CE5Client::lSaveTSA_CreateAndUpdateRunningBeforeRelations")
    On Error GoTo ErrorLabel
    Dim bDeleted, bCreated As Boolean
    Dim oPredecessorTSA As CD_TSA
    bDeleted = False
    bCreated = False
    If oTSA.oProcess.IsBalanced Then
      oPredecessorTSA = oTSA.GetPredecessorTSA()
      If IsSomething(oPredecessorTSA) And oCDataMan.IsTempID(oTSA.sRelPredecessorOIDReal) Then
        lSaveTSA_CreateRunningBeforeRelation(oTSA)
      End If
    Else
      oTSA.sWorkplaceOID = ""
    End If
ErrorLabel:
    If Err.Number <> 0 Then
      Call gReportError("CE5Client::lSaveTSA_CreateAndUpdateRunningBeforeRelations", Err.Number, TT("Error when saving the running-before relations between TSAs."))
      oCCallStack.RemoveLast()
      Return False
    End If
    oCCallStack.RemoveLast()
    Return True
  End Function
  ''' <summary>
  ''' bdoRelPredecessor is loaded from this TSA's OID and bdoRelSuccessor from its predecessor's;
  ''' the relation is created from the latter toward the former through
  ''' IEPRelation.CreateRelationshipWithOwner, with the behavior of this TSA's workplace as owner.
  ''' The resulting OID is stored in both predecessor OID fields. Nothing happens while either TSA
  ''' still has a temp OID.
  ''' </summary>
  Private Sub lSaveTSA_CreateRunningBeforeRelation(ByRef oTSA As CD_TSA)
    Dim oPredecessorTSA As CD_TSA = oTSA.GetPredecessorTSA()
    If IsSomething(oPredecessorTSA) AndAlso Not oCDataMan.IsTempID(oTSA.sOIDReal) AndAlso Not oCDataMan.IsTempID(oPredecessorTSA.sOIDReal) Then
      Dim bdoRelPredecessor As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oTSA.sOIDReal)
      Dim bdoRelSuccessor As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oPredecessorTSA.sOIDReal)
      If Not (bdoRelPredecessor Is Nothing) AndAlso Not (bdoRelSuccessor Is Nothing) Then
        Dim sPType As String = oConfig.GetPTType(enumConfiguration.PT_TSA_RUNSBEFORE_TSA, "process_runsbefore_process")
        Dim oParentBehavior As CD_Behavior = oTSA.GetWorkplace().oBehavior
        Dim bdoParentBehavior As DOProjectRoot = m_oClient.oQueryMachine.GetObjectById(oParentBehavior.sOIDReal)
        Dim rel As ERGOPLANDOIMPLLib.IEPRelation = bdoRelSuccessor
        Dim bdoRelation As DOProjectRoot = rel.CreateRelationshipWithOwner(sPType, bdoRelPredecessor, bdoParentBehavior)
        oTSA.sRelPredecessorOID = bdoRelation.GetAttribute("OID")
        oTSA.sRelPredecessorOIDReal = oTSA.sRelPredecessorOID
      End If
    End If
  End Sub
#End Region

End Class
