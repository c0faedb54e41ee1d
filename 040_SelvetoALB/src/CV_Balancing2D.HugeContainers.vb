' Detects a child node taller than its container-area or outside-corner node allows and, if so,
' detaches its material relation (and any shelf-level relations) from that parent and removes its
' screen object from the flow diagram.
Imports Process = System.Diagnostics.Process

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Lassalle.Flow
Imports System.Threading.Thread
Imports System.Windows

Partial Class CV_Balancing2D
    Inherits CV_AbstractView


#Region "Fields"

#End Region

    Public Function CheckForHugeContainers(ByRef oCANode As Node, ByRef oNode As Node, ByRef oSO As CV_ScreenObject, _
                                           ByRef oMatRelation As CD_MaterialRelation, _
                                         Optional bSuppressMess As Boolean = False) As Boolean

        Dim bReturnChangesMade As Boolean = False

        ' Without both nodes there is nothing to compare, so no changes are reported.
        If Not (IsSomething(oCANode) AndAlso IsSomething(oNode)) Then Return False

        ' The allowance is a percentage added to the parent height: a parent 100 high with
        ' allowance 20 accepts children up to 120, so a child 121 high counts as huge.
        If oCANode.Size.Height + (oCDAta.lHugeContAllowance / 100 * oCANode.Size.Height) < oNode.Size.Height Then
            If bDoNotShowHugeContMessage = False And bSuppressMess = False Then
                Dim messTxt As String = TT("Huge container encountered.") & vbNewLine & TT("This container will be removed from its parent container area or outside corner.")
                dlgMsgBox.ShowDialog_Renamed(messTxt, TT("Huge containers encountered"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")
                ' Ticking the dialog checkbox sets the flag that keeps this message from showing
                ' on later calls.
                If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) <> 0 Then bDoNotShowHugeContMessage = True
            End If

            oMatRelation.oOutsideCorner = Nothing
            oMatRelation.oContainerArea = Nothing
            oMatRelation.bContainerIsVisibleInOC = False
            oMatRelation.bContainerIsVisible = False
            ' The relation is also dropped, by its OID, from the container area's duplicate
            ' collection, looked up through the stored area OID; a missing area is skipped.
            If Not String.IsNullOrEmpty(oMatRelation.sContAreaOID) Then
                Dim oContArea As CD_ContainerArea = oCDAta.GetObjFromOID(oMatRelation.sContAreaOID)
                If IsSomething(oContArea) Then oContArea.collDupMatRelation.Remove(oMatRelation.sOID)
            End If

            If oMatRelation.bIsShelf = True Then
                Dim oShelfLevelColl As CD_MaterialRelationColl
                ' Shelf levels are numbered from 1, and levels without a collection are skipped.
                For lCount As Integer = 1 To oMatRelation.oShelf.lNumberOfLevels
                    oShelfLevelColl = oMatRelation.oShelf.collMatRelation(lCount)
                    If Not oShelfLevelColl Is Nothing Then
                        For Each oShelfMatRelation As CD_MaterialRelation In oShelfLevelColl
                            oShelfMatRelation.oContainerArea = Nothing
                            oShelfMatRelation.oOutsideCorner = Nothing
                            oShelfMatRelation.bContainerIsVisibleInOC = False
                            oShelfMatRelation.bContainerIsVisible = False
                        Next
                    End If
                Next
            End If

            ' The node leaves both the diagram and the screen-object dictionary, the latter by the
            ' object's key.
            If Not oSO Is Nothing Then
                oForm.AddFlowALB.Nodes.Remove(oSO.oNode_NET)
                m_dictScreenObjects.RemoveByKey(oSO.sKey)
            End If
            bReturnChangesMade = True
        End If

        Return bReturnChangesMade

    End Function

End Class
