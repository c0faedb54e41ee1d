' Hosts the balancing list as an MDI child: a list view of workplaces and processes with a station
' picker, a context menu and drag-and-drop, and hands the user's actions to the shared view
' controllers. A mouse-up on the list works out which actions fit the row under the cursor and
' passes those flags to ShowPopup, which enables and hides the menu items. Each menu click goes
' through DoStationAction, with the action enum raised by one. Load wires up drag-and-drop and
' adds the product variant and user-defined attribute columns. Mouse moves and closing save column
' order, widths and window position, and the two Friend flags are set True only while a call into
' the list controller runs.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmBalancingList
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True only while InitializeComponent runs, so the SelectedIndexChanged and Resize events
    ''' raised during designer setup are ignored.
    ''' </summary>
    Private IsInitializing As Boolean

    ''' <summary>
    ''' This form only releases the collection, in FormClosed.
    ''' </summary>
    Private m_collSelectedRows As New VB.Collection

    ''' <summary>
    ''' With SM_CYHSCROLL, GetSystemMetrics returns the height of a horizontal scroll bar in pixels.
    ''' </summary>
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Const SM_CYHSCROLL As Short = 3

    ''' <summary>
    ''' Recomputed on every activation from the pixel height. At 96 pixels per inch, a 17-pixel bar
    ''' becomes 17 * 1440 / 96 = 255 twips.
    ''' </summary>
    Private m_lScrollbarHeightTWIPS As Integer
    Private m_lScrollbarHeightPIXLS As Integer

    ''' <summary>
    ''' Set True only around the UnbalanceSelectedProcesses calls in the menu and Delete-key
    ''' handlers, so code reacting to the unbalance can read the property to see the call came from
    ''' this list.
    ''' </summary>
    Private m_bUnbalanceInitiatedFromBalancingList As Boolean = False
    ''' <summary>
    ''' Set True only while the left-click path calls SetSelectedObject, then reset to False.
    ''' </summary>
    Private m_bIsProcessSelect As Boolean = False
    Friend Property bIsProcessSelect() As Boolean
        Get
            bIsProcessSelect = m_bIsProcessSelect
        End Get
        Set(ByVal Value As Boolean)
            m_bIsProcessSelect = Value
        End Set
    End Property

    Friend Property bUnbalanceInitiatedFromBalancingList() As Boolean
        Get
            bUnbalanceInitiatedFromBalancingList = m_bUnbalanceInitiatedFromBalancingList
        End Get
        Set(ByVal bUnbalance As Boolean)
            m_bUnbalanceInitiatedFromBalancingList = bUnbalance
        End Set
    End Property
    ''' <summary>
    ''' Twips are 1440 per inch, so the value is scaled by the global pixels-per-inch for the axis:
    ''' 0 selects X and any other value selects Y. At 96 dpi, 720 twips gives 0.5 * 96 = 48 pixels,
    ''' and the Double result is rounded when it is assigned to the Integer return.
    ''' </summary>
    Private Function ConvertTwipsToPixels(ByRef lTwips As Integer, ByRef lDirection As Integer) As Integer

        'lDirection = 0 - horizontal
        'lDirection = 1 - vertical

        ConvertTwipsToPixels = (lTwips / 1440) * IIf(lDirection = 0, g_lPixelsPerInchX, g_lPixelsPerInchY)

    End Function

    ''' <summary>
    ''' The IsInitializing guard is raised around InitializeComponent. MdiParent is set only after
    ''' the controls exist, so the form opens inside the main window.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False

        Me.MdiParent = oCApp.frmmain

    End Sub
    Public Sub SetDescriptionWidth()

    End Sub
    ''' <summary>
    ''' Passes the combo's index to the list controller unchanged, including -1 when the selection
    ''' is cleared.
    ''' </summary>
    Private Sub cmbStation_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStation.SelectedIndexChanged
        If IsInitializing Then
            Exit Sub
        End If
        oCV_ListBalancing.SelectStation(cmbStation.SelectedIndex)
    End Sub

    ''' <summary>
    ''' The scroll bar height is taken again on each activation, and the twips conversion is skipped
    ''' while the Y pixels-per-inch global is still zero to avoid dividing by zero. The main menu is
    ''' then switched to the "LISTALB" state.
    ''' </summary>
    Private Sub frmListALB_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        m_lScrollbarHeightPIXLS = GetSystemMetrics(SM_CYHSCROLL)
        If g_lPixelsPerInchY <> 0 Then
            m_lScrollbarHeightTWIPS = (m_lScrollbarHeightPIXLS * (1440)) / g_lPixelsPerInchY
        End If
        oCViewController.UpdateMenu("LISTALB")
    End Sub

    ''' <summary>
    ''' Runs once before first display. It sets the main menu check, attaches drag-and-drop to the
    ''' list, and builds the dynamic columns with product variant columns first and user-defined
    ''' attribute columns after them.
    ''' </summary>
    Private Sub frmListALB_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = oCApp.frmmain.Icon
        TW(Me, ToolTip1)

        '===Set the state variable showing Balancing List is on===
        oCApp.frmmain.mnuListBalancing.Checked = True

        Dim dropProvider As IDragDropProvider
        Dim commands() As ICommand
        ' The commands a drop onto the list can trigger: moving processes and inserting standard
        ' processes.
        commands = _
            New ICommand() { _
            ActionCommand.CreateCommand(enumAction.A_PROCESSESMOVE), _
            ActionCommand.CreateCommand(enumAction.A_INSERT_STANDARD_PROCESSES)}
        dropProvider = New ListViewDragDrop(Me.lvWPList, commands)
        DragDropExtender1.SetDragDropProvider(lvWPList, dropProvider)
        ' The shared ItemDrag handler starts a drag when list items are dragged, and the provider
        ' above then handles the drop.
        AddHandler lvWPList.ItemDrag, AddressOf ListViewDragDrop.DefaultItemDragHandler

        ''Initialize the Product Variant Attributes
        Call lInitProductVariantAttrColums()

        ''Initialize the User defined Attributes
        Call lInitUserDefinedAttrColums()

    End Sub

    ''' <summary>
    ''' Keeps the list 120 twips from the left and 480 twips from the top and lets it fill the rest
    ''' of the client area. A 6000 x 4000 twip client gives a 5880 x 3520 list. Layout is skipped
    ''' while minimized or when the client area is not larger than those margins, which would give a
    ''' zero or negative size.
    ''' </summary>
    Private Sub frmListALB_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If IsInitializing Then
            Exit Sub
        End If

        If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            If VB6.PixelsToTwipsX(Me.ClientRectangle.Width) > 120 And VB6.PixelsToTwipsY(Me.ClientRectangle.Height) > 480 Then
                Me.lvWPList.Left = VB6.TwipsToPixelsX(120)
                Me.lvWPList.Top = VB6.TwipsToPixelsY(480)
                Me.lvWPList.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 120)
                Me.lvWPList.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - 480)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs before FormClosed, so position and column layout are saved while the list still exists.
    ''' </summary>
    Private Sub frmBalancingList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' save the size of managed child windows
        SaveMDIWindowPosition(Me, True, False)
        SaveColumnsForListview(Me, lvWPList)

    End Sub

    ''' <summary>
    ''' Tells the list controller the view is gone and unchecks the main menu entry.
    ''' </summary>
    Private Sub frmListALB_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        oCV_ListBalancing.Visible = False
        oCApp.frmmain.mnuListBalancing.Checked = False
        m_collSelectedRows = Nothing
    End Sub
    ''' <summary>
    ''' Each Boolean enables one menu item, except bDriftIns, which drives both Lock and Create
    ''' Drift. Items are only ever hidden here, never shown again, apart from Tools. In PMS mode the
    ''' station and lock items are hidden, and Create Drift is hidden unless the auto-insert-drift
    ''' feature is set.
    ''' </summary>
    Public Sub ShowPopup(ByVal bSTAIns As Boolean, ByVal bSTADel As Boolean, ByVal bMoveTo As Boolean, ByVal bDriftIns As Boolean, ByVal bDriftDel As Boolean, ByVal bProcUnbl As Boolean, ByVal bProcHighlight As Boolean, ByVal bTools As Boolean, ByVal X As Single, ByVal Y As Single)
        Dim sProcName As String = "frmBalancingList.ShowPopup"
        On Error GoTo ErrorHandler

        Me.mnuPopUpListAlbInsertStation.Enabled = bSTAIns
        Me.mnuPopUpListALBDeleteStation.Enabled = bSTADel
        Me.mnuPopUpListALBMoveTo.Enabled = bMoveTo
        Me.mnuPopUpListALBLockArbeitsplatz.Enabled = bDriftIns
        Me.mnuPopUpListALBCreateDrift.Enabled = bDriftIns
        Me.mnuPopUpListALBReleaseWorkplace.Enabled = bDriftDel

        Me.mnuPopUpListALBUnbalanceProcess.Enabled = bProcUnbl
        Me.mnuPopUpListALBMarkProcess.Enabled = bProcHighlight

        Me.mnuPopUpListALBTools.Visible = True
        Me.mnuPopUpListALBTools.Enabled = bTools
        If oFeature.IsPMS Then
            Me.mnuPopUpListAlbInsertStation.Visible = False
            Me.mnuPopUpListALBDeleteStation.Visible = False
            Me.mnuPopUpListALBLockArbeitsplatz.Visible = False
            Me.mnuPopUpListALBReleaseWorkplace.Visible = False
        End If
        If Not oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) Then
            Me.mnuPopUpListALBCreateDrift.Visible = False
        End If
        ' The separator sits with the lock, release and drift items, so it is hidden once none of
        ' those three is visible.
        If Not (Me.mnuPopUpListALBLockArbeitsplatz.Visible Or _
                Me.mnuPopUpListALBReleaseWorkplace.Visible Or _
                Me.mnuPopUpListALBCreateDrift.Visible) Then
            Me.mnuPopUpListALBSeperator3.Visible = False
        End If

        mnuListALBPopUp.Show(Me, New Point(X, Y))

