' Rebuilds and maintains merged part bins for the two logistics-planning modes in which identical
' parts share a master bin, either within one container area or across both sides of a station.
' CarryOutFirstMergeForNewModes clears containers and shelves from the stations and then re-adds
' each process's material relations through CreateMatRelationAndMergeDuringModeChange.
' CarryOutMerge folds visible duplicate relations into shared bins, and
' InitMaPlanAttributesForNewMergeModes either resets relations to be their own masters or links
' them to a master. CopyMaterialPlanningAtributesOnMergedConts passes a master's dependents to it
' for attribute copying, and MergeContainersInSourceAndTarget re-merges and repositions areas and
' then notifies the view controller. MergeContainersInSourceAndTarget,
' CopyMaterialPlanningAtributesOnMergedConts and CarryOutMerge act only in those two modes, which
' they read from the global settings in modMain.oCDAta.
Option Strict Off
Option Explicit On

Imports Selveto.ALB.modMain
Imports Selveto.ALB.clsLopBase
Imports Selveto.ALB.clsLopReturnValues

Partial Friend Class CD_Data

#Region "Fields"
	
#End Region

#Region "Properties"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Re-merges every container area the caller collected, first the source list and then the
    ''' target list, and refreshes their views. In material-area mode each area merges only its own
    ''' containers. In station mode the area's station merges across both sides, so both sides are
    ''' recalculated and resubmitted. In any other mode nothing happens, and the lists are only
    ''' enumerated here, never reassigned.
    ''' </summary>
    Public Sub MergeContainersInSourceAndTarget(ByRef listContainersAreasForRecalc As SortedList(Of String, CD_ContainerArea), ByRef listTargtContainersAreasForRecalc As SortedList(Of String, CD_ContainerArea))
        If modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oContAreaToMerge As CD_ContainerArea In listContainersAreasForRecalc.Values
                With oContAreaToMerge
                    'Added false for recalc because after initlayour this conts where
                    'already merged in a singel container. A recalc here leads to containers still

                    .MergeContainers(False, False, True)
                    ' Positions are recalculated only after the merge, so they reflect the merged
                    ' set of containers. The area and its outside corner are then both submitted
                    ' with H_UPDATE so their views are redrawn.
                    .oOutsideCorner.CalcContainerPositions(False)
                    oCViewController.Submit(oContAreaToMerge, enumHint.H_UPDATE)
                    oCViewController.Submit(.oOutsideCorner, enumHint.H_UPDATE)
                End With
            Next oContAreaToMerge
            ' Target areas go through exactly the same merge, recalculation and update steps as
            ' the source areas above.
            For Each oTargetContAreaToMerge As CD_ContainerArea In listTargtContainersAreasForRecalc.Values
                With oTargetContAreaToMerge
                    'Added false for recalc because after initlayour this conts where
                    'already merged in a singel container. A recalc here leads to containers still

                    .MergeContainers(False, False, True)
                    .oOutsideCorner.CalcContainerPositions(False)
                    oCViewController.Submit(oTargetContAreaToMerge, enumHint.H_UPDATE)
                    oCViewController.Submit(.oOutsideCorner, enumHint.H_UPDATE)
                End With
            Next oTargetContAreaToMerge
        ElseIf modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            For Each oContAreaToMerge As CD_ContainerArea In listContainersAreasForRecalc.Values
                ' The merge runs on the station rather than on the area, so both the left and
                ' right sides are recalculated and submitted even when only one side is in the
                ' list. A station reached through two listed areas is merged twice.
                oContAreaToMerge.oStation.MergeContainers(False, False, True)
                oContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False)
                oContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False)
                oCViewController.Submit(oContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                oCViewController.Submit(oContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)

                oCViewController.Submit(oContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                oCViewController.Submit(oContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
            Next oContAreaToMerge

            ' Same station-level sequence for the target areas, again covering both sides of each
            ' station.
            For Each oTargetContAreaToMerge As CD_ContainerArea In listTargtContainersAreasForRecalc.Values
                oTargetContAreaToMerge.oStation.MergeContainers(False, False, True)
                oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False)
                oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False)
                oCViewController.Submit(oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                oCViewController.Submit(oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)

                oCViewController.Submit(oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                oCViewController.Submit(oTargetContAreaToMerge.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
            Next oTargetContAreaToMerge
        End If
    End Sub
    ''' <summary>
    ''' Finds the master relation's container area, either directly or through its outside corner,
    ''' and hands each dependent relation in scope to the master's
    ''' CopyMaterialPlanningAtributesExposedinDlg. The scope is the area's duplicate list in
    ''' material-area mode, and the duplicate lists of both sides of the area's station in station
    ''' mode. If neither the area nor the corner is set, oContainerArea stays Nothing and nothing is
    ''' copied.
    ''' </summary>
    Public Sub CopyMaterialPlanningAtributesOnMergedConts(ByVal oMasterMatrel As CD_MaterialRelation)
        Dim oContainerArea As CD_ContainerArea
        If oMasterMatrel.oContainerArea IsNot Nothing Then
            oContainerArea = oMasterMatrel.oContainerArea
        Else
            If oMasterMatrel.oOutsideCorner IsNot Nothing Then
                oContainerArea = oMasterMatrel.oOutsideCorner.oContainerArea
            End If
        End If

        If modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            If IsSomething(oContainerArea) Then
                For Each oMatrel As CD_MaterialRelation In oContainerArea.collDupMatRelation
                    If oMasterMatrel.GetUniquePartContainerID = oMatrel.GetUniquePartContainerID Then
                        ' A matching part-container ID alone is not enough; the duplicate must
                        ' also name this master through sMasterMatRelationOID, so relations tied
                        ' to another master with the same ID are left alone.
                        If oMatrel.sMasterMatRelationOID = oMasterMatrel.sOID() Then
                            oMasterMatrel.CopyMaterialPlanningAtributesExposedinDlg(oMatrel)
                        End If
                    End If
                Next
            End If
        ElseIf modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            If IsSomething(oContainerArea) Then
                Dim oStation As CD_Station
                oStation = oContainerArea.oStation
                If Not oStation Is Nothing Then
                    ' In station mode both sides of the station are scanned, matching the
                    ' station-wide merge done in MergeContainersInSourceAndTarget.
                    For Each oMatrel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation
                        If oMasterMatrel.GetUniquePartContainerID = oMatrel.GetUniquePartContainerID Then
                            If oMatrel.sMasterMatRelationOID = oMasterMatrel.sOID() Then
                                oMasterMatrel.CopyMaterialPlanningAtributesExposedinDlg(oMatrel)
                            End If
                        End If
                    Next
                    For Each oMatrel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation
                        If oMasterMatrel.GetUniquePartContainerID = oMatrel.GetUniquePartContainerID Then
                            If oMatrel.sMasterMatRelationOID = oMasterMatrel.sOID() Then
                                oMasterMatrel.CopyMaterialPlanningAtributesExposedinDlg(oMatrel)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places every material relation of the process's container bunch into a container area while
    ''' a merge mode is being switched in. A process without material is left untouched.
    ''' </summary>
    Public Function CreateMatRelationAndMergeDuringModeChange(ByRef oProcessToAdd As CD_Process) As Boolean
        If Not oProcessToAdd.HasMaterial() Then
            Exit Function
        End If
        Dim oMatRel As CD_MaterialRelation
        Dim oNewMatrel As CD_MaterialRelation
        '--------------------------------------------------------------------------------------------------------
        'Add partbin to containerarea and bunch
        Dim oContainerArea As CD_ContainerArea
        Dim bAlreadyCountIncreased As Boolean = False

        Dim bDoSetNo As Boolean = False
        Dim iMatrelAddedToContareaNo As Integer = 0
        For Each oNewMatrel In oProcessToAdd.oContainerBunch.collMaterialRelation

            ' With bDoSetNo set, a relation keeps the station and side it already records when
            ' both are valid; for example, sequence number 3 with side S_LEFT yields the left area
            ' of station 3. Otherwise it falls back to the workplace station on the bunch's side.
            ' It is then merged into whatever bin CanPartBinBeMerged offers instead of being added
            ' as a new container.
            If bDoSetNo Then
                If oNewMatrel.lStationSequenceNumber > 0 And oNewMatrel.eSide <> enumSide.S_NOTHING Then
                    ' If no station has that sequence number, the relation's area is left as it
                    ' was and is only merged if that area is already set.
                    If Not oCDAta.GetStationFromSequenceNumber(oNewMatrel.lStationSequenceNumber) Is Nothing Then
                        iMatrelAddedToContareaNo = 51
                        oNewMatrel.oContainerArea = oCDAta.GetStationFromSequenceNumber(oNewMatrel.lStationSequenceNumber).oContainerArea(oNewMatrel.eSide)
                    End If
                Else
                    iMatrelAddedToContareaNo = 52
                    oNewMatrel.oContainerArea = oProcessToAdd.oWorkplace.oStation.oContainerArea(oProcessToAdd.oContainerBunch.eSide)
                End If
                If IsSomething(oNewMatrel.oContainerArea) Then
                    oMatRel = oNewMatrel.oContainerArea.CanPartBinBeMerged(oNewMatrel)
                    If IsSomething(oMatRel) Then
                        oNewMatrel.MergePartBin(oMatRel)
                    End If
                End If
            Else
                iMatrelAddedToContareaNo = 53
                ' The default target is the workplace station's area on the workplace's container
                ' side. SetGoodContainerAreaDuringMerge receives both the relation and this area
                ' before the relation is placed.
                oContainerArea = oProcessToAdd.oWorkplace.oStation.oContainerArea(oProcessToAdd.oWorkplace.eContainerAreaSide)
                SetGoodContainerAreaDuringMerge(oProcessToAdd, oNewMatrel, oContainerArea)
                ' The relation is removed from whatever area it currently records before AddMatRel
                ' registers it in the target area, so the old area no longer holds it.
                If IsSomething(oNewMatrel.oContainerArea) Then
                    oNewMatrel.oContainerArea.RemoveContainer(oNewMatrel.sOID, False, False)
                End If
                oContainerArea.AddMatRel(oNewMatrel, , , bAlreadyCountIncreased, , , True, True)
                '5.10.0.0.24
                'Needed for Mirror function. The side of the matrel was otherwise not set and lead to invisable and
                'hard to find parts.
                If oNewMatrel.eSide = enumSide.S_NOTHING Then oNewMatrel.eSide = oContainerArea.eSide
            End If
        Next oNewMatrel


    End Function

    ''' <summary>
    ''' With bModeChange True, the default, every relation of the process is reset to an unfixed,
    ''' visible bin in its workplace's container area and marked as its own master. With bModeChange
    ''' False, each hidden relation that has an area is linked to the bin CanPartBinBeMerged finds
    ''' for it.
    ''' </summary>
    Public Function InitMaPlanAttributesForNewMergeModes(ByRef oProcess As CD_Process, ByRef collAllMatRelations As CD_MaterialRelationMultiMap, ByRef bUpdateViews As Boolean, Optional ByRef bModeChange As Boolean = True) As Boolean
        Dim oMatrel As CD_MaterialRelation
        If bModeChange = True Then

            oCApp.SetHourglass(True)
            ' Without a workplace there is no station to take an area from, so the relations keep
            ' their current settings.
            If IsSomething(oProcess.oWorkplace) Then
                For Each oMatrel In oProcess.oContainerBunch.collMaterialRelation
                    oMatrel.bFixPos = False
                    oMatrel.bFixSide = False
                    oMatrel.oContainerArea = oProcess.oWorkplace.oStation.oContainerArea(oProcess.oWorkplace.eContainerAreaSide)
                    oMatrel.bContainerIsVisible = True
                    oMatrel.bIsMasterForMaterialPlanning = True
                    oMatrel.bUseMasterForMaterialPlanning = False
                Next oMatrel
            End If
        Else
            For Each oMatrel In oProcess.oContainerBunch.collMaterialRelation
                If oMatrel.bIsVisibleInContainerArea = False Then
                    If IsSomething(oMatrel.oContainerArea) Then
                        Dim oMaterelTarget As CD_MaterialRelation
                        oMaterelTarget = oMatrel.oContainerArea.CanPartBinBeMerged(oMatrel)
                        If IsSomething(oMaterelTarget) Then
                            ' The hidden relation records the target as its master by OID.
                            ' CopyMaterialPlanningAtributesOnMergedConts later matches on this
                            ' OID.
                            oMatrel.sMasterMatRelationOID = oMaterelTarget.sOID

                            ' The target's part and process names and IDs are blanked. A target
                            ' shared by several hidden relations is blanked once for each of them,
                            ' with the same result each time.
                            oMaterelTarget.PartName = ""
                            oMaterelTarget.PartId = ""
                            oMaterelTarget.ProcName = ""
                            oMaterelTarget.ProcId = ""

                        End If
                    End If
                End If

            Next oMatrel
        End If


    End Function

    ''' <summary>
    ''' On a mode change, clears the layout of each station and then rebuilds it process by process.
    ''' It returns at once for LP_NONE, LP_USE_MASTER_FOR_SAME_PARTS and
    ''' LP_USE_MASTER_FOR_SAME_PROCS, and does nothing when bModeChange is False. When
    ''' oCDAta.bFixLayout is set, no station is cleared, but every process is still re-added below.
    ''' </summary>
    Public Function CarryOutFirstMergeForNewModes(Optional ByRef bModeChange As Boolean = True) As Boolean
        Dim oMatrel As CD_MaterialRelation
        Dim oProcess As CD_Process
        If bModeChange Then
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE _
                Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS _
                Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
                Exit Function
            End If
            For Each oStation As CD_Station In oCDAta.oLine.collStations
                If Not oCDAta.bFixLayout Then
                    'Added to set the positionsback to 0 then we remerge
                    oStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = 0
                    oStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = 0
                    oStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = 0
                    oStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = 0

                    ' Each side is walked from Count down to 1, so a removal during the pass does
                    ' not shift the indices still to visit. For example, with 5 relations,
                    ' removing item 5 leaves items 1 to 4 at the same indices. Plain containers
                    ' and parts sitting in shelves are removed in this first pass.
                    For i As Integer = oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Count To 1 Step -1


                        oMatrel = oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Item(i)
                        '5.2.9.1.24
                        'Maybe the parts where deleted in the CD_Matrelation class and thats the instance is nothing
                        If oMatrel Is Nothing Then Continue For
                        If IsSomething(oMatrel.oContainerArea) Then
                            'Now every part will do its initlayout based on its masterpart assigned
                            '5.18.0.2
                            ' Until now the ma plan parts where removed from the container. I remove then just the 
                            ' dependent parts which should go to their masters in merges further down.
                            If oMatrel.bIsContainer Then oMatrel.oContainerArea.RemoveContainer(oMatrel.sOID, True, True)
                            If oMatrel.bIsInShelf Then
                                If IsSomething(oMatrel.oShelf) Then oMatrel.oShelf.Remove(oMatrel)
                            End If
                        End If
                    Next


                    ' Shelves are handled in a second pass, after their parts have already been
                    ' taken out above. Each shelf is removed through its father relation's OID and
                    ' is also dropped from the global collShelves by its own OID.
                    For i As Integer = oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Count To 1 Step -1
                        oMatrel = oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Item(i)
                        If oMatrel Is Nothing Then Continue For


                        '5.2.9.1.24
                        'Maybe the parts where deleted in the CD_Matrelation class and thats the instance is nothing


                        'Now every part will do its initlayout based on its masterpart assigned
                        If IsSomething(oMatrel.oContainerArea) Then
                            If oMatrel.bIsShelf Then
                                oMatrel.oContainerArea.RemoveContainer(oMatrel.oShelf.oFatherMatRel.sOID, False, False)
                                oCDAta.collShelves.Remove(oMatrel.oShelf.sOID)
                            End If
                        End If
                    Next

                    ' The right side gets the same two passes as the left: first containers and
                    ' shelved parts, then the shelves themselves.
                    For i As Integer = oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Count To 1 Step -1
                        oMatrel = oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Item(i)
                        If oMatrel Is Nothing Then Continue For
                        '5.2.9.1.24
                        'Maybe the parts where deleted in the CD_Matrelation class and thats the instance is nothing

                        'Now every part will do its initlayout based on its masterpart assigned
                        If IsSomething(oMatrel.oContainerArea) Then
                            '5.18.0.2
                            ' Until now the ma plan parts where removed from the container. I remove then just the 
                            ' dependent parts which should go to their masters in merges further down.
                            If oMatrel.bIsContainer Then oMatrel.oContainerArea.RemoveContainer(oMatrel.sOID, True, True)

                            If oMatrel.bIsInShelf Then
                                If IsSomething(oMatrel.oShelf) Then oMatrel.oShelf.Remove(oMatrel)
                            End If
                        End If
                    Next


                    For i As Integer = oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Count To 1 Step -1

                        oMatrel = oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Item(i)
                        If oMatrel Is Nothing Then Continue For
                        '5.2.9.1.24
                        'Maybe the parts where deleted in the CD_Matrelation class and thats the instance is nothing

                        'Now every part will do its initlayout based on its masterpart assigned
                        If IsSomething(oMatrel.oContainerArea) Then
                            If oMatrel.bIsShelf Then
                                oMatrel.oContainerArea.RemoveContainer(oMatrel.oShelf.oFatherMatRel.sOID, False, False)
                                oCDAta.collShelves.Remove(oMatrel.oShelf.sOID)
                            End If
                        End If
                    Next

                End If
            Next

            ' Every process of every product variant that has a workplace is re-added, including
            ' processes on stations that were not cleared.
            For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                For Each oProcess In oProductVariant.collProcessGraph
                    If IsSomething(oProcess.oWorkplace) Then
                        CreateMatRelationAndMergeDuringModeChange(oProcess)
                    End If
                Next
            Next

        End If
    End Function

    ''' <summary>
    ''' Folds duplicates into shared bins in the two merge modes. For each station, left area then
    ''' right area, every visible relation asks GetSameMatRels for its matches, and each visible
    ''' match is merged into it with MergePartBin. Returns True once at least one merge has
    ''' happened, otherwise False, which includes every other mode.
    ''' </summary>
    Public Function CarryOutMerge() As Boolean
        Dim eSide As enumSide
        Dim oMatRel As CD_MaterialRelation
        Dim oSameMatRels As CD_MaterialRelationColl
        Dim oMergeMatRel As CD_MaterialRelation
        Dim oContainerArea As CD_ContainerArea
        Dim iMatRelColsFound As Integer
        Dim iCounter As Integer

        CarryOutMerge = False

        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA, _
                 enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION

                For Each oStation As CD_Station In oCDAta.oLine.collStations
                    ' Counter value 1 selects S_LEFT and value 2 selects S_RIGHT, so each
                    ' station's left area is processed before its right.
                    For iCounter = 1 To 2
                        If iCounter = 1 Then

                            eSide = enumSide.S_LEFT
                        ElseIf iCounter = 2 Then
                            eSide = enumSide.S_RIGHT
                        End If
                        oContainerArea = oStation.oContainerArea(eSide)
                        ' The count is read once before the loop, so relations added to this area
                        ' while merging are not visited in this pass.
                        iMatRelColsFound = oContainerArea.collMatRelation.Count
                        For iMatRelColNo As Integer = 1 To iMatRelColsFound
                            oMatRel = oContainerArea.collMatRelation.Item(iMatRelColNo)
                            If IsSomething(oMatRel) Then
                                If oMatRel.bIsVisibleInContainerArea Then
                                    oSameMatRels = oMatRel.GetSameMatRels
                                    If IsSomething(oSameMatRels) Then
                                        For Each oMergeMatRel In oSameMatRels
                                            ' Only visible matches are merged, and only into a
                                            ' relation that is visible itself.
                                            If oMergeMatRel.bIsVisibleInContainerArea Then
                                                '5.13.
                                                'here we had an ENABLING problem, after CreateMergedParts we removed and added new matrels which ARE part of another masterpart
                                                'The createlayout for the inner merged parts were then not called any longer leading to stacking of merged parts
                                                oMergeMatRel.MergePartBin(oMatRel)
                                                CarryOutMerge = True
                                            End If
                                        Next
                                        ' The temporary collection from GetSameMatRels is emptied
                                        ' and released after each use, so it is not carried into
                                        ' the next relation.
                                        oSameMatRels.RemoveAll()
                                        oSameMatRels = Nothing
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next

        End Select
    End Function

#End Region

End Class
