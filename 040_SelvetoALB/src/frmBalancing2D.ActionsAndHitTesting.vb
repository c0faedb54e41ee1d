Imports [Lib]
Imports Lassalle.Flow
Imports System.Runtime.InteropServices
Partial Friend Class frmBalancing2D
    Inherits System.Windows.Forms.Form

    Public WithEvents AddFlowALB As Lassalle.Flow.AddFlow

    ''' <summary>
    ''' These positions are Shared, so every open instance of this form reads and writes the same
    ''' values.
    ''' </summary>
    Private Shared m_CursorPositionAtStart As Point

    Private Shared m_CursorPositionBeforeSnap As Point

    Private Shared m_MousePosBeforeSnap As Point

    Private Shared m_OffSetOfPointer As Point

    Private Shared m_CntAreaSnpPos As PointF

    Friend Property bIsProcessSelect() As Boolean
        Get
            bIsProcessSelect = m_bIsProcessSelect
        End Get

        Set(ByVal Value As Boolean)
            m_bIsProcessSelect = Value
        End Set
    End Property

    Sub DoStationAction(ByVal Index As Short)

        Dim oCDAct As New CD_Action
        Dim oCDStat As CD_Station
        Dim oCDWork As CD_Workplace

        'depending on which pointer is clicked
        If IsSomething(oCV_Balancing.oPointedNode) Then
            ' oCDWork and oCDStat are only set when a node is pointed at. Otherwise they stay
            ' Nothing when they are passed to the actions below.
            ' The station bar's node points at the station itself
            If oCV_Balancing.oPointedNode.Properties.Item("UserData").Value = enumClassType.CT_WORKSTATIONTITLE Then
                oCDStat = oCViewController.GetObjectFromOID(CStr(oCV_Balancing.oPointedNode.Tag))
            Else
                oCDWork = oCViewController.GetObjectFromOID(CStr(oCV_Balancing.oPointedNode.Tag))
                oCDStat = oCDWork.oStation
            End If
        End If

        ' Index values without a case here are ignored silently, unlike in DoContainerAreaAction.
        Select Case Index

            Case 1
                'Insert Station
                Call oCDAct.SetData(oCDAta.oLine, enumAction.A_INSERT, oCDStat, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 2
                'Delete Station
                Call oCDAct.SetData(oCDAta.oLine, enumAction.A_DELETE, oCDWork.oStation, Nothing, -1)
                oCViewController.Modify(oCDAct)

            Case 4
                ' Lock
                Call oCDAct.SetData(oCDWork, enumAction.A_LOCK, Nothing, Nothing, 8)
                oCViewController.Modify(oCDAct)
            Case 5
                ' Drift
                Call oCDAct.SetData(oCDWork, enumAction.A_DRIFT, Nothing, Nothing, 32)
                oCViewController.Modify(oCDAct)
            Case 6
                ' Unlock 
                Call oCDAct.SetData(oCDWork, enumAction.A_UN_LOCK, Nothing, Nothing, 1)
                oCViewController.Modify(oCDAct)
            Case 8
                ' Suppress Multicycle
                Call oCDAct.SetData(oCDWork, enumAction.A_SUPPRESS_MULTICYCLE, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            ' Same action as case 8; only the last argument differs, 0 instead of -1.
            Case 9
                ' Suppress Multicycle
                Call oCDAct.SetData(oCDWork, enumAction.A_SUPPRESS_MULTICYCLE, Nothing, Nothing, 0)
                oCViewController.Modify(oCDAct)

            Case 11
                ' Assign to Workplace
                If oCV_WPList.Show("", "", "", "", "") Then
                    Call oCV_WPList.SetWorkplace(oCDWork, -1, enumView.V_NOTHING)
                End If
            Case 12
                ' Edit the Station    
                Call oCDAct.SetData(oCDWork, enumAction.A_EDIT, Nothing, Nothing, 0) ' no different treatment for WP and Station
                oCViewController.Modify(oCDAct)
            Case 14
                Call oCV_Walkway2D.SetWorkplace(oCDWork, -1)
                Call oCV_Walkway2D.Show("", "", "", "", "")
            Case 15
                Call oCV_ListBalancing.ToolsView(oCDStat.sOID)
        End Select

        'clear the memory of the changes
        oCDAct = Nothing

    End Sub

    Sub DoContainerAreaAction(ByVal Index As Short)

        Dim oCDAct As New CD_Action
        Dim sOID As String
        Dim oCDContain As CD_ContainerArea 'instance of the data layer object
        Dim oCDLocked As CD_LockedArea 'instanze of the data layer object

        Dim oCDMR As CD_MaterialRelation

        'depending on which pointer is clicked
        If IsSomething(oCV_Balancing.oPointedNode) Then
            sOID = CStr(oCV_Balancing.oPointedNode.Tag)
            ' An action follows only for container area nodes and for locked area nodes whose Tag
            ' contains "LOCKED@". Any other pointed node leaves the sub without doing anything.
            If oCV_Balancing.oPointedNode.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA Then
                sOID = CStr(oCV_Balancing.oPointedNode.Tag)
                oCDContain = oCViewController.GetObjectFromOID(sOID)
            ElseIf oCV_Balancing.oPointedNode.Properties.Item("UserData").Value = enumClassType.CT_LOCKED_AREA Then
                'react only on locked areas, ignore all others
                If InStr(CStr(oCV_Balancing.oPointedNode.Tag), "LOCKED@") Then
                    ' For a locked area the Tag resolves to a material relation, and the container
                    ' area is taken from its locked area. oCDMR is only set on this path, so case
                    ' 2 needs a locked area node.
                    oCDMR = oCViewController.GetObjectFromOID(sOID)
                    oCDContain = oCDMR.oLockedArea.GetContainerArea
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        Select Case Index

            Case 1
                'lock all containers
                Call oCDAct.SetData(oCDContain, enumAction.A_LOCK, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 2
                'unlock only this locked area
                Call oCDAct.SetData(oCDMR.oLockedArea, enumAction.A_UN_LOCK, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 3
                'unlock all containers
                Call oCDAct.SetData(oCDContain, enumAction.A_UN_LOCK_ALL, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 5
                'show all locks
                Call oCDAct.SetData(oCDContain, enumAction.A_SHOW_LOCKED_AREAS, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 6
                'show info
                Call oCDAct.SetData(oCDContain, enumAction.A_INFO, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 7
                'rotate Partbins
                Call oCDAct.SetData(oCDContain, enumAction.A_ROTATEPARTBINS, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            Case 8
                'rearrange materials
                Call oCDAct.SetData(oCDContain, enumAction.A_REARRANGE_MATAREA, Nothing, Nothing, -1)
                oCViewController.Modify(oCDAct)
            ' Index values without a case here, for example 4, reach gDebugStop and send no
            ' action.
            Case Else
                gDebugStop("non existing case in DoContainerAreaAction()")
        End Select

    End Sub

    Private Sub lMoveToOldPosition(ByRef oNode As Node, ByRef eClassType As enumClassType)
        Select Case eClassType
            Case enumClassType.CT_PROCESS

                'A moved AVO
                If m_pAVO_OID = oNode.Tag Then
                    oNode.Location = New PointF(m_pAVOPos.X, m_pAVOPos.Y)
                End If

            Case enumClassType.CT_CONTAINER_AREA

                'A moved container area
                oNode.Location = New PointF(m_pContainerPos.X, m_pContainerPos.Y)

            ' These node types need no restore and pass through without action. Any other type
            ' reaches gDebugStop.
            Case enumClassType.CT_STATION
            Case enumClassType.CT_CONTAINER
            Case enumClassType.CT_WORKPLACE
            Case Else
                'the item was represented by a node, so it must be one of the upper types
                gDebugStop("This case must not happen!!")
        End Select
    End Sub

    Property ZoomFaktor() As Double
        Get
            ZoomFaktor = m_ZoomFaktor
        End Get
        Set(ByVal Value As Double)
            m_ZoomFaktor = Value
        End Set
    End Property

    Private Sub AddFlowALB_afGotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlowALB.GotFocus
        Me.BringToFront()
    End Sub
    Private Sub AddFlowALB_KeyUpEvent(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles AddFlowALB.KeyUp
        Dim oCDAct As New CD_Action
        Dim oCDProcColl As New CD_ProcessColl
        Try


            If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
                'here the current selected process will be removed

                If IsSomething(AddFlowALB.SelectedItem) Then
                    ' Delete acts only on a selected process node; any other selection is ignored.
                    If AddFlowALB.SelectedItem.Properties.Item("UserData").Value = enumClassType.CT_PROCESS Then
                        Dim sOID As String
                        sOID = CStr(AddFlowALB.SelectedItem.Tag)

                        ' The removal targets oCBalancing and carries the single process in a
                        ' collection as the second object.
                        oCDAct.eAction = enumAction.A_REMOVE_PROCESSES
                        oCDAct.oObject = oCBalancing
                        Call oCDProcColl.AddReference(oCViewController.GetObjectFromOID(sOID), -1, False)
                        oCDAct.oObject2 = oCDProcColl
                        Call oCViewController.Modify(oCDAct)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors are reported and not rethrown, so a failed removal raises no exception out of
            ' the key handler.
            Call gReportErrorEx(ex, False, 16)
        Finally
            oCDAct = Nothing

        End Try
    End Sub

    Private Sub frmALB_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Activated can be raised while the form is still initializing; the menu is switched to
        ' ALB only after that.
        If Me.IsInitializing Then
            Exit Sub
        End If

        'Normal views only handle the "std" menu
        oCViewController.UpdateMenu("ALB")
    End Sub
    Private Function GetNodeAtPointSelf(ByVal location As Point) As Node
        Dim i As Integer
        Dim oItem As Item
        Dim oNodeToShow As Node
        Dim oNodeTemp As Node
        Try
            oNodeToShow = Nothing

            For i = 0 To Me.AddFlowALB.Items.Count - 1
                oItem = CType(Me.AddFlowALB.Items.Item(i), Item)
                If Not TypeOf oItem Is Node Then
                    'we want to show fittings etc.
                    Continue For
                End If
                oNodeTemp = CType(oItem, Node)

                ' A node counts as hit when the point lies inside it or on its border. Workplaces,
                ' container areas and, with advanced material planning, outside corners are only
                ' remembered while the loop goes on; any other node that is hit returns at once.
                ' So a smaller item lying over a workplace wins, and among several workplace or
                ' container hits the last one in Items order is returned.
                If oNodeTemp.Location.X <= location.X AndAlso oNodeTemp.Location.X + oNodeTemp.Size.Width >= location.X AndAlso
                        oNodeTemp.Location.Y <= location.Y AndAlso oNodeTemp.Location.Y + oNodeTemp.Size.Height >= location.Y Then
                    If oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE Or
                        oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA Or
                        (oFeature.IsAdvMatPlan AndAlso oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_OUTSIDECORNER) Then

                        oNodeToShow = oNodeTemp
                    Else
                        oNodeToShow = oNodeTemp
                        GetNodeAtPointSelf = oNodeToShow
                        Exit Function
                    End If
                End If

                'case WP and container area
            Next i

            GetNodeAtPointSelf = oNodeToShow

        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            GetNodeAtPointSelf = Nothing
        End Try

    End Function

    ''' <summary>
    ''' gets the node which is the first in y Direction which can be selected. 
    ''' </summary>
    ''' <param name="location">The location in VB</param>
    ''' <returns>the node, if we found one at the given location (x,y). Else null</returns><remarks></remarks>
    Private Function GetNodeAtPointCoOrdY(ByVal location As Point) As Node
        Dim i As Integer
        Dim oItem As Item
        Dim oNodeToShow As Node
        Dim oNodeTemp As Node
        Try
            oNodeToShow = Nothing

            For i = 0 To Me.AddFlowALB.Items.Count - 1
                oItem = CType(Me.AddFlowALB.Items.Item(i), Item)
                If Not TypeOf oItem Is Node Then
                    'we want to show fittings etc.
                    Continue For
                End If
                oNodeTemp = CType(oItem, Node)


                ' Same rule as GetNodeAtPointSelf, except that outside corners never get the lower
                ' rank here, so they return at once like any other item.
                If oNodeTemp.Location.Y <= location.Y AndAlso _
                oNodeTemp.Location.Y + oNodeTemp.Size.Height >= location.Y AndAlso _
                oNodeTemp.Location.X <= location.X AndAlso _
                oNodeTemp.Location.X + oNodeTemp.Size.Width >= location.X Then

                    If oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE Or
                    oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA Then
                        oNodeToShow = oNodeTemp
                        'the workplace gets highest priority
                        'container area wins against cp1
                    Else
                        oNodeToShow = oNodeTemp
                        GetNodeAtPointCoOrdY = oNodeToShow
                        Exit Function
                    End If
                End If

                'case WP and container area
            Next i

            GetNodeAtPointCoOrdY = oNodeToShow

        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            GetNodeAtPointCoOrdY = Nothing
        End Try

    End Function

    Private Function GetNodeAtPointCoOrdX(ByVal location As Point) As Node
        Dim i As Integer
        Dim oItem As Item
        Dim oNodeToShow As Node
        Dim oNodeTemp As Node
        Try
            oNodeToShow = Nothing

            For i = 0 To Me.AddFlowALB.Items.Count - 1
                oItem = CType(Me.AddFlowALB.Items.Item(i), Item)
                If Not TypeOf oItem Is Node Then
                    'we want to show fittings etc.
                    Continue For
                End If
                oNodeTemp = CType(oItem, Node)


                ' Same hit rule as GetNodeAtPointCoOrdY: workplaces and container areas are kept
                ' as a fallback, and any other node returns immediately.
                If oNodeTemp.Location.X <= location.X AndAlso
                oNodeTemp.Location.X + oNodeTemp.Size.Width >= location.X AndAlso
                 oNodeTemp.Location.Y <= location.Y AndAlso
                oNodeTemp.Location.Y + oNodeTemp.Size.Height >= location.Y Then

                    If oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE Or
                    oNodeTemp.Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA Then
                        oNodeToShow = oNodeTemp
                        'the workplace gets highest priority
                        'container area wins against cp1
                    Else
                        oNodeToShow = oNodeTemp
                        GetNodeAtPointCoOrdX = oNodeToShow
                        Exit Function
                    End If
                End If

                'case WP and container area
            Next i

            GetNodeAtPointCoOrdX = oNodeToShow

        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            GetNodeAtPointCoOrdX = Nothing
        End Try

    End Function
    Private Function GetNodeAtPoint(ByVal X As Single, ByVal Y As Single) As Node

        ' Returns the node at the point (x,y), or Nothing
        Dim dx As Double
        Dim dy As Double
        Dim location As Point
        ' Converts control coordinates to diagram coordinates by taking out the zoom and adding
        ' the scroll offset. Example: X = 200, Zoom.X = 2, ScrollPosition.X = 100 gives 200 / 2 +
        ' 100 / 2 = 150. A zoom of 0 gives infinity, and CInt then throws an OverflowException,
        ' which is not caught in this function.
        dx = X / Me.AddFlowALB.Zoom.X + Me.AddFlowALB.ScrollPosition.X / Me.AddFlowALB.Zoom.X
        dy = Y / Me.AddFlowALB.Zoom.Y + Me.AddFlowALB.ScrollPosition.Y / Me.AddFlowALB.Zoom.Y
        ' CInt rounds to the nearest integer and rounds halves to even, so 150.5 becomes 150 and
        ' 151.5 becomes 152.
        location = New Point(CInt(dx), CInt(dy))

        GetNodeAtPoint = Me.GetNodeAtPointSelf(location)

    End Function
    ''' <summary>
    ''' returns the node at the given location with the highest priority in y Direction, 
    ''' so if the workplaces/containerareas are on top of other items, they will rank first,
    ''' even if other items are oberlapping them being in a different location. 
    ''' </summary>
    ''' <param name="X">posotion in X direction</param>
    ''' <param name="Y">positio n in y direction</param> 
    ''' <param name="nXorY">wheetr we want to get hte one with highest or hte one with lowest priority</param>
    ''' <returns>the node with highest priority at the given location</returns>
    ''' <remarks></remarks>
    Private Function GetNodeAtPointCoOrdX(ByVal X As Single, ByVal Y As Single, Optional ByVal nXorY As Boolean = True) As Node

        ' Returns the node at the point (x,y), or Nothing
        Dim dx As Double
        Dim dy As Double
        Dim location As Point
        ' Same conversion as in GetNodeAtPoint.
        dx = X / Me.AddFlowALB.Zoom.X + Me.AddFlowALB.ScrollPosition.X / Me.AddFlowALB.Zoom.X
        dy = Y / Me.AddFlowALB.Zoom.Y + Me.AddFlowALB.ScrollPosition.Y / Me.AddFlowALB.Zoom.Y
        location = New Point(CInt(dx), CInt(dy))

        GetNodeAtPointCoOrdX = Me.GetNodeAtPointCoOrdX(location)

    End Function

    Private Sub frmALB_Deactivate(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
        If Me.IsInitializing Then
            Exit Sub
        End If

        'we must disable the menu for edit as long as ALB is active
        If Not TypeOf oCApp.frmmain.ActiveMdiChild Is frmProcessGraph Then
            oCApp.frmmain.mnuB_Kopieren.Enabled = False
        End If
    End Sub

    Private Sub frmALB_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim oDragDrop As IDragDropProvider
        Dim oDragDropExt As DragDropExtender

        Call InitAddFLowALB()

        'Error translation in load
        TW(Me, ToolTip1)


        Me.Icon = oCApp.frmmain.Icon ' Assign the aplication icon

        oCApp.frmmain.mnuAnsAlb.Checked = True

        Call TranslateContextMenu(mnuContainerAreaPopUp)
        Call TranslateContextMenu(mnuPopupMat)
        Call TranslateContextMenu(mnuProcessPopUp)
        Call TranslateContextMenu(mnuStationPopUp)


        ' Images are copied in order, so an image index stands for the same picture here as in the
        ' main form's ImageList1.
        For i = 0 To oCApp.frmmain.ImageList1.Images.Count - 1
            AddFlowALB.Images.Add(oCApp.frmmain.ImageList1.Images(i))
        Next i

        'allow drag drop at the control level
        oDragDropExt = New DragDropExtender()

        Dim tomCommands As ICommand() = {
                                            ActionCommand.CreateCommand(enumAction.A_PROCESSESMOVE),
                                            ActionCommand.CreateCommand(enumAction.A_INSERT_STANDARD_PROCESSES)
                                        }

        ' Drag and drop on the diagram is limited to the two commands in tomCommands.
        oDragDrop = New AddFlowDragDrop(Me.AddFlowALB, tomCommands)
        oDragDropExt.SetDragDropProvider(Me.AddFlowALB, oDragDrop)

    End Sub


End Class