' A successful show also falls through to this label. Err.Number is then zero, so nothing is
' reported.
ErrorHandler:
        If Err.Number Then
            gReportError(sProcName, Err.Number, Err.Description)
        End If

    End Sub
    ''' <summary>
    ''' Index is the action enum plus one, and the Select below subtracts it again. The target is
    ''' resolved from the first selected row's object ID. An empty row takes the ID of the row above
    ''' it. Any exception, including one from a missing selection or workplace, is logged and shown
    ''' to the user.
    ''' </summary>
    Public Sub DoStationAction(ByRef Index As Short)

        'action to perform depends on menu index
        Dim act As CD_Action = New CD_Action
        Dim oStation As CD_Station
        Dim oData As Object
        Dim oProcess As CD_Process
        Dim oWP As CD_Workplace
        Dim sOID As String = ""

        Try
            If Me.lvWPList.SelectedItems.Count > 0 Then
                'Determine selected station ID
                If Not String.IsNullOrEmpty(Me.lvWPList.SelectedItems(0).Text) Then
                    sOID = Me.lvWPList.SelectedItems(0).Text
                ElseIf Me.lvWPList.SelectedItems(0).Index > 0 Then
                    ' The empty row below the last entry has no ID of its own, so the row above it
                    ' stands in. If the empty row is row 0, no ID is found.
                    sOID = Me.lvWPList.Items(Me.lvWPList.SelectedItems(0).Index - 1).Text
                End If

                'get station object for ID
                If Not String.IsNullOrEmpty(sOID) Then
                    oData = oCDAta.GetObjFromOID(sOID)
                    ' A process row sets only oWP, from the process's workplace. A workplace row
                    ' sets both oWP and its station.
                    If TypeOf oData Is CD_Process Then
                        oProcess = oData
                        oWP = oProcess.oWorkplace
                    ElseIf TypeOf oData Is CD_Workplace Then
                        oWP = oData
                        oStation = oWP.oStation
                    End If
                End If

            End If

            ' The Delete menu passes A_DELETE + 1, and Index - 1 brings it back to A_DELETE.
            Select Case Index - 1

                Case enumAction.A_INSERT
                    act.SetData(oCDAta.oLine, enumAction.A_INSERT, oStation, Nothing, -1)


                    ' With nothing selected this indexing throws, and the Catch reports it.
                    Dim currentListViewItem As ListViewItem = Me.lvWPList.SelectedItems(0)

                    'providing null value for the "Before station" operation
                    If (lvWPList.Items.Count - 1) = currentListViewItem.Index Then
                        act.oObject2 = Nothing
                    End If

                    oCViewController.Modify(act)

                Case enumAction.A_DELETE
                    ' Deletes the station that owns the resolved workplace. If no workplace was
                    ' resolved, the Nothing reference throws and is caught below.
                    act.SetData(oCDAta.oLine, enumAction.A_DELETE, oWP.oStation, Nothing, -1)
                    oCViewController.Modify(act)

                    '=== Open the Move To... dialog box ===
                Case enumAction.A_PROCESSESMOVE
                    ' The Move To dialog is opened by the list controller, and focus is given back
                    ' to this form afterwards.
                    oCV_ListBalancing.ShowMoveToDlg()
                    Me.Focus()

                    ''====== Insert Drift Area =====
                Case enumAction.A_LOCK
                    ' Lock, drift and unlock act on the workplace itself, with no second or third
                    ' object. They differ only in the action and the last number passed.
                    act.SetData(oWP, enumAction.A_LOCK, Nothing, Nothing, 8)

                    oCViewController.Modify(act)

                    '====== Insert Drift Area =====
                Case enumAction.A_DRIFT
                    act.SetData(oWP, enumAction.A_DRIFT, Nothing, Nothing, 32)

                    oCViewController.Modify(act)
                    '===== Delete Drift Area ====
                Case enumAction.A_UN_LOCK
                    act.SetData(oWP, enumAction.A_UN_LOCK, Nothing, Nothing, 1)
                    oCViewController.Modify(act)

                Case enumAction.A_TOOLS_VIEW
                    ' Opens the tools view by the OID of the workplace's station.
                    oCV_ListBalancing.ToolsView(oWP.oStation.sOID)

            End Select

        Catch ex As Exception

            ' The message joins the exception's text, source, method and stack trace. It is
            ' written to the application log before it is shown in a message box.
            Dim sErrorMsg As String = modS_Language.TT("There is a failure.") + _
                                        vbCrLf & vbCrLf & _
                                        TT("Message: " & ex.Message) & vbCrLf & _
                                        TT("Source : " & ex.Source) & vbCrLf & _
                                        TT("Method : " & ex.TargetSite.ToString) & vbCrLf & _
                                        TT("Stack  : " & ex.StackTrace)
            oCApp.Log(sErrorMsg, "Exception")
            MsgBox(sErrorMsg)

        Finally
            act = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Each menu handler adds one to the enum to match the subtraction in DoStationAction.
    ''' </summary>
    Private Sub mnuPopUpListAlbInsertStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListAlbInsertStation.Click
        DoStationAction(enumAction.A_INSERT + 1)
    End Sub
    Private Sub mnuPopUpListALBDeleteStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBDeleteStation.Click
        DoStationAction(enumAction.A_DELETE + 1)
    End Sub
    Private Sub mnuPopUpListALBMoveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBMoveTo.Click
        DoStationAction(enumAction.A_PROCESSESMOVE + 1)
    End Sub
    Private Sub mnuPopUpListALBLockWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBLockArbeitsplatz.Click
        DoStationAction(enumAction.A_LOCK + 1)
    End Sub
    Private Sub mnuPopUpListALBCreateDrift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBCreateDrift.Click
        DoStationAction(enumAction.A_DRIFT + 1)
    End Sub

    Private Sub mnuPopUpListALBReleaseWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBReleaseWorkplace.Click
        DoStationAction(enumAction.A_UN_LOCK + 1)
    End Sub
    ''' <summary>
    ''' Clicking the form brings it to the front among the MDI children.
    ''' </summary>
    Private Sub frmListALB_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Me.Activate()
    End Sub

    '=== For Edit Windows ===
    Private Sub lvWPList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvWPList.DoubleClick

        ' double clicking a workplace opens the work place dialog for this workplace
        Dim oItem As ListViewItem = Nothing
        ' Only the first selected row is used. Its text is looked up as an object ID, and rows
        ' whose ID gives no object are ignored.
        If Me.lvWPList.SelectedItems.Count > 0 Then
            oItem = Me.lvWPList.SelectedItems.Item(0)
        End If

        If Not oItem Is Nothing Then
            Dim oView As CV_ViewController = oCViewController
            If Not oView.GetObjectFromOID(oItem.Text) Is Nothing Then
                Dim oAction As CD_Action = New CD_Action
                oAction.eAction = enumAction.A_EDIT
                oAction.oObject = oView.GetObjectFromOID(oItem.Text)

                ' In PMS mode a workplace is edited through its station rather than directly.
                If oFeature.IsPMS Then
                    If TypeOf oAction.oObject Is CD_Workplace Then
                        Dim oWP As CD_Workplace = CType(oAction.oObject, CD_Workplace)
                        oAction.oObject = oWP.oStation
                    End If
                End If

                oView.Modify(oAction)

            End If
        End If

    End Sub

    ''' <summary>
    ''' The flag is raised only for the duration of the unbalance call.
    ''' </summary>
    Private Sub mnuPopUpListALBUnbalanceProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBUnbalanceProcess.Click

        bUnbalanceInitiatedFromBalancingList = True

        ''Unbalance the currently selected processes.
        oCV_ListBalancing.UnbalanceSelectedProcesses()

        bUnbalanceInitiatedFromBalancingList = False

    End Sub

    ''' <summary>
    ''' Works out which context menu actions fit the row under the cursor. All flags start False, so
    ''' clicking empty space or an unknown class enables nothing. A right click shows the menu, and
    ''' any other button makes the first selected row the selected object.
    ''' </summary>
    Private Sub lvWPList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWPList.MouseUp
        Dim act As New CD_Action

        Dim bInsStation As Boolean = False
        Dim bDelStation As Boolean = False
        Dim bDriftIns As Boolean = False
        Dim bDriftDel As Boolean = False
        Dim bMoveTo As Boolean = False

        Dim bProcUnbl As Boolean = False
        Dim bProcHighlight As Boolean = False
        Dim bTools As Boolean = False

        Try
            With Me.lvWPList

                ' GetItemAt returns Nothing when no row is under the point, and every flag then
                ' stays False.
                Dim oItem As ListViewItem = .GetItemAt(e.X, e.Y)


                If Not oItem Is Nothing Then

                    'text contains obj id, null text means clicked below last entry
                    If Not String.IsNullOrEmpty(oItem.Text) Then
                        Dim oObj As _CDDataObject = oCDAta.GetObjFromOID(oItem.Text)

                        Select Case oObj.eClass

                            Case enumClassType.CT_WORKPLACE
                                Dim oWP As CD_Workplace = oObj
                                ' Drift can be inserted only on an open workplace that has no
                                ' process.
                                bDriftIns = IIf(oWP.LockStatus = enumLockStatus.SS_OPEN And Not oWP.HasProcess, True, False)
                                ' Release is offered for drift, manual drift and manually locked
                                ' workplaces.
                                bDriftDel = IIf(oWP.LockStatus = enumLockStatus.SS_DRIFT Or oWP.LockStatus = enumLockStatus.SS_MANUAL_DRIFT Or oWP.LockStatus = enumLockStatus.SS_MANUALLYLOCKED, True, False)

                                ' For a workplace row, Move To follows the global merge-tools
                                ' setting.
                                bMoveTo = ((oGlobalSettings.bMergeToolsAutomatically))

                                ' With a fixed layout, stations can't be inserted but deletion is
                                ' always offered.
                                If oCDAta.bFixLayout Then
                                    bInsStation = False
                                    bDelStation = True
                                Else
                                    bInsStation = True

                                    ' Otherwise a station can be deleted only if it has no
                                    ' containers and every workplace in it is open and without
                                    ' processes. For workplaces [open and empty, locked], the
                                    ' first sets True and the second sets False and stops the
                                    ' loop. A station with no workplaces leaves the flag False.
                                    If Not oWP.oStation.HasContainers Then

                                        For Each oCurrWP As CD_Workplace In oWP.oStation.collWorkPlace
                                            If Not oCurrWP.HasProcess And oCurrWP.LockStatus = enumLockStatus.SS_OPEN Then
                                                bDelStation = True
                                            Else
                                                bDelStation = False
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        bDelStation = False
                                    End If
                                End If

                            ' For a process, Move To is always offered. Unbalance, highlight and
                            ' tools are turned off for a non-standard process when any selected
                            ' row has a temporary ID or is Nothing.
                            Case enumClassType.CT_PROCESS

                                Dim bIsStandardProcess As Boolean = False
                                Dim oProcess As CD_Process = oObj

                                '''''Unbalance Process
                                bMoveTo = True
                                If Not oProcess Is Nothing Then
                                    bIsStandardProcess = oProcess.bIsStandardProcess
                                End If

                                bProcUnbl = True
                                bProcHighlight = True
                                bTools = True
                                If Not bIsStandardProcess Then

                                    For Each item As ListViewItem In Me.lvWPList.SelectedItems
                                        If item IsNot Nothing Then
                                            If oCDataMan.IsTempID(item.Text) Then
                                                bProcUnbl = False
                                                bProcHighlight = False
                                                bTools = False
                                                Exit For
                                            End If
                                        Else
                                            bProcUnbl = False
                                            bProcHighlight = False
                                            bTools = False
                                            Exit For
                                        End If

                                    Next

                                End If

                            ' Any other class type leaves all flags False.
                            Case Else
                                Dim sTmp As String = "This case should not happen!!"
                                gDebugStop(sTmp)

                        End Select

                    Else    'Clicked below last item
                        ' Of the empty rows, only the last one offers Insert Station.
                        If Me.lvWPList.Items.Count - 1 = oItem.Index Then
                            bInsStation = True
                            bDelStation = False
                        End If
                    End If

                End If

                If e.Button = Windows.Forms.MouseButtons.Right Then

                    'Display Menu With Production Data
                    TranslateContextMenu(Me.mnuListALBPopUp)
                    ShowPopup(bInsStation, bDelStation, bMoveTo, bDriftIns, bDriftDel, bProcUnbl, bProcHighlight, bTools, e.X, e.Y)

                Else

                    ' only left mouse button handled displays process detail screen if a process has been left clicked
                    If Me.lvWPList.SelectedItems.Count > 0 Then
                        Dim oSelectedItem As ListViewItem = Me.lvWPList.SelectedItems(0)
                        If Not oSelectedItem Is Nothing Then
                            If Not String.IsNullOrEmpty(oSelectedItem.Text) Then
                                ' return the selected object
                                Dim oSelectedObj As CV_ScreenObject = oCV_ListBalancing.ScreenObjects.ItemByLine(oSelectedItem.Index)
                                If Not oSelectedObj Is Nothing Then
                                    ' Set the flag (IsProcessSelect)to true to clear the selection from drag and drop selection            
                                    bIsProcessSelect = True
                                    oSelectedObj.SetData(Nothing, oSelectedItem.Index, "", Nothing)
                                    oCViewController.SetSelectedObject(oSelectedObj, enumView.V_BALANCINGLIST)
                                    'Set the flag to false ,after balancing list has been selected.
                                    bIsProcessSelect = False
                                End If
                            End If
                        End If
                    End If
                End If

            End With

        Catch ex As Exception

            Dim sErrorMsg As String = modS_Language.TT("There is a failure.") + _
                                        vbCrLf & vbCrLf & _
                                        TT("Message: " & ex.Message) & vbCrLf & _
                                        TT("Source : " & ex.Source) & vbCrLf & _
                                        TT("Method : " & ex.TargetSite.ToString) & vbCrLf & _
                                        TT("Stack  : " & ex.StackTrace)
            oCApp.Log(sErrorMsg, "Exception")
            MsgBox(TT(sErrorMsg))

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' The Delete key unbalances the selected rows, raising the same flag the context menu uses.
    ''' </summary>
    Private Sub lvWPList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvWPList.KeyUp
        ''If Delete key is pressed, then un balance the selected rows
        If e.KeyCode = Keys.Delete Then

            Me.bUnbalanceInitiatedFromBalancingList = True

            ''Un balance the currently selected rows.
            oCV_ListBalancing.UnbalanceSelectedProcesses()
            Me.bUnbalanceInitiatedFromBalancingList = False
        End If

    End Sub
    Private Sub mnuPopUpListALBTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBTools.Click
        DoStationAction(enumAction.A_TOOLS_VIEW + 1)
    End Sub
    ''' <summary>
    ''' Selects the first selected row's screen object like a left click does, but leaves
    ''' bIsProcessSelect False. ShowPopup enables this item only for process rows.
    ''' </summary>
    Private Sub mnuPopUpListALBMarkProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpListALBMarkProcess.Click
        Me.Activate()
        Dim oSelectedItem As ListViewItem = Me.lvWPList.SelectedItems.Item(0)
        If Not oSelectedItem Is Nothing Then
            If Not String.IsNullOrEmpty(oSelectedItem.Text) Then
                ' return the selected object
                Dim oSelectedObj As CV_ScreenObject = oCV_ListBalancing.ScreenObjects.ItemByLine(oSelectedItem.Index)
                If Not oSelectedObj Is Nothing Then
                    oSelectedObj.SetData(Nothing, oSelectedItem.Index, "", Nothing)
                    oCViewController.SetSelectedObject(oSelectedObj, enumView.V_BALANCINGLIST)
                End If
            End If
        End If
    End Sub

    Private Sub lvWPList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWPList.MouseDown
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Adds one column per process attribute that is both user-defined and shown in the dialog,
    ''' after any existing columns. Each column's Tag holds its attribute configuration.
    ''' </summary>
    Private Sub lInitUserDefinedAttrColums()
        Dim sAttrConfigColl As C_AttributeConfigColl
        Dim colm As System.Windows.Forms.ColumnHeader
        Dim colmList As List(Of ColumnHeader)

        ''Get the Attributes that needs to be displayed
        sAttrConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)

        colmList = New List(Of ColumnHeader)

        For Each item As C_AttributeConfig In sAttrConfigColl
            If item.bUserDefined And item.bShowInDialog Then
                colm = New ColumnHeader
                colm.Text = item.sUIName
                colm.Tag = item
                colmList.Add(colm)
            End If
        Next

        Me.lvWPList.Columns.AddRange(colmList.ToArray)
    End Sub

    ''' <summary>
    ''' Public so the product variant columns can be rebuilt. Columns tagged "PV" are removed first,
    ''' then one is added per variant, so calling it again replaces the columns instead of adding
    ''' duplicates. With variants A (active) and B, the new headers are "A (Active)" and "B".
    ''' </summary>
    Public Sub lInitProductVariantAttrColums()
        Dim sAttrConfigColl As C_AttributeConfigColl
        Dim colm As System.Windows.Forms.ColumnHeader
        Dim colmList As List(Of ColumnHeader)

        Dim oPV As CD_ProductVariant

        ''Get the Attributes that needs to be displayed
        sAttrConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)

        colmList = New List(Of ColumnHeader)

        ''Delete the Product Variant Column Header
        colm = New ColumnHeader
        ' Iterating over an ArrayList copy lets columns be removed without changing the collection
        ' being enumerated.
        For Each colm In New ArrayList(lvWPList.Columns)
            If IsSomething(colm.Tag) Then
                If colm.Tag.ToString = "PV" Then
                    lvWPList.Columns.Remove(colm)
                End If
            End If
        Next

        ''Add the latest Product Variant
        For Each oPV In oCDAta.colProductVariant
            colm = New ColumnHeader
            If oPV.bActive Then
                colm.Text = oPV.sName & " (Active)"
            Else
                colm.Text = oPV.sName
            End If
            colm.Tag = "PV"
            colmList.Add(colm)
        Next

        Me.lvWPList.Columns.AddRange(colmList.ToArray)
    End Sub

    ''' <summary>
    ''' Each mouse move over the list writes every column's display index and width to two per-form
    ''' keys under HKEY_CURRENT_USER. Values are named by column header text, so columns with the
    ''' same text share one value.
    ''' </summary>
    Private Sub lvWPList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWPList.MouseMove

        Dim key As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & "columnindex"
        Dim subkey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & lvWPList.Name

        'Obtain the display indexes of the column; ugly but necessary since windows forms does not persist those....
        For Each colm As System.Windows.Forms.ColumnHeader In lvWPList.Columns
            gSetKeyValue(key, colm.Text, colm.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
        Next

        For Each col As System.Windows.Forms.ColumnHeader In lvWPList.Columns
            gSetKeyValue(subkey, col.Text, col.Width, REG_SZ, HKEY_CURRENT_USER)
        Next

    End Sub

    ''' <summary>
    ''' Writes the same column order and width values when the mouse moves over the form outside the
    ''' list.
    ''' </summary>
    Private Sub frmBalancingList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        Dim key As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & "columnindex"
        Dim subkey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & lvWPList.Name

        'Obtain the display indexes of the column; ugly but necessary since windows forms does not persist those....
        For Each colm As System.Windows.Forms.ColumnHeader In lvWPList.Columns
            gSetKeyValue(key, colm.Text, colm.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
        Next

        For Each col As System.Windows.Forms.ColumnHeader In lvWPList.Columns
            gSetKeyValue(subkey, col.Text, col.Width, REG_SZ, HKEY_CURRENT_USER)
        Next
    End Sub
End Class
