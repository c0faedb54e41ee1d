Option Explicit On

Partial Friend Class CD_Data
    Implements _CDDataObject

    ' -----------------------------------------------------------------------------------------------
    ' Method InitMaterialPlanningAttributesForAllProcsNew 
    ' Parameters
    '       (i) bUpdateViews (Boolean)
    ' Returns <- Boolean
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 07.04.06      created
    ' -----------------------------------------------------------------------------------------------
    Public Function InitMaterialPlanningAttributesForAllProcsNew(ByRef bUpdateViews As Boolean) As Boolean

        Dim collMaterials As New CD_MaterialColl
        Dim collMatRelationsMultiMap As New CD_MaterialRelationMultiMap
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oPV As CD_ProductVariant
        Dim oStation As CD_Station


        '===================================================
        '-----Init attributes for material planning
        '===================================================
        For Each oPV In oCDAta.colProductVariant
            For Each oProcess In oPV.collProcessGraph
                ' Processes without a workplace are skipped in every mode and keep whatever
                ' planning flags they had.
                If (oProcess.oWorkplace Is Nothing) = False Then
                    Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                        Case enumLogisticsPlanning.LP_NONE
                            '-----------------------------------------------------
                            '----set all processes as master process
                            '-----------------------------------------------------
                            oProcess.ActivateMaterialNew(bUpdateViews)
                            ' Relation flags are not set in this branch. For LP_NONE and
                            ' LP_USE_MASTER_FOR_SAME_PROCS they are derived from these process
                            ' flags by SetMatPlanningFlagsInMatRelations after the loop.
                            oProcess.bIsMasterProcessForMaterialPlanning = True
                            oProcess.bUseMasterProcessForMaterialPlanning = False
                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                            '================================================================
                            '-----Check if a process with the same materials as the process 
                            '     already exists. If yes -> use for logistics planning
                            '================================================================
                            If oProcess.HasIdenticalProcess(Nothing) = True Then
                                '--------use process for mat-planning, which is in main PV
                                '   if process exists in main PV -> with object OID
                                '   else use first found process
                                If oProcess.oProductVariant.bMainVariant = True Or _
                                   oProcess.sOID.Contains("SAMEPROC") = False Then
                                    oProcess.ActivateMaterialNew(bUpdateViews)
                                    oProcess.bIsMasterProcessForMaterialPlanning = True
                                    oProcess.bUseMasterProcessForMaterialPlanning = False
                                Else
                                    oProcess.DeactivateMaterialNew(bUpdateViews)
                                    oProcess.bIsMasterProcessForMaterialPlanning = False
                                    oProcess.bUseMasterProcessForMaterialPlanning = True
                                End If
                            Else
                                '---------set non-identical processes as master process
                                oProcess.ActivateMaterialNew(bUpdateViews)
                                oProcess.bIsMasterProcessForMaterialPlanning = True
                                oProcess.bUseMasterProcessForMaterialPlanning = False
                            End If
                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                            '-----------------------------------------------------
                            '----set all parts as master if no identical is found
                            '-----------------------------------------------------
                            For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                                If oMaterialRelation.bIsContainer = True Then
                                    ' collMaterials lives for the whole call, so a material number
                                    ' seen in any earlier variant or process makes this container
                                    ' a reference. The key is the material number alone. Example:
                                    ' two containers with the same number in two variants; the one
                                    ' met first in variant order becomes master, and the other
                                    ' gets its sOID in sMasterMatRelationOID.
                                    If collMaterials.IsItemByMaterialNumber(oMaterialRelation.oMaterial.sNumber) = True Then
                                        '- remove element from shelf if materialrelation is contained in a shelf
                                        If oMaterialRelation.bIsInShelf = True Then
                                            ' Only the master keeps a shelf place, so a reference
                                            ' is taken off its shelf before it is detached.
                                            oMaterialRelation.oShelf.Remove(oMaterialRelation)
                                        End If
                                        ' VB gives And priority over Or and evaluates every
                                        ' operand, so this reads (visible in the container area
                                        ' And has an area) Or has an outside corner. A reference
                                        ' that sits only in an outside corner is detached here
                                        ' even when it is not flagged visible.
                                        If oMaterialRelation.bIsVisibleInContainerArea = True And _
                                                oMaterialRelation.oContainerArea Is Nothing = False Or _
                                                oMaterialRelation.oOutsideCorner Is Nothing = False Then
                                            ' With views updating, a reference that has an area,
                                            ' or is shown in an outside corner, gets a delete
                                            ' hint.
                                            If (bUpdateViews = True And _
                                                           (oMaterialRelation.oContainerArea Is Nothing = False Or _
                                                                (oMaterialRelation.oOutsideCorner Is Nothing = False And _
                                                                oMaterialRelation.bContainerIsVisibleInOC = True))) Then
                                                ' The delete hint is submitted while area and corner
                                                ' are still set, before the two lines below clear
                                                ' them. Moving it after them would hand the view an
                                                ' already detached relation.
                                                oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                                            End If
                                            oMaterialRelation.oContainerArea = Nothing
                                            oMaterialRelation.oOutsideCorner = Nothing
                                        End If
                                        oMaterialRelation.bIsMasterForMaterialPlanning = False
                                        oMaterialRelation.bUseMasterForMaterialPlanning = True
                                        ' The OID comes from the entry stored for this material
                                        ' number by AddReference at the first container seen with
                                        ' it.
                                        oMaterialRelation.sMasterMatRelationOID = collMaterials(oMaterialRelation.oMaterial.sNumber).oMaterialRelation.sOID
                                        oMaterialRelation.bFixPos = False
                                        oMaterialRelation.bFixSide = False
                                    Else
                                        ' The first container of a number is stored before its
                                        ' placement is set, so later containers of the same number
                                        ' in this call find it.
                                        collMaterials.AddReference(oMaterialRelation.oMaterial)
                                        ' A master not shown in a container area is moved to the
                                        ' station's outside corner on its bunch side, unfixed and
                                        ' announced with an insert hint. A shown one is moved
                                        ' there too, but it keeps its fix flags and gets no hint.
                                        If oMaterialRelation.bIsVisibleInContainerArea = False Then
                                            If oMaterialRelation.oContainerBunch.oProcess.oWorkplace Is Nothing = False Then
                                                oMaterialRelation.oOutsideCorner = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.oContainerBunch.eSide).oOutsideCorner
                                                oMaterialRelation.oContainerArea = Nothing
                                            End If
                                            oMaterialRelation.bFixPos = False
                                            oMaterialRelation.bFixSide = False
                                            If bUpdateViews = True Then
                                                oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                                            End If
                                        Else
                                            oMaterialRelation.oOutsideCorner = oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.oContainerBunch.eSide).oOutsideCorner
                                            oMaterialRelation.oContainerArea = Nothing
                                        End If
                                        oMaterialRelation.bIsMasterForMaterialPlanning = True
                                        oMaterialRelation.bUseMasterForMaterialPlanning = False
                                        ' An empty master OID marks a master; references carry the
                                        ' sOID of their master.
                                        oMaterialRelation.sMasterMatRelationOID = ""
                                    End If
                                End If
                            Next
                        ' These two modes only activate material per process here. SAME_STATION is
                        ' followed by the station-wide merge below, and ALL_PROCS_NEW only by the
                        ' rearrangement.
                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                            oProcess.ActivateMaterialNew(bUpdateViews)
                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_ALL_PROCS_NEW
                            oProcess.ActivateMaterialNew(bUpdateViews)
                    End Select
                End If
            Next
        Next
        '================================================================================================================
        '-----Clear the duplicate material relations of all container areas when parts are merged
        '================================================================================================================
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
           oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oStation In oCDAta.oLine.collStations
                ' This runs once, after all variants are processed and before merging, for both
                ' same-parts modes. The left and right areas of each station lose their duplicate
                ' lists.
                oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation.RemoveAll()
                oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.RemoveAll()
            Next
        End If
        '================================================================================================================
        '-----If bUpdateViews = False and settings are StartAlb or P-Balancing, mat-planning flags are not set correctly
        '     -> set them now (otherwise there are problems with ProcessMaterials function)
        '================================================================================================================
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or _
           oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
            ' For the two process-based modes the relation flags follow the process flags set
            ' above. The other modes are not touched by this call.
            oCDAta.SetMatPlanningFlagsInMatRelations()
        End If
        '================================================================================================================
        '-----For 2. logistic planning possibility, the same materials should be merged in one container
        '================================================================================================================
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            ' Merging runs after the duplicate lists are emptied and before the areas are
            ' rearranged, so rearrangement sees the merged containers.
            MergeContainersInAllCA(False)
        End If
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            MergeContainersInAllStations(False)
        End If


        '=====================================================================================================
        '-----Recreate and reset materials
        '     do it always, as materials could have been created, even if settings are PBalancing or StAlb
        '=====================================================================================================
        For Each oStation In oCDAta.oLine.collStations
            ' The left and right areas of every station are rearranged in all modes, after any
            ' merge.
            lRearrangeMatArea(oStation.oContainerArea(enumSide.S_LEFT), True)
            lRearrangeMatArea(oStation.oContainerArea(enumSide.S_RIGHT), True)
        Next

        '-----2010.06.29 added
        oCDAta.CalcWalkways()
        ' One update hint for the whole data object follows all per-relation hints.
        If bUpdateViews Then oCViewController.Submit(Me, enumHint.H_UPDATE)
        If collMaterials Is Nothing = False Then
            collMaterials.RemoveAll()
            collMaterials = Nothing
        End If
        ' Always returns True.
        Return True
    End Function

    ' -----------------------------------------------------------------------------------------------
    ' Function ProcessMaterials 
    ' description:
    '   Function to set the correct logistics planning flags in all material relations
    ' Parameters
    '       (i)         collAllMatRelations 
    '                   arraylist all material relations
    '       (ii/o)      bUpdateViews (Boolean)
    '                       update view true/false
    '       (i)(optional)
    '                   bProcMove (Boolean)
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 11.04.06      created
    ' -----------------------------------------------------------------------------------------------
    Public Function ProcessMaterials(ByRef collAllMatRelations As ArrayList, _
                                     ByRef bUpdateViews As Boolean, _
                                     Optional ByRef bProcMove As Boolean = False) As Boolean
        ' The function never assigns a result, so callers always receive False.
        Dim collMaterials As New CD_MaterialColl
        Dim oContainerArea As CD_ContainerArea
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oStation As CD_Station
        Dim sColourCode As String

        ' The first container per GetUniquePartContainerID in list order becomes master. Later
        ' ones with the same ID reference its OID and are hidden. Non-container relations are left
        ' untouched. Matching covers only this list, since collMaterials is new on each call.
        For Each oMaterialRelation In collAllMatRelations
            sColourCode = oMaterialRelation.GetUniquePartContainerID

            If oMaterialRelation.bIsContainer Then
                If collMaterials.IsItemByUniqueMaterialNumber(sColourCode) = True Then
                    '- remove element from shelf if materialrelation is contained in a shelf
                    If oMaterialRelation.bIsInShelf = True Then
                        oMaterialRelation.oShelf.Remove(oMaterialRelation)
                    End If
                    If oMaterialRelation.bIsVisibleInContainerArea = True Then
                        If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                        ' When views update, a hidden duplicate gets its delete hint before
                        ' bContainerIsVisible is cleared, so only the master container stays
                        ' drawn.
                        oMaterialRelation.bContainerIsVisible = False
                    End If
                    oMaterialRelation.bIsMasterForMaterialPlanning = False
                    oMaterialRelation.bUseMasterForMaterialPlanning = True
                    oMaterialRelation.sMasterMatRelationOID = collMaterials.ItemByUniqueMaterialNumber(oMaterialRelation.GetUniquePartContainerID()).oMaterialRelation.sOID
                Else
                    collMaterials.AddUniqueReference(oMaterialRelation.oMaterial, sColourCode)
                    ' A master gets an insert hint only if it is not yet shown in a container
                    ' area.
                    If oMaterialRelation.bIsVisibleInContainerArea = False Then
                        If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                    End If

                    '----2007.12.05
                    '-may be overwritten in ProcessMaterials -> oMaterialRelation.bIsMasterForMaterialPlanning = False
                    '-reason:
                    '   Allways two variants are compared.
                    '   If one process has a preceding and another not (but both in second variant)
                    '   the preceding process is not selected as compare process
                    '   -> the preceding process will now also be master in secondary variant
                    oMaterialRelation.bIsMasterForMaterialPlanning = True
                    oMaterialRelation.bUseMasterForMaterialPlanning = False
                    oMaterialRelation.sMasterMatRelationOID = ""
                    oMaterialRelation.bContainerIsVisible = True
                End If
            End If
        Next oMaterialRelation

        '-----release memory
        If IsSomething(collMaterials) = True Then
            collMaterials.RemoveAll()
            collMaterials = Nothing
        End If
    End Function

    ' -----------------------------------------------------------------------------------------------
    ' Function ProcessMaterials 
    ' description:
    '   Function to set the correct logistics planning flags in all material relations
    ' Parameters
    '       (i)         collAllMatRelations 
    '                   collection of all material relations
    '       (ii/o)      bUpdateViews (Boolean)
    '                       update view true/false
    '       (i)(optional)
    '                   bProcMove (Boolean)
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 11.04.06      created
    ' -----------------------------------------------------------------------------------------------
    Public Function ProcessMaterials(ByRef collAllMatRelations As CD_MaterialRelationColl, _
                                     ByRef bUpdateViews As Boolean, _
                                     Optional ByRef bProcMove As Boolean = False) As Boolean
        ' The function never assigns a result, so callers always receive False.
        Dim collMaterials As New CD_MaterialColl
        Dim oMasterRelation As CD_MaterialRelation
        Dim oContainerArea As CD_ContainerArea
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oStation As CD_Station
        Dim sColourCode As String

        For Each oMaterialRelation In collAllMatRelations
            sColourCode = oMaterialRelation.GetUniquePartContainerID

            If oMaterialRelation.bIsContainer Then
                If collMaterials.IsItemByUniqueMaterialNumber(sColourCode) = True Then

                    ' The roles swap only in the same-station mode, only for a container already
                    ' visible in an area, and only while collMovedContainers has entries. In that
                    ' case the container met later stays master and the earlier one becomes the
                    ' reference.
                    If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION And oMaterialRelation.bIsVisibleInContainerArea And oCViewController.collMovedContainers.Count > 0 Then
                        'If a Container which is calculating as Master gets moved into an Area with a same container(which was a Reference before) we get in this case
                        oMaterialRelation.bIsMasterForMaterialPlanning = True
                        oMaterialRelation.bUseMasterForMaterialPlanning = False
                        oMaterialRelation.sMasterMatRelationOID = ""
                        oMaterialRelation.bContainerIsVisible = True

                        oMasterRelation = oMaterialRelation
                        '-----the container found before becomes the reference
                        oMaterialRelation = collMaterials.ItemByUniqueMaterialNumber(sColourCode).oMaterialRelation
                        collMaterials.Remove(sColourCode)
                        collMaterials.AddUniqueReference(oMasterRelation.oMaterial, sColourCode)
                    End If
                    '- remove element from shelf if materialrelation is contained in a shelf
                    If oMaterialRelation.bIsInShelf = True Then
                        oMaterialRelation.oShelf.Remove(oMaterialRelation)
                    End If
                    If oMaterialRelation.bIsVisibleInContainerArea = True Then
                        If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                        oMaterialRelation.bContainerIsVisible = False
                    End If
                    oMaterialRelation.bIsMasterForMaterialPlanning = False
                    oMaterialRelation.bUseMasterForMaterialPlanning = True
                    oMaterialRelation.sMasterMatRelationOID = collMaterials.ItemByUniqueMaterialNumber(oMaterialRelation.GetUniquePartContainerID()).oMaterialRelation.sOID
                Else
                    collMaterials.AddUniqueReference(oMaterialRelation.oMaterial, sColourCode)
                    If oMaterialRelation.bIsVisibleInContainerArea = False Then
                        If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                    End If

                    '----2007.12.05
                    '-may be overwritten in ProcessMaterials -> oMaterialRelation.bIsMasterForMaterialPlanning = False
                    '-reason:
                    '   Allways two variants are compared.
                    '   If one process has a preceding and another not (but both in second variant)
                    '   the preceding process is not selected as compare process
                    '   -> the preceding process will now also be master in secondary variant
                    oMaterialRelation.bIsMasterForMaterialPlanning = True
                    oMaterialRelation.bUseMasterForMaterialPlanning = False
                    oMaterialRelation.sMasterMatRelationOID = ""
                    oMaterialRelation.bContainerIsVisible = True
                End If

            End If
        Next

        '-----release memory
        If IsSomething(collMaterials) = True Then
            collMaterials.RemoveAll()
            collMaterials = Nothing
        End If
    End Function

    ' -----------------------------------------------------------------------------------------------
    ' Function ProcessMaterials 
    ' description:
    '   Function to set the correct logistics planning flags in all material relations
    '   The first container of each key becomes master, all others reference it
    ' Parameters
    '       (i)         collAllMatRelations 
    '                   multimap of all material relations
    '       (ii/o)      bUpdateViews (Boolean)
    '                       update view true/false
    '       (i)(optional)
    '                   bProcMove (Boolean)
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 11.04.06      created
    ' -----------------------------------------------------------------------------------------------
    Public Function ProcessMaterials(ByRef collAllMatRelations As CD_MaterialRelationMultiMap, _
                                     ByRef bUpdateViews As Boolean, _
                                     Optional ByRef bProcMove As Boolean = False) As Boolean
        ' The function never assigns a result, so callers always receive False.
        Dim collAllMatRelationsWithKey As ArrayList
        Dim collKeys As ArrayList = collAllMatRelations.Keys
        '-----2008_10_06 -> iKey has to be recalculated and used
        Dim iKey As Integer
        Dim oMaterialRelation As CD_MaterialRelation
        Dim sKey As String


        ' The master for each key is positional: it is the item at index 0 of WithKey(sKey). Every
        ' later container of that key references the OID of index 0, so the order inside the
        ' multimap decides which container is master.
        For Each sKey In collKeys
            collAllMatRelationsWithKey = collAllMatRelations.WithKey(sKey)
            ' A counted loop is used because the position (0 or not) decides the role.
            For iKey = 0 To collAllMatRelationsWithKey.Count - 1
                oMaterialRelation = collAllMatRelationsWithKey.Item(iKey)
                If oMaterialRelation.bIsContainer Then
                    '----if first container with key
                    If iKey = 0 Then
                        ' When views update, the master always gets an insert hint, whether or not
                        ' it was shown before. Priority 1 marks the master and 0 a reference.
                        If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                        oMaterialRelation.bIsMasterForMaterialPlanning = True
                        oMaterialRelation.bUseMasterForMaterialPlanning = False
                        oMaterialRelation.sMasterMatRelationOID = ""
                        oMaterialRelation.bContainerIsVisible = True
                        oMaterialRelation.Priority = 1
                    Else
                        '- remove element from shelf if materialrelation is contained in a shelf
                        If oMaterialRelation.bIsInShelf = True Then
                            oMaterialRelation.oShelf.Remove(oMaterialRelation)
                        End If
                        If oMaterialRelation.bIsVisibleInContainerArea = True Then
                            If bUpdateViews = True Then oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                            oMaterialRelation.bContainerIsVisible = False
                        End If
                        oMaterialRelation.bIsMasterForMaterialPlanning = False
                        oMaterialRelation.bUseMasterForMaterialPlanning = True
                        oMaterialRelation.sMasterMatRelationOID = CType(collAllMatRelationsWithKey.Item(0), CD_MaterialRelation).sOID
                        oMaterialRelation.Priority = 0
                    End If
                End If
            Next

        Next
    End Function

    ' -----------------------------------------------------------------------------------------------
    ' Sub MakeMaterialMasterInMainPV 
    ' description:
    '   Makes all processes of the main variant to masters -> all material relations 
    '   where a process graphic has to be updated are master -> visible
    '   if the processes were masters/references -> set material relation visibility
    '   if invisible: set visibility -> make visible in its area
    '   early starting processes are made to masters, ...
    ' Parameters
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 09.09.05      created
    ' 13.09.05      no change in loops (list)
    ' 16.08.06      OK if MatRel is not invisible
    ' 02.09.07      Problem if Matrel in MainPV is reference -> it changes to a master and gets invisible
    '               But it should remain as reference and visible
    Public Sub MakeMaterialMasterInMainPV()
        Dim oPV As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oMaterialRelation As CD_MaterialRelation
        Dim bIsVisible As Boolean
        Dim bIsMasterForMaterialPlanning As Boolean
        Dim bUseMasterForMaterialPlanning As Boolean


        '----------------------------------------------------------------------
        '---Set every material relation in every process to master
        '----------------------------------------------------------------------
        '---find main pv 
        For Each oPV In oCDAta.colProductVariant
            ' The loop stops at the first variant flagged main and leaves it in oPV. The process
            ' loop below works on that variant only.
            If oPV.bMainVariant = True Then Exit For
        Next
        '---set all processes to master 
        For Each oProcess In oPV.collProcessGraph
            ' The flags of the process are saved here and forced to master while each relation is
            ' added and announced. They are restored after each relation. Only the lines after the
            ' inner loop make the process master for good.
            bIsMasterForMaterialPlanning = oProcess.bIsMasterProcessForMaterialPlanning
            bUseMasterForMaterialPlanning = oProcess.bUseMasterProcessForMaterialPlanning

            '---change all material relations to master 
            '2006.08.16 if matrel is not invisible -> set all flags if changed
            For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                bIsVisible = oMaterialRelation.bIsVisibleInContainerArea
                oMaterialRelation.bIsMasterForMaterialPlanning = True
                oMaterialRelation.bUseMasterForMaterialPlanning = False
                oMaterialRelation.bFixPos = False
                oMaterialRelation.bFixSide = False

                oProcess.bIsMasterProcessForMaterialPlanning = True
                oProcess.bUseMasterProcessForMaterialPlanning = False

                ' Only a container that is visible but not shown in its container area is re-added
                ' and announced. Relations already shown keep their place.
                If bIsVisible = False And oMaterialRelation.bContainerIsVisible = True Then
                    If Not oMaterialRelation.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                        '2007.09.02 Problem if matrel reference delete -> matrel nicht löschen -> Containerarea wird NULL und somit wird kein hint gesendet, was wahrscheinlich zum absturz führen wird
                        If oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).collMatRelation.IsItem(oMaterialRelation.sOID) = False Then
                            oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).AddMatRel(oMaterialRelation, False, False, True, False, False, True, False)
                        End If
                    End If

                    ' This insert hint is submitted even when the process has no workplace and
                    ' nothing was added above.
                    oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                End If

                oProcess.bIsMasterProcessForMaterialPlanning = bIsMasterForMaterialPlanning
                oProcess.bUseMasterProcessForMaterialPlanning = bUseMasterForMaterialPlanning
            Next

            ' Every process of the main variant ends up master, whatever it was before.
            oProcess.bIsMasterProcessForMaterialPlanning = True
            oProcess.bUseMasterProcessForMaterialPlanning = False

        Next
    End Sub

    ' -----------------------------------------------------------------------------------------------
    ' Sub MakeMaterialMasterInMainPVNew 
    ' description:
    '   Makes all processes of the main variant to masters -> all material relations 
    '   where a process graphic has to be updated are master -> visible
    '   if the processes were masters/references -> set material relation visibility
    '   if invisible: set visibility -> make visible in its area
    '   early starting processes are made to masters, ...
    '   NEW VERSION
    ' Parameters
    '   (i)    listOutsideCornersToUpdate
    '       SortedList(Of String, CD_OutsideCorner)
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 02.10.06      created
    ' 09.10.06      when logistics planning option is at all corners the same
    '               for not submitted materialrelations, create new OC
    Public Sub MakeMaterialMasterInMainPVNew(ByRef listOutsideCornersToUpdate As SortedList(Of String, CD_OutsideCorner))
        Dim oPV As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oMaterialRelation As CD_MaterialRelation
        Dim bIsVisible As Boolean
        Dim bIsMasterForMaterialPlanning As Boolean
        Dim bUseMasterForMaterialPlanning As Boolean
        Dim bIsLogisticsPlanningAtAllCornersTheSame As Boolean = False

        '----------------------------------------------------------------------
        '---Set every material relation in every process to master
        '----------------------------------------------------------------------
        '---find main pv 
        For Each oPV In oCDAta.colProductVariant
            If oPV.bMainVariant = True Then Exit For
        Next

        ' In both same-parts modes the insertion into an outside corner below is skipped, and only
        ' the flags are changed.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or _
            oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            bIsLogisticsPlanningAtAllCornersTheSame = True
        End If

        '---set all processes to master 
        For Each oProcess In oPV.collProcessGraph
            ' Same save, force and restore of the process flags as in MakeMaterialMasterInMainPV.
            bIsMasterForMaterialPlanning = oProcess.bIsMasterProcessForMaterialPlanning
            bUseMasterForMaterialPlanning = oProcess.bUseMasterProcessForMaterialPlanning

            '---change all material relations to master 
            '2006.08.16 if matrel is not invisible -> set all flags if changed
            For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                bIsVisible = oMaterialRelation.bIsVisibleInContainerArea
                oMaterialRelation.bIsMasterForMaterialPlanning = True
                oMaterialRelation.bUseMasterForMaterialPlanning = False
                oMaterialRelation.bFixPos = False
                oMaterialRelation.bFixSide = False

                oProcess.bIsMasterProcessForMaterialPlanning = True
                oProcess.bUseMasterProcessForMaterialPlanning = False

                '-----2006_10_09
                If bIsLogisticsPlanningAtAllCornersTheSame = False Then
                    If bIsVisible = False And oMaterialRelation.bContainerIsVisible = True Then
                        If Not oMaterialRelation.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                            If oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).collMatRelation.IsItem(oMaterialRelation.sOID) = False Then
                                ' New relations go into the outside corner of the station's
                                ' container area on the relation's side, not into the area itself
                                ' as in MakeMaterialMasterInMainPV.
                                oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).oOutsideCorner.AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
                                ' oOutsideCorner is read only after AddMatRel. SortedList.Add
                                ' throws on a duplicate key, so the ContainsValue check keeps each
                                ' corner in the list once. The key is
                                ' GetOIDWithStationSequenceNumber, so the caller sees the corners
                                ' in that order.
                                If listOutsideCornersToUpdate.ContainsValue(oMaterialRelation.oOutsideCorner) = False Then
                                    listOutsideCornersToUpdate.Add(oMaterialRelation.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oMaterialRelation.oOutsideCorner)
                                End If
                            End If
                        End If

                        oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                    End If
                Else
                    If oMaterialRelation.oContainerArea Is Nothing = False And _
                       bIsLogisticsPlanningAtAllCornersTheSame = False Then
                        If bIsVisible = False And oMaterialRelation.bContainerIsVisible = True Then
                            If Not oMaterialRelation.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                                If oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).collMatRelation.IsItem(oMaterialRelation.sOID) = False Then
                                    oMaterialRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaterialRelation.eSide).oOutsideCorner.AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
                                    If listOutsideCornersToUpdate.ContainsValue(oMaterialRelation.oOutsideCorner) = False Then
                                        listOutsideCornersToUpdate.Add(oMaterialRelation.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oMaterialRelation.oOutsideCorner)
                                    End If
                                End If
                            End If

                            oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                        End If
                    End If
                End If

                oProcess.bIsMasterProcessForMaterialPlanning = bIsMasterForMaterialPlanning
                oProcess.bUseMasterProcessForMaterialPlanning = bUseMasterForMaterialPlanning
            Next

            oProcess.bIsMasterProcessForMaterialPlanning = True
            oProcess.bUseMasterProcessForMaterialPlanning = False

        Next
    End Sub

    ' -----------------------------------------------------------------------------------------------
    ' Function SetMatPlanningFlagsInMatRelations 
    ' description:
    '   Sets the material planning flags of all material relations according to
    '   the master state of their processes
    ' Parameters
    ' Implements
    ' Remarks
    ' Date          Comment
    ' 12.04.06      created
    '               rewrite
    ' -----------------------------------------------------------------------------------------------
    Public Sub SetMatPlanningFlagsInMatRelations()
        Dim oProcess As CD_Process
        Dim oProcessMaster As CD_Process
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oMaterialRelationMaster As CD_MaterialRelation

        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess In oPV.collProcessGraph
                ' A master process makes all its relations masters with an empty master OID.
                If oProcess.bIsMasterProcessForMaterialPlanning = True Then
                    For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                        oMaterialRelation.bIsMasterForMaterialPlanning = True
                        oMaterialRelation.bUseMasterForMaterialPlanning = False
                        oMaterialRelation.sMasterMatRelationOID = ""
                    Next
                Else
                    ' A reference process copies roles from its master process. A relation is
                    ' matched by material OID, number and colour code.
                    oProcessMaster = oProcess.GetMasterProcessForMatPlanning
                    For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                        oMaterialRelationMaster = oProcessMaster.oContainerBunch.collMaterialRelation.GetItemByMaterialOIDAndNumber(oMaterialRelation.oMaterial.sOID, oMaterialRelation.oMaterial.sNumber, oMaterialRelation.sColourCode)
                        ' A relation with no match in the master process keeps its previous flags.
                        If oMaterialRelationMaster Is Nothing = False Then
                            oMaterialRelation.bIsMasterForMaterialPlanning = False
                            oMaterialRelation.bUseMasterForMaterialPlanning = True
                            oMaterialRelation.sMasterMatRelationOID = oMaterialRelationMaster.sOID
                        End If
                    Next
                End If
            Next
        Next
    End Sub

End Class
