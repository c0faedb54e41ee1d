' Connects the global oCDAta model to a client object that Init obtains from C_MetaFactory. Load,
' save and delete calls go to that client; the line's first station is read to pick the balancing
' type and the allowed work areas. The class also hands out temporary, same-process, internal and
' locked-area IDs from per-instance Static counters, and keeps one cloned backup of oCDAta.
' ProjectUpdate reloads the project into a scratch CD_Data and diffs relations first, then
' processes. It then applies the relation changes, gathers statistics and rebuilds
' material-planning attributes for the active logistics mode. Init must run before any member that
' touches m_oClient, and Term disconnects only what Init marked as connected.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Math
Imports Lassalle.Flow
Imports System.Drawing.Drawing2D
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' The class works on the global oCDAta. Here it holds the client, a connection flag, a data
''' backup and ID counters.
''' </summary>
Friend Class CE5_DataManager
	' global data manager for working with the e5-client and e5data

	'----- data

       Private m_oClient As Selveto.ALB.C_Client
       ''' <summary>
       ''' Set to True by Init and back to False by Term, so Disconnect runs at most once per Init.
       ''' </summary>
       Dim m_bIsConnected As Boolean = False

       ''' <summary>
       ''' Holds the backup made by Store_oCData; it is torn down before it is replaced or deleted.
       ''' </summary>
       Private m_oCData As CD_Data
       ''' <summary>
       ''' Only stored and returned by bNewPVSequenceNumber; nothing in this class reads it.
       ''' </summary>
       Private m_bNewPVSequenceNumber As Boolean
       Private m_lInternalIDCounter As Integer

	''' <summary>
	''' Exposes the client that Init created, so other code can call it directly or replace it.
	''' </summary>
	Property oCE5_Client() As C_Client
		Get
			oCE5_Client = m_oClient
		End Get
		Set(ByVal Value As C_Client)
			m_oClient = Value
		End Set
	End Property

       ''' <summary>
       ''' Reads and writes the flag on the client itself, so m_oClient must already be set by Init.
       ''' DetectCreateResType clears this flag when the result type cannot be created.
       ''' </summary>
       Friend Property SaveIsPossible() As Boolean
           Get
               SaveIsPossible = m_oClient.SaveIsPossible
           End Get
           Set(ByVal Value As Boolean)
               m_oClient.SaveIsPossible = Value
           End Set
       End Property


       ''' <summary>
       ''' Like SaveIsPossible, this passes straight through to the client and is cleared by
       ''' DetectCreateResType on failure.
       ''' </summary>
       Friend Property SaveAsIsPossible() As Boolean
           Get
               SaveAsIsPossible = m_oClient.SaveAsIsPossible
           End Get
           Set(ByVal Value As Boolean)
               m_oClient.SaveAsIsPossible = Value
           End Set
       End Property

       Public Property bNewPVSequenceNumber() As Boolean
           Get
               bNewPVSequenceNumber = m_bNewPVSequenceNumber
           End Get
           Set(ByVal Value As Boolean)
               m_bNewPVSequenceNumber = Value
           End Set
       End Property

       ''' <summary>
       ''' Returns the client's result unchanged; no local model cleanup is done here.
       ''' </summary>
       Public Function DeleteBandDeep(ByVal sOIDReal As String) As Boolean
           DeleteBandDeep = m_oClient.DeleteBandDeep(sOIDReal)
       End Function

       Public Function GetAllLines() As Collection
           GetAllLines = m_oClient.GetAllLines
       End Function

       ''' <summary>
       ''' LoadStations fills oCDAta.oLine.collStations only for the time of this probe. Each
       ''' workplace of the first station adds a clone of its work area to colAllowedWorkAreas, and
       ''' the stations are cleared again on every path where loading succeeded. lNumberOfWorkers is
       ''' not written here.
       ''' </summary>
       Public Function LoadAllowedWorkAreas(ByRef lNumberOfWorkers As Integer) As Boolean
           With m_oClient
               If .LoadStations(True) Then
                   Dim oStation As CD_Station
                   Dim oWorkPlace As CD_Workplace

                   ' Allowed work areas exist only from version 100 upward. Below that, the
                   ' stations are cleared and the function returns its default False.
                   If oCDAta.oCSettings.lVialeVersion >= 100 Then
                       If oCDAta.oLine.collStations.Count > 0 Then
                           oStation = oCDAta.oLine.collStations(1)
                           For Each oWorkPlace In oStation.collWorkPlace
                               oCDAta.colAllowedWorkAreas.AddReference(oWorkPlace.oWorkArea.Clone)
                           Next
                           LoadAllowedWorkAreas = True
                       Else
                           LoadAllowedWorkAreas = False
                       End If
                       oCDAta.oLine.collStations.RemoveAll()
                       oStation = Nothing
                       Exit Function
                   End If
                   oCDAta.oLine.collStations.RemoveAll()
               End If
           End With

           ' Reached when LoadStations returned False; with no error set, the result stays at its
           ' default False.
           If Err.Number = 0 Then
               Exit Function
           End If
           gReportError("CDataManager::LoadAllowedWorkAreas", Err.Number, Err.Description)
           LoadAllowedWorkAreas = False
       End Function

       ''' <summary>
       ''' Loads the stations only to classify the line, then clears them and colMaterialRelations
       ''' again. lNumberOfWorkers returns the workplace count of the first station. BT_ERROR is
       ''' returned only when LoadStations fails.
       ''' </summary>
       Public Function DetectBalancingType(ByRef lNumberOfWorkers As Integer) As enumBalancingType
           With m_oClient
               If .LoadStations(True) Then
                   Dim oStation As CD_Station
                   Dim bExistViale As Boolean

                   ' Version 100 or higher means any positive workplace count is allowed. Below
                   ' 100, only exactly three workplaces are accepted.
                   If oCDAta.oCSettings.lVialeVersion >= 100 Then
                       bExistViale = True
                   End If
                   If oCDAta.oLine.collStations.Count > 0 Then
                       oStation = oCDAta.oLine.collStations(1)
                       lNumberOfWorkers = oStation.collWorkPlace.Count
                       ' Example: 3 workplaces with version 50 gives BT_THREE_WORKPLACES, 4
                       ' workplaces with version 120 gives BT_FREE_WORKPLACES, and 4 workplaces
                       ' with version 50 falls to BT_NOTHING.
                       If lNumberOfWorkers = 3 And Not bExistViale Then
                           DetectBalancingType = enumBalancingType.BT_THREE_WORKPLACES
                       ElseIf lNumberOfWorkers > 0 And bExistViale Then
                           DetectBalancingType = enumBalancingType.BT_FREE_WORKPLACES
                       Else
                           gDebugStop("DetectBalancingType: Station with no workplaces!")
                           DetectBalancingType = enumBalancingType.BT_NOTHING
                       End If
                   Else
                       DetectBalancingType = enumBalancingType.BT_NOTHING
                   End If
                   oCDAta.oLine.collStations.RemoveAll()
                   oCDAta.colMaterialRelations.RemoveAll()
                   oStation = Nothing
                   Exit Function
               End If
           End With

           If Err.Number <> 0 Then
               gReportError("CDataManager::DetectBalancingType", Err.Number, Err.Description)
           End If
           DetectBalancingType = enumBalancingType.BT_ERROR
       End Function

       ''' <summary>
       ''' Reads the stations already in oCDAta.oLine without loading anything. After
       ''' LoadAllowedWorkAreas or DetectBalancingType have emptied collStations this gives 0.
       ''' </summary>
       Public Function DetectNumberOfWorkplaces() As Integer
           DetectNumberOfWorkplaces = 0
           If Not oCDAta.oLine Is Nothing Then
               If oCDAta.oLine.collStations.Count > 0 Then
                   DetectNumberOfWorkplaces = oCDAta.oLine.collStations(1).collWorkPlace.Count
               End If
           End If
       End Function

       ''' <summary>
       ''' When the client cannot create the result type, the user is told why, the reason is
       ''' logged, and both save and save-as are switched off.
       ''' </summary>
       Public Function DetectCreateResType() As Boolean
           Dim sErrorMessage As String

           If Not m_oClient.DetectCreateResType(sErrorMessage) Then
               MsgBox(gFPrint(TT("The result cannot be saved. Please change the configuration!%1Reason:%2%3"), vbNewLine, vbNewLine, sErrorMessage), MsgBoxStyle.Exclamation)
               oCApp.Log(sErrorMessage, "DetectCreateResType")
               m_oClient.SaveIsPossible = False
               m_oClient.SaveAsIsPossible = False
               DetectCreateResType = False
           Else
               DetectCreateResType = True
           End If
       End Function

       ''' <summary>
       ''' Disconnects only if Init has run since the last Term, so calling Term twice is harmless.
       ''' </summary>
       Public Sub Term()
           If m_bIsConnected Then
               m_oClient.Disconnect()
               m_bIsConnected = False
           End If
       End Sub

	'----- methods

       Friend Function GetTempOID() As String
           ' Static locals in an instance method live as long as this CE5_DataManager instance.
           ' Numbering therefore starts at 1 for each new manager. Example: the third call gives
           ' "TEMP_ID_000003". The format pads to at least six digits, so 1234567 yields
           ' "TEMP_ID_1234567".
           Static lTempOIDCounter As Integer
           lTempOIDCounter = lTempOIDCounter + 1
           GetTempOID = GetTempOIDPrefix() & VB6.Format(lTempOIDCounter, "000000")
       End Function

       Friend Function GetTempOIDPrefix() As String
           GetTempOIDPrefix = "TEMP_ID_"
       End Function

       ' to ensure that both related processes have a temporary ID
       ' the temp.ID of the process that is already in the collection
       ' the id will be merged with the original id of the existing process
       ' the format of the new id is: SAMEPROC@<ID of existing proc>@<PID>
       Friend Function GetSameProcTempOID(ByRef sOID As String) As String
           ' Example: sOID "P17" on the first call gives "SAMEPROC@P17@000001". Passing
           ' "SAMEPROC@P17@000001" back in gives "SAMEPROC@P17@000002", so the ID in the middle
           ' never becomes nested.
           Static lTempSameProcOIDCounter As Integer
           lTempSameProcOIDCounter = lTempSameProcOIDCounter + 1
           Dim sIDOfExisting As String
           If IsSameProcID(sOID) Then
               sIDOfExisting = GetOIDOfSameProcTempID(sOID)
           Else
               sIDOfExisting = sOID
           End If
           GetSameProcTempOID = GetSameProcOIDPrefix() & "@" & sIDOfExisting & "@" & VB6.Format(lTempSameProcOIDCounter, "000000")
       End Function

       Friend Function GetSameProcOIDPrefix() As String
           GetSameProcOIDPrefix = "SAMEPROC"
       End Function

       Friend Function IsSameProcID(ByRef sOID As String) As Boolean
           ' A case-sensitive prefix test on "SAMEPROC", unlike IsTempID, which ignores case.
           If Left(sOID, Len(GetSameProcOIDPrefix())) = GetSameProcOIDPrefix() Then
               IsSameProcID = True
           Else
               IsSameProcID = False
           End If
       End Function

       Friend Function GetOIDOfSameProcTempID(ByRef sSameProcOID As String) As String
           If IsSameProcID(sSameProcOID) Then
               ' Takes item 2 of the "@"-separated string, which by the format of
               ' GetSameProcTempOID is the ID of the existing process. IDs without the prefix are
               ' returned unchanged.
               GetOIDOfSameProcTempID = oCMPASupport.gGetStringItem(sSameProcOID, "@", 2)
           Else
               GetOIDOfSameProcTempID = sSameProcOID
           End If
       End Function

	'----- methods

	Public Sub Init(ByVal eBDSSource As enumBDSSource)
           ' The connected flag is set without a check on the returned client; Term relies on this
           ' flag to decide whether to disconnect.
           m_oClient = C_MetaFactory.GetClient(eBDSSource)
           m_bIsConnected = True
	End Sub
       Friend Function IsTempID(ByVal sString As String) As Boolean
           Dim lLenPrefix As Integer
           ' An empty ID counts as temporary, so objects that have never received an ID are
           ' treated like ones with a TEMP_ID_ prefix.
           If Len(sString) = 0 Then
               IsTempID = True
               Exit Function
           End If
           lLenPrefix = Len(GetTempOIDPrefix())
           ' Case-insensitive, so "temp_id_000005" is also a temporary ID.
           If UCase(Left(sString, lLenPrefix)) = UCase(Left(GetTempOIDPrefix(), lLenPrefix)) Then
               IsTempID = True
           Else
               IsTempID = False
           End If
       End Function
	 
	Public Function ProjectLoad() As Boolean
		' The status shows SS_LOAD only while LoadProject runs. The Finally block resets it to
		' SS_NO_E5_CONNECTION even when loading throws.
		m_oClient.eE5Status = enumE5ConnectionStatus.SS_LOAD
		Try
			ProjectLoad = m_oClient.LoadProject()
		Finally
			m_oClient.eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION
		End Try
	End Function
	Public Function ProjectSaveAs() As enumReturnValue
           ProjectSaveAs = m_oClient.ProjectSaveAs()
       End Function

       Public Function ProjectDelete() As Boolean
           ' Shows the open dialog in delete mode; the result is True whatever the user did in the
           ' dialog.
           Dim openDlg As dlgProjectOpen
           Dim sErrLog As String

           sErrLog = "" : gDebugStop(sErrLog)

           openDlg = New dlgProjectOpen
           openDlg.InitDialog(enumDlgProjectOpenAction.DLG_PO_DELETE, sErrLog)
           gShowDialog(openDlg)
           openDlg.Close()

           Return True
       End Function

       Public Function ProjectSave() As enumReturnValue

           ' RV_UNDO is returned when nothing is dirty or new, or when the data was loaded with a
           ' filter. After a successful save the caller gets RV_FALSE; any other result of
           ' SaveProject is passed on as is.
           ProjectSave = enumReturnValue.RV_UNDO
           If oCDAta.IsDirty Or oCDAta.IsNewBalancing Then
               If Not oCDAta.IsProjectFilterSettingsNotChanged Then
                   MsgBox(TT("The Data is loaded filtered. Save is not possible!"), MsgBoxStyle.Critical, TT("Save balancing"))
               Else
                   ProjectSave = m_oClient.SaveProject()
                   If ProjectSave = enumReturnValue.RV_TRUE Then
                       ' The dirty and new-balancing flags are cleared only when SaveProject
                       ' reported RV_TRUE, so a failed save keeps the data marked as unsaved.
                       oCDAta.SetDirty(False)
                       oCDAta.SetNewBalancing(False)
                       ' The stored version is chosen after saving. PMS gives 310. Otherwise 300
                       ' is used unless the version already equals VIALEVERSION301 or TSAs are
                       ' being saved, in which case 301 is used. Example: version 300 with
                       ' TSA_SaveTSAs becomes 301.
                       If oFeature.IsPMS Then
                           oCDAta.oCSettings.lVialeVersion = 310
                       ElseIf oCDAta.oCSettings.lVialeVersion <> VIALEVERSION301 And oGlobalSettings.eTsaOption <> enumTSAOptions.TSA_SaveTSAs Then
                           oCDAta.oCSettings.lVialeVersion = 300
                       Else
                           oCDAta.oCSettings.lVialeVersion = 301
                       End If

                       ProjectSave = enumReturnValue.RV_FALSE
                   End If
               End If
           End If
       End Function

       ''' <summary>
       ''' Moves each reloaded new process from its variant in the scratch data into the matching
       ''' variant of oCDAta. It then gives the process a fresh TSA with temporary IDs and an empty
       ''' relation list, and announces it to the view. oNewData is not used here.
       ''' </summary>
       Private Sub lProjectAddProcesses(ByRef collNewProcesses As CD_ProcessColl, ByRef oNewData As CD_Data)
           If collNewProcesses.Count < 1 Then
               Exit Sub
           End If
           Dim oCDProductVariant As CD_ProductVariant
           Dim oCDNewProcess As CD_Process
           Dim sOldOID As String
           Dim oCDProcess As CD_Process

           For Each oCDNewProcess In collNewProcesses
               sOldOID = Nothing

               ' A process that also exists in other product variants gets a SAMEPROC temporary
               ' ID, so it can be told apart from its twins. The old OID is kept, because the
               ' scratch variant still stores the process under that key.
               If oCDAta.IsSameProcInOtherProductVariants(oCDNewProcess.sOID, oCDNewProcess.oProductVariant) Then
                   sOldOID = oCDNewProcess.sOID
                   oCDNewProcess.sOID = oCDataMan.GetSameProcTempOID(oCDNewProcess.sOID)
               End If

               oCDProductVariant = oCDAta.colProductVariant(oCDNewProcess.oProductVariant.sOID)
               ' The process is added to the oCDAta variant before it is removed from the scratch
               ' variant. Removal uses the pre-rename key when the OID was changed.
               oCDProductVariant.collProcessGraph.AddReference(oCDNewProcess)
               If Not String.IsNullOrEmpty(sOldOID) Then
                   oCDNewProcess.oProductVariant.collProcessGraph.Remove(sOldOID)
               Else
                   oCDNewProcess.oProductVariant.collProcessGraph.Remove(oCDNewProcess.sOID)
               End If
               oCDNewProcess.oProductVariant = oCDProductVariant

               With oCDNewProcess
                   .oCDData = oCDAta
                   .bIsNew = True
                   .oTSA = New CD_TSA
                   .oTSA.Init(Nothing, oCDNewProcess)
                   .CopyAttributesTo(.oTSA, True)
                   ' GetTempOID is called twice, so sOID and sOIDReal differ. Example:
                   ' TEMP_ID_000007 and TEMP_ID_000008.
                   .oTSA.sOID = oCDataMan.GetTempOID
                   .oTSA.sOIDReal = oCDataMan.GetTempOID
                   .collProcessRelations = New Collection
                   oCViewController.Submit(oCDNewProcess, enumHint.H_INSERT)
               End With
           Next
       End Sub

       ''' <summary>
       ''' Detaches the material relations of a process that is about to be deleted. Visible
       ''' relations of balanced processes leave their container area, the relation and every
       ''' relation for the same material leave oCDAta.colMaterialRelations, and the view is
       ''' refreshed first when the process was balanced.
       ''' </summary>
       Private Sub lProjectRemoveContainerBunch(ByRef oOldProcess As CD_Process)
           Dim colMatRels As Collection
           Dim oMatRel As CD_MaterialRelation
           Dim oSameMatRel As CD_MaterialRelation
           Dim oContainerArea As CD_ContainerArea

           If oOldProcess.oContainerBunch Is Nothing Then Exit Sub
           If oOldProcess.oContainerBunch.collMaterialRelation Is Nothing Then Exit Sub

           If Not oOldProcess.oContainerBunch.collMaterialRelation Is Nothing Then
               If oOldProcess.oContainerBunch.collMaterialRelation.Count > 0 Then
                   If oOldProcess.IsBalanced Then
                       oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                   End If
               End If

               For Each oMatRel In oOldProcess.oContainerBunch.collMaterialRelation
                   If Not oMatRel.oContainerArea Is Nothing Then
                       ' change visibility
                       If oMatRel.bIsVisibleInContainerArea Then
                           If oMatRel.oContainerBunch.oProcess.IsBalanced Then
                               ' A relation kept in a shelf takes its whole container out of the
                               ' area. Otherwise only the relation is taken out of the area's
                               ' list.
                               If oMatRel.bIsInShelf Then
                                   If Not oMatRel.oShelf Is Nothing Then
                                       ' The Container with the materialrelation will be deleted entirely
                                       oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID)
                                   End If
                               Else
                                   oMatRel.oContainerArea.collMatRelation.Remove(oMatRel.sOID)
                               End If
                           End If
                       End If
                   End If


                   ' collAllMatRelsForMaterial can contain the current relation and ones already
                   ' removed. The IsItem checks keep each key from being removed twice.
                   If Not oMatRel.collAllMatRelsForMaterial Is Nothing Then
                       For Each oSameMatRel In oMatRel.collAllMatRelsForMaterial
                           ' remove from first bag
                           If oCDAta.colMaterialRelations.IsItem(oSameMatRel.sOID) Then
                               oCDAta.colMaterialRelations.Remove(oSameMatRel.sOID)
                           End If
                       Next
                   End If

                   ' but ensure that the actual mat.rel. is only removed once from first pool
                   If oCDAta.colMaterialRelations.IsItem(oMatRel.sOID) Then
                       oCDAta.colMaterialRelations.Remove(oMatRel.sOID)
                   End If
               Next
           End If
       End Sub

       ''' <summary>
       ''' Deletes each listed process from the model. Under same-process material planning, master
       ''' status and planning data are handed over first. Then come the view notice, material
       ''' relations, balancing, the variant graph, process relations and TearDown. Any failure is
       ''' rethrown with the last nStep reached.
       ''' </summary>
       Private Sub lProjectRemoveProcesses(ByRef collDelProcesses As CD_ProcessColl)
           Dim nStep As Integer : nStep = 1
           Dim oSameProcs As CD_ProcessColl
           Try
               If collDelProcesses.Count < 1 Then
                   Exit Sub
               End If

               Dim oCDOldProcess As CD_Process
               Dim lMatRelIndex As Short, lRelIndex As Short
               Dim oCDMatRel As CD_MaterialRelation
               Dim oCDReference As CD_Process
               Dim oCDProcessRel As CDR_Process

               For Each oCDOldProcess In collDelProcesses
                   ' Set Material planning attributes
                   Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning

                       Case enumLogisticsPlanning.LP_NONE

                       Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                           nStep = 2
                           ' The handover must happen before lProjectRemoveContainerBunch and
                           ' TearDown, because it reads the old process's container bunch. Only
                           ' the first identical process with a different OID becomes the new
                           ' master; Exit For stops after it.
                           If oCDOldProcess.bIsMasterProcessForMaterialPlanning And _
                           oCDOldProcess.HasIdenticalProcess() Then
                               oSameProcs = New CD_ProcessColl
                               oSameProcs = oCDOldProcess.GetAllSameProcs
                               For Each oCDReference In oSameProcs
                                   ' set new master
                                   If oCDReference.sOID <> oCDOldProcess.sOID Then
                                       oCDReference.bIsMasterProcessForMaterialPlanning = True
                                       oCDReference.bUseMasterProcessForMaterialPlanning = False
                                       oCDReference.CopyMaterialPlanningData(oCDOldProcess)
                                       nStep = 3
                                       For Each oCDMatRel In oCDReference.oContainerBunch.collMaterialRelation
                                           oCDMatRel.bIsMasterForMaterialPlanning = True
                                           oCDMatRel.bUseMasterForMaterialPlanning = False
                                           ' The matching relation of the old master is found by
                                           ' material OID, material number and colour code. Its
                                           ' planning data, container area and geometry are then
                                           ' carried over.
                                           Dim oRelatedMaterialRelation As CD_MaterialRelation _
                                               = oCDOldProcess.oContainerBunch.collMaterialRelation.GetItemByMaterialOIDAndNumber(oCDMatRel.oMaterial.sOID, oCDMatRel.oMaterial.sNumber, oCDMatRel.sColourCode)
                                           If Not oRelatedMaterialRelation Is Nothing Then
                                               oCDAta.CopyMatPlanningData(oRelatedMaterialRelation, oCDMatRel, False)
                                               If Not oRelatedMaterialRelation.oContainerArea Is Nothing Then
                                                   oCDMatRel.oContainerArea = oRelatedMaterialRelation.oContainerArea
                                                   oCDMatRel.pGeometry = oRelatedMaterialRelation.pGeometry
                                               End If
                                           End If
                                       Next
                                       Exit For
                                   End If
                               Next
                           End If
                       Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS
                           ' master proccess attribute is set in CE5_Client.CheckMaterialPlanningAttr_SamePartandStation()
                   End Select

                   ' Order matters: the view is told about the deletion while the process is still
                   ' fully linked, and TearDown comes last.
                   nStep = 10
                   oCViewController.Submit(oCDOldProcess, enumHint.H_DELETE)
                   nStep = 20
                   lProjectRemoveContainerBunch(oCDOldProcess)
                   nStep = 30
                   oCDOldProcess.BalanceRemoveProcess(True, True)
                   nStep = 40
                   If Not oCDOldProcess.oProductVariant Is Nothing Then
                       oCDOldProcess.oProductVariant.collProcessGraph.Remove(oCDOldProcess.sOID)
                   End If
                   nStep = 50
                   ' Always takes relation 1, so this relies on RemoveFromAll dropping it from
                   ' collProcessRelations. The count+1 bound and the empty check end the loop even
                   ' if it does not.
                   lRelIndex = oCDOldProcess.collProcessRelations.Count
                   For lMatRelIndex = 1 To lRelIndex + 1
                       If oCDOldProcess.collProcessRelations.Count <= 0 Then
                           Exit For
                       End If
                       oCDProcessRel = oCDOldProcess.collProcessRelations(1)
                       oCDProcessRel.RemoveFromAll()
                   Next
                   nStep = 60
                   oCDOldProcess.TearDown()
               Next

               nStep = 70
               ' Same-parts master attributes are rebuilt once for the whole model after all
               ' deletions, not per process.
               If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Then
                   m_oClient.InitMaterialPlanningAttributesForSamePartsMode()
               End If

           Catch ex As Exception
               Throw New Exception(gFPrint("CE5_DataManager::lProjectRemoveProcesses Step %1", nStep), ex)
           End Try
       End Sub

       ''' <summary>
       ''' Compares each process of oCDAta with the process of the same OID in the reloaded variant.
       ''' Changed processes are copied over and listed as updated, and processes missing from the
       ''' reload are listed for deletion. Deletions run before additions.
       ''' </summary>
       Private Sub lProjectUpdateProcesses(ByRef collNewProcesses As CD_ProcessColl, ByRef collDelProcesses As CD_ProcessColl, ByRef collUpdProcesses As CD_ProcessColl, ByRef oNewData As CD_Data)
           Dim nStep As Integer : nStep = 1
           Try
               Dim oCDVariant As CD_ProductVariant
               Dim oCDNewVariant As CD_ProductVariant
               Dim oCDProcess As CD_Process
               Dim oCDNewProcess As CD_Process

               For Each oCDVariant In oCDAta.colProductVariant
                   ' The scratch data was filled with clones of these variants in ProjectUpdate,
                   ' so each variant OID is expected there.
                   oCDNewVariant = oNewData.colProductVariant(oCDVariant.sOID)
                   nStep = 2
                   For Each oCDProcess In oCDVariant.collProcessGraph
                       oCDNewProcess = oCDNewVariant.collProcessGraph.GetObjFromOID(oCDProcess.sOID)
                       If Not oCDNewProcess Is Nothing Then
                           ' A True result puts the process in collUpdProcesses; the copy is done
                           ' by CompareAndCopy itself.
                           If oCDNewProcess.CompareAndCopy(oCDProcess) Then
                               collUpdProcesses.AddReference(oCDProcess)
                               oCViewController.Submit(oCDProcess, enumHint.H_UPDATE)

                               If Not oCDProcess.oWorkplace Is Nothing Then
                                   ' Times are compared after rounding to 5 decimals. Example:
                                   ' 1.000001 and 1.000004 both round to 1.00000, so the station
                                   ' is not flagged.
                                   If Math.Round(oCDNewProcess.dTime, 5) <> Math.Round(oCDProcess.dTime, 5) Then
                                       oCDAta.AddStationToWPWithChangedPRocessTimes(oCDProcess.oWorkplace.oStation)
                                   End If
                               End If
                           End If
                       Else
                           ' A process absent from the reload is deleted. Its station is flagged,
                           ' since the workplace loses that process time.
                           collDelProcesses.AddReference(oCDProcess)
                           If Not oCDProcess.oWorkplace Is Nothing Then
                               oCDAta.AddStationToWPWithChangedPRocessTimes(oCDProcess.oWorkplace.oStation)
                           End If
                       End If
                   Next
               Next
               nStep = 4
               lProjectRemoveProcesses(collDelProcesses)

               nStep = 5
               lProjectAddProcesses(collNewProcesses, oNewData)
           Catch ex As Exception
               Throw New Exception(gFPrint("CE5_DataManager::lProjectUpdateProcesses Step %1", nStep), ex)
           End Try
       End Sub

       ''' <summary>
       ''' Runs before lProjectUpdateProcesses, so it compares relations while the new processes
       ''' still have the OIDs from the reload. The first pass collects relations that are new. The
       ''' second pass collects current relations that changed, which go to both lists, or that
       ''' disappeared.
       ''' </summary>
       Private Sub lProjectUpdateGetChangedRelations(ByRef collNewProcesses As CD_ProcessColl, _
                                                     ByRef collRemovedProcessRels As Collection, _
                                                     ByRef collNewProcessRels As Collection, _
                                                     ByRef oNewData As CD_Data)
           ' changed relations between new and del processes will still be removed/added and not updated (don't know why...)
           Dim nStep As Integer
           Try
               nStep = 1
               Dim oNewProcessRel As CDR_Process
               Dim oProcessRel As CDR_Process
               For Each oNewProcessRel In oNewData.colProcessRelations
                   oProcessRel = oCDAta.GetProcessRelationByID(oNewProcessRel.sOID)
                   If oProcessRel Is Nothing Then
                       ' relation is new?
                       If oNewProcessRel.eRelationType <> enumRelation.REL_SameProcessInVariant Or _
                          collNewProcesses.IsItem(oNewProcessRel.oIn.sOID) Or _
                          collNewProcesses.IsItem(oNewProcessRel.oOut.sOID) Then
                           ' new proc. relation?
                           collNewProcessRels.Add(oNewProcessRel)
                       ElseIf oNewProcessRel.eRelationType = enumRelation.REL_SameProcessInVariant Then
                           ' if a sameProcess relation is new, compare with other existing
                           ' same proc. relations (by RealOID) to ensure that no doubles are created
                           If oCDAta.GetProductVariantByNumber(oNewProcessRel.oIn.oProductVariant.lSequenceNumber).GetProcessFromRealOID(oNewProcessRel.oIn.sOIDReal) Is Nothing Or _
                              oCDAta.GetProductVariantByNumber(oNewProcessRel.oOut.oProductVariant.lSequenceNumber).GetProcessFromRealOID(oNewProcessRel.oOut.sOIDReal) Is Nothing Then
                               ' Added when either end's real OID has no process in the current
                               ' variant with the same sequence number. If both ends already
                               ' exist, the relation is a duplicate of a present one and is
                               ' skipped.
                               collNewProcessRels.Add(oNewProcessRel)
                           End If
                       End If
                   End If
               Next
               nStep = 2
               ' removed relations: those that are not new or exist anymore
               Dim oCDDataProcessRel As CDR_Process
               For Each oCDDataProcessRel In oCDAta.colProcessRelations
                   oNewProcessRel = oNewData.GetProcessRelationByID(oCDDataProcessRel.sOID)
                   If Not oNewProcessRel Is Nothing Then
                       ' relation not new? check if changed
                       nStep = 3
                       If oNewProcessRel.oIn.sOID <> oCDDataProcessRel.oIn.sOID Or _
                          oNewProcessRel.oOut.sOID <> oCDDataProcessRel.oOut.sOID Or _
                          oNewProcessRel.eRelationType <> oCDDataProcessRel.eRelationType Then
                           ' changed relation?
                           collRemovedProcessRels.Add(oCDDataProcessRel)
                           collNewProcessRels.Add(oNewProcessRel)
                       End If
                   Else ' relation not new? just remove that one
                       ' relation removed or no longer valid (because process was deleted)?
                       nStep = 4
                       ' And binds tighter than Or here. The block runs for every relation that is
                       ' not a same-process relation, and for same-process relations whose OID
                       ' lacks the SAMEPROC prefix. Missing SAMEPROC-keyed relations are neither
                       ' removed nor cleaned up.
                       If Not oCDataMan.IsSameProcID(oCDDataProcessRel.sOID()) And oCDDataProcessRel.eRelationType = enumRelation.REL_SameProcessInVariant Or _
                          oCDDataProcessRel.eRelationType <> enumRelation.REL_SameProcessInVariant Then
                           ' In this branch both ends share one real OID. Every same-process
                           ' relation in the reload that links that real OID to itself is removed,
                           ' instead of the current relation being removed.
                           If oCDDataProcessRel.eRelationType = enumRelation.REL_SameProcessInVariant And oCDDataProcessRel.oIn.sOIDReal = oCDDataProcessRel.oOut.sOIDReal Then
                               ' if we deal with the remaining 1 key-temp-id which has no real id yet, remove all
                               ' other not needed keys
                               For Each oProcessRel In oNewData.colProcessRelations
                                   If oProcessRel.oIn.sOIDReal = oCDDataProcessRel.oIn.sOIDReal And oProcessRel.oOut.sOIDReal = oCDDataProcessRel.oIn.sOIDReal And oProcessRel.eRelationType = enumRelation.REL_SameProcessInVariant Then
                                       oNewData.colProcessRelations.Remove(oProcessRel.sOID)
                                   End If
                               Next
                           Else
                               collRemovedProcessRels.Add(oCDDataProcessRel)
                           End If
                       End If
                   End If
               Next
           Catch ex As Exception
               Throw New Exception(gFPrint("CE5_DataManager::lProjectUpdateGetChangedRelations Step %1", nStep), ex)
           End Try
       End Sub

       ''' <summary>
       ''' Applies the relation diff to oCDAta. Removed relations go first, and each removal
       ''' refreshes the view of its out-process. New relations are rebuilt between the matching
       ''' oCDAta processes; relations with a missing end are skipped.
       ''' </summary>
       Private Sub lProjectUpdateRelations(ByRef collRemovedProcessRels As Collection, ByRef collNewProcessRels As Collection)
           Dim nStep As Integer : nStep = 1
           Try
               nStep = 10
               Dim oNewProcessRel As CDR_Process
               Dim oProcessRel As CDR_Process
               Dim oProc1 As CD_Process
               Dim oProc2 As CD_Process

               If collRemovedProcessRels.Count = 0 And _
                  collNewProcessRels.Count = 0 _
               Then
                   Exit Sub
               End If

               nStep = 20
               For Each oNewProcessRel In collRemovedProcessRels
                   oCViewController.Submit(oNewProcessRel.oOut, enumHint.H_UPDATE)
                   oNewProcessRel.RemoveFromAll()
               Next
               nStep = 30
               For Each oProcessRel In collNewProcessRels
                   If Not oProcessRel.oIn Is Nothing AndAlso Not oProcessRel.oOut Is Nothing Then ' can be that in sameprocessmode the workplace is wrong because it was changed, because it was deleted...
                       ' The processes are looked up again in oCDAta by OID, so new relations link
                       ' the live objects rather than the copies in the scratch data.
                       oProc1 = oCDAta.GetObjFromOID(oProcessRel.oIn.sOID)
                       oProc2 = oCDAta.GetObjFromOID(oProcessRel.oOut.sOID)
                       If Not oProc1 Is Nothing AndAlso Not oProc2 Is Nothing Then
                           oCViewController.Submit(oProc2, enumHint.H_UPDATE)
                           ' Assembly relations go through AddAssemblyProcessRelation; all other
                           ' types go through AddProcessRelation with their own relation type.
                           If oProcessRel.eRelationType = enumRelation.REL_AssemblyRelation Then
                               oCDAta.AddAssemblyProcessRelation(oProcessRel.sOID, _
                                oProcessRel.sOIDRealForTSA, _
                                oProc1, oProc2, enumRelation.REL_AssemblyRelation, False)
                           Else
                               oCDAta.AddProcessRelation(oProcessRel.sOID, _
                                oProcessRel.sOIDRealForTSA, _
                                oProc1, oProc2, oProcessRel.eRelationType, False)
                           End If
                       End If
                   End If

               Next
           Catch ex As Exception
               Throw New Exception(gFPrint("CE5_DataManager::lProjectUpdateRelations Step %1", nStep), ex)
           End Try
       End Sub

       ''' <summary>
       ''' Returns RV_TRUE when anything changed, RV_FALSE when the reload matched the model, and
       ''' RV_UNDO when loading failed, the user cancelled the result dialog, or an exception
       ''' occurred.
       ''' </summary>
       Public Function ProjectUpdate() As enumReturnValue
           Dim nStep As Integer : nStep = 1
           Try
               oCApp.ShowProgress(True, 10, TT("Updating Processes"), 0, 100, TT("Loading Processes..."))

               Dim oCDNewProcs As New CD_ProcessColl
               Dim oCDDelProcs As New CD_ProcessColl
               Dim oCDUpdProcs As New CD_ProcessColl
               Dim oCDUpdRelProcs As New CD_ProcessColl
               Dim collRemovedProcessRels As New Collection
               Dim collNewProcessRels As New Collection
               Dim bEmptyVariantDeleted As Boolean = False
               ProjectUpdate = enumReturnValue.RV_FALSE

               'as CD_data cant be cloned, it's better to fill a newly created CD_data with 
               'the product variants and processes of the loaded project and delete the 
               'processes until all PVs are empty and then delete the PVs
               Dim oCDNewData As New CD_Data
               ' The scratch data starts with cloned product variants, so UpdateProject can fill
               ' and prune them without touching the live variants.
               For Each oCDPV As CD_ProductVariant In oCDAta.colProductVariant
                   Dim oCDNewPV As CD_ProductVariant = oCDPV.Clone
                   oCDNewData.colProductVariant.AddReference(oCDNewPV)
               Next

               ' Removes items from the front until the list is empty. Stations flagged by this
               ' update then start from a clean list, which UpdateWPWithChangedProcTimes uses
               ' later.
               While oCDAta.colWPWithChangedProcessTimes.Count > 0
                   oCDAta.colWPWithChangedProcessTimes.Remove(1)
               End While

               'get data from e5
               ' fill oNewData
               If Not m_oClient.UpdateProject(oCDNewData, oCDNewProcs) Then
                   oCApp.ShowProgress(False, 100)
                   ProjectUpdate = enumReturnValue.RV_UNDO
                   Exit Function
               End If

               oCApp.ShowProgress(True, 50, TT("IUpdating Processes"), 0, 100, TT("Processing Data..."))
               ' Relations are diffed before processes are merged, and applied after. The
               ' processes added or removed in between are what lProjectUpdateRelations later
               ' resolves against.
               lProjectUpdateGetChangedRelations(oCDNewProcs, collRemovedProcessRels, collNewProcessRels, oCDNewData)
               lProjectUpdateProcesses(oCDNewProcs, oCDDelProcs, oCDUpdProcs, oCDNewData)
               lProjectUpdateRelations(collRemovedProcessRels, collNewProcessRels)
               nStep = 50
               lProjectUpdate_DoStatistics(collNewProcessRels, collRemovedProcessRels, oCDNewProcs, oCDDelProcs, oCDUpdRelProcs)
               ' With advanced material planning, the first new or, failing that, the first
               ' updated process serves as the manually moved process while the attributes are
               ' rebuilt. It is cleared again after the dialog.
               If oFeature.IsAdvMatPlan Then
                   If oCViewController.ManuallyMovedProcess Is Nothing Then
                       If oCDNewProcs.Count > 0 Then
                           oCViewController.ManuallyMovedProcess = oCDNewProcs(1)
                       ElseIf oCDUpdProcs.Count > 0 Then
                           oCViewController.ManuallyMovedProcess = oCDUpdProcs(1)
                       End If
                   End If
               End If

               nStep = 51
               ' Master flags of the material planning are rebuilt for the whole model after the
               ' merge, according to the active logistics mode; LP_NONE needs nothing.
               Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning

                   Case enumLogisticsPlanning.LP_NONE

                   Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                       For Each oCDProdV As CD_ProductVariant In oCDAta.colProductVariant
                           For Each oCDProcess As CD_Process In oCDProdV.collProcessGraph
                               m_oClient.InitMaterialPlanningAttributesForSameProcsMode(oCDProcess)
                           Next
                       Next
                       oCDAta.SetMatPlanningFlagsInMatRelations()

                   Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS
                       ' if loaded from e5 we have to get the corresponding processes for the button process navigation
                       m_oClient.InitMaterialPlanningAttributesForSamePartsMode()

                   Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                       m_oClient.InitMaterialPlanningAttributesForSamePartsModeInStation()

                   Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                       m_oClient.InitMaterialPlanningAttributesForSamePartsModeInMaterialArea()

               End Select

               nStep = 80
               If oCDAta.colWPWithChangedProcessTimes.Count > 0 Then
                   m_oClient.UpdateWPWithChangedProcTimes()
               End If

               nStep = 90
               ' Variants emptied by the deletions are removed, and that alone counts as a change
               ' for the return value.
               bEmptyVariantDeleted = oCDAta.RemoveEmptyProductVariants(True)

               'show dialog with loaded processes
               oCApp.ShowProgress(False, 100)
               Dim dlg As New dlgLoadedProcessses()
               dlg.LoadData(oCDNewProcs, oCDDelProcs, oCDUpdProcs, oCDUpdRelProcs)
               gShowDialog(dlg)

               ' The dialog is shown after the model has already been changed. A "CANCEL" tag only
               ' makes this method return RV_UNDO.
               If Len(dlg.Tag) > 0 Then
                   If dlg.Tag = "CANCEL" Then
                       dlg.Close()
                       ProjectUpdate = enumReturnValue.RV_UNDO
                       Exit Function
                   End If
               End If
               dlg.Close()

               If oFeature.IsAdvMatPlan Then
                   oCViewController.ManuallyMovedProcess = Nothing
               End If

               If oCDNewProcs.Count > 0 Or _
                  oCDDelProcs.Count > 0 Or _
                  oCDUpdProcs.Count > 0 Or _
                  collRemovedProcessRels.Count > 0 Or _
                  collNewProcessRels.Count > 0 Or _
                  bEmptyVariantDeleted Then
                   ProjectUpdate = enumReturnValue.RV_TRUE
               Else
                   ProjectUpdate = enumReturnValue.RV_FALSE
               End If
           Catch ex As Exception
               ' we cancel everything
               If Not TypeOf ex Is CE_InitAppException Then
                   gReportErrorEx(New Exception(gFPrint("CE5_DataManager::ProjectUpdate Step %1", nStep), ex))
               End If
               MsgBox(TT("The processes have not been reloaded."))
               ProjectUpdate = enumReturnValue.RV_UNDO
           End Try
       End Function

       ''' <summary>
       ''' Collects the processes that were touched only through relation changes: each end of a new
       ''' or removed relation that is neither new, deleted nor already listed. The IsItem checks
       ''' keep each process in the list once.
       ''' </summary>
       Private Sub lProjectUpdate_DoStatistics(ByRef collNewProcessRels As Collection, ByRef collRemovedProcessRels As Collection, ByRef collNewProcesses As CD_ProcessColl, ByRef collDelProcesses As CD_ProcessColl, ByRef collUpdRelProcesses As CD_ProcessColl)
           Dim oCDNewProcessRel As CDR_Process
           Dim oProc1 As CD_Process
           Dim oProc2 As CD_Process
           Dim oCDProcessRel As CDR_Process
           For Each oCDNewProcessRel In collNewProcessRels
               oProc1 = oCDNewProcessRel.oIn
               oProc2 = oCDNewProcessRel.oOut
               If collNewProcesses.IsItem(oProc1.sOID) = False And _
                  collDelProcesses.IsItem(oProc1.sOID) = False And _
                  collUpdRelProcesses.IsItem(oProc1.sOID) = False Then
                   collUpdRelProcesses.AddReference(oProc1)
               End If
               If collNewProcesses.IsItem(oProc2.sOID) = False And _
                  collDelProcesses.IsItem(oProc2.sOID) = False And _
                  collUpdRelProcesses.IsItem(oProc2.sOID) = False Then
                   collUpdRelProcesses.AddReference(oProc2)
               End If
           Next

           For Each oCDProcessRel In collRemovedProcessRels
               oProc1 = oCDProcessRel.oIn
               oProc2 = oCDProcessRel.oOut
               If collNewProcesses.IsItem(oProc1.sOID) = False And _
                  collDelProcesses.IsItem(oProc1.sOID) = False And _
                  collUpdRelProcesses.IsItem(oProc1.sOID) = False Then
                   collUpdRelProcesses.AddReference(oProc1)
               End If
               If collNewProcesses.IsItem(oProc2.sOID) = False And _
                  collDelProcesses.IsItem(oProc2.sOID) = False And _
                  collUpdRelProcesses.IsItem(oProc2.sOID) = False Then
                   collUpdRelProcesses.AddReference(oProc2)
               End If
           Next

       End Sub

	''' <summary>
	''' Keeps a clone of oCDAta as the backup, but only when the line has stations. The clone is
	''' made before the previous backup is torn down. Without stations or data, the backup reference
	''' is cleared and False is returned.
	''' </summary>
	Public Function Store_oCData() As Boolean
           If Not oCDAta Is Nothing Then
               If oCDAta.oLine.collStations.Count > 0 Then
                   Dim oCLinetmp As CD_Data
                   oCLinetmp = oCDAta.Clone
                   Store_oCData = True
                   'Sichern der aktuellen Balancingdaten in separater Kolline
                   If Not m_oCData Is Nothing Then
                       m_oCData.TearDown()
                   End If
                   m_oCData = oCLinetmp
               Else
                   Store_oCData = False
                   m_oCData = Nothing
               End If
           Else
               Store_oCData = False
               m_oCData = Nothing
           End If
	End Function
	''' <summary>
	''' Returns the stored backup instance itself, or Nothing when none exists.
	''' </summary>
	Public Function GetDataBackup() As CD_Data
           GetDataBackup = m_oCData
	End Function
	''' <summary>
	''' Tears down any backup and returns True in every case.
	''' </summary>
	Public Function DeleteDataBackup() As Boolean
           If Not m_oCData Is Nothing Then
               m_oCData.TearDown()
           End If
           m_oCData = Nothing
           DeleteDataBackup = True
	End Function
	Public Sub IsTempIdInDataBackup()
		Dim oCDStation As CD_Station
		Dim oCDWorkPlace As CD_Workplace
		Dim oCDRelProcessWorkplace As CDR_ProcessWorkplace
		Dim oCDRelWorkPlaceProcessList As CD_RelPWList
	End Sub

	'----- properties

	Friend Function GetTempInternalID() As String
		' Per-instance counter, like GetTempOID. It uses the same "TEMP_ID_" prefix, so IsTempID
		' and IsTempInternalProcID accept the same strings.
		Static lTempInternalIDCounter As Integer
		lTempInternalIDCounter = lTempInternalIDCounter + 1
           GetTempInternalID = GetTempInternalIDPrefix() & VB6.Format(lTempInternalIDCounter, "000000")
	End Function
	Friend Function GetTempInternalIDPrefix() As String
		GetTempInternalIDPrefix = "TEMP_ID_"
	End Function
	''' <summary>
	''' Finds the highest numeric internal ID in the process's variant and assigns the next one;
	''' empty and temporary IDs are skipped. Example: "3", "7" and "TEMP_ID_000002" give "8", and a
	''' variant without numeric IDs gives "1". Every non-temporary ID must convert with CShort.
	''' </summary>
	Public Function MakeInternalProcessID(ByRef oProcess As CD_Process) As String
		Dim lLastFreeNumber As Integer
           Dim oProc As CD_Process
		For Each oProc In oProcess.oProductVariant.collProcessGraph
			If IsTempInternalProcID(oProc.sInternalID) = False Then
				If CShort(oProc.sInternalID) > lLastFreeNumber Then
					lLastFreeNumber = CShort(oProc.sInternalID)
				End If
			End If
		Next oProc
		lLastFreeNumber = lLastFreeNumber + 1
		oProcess.sInternalID = CStr(lLastFreeNumber)
	End Function

	Friend Function IsTempInternalProcID(ByVal sString As String) As Boolean
		Dim lLenPrefix As Integer
           ' Empty counts as temporary, so a process without an internal ID is ignored by
           ' MakeInternalProcessID.
           If Len(sString) = 0 Then
               IsTempInternalProcID = True
               Exit Function
           End If
           lLenPrefix = Len(GetTempInternalIDPrefix())
           If UCase(Left(sString, lLenPrefix)) = UCase(Left(GetTempInternalIDPrefix(), lLenPrefix)) Then
               IsTempInternalProcID = True
           Else
               IsTempInternalProcID = False
           End If
       End Function

       Public Function GetVialeVersionFromDB() As String
           GetVialeVersionFromDB = m_oClient.GetVialeVersionFromDB()
       End Function

       Public Function GetNewLockedAreaID() As String
           ' Numbers for locked areas carry no prefix. The fourth call gives "00004", and numbers
           ' above 99999 simply grow longer.
           Static lNewLockedAreaIDCounter As Integer
           lNewLockedAreaIDCounter = lNewLockedAreaIDCounter + 1
           GetNewLockedAreaID = VB6.Format(lNewLockedAreaIDCounter, "00000")
       End Function
   End Class
