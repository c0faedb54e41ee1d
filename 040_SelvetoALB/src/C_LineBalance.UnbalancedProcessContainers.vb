' Moves a process's material relations to the container area on its workplace's side of the
' station, then tidies the affected areas. Each relation is taken out of the container area or
' outside corner that holds it. It is then added to that area's outside corner, regardless of free
' space. The logistics-planning setting decides what follows: merge containers in that area, merge
' them across the whole station, or merge nothing. In each case outside-corner positions are
' recalculated before the areas and corners are submitted to the view controller.
Option Strict Off
Option Explicit On

Partial Friend Class C_LineBalance
    Implements _CDDataObject

    Private Sub lUpdateContainersOnMoveUnbalancedProcess(ByRef oProcess As CD_Process)
        Dim oContainerArea As CD_ContainerArea

        With oProcess.oWorkplace
            oContainerArea = oProcess.oWorkplace.oStation.oContainerArea(.eContainerAreaSide)
        End With

        Dim oMatRel As CD_MaterialRelation
        Dim sOID As String
        If oProcess Is Nothing = False And oContainerArea Is Nothing = False Then
            For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation

                ' In either master mode, relations not visible in the container area stay where
                ' they are; all others are moved.
                If (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or _
                    oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) And oMatRel.bIsVisibleInContainerArea = False Then

                    'o.k.

                Else
                    ' The old place is cleared before the add. The container area is checked
                    ' first, so when both are set only the area's copy is removed.
                    If oMatRel.oContainerArea Is Nothing = False Then
                        sOID = oMatRel.sOID
                        Call oMatRel.oContainerArea.RemoveContainer(sOID)
                    ElseIf oMatRel.oOutsideCorner Is Nothing = False Then
                        sOID = oMatRel.sOID
                        Call oMatRel.oOutsideCorner.RemoveContainer(sOID)
                    End If

                    'MatRel auf den neuen Punkt setzen
                    Call oContainerArea.oOutsideCorner.AddMatRel(oMatRel, bShowShelfIsFullHint:=True, bDoNotCareForEnoughFreeSpace:=True)
                End If

            Next


            ' Merging runs once, after every relation has moved, and positions are recalculated
            ' after the merge so the submitted views show the final layout.
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then

                Call oContainerArea.MergeContainers()

                Call oContainerArea.oOutsideCorner.CalcContainerPositions()

                Call oCViewController.Submit(oContainerArea)

                Call oCViewController.Submit(oContainerArea.oOutsideCorner)

            ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then

                ' A station-wide merge can touch either side, so both sides' corners are
                ' recalculated and both areas and corners are submitted, not just the target area.
                Call oContainerArea.oStation.MergeContainers()

                Call oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions()

                Call oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions()

                Call oCViewController.Submit(oContainerArea.oStation.oContainerArea(enumSide.S_LEFT))

                Call oCViewController.Submit(oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT))

                'ancalculate the MatRels on the outside corners
                Call oCViewController.Submit(oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner)

                Call oCViewController.Submit(oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner)

            Else

                Call oContainerArea.oOutsideCorner.CalcContainerPositions()

                Call oCViewController.Submit(oContainerArea)

                'ancalculate the MatRels on the outside corners
                Call oCViewController.Submit(oContainerArea.oOutsideCorner)
            End If

        End If
    End Sub

End Class
