' Two handlers decide where a container node dropped on the flow diagram should go by comparing
' its new location with the pre-drag position held in m_pContainerPos. Each one looks for a target
' node under or beside the dropped node and classifies it by its "UserData" property. From that it
' resolves a container area, a material relation or an outside corner, then submits a CD_Action
' through oCViewController.Modify. When nothing fits, both jump to the lMoveToOldPosition label to
' put the node back. Each handler pushes its name on oCCallStack at entry, and every Exit Sub and
' the end of each method first calls RemoveLast. lContainerMovedNew also scans the items inside
' the node's rectangle, handles outside corners and branches on the advanced material planning
' feature.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Lassalle.Flow

Partial Friend Class frmBalancing2D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container move (Take care with GetSourceNodeFromCoordinates when move items under mouse !!!)
    ''' </summary>
    ''' <param name="oSourceNode">Node at old position of the just moved container (only if the movement is allowed)</param>
    ''' <param name="X">New X position of the container (Not working with Flow !!!)</param>
    ''' <param name="Y">New Y position of the container (Not working with Flow !!!)</param>
    ''' <remarks></remarks>
    Private Sub lContainerMovedNew(ByRef oSourceNode As Lassalle.Flow.Node, ByRef X As Single, ByRef Y As Single)

        ' oContainer is the relation being dragged. One of oContainerMR, oContainerArea or
        ' oOutsideRecorner, filled in below, becomes the target of the action.
        Dim oContainer As CD_MaterialRelation
        Dim oContainerArea As CD_ContainerArea
        Dim oContainerMR As CD_MaterialRelation
        Dim oShelfNode As Lassalle.Flow.Node
        Dim oOutsideCorner As CD_OutsideCorner
        Dim sOID As String
        Dim eNodeType As modMain.enumClassType
        Dim eMsgResult As enumMsgBoxResult
        Dim lDelta As Integer
        Dim oAction As New CD_Action

        Const ksMODULE As String = "frmBalancing2D::lContainerMoved" 'Replace frmBalancing2D by current class name

        oCCallStack.Add(ksMODULE)
        ' This is the tolerance in pixels. With old position (100,50) and new position (102,51),
        ' neither difference exceeds 2, so the drop counts as no move and the node is put back.
        lDelta = 2

        If System.Math.Abs(oSourceNode.Location.X - m_pContainerPos.X) > lDelta Or System.Math.Abs(oSourceNode.Location.Y - m_pContainerPos.Y) > lDelta Then
            ' The node's Tag holds the OID of the dragged relation.
            oContainer = oCDAta.GetObjFromOID(oSourceNode.Tag)

            Dim dTest As Node

            Dim rCurrentPoint As New Point(0, 0)
            rCurrentPoint.X = oSourceNode.Location.X
            rCurrentPoint.Y = oSourceNode.Location.Y

            'Sample code to move the container  

            m_ListOfItems = Nothing
            ' This asks the library for diagram items in the dropped node's current rectangle, to
            ' find what the container now overlaps.
            m_ListOfItems = AddFlowALB.GetItemsInRectangle(New Rectangle(rCurrentPoint.X, rCurrentPoint.Y, oSourceNode.Size.Width, oSourceNode.Size.Height))

            ' Links are skipped, and so are the dragged node itself (same tag) and zero-width
            ' nodes. The first qualifying node is taken, and later nodes replace it only while the
            ' current choice is not a container. For items area A, container C, area B, the loop
            ' ends with C.
            For lIndex As Integer = 0 To m_ListOfItems.Count - 1
                If m_ListOfItems.Item(lIndex).GetType.Name = "Link" Then
                Else
                    m_oTempNode = CType(m_ListOfItems.Item(lIndex), Lassalle.Flow.Node)
                    If Not m_oTempNode.Tag = oSourceNode.Tag Then
                        If IsSomething(dTest) Then
                            If Not dTest.Properties("UserData").Value = modMain.enumClassType.CT_CONTAINER Then
                                If m_oTempNode.Size.Width > 0 Then dTest = m_oTempNode
                            End If
                        Else
                            If m_oTempNode.Size.Width > 0 Then dTest = m_oTempNode
                        End If
                    End If
                End If
            Next lIndex


            ' If the scan finds nothing, the fallback probes one pixel right of the left edge and
            ' one pixel below the bottom. A node at (100,50) with height 40 probes (101,91). If
            ' nothing is there either, the node is put back.
            If dTest Is Nothing Then rCurrentPoint.X = oSourceNode.Location.X + 1 : rCurrentPoint.Y = oSourceNode.Location.Y + oSourceNode.Rect.Height + 1 : dTest = GetNodeAtPointSelf(rCurrentPoint) : If (dTest Is Nothing) Then GoTo lMoveToOldPosition
            eNodeType = dTest.Properties("UserData").Value
            ' VB's And binds tighter than Or, so this triggers when the node is not a container,
            ' area or locked area, or when it is the dragged node itself. An outside corner
            ' therefore only becomes the target if this second probe, just left of the bottom-left
            ' corner, finds it.
            If eNodeType <> modMain.enumClassType.CT_CONTAINER And eNodeType <> modMain.enumClassType.CT_CONTAINER_AREA And eNodeType <> modMain.enumClassType.CT_LOCKED_AREA Or dTest.Tag = oSourceNode.Tag Then
                rCurrentPoint.X = oSourceNode.Location.X - 1 : rCurrentPoint.Y = oSourceNode.Location.Y + oSourceNode.Rect.Height : dTest = GetNodeAtPointSelf(rCurrentPoint) : If (dTest Is Nothing) Then GoTo lMoveToOldPosition
                ' Finding the dragged node itself ends the handler with no action and no put-back.
                If dTest.Tag = oSourceNode.Tag Then oCCallStack.RemoveLast() : Exit Sub
            End If

            ' This is read again because the second probe may have replaced dTest.
            eNodeType = dTest.Properties("UserData").Value

            Select Case eNodeType

                ' Station titles, lines and workplaces are not valid drop targets, so the move is
                ' reverted.
                Case modMain.enumClassType.CT_WORKSTATIONTITLE, modMain.enumClassType.CT_LINE, modMain.enumClassType.CT_WORKPLACE
                    GoTo lMoveToOldPosition
                Case modMain.enumClassType.CT_CONTAINER

                    oShelfNode = dTest
                    oContainerMR = oCViewController.GetObjectFromOID(dTest.Tag)

                    ' When a shelf is dropped on a shelf, the target becomes the area of the shelf
                    ' that was hit.
                    If oContainerMR.bIsShelf Then
                        If oContainer.bIsShelf Then
                            oContainerArea = oContainerMR.oContainerArea
                        Else 'Container
                            If oContainer.bIsContainer Then 'only for containers
                                ' The dialog is shown only if the container fits the shelf's level
                                ' count. Otherwise the code acts as if "Move" had been chosen.
                                If oContainer.CanBePutIntoShelf(oContainerMR.oShelf.lNumberOfLevels) Then
                                    dlgMsgBox.ShowDialog_Renamed(TT("Do you want to move the container or put it in the shelf?"), TT("Move container"), enumMsgBoxIcon.MBI_QUESTION, "", TT("in shelf"), TT("Move"), TT("Cancel"))
                                    eMsgResult = dlgMsgBox.eMsgBoxResult
                                Else
                                    eMsgResult = enumMsgBoxResult.MBR_BUTTON2
                                End If
                                Select Case eMsgResult
                                    Case enumMsgBoxResult.MBR_BUTTON1

                                        ' With advanced material planning, the shelf insertion
                                        ' uses its own action code.
                                        If oFeature.IsAdvMatPlan Then
                                            oAction.SetData(oCBalancing, enumAction.A_ADD_CONTAINER_TO_SHELF_NEW, oContainer, oContainerMR)
                                        Else
                                            oAction.SetData(oCBalancing, enumAction.A_ADD_CONTAINER_TO_SHELF, oContainer, oContainerMR)
                                        End If
                                        'in this case we do not "Return" because the AddFlow action will give back and Exit without doing the ModifyChange

                                        Call oCViewController.Modify(oAction)

                                        ' The shelf action replaces the usual move, so the handler
                                        ' leaves before the A_CONTAINERMOVE step.
                                        oCCallStack.RemoveLast()
                                        Exit Sub ' 28/09/2016 Failed to move Container

                                    Case enumMsgBoxResult.MBR_BUTTON2 '"Move"
                                        ' This tests whether the two nodes touch horizontally
                                        ' within 5 pixels. With source X 100 and width 50, the
                                        ' right edge is 150, and a target at X 153 gives 3, which
                                        ' counts as adjacent. If they are not adjacent,
                                        ' oContainerMR stays the shelf relation and becomes the
                                        ' target below.
                                        If Math.Abs(oSourceNode.Location.X + oSourceNode.Size.Width - dTest.Location.X) <= 5 Or Math.Abs(dTest.Location.X + dTest.Size.Width - oSourceNode.Location.X) <= 5 Then
                                            'Entre removed. Set Entre.oContainerArea as destination
                                            If Not oContainerMR.oContainerArea Is Nothing Then
                                                sOID = oContainerMR.oContainerArea.sOID
                                                oContainerArea = oContainerMR.oContainerArea
                                                oContainerMR = Nothing
                                            Else
                                                GoTo lMoveToOldPosition 'Must be containerArea at least can Not be nothing
                                            End If
                                        Else
                                        End If
                                    Case enumMsgBoxResult.MBR_BUTTON3 'Cancel
                                        GoTo lMoveToOldPosition
                                    Case Else

                                        ' Any other dialog result only reaches the debug stop and
                                        ' then continues with whatever targets are set.
                                        gDebugStop()
                                End Select
                            End If
                        End If
                    Else
                        ' This covers a container that is not a shelf and uses the same 5-pixel
                        ' adjacency test. Only when that container has its own area is
                        ' oContainerMR cleared. In the other branches it stays set, so the
                        ' relation, not the station area computed here, is chosen as the target
                        ' below.
                        If Math.Abs(oSourceNode.Location.X + oSourceNode.Size.Width - dTest.Location.X) <= 5 Or Math.Abs(dTest.Location.X + dTest.Size.Width - oSourceNode.Location.X) <= 5 Then
                            'Entre removed. Set Entre.oContainerArea as destination
                            If Not oContainerMR.oContainerArea Is Nothing Then
                                sOID = oContainerMR.oContainerArea.sOID
                                oContainerArea = oContainerMR.oContainerArea
                                oContainerMR = Nothing
                            Else
                                oContainerArea = oContainerMR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oContainerMR.eSide)
                            End If
                        Else
                            'If move container to shelf node and area node get ContainerMr of shelf
                            oContainerArea = oContainerMR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oContainerMR.eSide)
                        End If
                    End If

                ' An area node's Tag is the area's OID.
                Case modMain.enumClassType.CT_CONTAINER_AREA
                    oContainerMR = Nothing
                    sOID = dTest.Tag
                    oContainerArea = oCViewController.GetObjectFromOID(sOID)

                Case modMain.enumClassType.CT_LOCKED_AREA
                    ' For a tag with the "@LOCKED" marker, oContainerMR is set here. In advanced material planning, the action then
                    ' targets this relation's outside corner, not oContainerArea.
                    oContainerMR = Nothing
                    ' Without the marker, the Tag is the area OID itself. With it, the area OID is
                    ' the part of the Tag that gGetStringItem extracts at the "@" separator.
                    If InStr(dTest.Tag, "@LOCKED") <> 0 Then
                        oContainerMR = oCViewController.GetObjectFromOID(dTest.Tag)
                        sOID = oCMPASupport.gGetStringItem(dTest.Tag, "@", 1)
                    Else
                        sOID = dTest.Tag
                    End If
                    oContainerArea = oCViewController.GetObjectFromOID(sOID)

                ' Outside corners are handled only in this handler.
                Case modMain.enumClassType.CT_OUTSIDECORNER
                    sOID = dTest.Tag
                    oOutsideCorner = oCViewController.GetObjectFromOID(sOID)

                Case Else
                    gDebugStop()
            End Select

            ' Advanced planning picks the target in this order: the relation's outside corner,
            ' then its area's outside corner, then the area, then an outside corner node. Without
            ' the feature only a relation or an area is used, so an outside corner drop leaves no
            ' relation target.
            If oFeature.IsAdvMatPlan Then
                If IsSomething(oContainerMR) Then
                    If IsSomething(oContainerMR.oOutsideCorner) Then
                        oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerMR.oOutsideCorner)
                    Else
                        oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerMR.oContainerArea.oOutsideCorner)
                    End If
                ElseIf IsSomething(oContainerArea) Then
                    oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerArea)
                    ' The pre-drag position is stored on the target area when the target is an
                    ' area.
                    oContainerArea.NodeInitialPosition = m_pContainerPos
                ElseIf IsSomething(oOutsideCorner) Then
                    oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oOutsideCorner)
                End If
            Else
                If IsSomething(oContainerMR) Then
                    oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerMR)
                Else
                    oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerArea)
                End If
            End If
            ' When no target object ended up in the action, the node is put back.
            If oAction.oObject Is Nothing Then GoTo lMoveToOldPosition

            Call oCViewController.Modify(oAction)
            ' Focus is returned to the form while the workplace list is visible.
            If oCV_WPList.Visible = True Then Me.Focus()
        Else
            ' A movement within the tolerance is treated as no move.
            GoTo lMoveToOldPosition
        End If
        oCCallStack.RemoveLast()
        Exit Sub

' This label is reached by GoTo from every failed branch. It shares its name with the method
' called just below.
lMoveToOldPosition:
        If IsSomething(oSourceNode) Then
            Call lMoveToOldPosition(oSourceNode, modMain.enumClassType.CT_CONTAINER)
            ' After the node is put back, the container is redrawn in its area's station, or with
            ' no station when it sits in an outside corner.
            If IsSomething(oContainer) Then
                If Not oContainer.oContainerArea Is Nothing Then
                    oCV_Balancing.lContainerVisuUpdate(oSourceNode, oContainer, oContainer.oContainerArea.oStation, True)
                ElseIf Not oContainer.oOutsideCorner Is Nothing Then
                    oCV_Balancing.lContainerVisuUpdate(oSourceNode, oContainer, Nothing, True)
                End If
            End If
        End If
        oCCallStack.RemoveLast()

    End Sub

    ''' <summary>
    ''' This simpler variant probes points instead of scanning a rectangle. It has no outside-corner
    ''' case, no advanced-planning branch and no redraw after putting the node back.
    ''' </summary>
    Private Sub lContainerMoved(ByRef oSourceNode As Lassalle.Flow.Node, ByRef X As Single, ByRef Y As Single)

        Dim oContainer As CD_MaterialRelation
        Dim oContainerArea As CD_ContainerArea
        Dim oContainerMR As CD_MaterialRelation
        Dim oShelfNode As Lassalle.Flow.Node
        Dim sOID As String
        Dim eNodeType As modMain.enumClassType
        Dim eMsgResult As enumMsgBoxResult
        Dim lDelta As Integer
        Dim oAction As New CD_Action

        Const ksMODULE As String = "frmBalancing2D::lContainerMoved" 'Replace frmBalancing2D by current class name

        oCCallStack.Add(ksMODULE)
        lDelta = 2

        If System.Math.Abs(oSourceNode.Location.X - m_pContainerPos.X) > lDelta Or System.Math.Abs(oSourceNode.Location.Y - m_pContainerPos.Y) > lDelta Then
            oContainer = oCDAta.GetObjFromOID(oSourceNode.Tag)

            Dim dTest As Node
            ' The first probe is one pixel left of the top-left corner. For a node at (100,50)
            ' that is (99,50).
            dTest = GetNodeAtPointSelf(New Point(oSourceNode.Location.X - 1, oSourceNode.Location.Y))

            If dTest Is Nothing Then
                ' The fallback probes one pixel right of the left edge and one pixel below the
                ' bottom.
                dTest = GetNodeAtPointSelf(New Point(oSourceNode.Location.X + 1, oSourceNode.Location.Y + oSourceNode.Rect.Height + 1))
                If (dTest Is Nothing) Then GoTo lMoveToOldPosition
            End If
            eNodeType = dTest.Properties("UserData").Value
            ' As in the other handler, And binds before Or, so a wrong node type or a self-hit
            ' both lead to the bottom-left probe.
            If eNodeType <> modMain.enumClassType.CT_CONTAINER And eNodeType <> modMain.enumClassType.CT_CONTAINER_AREA And eNodeType <> modMain.enumClassType.CT_LOCKED_AREA Or dTest.Tag = oSourceNode.Tag Then
                dTest = GetNodeAtPointSelf(New Point(oSourceNode.Location.X - 1, oSourceNode.Location.Y + oSourceNode.Rect.Height))
                If (dTest Is Nothing) Then GoTo lMoveToOldPosition
                ' Finding the dragged node itself ends the handler with no action and no put-back.
                If dTest.Tag = oSourceNode.Tag Then
                    oCCallStack.RemoveLast()
                    Exit Sub
                End If
            End If
            eNodeType = dTest.Properties("UserData").Value
            Select Case eNodeType
                Case modMain.enumClassType.CT_WORKSTATIONTITLE, modMain.enumClassType.CT_LINE, modMain.enumClassType.CT_WORKPLACE
                    GoTo lMoveToOldPosition
                Case modMain.enumClassType.CT_CONTAINER

                    oShelfNode = dTest
                    ' The Tag of the container node that was hit is resolved to its relation.
                    oContainerMR = oCViewController.GetObjectFromOID(dTest.Tag)

                    If oContainerMR.bIsShelf Then
                        If oContainer.bIsShelf Then
                            oContainerArea = oContainerMR.oContainerArea
                        Else 'Container
                            If oContainer.bIsContainer Then 'only for containers
                                ' The dialog is shown only if the container fits the shelf's
                                ' levels. Otherwise "Move" is assumed.
                                If oContainer.CanBePutIntoShelf(oContainerMR.oShelf.lNumberOfLevels) Then
                                    dlgMsgBox.ShowDialog_Renamed(TT("Do you want to move the container or put it in the shelf?"), TT("Move container"), enumMsgBoxIcon.MBI_QUESTION, "", TT("in shelf"), TT("Move"), TT("Cancel"))
                                    eMsgResult = dlgMsgBox.eMsgBoxResult
                                Else
                                    eMsgResult = enumMsgBoxResult.MBR_BUTTON2
                                End If
                                Select Case eMsgResult
                                    Case enumMsgBoxResult.MBR_BUTTON1 'In shelf
                                        oAction.SetData(oCBalancing, enumAction.A_ADD_CONTAINER_TO_SHELF, oContainer, oContainerMR)
                                        'in this case we do not "Return" because the AddFlow action will give back and Exit without doing the ModifyChange
                                        Call oCViewController.Modify(oAction)
                                        oCCallStack.RemoveLast()
                                        ' The shelf action replaces the usual move, so the handler
                                        ' leaves here.
                                        Exit Sub

                                    Case enumMsgBoxResult.MBR_BUTTON2 'Move
                                        ' "Move" targets the shelf's area directly, with no
                                        ' adjacency test, but oContainerMR stays set and wins
                                        ' below.
                                        oContainerArea = oContainerMR.oContainerArea
                                    Case enumMsgBoxResult.MBR_BUTTON3 'Cancel
                                        GoTo lMoveToOldPosition
                                    Case Else
                                        ' Unexpected results only reach the debug stop and then
                                        ' continue.
                                        gDebugStop()
                                End Select
                            End If
                        End If
                    Else
                        'If move container to shelf node and area node get ContainerMr of shelf
                        oContainerArea = oContainerMR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oContainerMR.eSide)
                    End If

                Case modMain.enumClassType.CT_CONTAINER_AREA
                    oContainerMR = Nothing
                    sOID = dTest.Tag
                    ' An area node's Tag is the area OID.
                    oContainerArea = oCViewController.GetObjectFromOID(sOID)

                Case modMain.enumClassType.CT_LOCKED_AREA
                    oContainerMR = Nothing
                    ' For tags with the marker, only the part extracted at "@" is used as the area
                    ' OID.
                    If InStr(dTest.Tag, "@LOCKED") <> 0 Then
                        sOID = oCMPASupport.gGetStringItem(dTest.Tag, "@", 1)
                    Else
                        sOID = dTest.Tag
                    End If
                    oContainerArea = oCViewController.GetObjectFromOID(sOID)

                Case Else
                    ' Unknown node types reach the debug stop and then fall through to the action
                    ' with whatever targets are set.
                    gDebugStop()
            End Select

            ' A relation that is still set takes priority over any area computed above.
            If IsSomething(oContainerMR) Then
                oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerMR)
            Else
                oAction.SetData(oCBalancing, enumAction.A_CONTAINERMOVE, oContainer, oContainerArea)
            End If

            ' Unlike the other handler, the action is submitted without checking that a target
            ' exists.
            Call oCViewController.Modify(oAction)
            If oCV_WPList.Visible = True Then Me.Focus()
        Else
            GoTo lMoveToOldPosition
        End If
        oCCallStack.RemoveLast()
        Exit Sub

lMoveToOldPosition:
        ' The node is put back without redrawing the container's visual.
        If IsSomething(oSourceNode) Then Call lMoveToOldPosition(oSourceNode, modMain.enumClassType.CT_CONTAINER)
        oCCallStack.RemoveLast()

    End Sub

End Class
