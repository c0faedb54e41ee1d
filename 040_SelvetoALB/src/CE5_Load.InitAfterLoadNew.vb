' After a layout is loaded and its backup stored, this code repairs where each container of the
' shared oCDAta lives: on a shelf, in a station's container area, or in an outside corner. It
' reads a collision tolerance, drops empty product variants and reparents containers, then makes
' three passes over colMaterialRelations. The first two passes move containers and collect the
' container areas they touch, which are recalculated once. Shelves emptied during load are deleted
' in between. The last pass attaches duplicate relations to their master's area, moves corrupt
' positions to outside corners, and precedes per-station recalculation, checks, the moved-objects
' dialog and container merging.
Imports Lassalle.Flow
Imports Router.Serialization
Imports EP.Data
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib

Partial Friend Class CE5_Load
    Implements I_Load

#Region "Fields"

#End Region 'Fields

#Region "Methods"

    ''' <summary>
    ''' Works only through shared state (oCDAta, oGlobalSettings, oCViewController, oCDataMan,
    ''' m_oParent) and the load helpers of this class, changing the loaded model in place.
    ''' </summary>
    Public Function InitAfterLoadAndBackupIsStoredNew() As Boolean
        ' Holds each container area whose contents changed in the second pass, keyed by sOID. Each
        ' area is added once, so each is recalculated only once after all moves are done.
        Dim oCAContained As New CD_ContainerAreaColl
        ' Holds the shelf father relations of shelved containers that use new logistics data. Each
        ' is added only once, keyed by the father's sOID.
        Dim oCMRelDUTbd As New CD_MaterialRelationColl
        Dim i As Integer
        Dim j As Integer
        Dim oCA As CD_ContainerArea
        Dim oGI As CD_GraphicInfo
        Dim oMR As CD_MaterialRelation
        Dim oMatRelContainerArea As CD_ContainerArea
        Dim oMRParent As CD_MaterialRelation = Nothing
        Const sCCKeyCollision As String = "Software\selveto\ergoplan\common"
        Const sCCValCollision As String = "DEL_COLLISION_CHK_TOL"
        Const lCCDefCollision As Integer = -2147483647 + 1
        Dim sCCResultCollision As String = ""
        Const bCCResultRetVal As Boolean = True

        Const sCCCheck1 As String = "Do not show this message anymore"
        Const sCCBtn1 As String = "OK"
        Dim oOC As CD_OutsideCorner
        Dim oShelf As CD_Shelf
        Dim oSTA As CD_Station
        Dim oMR1 As CD_MaterialRelation
        Dim sTemp As String

        ' Only a non-empty registry result overwrites lCollisionDetectionllowance. An unset value
        ' leaves the allowance unchanged; the key is read a second time to assign it.
        If gGetKeyValue(sCCKeyCollision, sCCValCollision, lCCDefCollision, sCCResultCollision, bCCResultRetVal) <> vbNullString Then
            oCDAta.lCollisionDetectionllowance = gGetKeyValue(sCCKeyCollision, sCCValCollision, lCCDefCollision, sCCResultCollision, bCCResultRetVal)
        End If

        oCDAta.RemoveEmptyProductVariants(True)

        ' Runs before any relation is inspected, so every pass below sees the reparented
        ' containers.
        ReparentContainersAfterLoadNew()

        For Each oMR In oCDAta.colMaterialRelations
            ' And binds tighter than Or here. The test is therefore (visible in its area, a
            ' container, not in an outside corner) or (in an outside corner and a container).
            If oMR.bIsVisibleInContainerArea And oMR.bIsContainer And oMR.bContainerIsInOC = False Or _
                        oMR.bContainerIsInOC And oMR.bIsContainer Then

                ' A container flagged for removal from its shelf leaves its shelf level. It passes
                ' through the outside corner of the shelf father's area and finally lands in the
                ' station's outside corner on its bunch's side.
                If oMR.bIsInShelf And oMR.bRemoveFromShelfAfterLoad Then
                    With oMR.oShelf
                        oMR.oShelf(oMR.lShelfLevel).Remove(oMR.sOID)
                        .oFatherMatRel.oContainerArea.oOutsideCorner.AddMatRel(oMR, False, False, True, False, False, False, True)
                        If IsSomething(oMR.oContainerArea) Then
                            oMR.oContainerArea.RemoveContainer(oMR.sOID, False, False)
                        End If
                        ' The bunch's side selects which of the station's two container areas,
                        ' left or right, receives the container.
                        oMR.eSide = oMR.oContainerBunch.eSide
                        oMR.oContainerBunch.oProcess.oWorkplace.oStation. _
                            oContainerArea(oMR.eSide).oOutsideCorner.AddMatRel(oMR, False, False, True, False, False, True, True)
                        ' Clearing both fix flags and requesting recalculation lets the area's
                        ' position calculation place the container anew rather than at its saved
                        ' spot.
                        oMR.bFixPos = False
                        oMR.bFixSide = False
                        oMR.bNeedsRecalcOfPosition = True
                        If IsSomething(oMR.oContainerArea) Then
                            oMR.oContainerArea.bNeedsRecalcOfPositions = True
                        End If
                    End With
                End If
            End If
        Next
        For Each oMR In oCDAta.colMaterialRelations
            If oMR.bIsContainer Then
                ' With automatic shelf handling, a changed container that is not yet shelved and
                ' uses new logistics data is offered to a shelf. This only happens if
                ' CanBePutIntoShelf(0) allows it.
                If Not oMR.bIsInShelf And oMR.bContainerDataChangedInE5 And oMR.bUseNewLogisticsData _
                        And oGlobalSettings.bAutomaticShelfHandling Then
                    If oMR.CanBePutIntoShelf(0) Then
                        If IsSomething(oMR.oContainerArea) Then
                            ' The outside corner is read from the area before the container is
                            ' removed from it. Without an area, the relation's own corner is used.
                            oOC = oMR.oContainerArea.oOutsideCorner
                            oMR.oContainerArea.RemoveContainer(oMR.sOID, True, False)

                        Else
                            oOC = oMR.oOutsideCorner
                        End If
                        If IsSomething(oOC) Then
                            oOC.RemoveContainer(oMR.sOID, True, False)
                            oOC.AddMatRel(oMR, False, False, True, False, False, True, True)
                        End If
                    End If
                End If
            End If
            If oMR.bIsInShelf And oMR.bUseNewLogisticsData Then
                ' Shelf fathers are deduplicated by sOID, so a shelf holding several such
                ' containers is recorded once.
                If Not oCMRelDUTbd.IsItem(oMR.oShelf.oFatherMatRel.sOID) Then
                    oCMRelDUTbd.AddReference(oMR.oShelf.oFatherMatRel, False, False)
                End If
            End If
            ' Same precedence as above: (delete fixed position and visible in area) or (in outside
            ' corner and delete fixed position).
            If oMR.bDeleteFixPosAfterLoad And oMR.bIsVisibleInContainerArea Or _
                    oMR.bContainerIsInOC And oMR.bDeleteFixPosAfterLoad Then

                oMR.bFixSide = False
                oMR.bFixPos = False
                If IsSomething(oMR.oContainerArea) Then
                    ' The area is kept in a local because the container leaves it next, and the
                    ' area still has to be queued in oCAContained for recalculation.
                    oMatRelContainerArea = oMR.oContainerArea

                    oMR.oContainerArea.RemoveContainer(oMR.sOID, False, False)
                    oMR.eSide = oMR.oContainerBunch.eSide
                    ' Both branches move the container to the station's outside corner on its
                    ' bunch's side. They differ only in the sixth AddMatRel flag, which is True
                    ' for relations using new logistics data.
                    If oMR.bUseNewLogisticsData = False Then
                        oMR.oContainerBunch.oProcess.oWorkplace.oStation. _
                            oContainerArea(oMR.eSide).oOutsideCorner.AddMatRel(oMR, False, False, True, False, False, False, False)
                    Else
                        oMR.oContainerBunch.oProcess.oWorkplace.oStation. _
                           oContainerArea(oMR.eSide).oOutsideCorner.AddMatRel(oMR, False, False, True, False, False, True, False)
                    End If

                    If Not oCAContained.IsItem(oMatRelContainerArea.sOID) Then
                        oCAContained.AddReference(oMatRelContainerArea)
                    End If
                End If
            ElseIf (oMR.bUseNewLogisticsData Or oMR.bContainerDataChangedInE5) And IsSomething(oMR.oContainerArea) Then
                If Not oCAContained.IsItem(oMR.oContainerArea.sOID) Then
                    oCAContained.AddReference(oMR.oContainerArea)
                End If
            End If
        Next

        ' Each shelf's father relation is passed to ReparentMovedContainerInContainerArea. The
        ' whole shelf loop is then run a second time.
        For Each oShelf In oCDAta.collShelves
            oCDAta.ReparentMovedContainerInContainerArea(oShelf.oFatherMatRel)
        Next
        For Each oShelf In oCDAta.collShelves
            oCDAta.ReparentMovedContainerInContainerArea(oShelf.oFatherMatRel)
        Next

        ' Recalculation happens only after both passes, so an area that gained or lost several
        ' containers is laid out once.
        For Each oCA In oCAContained
            oCA.CalcContainerPositions(False, Nothing)
        Next
        For Each oMR In oCMRelDUTbd
        Next
        oCMRelDUTbd.RemoveAll()
        oCMRelDUTbd = Nothing

        oCAContained = Nothing

        ' An index loop is used because shelves are removed from collShelves inside it. After a
        ' removal, i = i - 1 keeps the index on the shelf that moved up. Example: with 3 shelves,
        ' removing shelf 2 at i = 2 sets i to 1; the increment returns it to 2, now the former
        ' shelf 3.
        i = 1
        Do While i <= oCDAta.collShelves.Count
            oShelf = oCDAta.collShelves.Item(i)
            ' A shelf is deleted only if it lost containers during load, its IsEmpty result
            ' compares equal to 0, and automatic shelf handling is on. Otherwise its containers
            ' are relinked in the Else branch.
            If oShelf.bContainersRemovedDuringLoad And oShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling Then
                If IsSomething(oShelf.oFatherMatRel) Then
                    oCA = oShelf.oFatherMatRel.oContainerArea
                    If IsSomething(oCA) Then
                        oShelf.oFatherMatRel.oContainerArea.RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
                        oCA.bNeedsRecalcOfPositions = True
                    Else
                        oOC = oShelf.oFatherMatRel.oOutsideCorner
                        If IsSomething(oOC) Then
                            oShelf.oFatherMatRel.oOutsideCorner.RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
                        End If
                    End If
                    ' The views receive H_DELETE for the shelf's father relation before the shelf
                    ' leaves collShelves.
                    oCViewController.Submit(CType(oShelf.oFatherMatRel, _CDDataObject), enumHint.H_DELETE)
                    oCDAta.collShelves.Remove(oShelf.sOID)
                    i = i - 1
                End If
            Else
                ' Every container on every level of a kept shelf takes its father's placement. It
                ' gets the father's area with the corner cleared, or, without an area, the
                ' father's corner with the area cleared. If the father has neither, the links stay
                ' as they were.
                For j = 1 To oShelf.lShelfLevelsCount
                    For Each oMR In oShelf(j)
                        If Not oShelf.oFatherMatRel.oContainerArea Is Nothing Then
                            oMR.oContainerArea = oShelf.oFatherMatRel.oContainerArea
                            oMR.oOutsideCorner = Nothing
                        ElseIf Not oShelf.oFatherMatRel.oOutsideCorner Is Nothing Then
                            oMR.oOutsideCorner = oShelf.oFatherMatRel.oOutsideCorner
                            oMR.oContainerArea = Nothing
                        End If
                    Next
                Next
            End If
            i = i + 1
        Loop

        ' Final pass. Relations in a locked area are skipped entirely, keeping their links and
        ' geometry as loaded.
        For Each oMR In oCDAta.colMaterialRelations
            If oMR.bIsLockedArea Then
                'empty block: nothing to do
            Else
                If Not oCDAta.bFixLayout Then
                    If oMR.bContainerDataChangedInE5 Then
                        oMR.collGraphicRelationOIDs.RemoveAll()
                    End If
                    ' For settings versions below 211, a shelved container's Y is recomputed from
                    ' the right edge of the shelf. Example: inner width 1200 and total width 400
                    ' give Y = 800.
                    If oMR.bIsInShelf And Not oMR.oShelf Is Nothing And oCDAta.oCSettings.lVialeVersion < 211 Then
                        oMR.pGeometry.Y = oMR.oShelf.pInnerGeometry.Width - oMR.GetTotalWidth
                        oMR.collGraphicRelationOIDs.RemoveAll()
                    End If
                End If
                ' A master given by internal UUID is resolved to its sOID. If no relation matches,
                ' any existing sMasterMatRelationOID is kept.
                If oMR.sMasterInternalUUID <> vbNullString Then
                    oMRParent = oCDAta.GetMaterialRelationByInternalID(oMR.sMasterInternalUUID)
                    If Not oMRParent Is Nothing Then
                        oMR.sMasterMatRelationOID = oMRParent.sOID
                    End If
                End If
                If (oMR.sMasterMatRelationOID <> vbNullString) Then
                    ' Only hidden duplicates with a real, non-temporary ID are attached to a
                    ' master. A visible container or one in an outside corner keeps its own
                    ' placement.
                    If (Not oMR.bIsVisibleInContainerArea) And (Not oMR.bContainerIsInOC) And Not oCDataMan.IsTempID(oMR.sOID) Then
                        oMRParent = oCDAta.GetMatRelFromOID(oMR.sMasterMatRelationOID)
                        If Not oMRParent Is Nothing Then
                            ' In station mode, the duplicate joins the collDupMatRelation of the
                            ' master's station area on the duplicate's own side. It then drops its
                            ' own area, corner and visibility, and uses the master for material
                            ' planning.
                            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                                If Not oMRParent.oContainerArea Is Nothing Then
                                    oMRParent.oContainerArea.oStation.oContainerArea(oMR.eSide).collDupMatRelation.AddReference(oMR, False, False)

                                    oMR.oContainerArea = Nothing
                                    oMR.oOutsideCorner = Nothing
                                    oMR.bContainerIsVisibleInOC = False
                                    oMR.bContainerIsVisible = False
                                    oMR.bIsMasterForMaterialPlanning = False
                                    oMR.bUseMasterForMaterialPlanning = True

                                    If IsSomething(oMRParent.oContainerArea) Then
                                        oMR.sContAreaOID = oMRParent.oContainerArea.sOID()
                                    End If
                                ElseIf Not oMRParent.oOutsideCorner Is Nothing Then
                                    ' A master that sits only in an outside corner is reached
                                    ' through that corner's container area.
                                    oMRParent.oOutsideCorner.oContainerArea.oStation.oContainerArea(oMR.eSide).collDupMatRelation.AddReference(oMR, False, False)

                                    oMR.oContainerArea = Nothing
                                    oMR.oOutsideCorner = Nothing
                                    oMR.bContainerIsVisibleInOC = False
                                    oMR.bContainerIsVisible = False
                                    oMR.bIsMasterForMaterialPlanning = False
                                    oMR.bUseMasterForMaterialPlanning = True

                                    If IsSomething(oMRParent.oOutsideCorner.oContainerArea) Then
                                        oMR.sContAreaOID = oMRParent.oOutsideCorner.oContainerArea.sOID()
                                    End If

                                End If
                            ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                                If Not oMRParent.oContainerArea Is Nothing Then
                                    oMRParent.oContainerArea.collDupMatRelation.AddReference(oMR, False, False)

                                    oMR.oContainerArea = Nothing
                                    oMR.oOutsideCorner = Nothing
                                    oMR.bContainerIsVisibleInOC = False
                                    oMR.bContainerIsVisible = False
                                    oMR.bIsMasterForMaterialPlanning = False
                                    oMR.bUseMasterForMaterialPlanning = True

                                    If IsSomething(oMRParent.oContainerArea) Then
                                        oMR.sContAreaOID = oMRParent.oContainerArea.sOID()
                                    End If
                                ElseIf Not oMRParent.oOutsideCorner Is Nothing Then
                                    oMRParent.oOutsideCorner.oContainerArea.collDupMatRelation.AddReference(oMR, False, False)

                                    oMR.oContainerArea = Nothing
                                    oMR.oOutsideCorner = Nothing
                                    oMR.bContainerIsVisibleInOC = False
                                    oMR.bContainerIsVisible = False
                                    oMR.bIsMasterForMaterialPlanning = False
                                    oMR.bUseMasterForMaterialPlanning = True

                                    If IsSomething(oMRParent.oOutsideCorner.oContainerArea) Then
                                        oMR.sContAreaOID = oMRParent.oOutsideCorner.oContainerArea.sOID()
                                    End If

                                End If

                            End If
                        End If
                    End If
                End If

                ' A container marked as being in an outside corner but still linked to an area is
                ' moved to that area's corner.
                If oMR.bContainerIsInOC Then
                    If IsSomething(oMR.oContainerArea) Then
                        If oMR.bIsInShelf Then
                            ' The shelf father's flag decides the outcome. Either father and
                            ' container both move to the corner, or the container follows the
                            ' father's area.
                            If oMR.oShelf.oFatherMatRel.bContainerIsInOC Then
                                ' container on shelf is in OC
                                oMR.oShelf.oFatherMatRel.oOutsideCorner = oMR.oContainerArea.oOutsideCorner
                                oMR.oOutsideCorner = oMR.oContainerArea.oOutsideCorner
                                oMR.oContainerArea = Nothing
                                ' shelf must not show that it needs a container in CA
                                oMR.oShelf.oFatherMatRel.oContainerArea = Nothing
                            Else
                                ' container on shelf is in CA
                                oMR.oContainerArea = oMR.oShelf.oFatherMatRel.oContainerArea
                                oMR.oOutsideCorner = Nothing
                            End If
                        Else
                            oMR.oOutsideCorner = oMR.oContainerArea.oOutsideCorner
                            oMR.oContainerArea = Nothing
                        End If
                    End If
                End If

                ' New, repositioned, temporary or changed containers are taken out of their area.
                ' Their oOutsideCorner is set to that area's corner, while oContainerArea itself
                ' is left as it was.
                If oMR.bHasNewContainerInE5 Or oMR.bRepositionAfterLoad Or oCDataMan.IsTempID(oMR.sOID) Or oMR.bContainerDataChangedInE5 Then
                    If Not oMR.oContainerArea Is Nothing Then
                        oMatRelContainerArea = oMR.oContainerArea
                        If IsSomething(oMatRelContainerArea) Then
                            oMatRelContainerArea.RemoveContainer(oMR.sOID, False, False)
                            ' OC must be set because other functions check AddRel on OC
                            oMR.oOutsideCorner = oMatRelContainerArea.oOutsideCorner
                        End If
                    Else
                        If Not oMR.oOutsideCorner Is Nothing Then
                            ' A container only in an outside corner is removed from the area that
                            ' owns the corner.
                            oMatRelContainerArea = oMR.oOutsideCorner.oContainerArea
                            If IsSomething(oMatRelContainerArea) Then
                                oMatRelContainerArea.RemoveContainer(oMR.sOID, False, False)
                                oMR.oOutsideCorner = oMatRelContainerArea.oOutsideCorner
                            End If
                        End If
                    End If
                End If
                ' Negative X or Y for an area container that is not on a shelf is treated as a
                ' corrupt position.
                If (oMR.pGeometry.X < 0 Or oMR.pGeometry.Y < 0) And oMR.oContainerArea Is Nothing = False And oMR.bIsInShelf = False Then
                    ' bCCDoNotShowPosMessage is not local. Once the user ticks the checkbox, the
                    ' message is suppressed for all later relations.
                    If bCCDoNotShowPosMessage = False Then
                        sTemp = TT("One or more containers have corrupt position matrix.") & vbNewLine & TT("These containers will be placed in outside corner.")
                        dlgMsgBox.ShowDialog_Renamed(sTemp, TT("Corrupt position matrix"), enumMsgBoxIcon.MBI_INFORMATION, TT(sCCCheck1), sCCBtn1, "", "", "", "")
                        ' The dialog result is a bit set; only the MBR_CHECKBOX1 bit is tested.
                        If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) <> 0 Then
                            bCCDoNotShowPosMessage = True
                        End If
                    End If
                    ' The log names the shelf or material, the side (left or right) and the
                    ' station. oContainerArea must still be set at this point.
                    If oMR.bIsShelf Then
                        oCApp.Log(TT("Shelf ") + oMR.oShelf.sName + TT(" has been placed in outside corner of ") + _
                                  IIf(oMR.oContainerArea.eSide = enumSide.S_LEFT, _
                                  "left container area of ", "right container area of ") + _
                                  oMR.oContainerArea.oStation.sName.ToString + vbNewLine, _
                                  TT("Corrupt position matrix of container    "))
                    Else
                        oCApp.Log(TT("Container ") + oMR.oMaterial.sName + TT(" has been placed in outside corner of ") + _
                                  IIf(oMR.oContainerArea.eSide = enumSide.S_LEFT, _
                                  "left container area of ", "right container area of ") + _
                                  oMR.oContainerArea.oStation.sName.ToString + vbNewLine, _
                                  TT("Corrupt position matrix of container    "))
                    End If
                    ' The corner is taken while oContainerArea is still set. The area link is
                    ' cleared last because the log and the shelf loop below still read it.
                    oMR.oOutsideCorner = oMR.oContainerArea.oOutsideCorner

                    ' delete all containers from shelf
                    If oMR.bIsShelf Then
                        ' Reuses i, which the shelf loop above no longer needs. Every container on
                        ' every level is moved to the same corner as its shelf.
                        For i = 1 To oMR.oShelf.lNumberOfLevels
                            For Each oMR1 In oMR.oShelf(i)
                                oMR1.oContainerArea = Nothing
                                oMR1.oOutsideCorner = Nothing
                                oMR1.oOutsideCorner = oMR.oContainerArea.oOutsideCorner
                            Next
                        Next i
                    End If
                    oMR.oContainerArea = Nothing
                End If

            End If
        Next
        ' Only areas flagged for recalculation are laid out: fixed positions first, then the rest,
        ' then the flag is reset. Both outside corners of every station are arranged in page
        ' sequence.
        For Each oSTA In oCDAta.oLine.collStations
            If oSTA.oContainerArea(enumSide.S_LEFT).bNeedsRecalcOfPositions Then
                oSTA.oContainerArea(enumSide.S_LEFT).CalcFixContainerPositions(-1)
                oSTA.oContainerArea(enumSide.S_LEFT).CalcContainerPositions(False, Nothing)
                oSTA.oContainerArea(enumSide.S_LEFT).bNeedsRecalcOfPositions = False
            End If
            If oSTA.oContainerArea(enumSide.S_RIGHT).bNeedsRecalcOfPositions Then
                oSTA.oContainerArea(enumSide.S_RIGHT).CalcFixContainerPositions(-1)
                oSTA.oContainerArea(enumSide.S_RIGHT).CalcContainerPositions(False, Nothing)
                oSTA.oContainerArea(enumSide.S_RIGHT).bNeedsRecalcOfPositions = False
            End If
            If IsSomething(oSTA.oContainerArea(enumSide.S_LEFT).oOutsideCorner) Then
                oSTA.oContainerArea(enumSide.S_LEFT).oOutsideCorner.ArrangeAllContainersInPageSeq()
            End If
            If IsSomething(oSTA.oContainerArea(enumSide.S_RIGHT).oOutsideCorner) Then
                oSTA.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.ArrangeAllContainersInPageSeq()
            End If
        Next
        ' Runs the TSA and unused-tool checks after all placements are final.
        lInitAfterLoadABIS_CheckTSAs()

        lInitAfterLoad_CheckForUnusedTools()

        ' Shown only when moved layout objects were collected; the balancing then counts as
        ' changed.
        If m_oParent.collMovedMatRelsInLayout.Count > 0 Then
            dlgMovedObjectsInLayout.InitDialog()
            gShowDialog(dlgMovedObjectsInLayout)
            dlgMovedObjectsInLayout.Close()
            ' Showing the dialog marks the data as dirty, so the moved objects count as an unsaved
            ' change.
            oCDAta.SetDirty(True)
        End If

        ' Merging runs only after positions are final and master links are set. Material-area mode
        ' merges per side, station mode merges per station. Its outside corners, recalculated for the
        ' views, leave the balancing as changed as it was.
        Dim bDirty As Boolean = oCDAta.IsDirty()
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oSTA In oCDAta.oLine.collStations
                oSTA.oContainerArea(enumSide.S_LEFT).MergeContainers(True, False, False)
                oSTA.oContainerArea(enumSide.S_RIGHT).MergeContainers(True, False, False)
            Next
        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            For Each oSTA In oCDAta.oLine.collStations
                oSTA.MergeContainers(True, False, False)
            Next
        End If
        oCDAta.SetDirty(bDirty)
        ' Runs after the dirty flag has been restored, so it is not covered by that restoration.
        RepairMultiCycleLimit()

        ' AndAlso skips the consistency check in every logistics mode except identical processes.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS AndAlso _
            Not oCDAta.CheckIdenticalProcessesPartConsistency() Then
        End If
    End Function

#End Region 'Methods

End Class
