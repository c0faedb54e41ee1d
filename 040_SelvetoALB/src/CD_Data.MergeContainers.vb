' Merges material relations that describe the same part into one master container entry. It does
' this either across every station of the line or only around a move from one container area to
' another. The all-stations routine gathers each side's relations and keeps the first of each
' equal group as master. It hides and detaches the rest as duplicates pointing at that master,
' then reinserts the masters into their container area or outside corner. The two
' source-and-target routines hand the work to the container area's or station's own
' MergeContainers, chosen by the logistics planning setting, then recompute outside corner
' positions and submit view updates.
Option Strict Off
Option Explicit On

Partial Friend Class CD_Data
    Implements _CDDataObject


#Region "Merge Containers Area"

    ''' <summary>
    ''' Walks every station of the line and, per side, rebuilds the master/duplicate split of its
    ''' material relations. With bDoNotDisturbContAreaPartBins set, masters that sit in a container
    ''' area stay where they are instead of being removed and re-added there.
    ''' </summary>
    Public Function MergeContainersInAllCA(Optional ByVal bDoNotDisturbContAreaPartBins As Boolean = False)
        Dim oStation As CD_Station
        Dim oContainerArea As CD_ContainerArea
        Dim oMaterialRelation As CD_MaterialRelation

        Dim iCount As Integer
        ' Set by a visible duplicate removal, a corner relocation or an insert into the outside
        ' corner; it decides whether the outside corner layout is recomputed after a side.
        Dim bIsModified As Boolean = False

        Dim aMatRelations As New CD_MaterialRelationColl
        ' Candidates for the current side in gathering order; order matters because the first of
        ' each equal group becomes master.
        Dim colExMatRelations As New CD_MaterialRelationColl
        Dim colMasterMatRelation As New CD_MaterialRelationColl
        Dim oExMatRelation As CD_MaterialRelation

        Dim oOutsideCorner As CD_OutsideCorner
        Dim oContArea As CD_ContainerArea

        For Each oStation In oCDAta.oLine.collStations
            'first all matrelations from left and rightside will be merged (for every StationCall)
            oContainerArea = oStation.oContainerArea(enumSide.S_LEFT)
            ' Runs once for the left area, then switches to the right one; the loop ends after any
            ' pass whose area does not report the left side.
            Do
                ' Relations of a locked area are left out, so they are never merged, hidden or
                ' moved here.
                For Each oMaterialRelation In oContainerArea.collMatRelation
                    If oMaterialRelation.bIsLockedArea = False Then colExMatRelations.AddReferenceAtEnd(oMaterialRelation, 1)
                Next
                ' Shelf relations in the outside corner are skipped; shelf entries are filtered
                ' again when masters are picked below.
                For Each oMaterialRelation In oContainerArea.oOutsideCorner.collMatRelation
                    If oMaterialRelation.bIsShelf = False Then colExMatRelations.AddReferenceAtEnd(oMaterialRelation, 1) 'Add ExistingMatRelation
                Next
                ' Earlier duplicates that are now detached from any area and corner become
                ' candidates again, so they can be regrouped. This only happens if their material
                ' has a process that is balanced and whose product variant still exists in
                ' colProductVariant.
                For Each oMaterialRelation In oContainerArea.collDupMatRelation
                    If Not oMaterialRelation.oMaterial.oProcess Is Nothing _
                    AndAlso (oCDAta.colProductVariant.IsItem(oMaterialRelation.oMaterial.oProcess.oProductVariant.sOID) _
                    And oMaterialRelation.oMaterial.oProcess.IsBalanced) Then
                        If oMaterialRelation.oContainerArea Is Nothing And oMaterialRelation.oOutsideCorner Is Nothing Then
                            colExMatRelations.AddReferenceAtEnd(oMaterialRelation, 1) 'Add ExistingMatRelation
                        End If
                    End If
                Next
                ' The old duplicate list is emptied before it is rebuilt, so duplicates that
                ' failed the check above drop out of it here.
                oContainerArea.collDupMatRelation.RemoveAll()

                'set MasterMatRelation
                For iCount = 1 To colExMatRelations.Count
                    oMaterialRelation = colExMatRelations(iCount)
                    If oMaterialRelation.bIsShelf = False Then
                        ' GetSameMatRelation looks for an already chosen master equal to this
                        ' relation. Example: with candidates A, B, C where B matches A, A and C
                        ' become masters, and B is listed as a duplicate with
                        ' sMasterMatRelationOID set to A's OID.
                        oExMatRelation = colMasterMatRelation.GetSameMatRelation(oMaterialRelation)
                        If oExMatRelation Is Nothing Then
                            colMasterMatRelation.AddReferenceAtEnd(oMaterialRelation, 1)
                        Else
                            ' Every duplicate lands in the current side's list, whether it came
                            ' from the area or from its outside corner.
                            oContainerArea.collDupMatRelation.AddReference(oMaterialRelation, False, False)
                            oMaterialRelation.sMasterMatRelationOID = oExMatRelation.sOID
                        End If
                    End If
                Next

                For Each oMaterialRelation In oContainerArea.collDupMatRelation
                    'delete containerlistentry
                    If Not oMaterialRelation.oContainerArea Is Nothing Then
                        ' Records the area the duplicate is taken from before it is detached, so
                        ' its former location stays known.
                        oMaterialRelation.sContAreaOID = oMaterialRelation.oContainerArea.sOID
                        oMaterialRelation.oContainerArea.RemoveContainer(oMaterialRelation.sOID, False, False)
                        ' A delete hint is sent only for entries that were drawn; hidden ones just
                        ' leave the collection.
                        If oMaterialRelation.bIsVisibleInContainerArea Then
                            Call oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                            bIsModified = True
                        End If
                    End If
                    'delete containerlistentry
                    If Not oMaterialRelation.oOutsideCorner Is Nothing Then
                        ' For a corner entry, the container area that owns that corner is
                        ' recorded.
                        oMaterialRelation.sContAreaOID = oMaterialRelation.oOutsideCorner.oContainerArea.sOID
                        oMaterialRelation.oOutsideCorner.RemoveContainer(oMaterialRelation.sOID, False, False)
                        If oMaterialRelation.bIsVisibleInContainerArea And oMaterialRelation.bContainerIsVisibleInOC Then
                            Call oCViewController.Submit(oMaterialRelation, enumHint.H_DELETE)
                            bIsModified = True
                        End If
                    End If
                    ' Duplicates are hidden and told to use their master for material planning,
                    ' the mirror of the flags set on masters below.
                    oMaterialRelation.bContainerIsVisible = False
                    oMaterialRelation.bContainerIsVisibleInOC = False
                    oMaterialRelation.bIsMasterForMaterialPlanning = False
                    oMaterialRelation.bUseMasterForMaterialPlanning = True

                Next

                'Remove Duplicate Containers && relocate of the MasterContainerEntry
                For Each oMaterialRelation In colMasterMatRelation
                    'Change MasterMatRelation
                    oMaterialRelation.bIsMasterForMaterialPlanning = True
                    ' Masters drop any master reference and any remembered former area, since they
                    ' now stand in their own place.
                    oMaterialRelation.bUseMasterForMaterialPlanning = False
                    oMaterialRelation.sMasterMatRelationOID = Nothing
                    oMaterialRelation.bContainerIsVisible = True
                    oMaterialRelation.sContAreaOID = Nothing
                    ' A master with neither area nor corner, such as a regrouped former duplicate,
                    ' goes into this side's outside corner.
                    If oMaterialRelation.oOutsideCorner Is Nothing And oMaterialRelation.oContainerArea Is Nothing Then
                        'Add Containerentry to outsidecorner (which was removed before in collmaterialrelation
                        oContainerArea.oOutsideCorner.AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
                        bIsModified = True
                    ElseIf Not oMaterialRelation.oContainerArea Is Nothing And Not oMaterialRelation.bIsInShelf Then
                        ' Removing and re-adding within the same area places the entry again; this
                        ' branch does not set bIsModified.
                        If Not bDoNotDisturbContAreaPartBins Then
                            'Remove the MasterContainerEntry from the OldContArea collMatRelation
                            oContArea = oMaterialRelation.oContainerArea
                            oContArea.RemoveContainer(oMaterialRelation.sOID, True, False)
                            'Add the MasterContainerEntry to the NewContArea collMatRelation
                            oContArea.AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
                        End If

                    ElseIf Not oMaterialRelation.oOutsideCorner Is Nothing And Not oMaterialRelation.bIsInShelf Then
                        ' A corner master is removed and re-added in the same outside corner,
                        ' which marks the side as modified.
                        oOutsideCorner = oMaterialRelation.oOutsideCorner
                        oOutsideCorner.RemoveContainer(oMaterialRelation.sOID, True, False)
                        'Add the MasterContainerEntry to the NewContArea collMatRelation
                        oOutsideCorner.AddMatRel(oMaterialRelation, False, False, True, False, False, True, True)
                        bIsModified = True
                    End If
                    ' Masters outside shelves that are not shown in the container area get an
                    ' insert hint, which covers entries hidden earlier as duplicates.
                    If oMaterialRelation.bIsVisibleInContainerArea = False And Not oMaterialRelation.bIsInShelf Then Call oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                Next

                ' Positions are recomputed before the update hint so the view receives the new
                ' layout.
                If bIsModified = True Then
                    oContainerArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
                    Call oCViewController.Submit(oContainerArea.oOutsideCorner, enumHint.H_UPDATE)
                End If

                'Reinitialisieren der Collections auf Null
                aMatRelations.RemoveAll()
                ' Emptied so the right side, and the next station, start from empty candidate and
                ' master lists.
                colExMatRelations.RemoveAll()
                colMasterMatRelation.RemoveAll()

                If oContainerArea.eSide = enumSide.S_LEFT Then
                    oContainerArea = oStation.oContainerArea(enumSide.S_RIGHT)
                Else
                    Exit Do
                End If
            Loop
        Next                      'next station

        aMatRelations = Nothing
        colExMatRelations = Nothing
        colMasterMatRelation = Nothing

    End Function

    ''' <summary>
    ''' Merges only the two areas touched by a move, scoped by the logistics planning setting to
    ''' either the container area or the station. Nothing happens when source and target share the
    ''' same area (or station, in station mode), or when the setting has any other value. Each
    ''' side's update flag goes to its own merge; bAddToShelf goes to both.
    ''' </summary>
    Public Sub MergeContainersInSourceAndTarget(ByVal oOldContArea As CD_ContainerArea, ByVal oNewContArea As CD_ContainerArea, _
                                                Optional ByVal bUpdateOldCaOc As Boolean = True, Optional ByVal bUpdateNewCaOc As Boolean = True, _
                                                Optional ByVal bAddToShelf As Boolean = True)
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            If Not oOldContArea.sOID = oNewContArea.sOID Then
                oOldContArea.MergeContainers(bUpdateOldCaOc, bAddToShelf, False)
                oNewContArea.MergeContainers(bUpdateNewCaOc, bAddToShelf, False)
            End If
        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            ' In station mode both sides of each station are merged, so all four outside corners
            ' are recomputed here; area mode does no recalculation in this routine.
            If Not oOldContArea.oStation.sOID = oNewContArea.oStation.sOID Then
                oOldContArea.oStation.MergeContainers(bUpdateOldCaOc, bAddToShelf, False)
                oNewContArea.oStation.MergeContainers(bUpdateNewCaOc, bAddToShelf, False)

                oOldContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                oOldContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                oNewContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                ' Update hints go to the corners and areas of the target station first, then the
                ' source station.
                Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
                Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                Call oCViewController.Submit(oOldContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                Call oCViewController.Submit(oOldContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
                Call oCViewController.Submit(oOldContArea.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                Call oCViewController.Submit(oOldContArea.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Batch form that merges every area in listContainersAreasForRecalc plus the target, always
    ''' passing False, False, True. Neither ByRef argument is reassigned.
    ''' </summary>
    Public Sub MergeContainersInSourceAndTarget(ByRef listContainersAreasForRecalc As System.Collections.Generic.SortedList(Of String, CD_ContainerArea), ByRef oNewContArea As CD_ContainerArea)
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oContArea As CD_ContainerArea In listContainersAreasForRecalc.Values
                ' The target is skipped in the loop and merged once afterwards, even when it is
                ' missing from the list. Example: with areas X and Y listed and Y the target, X is
                ' merged in the loop and Y after it.
                If Not oContArea.sOID = oNewContArea.sOID Then
                    oContArea.MergeContainers(False, False, True)
                    oContArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
                    Call oCViewController.Submit(oContArea, enumHint.H_UPDATE)
                    Call oCViewController.Submit(oContArea.oOutsideCorner, enumHint.H_UPDATE)
                End If
            Next oContArea

            oNewContArea.MergeContainers(False, False, True)
            oNewContArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
            Call oCViewController.Submit(oNewContArea, enumHint.H_UPDATE)
            Call oCViewController.Submit(oNewContArea.oOutsideCorner, enumHint.H_UPDATE)

        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            For Each oContArea As CD_ContainerArea In listContainersAreasForRecalc.Values
                ' Areas on the target's station are skipped because that station is merged below.
                ' Two listed areas on the same other station cause that station to be merged and
                ' redrawn twice.
                If Not oContArea.oStation.sOID = oNewContArea.oStation.sOID Then
                    oContArea.oStation.MergeContainers(False, False, True)

                    oContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                    Call oCViewController.Submit(oContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                    Call oCViewController.Submit(oContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
                    Call oCViewController.Submit(oContArea.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    Call oCViewController.Submit(oContArea.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                End If
            Next

            ' The target station is merged last, so its layout reflects any changes made while the
            ' other stations were merged.
            oNewContArea.oStation.MergeContainers(False, False, True)

            oNewContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
            Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
            Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
            Call oCViewController.Submit(oNewContArea.oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
        End If

    End Sub

#End Region

End Class
