' Context-menu handlers of the 2D balancing form for containers, processes, workplaces and
' container areas, plus the container snapping done while dragging. Most handlers follow one path:
' read oCV_Balancing.oPointedNode, check the class type in its "UserData" property, take the OID
' from the node's Tag, resolve the data object through ScreenObjects.ItemByOID or
' oCViewController.GetObjectFromOID, wrap it in a CD_Action and pass that to
' oCViewController.Modify. Several actions switch to a _NEW variant when oFeature.IsAdvMatPlan is
' set. IsSnapOn combines that feature flag, m_SnapOn, the stored eSnap setting and the Shift key,
' and the Paint handler depends on it.
#If CUSTOMER_BUILD = "" Then
#Else
Imports EPBalancing.MyResources
#End If

Imports Lassalle.Flow
#If VCSNAME = "EPB" Then
Imports EValve
#End If


Partial Friend Class frmBalancing2D
    Inherits System.Windows.Forms.Form




#Region "Properties"


#End Region


#Region "Popup Funktionen für Material (Containers) - Menü"

    ''' <summary>
    ''' Works only when the node under the pointer is a container. The OID in its Tag leads to the
    ''' screen object, and that object's data object becomes the action target for
    ''' A_CONTAINER_SWITCH_FIXSIDEFLAG. With no node or a node of another type, nothing is sent.
    ''' </summary>
    Private Sub mnuPopupMatFixSide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatFixSide.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            ' The class type is stored as the value of the node's "UserData" property, so this
            ' comparison decides which object kinds the menu acts on.
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_CONTAINER_SWITCH_FIXSIDEFLAG
                oCViewController.Modify(oAct)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as the fix-side handler, but the action sent to Modify toggles the container's
    ''' fix-position flag.
    ''' </summary>
    Private Sub mnuPopupMatFixPosition_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatFixPosition.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_CONTAINER_SWITCH_FIXPOSFLAG
                oCViewController.Modify(oAct)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends A_CONTAINER_SWITCH_SIDE for the pointed container. The Exit Sub in the else branch
    ''' ends the method exactly as falling through would.
    ''' </summary>
    Private Sub mnuPopupMatSwitchSide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatSwitchSide.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_CONTAINER_SWITCH_SIDE
                oCViewController.Modify(oAct)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes Nothing instead of the pointed container, so this handler checks no node at all.
    ''' </summary>
    Private Sub mnuPopupMatGrafik_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatGrafik.Click
        oCV_Balancing.ShowGraphic(Nothing)
    End Sub


    ''' <summary>
    ''' Moves the pointed container to a shelf chosen in dlgChangeShelf. The action is sent only if
    ''' the dialog returns a shelf.
    ''' </summary>
    Private Sub mnuPopupMatInNewShelf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatInNewShelf.Click
        Dim oAct As CD_Action
        Dim sOID As String
        Dim dlg As dlgChangeShelf
        Dim oShelf As CD_Shelf

        ' Returns early when no node is pointed. The other handlers get the same effect by
        ' wrapping their bodies in IsSomething.
        If oCV_Balancing.oPointedNode Is Nothing Then Exit Sub
        If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then

            sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)

            oAct = New CD_Action
            oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
            ' With advanced material planning the _NEW action variant is used, so Modify can tell
            ' the two planning modes apart.
            If oFeature.IsAdvMatPlan Then
                oAct.eAction = enumAction.A_IN_NEW_SHELF_NEW
            Else
                oAct.eAction = enumAction.A_IN_NEW_SHELF
            End If

            ' fuer den default shelf
            dlg = New dlgChangeShelf
            ' The dialog is initialised with the container as its object, which lets it show
            ' shelves relevant to that container.
            dlg.InitDialog(True, oAct.oObject, Nothing)
            gShowDialog(dlg)
            ' The selection is read into oShelf before Close, so closing the dialog cannot affect
            ' the value tested below.
            oShelf = dlg.oSelectedShelf
            dlg.Close()

            ' If no shelf is selected (for example when the dialog is cancelled), no action
            ' reaches Modify.
            If IsSomething(oShelf) Then
                ' oObject2 carries the target shelf next to the container in oObject.
                oAct.oObject2 = dlg.oSelectedShelf
                oCViewController.Modify(oAct)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the pointed container's shelf. The action variant depends on IsAdvMatPlan, as in the
    ''' other shelf handlers.
    ''' </summary>
    Private Sub mnuPopupMatRemoveShelf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatRemoveShelf.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then

                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject

                If oFeature.IsAdvMatPlan Then
                    oAct.eAction = enumAction.A_SHELF_REMOVE_NEW
                Else
                    oAct.eAction = enumAction.A_SHELF_REMOVE
                End If

                oCViewController.Modify(oAct)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends the shelf-replace action for the pointed container, the _NEW variant under advanced
    ''' material planning. The dialog implied by the menu name is not opened here.
    ''' </summary>
    Private Sub mnuPopupMatReplaceShelfDlg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatReplaceShelfDlg.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then

            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                If oFeature.IsAdvMatPlan Then
                    oAct.eAction = enumAction.A_SHELF_REPLACE_NEW
                Else
                    oAct.eAction = enumAction.A_SHELF_REPLACE
                End If
                oCViewController.Modify(oAct)
            End If

        End If
    End Sub

    Private Sub mnuPopupMatEigenschaften_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupMatEigenschaften.Click
        Dim oAct As CD_Action
        Dim sOID As String

        ' The marker "EDIT" is set before the edit action is dispatched, and the reset at the end
        ' comes after Modify, so the marker is present while Modify runs.
        mnuPopupMat.Tag = "EDIT"

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_EDIT
                oCViewController.Modify(oAct)
            Else
                ' Leaving here skips the Tag reset below, so on a non-container node the marker
                ' set above remains.
                Exit Sub
            End If
        End If

        mnuPopupMat.Tag = ""

    End Sub
