' Handles the main MDI window: restoring and saving its layout, confirming exit, and reacting to
' menu and toolbar clicks. On load it restores the window's position, size and state from the
' registry, fills the zoom and display-value combo boxes, hides several menus and reports the form
' as loaded to oCApp. On closing it asks whether to exit or save, and saves child window positions
' only if the close goes ahead. After closing it clears the loaded flag, saves its own position
' and exits the application. Many menu handlers build a CD_Action with a target and an enumAction
' and pass it to oCViewController.Modify; the rest switch view modes, run undo or redo, open
' dialogs or copy the active child's diagram or list to the clipboard.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Lassalle.Flow
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Friend Class frmMDIMain
    Inherits System.Windows.Forms.Form

#Region "Form Functions"
    ''' <summary>
    ''' The steps run in order: window state first, then bounds, then the combo box contents, then
    ''' menu visibility. oCApp is told the form is loaded only at the very end, after every control
    ''' has been filled.
    ''' </summary>
    Private Sub MDIfrmMain_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim sFunctionName As String = "MDIfrmMain.MDIForm_Load"

        ' load last window position
        ' redmine #1208
        Dim sWinPath As String = oCApp.RegKey() & "\balancingwindows\frmMDIMain\storedPosition"


        Dim sValue As String
        ' Setting WindowState to 0 (FormWindowState.Normal) before the stored bounds means Left,
        ' Top, Width and Height below are applied to a normal, non-maximized window.
        Me.WindowState = 0

        ' correct windowstate-value error from windows newer that Win7. VB6-value 0 is NOT FormWindowState.Normal, but FormWindowState.Maximized
        sValue = gGetKeyValue(sWinPath, "left",, 0)
        ' Each value is applied only if it is numeric, so a missing or corrupt registry entry
        ' leaves the current value in place. Left and top default to 0; width and height default
        ' to the primary screen bounds, in pixels as stored.
        If IsNumeric(sValue) Then Me.Left = CInt(sValue)
        ' Each value read from the registry is applied only if it is numeric, so a missing or
        ' corrupt value leaves the current setting in place.
        sValue = gGetKeyValue(sWinPath, "top",, 0)
        If IsNumeric(sValue) Then Me.Top = CInt(sValue)
        sValue = gGetKeyValue(sWinPath, "width",, Screen.PrimaryScreen.Bounds.Width)
        If IsNumeric(sValue) Then Me.Width = CInt(sValue)
        sValue = gGetKeyValue(sWinPath, "height",, Screen.PrimaryScreen.Bounds.Height)
        If IsNumeric(sValue) Then Me.Height = CInt(sValue)
        sValue = gGetKeyValue(sWinPath, "State",, 0)
        ' Only a stored 0 or 2 is used as it is. Any other number, for example 1, is replaced by
        ' vbNormal, so a stored minimized state is never restored.
        If IsNumeric(sValue) Then Me.WindowState = IIf(CShort(sValue) = 0 Or CShort(sValue) = 2, CShort(sValue), vbNormal)

        Dim cdlgOpenFile As OpenFileDialog
        cdlgOpenFile = New OpenFileDialog
        cdlgOpenFile.FileName = ""

        ' The zoom list always gets six fixed entries. Only "100%" is left untranslated; the other
        ' labels go through TT.
        cmbzoom.Items.Add("100%")
        cmbzoom.Items.Add(modS_Language.TT("individual"))
        cmbzoom.Items.Add(modS_Language.TT("With Material-Area"))
        cmbzoom.Items.Add(modS_Language.TT("without Material-Area"))
        cmbzoom.Items.Add(modS_Language.TT("Whole width"))
        cmbzoom.Items.Add(modS_Language.TT("All"))
        ' Index 2 is the third entry, so the balancing zoom starts at "With Material-Area".
        cmbzoom.SelectedIndex = 2

        cmbzoomBarChart.Items.Add("100%")
        cmbzoomBarChart.Items.Add(modS_Language.TT("Whole hight"))
        cmbzoomBarChart.Items.Add(modS_Language.TT("All"))
        ' Index 1 selects "Whole hight" for the bar chart zoom.
        cmbzoomBarChart.SelectedIndex = 1

        cmbzoomResourceBarChart.Items.Add("100%")
        cmbzoomResourceBarChart.Items.Add(modS_Language.TT("Whole hight"))
        cmbzoomResourceBarChart.Items.Add(modS_Language.TT("All"))
        ' Index 1 selects "Whole hight" for the resource bar chart zoom as well.
        cmbzoomResourceBarChart.SelectedIndex = 1

        cmbDisplayValue.Items.Add(modS_Language.TT("Operation time [min]"))
        cmbDisplayValue.Items.Add(modS_Language.TT("Utilization (all) [%]"))
        cmbDisplayValue.Items.Add(modS_Language.TT("Utilization (VA) [%]"))
        cmbDisplayValue.Items.Add(modS_Language.TT("Idle Time [min]"))
        ' Index 0 selects "Operation time [min]" as the first value shown.
        cmbDisplayValue.SelectedIndex = 0

        ' The view button is moved to the zoom combo's left edge so the two line up.
        cmdAnsicht.Left = cmbzoom.Left

        mnuTest.Visible = False
        ' The popup menus are checked against Nothing before they are hidden. The other menus in
        ' this block are hidden without that check.
        If Not (mnuPopUpListAlb Is Nothing) Then mnuPopUpListAlb.Visible = False
        If Not (mnuPopUpWPList Is Nothing) Then mnuPopUpWPList.Visible = False
        mnuSep4.Visible = False
        mnuHilfe.Visible = False
        mnuALBMerge.Visible = False
        mnuALBUnbalance.Visible = False

        'call function to translate tooltip-texts of controls
        TW(Me, ToolTip1)

        'align products variant-label
        lblActivePV.Left = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - PixelsToTwipsX(lblActivePV.Width) - 100)

        ' Set last, so oCApp does not treat the main form as loaded until every control has been
        ' filled.
        oCApp.SetfrmMainLoaded(True)
    End Sub
    ''' <summary>
    ''' e.Cancel is copied into Cancel, changed by the prompts below and written back at the end.
    ''' Closing goes ahead only if Cancel is still False.
    ''' </summary>
    Private Sub MDIfrmMain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim UnloadMode As Windows.Forms.CloseReason = e.CloseReason
        Dim sFunctionName As String = "MDIfrmMain.MDIForm_QueryUnload"
        Dim sMsg As String
        Dim oRet As Short

        'form loading queried
        '************************

        If oCDAta.IsDirty() = False Or oCDataMan.SaveIsPossible = False Then
            ' This branch runs when there are no unsaved changes, or when saving is not possible.
            ' Either way the user only confirms the exit, and answering No cancels the close.
            sMsg = TT("Do you really want to exit the program?")
            'Exit program
            If MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TT("End program")) = MsgBoxResult.No Then Cancel = True
        ElseIf oCDAta.IsDirty() = True Then
            ' This branch is reached only when the data is dirty and saving is possible. The style
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the Yes/No/Cancel button set.
            sMsg = TT("Do you want to save the changes in '%1'?")
            With oCDAta.oLine
                'save, don't save, cancel
                oRet = MsgBox(gFPrint(sMsg, .sName), MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore, TT("End program"))
                ' Cancel keeps the program open, Yes saves first, and No goes on closing without
                ' saving.
                If oRet = MsgBoxResult.Cancel Then
                    Cancel = True
                ElseIf oRet = MsgBoxResult.Yes Then
                    ' If ProjectSave returns RV_UNDO, the save did not complete and the window
                    ' stays open.
                    If oCDataMan.ProjectSave() = enumReturnValue.RV_UNDO Then
                        Cancel = True
                    End If
                End If
            End With
        End If

        ' Child positions are saved only when the close is really going ahead.
        If Cancel = False Then StoreChildFormPositions()

        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' memorize all window positions on unloading of mainform last
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    Private Sub MDIfrmMain_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' The loaded flag is cleared and the main window's own position is saved before ExitApp
        ' runs.
        oCApp.SetfrmMainLoaded(False)
        SaveMDIWindowPosition(Me, False, False)
        oCApp.ExitApp(False)
    End Sub
    ''' <summary>
    ''' Every key in formCollection is first passed to ResetMDIWindowPosition. Then each visible,
    ''' focusable MDI child is saved along with a flag saying whether it is the active child.
    ''' </summary>
    Private Sub StoreChildFormPositions()
        Dim key As String
        For Each key In formCollection
            ResetMDIWindowPosition(key, False)
        Next


        Dim item As Form
        Dim bIsActive As Boolean

        For Each item In Me.MdiChildren
            bIsActive = False
            If item.Visible = True And (item.CanFocus = True) Then
                ' The active child is matched by form Name, not by reference.
                If Me.ActiveMdiChild.Name = item.Name Then
                    bIsActive = True
                End If
                SaveMDIWindowPosition(item, False, bIsActive)
            End If
        Next item
    End Sub

#End Region

#Region "Menu Events"
    ''' <summary>
    ''' Adding a product variant goes through the A_ADDPROCESSGRAPH action on the whole data object.
    ''' </summary>
    Public Sub mnuAddProductVariant_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAddProductVariant.Click
        Dim oAction As New CD_Action


        oAction.SetData(oCDAta, enumAction.A_ADDPROCESSGRAPH)
        oCViewController.Modify(oAction)

    End Sub
    ''' <summary>
    ''' Runs when the ALB menu is clicked, before its items are used. Each view-mode item is enabled
    ''' except the current one. For example, VM_TIME disables only mnuAnsALBZeit. Process modes
    ''' follow the same rule, and a mode not listed leaves the items as they were. Rebalancing is
    ''' disabled while oCDAta.bFixLayout is set.
    ''' </summary>
    Public Sub mnuALB_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuALB.Click

        ' 2013-05-23 #1231
        Select Case oCV_Balancing.eViewModeALBZeit
            Case enumViewMode.VM_NOTHING
                mnuAnsALBZeit.Enabled = True
                mnuAnsALBVor.Enabled = True
                mnuAnsALBMaxZeit.Enabled = True
            Case enumViewMode.VM_MAXTIME
                mnuAnsALBZeit.Enabled = True
                mnuAnsALBVor.Enabled = True
                mnuAnsALBMaxZeit.Enabled = False
            Case enumViewMode.VM_TIME
                mnuAnsALBZeit.Enabled = False
                mnuAnsALBVor.Enabled = True
                mnuAnsALBMaxZeit.Enabled = True
            Case enumViewMode.VM_FIXEDLENGTH
                mnuAnsALBZeit.Enabled = True
                mnuAnsALBVor.Enabled = False
                mnuAnsALBMaxZeit.Enabled = True
        End Select

        'new on 02-10-2011
        Select Case oCV_Balancing.eProcessModeALBZeit
            Case enumProcessMode.PM_NOTHING
                mnuAnsALBHeight.Enabled = True
                mnuAnsAlbWorkArea.Enabled = True
            Case enumProcessMode.PM_WORKAREA
                mnuAnsALBHeight.Enabled = True
                mnuAnsAlbWorkArea.Enabled = False
            Case enumProcessMode.PM_HEIGHT
                mnuAnsALBHeight.Enabled = False
                mnuAnsAlbWorkArea.Enabled = True
        End Select

        ' No rebalancing for FixedLayout!!
        mnuALBNeuBerechnen.Enabled = IIf(oCDAta.bFixLayout, False, True)
    End Sub
    ''' <summary>
    ''' Asks the view controller to rebalance the data automatically.
    ''' </summary>
    Public Sub mnuALBNeuBerechnen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuALBNeuBerechnen.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_AUTOREBALANCE)
        oCViewController.Modify(oAction)
    End Sub
    ''' <summary>
    ''' The height process mode is the one that mnuALB_Click disables while PM_HEIGHT is active.
    ''' </summary>
    Public Sub mnuAnsALBHeight_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsALBHeight.Click
        gChangeProcessMode(enumProcessMode.PM_HEIGHT)
    End Sub
    Public Sub mnuAnsAlbWorkArea_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsAlbWorkArea.Click
        gChangeProcessMode(enumProcessMode.PM_WORKAREA)
    End Sub
    ''' <summary>
    ''' The hourglass covers only the redo itself. The product variant label is refreshed afterwards
    ''' because the redone action may have changed it.
    ''' </summary>
    Public Sub mnuB_Redo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuB_Redo.Click
        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(True)
        oActionStack.Redo()

        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(False)
        UpdateActiveProductVariantLabel()
    End Sub
    Public Sub mnuB_Suchen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuB_Suchen.Click
        oCViewController.ShowSearchProcessDialog()
    End Sub
    ''' <summary>
    ''' Same pattern as redo, but it steps back through oActionStack.
    ''' </summary>
    Public Sub mnuB_Undo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuB_Undo.Click
        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(True)
        oActionStack.Undo()
        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(False)
        UpdateActiveProductVariantLabel()
    End Sub
    Public Sub mnuBaseDataSet_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuBaseDataSet.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_BASEDATASET)
        oCViewController.Modify(oAction)
    End Sub
    ''' <summary>
    ''' Refreshed each time the Edit menu is clicked, so Undo and Redo are enabled only when their
    ''' stacks hold entries.
    ''' </summary>
    Public Sub mnuBearbeiten_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuBearbeiten.Click
        If oActionStack.IsRedoEmpty() = True Then
            mnuB_Redo.Enabled = False
        Else
            mnuB_Redo.Enabled = True
        End If

        If oActionStack.IsUndoEmpty() = True Then
            mnuB_Undo.Enabled = False
        Else
            mnuB_Undo.Enabled = True
        End If
    End Sub
    Public Sub mnuBodyDirection_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuBodyDirection.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_BODYDIRECTION)
        oCViewController.Modify(oAction)
    End Sub
    Public Sub mnuExtrasConsistencyCheck_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasConsistencyCheck.Click
        dlgShowConsistencyErrors.ShowConsistencyCheckDlg(True)
    End Sub

    Public Sub mnuExtrasExcelVorgangliste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasExcelVorgangliste.Click
        gShowProcessList()
    End Sub
    ''' <summary>
    ''' The same overview is opened with True here and with False from the Excel group item below.
    ''' </summary>
    Public Sub mnuAnsGruppeGuD_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsGruppeGuD.Click
        ShowGroupOverview(True)
    End Sub
    Public Sub mnuExtrasExcelGruppe_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasExcelGruppe.Click
        ShowGroupOverview(False)
    End Sub
    Public Sub mnuALBStatVerw_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuALBStatVerw.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_STATIONMANAGEMENT)
        oCViewController.Modify(oAction)
    End Sub

    ''' <summary>
    ''' The three view-mode items map to VM_FIXEDLENGTH, VM_TIME and VM_MAXTIME, matching the cases
    ''' in mnuALB_Click.
    ''' </summary>
    Public Sub mnuAnsALBVor_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsALBVor.Click
        gChangeAnsicht(enumViewMode.VM_FIXEDLENGTH)
    End Sub
    Public Sub mnuAnsALBZeit_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsALBZeit.Click
        gChangeAnsicht(enumViewMode.VM_TIME)
    End Sub
    Public Sub mnuAnsALBMAXZeit_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsALBMaxZeit.Click
        ' vorbereitung maxzeit
        gChangeAnsicht(enumViewMode.VM_MAXTIME)
    End Sub

    Public Sub mnuAnsicht_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAnsicht.Click
    End Sub
    Public Sub mnuExtrasExcelStaBel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasExcelStaBel.Click
        pShowStationAllocation()
    End Sub

    ''' <summary>
    ''' copy the diagram of an AddFlow control to the clipboard as metafile
    ''' </summary>
    Private Sub CopyAddFlowNETToClipboard(ByVal oAddFlowNET As AddFlow, Optional ByVal bOnlySelected As Boolean = False)
        ' A missing control is ignored quietly: no export and no message.
        If oAddFlowNET Is Nothing Then
            Exit Sub
        End If

        Dim png As Metafile

        ' The export is a Metafile, despite the variable name. bOnlySelected limits it to the
        ' selected items.
        png = oAddFlowNET.ExportMetafile(bOnlySelected, True, False)

        ' The main form's window handle is used as the clipboard owner.
        PutEnhMetafileOnClipboard(Me.Handle, png)

        MsgBox(TT("The diagram has been saved to the clipboard in WMF Format"))
    End Sub
    ''' <summary>
    ''' Chooses what to copy from the type of the active MDI child. The four diagram forms go
    ''' through CopyAddFlowNETToClipboard, and the five list forms go through
    ''' CopyListviewTextToClipboard. Only the process graph asks whether to copy just the selection.
    ''' Any other child type copies nothing.
    ''' </summary>
    Public Sub mnuB_Kopieren_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuB_Kopieren.Click
        Dim bOnlySelected As Boolean
        Dim oListview As New ListView

        If TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmBalancing2D Then
            CopyAddFlowNETToClipboard(oCV_Balancing.oForm.AddFlowALB, False)
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmProcessGraph Then
            If MsgBox(TT("Only copy selected nodes?"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then bOnlySelected = True
            CopyAddFlowNETToClipboard(oCV_ProcGraph.oForm.AddFlowVRG, bOnlySelected)
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmWalkway2D Then
            CopyAddFlowNETToClipboard(oCV_Walkway2D.oForm.AddFlow, False)
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmBarGraph Then
            CopyAddFlowNETToClipboard(oCV_BarGraph.oForm.AddFlow_BarGraph, False)
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmProcessList Then
            ' The list view is read from the form, copied as text and then assigned back. The same
            ' three steps repeat for each list form below.
            oListview = oCV_ProcList.oForm.lvProcesses
            CopyListviewTextToClipboard(oListview)
            oCV_ProcList.oForm.lvProcesses = oListview
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmBalancingList Then
            oListview = oCV_ListBalancing.oForm.lvWPList
            CopyListviewTextToClipboard(oListview)
            oCV_ListBalancing.oForm.lvWPList = oListview
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmWalkwayList Then
            oListview = oCV_WalkwayList.oForm.lvWorkplaceList
            CopyListviewTextToClipboard(oListview)
            oCV_WalkwayList.oForm.lvWorkplaceList = oListview
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmWorkplaceList Then
            oListview = oCV_WPList.oForm.lvWPList
            CopyListviewTextToClipboard(oListview)
            oCV_WPList.oForm.lvWPList = oListview
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmWorkplaceToolList Then
            oListview = oCV_WorkplaceToolList.oForm.lvWpToolsProcs
            CopyListviewTextToClipboard(oListview)
            oCV_WorkplaceToolList.oForm.lvWpToolsProcs = oListview
        End If
    End Sub
    ''' <summary>
    ''' Here oObject and eAction are set directly instead of through SetData, so the action targets
    ''' the settings object, not the whole data object.
    ''' </summary>
    Public Sub mnuExtrasOptionenEinstellungen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasOptionenEinstellungen.Click
        Dim oAction As New CD_Action

        '-->redmine #1224
        ' #1483
        oAction.oObject = oCDAta.oCSettings
        oAction.eAction = enumAction.A_CHANGE
        oCViewController.Modify(oAction)
        '<--redmine #1224
    End Sub
    ''' <summary>
    ''' The action targets the settings object, as in the general options above, but uses
    ''' A_WALKWAY_OPTIONS.
    ''' </summary>
    Public Sub mnuExtrasOptionenLaufwege_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuExtrasOptionenLaufwege.Click
        Dim oAction As New CD_Action

        '-->redmine #1224
        ' #1483
        oAction.oObject = oCDAta.oCSettings
        oAction.eAction = enumAction.A_WALKWAY_OPTIONS
        oCViewController.Modify(oAction)
        '<--redmine #1224
    End Sub

    ''' <summary>
    ''' Works out which popup item was clicked from its index in the menu array and passes that
    ''' index to the balancing list form.
    ''' </summary>
    Public Sub mnuPopUpListAlbSub_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Short = mnuPopUpListAlbSub.GetIndex(eventSender)
        frmBalancingList.DoStationAction(Index)
    End Sub
    Private Sub mnuProjekt_schliessen_Click()
    End Sub
    ''' <summary>
    ''' Builds the same action as mnuAddProductVariant_Click, but takes no arguments and is attached
    ''' to no event.
    ''' </summary>
    Private Sub mnuProcessGraph_Click()
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_ADDPROCESSGRAPH)
        oCViewController.Modify(oAction)
    End Sub

    ''' <summary>
    ''' Moves oCV_WPList.oProcessToMove to whatever the dialog chose. The target is oPr when
    ''' IsSomething reports it set, otherwise oWP. The action is built on oCBalancing, not on
    ''' oCDAta.
    ''' </summary>
    Public Sub mnuPopUpWPListMoveTo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim dlgMoveTo As New dlgMoveProcessTo
        Dim oWP As CD_Workplace
        Dim oPr As CD_Process
        Dim oAction As CD_Action

        ' Without a process waiting to be moved, the dialog is never shown.
        If oCV_WPList.oProcessToMove Is Nothing Then Exit Sub

        If dlgMoveTo.ShowMySelf(oWP, oPr) Then
            oAction = New CD_Action
            If IsSomething(oPr) Then
                oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCV_WPList.oProcessToMove, oPr)
            Else
                oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCV_WPList.oProcessToMove, oWP)
            End If
            oCViewController.Modify(oAction)
        End If

        ' The dialog is closed whether the user confirmed or cancelled.
        dlgMoveTo.Close()
    End Sub

    ''' <summary>
    ''' Opens editing of the product variant data through A_CHANGE_PRODUCT_VARIANT_DATA.
    ''' </summary>
    Public Sub mnuProcessGraphData_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProcessGraphData.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_CHANGE_PRODUCT_VARIANT_DATA)
        oCViewController.Modify(oAction)
    End Sub

    ''' <summary>
    ''' The hourglass stays on for the whole update, from building the action to the end of Modify.
    ''' </summary>
    Public Sub mnuProjectUpdateFromE5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProjectUpdateFromE5.Click
        Dim oAction As New CD_Action

        oCApp.SetHourglass(True)
        oAction.SetData(oCDAta, enumAction.A_UPDATE_FROM_E5)

        oCViewController.Modify(oAction)
        oCApp.SetHourglass(False)
    End Sub

    ''' <summary>
    ''' Deletion goes through the view controller as A_DELETE_IN_E5, like the other project actions.
    ''' </summary>
    Public Sub mnuProjekt_Delete_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProjekt_Delete.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_DELETE_IN_E5)
        oCViewController.Modify(oAction)
    End Sub

    ''' <summary>
    ''' Save-as has its own action value, A_SAVEAS_TO_E5, separate from plain save.
    ''' </summary>
    Public Sub mnuProjekt_speichern_unter_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProjekt_speichern_unter.Click
        Dim oAction As New CD_Action

        'split for different actions -> redmine #499
        oCApp.SetHourglass(True)
        oAction.SetData(oCDAta, enumAction.A_SAVEAS_TO_E5)
        oCViewController.Modify(oAction)
        oCApp.SetHourglass(False)
    End Sub

    Public Sub mnuProjektDrucken_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProjektDrucken.Click
        If frmProcessGraph.AddFlowVRG.Visible = True Then
        ElseIf frmProcessGraph.AddFlowVRG.Visible = True Then
        End If
    End Sub
    ''' <summary>
    ''' The About dialog is shown through gShowDialog and then closed.
    ''' </summary>
    Public Sub mnuInfo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuInfo.Click
        Dim dlgAbout As New dlgAbout

        gShowDialog(dlgAbout)
        dlgAbout.Close()
    End Sub
    ''' <summary>
    ''' Removes a product variant through A_REMOVEPRODUCTVARIANT on the data object.
    ''' </summary>
    Public Sub mnuRemoveProductVariant_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuRemoveProductVariant.Click
        Dim oAction As New CD_Action

        oAction.SetData(oCDAta, enumAction.A_REMOVEPRODUCTVARIANT)
        oCViewController.Modify(oAction)
    End Sub
    ''' <summary>
    ''' Test menu, which is hidden at load. The index comes from the menu array, and any index above
    ''' 3 shows "error".
    ''' </summary>
    Public Sub mnuTestSub_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuTestSub.Click
        Dim oStation As CD_Station
        Dim Index As Short = mnuTestSub.GetIndex(eventSender)
        Dim oPV As CD_ProductVariant

        Select Case Index
            Case 0

            Case 1


            Case 2
                For Each oStation In oCDAta.oLine.collStations
                Next
            Case 3

            Case Else
                MsgBox("error")
        End Select
    End Sub

    ''' <summary>
    ''' Deletes whatever is selected in the process graph's AddFlowVRG control, and does nothing if
    ''' nothing is selected.
    ''' </summary>
    Public Sub mnuVerbindung_loeschen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sFunctionName As String = "MDIfrmMain.mnuVerbindung_loeschen_Click"

        If frmProcessGraph.AddFlowVRG.SelectedItem Is Nothing Then Exit Sub
        frmProcessGraph.AddFlowVRG.DeleteSel()
    End Sub
    ''' <summary>
    ''' The selected node's "UserData" property holds an OID. GetObjectFromOID resolves it, the
    ''' result is cast to CD_Process, and that process is opened for editing.
    ''' </summary>
    Public Sub mnuKnoten_bearbeiten_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim oAction As New CD_Action

        If frmProcessGraph.AddFlowVRG.SelectedItem Is Nothing Then Exit Sub

        Dim oCDProcess As CD_Process = CType(oCViewController.GetObjectFromOID(CStr(frmProcessGraph.AddFlowVRG.SelectedItem.Properties("UserData").Value)), CD_Process)

        oAction.SetData(oCDProcess, enumAction.A_EDIT)
        oCViewController.Modify(oAction)

    End Sub
    ''' <summary>
    ''' Me.Close raises FormClosing, so the exit and save prompts above still apply.
    ''' </summary>
    Public Sub mnuBeenden_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuBeenden.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The hourglass covers the save to E5 through the view controller.
    ''' </summary>
    Public Sub mnuProjekt_speichern_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuProjekt_speichern.Click
        Dim oAction As New CD_Action

        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(True)
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
        'UPGRADE_WARNING: Couldn't resolve default property of object oCApp.SetHourglass(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        oCApp.SetHourglass(False)
    End Sub

    ''' <summary>
    ''' Opens the same search dialog as mnuB_Suchen and the search button.
    ''' </summary>
    Public Sub mnuKnoten_suchen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuKnoten_suchen.Click
        oCViewController.ShowSearchProcessDialog()
    End Sub

#End Region

#Region "Button Events"
    ''' <summary>
    ''' The zoom dialog opens only for the balancing or precedence-graph child, with a title naming
    ''' that view. It is closed in every case.
    ''' </summary>
    Private Sub cmdAnsicht_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAnsicht.Click
        Dim frmZoom As New dlgZoom
        Dim bIsOk As Boolean

        'check whether frmProcessGraf or frmBalancing in focus, update
        If TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmBalancing2D Then
            frmZoom.Text = TT("Representation size of Balancing")
            bIsOk = True
        ElseIf TypeOf (oCApp.frmmain.ActiveMdiChild) Is frmProcessGraph Then
            frmZoom.Text = TT("Representation size of Precedence Graph")
            bIsOk = True
        End If

        If bIsOk Then gShowDialog(frmZoom)
        frmZoom.Close()
    End Sub

    Private Sub cmdKnoten_suchen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdKnoten_suchen.Click
        oCViewController.ShowSearchProcessDialog()
    End Sub

    ''' <summary>
    ''' Reuses the Save menu handler and passes the menu item as the sender.
    ''' </summary>
    Private Sub cmdSpeichern_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdSpeichern.Click
        mnuProjekt_speichern_Click(mnuProjekt_speichern, New System.EventArgs())
    End Sub
    Private Sub cmdMehrmann_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
    End Sub

    ''' <summary>
    ''' Tiles the MDI children vertically, so they sit side by side.
    ''' </summary>
    Public Sub mnuWindowNebeneinander_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuWindowNebeneinander.Click
        oCApp.frmmain.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
    End Sub
#End Region

End Class
