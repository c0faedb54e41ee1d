' Colours the balancing view's nodes for container areas whose outside corner holds material
' relations, and merges duplicate material relations inside each station so that one master stays
' placed while the others refer to it. The marking methods look up the screen object by the
' container area's OID and change only the node's fill colour; the first marking method and the
' rearrange method also submit H_UPDATE hints to the view controller. The merge handles one
' station at a time. It collects relations from both container areas, both outside corners and the
' incomplete entries of the duplicate lists, makes the first relation of each kind the master,
' removes the rest from the view, re-places the masters and recalculates the affected corners.
' Working collections and side flags are emptied at the end of each station, so duplicates are
' only found within one station.
#Region "Imports"

#End Region

Partial Class CD_Data
    Implements _CDDataObject

#Region "Fields"

#End Region


#Region "Properties"


#End Region


#Region "Methods"

    ''' <summary>
    ''' Runs for every station without checking the feature switch or the m_MarkMatArea setting.
    ''' Only areas whose outside corner holds at least one relation are coloured with m_color, and
    ''' each one is then submitted as H_UPDATE so the view redraws it. Areas with an empty corner
    ''' keep whatever colour they already had.
    ''' </summary>
    Public Sub MarkInconsistentMatArea()
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            If oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Count > 0 Then
                ' The screen object is keyed by the container area's OID, not the corner's, so the
                ' colour lands on the area node. A missing screen object or node skips that side
                ' without error.
                Dim oSO As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID)
                If IsSomething(oSO) Then
                    Dim oNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID).oNode_NET
                    If IsNothing(oNode) = False Then
                        oNode.FillColor = oCDAta.oCSettings.oBalancing.m_color
                        Call oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    End If
                End If
            End If
            ' Same steps as the left side; both sides of a station are checked independently of
            ' each other.
            If oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Count > 0 Then
                Dim oSO As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID)
                If IsSomething(oSO) Then
                    Dim oNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID).oNode_NET
                    If IsNothing(oNode) = False Then
                        oNode.FillColor = oCDAta.oCSettings.oBalancing.m_color
                        Call oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                    End If
                End If
            End If
        Next oStation
    End Sub

    ''' <summary>
    ''' Recolours the area of a single corner, but only when the advanced material plan feature and
    ''' m_MarkMatArea are both on; And evaluates both operands. No update hint is submitted here.
    ''' </summary>
    Public Sub MarkInconsistentMatArea(ByVal outsideCorner As CD_OutsideCorner)
        If oFeature.IsAdvMatPlan And oCDAta.oCSettings.oBalancing.m_MarkMatArea Then
            Dim oSO As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(outsideCorner.oContainerArea.sOID)
            If IsSomething(oSO) Then
                Dim oNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(outsideCorner.oContainerArea.sOID).oNode_NET
                If IsNothing(oNode) = False Then
                    ' Unlike the loop versions, an empty corner resets its area to green, so
                    ' removing the last relation clears the mark; any relation in the corner
                    ' applies the configured colour.
                    If outsideCorner.collMatRelation.Count = 0 Then
                        oNode.FillColor = Drawing.ColorTranslator.FromWin32(GREEN)
                    Else
                        oNode.FillColor = oCDAta.oCSettings.oBalancing.m_color
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the current m_MarkMatArea setting to every area whose corner holds relations: with
    ''' the setting on the area takes m_color, with it off it goes back to green. Areas whose corner
    ''' is empty are skipped in both cases, and no update hint is submitted.
    ''' </summary>
    Public Sub MarkAllInconsistentMatArea()
        If oFeature.IsAdvMatPlan Then
            For Each oStation As CD_Station In oCDAta.oLine.collStations
                If oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Count > 0 Then
                    Dim oSO As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID)
                    If IsSomething(oSO) Then
                        Dim oNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_LEFT).sOID).oNode_NET
                        If IsNothing(oNode) = False Then
                            If oCDAta.oCSettings.oBalancing.m_MarkMatArea Then
                                oNode.FillColor = oCDAta.oCSettings.oBalancing.m_color
                            Else
                                oNode.FillColor = Drawing.ColorTranslator.FromWin32(GREEN)
                            End If
                        End If
                    End If
                End If
                If oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Count > 0 Then
                    Dim oSO As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID)
                    If IsSomething(oSO) Then
                        Dim oNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(oStation.oContainerArea(enumSide.S_RIGHT).sOID).oNode_NET
                        If IsNothing(oNode) = False Then
                            If oCDAta.oCSettings.oBalancing.m_MarkMatArea Then
                                oNode.FillColor = oCDAta.oCSettings.oBalancing.m_color
                            Else
                                oNode.FillColor = Drawing.ColorTranslator.FromWin32(GREEN)
                            End If
                        End If
                    End If
                End If
            Next oStation
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the container positions of one area and, on success, submits H_UPDATE for both
    ''' the area and its outside corner. The result is RV_TRUE or RV_FALSE, following
    ''' CalcContainerPositionsNew. A Nothing area reaches End Function with no Return, so the caller
    ''' receives Nothing. bRecalcAllMatArea is passed through as the last argument.
    ''' </summary>
    Public Function lRearrangeMatArea(ByRef oContArea As CD_ContainerArea, Optional ByVal bRecalcAllMatArea As Boolean = False)
        If IsSomething(oContArea) Then
            If oContArea.CalcContainerPositionsNew(False, Nothing, False, True, False, bRecalcAllMatArea) Then
                Call oCViewController.Submit(oContArea, enumHint.H_UPDATE)
                Call oCViewController.Submit(oContArea.oOutsideCorner, enumHint.H_UPDATE)
                Return enumReturnValue.RV_TRUE
            Else
                Return enumReturnValue.RV_FALSE
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Merges all duplicate material relations in all stations in order to establish integrity in the material plan.
    ''' </summary>
    Public Sub MergeContainersInAllStations(Optional ByVal bDoNotDisturbContAreaPartBins As Boolean = False)
        ' Per-station flags telling whether the left or right outside corner must be recalculated
        ' and redrawn once the station is done.
        Dim bAreInLeft As Boolean = False
        Dim bAreInRight As Boolean = False
        ' Working lists reused for each station: every candidate relation in collection order, the
        ' elected masters, and, for each side, the duplicate-list entries that have neither an
        ' area nor a corner.
        Dim collAllMatRelColl As New CD_MaterialRelationColl()
        Dim collAllMasterMatRel As New CD_MaterialRelationColl()
        Dim collIncompleteProcMatRelLeft As New CD_MaterialRelationColl()
        Dim collIncompleteProcMatRelRight As New CD_MaterialRelationColl()
        For Each oStation As CD_Station In oCDAta.oLine.collStations

            'Kopie der Materialbeziehnungen in den Containerfeldern der Station erstellen
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                ' Locked area relations are left out, so they become neither master nor duplicate;
                ' the corner relations below are collected without this check.
                If oMatRel.bIsLockedArea = False Then collAllMatRelColl.AddReferenceAtEnd(oMatRel)
            Next oMatRel
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                If oMatRel.bIsLockedArea = False Then collAllMatRelColl.AddReferenceAtEnd(oMatRel)
            Next oMatRel

            'Kopie der Materialbeziehnungen in den Eckfeldern der Station erstellen
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                collAllMatRelColl.AddReferenceAtEnd(oMatRel)
            Next oMatRel
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                collAllMatRelColl.AddReferenceAtEnd(oMatRel)
            Next oMatRel

            'Material(-Beziehungen) erfassen welche sich in der doppelten Beziehungsliste befinden, sowie diese temporär wieder in die normale Beziehungsliste verschieben
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation
                ' A relation with a process is kept only if its product variant is still in
                ' colProductVariant and the process is balanced; relations without a process go on
                ' to the next check. Skipped entries are lost when the duplicate lists are cleared
                ' below.
                If Not oMatRel.oMaterial.oProcess Is Nothing Then
                    If oCDAta.colProductVariant.IsItem(oMatRel.oMaterial.oProcess.oProductVariant.sOID) And oMatRel.oMaterial.oProcess.IsBalanced Then
                    Else
                        Continue For
                    End If
                End If
                ' Only entries with neither area nor corner are collected again. Entries that
                ' still point to an area or corner come back only if they are still in that area's
                ' or corner's own relation list.
                If (oMatRel.oContainerArea Is Nothing) And (oMatRel.oOutsideCorner Is Nothing) Then
                    collIncompleteProcMatRelLeft.AddReference(oMatRel)
                    collAllMatRelColl.AddReferenceAtEnd(oMatRel)
                End If
            Next oMatRel
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation
                If Not oMatRel.oMaterial.oProcess Is Nothing Then
                    If oCDAta.colProductVariant.IsItem(oMatRel.oMaterial.oProcess.oProductVariant.sOID) And oMatRel.oMaterial.oProcess.IsBalanced Then
                    Else
                        Continue For
                    End If
                End If
                If (oMatRel.oContainerArea Is Nothing) And (oMatRel.oOutsideCorner Is Nothing) Then
                    collIncompleteProcMatRelRight.AddReference(oMatRel)
                    collAllMatRelColl.AddReferenceAtEnd(oMatRel)
                End If
            Next oMatRel

            'Die duplizierten Materialen aus den Containerfeldern entfernen und nur ein Material eines Typs aufbewahren
            oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation.RemoveAll()
            ' Both duplicate lists are rebuilt from scratch in the next loop, so a relation that
            ' is no longer a duplicate drops out of them.
            oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.RemoveAll()

            ' Collection order decides which relation becomes master: left area, right area, left
            ' corner, right corner, then incomplete left and right entries. Example: a material in
            ' the left area and again in the right corner keeps the left-area relation as master.
            ' The corner relation goes to the duplicate list of that corner's container area and
            ' gets the master's OID.
            For i As Integer = 1 To collAllMatRelColl.Count
                Dim oMatRel As CD_MaterialRelation = collAllMatRelColl.Item(i)

                ' Shelf relations are neither elected as master nor marked as duplicates, so the
                ' merge leaves them as they are.
                If Not oMatRel.bIsShelf Then
                    Dim oMasterMatRel As CD_MaterialRelation = collAllMasterMatRel.GetSameMatRelation(oMatRel)
                    If oMasterMatRel Is Nothing Then
                        Call collAllMasterMatRel.AddReferenceAtEnd(oMatRel)
                    Else
                        ' The duplicate list is chosen by where the relation sits, and an
                        ' incomplete entry goes back to the side it came from. A relation that
                        ' matches none of these branches still gets a master OID but joins no
                        ' duplicate list.
                        If Not oMatRel.oContainerArea Is Nothing Then
                            Call oMatRel.oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        ElseIf Not oMatRel.oOutsideCorner Is Nothing Then
                            Call oMatRel.oOutsideCorner.oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        ElseIf collIncompleteProcMatRelLeft.IsItem(oMatRel.sOID) Then
                            Call oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation.AddReference(oMatRel)
                        ElseIf collIncompleteProcMatRelRight.IsItem(oMatRel.sOID) Then
                            Call oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.AddReference(oMatRel)
                        End If
                        oMatRel.sMasterMatRelationOID = oMasterMatRel.sOID
                    End If
                End If
            Next i

            ' Each duplicate is taken out of its area or corner and records in sContAreaOID the
            ' area it sat in, or the corner's own area for corner relations. A delete is
            ' submitted, and the side flagged, only when the symbol was visible. Incomplete
            ' entries have no area or corner, so only the flag changes at the end of the loop
            ' apply to them.
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation
                'Wenn sich die doppelte Materialbez. im Container befindet
                If Not oMatRel.oContainerArea Is Nothing Then
                    oMatRel.sContAreaOID = oMatRel.oContainerArea.sOID
                    oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID)
                    If oMatRel.bIsVisibleInContainerArea Then
                        Call oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                        bAreInLeft = True
                    End If
                End If
                'Wenn sich die doppelte Materialbez. in der Ecke befindet (in einer Station gibt es nur eine Ecke mit Flicken. z.B. "L1")
                If Not oMatRel.oOutsideCorner Is Nothing Then
                    oMatRel.sContAreaOID = oMatRel.oOutsideCorner.oContainerArea.sOID
                    oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)
                    ' A corner duplicate counts as shown only if it is visible both in the
                    ' container area and in the corner.
                    If oMatRel.bIsVisibleInContainerArea And oMatRel.bContainerIsVisibleInOC Then
                        Call oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                        bAreInLeft = True
                    End If
                End If
                ' Final state of every duplicate: hidden in area and corner, not a master, and
                ' using its master for material planning.
                oMatRel.bContainerIsVisible = False
                oMatRel.bContainerIsVisibleInOC = False
                oMatRel.bIsMasterForMaterialPlanning = False
                oMatRel.bUseMasterForMaterialPlanning = True
            Next oMatRel

            ' Mirrors the left-side pass; bAreInRight follows the side of the duplicate list, not
            ' the side of the corner the relation sat in.
            For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation
                'Wenn sich die doppelte Materialbez. im Container befindet
                If Not oMatRel.oContainerArea Is Nothing Then
                    oMatRel.sContAreaOID = oMatRel.oContainerArea.sOID
                    oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID)
                    If oMatRel.bIsVisibleInContainerArea Then
                        Call oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                        bAreInRight = True
                    End If
                End If
                'Wenn sich die doppelte Materialbez. in der Ecke befindet (in einer Station gibt es nur eine Ecke mit Flicken. z.B. "L1")
                If Not oMatRel.oOutsideCorner Is Nothing Then
                    oMatRel.sContAreaOID = oMatRel.oOutsideCorner.oContainerArea.sOID
                    oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)
                    If oMatRel.bIsVisibleInContainerArea And oMatRel.bContainerIsVisibleInOC Then
                        Call oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                        bAreInRight = True
                    End If
                End If
                oMatRel.bContainerIsVisible = False
                oMatRel.bContainerIsVisibleInOC = False
                oMatRel.bIsMasterForMaterialPlanning = False
                oMatRel.bUseMasterForMaterialPlanning = True
            Next oMatRel
            'Kopie der Materialbeziehnungen in den Stations-Eckfeldern und Containerfeldern erneut erstellen (nach Entfernung der doppelten Materialbeziehnungen)
            For Each oMatRel As CD_MaterialRelation In collAllMasterMatRel
                ' Each master is reset to a visible master with no master OID and no stored area
                ' OID, which undoes any follower state it carried.
                oMatRel.bIsMasterForMaterialPlanning = True
                oMatRel.bUseMasterForMaterialPlanning = False
                oMatRel.sMasterMatRelationOID = Nothing
                oMatRel.bContainerIsVisible = True
                oMatRel.sContAreaOID = Nothing

                'Die Reabeitung hängt von der Lage des Materials ab Ecke, Container oder Regal(eigentlich kein Regal da in der Funktion "Visualisierung wird aufgehoben ist")
                If oMatRel.oOutsideCorner Is Nothing And oMatRel.oContainerArea Is Nothing Then
                    ' An incomplete entry elected as master is placed into its side's outside
                    ' corner. A master with no area or corner that is in neither incomplete list
                    ' stays unplaced.
                    If collIncompleteProcMatRelLeft.IsItem(oMatRel.sOID) Then
                        'Die unvollständigen doppelten linken Materialen, welche sich nicht in Ecke befinden als Master auf die linke Ecke zufügen
                        Call oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.AddMatRel(oMatRel)
                        bAreInLeft = True
                    ElseIf collIncompleteProcMatRelRight.IsItem(oMatRel.sOID) Then
                        'Die unvollständigen doppelten rechten Materialen, welche sich nicht in Ecke befinden als Master auf die rechte Ecke zufügen
                        Call oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.AddMatRel(oMatRel)
                        bAreInRight = True
                    End If
                ElseIf (Not oMatRel.oContainerArea Is Nothing) And (Not oMatRel.bIsInShelf) Then
                    ' With bDoNotDisturbContAreaPartBins set, area masters keep their current
                    ' placement; otherwise they are removed and added again through AddMatRel to
                    ' re-place them.
                    If bDoNotDisturbContAreaPartBins = False Then
                        With oMatRel.oContainerArea
                            .RemoveContainer(oMatRel.sOID)
                            .AddMatRel(oMatRel)
                        End With
                    End If
                ElseIf (Not oMatRel.oOutsideCorner Is Nothing) And (Not oMatRel.bIsInShelf) Then 'Mit oMatRel.OC...Then wird die geteilte Material (oberer Teil der Neher blau) berücksichtigt.
                    With oMatRel.oOutsideCorner
                        .RemoveContainer(oMatRel.sOID)
                        ' Corner masters are always re-placed, whatever
                        ' bDoNotDisturbContAreaPartBins says, and the corner's eSide decides which
                        ' side gets flagged.
                        .AddMatRel(oMatRel, False, False, True, False, False, True, True)
                        If .eSide = enumSide.S_LEFT Then 'Sonst ist bAreInLeft oder bAreInRight immer true. Entsprechend einiges wird falsch neu berechnet.
                            bAreInLeft = True
                        ElseIf .eSide = enumSide.S_RIGHT Then
                            bAreInRight = True
                        End If
                    End With
                End If

                'Der Material ist da wo er sein soll. Das Symbol in die Ansicht einfügen. Falls nicht da Manteilstatus default True
                If (Not oMatRel.bIsVisibleInContainerArea) And (Not oMatRel.bIsInShelf) Then
                    ' Only masters whose symbol is not already visible are inserted, and shelf
                    ' relations get no symbol.
                    Call oCViewController.Submit(oMatRel, enumHint.H_INSERT)
                End If
            Next oMatRel

            'Die Behälter des Arbeitsinhaltes neu berechnen damit diese wieder anfangen "lebendig" zu sein, d.h. auf Halt vibrieren
            If bAreInLeft Then
                ' A corner is recalculated and redrawn only if this station flagged its side.
                ' Re-placing area masters does not set these flags.
                Call oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions()
                Call oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
            End If
            If bAreInRight Then
                Call oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions()
                Call oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
            End If
            ' Reset for each station so that one station's changes do not cause a recalculation in
            ' the next.
            bAreInLeft = False
            bAreInRight = False

            'Kopie der Liste der Produktvariantendoppelten Materialbeziehnungen in der Containerfläche neu anlegen
            collAllMatRelColl.RemoveAll()
            ' Because the masters are cleared for each station, duplicates are only matched within
            ' a station, and the same material in two stations keeps a master in each.
            collAllMasterMatRel.RemoveAll()
            Call collIncompleteProcMatRelLeft.RemoveAll()
            Call collIncompleteProcMatRelRight.RemoveAll()
        Next oStation
        collAllMatRelColl = Nothing
        collAllMasterMatRel = Nothing
        collIncompleteProcMatRelLeft = Nothing
        collIncompleteProcMatRelRight = Nothing
    End Sub

#End Region

End Class
