' Shows the process list as an MDI child of the main window and lets the user switch between four
' process pool modes: all, balanced, unbalanced and standard library. SetProcessPoolmode is the
' single switch point; it highlights the chosen button, installs the drag-drop provider and
' ItemDrag handler registered for that mode, stores the mode and then calls
' oCV_ProcList.UpdateView. A selection change sums the time columns into the status strip and
' hands the selected screen object to oCViewController. Right-click and double-click look up a
' row's OID first among the loaded objects and then in the standard process library. Column order
' and widths are written to the registry under the form's name on mouse moves, and saved again
' when the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmProcessList
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while InitializeComponent runs, so the Resize handler ignores resize events raised
    ''' by the designer code.
    ''' </summary>
    Private IsInitializing As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        IsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IsInitializing = False
        ' The form is attached to oCApp.frmmain as an MDI child during construction, before Load
        ' runs.
        Me.MdiParent = oCApp.frmmain
    End Sub

    Private Sub frmProcessList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Runs every time this child window gains focus, so the shared menu follows whichever MDI
        ' child is active.
        oCViewController.UpdateMenu("Prozessliste")
    End Sub

    Private Sub frmProcessList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The menu checkmark is set here and cleared in FormClosed, keeping it in step with the
        ' window being open.
        oCApp.frmmain.mnuAnsUebersicht.Checked = True
    End Sub

    Private Sub frmProcessList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TW(Me, ToolTip1)
        Icon = oCApp.frmmain.Icon
        Me.cmdShowAllProcesses.Text = TT("All Processes")
        Me.cmdShowBalancedProcesses.Text = TT("Balanced Processes")
        Me.cmdShowUnbalancedProcesses.Text = TT("Unbalanced Processes")
        Me.cmdShowStandardProcesses.Text = TT("Standard Processes")

        ' Only the unbalanced mode gets a drop target, which runs the remove-processes command on
        ' drop. The other modes map to Nothing so that SetProcessPoolmode finds every mode as a
        ' key, because a missing key would throw KeyNotFoundException.
        Dim dropCommands() As ICommand = {ActionCommand.CreateCommand(enumAction.A_REMOVE_PROCESSES)}

        m_dictDragDropProvider.Add(enumProcessPoolMode.PPM_ALL, Nothing)
        m_dictDragDropProvider.Add(enumProcessPoolMode.PPM_BALANCED, Nothing)
        m_dictDragDropProvider.Add(enumProcessPoolMode.PPM_UNBALANCED, New ListViewDragDrop(Me.lvProcesses, dropCommands))
        m_dictDragDropProvider.Add(enumProcessPoolMode.PPM_STANDARDLIBRARY, Nothing)

        ' Product variant columns are appended before the user-defined attribute columns, so they
        ' start out to the left of them.
        Me.lInitProductVariantAttrColums()
        Me.lInitUserDefinedAttrColums()
    End Sub

    ''' <summary>
    ''' The list view fills the client area below the buttons, and the status strip sits under it.
    ''' Example: a height of 600 with a status height of 22 gives the list a height of 600 - (68 +
    ''' 22) = 510, so its bottom is at 33 + 510 = 543, and the strip's Top is 600 - (35 + 22) = 543.
    ''' </summary>
    Private Sub frmProcessList_Resized(ByVal eWindowState As System.Windows.Forms.FormWindowState)
        ' m_closed is set in FormClosed, and from then on the layout is skipped.
        If m_closed Then Exit Sub

        With Me.lvProcesses
            .Top = 33
            .Left = 1
            .Width = Me.Width - 10
            .Height = Me.Height - (68 + Me.statusStripSumLine.Height)
        End With

        With Me.statusStripSumLine
            .Top = Me.Height - (35 + .Height)
            .Width = Me.Width - 30
            .Left = 1
        End With
    End Sub

    Private Sub frmProcessList_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If Me.IsInitializing Then Exit Sub

        With Me
            '------ lvProcesses folgt immer dem Fenster
            If .WindowState = cp Then frmProcessList_Resized(.WindowState)
            If .WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            End If
            If .WindowState = System.Windows.Forms.FormWindowState.Maximized Then frmProcessList_Resized(.WindowState)
        End With
    End Sub

    Private Sub frmProcessList_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Position and column layout are saved in FormClosing, while the controls still exist.
        SaveMDIWindowPosition(Me, True, False)
        SaveColumnsForListview(Me, Me.lvProcesses)
    End Sub

    Private Sub frmProcessList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Hides the view object and clears the menu check, then sets m_closed so later resize
        ' events no longer touch the layout.
        oCV_ProcList.Visible = False
        oCApp.frmmain.mnuAnsUebersicht.Checked = False
        m_closed = True
    End Sub

    Private Sub cmdShowAllProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowAllProcesses.Click
        SetProcessPoolmode(enumProcessPoolMode.PPM_ALL)
        ' Gives focus back to the button after the mode switch. This happens only for the all and
        ' unbalanced buttons.
        Me.cmdShowAllProcesses.Select()
    End Sub

    Private Sub cmdShowBalancedProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowBalancedProcesses.Click
        SetProcessPoolmode(enumProcessPoolMode.PPM_BALANCED)
    End Sub

    Private Sub cmdShowUnbalancedProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowUnbalancedProcesses.Click
        SetProcessPoolmode(enumProcessPoolMode.PPM_UNBALANCED)
        Me.cmdShowUnbalancedProcesses.Select()
    End Sub

    Private Sub cmdShowStandardProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowStandardProcesses.Click
        ' Die angezeigten Standardprozesse können nur angezeigt werden, wenn die Standardprozesse auch geladen wurden (für die Anzeige)
        If Not oCDataMan.oCE5_Client.IsStdProcessLibLoaded Then
            MessageBox.Show("The standard processes are still loaded. Please try later again.", _
                            "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Leaves the current mode, buttons and list unchanged.
            Exit Sub
        End If

        SetProcessPoolmode(enumProcessPoolMode.PPM_STANDARDLIBRARY)
    End Sub

    ''' <summary>
    ''' Every button is first reset to Standard style; the chosen one is then made Flat and bold
    ''' while the other three lose bold. The drag handler and m_eProcessPoolMode are set before
    ''' UpdateView runs. An unknown mode throws ArgumentException before the mode is stored, leaving
    ''' all four buttons in Standard style and the previous mode in place.
    ''' </summary>
    Public Sub SetProcessPoolmode(ByVal eProcessPoolMode As enumProcessPoolMode)
        cmdShowAllProcesses.FlatStyle = Windows.Forms.FlatStyle.Standard
        cmdShowBalancedProcesses.FlatStyle = Windows.Forms.FlatStyle.Standard
        cmdShowUnbalancedProcesses.FlatStyle = Windows.Forms.FlatStyle.Standard
        cmdShowStandardProcesses.FlatStyle = Windows.Forms.FlatStyle.Standard

        Select Case eProcessPoolMode
            Case enumProcessPoolMode.PPM_ALL
                cmdShowAllProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat
                ' Each New Font copies family and size and changes only the style bits. For
                ' example, Regular Or Bold gives Bold, and Bold plus Italic with "And Not Bold"
                ' leaves Italic.
                cmdShowAllProcesses.Font = New Font(cmdShowAllProcesses.Font, cmdShowAllProcesses.Font.Style Or FontStyle.Bold)
                cmdShowBalancedProcesses.Font = New Font(cmdShowBalancedProcesses.Font, cmdShowBalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowUnbalancedProcesses.Font = New Font(cmdShowUnbalancedProcesses.Font, cmdShowUnbalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowStandardProcesses.Font = New Font(cmdShowStandardProcesses.Font, cmdShowStandardProcesses.Font.Style And Not (FontStyle.Bold))

                ' Passes the provider registered in Load for this mode; for all processes that
                ' entry is Nothing.
                DragDropExtender1.SetDragDropProvider(lvProcesses, m_dictDragDropProvider(enumProcessPoolMode.PPM_ALL))
            Case enumProcessPoolMode.PPM_BALANCED
                cmdShowBalancedProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat
                cmdShowAllProcesses.Font = New Font(cmdShowAllProcesses.Font, cmdShowAllProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowBalancedProcesses.Font = New Font(cmdShowBalancedProcesses.Font, cmdShowBalancedProcesses.Font.Style Or FontStyle.Bold)
                cmdShowUnbalancedProcesses.Font = New Font(cmdShowUnbalancedProcesses.Font, cmdShowUnbalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowStandardProcesses.Font = New Font(cmdShowStandardProcesses.Font, cmdShowStandardProcesses.Font.Style And Not (FontStyle.Bold))

                DragDropExtender1.SetDragDropProvider(lvProcesses, m_dictDragDropProvider(enumProcessPoolMode.PPM_BALANCED))
            Case enumProcessPoolMode.PPM_UNBALANCED
                cmdShowUnbalancedProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat
                cmdShowAllProcesses.Font = New Font(cmdShowAllProcesses.Font, cmdShowAllProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowBalancedProcesses.Font = New Font(cmdShowBalancedProcesses.Font, cmdShowBalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowUnbalancedProcesses.Font = New Font(cmdShowUnbalancedProcesses.Font, cmdShowUnbalancedProcesses.Font.Style Or FontStyle.Bold)
                cmdShowStandardProcesses.Font = New Font(cmdShowStandardProcesses.Font, cmdShowStandardProcesses.Font.Style And Not (FontStyle.Bold))

                DragDropExtender1.SetDragDropProvider(lvProcesses, m_dictDragDropProvider(enumProcessPoolMode.PPM_UNBALANCED))
            Case enumProcessPoolMode.PPM_STANDARDLIBRARY
                cmdShowStandardProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat
                cmdShowAllProcesses.Font = New Font(cmdShowAllProcesses.Font, cmdShowAllProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowBalancedProcesses.Font = New Font(cmdShowBalancedProcesses.Font, cmdShowBalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowUnbalancedProcesses.Font = New Font(cmdShowUnbalancedProcesses.Font, cmdShowUnbalancedProcesses.Font.Style And Not (FontStyle.Bold))
                cmdShowStandardProcesses.Font = New Font(cmdShowStandardProcesses.Font, cmdShowStandardProcesses.Font.Style Or FontStyle.Bold)

                DragDropExtender1.SetDragDropProvider(lvProcesses, m_dictDragDropProvider(enumProcessPoolMode.PPM_STANDARDLIBRARY))
            Case Else
                Throw New ArgumentException("Unknown proccess pool mode: " & eProcessPoolMode.ToString)
        End Select
        lSetItemDragHandler(eProcessPoolMode)

        m_eProcessPoolMode = eProcessPoolMode

        oCV_ProcList.UpdateView()
    End Sub

    ''' <summary>
    ''' Both handlers are removed first. RemoveHandler on a handler that is not attached does
    ''' nothing, so repeated mode switches leave exactly one ItemDrag handler attached.
    ''' </summary>
    Private Sub lSetItemDragHandler(ByVal eProcessPoolMode As enumProcessPoolMode)
        RemoveHandler Me.lvProcesses.ItemDrag, AddressOf ListViewDragDrop.DefaultItemDragHandler
        RemoveHandler Me.lvProcesses.ItemDrag, AddressOf ListViewDragDrop.StandardProcessDragHandler

        Select Case eProcessPoolMode
            Case enumProcessPoolMode.PPM_STANDARDLIBRARY
                AddHandler Me.lvProcesses.ItemDrag, AddressOf ListViewDragDrop.StandardProcessDragHandler
            Case enumProcessPoolMode.PPM_ALL, enumProcessPoolMode.PPM_BALANCED, enumProcessPoolMode.PPM_UNBALANCED
                AddHandler Me.lvProcesses.ItemDrag, AddressOf ListViewDragDrop.DefaultItemDragHandler
            Case Else
                Throw New ArgumentException("Unknown proccess pool mode: " & eProcessPoolMode.ToString)
        End Select
    End Sub

    ''' <summary>
    ''' Holds the mode of the last successful SetProcessPoolmode call; before any call it is the
    ''' enum's default value.
    ''' </summary>
    Public ReadOnly Property eProcessPoolMode() As enumProcessPoolMode
        Get
            eProcessPoolMode = m_eProcessPoolMode
        End Get
    End Property

    Private Sub lvProcesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvProcesses.Click
        ' SetProcessPoolmode makes the standard-process button bold only in standard library mode,
        ' so this exact style comparison is true in that mode.
        If cmdShowStandardProcesses.Font.Style = FontStyle.Bold Then
            ' Nur beim Klick innerhalb der der StandardProzesse
            lvProcesses.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Clicking a new column sorts it ascending, and clicking the same column again toggles the
    ''' direction. Example: column 3 gives ascending, then descending, then ascending; then column 5
    ''' gives ascending again. m_iSortColumn starts at -1, so the first click always counts as a new
    ''' column.
    ''' </summary>
    Private Sub lvProcesses_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvProcesses.ColumnClick
        Dim si As SCROLLINFO
        Dim s As Integer
        Try

            'bereitstellen der Speicher.
            'Ohne dies tritt der Fehler "Unable to start additional threads" auf.
            si = New SCROLLINFO
            ' cbSize must be the marshalled size of the structure, seven Integers or 28 bytes,
            ' before GetScrollInfo will fill it.
            si.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(si)
            si.fMask = &H17S

            ' Reads the list view's scroll state into si; si.nPos is sent back to the list view
            ' just before the new sorter is set.
            s = GetScrollInfo(Me.lvProcesses.Handle, 0, si)

            If e.Column <> m_iSortColumn Then
                m_iSortColumn = e.Column
                Me.lvProcesses.Sorting = SortOrder.Ascending
            Else
                If Me.lvProcesses.Sorting = SortOrder.Ascending Then
                    Me.lvProcesses.Sorting = SortOrder.Descending
                Else
                    Me.lvProcesses.Sorting = SortOrder.Ascending
                End If
            End If

            ' Set the ListViewItemSorter property to a new ListViewItemComparer
            ' object. Setting this property immediately sorts the
            ' ListView using the ListViewItemComparer object.
            SendMessage(CInt(Me.lvProcesses.Handle), &H1014, si.nPos, 0)
            Me.lvProcesses.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.lvProcesses.Sorting)

            ' Runs after the sorter has already reordered the rows.
            oCV_ProcList.ReorderScreenObjects()
        Catch ex As Exception
            ' m_iSortColumn and Sorting may already have changed when an error is reported here;
            ' they are not rolled back.
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' The row text is taken as an OID. It is looked up first through oCViewController and, if that
    ''' finds nothing, in the standard process library. A found object is opened for editing by
    ''' passing an A_EDIT action to oCViewController.Modify; empty text or no match does nothing.
    ''' </summary>
    Private Sub ShowPropertiesDialog(lvItem As ListViewItem)
        Try
            Dim oCDAction As New CD_Action
            Dim obj As _CDDataObject = Nothing
            Dim bShowProperties As Boolean = False
            If Not String.IsNullOrEmpty(lvItem.Text) Then
                obj = oCViewController.GetObjectFromOID(lvItem.Text)
                If IsSomething(obj) Then
                    bShowProperties = True
                Else
                    ' A library result that is a CD_StandardProcessNode is never opened; only
                    ' other library results are edited.
                    If Not (TypeOf oTemplateLibrary.GetStandardProcessesByOID(lvItem.Text) Is CD_StandardProcessNode) Then
                        obj = oTemplateLibrary.GetStandardProcessesByOID(lvItem.Text)
                        If IsSomething(obj) Then
                            bShowProperties = True
                        End If
                    End If
                End If
                If bShowProperties Then
                    oCDAction.eAction = enumAction.A_EDIT
                    oCDAction.oObject = obj
                    oCViewController.Modify(oCDAction)
                End If
            End If
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    Private Sub lvProcesses_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvProcesses.DoubleClick
        ' Only the first selected row is opened, even when several are selected.
        Dim lvItem = lvProcesses.SelectedItems(0)
        If IsSomething(lvItem) Then
            ShowPropertiesDialog(lvItem)
        End If
    End Sub

    Private Sub lvProcesses_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvProcesses.MouseDown
        ' Activating the form here raises Activated, so the menu switches to this window even when
        ' the click lands inside the list.
        Me.Activate()
    End Sub

    Private Sub lvProcesses_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvProcesses.MouseMove
        Dim strRegPath As String
        ' Saves each column's DisplayIndex on every mouse move, under
        ' RegKey\balancingwindows\<form name>\columnindex with the column text as the value name.
        ' Columns with the same header text overwrite each other's value.
        strRegPath = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\columnindex"
        For Each col As ColumnHeader In Me.lvProcesses.Columns
            gSetKeyValue(strRegPath, col.Text, col.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
        Next
    End Sub

    Private Sub lvProcesses_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvProcesses.MouseUp
        Dim lvItem As ListViewItem,
            EnableMoveTo As Boolean = False,
            EnableProperties As Boolean = False
        ' Only a right-button release opens the context menu.
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Exit Sub
        Try
            ' ein Rechtsklick bei einer Prozessliste aktiviert die Kontextmenu
            'zeigt aktuelles Kontextmenü

            lvItem = Me.lvProcesses.GetItemAt(e.X, e.Y)
            ' The click position is kept in the public fields m_x and m_y for code outside this
            ' handler.
            Me.m_x = e.X
            Me.m_y = e.Y
            ' The third popup item is enabled again on every right-click and disabled below only
            ' for a standard process with a dTime.
            mnuPopupProcessList.Items(2).Enabled = True
            If Not lvItem Is Nothing Then
                If Not String.IsNullOrEmpty(lvItem.Text) Then

                    Dim obj As _CDDataObject
                    obj = oCViewController.GetObjectFromOID(lvItem.Text)
                    ' A loaded object enables both Move To and Properties; row text that matches
                    ' nothing leaves both disabled, but the menu still opens.
                    If IsSomething(obj) Then
                        EnableProperties = True
                        EnableMoveTo = True
                    Else
                        ' A CD_StandardProcessNode, or a standard process with no row selected,
                        ' ends the handler without showing a menu.
                        If Not (TypeOf oTemplateLibrary.GetStandardProcessesByOID(lvItem.Text) Is CD_StandardProcessNode) Then
                            obj = oTemplateLibrary.GetStandardProcessesByOID(lvItem.Text)

                            If Me.lvProcesses.SelectedItems.Count > 0 Then
                                If IsSomething(DirectCast(obj, CD_StandardProcess).dTime) Then
                                    EnableProperties = True
                                    EnableMoveTo = True
                                    mnuPopupProcessList.Items(2).Enabled = False
                                End If
                            Else
                                'Kein Item selektiert -> wird derzeit bearbeitet 
                                Exit Sub
                            End If
                        Else
                            'Kein Item selektiert -> wird derzeit bearbeitet 
                            Exit Sub
                        End If
                    End If
                End If
            Else
                'Kein Item an dieser Mausposition
                Exit Sub
            End If

            ' The menu texts are translated again before every show.
            TranslateContextMenu(Me.mnuPopupProcessList)

            lShowPopup(EnableMoveTo, EnableProperties, e.X, e.Y)
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' On Error GoTo jumps to ERROR_FUNCTION. Without an error, execution falls through to the same
    ''' label, Err.Number is 0 there, and nothing is reported.
    ''' </summary>
    Private Sub lShowPopup(ByVal bMoveTo As Boolean, ByVal bProperties As Boolean, ByVal X As Single, ByVal Y As Single)
        Dim strFunctionName As String
        strFunctionName = "frmProcessList.ShowPopup"

        On Error GoTo ERROR_FUNCTION
        Me.mnuPopUpMoveTo.Enabled = bMoveTo
        Me.mnuPopupProperties.Enabled = bProperties
        ' Under Option Strict Off, the Single coordinates are converted implicitly to the Integer
        ' values that Point expects.
        mnuPopupProcessList.Show(Me, New System.Drawing.Point(X, Y))

ERROR_FUNCTION:
        If Err.Number Then
            gReportError(strFunctionName, Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

    Private Sub frmProcessList_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        Me.Activate()
    End Sub

    Private Sub mnuPopUpMoveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpMoveTo.Click
        ' The move dialog itself is handled by the view object.
        oCV_ProcList.ShowMoveToDlg()
    End Sub

    Private Sub mnuPopupProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupProperties.Click
        Dim lvItem = lvProcesses.SelectedItems(0)
        If lvItem IsNot Nothing Then
            ShowPropertiesDialog(lvItem)
        End If
    End Sub

    ''' <summary>
    ''' The sums follow one of three paths. With a selection, it adds columns 8 and 10 of the
    ''' selected rows. With no selection in standard library mode, it adds those columns over all
    ''' rows. Otherwise it adds them over all rows and takes the maxcar time per workplace (balanced
    ''' mode) or from oCV_ProcList.GetMaxCarTime (all other modes). Example: selected rows with (8,
    ''' 10) = ("1.5", "0.5") and ("2", "") give 1.5 and 0.5, because the second row has an empty
    ''' column 10.
    ''' </summary>
    Private Sub lvProcesses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvProcesses.SelectedIndexChanged
        Dim item As ListViewItem
        Dim selectedItems As ListView.SelectedListViewItemCollection = lvProcesses.SelectedItems
        Dim dMaxProc As Double = 0, dMaxCarProc As Double = 0
        Dim dMaxCarProcessTime As Double = 0
        Dim coll As New CD_WorkplaceColl
        Dim scrObject As CV_ScreenObject

        If selectedItems.Count > 0 Then
            For Each item In selectedItems
                'ermitteln der Summe der selektierten Zeiten
                If item.SubItems.Count > 10 Then
                    If item.SubItems(8).Text <> "" And item.SubItems(10).Text <> "" Then
                        dMaxProc += Double.Parse(item.SubItems(8).Text)
                        dMaxCarProc += Double.Parse(item.SubItems(10).Text)
                    End If

                    ' Subitem 0 holds the OID. Standard processes and OIDs with no loaded object
                    ' add nothing to the maxcar process time; other processes add column 8 only
                    ' when bMaxCar is set.
                    Dim proc As CD_Process = DirectCast(oCDAta.GetObjFromOID(item.SubItems(0).Text), CD_Process)
                    If Not IsSomething(proc) OrElse proc.bIsStandardProcess Then
                        'do nothing
                    Else
                        If proc.bMaxCar Then
                            dMaxCarProcessTime += Double.Parse(item.SubItems(8).Text)
                        End If
                    End If
                End If
            Next
        Else
            If cmdShowStandardProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat Then
                For Each item In lvProcesses.Items
                    'Bei Standardprozessen immer die Summe of definite times
                    If item.SubItems(8).Text <> "" And item.SubItems(10).Text <> "" Then
                        dMaxProc += Double.Parse(item.SubItems(8).Text)
                        dMaxCarProc += Double.Parse(item.SubItems(10).Text)
                    End If
                Next
            Else
                For Each item In lvProcesses.Items
                    ' The text is converted to Double implicitly under Option Strict Off. As in
                    ' the branches above, rows with an empty time are left out of both sums.
                    If item.SubItems(8).Text <> "" And item.SubItems(10).Text <> "" Then
                        dMaxProc += item.SubItems(8).Text
                        dMaxCarProc += item.SubItems(10).Text
                    End If

                    Dim lvProcess As CD_Process = DirectCast(oCDAta.GetObjFromOID(item.SubItems(0).Text), CD_Process)
                    If eProcessPoolMode = enumProcessPoolMode.PPM_ALL Then
                        'Maxcar Zeiten werden in der Statuszeile nicht mehr aufsummiert
                    ElseIf eProcessPoolMode = enumProcessPoolMode.PPM_BALANCED Then
                        ' coll records the workplaces already counted, so a workplace's net maxcar
                        ' time is added once however many rows it has. Example: two rows on a
                        ' workplace with 4.0 and one on another with 2.5 give 6.5.
                        If Not coll.IsItem(lvProcess.oWorkplace.sOID) Then
                            coll.AddReference(lvProcess.oWorkplace, -1, False)
                            dMaxCarProcessTime += lvProcess.oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_MAXCAR, False)
                        End If
                    ElseIf eProcessPoolMode = enumProcessPoolMode.PPM_UNBALANCED Then
                        'enthält alle Prozesse, aber nicht die an dem Arbeitsplatz und Produktvariante
                    End If
                Next
                ' In every mode but balanced, the total comes from the view object instead of from
                ' the rows.
                If eProcessPoolMode <> enumProcessPoolMode.PPM_BALANCED Then
                    'maxcar Zeiten werden in ALL bei der Arbeitsplatzstatus angezeigt
                    ' und sind in Unbalanced nicht interessant
                    dMaxCarProcessTime = oCV_ProcList.GetMaxCarTime(enumTimeSumType.TST_MAXCAR, False)
                End If
            End If
        End If

        ' The Doubles are converted to text implicitly with the current culture and no fixed
        ' format, while the third label is always formatted "0.000", so 1.23456 shows as 1.235.
        Me.ToolStripStatusLabelMaxProcTime.Text = dMaxProc
        Me.ToolStripStatusLabelMaxCarProcTime.Text = dMaxCarProc
        ToolStripStatusMaxCarProcessTimeValue.Text = Format(dMaxCarProcessTime, "0.000")

        ' After the loops, item holds the last row visited: the last selected row, or the last row
        ' of the list when nothing is selected. It is Nothing only if no row was visited.
        If IsSomething(item) Then
            If Not String.IsNullOrEmpty(item.Text) Then
                scrObject = oCV_ProcList.ScreenObjects.ItemByOID(item.Text)
                If IsSomething(scrObject) Then
                    ' The row index is stored in the screen object before it is passed to
                    ' oCViewController as the selected object of the process list view.
                    scrObject.SetData(Nothing, item.Index, "", Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
                    oCViewController.SetSelectedObject(scrObject, enumView.V_PROCESSLIST)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the first selected row in the same way as the end of lvProcesses_SelectedIndexChanged;
    ''' rows with empty text or no screen object are ignored.
    ''' </summary>
    Private Sub mnuMarkProcessInAllWindows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPupUpMarkProcess.Click
        Me.Activate()
        Dim lvItem = lvProcesses.SelectedItems(0)
        Dim scrObject As CV_ScreenObject
        If IsSomething(lvItem) Then
            If Not String.IsNullOrEmpty(lvItem.Text) Then

                scrObject = oCV_ProcList.ScreenObjects.ItemByOID(lvItem.Text)
                If IsSomething(scrObject) Then
                    scrObject.SetData(Nothing, lvItem.Index, "", Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
                    oCViewController.SetSelectedObject(scrObject, enumView.V_PROCESSLIST)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one column for each process attribute that is both user-defined and shown in dialogs.
    ''' The attribute configuration is kept in Tag, and the columns are appended after all existing
    ''' ones.
    ''' </summary>
    Private Sub lInitUserDefinedAttrColums()
        Dim ptAttributes As C_AttributeConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)

        Dim lvHeaders As New List(Of ColumnHeader)
        For Each ptAttr As C_AttributeConfig In ptAttributes
            If ptAttr.bUserDefined And ptAttr.bShowInDialog Then
                Dim lvHead = New ColumnHeader
                lvHead.Text = ptAttr.sUIName
                lvHead.Tag = ptAttr
                lvHeaders.Add(lvHead)
            End If
        Next
        Me.lvProcesses.Columns.AddRange(lvHeaders.ToArray)
    End Sub

    ''' <summary>
    ''' Public so the product variant columns can be rebuilt. Columns tagged "PV" are removed first,
    ''' so repeated calls do not duplicate them; the new columns are appended at the end, after any
    ''' user-defined columns.
    ''' </summary>
    Public Sub lInitProductVariantAttrColums()
        Dim ptAttributes As C_AttributeConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)

        Dim lvHeaders As New List(Of ColumnHeader)

        'Vorhandene Productvariantenspalten entfernen
        Dim lvLoop As ColumnHeader = New ColumnHeader
        ' Enumerates a copy of the collection, because removing columns from the collection being
        ' enumerated would invalidate the enumerator.
        For Each lvLoop In New ArrayList(Me.lvProcesses.Columns)
            If IsSomething(lvLoop.Tag) Then
                If lvLoop.Tag.ToString = "PV" Then
                    Me.lvProcesses.Columns.Remove(lvLoop)
                End If
            End If
        Next lvLoop



        Dim lvHead As ColumnHeader
        ' One column per product variant, in collection order. Example: an active variant "A" and
        ' an inactive "B" give the headers "A (Active)" and "B".
        For Each pv As CD_ProductVariant In oCDAta.colProductVariant
            lvHead = New ColumnHeader
            If pv.bActive Then
                lvHead.Text = pv.sName & " (Active)"
            Else
                lvHead.Text = pv.sName
            End If
            lvHead.Tag = "PV"
            lvHeaders.Add(lvHead)
        Next
        Me.lvProcesses.Columns.AddRange(lvHeaders.ToArray)
    End Sub

    Private Sub frmProcessList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Column widths go under a key named after the list view, and display indexes under the
        ' same columnindex key that lvProcesses_MouseMove uses.
        Dim strRegPath As String = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\" & Me.lvProcesses.Name
        Dim strRegPathColIndex As String = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\columnindex"


        For Each col As ColumnHeader In Me.lvProcesses.Columns
            gSetKeyValue(strRegPathColIndex, col.Text, col.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
        Next

        For Each col As ColumnHeader In Me.lvProcesses.Columns
            gSetKeyValue(strRegPath, col.Text, col.Width, REG_SZ, HKEY_CURRENT_USER)
        Next
    End Sub

    ''' <summary>
    ''' The structure is passed ByRef, so the call fills si in place.
    ''' </summary>
    Private Declare Function GetScrollInfo Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal n As Integer, ByRef lpScrollInfo As SCROLLINFO) As Integer

    ''' <summary>
    ''' The handle is passed as an Integer, so callers convert it with CInt.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal winHandle As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Class EntryPointNotFoundException
        Inherits TypeLoadException
    End Class

    ''' <summary>
    ''' The fields follow the Win32 SCROLLINFO layout in sequential order. Their order and Integer
    ''' types must stay as they are for GetScrollInfo to fill them correctly.
    ''' </summary>
    Public Structure SCROLLINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim nMin As Integer
        Dim nMax As Integer
        Dim nPage As Integer
        Dim nPos As Integer
        Dim nTrackPos As Integer
    End Structure
    ''' <summary>
    ''' Set only in FormClosed; once True, frmProcessList_Resized returns at once.
    ''' </summary>
    Private m_closed As Boolean
    ''' <summary>
    ''' -1 matches no column, so the first column click always sorts ascending.
    ''' </summary>
    Private m_iSortColumn As Integer = -1
    ''' <summary>
    ''' Overwritten on every right-click that reaches the context menu code.
    ''' </summary>
    Public m_x, m_y As Integer
    Private m_eProcessPoolMode As enumProcessPoolMode
    ''' <summary>
    ''' Filled once in Load with one entry per mode and only read afterwards; a second Add for the
    ''' same mode would throw ArgumentException.
    ''' </summary>
    Private ReadOnly m_dictDragDropProvider As New Dictionary(Of enumProcessPoolMode, IDragDropProvider)
    ''' <summary>
    ''' Compared with WindowState in the Resize handler to decide whether the layout is redone.
    ''' </summary>
    Private cp As System.Windows.Forms.FormWindowState


End Class
