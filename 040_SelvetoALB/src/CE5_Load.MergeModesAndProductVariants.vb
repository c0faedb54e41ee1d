' Keeps material-planning data consistent after product variants or processes are added or
' changed. Duplicate material relations and identical processes are grouped under one master each,
' so that only the master carries a visible container or master process. New product variants are
' loaded from relations or taken over as duplicates, with progress shown and status kept on the
' parent connection. Workplaces are reorganized after process times change. The flag
' oCDAta.bProcessGraphHasChanged is set by UpdateProcessGraphCheckSum and read by
' UpdateWPWithChangedProcTimes, so it links those two methods. Other shared state is read from
' oCDAta: settings, the line's stations and colProductVariant.
Option Strict Off
Option Explicit On

Imports ERGOPLANDOIMPLLib

Partial Friend Class CE5_Load
	Implements I_Load

	''' <summary>
	''' eLogisticsPlanning picks where to look for another relation with the same material: in the
	''' container area or in the station. The relation found by that lookup is the one demoted. It
	''' loses its container in the area and the outside corner, is hidden in both, and points at the
	''' current relation of collMatRels as its master.
	''' </summary>
	Public Sub CheckAndMerge(ByRef collMatRels As CD_MaterialRelationColl)

        Dim oContainerArea As CD_ContainerArea = Nothing
        Dim oMasterMatRelationInContainerArea As CD_MaterialRelation = Nothing

        For Each oMatRelationSameMaterial As CD_MaterialRelation In collMatRels
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                oMasterMatRelationInContainerArea = oMatRelationSameMaterial.GetSameMatRelationInCA()
            ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                oMasterMatRelationInContainerArea = oMatRelationSameMaterial.GetSameMatRelationInStation()
            End If

            If IsSomething(oMasterMatRelationInContainerArea) Then

                ' Reset each time so that a found relation with neither its own area nor an
                ' outside corner does not reuse the area from the previous item.
                oContainerArea = Nothing
                'Get the ContainerArea of MatRelation in ContainerArea
                If Not oMasterMatRelationInContainerArea.oContainerArea Is Nothing Then
                    oContainerArea = oMasterMatRelationInContainerArea.oContainerArea
                ElseIf Not oMasterMatRelationInContainerArea.oOutsideCorner Is Nothing Then
                    oContainerArea = oMasterMatRelationInContainerArea.oOutsideCorner.oContainerArea
                End If

                If IsSomething(oContainerArea) Then

                    ' The container is removed by OID from both the area and the area's outside
                    ' corner, so it disappears from both views.
                    oContainerArea.RemoveContainer(oMasterMatRelationInContainerArea.sOID)
                    oContainerArea.oOutsideCorner.RemoveContainer(oMasterMatRelationInContainerArea.sOID)
                    ' The demoted relation stays reachable through the area's duplicate list even
                    ' though it no longer has a container there.
                    oContainerArea.collDupMatRelation.AddReference(oMasterMatRelationInContainerArea)
                    oMasterMatRelationInContainerArea.sMasterMatRelationOID = oMatRelationSameMaterial.sOID
                    oMasterMatRelationInContainerArea.bContainerIsVisible = False
                    oMasterMatRelationInContainerArea.bContainerIsVisibleInOC = False
                    oMasterMatRelationInContainerArea.bIsMasterForMaterialPlanning = False
                    oMasterMatRelationInContainerArea.bUseMasterForMaterialPlanning = True

                End If
            End If
        Next
	End Sub

    ''' <summary>
    ''' Delegates to every workplace of every station on the line; the per-workplace logic lives in
    ''' CD_Workplace.
    ''' </summary>
    Private Sub RepairMultiCycleLimit()

        For Each oStation As CD_Station In oCDAta.oLine.collStations
            For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
                oWorkPlace.RepairMultiCycleLimit()
            Next
        Next
    End Sub

	''' <summary>
	''' The first block handles only new processes. If identical processes exist and none of them is
	''' yet flagged as master, the main-variant process becomes master, or else the first same
	''' process; otherwise the new process becomes a user. Without identical processes the new
	''' process is its own master. The second block runs for every call and forces the master flags
	''' again on the resolved master. The function always returns True.
	''' </summary>
	Public Function InitMaterialPlanningAttributesForSameProcsMode(ByRef oProcess As CD_Process) As Boolean Implements I_Load.InitMaterialPlanningAttributesForSameProcsMode

        Dim bWasMasterProcessForMatPlanning As Boolean = False
        Dim oCurProcess As CD_Process = Nothing
        Dim oMasterProcess As CD_Process = Nothing
        Dim CollProcs As CD_ProcessColl = Nothing

        CollProcs = oProcess.GetAllSameProcs()

        ' has to be handled as new process

        If oProcess.bIsNew Then

            If oProcess.HasIdenticalProcess(Nothing) Then
                bWasMasterProcessForMatPlanning = False
                ' If several same processes belong to a main variant, the last one in the loop
                ' wins.
                For Each oCurProcess In CollProcs
                    If oCurProcess.bIsMasterProcessForMaterialPlanning Then
                        bWasMasterProcessForMatPlanning = True
                    End If
                    If oCurProcess.oProductVariant.bMainVariant Then
                        oMasterProcess = oCurProcess
                    End If
                Next
                If Not bWasMasterProcessForMatPlanning Then

                    If oMasterProcess Is Nothing Then
                        ' Collections here are 1-based; this relies on GetAllSameProcs returning
                        ' at least one process whenever identical processes exist.
                        oMasterProcess = CollProcs(1)
                    End If
                    oMasterProcess.bIsMasterProcessForMaterialPlanning = True
                    oMasterProcess.bUseMasterProcessForMaterialPlanning = False
                Else
                    oProcess.bIsMasterProcessForMaterialPlanning = False
                    oProcess.bUseMasterProcessForMaterialPlanning = True
                End If

            Else
                oProcess.bIsMasterProcessForMaterialPlanning = True
                oProcess.bUseMasterProcessForMaterialPlanning = False
            End If
        End If

        If oProcess.HasIdenticalProcess(Nothing) Then

            ' A master already recorded for the group takes precedence; the first same process is
            ' only the fallback.
            oMasterProcess = oProcess.GetMasterProcessForMatPlanning()

            If oMasterProcess Is Nothing Then
                oMasterProcess = CollProcs(1)
            End If
            oMasterProcess.bIsMasterProcessForMaterialPlanning = True
            oMasterProcess.bUseMasterProcessForMaterialPlanning = False

        Else
            oProcess.bIsMasterProcessForMaterialPlanning = True
            oProcess.bUseMasterProcessForMaterialPlanning = False

        End If

		Return True
	End Function

	''' <summary>
	''' Walks every relation of every process of every variant and keeps one master per material
	''' number, using MasterMaterialColl as the registry. The first container relation flagged as
	''' master for a material stays master. Later ones are demoted, unfixed and pointed at the
	''' relation the registered material references. Relations already marked as users are resolved
	''' right away or deferred.
	''' </summary>
	Public Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean Implements I_Load.InitMaterialPlanningAttributesForSamePartsMode

        Dim MasterMaterialColl As New CD_MaterialColl
		Dim MatRelationColl As CD_MaterialRelationColl
		Dim DupMatRelColl As New CD_MaterialRelationColl
		MatRelationColl = New CD_MaterialRelationColl
        Dim oMatRelation As CD_MaterialRelation = Nothing
        Dim oProc As CD_Process = Nothing
        Dim oPV As CD_ProductVariant = Nothing

		For Each oPV In oCDAta.colProductVariant
			For Each oProc In oPV.collProcessGraph
				' The first pass over a process's relations registers or demotes masters before
				' the second pass over the same process resolves its users.
				For Each oMatRelation In oProc.oContainerBunch.collMaterialRelation
					If oMatRelation.bIsMasterForMaterialPlanning Then
						If oMatRelation.bIsContainer() Then
							If MasterMaterialColl.IsItemByMaterialNumber(oMatRelation.oMaterial.sNumber) Then
								oMatRelation.bIsMasterForMaterialPlanning = False
								oMatRelation.bUseMasterForMaterialPlanning = True
								oMatRelation.bFixPos = False
								oMatRelation.bFixSide = False
								oMatRelation.sMasterMatRelationOID = MasterMaterialColl.ItemByMaterialNumber(oMatRelation.oMaterial.sNumber).oMaterialRelation.sOID()
							Else
								MasterMaterialColl.AddReference(oMatRelation.oMaterial)
							End If
						End If
					End If
				Next

				' A user whose master only appears in a later process cannot be resolved yet, so
				' it goes to DupMatRelColl and is handled after all variants are walked.
				For Each oMatRelation In oProc.oContainerBunch.collMaterialRelation
					If oMatRelation.bUseMasterForMaterialPlanning Then
						If MasterMaterialColl.IsItemByMaterialNumber(oMatRelation.oMaterial.sNumber) Then
							oMatRelation.sMasterMatRelationOID = MasterMaterialColl.ItemByMaterialNumber(oMatRelation.oMaterial.sNumber).oMaterialRelation.sOID()
						Else
                            DupMatRelColl.AddReference(oMatRelation)
						End If
					End If
				Next
			Next
		Next

		' Drains the deferred list one item at a time. Example: R1 and R2 both use material M and
		' no master for M was found. R1 is promoted and registered, and R2 then finds M and is
		' pointed at R1's master.
		While DupMatRelColl.Count > 0
            oMatRelation = DupMatRelColl.Item(1)
            ' Removing the item by OID shrinks the list each pass; without this the loop would not
            ' end.
            DupMatRelColl.Remove(oMatRelation.sOID)
			If MasterMaterialColl.IsItemByMaterialNumber(oMatRelation.oMaterial.sNumber) Then
                oMatRelation.bUseMasterForMaterialPlanning = True
                oMatRelation.bIsMasterForMaterialPlanning = False
                oMatRelation.bFixPos = False
                oMatRelation.bFixSide = False
                oMatRelation.sMasterMatRelationOID = MasterMaterialColl.ItemByMaterialNumber(oMatRelation.oMaterial.sNumber).oMaterialRelation.sOID()
			Else
                ' No master exists for this material, so this deferred user becomes the master and
                ' clears its master OID.
                oMatRelation.bIsMasterForMaterialPlanning = True
                oMatRelation.bUseMasterForMaterialPlanning = False
                oMatRelation.sMasterMatRelationOID = ""
                MasterMaterialColl.AddReference(oMatRelation.oMaterial)
				' A new master without an area gets a container only if its process sits on a
				' workplace, because the station and the area side are reached through that
				' workplace.
				If oMatRelation.oContainerArea Is Nothing And IsSomething(oMatRelation.oContainerBunch.oProcess.oWorkplace) Then
                    oMatRelation.bFixPos = False
                    oMatRelation.bFixSide = False
                    ' The position is zeroed before the relation is added to the area on the
                    ' workplace's side. CalcContainerPositions then lays out the area, and the
                    ' view is told to redraw it.
                    oMatRelation.pGeometry.X = 0
                    oMatRelation.pGeometry.Y = 0
                    oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.oContainerBunch.oProcess.oWorkplace.eContainerAreaSide).AddMatRel(oMatRelation, False, True, True, True, True, True, True)
                    oMatRelation.oContainerArea.CalcContainerPositions()
                    oCViewController.Submit(oMatRelation.oContainerArea, enumHint.H_UPDATE)
				End If
			End If
		End While

		' The working collections are emptied and released before returning; the function always
		' returns True.
		If IsSomething(MasterMaterialColl) Then
			MasterMaterialColl.RemoveAll()
			MasterMaterialColl = Nothing
		End If
		If IsSomething(MatRelationColl) Then
			MatRelationColl.RemoveAll()
			MatRelationColl = Nothing
		End If
		If IsSomething(DupMatRelColl) Then
			DupMatRelColl.RemoveAll()
			DupMatRelColl = Nothing
		End If

        Return True
    End Function

    ''' <summary>
    ''' Deleting empty stations is switched off while processes are reorganized and the saved value
    ''' is put back afterwards. If the whole process graph changed, every workplace is reorganized.
    ''' Otherwise only those whose sOIDReal appears in colWPWithChangedProcessTimes are reorganized.
    ''' The function always returns True.
    ''' </summary>
    Public Function UpdateWPWithChangedProcTimes() As Boolean Implements I_Load.UpdateWPWithChangedProcTimes

		Dim i As Integer
		Dim bSavedDeleteEmptyStations As Boolean
		Dim nNumberChangedTimesWp As Integer

		bSavedDeleteEmptyStations = oGlobalSettings.bDeleteEmptyStationsValue
		oGlobalSettings.bDeleteEmptyStationsValue = False

		'ReorganizeProcesses where process times have changed
        If oCDAta.bProcessGraphHasChanged Then
            For Each oStation As CD_Station In oCDAta.oLine.collStations
                For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
                    oWorkPlace.ReorganizeProcesses(-1)
                Next
            Next

            oCDAta.SetDirty(True)
        Else
            'any process time has been changed via Property Dialog
            nNumberChangedTimesWp = oCDAta.colWPWithChangedProcessTimes.Count
            If nNumberChangedTimesWp > 0 Then
                ' Each listed OID is compared against every workplace on the line; the list is
                ' 1-based. The data is marked dirty once per listed entry.
                For i = 1 To nNumberChangedTimesWp
                    For Each oStation As CD_Station In oCDAta.oLine.collStations
                        For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
                            If (oCDAta.colWPWithChangedProcessTimes.Item(i) = oWorkPlace.sOIDReal()) Then
                                oWorkPlace.ReorganizeProcesses(-1)
                            End If
                        Next
                    Next
                    oCDAta.SetDirty(True)
                Next
            End If

        End If

        oGlobalSettings.bDeleteEmptyStationsValue = bSavedDeleteEmptyStations

        Return True
    End Function

	''' <summary>
	''' Creates one process per relation, using 0 to 75 percent of the progress bar, and then adds
	''' the variant to colProductVariant. After that it loads the process graph and runs
	''' InitAfterLoad. The variant is not added if no process was created. It stays added even when
	''' the data dialog does not return RV_TRUE, which only turns the result to False.
	''' </summary>
	Public Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean Implements I_Load.AddProductVariant

        Dim bReturnValue As Boolean = False
        Dim nProgress As Integer
        Dim E5RelColl As List(Of CE5_Relation)
        Dim nMaxCount As Integer = 0
        Dim nIndex As Integer = 0
        Dim E5Rel As CE5_Relation

        Try

            oCApp.SetHourglass(True)
            m_oParent.eE5Status = enumE5ConnectionStatus.SS_ADD_MODEL

            bReturnValue = True
            E5RelColl = m_LoadProductVariant.GetRelationsToProcesses(oProductVariant)

            nMaxCount = E5RelColl.Count
            For nIndex = 0 To nMaxCount - 1
                ' Example: with 4 relations, index 2 gives CInt(0.5 * 75) = CInt(37.5) = 38 under
                ' banker's rounding. An empty list skips the loop, so there is no division by
                ' zero.
                nProgress = CInt((nIndex / nMaxCount) * 75)
                oCApp.ShowProgress(True, nProgress, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Processes"), -10)
                E5Rel = E5RelColl.Item(nIndex)
                CreateProcess(E5Rel.bdoTarget, E5Rel.bdoRelation, oProductVariant, False)
            Next

            If oProductVariant.collProcessGraph.Count = 0 Then
                MsgBox(TT("In the chosen product variant no processes could be loaded.") & vbCrLf & TT("Therefore this product variant cannot be added to the balancing!"))
                bReturnValue = False
                ' The jump stays inside the Try block, so Finally still resets the status and
                ' hides the progress.
                GoTo ERROR_LABEL
            End If

            'add the ProductVariant to the collection
            oCDAta.colProductVariant.AddReference(oProductVariant)

            oCApp.ShowProgress(True, 80, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"), -10)
            'load material info and process times
            LoadProcessGraph(oProductVariant)

            'Init RO general
            oCApp.ShowProgress(True, 95, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"), -10)
            InitAfterLoad(oProductVariant)

            oCApp.ShowProgress(True, 100, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"), -10)

            'ShowProductVariantDataDlg to add more Info e.g. multiplication factor
            If Not oCDAta.ShowProductVariantDataDlg(True) = enumReturnValue.RV_TRUE Then bReturnValue = False

            bReturnValue = bReturnValue

ERROR_LABEL:
        Finally
            m_oParent.eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION
            oCApp.ShowProgress(False, 1, "", 0, 0, "", "", -10)
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Gives the new variant a sequence number and reads its workplace and process plan by OID. It
    ''' stops if the plan has no "nodes" children. Processes are not created here: collProcessGraph
    ''' must already be filled, or the variant is refused. E5Step records the last stage reached,
    ''' and the error report includes it.
    ''' </summary>
    Public Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, ByRef oOldProductVariant As CD_ProductVariant) As Boolean Implements I_Load.AddDuplicateProductVariant

        Dim oWorkplace As DOWorkplace
        Dim oProcessPlan As DOProjectRoot
        Dim iEnum As IEPEnumBaseDataObject
        Dim oProjectRoot As DOProjectRoot
        Dim E5Step As Short = 0
        Dim nIndex As Integer = 0
        Dim nMaxCount As Integer

        On Error GoTo ErrorHandler

        oCApp.SetHourglass(True)
        m_oParent.eE5Status = enumE5ConnectionStatus.SS_ADD_MODEL

        oNewProductVariant.lSequenceNumber = oCDAta.GetNewProductVariantNumber()

        E5Step = 1
        oWorkplace = CType(m_oParent.oQueryMachine.GetObjectById(oNewProductVariant.sOIDReal), DOWorkplace)

        oProcessPlan = CType(m_oParent.oQueryMachine.GetObjectById(oNewProductVariant.sOIDProcPlan), DOProjectRoot)

        E5Step = 2
        iEnum = CType(oProcessPlan.GetChildren("nodes"), IEPEnumBaseDataObject)

        If (iEnum Is Nothing) Then
            MsgBox(TT("Workplace has no processes!") & vbCrLf & TT("The product variant cannot be added."), MsgBoxStyle.OkOnly, TT("Add product variant"))
            AddDuplicateProductVariant = False
            GoTo ERR_LABEL
        End If

        E5Step = 3
        nMaxCount = iEnum.GetCount()

        nIndex = 0
        E5Step = 4
        oProjectRoot = CType(iEnum.GetSingleNext(), DOProjectRoot)

        'error handling if no processes are read
        If oNewProductVariant.collProcessGraph.Count = 0 Then

            MsgBox(TT("In the chosen product variant no processes could be loaded.") & vbCrLf & TT("Therefore this product variant cannot be added to the balancing!"))
            ' The return value was never set on this path, so the function returns its default
            ' False.
            GoTo ERR_LABEL

        End If


        'add the ProductVariant to the collection
        oCDAta.colProductVariant.AddReference(oNewProductVariant)

        oCApp.ShowProgress(True, 80, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"))
        'load material info and process times
        LoadProcessGraph(oNewProductVariant)

        'Init RO general
        oCApp.ShowProgress(True, 95, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"))
        InitAfterLoad(oNewProductVariant)

        oCApp.ShowProgress(True, 100, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"))

        oCApp.ShowProgress(False, 1)

        AddDuplicateProductVariant = True

' Every exit path ends here, so the connection status is always reset before leaving.
ExitFunction:
        m_oParent.eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION
        oCApp.ShowProgress(False, 1)
        Exit Function

ErrorHandler:

        ' A nonzero Err.Number means a run-time error led here; the error is reported with the
        ' stage and the variant name, and False is returned.
        If Err.Number Then
            gReportError(gFPrint("CE5_Load::AddProductVariants, %1", E5Step), Err.Number, Err.Description & " | " & oNewProductVariant.sName, False, 16, "")
            AddDuplicateProductVariant = False
            oCApp.ShowProgress(False, 1)
            GoTo ExitFunction

        End If
' Reached by explicit jumps for the refusal cases; it resets status and progress and then leaves
' through ExitFunction.
ERR_LABEL:
        m_oParent.eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION
        oCApp.ShowProgress(False, 1)
        GoTo ExitFunction

    End Function

	Public ReadOnly Property oParent() As C_Client Implements I_Load.oParent
		Get
			' Exposes the stored parent as C_Client.
			oParent = CType(m_oParent, C_Client)
		End Get
	End Property

	''' <summary>
	''' With a single variant whose stored checksum is 0, the graph is simply marked as changed.
	''' Otherwise each variant's checksum is recomputed and compared after rounding. Only variants
	''' with a positive stored checksum are checked, and the new rounded value is stored when it
	''' differs. The changed flag then drives full reorganization in UpdateWPWithChangedProcTimes.
	''' </summary>
	Public Sub UpdateProcessGraphCheckSum() Implements I_Load.UpdateProcessGraphCheckSum

		Dim vCheckSum As Double

		If oCDAta.colProductVariant.Count > 0 Then
			'in MF_INITIALIZE_LOAD we cannot check for checksum because no property dialog is reopen will also come because of differing checksum
			'but we need these properties in the next dialog
			'calcul checksum changed and if the property dialog set lProcessGraphCheckSum=0, we don't recalculte checksum.
            If oCDAta.colProductVariant.Count = 1 And oCDAta.colProductVariant.Item(1).lProcessGraphCheckSum = 0 Then
                'Checksum is not calculated when we call this routine follow a CP_LOAD_POST, so we can set checksum to 0 and when we open again the property dialog
                'no message come in this sub, because checksum is always 0. so end user cannot choice changes.
                'ProcessGraphCheckSum property is readonly, so dialog cannot be use for checksum computation.

                oCDAta.bProcessGraphHasChanged = True

            Else

                For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                    vCheckSum = oProductVariant.CalcProcessCheckSum(False)
                    'If the process data timestamp has changed, a message is displayed
                    'Rounding to 0 digit, otherwise pop-up is always opened until RGO information is published in DB
                    If Math.Round(vCheckSum, 0) <> Math.Round(oProductVariant.lProcessGraphCheckSum, 0) _
                        And oProductVariant.lProcessGraphCheckSum > 0 Then
                        oProductVariant.lProcessGraphCheckSum = Math.Round(vCheckSum, 0)
                        oCDAta.bProcessGraphHasChanged = True
                        oCDAta.SetDirty(True)
                    End If
                Next
            End If


        End If

    End Sub

End Class