#End Region

    ''' <summary>
    ''' Process-level action: for a pointed process node, Modify receives A_CONTAINERS_TO_RIGHT_SIDE
    ''' with the process data object as target.
    ''' </summary>
    Private Sub mnuPopupProcAllContainerToRight1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupProcAllContainerToRight.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_PROCESS Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_CONTAINERS_TO_RIGHT_SIDE
                oCViewController.Modify(oAct)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the right-side handler, sending A_CONTAINERS_TO_LEFT_SIDE for the pointed process.
    ''' </summary>
    Private Sub mnuPopupProcAllContainerToLeft1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopupProcAllContainerToLeft.Click
        Dim oAct As CD_Action
        Dim sOID As String

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_PROCESS Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                oAct.eAction = enumAction.A_CONTAINERS_TO_LEFT_SIDE
                oCViewController.Modify(oAct)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps the single pointed process in a new CD_ProcessColl, because UnbalanceSelectedProcess
    ''' takes a collection. Any exception goes to gReportErrorEx instead of reaching the event loop.
    ''' </summary>
    Private Sub mnuPopupProcUnbalance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UnbalanceToolStripMenuItem.Click
        Dim oCDProcessColl As CD_ProcessColl
        Dim sOID As String

        Try
            oCDProcessColl = New CD_ProcessColl
            If IsSomething(oCV_Balancing.oPointedNode) Then
                If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_PROCESS Then
                    sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                    ' Here the process is resolved through GetObjectFromOID and cast to
                    ' CD_Process, not taken from the screen object's oDataObject.
                    oCDProcessColl.AddReference(CType(oCViewController.GetObjectFromOID(sOID), CD_Process), -1, False)
                    oCBalancing.UnbalanceSelectedProcess(oCDProcessColl)
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub
#Region "Popup Funktionen für Station - Menü"

    ''' <summary>
    ''' For a pointed workplace, sends the action that sets its side, using the _NEW variant when
    ''' IsAdvMatPlan is set.
    ''' </summary>
    Private Sub mnuPopUpStationSeiteDerMaterialbereitstellung_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopUpStationSeiteDerMaterialbereitstellung.Click
        Dim sOID As String
        Dim oAct As CD_Action

        oAct = New CD_Action

        If IsSomething(oCV_Balancing.oPointedNode) Then
            If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_WORKPLACE Then
                sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
                oAct.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject
                If oFeature.IsAdvMatPlan Then
                    oAct.eAction = enumAction.A_SET_WORKPLACE_SIDE_NEW
                Else
                    oAct.eAction = enumAction.A_SET_WORKPLACE_SIDE
                End If
                oCViewController.Modify(oAct)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ' Parallel station siehe DoStationAction
    Private Sub ParallelStationToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParallelStationToolStripMenuItem.Click, ToolStripMenuItem1.Click

        ' Opens the parallel-station dialog for the pointed workplace and records the step for
        ' undo.
        Dim oCDStn As CD_Workplace
        Dim oAct As CD_Action
        Dim oUndoData As CD_Data

        oAct = New CD_Action
        ' The clone is taken before the dialog opens, so it holds the data as it was before the
        ' user's changes and can serve as the undo state.
        oUndoData = oCDAta.Clone

        If IsSomething(oCV_Balancing.oPointedNode) Then
            oCDStn = CType(oCViewController.GetObjectFromOID(CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)), CD_Workplace)
        End If
        ' The action records the workplace with A_EDIT only for the undo stack; it is not passed
        ' to Modify.
        oAct.SetData(oCDStn, enumAction.A_EDIT, Nothing, Nothing, 0)
        gShowDialog(parallelStn)

        ' With undo enabled, the action and the snapshot go onto oActionStack. Otherwise the
        ' snapshot is released through TearDown, since nothing will use it.
        If oGlobalSettings.bUndo Then
            oActionStack.PushAction(oAct, oUndoData)
        Else
            oUndoData.TearDown()
            oUndoData = Nothing
        End If

        ' Refreshes the views after the dialog has changed the data.
        oCViewController.Update(True)

    End Sub

    ''' <summary>
    ''' Selects the pointed process in the ALB view. It reads AddFlowALB.PointedItem directly
    ''' instead of oCV_Balancing.oPointedNode, and activates the form first.
    ''' </summary>
    Private Sub mnuPopUpProcHighlightProcess_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopUpProcHighlightProcess.Click
        Dim oProc As CV_ScreenObject
        Dim sOID As String
        Dim oItem As Item
        Dim oNode As Node
        Dim ex As Exception

        Try
            Me.Activate()
            oItem = AddFlowALB.PointedItem

            If IsSomething(oItem) Then
                If oItem.Properties("UserData").Value = enumClassType.CT_PROCESS Then
                    oNode = CType(oItem, Node)
                    ' The "Key" property supplies the OID given to SetData_NET, while the
                    ' screen-object lookup below uses the node's Tag.
                    sOID = CType(oNode.Properties("Key").Value, String)

                    If Not String.IsNullOrEmpty(sOID) Then
                        oProc = oCV_Balancing.ScreenObjects.ItemByOID(CType(oNode.Tag, String))
                        If IsSomething(oProc) Then
                            ' Rebinds the screen object to this node and key before the selection
                            ' is made, so SetSelectedObject works with the current node.
                            oProc.SetData_NET(oNode, -1, sOID, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)

                            oCViewController.SetSelectedObject(oProc, enumView.V_ALB)
                        End If
                    End If
                End If
            End If
        Catch ex
            ' The Catch reuses the ex declared above; errors are reported instead of propagated.
            gReportErrorEx(ex, False, 16)
        End Try

    End Sub
#End Region

    Private Sub mnuPopUpStationTools_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopUpStationTools.Click
        ' All station-tool editing goes through DoStationAction with STA_TOOL_EDIT.
        DoStationAction(enumStationAction.STA_TOOL_EDIT)
    End Sub

    Private Sub picSTALeiste_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picSTALeiste.MouseDown
        ' Any mouse press on the bar activates the form.
        Activate()
    End Sub

    ''' <summary>
    ''' Before the shared container-area action runs, the menu's checked state is copied into the
    ''' area's oRotatePBinMA flag, so the action can read it.
    ''' </summary>
    Private Sub mnuContainerAreaPopUpRotatePartbins_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuContainerAreaPopUpRotatePartbins.Click
        Dim oObj As CD_ContainerArea
        Dim sOID As String

        If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER_AREA Then
            sOID = CType(CType(oCV_Balancing.oPointedNode, Lassalle.Flow.Item).Tag, String)
            oObj = CType(oCViewController.GetObjectFromOID(sOID), CD_ContainerArea)
            If mnuContainerAreaPopUpRotatePartbins.Checked Then
                oObj.oRotatePBinMA = True
            Else
                oObj.oRotatePBinMA = False
            End If
        End If

        DoContainerAreaAction(enumContainerAreaAction.CAA_ROTATE_PARTBINS)
    End Sub

    Private Sub ReArrangeMaterialToolStripMenuItem_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuReArrangeMaterialArea.Click
        ' Delegates rearranging the material area to DoContainerAreaAction.
        DoContainerAreaAction(enumContainerAreaAction.CAA_REARRANGE_MATAREA)
    End Sub

    Private Sub SnapToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuSnapContainers.Click
        ' The menu's CheckState is cast straight to eSnap, so each check state maps to the eSnap
        ' member with the same integer value.
        oCDAta.oCSettings.oBalancing.m_Snap = CType(mnuSnapContainers.CheckState, eSnap)
    End Sub

    Public ReadOnly Property NodeOriginalPosition As typeLPoint
        Get
            ' Exposes the stored container position m_pContainerPos unchanged.
            Return m_pContainerPos
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when advanced material planning is active, m_SnapOn is set, the stored
    ''' setting is eSnap.yes, and the modifier keys are not exactly Shift. Shift combined with Ctrl,
    ''' for instance, does not equal Keys.Shift, so snapping stays on. Any other setting value gives
    ''' False.
    ''' </summary>
    Public Function IsSnapOn() As Boolean
        Dim bSnapOn As Boolean = False

        If oFeature.IsAdvMatPlan And
           m_SnapOn Then
            If (oCDAta.oCSettings.oBalancing.m_Snap = eSnap.yes And Control.ModifierKeys <> Keys.Shift) Then
                bSnapOn = True
            ElseIf oCDAta.oCSettings.oBalancing.m_Snap = eSnap.no Then
                bSnapOn = False
            End If
        End If

        Return bSnapOn
    End Function

    ''' <summary>
    ''' Container snapping while a container is dragged (IsSnapOn, prepared by MouseDown): the drag repaints the view,
    ''' and a container whose left or right end comes within m_SnapDist of the same end of its material area is put on
    ''' that end (m_CntAreaSnpPos, m_Snapped; MouseUp clears them). Further away it follows the pointer again.
    ''' </summary>
    Private Sub AddFlowALB_Paint(ByVal eventSender As Object, ByVal eventArgs As PaintEventArgs) Handles AddFlowALB.Paint
        Dim oNode As Node
        Dim oMatRelation As CD_MaterialRelation
        Dim rArea As RectangleF
        Dim sngX As Single

        ' Or evaluates both sides, so IsSnapOn runs on every paint. The handler continues only
        ' while snapping is on and the left button is held, which happens during a drag.
        If Not IsSnapOn() Or Control.MouseButtons <> MouseButtons.Left Then Exit Sub
        oNode = TryCast(AddFlowALB.SelectedItem, Node)
        If oNode Is Nothing Then Exit Sub
        ' Only container nodes snap. Every other selected item leaves the paint untouched.
        If oNode.Properties("UserData").Value <> enumClassType.CT_CONTAINER Then Exit Sub
        ' The OID here comes from the node's "Key" property, and the data object is taken as a
        ' CD_MaterialRelation to reach its container area.
        oMatRelation = oCV_Balancing.ScreenObjects.ItemByOID(CStr(oNode.Properties("Key").Value)).oDataObject
        ' A container without a container area has no edges to snap to.
        If oMatRelation.oContainerArea Is Nothing Then Exit Sub
        ' The snap edges are the bounds of the area's own screen node on the canvas.
        rArea = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.oContainerArea.sOID).oNode_NET.Rect

        ' Example with m_SnapDist 10, area Left 100 and Right 400, node width 50: X 106 gives
        ' |106-100|=6, so X becomes 100. X 345 fails the left test, but |345+50-400|=5 gives
        ' X=350.
        sngX = oNode.Location.X
        m_Snapped = True
        ' The left edge is tested first, so when both ends are within range in a narrow area, the
        ' container snaps left.
        If Math.Abs(sngX - rArea.Left) <= m_SnapDist Then
            sngX = rArea.Left
        ElseIf Math.Abs(sngX + oNode.Size.Width - rArea.Right) <= m_SnapDist Then
            sngX = rArea.Right - oNode.Size.Width
        Else
            ' Out of range of both edges, m_Snapped is cleared and the position is left as
            ' dragged.
            m_Snapped = False
        End If
        If m_Snapped Then
            ' The snapped position is stored even when the node is already there, so
            ' m_CntAreaSnpPos always holds the latest snap target.
            m_CntAreaSnpPos = New PointF(sngX, oNode.Location.Y)
            ' only a change moves the node (and repaints)
            If sngX <> oNode.Location.X Then oNode.Location = m_CntAreaSnpPos
        End If
    End Sub

End Class
