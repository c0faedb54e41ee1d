' Moves a material relation (a container or a shelf) into this container area, in two variants
' plus a helper that shifts an insert position past blocking containers. MoveContainer fixes the
' relation's position and merges it with a compatible part bin. It takes its drop offset from the
' screen nodes, converted from pixels to twips, removes it from its old area and clamps its Y
' offset into this area's width. It then reassigns the area and recalculates the old one.
' MoveContainerNew clears the fixed flag instead and, when the drop position collides with other
' containers, sends the relation to this area's outside corner. After a station or side change
' under either master-based logistics planning mode, MoveContainer re-homes the same-material
' relations itself, while MoveContainerNew reruns the material planning initialisation.
Imports System.Math
Imports System.Drawing
Imports Lassalle.Flow
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class CD_ContainerArea
    Implements _CDDataObject

    ''' <summary>
    ''' Returns the result of oMatRelation.AcceptError, or for an emptied shelf under automatic
    ''' shelf handling, whether it was deleted. oRepMatRelation is not read here, and the
    ''' view-dependent steps are skipped when bViewIsVisible is False.
    ''' </summary>
    Public Overloads Function MoveContainer(ByRef oMatRelation As CD_MaterialRelation, ByRef oRepMatRelation As CD_MaterialRelation, Optional ByVal bViewIsVisible As Boolean = True) As Boolean
        Dim lNewX As Integer = 0
        Dim lNewY As Integer = 0
        Dim lNewSourceX As Integer = 0
        Dim lNewSourceY As Integer = 0

        Dim sStationOID As String
        Dim eSide As modMain.enumSide

        Dim oOldContainerArea As CD_ContainerArea

        Dim oMergeClient As CD_MaterialRelation
        Dim oMatRelationInShelf As CD_MaterialRelation
        Dim oSameMatRel As CD_MaterialRelation
        Dim bCheckForMatRelBelowMergeRepresentant As Boolean

        Dim oSameMaterialRels As CD_MaterialRelationColl
        Dim oTmpSameMaterialRels As CD_MaterialRelationColl

        Dim oNode As Node

        Dim iShelfLevel As Integer

        oMatRelation.bFixPos = True

        ' Station and side are captured before the area is reassigned, so the comparison further
        ' down detects a change of either that the move brings about.
        sStationOID = oMatRelation.sStationOID
        eSide = oMatRelation.eSide
        oOldContainerArea = oMatRelation.oContainerArea
        oMergeClient = Nothing

        ' A plain container is merged as a whole, while a shelf is handled level by level so that
        ' each part bin inside it can merge on its own.
        bCheckForMatRelBelowMergeRepresentant = Not oMatRelation.bIsShelf
        If (bCheckForMatRelBelowMergeRepresentant) Then
            oMergeClient = CanPartBinBeMerged(oMatRelation)

            If IsSomething(oMergeClient) Then
                ' The same-material relations are collected before MergePartBin runs, so the list
                ' reflects the relation's state before the merge.
                oSameMaterialRels = oMatRelation.GetSameMatRels()

                oMatRelation.MergePartBin(oMergeClient)

                'jetzt entfernen wir zwar die pnets der originalen partbins, aber das model merged die partins um die wieder
                'zu erzeugen.
                oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
            Else
                oSameMaterialRels = oMatRelation.GetSameMatRels
            End If
        Else
            ' For a shelf this collection is always created, so it is never Nothing in the shelf
            ' branches below.
            oSameMaterialRels = New CD_MaterialRelationColl


            ' Shelf levels are indexed from 1 to lShelfLevelsCount inclusive, and the
            ' same-material relations of every part bin on every level are gathered into one
            ' collection.
            For iShelfLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
                oTmpSameMaterialRels = Nothing

                For Each oMatRelationInShelf In oMatRelation.oShelf(iShelfLevel)
                    oMergeClient = CanPartBinBeMerged(oMatRelationInShelf)
                    If IsSomething(oMergeClient) Then
                        oTmpSameMaterialRels = oMatRelationInShelf.GetSameMatRels
                        If Not oTmpSameMaterialRels Is Nothing Then
                            For Each oSameMatRel In oTmpSameMaterialRels
                                oSameMaterialRels.AddReference(oSameMatRel, False, False)
                            Next
                        End If
                        oMatRelationInShelf.MergePartBin(oMergeClient)
                    Else
                        oTmpSameMaterialRels = oMatRelationInShelf.GetSameMatRels
                        If Not oTmpSameMaterialRels Is Nothing Then
                            For Each oSameMatRel In oTmpSameMaterialRels
                                oSameMaterialRels.AddReference(oSameMatRel, False, False)
                            Next
                        End If
                    End If
                Next

            Next
        End If

        If bViewIsVisible Then
            ' The relation's node and this area's node are both read in pixels and converted to
            ' twips. Subtracting the area's top-left from the relation's top-left gives the drop
            ' offset inside the area.
            oNode = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID).oNode_NET
            lNewX = CInt(VB6.PixelsToTwipsX(oNode.Rect.Left))
            lNewY = CInt(VB6.PixelsToTwipsY(oNode.Rect.Top))

            oNode = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oNode_NET
            lNewSourceX = CInt(VB6.PixelsToTwipsX(oNode.Rect.Left))
            lNewSourceY = CInt(VB6.PixelsToTwipsY(oNode.Rect.Top))
        End If

        ' The relation leaves its previous area before its new geometry is written, so the old
        ' area no longer holds it while the position is computed.
        If IsSomething(oMatRelation.oContainerArea) Then oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, True, True)


        If bViewIsVisible Then
            ' X is first set to the raw drop offset; the merge branch then overwrites it,
            ' otherwise CheckContainerPosMatching receives the relation with this X already set.
            oMatRelation.pGeometry.X = lNewX - lNewSourceX

            If IsSomething(oMergeClient) Then
                ' A merged bin is placed right after its merge partner, e.g. partner X 2000 and
                ' total length 400 give X 2400.
                oMatRelation.pGeometry.X = oMergeClient.pGeometry.X + oMatRelation.GetTotalLength
            Else
                oMatRelation.pGeometry.X = CheckContainerPosMatching(oMatRelation)
            End If

            ' The Y offset is kept only if the whole width fits inside the area. For example, with
            ' area width 1000 and container width 300, an offset of 800 gives 800 + 300 > 1000, so
            ' Y becomes 700. A negative offset gives Y 0, and if both limits fail, the second
            ' assignment wins.
            If (lNewY - lNewSourceY >= 0 And lNewY - lNewSourceY + oMatRelation.GetTotalWidth() <= Me.pGeometry.Width) Then
                oMatRelation.pGeometry.Y = lNewY - lNewSourceY
            Else
                If lNewY < lNewSourceY Then oMatRelation.pGeometry.Y = 0
                If lNewY - lNewSourceY + oMatRelation.GetTotalWidth() > Me.pGeometry.Width Then oMatRelation.pGeometry.Y = Me.pGeometry.Width - oMatRelation.GetTotalWidth()
            End If
        End If

        oMatRelation.oContainerArea = Me

        If bViewIsVisible Then
            oMatRelation.CheckAndRepairYCoordinate()
        End If

        ' Every part bin of a moved shelf follows the shelf into this area and is marked as fixed.
        If oMatRelation.bIsShelf = True Then
            For iShelfLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
                For Each oMatRelationInShelf In oMatRelation.oShelf(iShelfLevel)
                    oMatRelationInShelf.oContainerArea = Me
                    oMatRelationInShelf.bFixPos = True
                Next
            Next
        End If

        ' Re-homing only happens when the move changed the station or side and logistics planning
        ' uses a master per station or per material area.
        If ((sStationOID <> oMatRelation.sStationOID Or eSide <> oMatRelation.eSide) And
        (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or
            oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA)) Then
            ' choose a new container master
            If Not oMatRelation.bIsShelf Then
                If IsSomething(oSameMaterialRels) Then
                    ' Each same-material relation still in an area is pulled into this one. When
                    ' the moved container merged, each of them merges with the same partner and is
                    ' placed right after it.
                    For Each oMatRelationInShelf In oSameMaterialRels
                        If IsSomething(oMatRelationInShelf.oContainerArea) Then
                            oMatRelationInShelf.oContainerArea.RemoveContainer(oMatRelationInShelf.sOID, True, True)
                            oMatRelationInShelf.oContainerArea = Me

                            If IsSomething(oMergeClient) Then
                                oMatRelationInShelf.MergePartBin(oMergeClient)
                                oMatRelationInShelf.pGeometry.X = oMergeClient.pGeometry.X + oMatRelationInShelf.GetTotalLength
                            End If
                        End If
                    Next

                    oSameMaterialRels.RemoveAll()
                    oSameMaterialRels = Nothing
                End If
            Else
                If IsSomething(oSameMaterialRels) Then
                    For Each oMatRelationInShelf In oSameMaterialRels
                        If IsSomething(oMatRelationInShelf.oContainerArea) Then
                            oMatRelationInShelf.oContainerArea.RemoveContainer(oMatRelationInShelf.sOID, True, True)
                            oMatRelationInShelf.oContainerArea = Me

                            ' For a shelf the merge partner is looked up anew for each
                            ' same-material relation rather than reusing the one found earlier.
                            oMergeClient = CanPartBinBeMerged(oMatRelationInShelf)
                            If IsSomething(oMergeClient) Then
                                oMatRelationInShelf.MergePartBin(oMergeClient)
                                oMatRelationInShelf.pGeometry.X = oMergeClient.pGeometry.X + oMatRelationInShelf.GetTotalLength
                            End If
                        End If
                    Next
                End If

                For iShelfLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
                    For Each oMatRelationInShelf In oMatRelation.oShelf(iShelfLevel)
                        ' Part bins flagged to use a master for material planning are taken off
                        ' the shelf after the re-homing.
                        If oMatRelationInShelf.bUseMasterForMaterialPlanning Then
                            oMatRelationInShelf.oShelf.Remove(oMatRelationInShelf)
                        End If
                    Next
                Next

                oSameMaterialRels.RemoveAll()
                oSameMaterialRels = Nothing
            End If
        End If

        ' The old area is only recalculated when the container actually left it: fixed positions
        ' first, then the remaining positions, then a view update.
        If IsSomething(oOldContainerArea) Then
            If oOldContainerArea IsNot oMatRelation.oContainerArea Then
                oOldContainerArea.CalcFixContainerPositions(-1)
                oOldContainerArea.CalcContainerPositions(False, Nothing)
                oCViewController.Submit(oOldContainerArea, enumHint.H_UPDATE)
            End If
        End If

        If oMatRelation.bIsShelf Then
            ' When the shelf's IsEmpty equals 0 and automatic shelf handling is on, the shelf is
            ' removed from this area, the view and the global shelf collection, but only if
            ' AcceptError succeeds. Otherwise the method returns False with the shelf left in
            ' place.
            If (oMatRelation.oShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling) Then
                If oMatRelation.AcceptError() Then
                    ' nicht aktualisieren
                    Me.RemoveContainer(oMatRelation.sOID, False, False)
                    oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                    oCDAta.collShelves.Remove(oMatRelation.oShelf.sOID)
                    Return True
                Else
                    Return False
                End If
            End If
        End If

        ' A merged plain container gets no fixed position of its own because its X is tied to its
        ' merge partner, while shelves and unmerged containers are always inserted.
        If oMergeClient Is Nothing Or oMatRelation.bIsShelf Then
            InsertFixContainerPosition(oMatRelation)
        End If

        oCViewController.Submit(Me, enumHint.H_UPDATE)

        If oMatRelation.AcceptError Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True on every path, including when the relation ends up in the outside corner
    ''' instead of this area. oRepMatRelation is not read here.
    ''' </summary>
    Public Overloads Function MoveContainerNew(ByRef oMatRelation As CD_MaterialRelation, ByRef oRepMatRelation As CD_MaterialRelation, Optional ByVal bViewIsVisible As Boolean = True) As Boolean
        Dim lSourceCAX As Integer = 0
        Dim lSourceCAY As Integer = 0
        Dim lTargetCAX As Integer = 0
        Dim lTargetCAY As Integer = 0
        Dim lXCoordinate As Integer = 0
        Dim lYCoordinate As Integer = 0
        Dim lSourceBlockWidth As Integer = 0

        Dim sStationOID As String
        Dim eSide As modMain.enumSide

        Dim oSourceCA As CD_ContainerArea
        Dim oSourceOutsideCorner As CD_OutsideCorner
        Dim oSourceMatRelNode As Node
        Dim oTargetContainerNode As Node

        Dim oSameMatRel As CD_MaterialRelation
        Dim iShelfLevel As Integer

        ' Unlike MoveContainer, the moved relation and, below, every shelf member end up not
        ' fixed.
        oMatRelation.bFixPos = False 'hier oFixposition-flag von oMAtrel zurücksetzen

        sStationOID = oMatRelation.sStationOID
        eSide = oMatRelation.eSide

        oSourceCA = oMatRelation.oContainerArea
        ' Source area and outside corner are both kept so that each can be merged and recalculated
        ' after the relation has left it.
        oSourceOutsideCorner = oMatRelation.oOutsideCorner

        If bViewIsVisible Then

            'mit der view arbeiten
            oSourceMatRelNode = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID).oNode_NET
            lSourceCAX = CInt(VB6.PixelsToTwipsX(oSourceMatRelNode.Rect.Left))
            lSourceCAY = CInt(VB6.PixelsToTwipsY(oSourceMatRelNode.Rect.Top))


            ' The same block width is passed to both collision checks in this method.
            lSourceBlockWidth = 15

            oTargetContainerNode = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oNode_NET
            lTargetCAX = CInt(VB6.PixelsToTwipsX(oTargetContainerNode.Rect.Left))
            lTargetCAY = CInt(VB6.PixelsToTwipsY(oTargetContainerNode.Rect.Top))

            ' Drop offset of the relation relative to this area, in twips, computed the same way
            ' as in MoveContainer.
            lXCoordinate = lSourceCAX - lTargetCAX
            lYCoordinate = lSourceCAY - lTargetCAY

            ' On collision the relation is taken out of every container area and attached to this
            ' area's outside corner. Its shelf members still get this area as their container
            ' area.
            If CollideWithOtherContainersPos(oMatRelation, lXCoordinate, lYCoordinate, lSourceBlockWidth) Then
                oMatRelation.oContainerArea = Nothing
                oMatRelation.oOutsideCorner = oOutsideCorner

                If oMatRelation.bIsShelf Then
                    For iShelfLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
                        For Each oSameMatRel In oMatRelation.oShelf(iShelfLevel)
                            oSameMatRel.oContainerArea = Me
                            oSameMatRel.oOutsideCorner = Nothing
                            oSameMatRel.bFixPos = False
                        Next
                    Next
                End If

                If IsSomething(oSourceCA) Then
                    ' The relation's area was just cleared, so any source area gets its containers
                    ' merged with this one and is redrawn.
                    If oSourceCA IsNot oMatRelation.oContainerArea Then
                        oCDAta.MergeContainersInSourceAndTarget(oSourceCA, Me, True, True, False)
                        oCViewController.Submit(oSourceCA, enumHint.H_UPDATE)
                    End If
                End If

                If IsSomething(oSourceOutsideCorner) Then
                    ' The source outside corner is only handled when it belongs to an area other
                    ' than the source area. Its area's containers are merged, but the source-side
                    ' flag is False here, unlike the call further down.
                    If oSourceOutsideCorner.oContainerArea IsNot oSourceCA Then
                        oCDAta.MergeContainersInSourceAndTarget(oSourceOutsideCorner.oContainerArea, Me, False, True, False)
                        oSourceOutsideCorner.CalcContainerPositions(False, Nothing)
                        oCViewController.Submit(oSourceOutsideCorner, enumHint.H_UPDATE)
                    End If
                End If

                oOutsideCorner.CalcContainerPositions(False, Nothing)
                oCViewController.Submit(oOutsideCorner, enumHint.H_UPDATE)

                Return True
            End If
        End If

        If IsSomething(oMatRelation.oContainerArea) Then oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, True, True)
        ' The relation is removed from both a previous area and a previous outside corner, since
        ' it may be held by either.
        If IsSomething(oMatRelation.oOutsideCorner) Then oMatRelation.oOutsideCorner.RemoveContainer(oMatRelation.sOID, True, True)

        If bViewIsVisible Then
            ' Records whether Y had to be clamped. Only then is the collision test repeated at the
            ' clamped position, because the clamped spot may overlap other containers.
            Dim bSetCYToFreeCA As Boolean = False
            Dim lOldCY As Integer

            oMatRelation.pGeometry.X = lSourceCAX - lTargetCAX
            If (lSourceCAY - lTargetCAY >= 0 And lSourceCAY - lTargetCAY + oMatRelation.GetTotalWidth() <= Me.pGeometry.Width) Then
                oMatRelation.pGeometry.Y = lSourceCAY - lTargetCAY
                bSetCYToFreeCA = False
            Else
                If lSourceCAY < lTargetCAY Then
                    oMatRelation.pGeometry.Y = 0
                    bSetCYToFreeCA = True
                End If
                ' Clamping to the bottom edge only counts as a change when it moves Y, e.g. area
                ' width 1000 and container width 300 already at Y 700 leave the flag as it was.
                If lSourceCAY - lTargetCAY + oMatRelation.GetTotalWidth() > Me.pGeometry.Width Then

                    lOldCY = oMatRelation.pGeometry.Y
                    oMatRelation.pGeometry.Y = Me.pGeometry.Width - oMatRelation.GetTotalWidth()
                    If lOldCY <> oMatRelation.pGeometry.Y Then

                        bSetCYToFreeCA = True

                    End If
                End If
            End If

            If bSetCYToFreeCA Then 'Sonst steht das DR drin komplett aber ausserhalb des CA beim OV! Senkrecht zum OV
                If CollideWithOtherContainersPos(oMatRelation, oMatRelation.pGeometry.X, oMatRelation.pGeometry.Y, lSourceBlockWidth) Then
                    oMatRelation.oContainerArea = Nothing
                    oMatRelation.oOutsideCorner = oOutsideCorner
                    oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oCViewController.Submit(oOutsideCorner, enumHint.H_UPDATE)
                    Return True
                End If
            End If
        End If

        oMatRelation.oContainerArea = Me

        If bViewIsVisible Then
            oMatRelation.CheckAndRepairYCoordinate()
        End If

        If oMatRelation.bIsShelf = True Then
            For iShelfLevel = 1 To oMatRelation.oShelf.lShelfLevelsCount
                For Each oSameMatRel In oMatRelation.oShelf(iShelfLevel)
                    oSameMatRel.oContainerArea = Me
                    oSameMatRel.oOutsideCorner = Nothing
                    oSameMatRel.bFixPos = False
                Next
            Next
        End If

        If ((sStationOID <> oMatRelation.sStationOID Or eSide <> oMatRelation.eSide) And
          (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or
          oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA)) Then

            ' The relation is listed as moved only for the duration of the planning recalculation,
            ' and RemoveAll clears the whole collection afterwards, not just this entry.
            oCViewController.collMovedContainers.AddReference(oMatRelation, False, False)
            oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
            oCViewController.collMovedContainers.RemoveAll()

        End If

        ' Same source cleanup as in the collision path, now run after the relation has been placed
        ' in this area.
        If IsSomething(oSourceCA) Then
            If oSourceCA IsNot oMatRelation.oContainerArea Then
                oCDAta.MergeContainersInSourceAndTarget(oSourceCA, Me, True, True, False)
                oCViewController.Submit(oSourceCA, enumHint.H_UPDATE)
            End If
        End If

        If IsSomething(oSourceOutsideCorner) Then
            If oSourceOutsideCorner.oContainerArea IsNot oSourceCA Then
                oCDAta.MergeContainersInSourceAndTarget(oSourceOutsideCorner.oContainerArea, Me, True, True, False)
                oSourceOutsideCorner.CalcContainerPositions(False, Nothing)
                oCViewController.Submit(oSourceOutsideCorner, enumHint.H_UPDATE)
            End If
        End If
        oCViewController.Submit(Me, enumHint.H_UPDATE)

        Return True
    End Function

    ''' <summary>
    ''' Pushes the insert X past any locked area or visible fixed container it overlaps. The item
    ''' positions are shifted by (lNextStationCount - 1) station lengths, so a count of 1 compares
    ''' them unshifted.
    ''' </summary>
    Public Sub SetContainerInsertPositionBehindFixContainer(ByVal oMatRelation As CD_MaterialRelation, ByVal lNextStationCount As Integer)
        Dim lGridWidth As Integer = oCDAta.oCSettings.oProject.DefaultStationLength
        Dim recFixCont As Rectangle
        Dim recFixPartsInDR As Rectangle

        Dim oMatRel As CD_MaterialRelation
        Dim oLockedArea As CD_LockedArea
        Dim lContainerPosEndX As Integer
        Dim i As Integer

        ' Each item is checked once in collection order, so a later push can move the container
        ' onto an item that was checked earlier.
        For i = 1 To collMatRelation.Count

            oMatRel = collMatRelation(i)

            If oMatRel.bIsLockedArea Then
                oLockedArea = oMatRel.oLockedArea
                ' The newer locked-area check uses a full rectangle intersection at the locked
                ' area's own coordinates, without the station offset, and moves X to the locked
                ' area's right edge.
                If oFeature.IsNewLockedArea Then
                    recFixCont = New Rectangle(oLockedArea.lStartX, oLockedArea.lStartY, oLockedArea.lLength, oLockedArea.lWidth)
                    recFixPartsInDR = New Rectangle(oMatRelation.pGeometry.X, oMatRelation.pGeometry.Y, CInt(oMatRelation.GetTotalLength()), CInt(oMatRelation.GetTotalWidth()))
                    If recFixCont.IntersectsWith(recFixPartsInDR) Then
                        oMatRelation.pGeometry.X = oLockedArea.lStartX + oLockedArea.lLength
                    End If
                Else
                    ' Interval overlap test: with station length 6000 and a count of 2, a locked
                    ' area from 1000 to 2000 is compared as 7000 to 8000. A container at 7500 with
                    ' length 1000 overlaps it and is moved to 8000.
                    If oLockedArea.lStart + (lNextStationCount - 1) * lGridWidth < oMatRelation.pGeometry.X + oMatRelation.GetTotalLength And oLockedArea.lEnd + (lNextStationCount - 1) * lGridWidth > oMatRelation.pGeometry.X Then
                        oMatRelation.pGeometry.X = oLockedArea.lEnd + (lNextStationCount - 1) * lGridWidth
                    End If
                End If
            Else
                ' Only visible fixed containers that are not in a shelf can block, since shelf
                ' members move with their shelf.
                If oMatRel.bIsInShelf = False And oMatRel.bFixPos Then
                    If oMatRel.bIsVisibleInContainerArea Then
                        lContainerPosEndX = oMatRel.pGeometry.X + oMatRel.GetTotalLength
                        If (oMatRel.pGeometry.X + (lNextStationCount - 1) * lGridWidth) < oMatRelation.pGeometry.X + oMatRelation.GetTotalLength And lContainerPosEndX + (lNextStationCount - 1) * lGridWidth > oMatRelation.pGeometry.X Then
                            oMatRelation.pGeometry.X = lContainerPosEndX + (lNextStationCount - 1) * lGridWidth
                        End If
                    End If
                End If
            End If
        Next
        ' When the container's end passes the end of the current station span (count times station
        ' length), the search continues in the next container area with the count increased by
        ' one. Without a next area, X stays as computed.
        If oMatRelation.pGeometry.X + oMatRelation.GetTotalLength > lNextStationCount * lGridWidth Then
            Dim oContainerAreaNext As CD_ContainerArea
            oContainerAreaNext = Me.GetNextContainerArea
            If Not oContainerAreaNext Is Nothing Then
                oContainerAreaNext.SetContainerInsertPositionBehindFixContainer(oMatRelation, lNextStationCount + 1)
            End If
        End If
    End Sub

End Class
