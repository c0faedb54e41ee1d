' Handles mouse-button release on the AddFlowALB diagram and turns it into a layout or data
' change, depending on the button and on the kind of node under the mouse. For a left release, the
' node's "UserData" class type selects the branch. A container is repositioned and its visuals,
' corner arrows and children are refreshed. A dragged process is committed as a move action
' through oCViewController.Modify, or put back by lMoveToOldPosition through the exit_Sub label.
' Direction arrows, outside corners, workplace commands and locked areas get their own handling,
' and a right release opens the context menu. Each path pops the entry pushed on oCCallStack at
' the start.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Lassalle.Flow


Partial Friend Class frmBalancing2D
	Inherits System.Windows.Forms.Form
	'******************************************************************************************************************
	'Member variables

    '******************************************************************************************************************


    Private Sub AddFlowALB_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles AddFlowALB.MouseUp
        Const cMaxSnap As Integer = 2
        Dim sFunc As String

        Dim oCorner As CD_OutsideCorner
        Dim oChild As Node
        Dim oCProcessNode As Node

        sFunc = "frmBalancing2D::AddFlowALB_MouseUp"
        ' The function name is pushed on oCCallStack here, and the exits at the double-click
        ' check, the normal end and exit_Sub each pop it once.
        oCCallStack.Add(sFunc)

        Dim oCAction As New CD_Action

        ''When an area or an outside corner is replaced, the layout will not be changed
        ''if the click event is triggered by the double click event in the function "AddFlowALB_DblClickEvent"
        If m_bIsDoubleClick Then
            ' A mouse-up that follows a double click is swallowed so that the layout stays
            ' unchanged. The flag is cleared here so that the next mouse-up is handled normally.
            m_bIsDoubleClick = False
            oCCallStack.RemoveLast()
            Exit Sub
        End If

        Try

            Dim oContainerNode As Node
            Dim oFlowItem As Node
            Dim lKeyPressed As Integer
            Dim pPos As Point
            Dim oProcessNode As Node
            Dim oCProcess As CD_Process
            Dim oCProcessNew As CD_Process
            Dim oCWorkplaceNew As CD_Workplace
            Dim oCWorkplaceCommand As CD_Workplace

            Dim oCProductVariant As CD_ProductVariant
            Dim iProON As Integer
            Dim pAVOPos As typeLPoint
            Dim lStationLength As Integer

            Dim sKey As String
            Dim oDO As Object
            Dim oCOV As CV_ScreenObject
            Dim oCM As CD_MaterialRelation
            Dim oContainerView As CV_ScreenObject
            Dim oOContainer As Node
            Dim pSize As System.Drawing.SizeF
            Dim oCStation As CD_Station

            ' Tolerance in pixels: a process counts as moved only if it lies more than this
            ' distance from m_pAVOPos on either axis.
            lKeyPressed = 2
            ' SelectedItem can be Nothing when nothing is selected.
            oContainerNode = AddFlowALB.SelectedItem

            ' oFlowItem keeps the original selection, so the process branch can tell a real
            ' selection from a node found only by the hit test below.
            oFlowItem = oContainerNode

            If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
                ' A left release clears the stored button state.
                m_MouseButtonPressed = 0

                'Avoid a wrongly considered click if the user has moved areas by left mousebutton
                If oContainerNode Is Nothing Then
                    ' With no selection, the node under the mouse position is used instead.
                    oContainerNode = GetNodeAtPoint(eventArgs.X, eventArgs.Y)

                End If
                If IsSomething(oContainerNode) Then
                    'Mouse Up after we have dragged

                    If oContainerNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then

                        If oContainerNode.Selected Then

                            If oFeature.IsAdvMatPlan Then
                                'nur wenn ein Objekt geändert wurde nach den Movements nocheinmal komplett neu zeichnen, weil die Anschlüsse neu berechnet werden müssen


                                m_SnapOn = False

                                ' A Url of "1" on the container node is reset to Nothing, together
                                ' with the snap flags and the snap position, before the move is
                                ' processed.
                                If Not oContainerNode.Url Is Nothing Then
                                    If oContainerNode.Url = "1" Then
                                        oContainerNode.Url = Nothing
                                    End If
                                End If
                                m_Snapped = False
                                ' The snap position is reset to (0,0).
                                m_CntAreaSnpPos = New PointF

                            End If

                            ' The move routine depends on the IsAdvMatPlan feature:
                            ' lContainerMovedNew when it is on, lContainerMoved when it is off.
                            If oFeature.IsAdvMatPlan Then
                                '****************************************************************************
                                ' Übergebe oContainerNode by reference, damit sich x und y in der SUB ändern
                                ' Übergebe eventArgs.X und eventArgs.Y by reference, damit sich x und y in der
                                ' Variable eventArgs ändern. Die Variable eventArgs wird erst bei einem erneuten
                                ' Mausclick wieder neu belegt und enthält bei allen eventArgs.X und eventArgs.Y
                                ' vom voherigen Klick. Deswegen müssen hier eventArgs.X und eventArgs.Y geänder werden.
                                '****************************************************************************
                                lContainerMovedNew(oContainerNode, eventArgs.Location.X, eventArgs.Location.Y)
                            Else

                                lContainerMoved(oContainerNode, eventArgs.Location.X, eventArgs.Location.Y)

                            End If


                            'UPGRADE_NOTE: Aktualisieren Sie, um den standardmäßigen Eigenschaftenwert zu übernehmen. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'

                            sKey = oContainerNode.Properties("Key").Value
                            ' The node's "Key" property is the OID of its screen object, and that
                            ' object's data object is treated as a CD_MaterialRelation.
                            oCOV = oCV_Balancing.ScreenObjects.ItemByOID(sKey)
                            If Not oCOV Is Nothing Then
                                oCM = oCOV.oDataObject
                                If IsSomething(oCM) Then
                                    ' A container with no container area is checked against the
                                    ' left container area of the first station (collection index
                                    ' 1) only when the line has at least one station. If
                                    ' CheckForHugeContainers returns True, the relation gets a
                                    ' delete hint and the view is updated.
                                    If oCM.oContainerArea Is Nothing Then
                                        If oCDAta.oLine.collStations.Count > 0 Then
                                            oContainerView = oCV_Balancing.ScreenObjects.ItemByOID(oCDAta.oLine.collStations(1).oContainerArea(enumSide.S_LEFT).sOID)
                                            If IsSomething(oContainerView) Then
                                                oOContainer = oCV_Balancing.ScreenObjects.ItemByOID(oCDAta.oLine.collStations(1).oContainerArea(enumSide.S_LEFT).sOID).oNode_NET
                                                If Not oOContainer Is Nothing Then
                                                    If oCV_Balancing.CheckForHugeContainers(oOContainer, oContainerNode, oContainerView, oCM, True) Then
                                                        oCViewController.Submit(oCM, enumHint.H_DELETE)
                                                        oCViewController.Update(True)

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Example: with DefaultStationLength 1000 and GetTotalLength
                                    ' 1200, a container with an outside corner is narrowed to the
                                    ' view width that lScaleViewLength gives for 1000. Its visuals
                                    ' are then refreshed through its station's container area, or
                                    ' with no station when it belongs only to the outside corner.
                                    If oCM.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength Then

                                        If Not oCM.oOutsideCorner Is Nothing Then
                                            pSize = New SizeF(oContainerNode.Size)
                                            pSize.Width = oCV_Balancing.lScaleViewLength(oCDAta.oCSettings.oProject.DefaultStationLength, oCM)
                                            oContainerNode.Size = pSize

                                            If Not oCM.oContainerArea Is Nothing Then
                                                'UPGRADE_WARNING: Die Eigenschaft oCM.oContainerArea.oStation ist schreibgeschützt und kann möglicherweise nicht als Ausdruck für ByRef-Argumente verwendet werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                                                oCV_Balancing.lContainerVisuUpdate(oContainerNode, oCM, oCM.oContainerArea.oStation, False)
                                            Else
                                                If Not oCM.oOutsideCorner Is Nothing Then
                                                    oCV_Balancing.lContainerVisuUpdate(oContainerNode, oCM, Nothing, False)
                                                End If
                                            End If
                                        End If
                                    End If

                                    If Not oCM.oOutsideCorner Is Nothing Then
                                        ' Selecting and then deselecting both corner arrows leaves
                                        ' them unselected. Each is then given the z-order
                                        ' Items.Count - 1, the same value the container's children
                                        ' receive below.
                                        oCM.oOutsideCorner.oLeftDirection.Selected = True
                                        oCM.oOutsideCorner.oRightDirection.Selected = True

                                        oCM.oOutsideCorner.oLeftDirection.Selected = False
                                        oCM.oOutsideCorner.oRightDirection.Selected = False
                                        oCM.oOutsideCorner.oLeftDirection.ZOrder = AddFlowALB.Items.Count - 1
                                        oCM.oOutsideCorner.oRightDirection.ZOrder = AddFlowALB.Items.Count - 1
                                    End If
                                End If
                            End If


                            If Not oContainerNode Is Nothing Then
                                If Not oContainerNode.Children Is Nothing Then
                                    ' Every child of the container gets the z-order Items.Count -
                                    ' 1.
                                    For Each oChild In oContainerNode.Children
                                        oChild.ZOrder = AddFlowALB.Items.Count - 1
                                    Next oChild
                                End If
                            End If

                        Else 'Not  oContainerNode.Selected

                            ' An unselected container is moved with the same feature-dependent
                            ' routine, and its visuals are refreshed without the length and corner
                            ' handling done above.
                            If oFeature.IsAdvMatPlan Then
                                lContainerMovedNew(oContainerNode, eventArgs.Location.X, eventArgs.Location.Y)
                            Else
                                lContainerMoved(oContainerNode, eventArgs.Location.X, eventArgs.Location.Y)
                            End If

                            'UPGRADE_NOTE: Aktualisieren Sie, um den standardmäßigen Eigenschaftenwert zu übernehmen. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                            sKey = oContainerNode.Properties("Key").Value
                            oCOV = oCV_Balancing.ScreenObjects.ItemByOID(sKey)
                            If Not oCOV Is Nothing Then
                                oCM = oCOV.oDataObject

                                If IsSomething(oCM) Then
                                    If Not oCM.oContainerArea Is Nothing Then
                                        'UPGRADE_WARNING: Die Eigenschaft oCM.oContainerArea.oStation ist schreibgeschützt und kann möglicherweise nicht als Ausdruck für ByRef-Argumente verwendet werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                                        oCV_Balancing.lContainerVisuUpdate(oContainerNode, oCM, oCM.oContainerArea.oStation, False)
                                    Else
                                        If Not oCM.oOutsideCorner Is Nothing Then
                                            oCV_Balancing.lContainerVisuUpdate(oContainerNode, oCM, Nothing, False)
                                        End If
                                    End If
                                End If
                            End If


                        End If 'if oContainer.Selected

                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_WORKSTATIONTITLE Then ' Workplace
                        ' A workstation title triggers nothing. The reference is dropped and the
                        ' handler reaches the normal exit.
                        oContainerNode = Nothing

                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_PROCESS Then

                        ' A process found only by the hit test, with no selection, is put back to
                        ' its old position.
                        If oFlowItem Is Nothing Then GoTo exit_Sub

                        ' Links of the selected item are shown only in the VM_MAXTIME and VM_TIME
                        ' view modes.
                        If (oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME) Or (oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_TIME) Then

                            If IsSomething(AddFlowALB.SelectedItem) Then
                                ShowLinks(CType(AddFlowALB.SelectedItem, Node), True)
                            End If
                        End If

                        ' Example: with m_pAVOPos at (10,10), a node at (13,10) differs by 3 > 2
                        ' and is treated as moved. A node at (12,11) is not, and the Else branch
                        ' reverts it.
                        If Abs(oContainerNode.Location.X - m_pAVOPos.X) > lKeyPressed _
                        Or Abs(oContainerNode.Location.Y - m_pAVOPos.Y) > lKeyPressed Then
                            'UPGRADE_WARNING: Die Eigenschaft oContainerNode.Tag hat eine neue Verhaltensweise. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                            oCProcess = oCDAta.GetObjFromOID(oContainerNode.Tag)
                            ' The drop target is found by hit-testing one pixel above and to the
                            ' left of the dragged process's location. No hit, or a hit with the
                            ' same Tag as the dragged node, reverts the move.
                            pPos = New Point(CInt(oContainerNode.Location.X - 1), CInt(oContainerNode.Location.Y - 1))
                            oProcessNode = GetNodeAtPointSelf(pPos)
                            If oProcessNode Is Nothing Then
                                GoTo exit_Sub
                            Else
                                'UPGRADE_NOTE: Das Objekt oProcessNode.Tag wurde nicht aufgelöst. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                                If oProcessNode.Tag = oContainerNode.Tag Then
                                    GoTo exit_Sub
                                Else
                                    ' The target's class type decides the destination: a
                                    ' workplace, another process (together with its workplace), or
                                    ' a workplace command. Every other type reverts the move.
                                    Select Case oProcessNode.Properties("UserData").Value
                                        Case enumClassType.CT_WORKPLACE
                                            oCProcessNew = Nothing
                                            oCWorkplaceNew = oCViewController.GetObjectFromOID(oProcessNode.Tag)
                                            ' If the workplace lookup fails, gDebugStop is called
                                            ' with a message and execution continues with
                                            ' oCWorkplaceNew still Nothing.
                                            If oCWorkplaceNew Is Nothing Then
                                                sFunc = "New Workplace could not be retrieved!!"
                                                gDebugStop(sFunc)
                                            End If

                                        Case enumClassType.CT_PROCESS
                                            oCProcessNode = oProcessNode
                                            oCProcessNew = oCViewController.GetObjectFromOID(oProcessNode.Tag)
                                            ' Dropping onto a process also records that process's
                                            ' workplace, for use as a fallback.
                                            oCWorkplaceNew = oCProcessNew.oWorkplace

                                        Case enumClassType.CT_WORKPLACE_COMMAND
                                            oCProcessNew = Nothing
                                            oCWorkplaceNew = oCViewController.GetObjectFromOID(oProcessNode.Tag)
                                            If oCWorkplaceNew Is Nothing Then GoTo exit_Sub
                                        Case enumClassType.CT_CONTAINER
                                            GoTo exit_Sub
                                        Case enumClassType.CT_CONTAINER_AREA
                                            GoTo exit_Sub
                                        Case enumClassType.CT_WORKSTATIONTITLE
                                            GoTo exit_Sub
                                        Case enumClassType.CT_LOCKED_AREA
                                            'Paint the locked area in the background when a process is moved on to him.
                                            '*****************************************************
                                            If oFeature.IsNewLockedArea Then
                                                ' When IsNewLockedArea is on, the currently selected
                                                ' node is deselected before the move is reverted.
                                                If IsSomething(oSelectedNode) Then oSelectedNode.Selected = False
                                            End If
                                            '*****************************************************

                                            GoTo exit_Sub
                                        Case Else
                                            sFunc = ""
                                            ' Unknown target types call gDebugStop with an empty
                                            ' message and revert the move.
                                            gDebugStop(sFunc)
                                            GoTo exit_Sub
                                    End Select

                                    ' When the target was a process, its object is fetched again
                                    ' from that node's Tag.
                                    If IsSomething(oCProcessNode) Then
                                        oCProcessNew = oCViewController.GetObjectFromOID(oCProcessNode.Tag)
                                    End If

                                    If Not oCProcessNew Is Nothing Then
                                        ' A process of a different product variant can't be the
                                        ' target. The move then goes to that process's workplace
                                        ' instead, for example when a process of variant A is
                                        ' dropped onto a process of variant B.
                                        If oCProcessNew.oProductVariant.sOID <> oCProcess.oProductVariant.sOID Then
                                            oCWorkplaceNew = oCProcessNew.oWorkplace
                                            oCProcessNew = Nothing
                                        End If
                                    End If

                                    ' The move action targets the process when one is left,
                                    ' otherwise the workplace. oCViewController.Modify then
                                    ' applies it.
                                    If IsSomething(oCProcessNew) Then
                                        oCAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCProcess, oCProcessNew, -1)
                                    Else
                                        oCAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCProcess, oCWorkplaceNew, -1)
                                    End If

                                    oCViewController.Modify(oCAction)
                                End If
                            End If
                        Else
                            ' A process released within the tolerance is put back, so a plain
                            ' click doesn't repaint it as a move.
                            GoTo exit_Sub 'Prevent repainting the process when it is selected but not changed
                        End If

                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_WORKPLACE_COMMAND Then
                        oCWorkplaceCommand = oCDAta.GetObjFromOID(oContainerNode.Tag)
                        If IsSomething(oCWorkplaceCommand) Then
                            ' The workplace is passed to the workplace list only when Show returns
                            ' True.
                            If oCV_WPList.Show("", "", "", "", "") Then
                                oCV_WPList.SetWorkplace(oCWorkplaceCommand, -1, enumView.V_NOTHING)
                            End If
                        End If

                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_DIRECTION Then

                        Dim sKeyTag As String
                        ' Direction arrow tags hold a prefix followed by the corner's OID.
                        sKeyTag = oContainerNode.Tag.ToString
                        ' The arrow stays selected while it is processed and is deselected once
                        ' its corner is found.
                        oContainerNode.Selected = True

                        If sKeyTag.Contains("RIGHTARROW@") Then

                            ' "RIGHTARROW@" has 11 characters, so Substring(11) keeps what
                            ' follows, for example "RIGHTARROW@X7" gives "X7". The corner is
                            ' looked up through oCDAta.GetObjFromOID.
                            sKeyTag = sKeyTag.Substring(11)
                            oCorner = oCDAta.GetObjFromOID(sKeyTag)
                            If IsSomething(oCorner) Then
                                oCAction.SetData(oCBalancing, _
                                                 enumAction.A_DIRECTION_CLICK, _
                                                 enumDirection.DT_RIGHT, _
                                                 oCorner, _
                                                 -1)
                                oContainerNode.Selected = False
                            End If
                        ElseIf sKeyTag.Contains("LEFTARROW@") Then
                            ' "LEFTARROW@" has 10 characters. This corner is looked up through
                            ' oCViewController.GetObjectFromOID instead.
                            sKeyTag = sKeyTag.Substring(10)
                            oCorner = oCViewController.GetObjectFromOID(sKeyTag)
                            If IsSomething(oCorner) Then
                                oCAction.SetData(oCBalancing, _
                                                 enumAction.A_DIRECTION_CLICK, _
                                                 enumDirection.DT_LEFT, _
                                                 oCorner, _
                                                 -1)
                                oContainerNode.Selected = False
                            End If
                        End If

                        ' oCorner starts as Nothing, so the action is applied only when one of the
                        ' prefixes matched and the lookup succeeded. Afterwards both arrows are
                        ' deselected and given the z-order Items.Count - 1.
                        If IsSomething(oCorner) Then
                            oCViewController.Modify(oCAction)

                            oCorner.oLeftDirection.Selected = True
                            oCorner.oRightDirection.Selected = True

                            oCorner.oLeftDirection.Selected = False
                            oCorner.oRightDirection.Selected = False
                            oCorner.oLeftDirection.ZOrder = AddFlowALB.Items.Count - 1
                            oCorner.oRightDirection.ZOrder = AddFlowALB.Items.Count - 1
                        End If

                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_OUTSIDECORNER Then
                        Dim sKeyTag As String
                        sKeyTag = oContainerNode.Tag.ToString

                        ' For an outside corner, a tag containing "OTCORNER" is used unchanged as
                        ' the OID. Only the corner's arrows are refreshed, and no action is
                        ' submitted.
                        If sKeyTag.Contains("OTCORNER") Then
                            oCorner = oCViewController.GetObjectFromOID(sKeyTag)
                            If IsSomething(oCorner) Then
                                oCorner.oLeftDirection.Selected = True
                                oCorner.oRightDirection.Selected = True

                                oCorner.oLeftDirection.Selected = False
                                oCorner.oRightDirection.Selected = False
                                oCorner.oLeftDirection.ZOrder = AddFlowALB.Items.Count - 1
                                oCorner.oRightDirection.ZOrder = AddFlowALB.Items.Count - 1
                            End If
                        End If
                    ElseIf oContainerNode.Properties("UserData").Value = enumClassType.CT_LOCKED_AREA Then
                        'Paint the locked area in the background when it is selected  
                        '*****************************************************
                        If oFeature.IsNewLockedArea Then
                            ' When IsNewLockedArea is on, releasing on a locked area deselects the
                            ' currently selected node.
                            If IsSomething(oSelectedNode) Then oSelectedNode.Selected = False
                        End If
                        '*****************************************************

                    End If

                End If 'if ContainerNode

            ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                ' The context menu is skipped while m_MouseButtonPressed holds 1048576. The flag
                ' is reset to 0 after either case.
                If m_MouseButtonPressed <> 1048576 Then

                    lShowALBKontextMenu(eventArgs.X, eventArgs.Y)
                End If

                m_MouseButtonPressed = 0
            End If

            ' The normal exit pops the call-stack entry and skips the revert code below.
            oCCallStack.RemoveLast()
            Exit Sub

' Target of every GoTo above. Only a process node is moved back by lMoveToOldPosition, so
' container branches that jump here change nothing except the call stack.
exit_Sub:
            If IsSomething(oContainerNode) Then
                If oContainerNode.Properties("UserData").Value = enumClassType.CT_PROCESS Then
                    lMoveToOldPosition(oContainerNode, enumClassType.CT_PROCESS)
                End If
            End If
            oCCallStack.RemoveLast()
            Exit Sub

        Catch ex As Exception
            ' Any exception raised in the handler is passed to gReportErrorEx instead of leaving
            ' the event.
            gReportErrorEx(ex, False, 16)
        Finally
            ' The action object is released on every path, whether or not it was submitted.
            oCAction = Nothing
        End Try

    End Sub



End Class
