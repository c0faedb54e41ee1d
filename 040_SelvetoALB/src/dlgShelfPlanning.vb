' Shows one shelf's levels and the containers on each level in a list view, and lets the user
' edit, move, pin or remove those containers, sending every change to the shelf data and the view
' controller. LoadData must be called first, because it stores the shelf in m_oShelf, which nearly
' every other handler reads. After that, InitControls fills the header labels and builds the
' columns. UpdateContainerListforLevel rebuilds the whole list after each change made by the popup
' menu, drag and drop, double click or undo/redo, and it recomputes m_shelfoverfilled. While that
' flag is set, OK, Escape and window closing are refused with a message, and column widths and the
' window position are kept in the registry under the application key.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ERGOPLANDOIMPLLib.ModelTypes

Partial Friend Class dlgShelfPlanning
    Inherits System.Windows.Forms.Form

#Region "WINAPI stuff for grayed close button"

    ''' <summary>
    ''' Win32 imports used by DisableCloseButton and EnableCloseButton to remove entries from the
    ''' window's system menu and redraw its menu bar.
    ''' </summary>
    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As IntPtr
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    ''' <summary>
    ''' These flags are combined with Or for RemoveMenu; MF_BYPOSITION makes RemoveMenu treat its
    ''' second argument as a zero-based position in the menu rather than a command ID.
    ''' </summary>
    Private Const MF_BYPOSITION As Integer = &H400 '&H400 = 1024
    Private Const MF_REMOVE As Integer = &H1000    '&H1000 = 4096
    Private Const MF_DISABLED As Integer = &H2     '&H2 = 2

#End Region

    ''' <summary>
    ''' The shelf being edited; LoadData sets it, and KeyDown replaces it after undo/redo by looking
    ''' the shelf up again by its OID.
    ''' </summary>
    Private m_oShelf As CD_Shelf
    ''' <summary>
    ''' The material relation under the last right-click, filled by MnuPopUp_MouseUp through
    ''' GetMatRelFromItemIndex and read by the popup menu handlers and UpdateListView; if the lookup
    ''' assigns nothing, it keeps its earlier value.
    ''' </summary>
    Private oPointedMatRel As CD_MaterialRelation

    ''' <summary>
    ''' Set to True after an edit, move or removal, and reset by LoadData and the Load handler.
    ''' </summary>
    Private m_bShelfPlanningChanged As Boolean '=1 if something is changed -> if data are to save

    ''' <summary>
    ''' Recomputed on every list rebuild: it is True when any level's filled length or inner width
    ''' is negative, and it blocks Escape and closing.
    ''' </summary>
    Public m_shelfoverfilled As Boolean = False

    ''' <summary>
    ''' Field initializers run before the rest of the constructor body, so IsInitializing is still
    ''' True during InitializeComponent and the resize handlers skip layout until it is cleared
    ''' here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        IsInitializing = False
    End Sub

    Private IsInitializing As Boolean = True
    ''' <summary>
    ''' Must run before the dialog is used. It keeps the passed shelf, clears the change flag and
    ''' lets InitControls fill labels and the list.
    ''' </summary>
    Public Sub LoadData(ByRef oShelf As CD_Shelf)

        m_oShelf = oShelf
        m_bShelfPlanningChanged = False

        InitControls()

        lvContainers.ShowItemToolTips = True

    End Sub
    ''' <summary>
    ''' Copies the edited name and number back to the shelf, then submits for update the owner of
    ''' the shelf's father relation: its container area if it has one; otherwise, with advanced
    ''' material planning on, its outside corner. If neither applies, nothing is submitted.
    ''' </summary>
    Public Sub SaveData()

        m_oShelf.sName = txtName.Text
        m_oShelf.sShfNumber = txtNumber.Text

        If IsSomething(m_oShelf.oFatherMatRel.oContainerArea) Then
            oCViewController.Submit(m_oShelf.oFatherMatRel.oContainerArea, enumHint.H_UPDATE)
        ElseIf oFeature.IsAdvMatPlan Then
            If IsSomething(m_oShelf.oFatherMatRel.oOutsideCorner) Then
                oCViewController.Submit(m_oShelf.oFatherMatRel.oOutsideCorner, enumHint.H_UPDATE)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the current system menu (bRevert False) and removes its last two entries by position.
    ''' For example, with 7 entries it removes position 6 and then position 5; removing the higher
    ''' position first keeps the lower position pointing at the same entry.
    ''' </summary>
    Public Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Dim hSysMenu As IntPtr
        Dim nCnt As Integer
        hSysMenu = GetSystemMenu(hwnd, False)
        nCnt = GetMenuItemCount(hSysMenu)
        '* Remove the System Menu item
        Call RemoveMenu(hSysMenu, nCnt - 1, MF_BYPOSITION Or MF_DISABLED)
        ' & the remove the saperator
        Call RemoveMenu(hSysMenu, nCnt - 2, MF_BYPOSITION Or MF_DISABLED)
        '* Redraw the menu bar
        Call DrawMenuBar(hwnd)
    End Sub

    ''' <summary>
    ''' Passing True for bRevert makes Windows restore the window's default system menu; the removal
    ''' and redraw steps after it mirror DisableCloseButton.
    ''' </summary>
    Public Sub EnableCloseButton(ByVal hwnd As IntPtr)
        Dim hSysMenu As IntPtr
        Dim nCnt As Integer
        hSysMenu = GetSystemMenu(hwnd, True)
        nCnt = GetMenuItemCount(hSysMenu)
        '* Remove the System Menu item
        Call RemoveMenu(hSysMenu, nCnt - 1, MF_BYPOSITION Or MF_DISABLED)
        ' & the remove the saperator
        Call RemoveMenu(hSysMenu, nCnt - 2, MF_BYPOSITION Or MF_DISABLED)
        '* Redraw the menu bar
        Call DrawMenuBar(hwnd)
    End Sub

#Region "InitControls"
    Private Sub InitControls()
        ' The caption is built from the translated "Shelf %1" pattern and the shelf name through
        ' gFPrint.
        Me.Text = gFPrint(TT("Shelf %1"), m_oShelf.sName)

        ' Fill labels and textboxes with contents

        txtName.Text = Trim$(m_oShelf.sName)
        txtNumber.Text = m_oShelf.sNumber
        lblLevels.Text = CStr(m_oShelf.lNumberOfLevels)
        lblFloorHeight.Text = CStr(m_oShelf.dFloorHeight)

        ' dFilled is a fraction of the shelf capacity, so it is scaled by 100 and rounded by CInt,
        ' which rounds halves to even; for example, 0.875 gives 87.5 and shows "88 %".
        lblFilled.Text = CStr(CInt(m_oShelf.dFilled * 100)) & " %"

        ' Only a warning: the dialog still opens, and the list rebuild then marks overfilled
        ' levels.
        If m_oShelf.dFilled > 1.0 Then
            MsgBox(TT("The parts bin are moved or rotated in the Layout.") & vbNewLine & TT("The Shelf is filled more than 100%."), vbExclamation, TT("Shelf Data Inconsistency"))
        End If

        Dim pGeometry As C_GeometryL
        pGeometry = m_oShelf.pOuterGeometry
        ' Both geometries are shown as Length x Width x Heigth, in the order the properties are
        ' read.
        LblOuterGeom.Text = CStr(pGeometry.Length) & " x " & CStr(pGeometry.Width) & " x " & CStr(pGeometry.Heigth)
        pGeometry = Nothing

        pGeometry = m_oShelf.pInnerGeometry
        lblInnerGeom.Text = CStr(pGeometry.Length) & " x " & CStr(pGeometry.Width) & " x " & CStr(pGeometry.Heigth)
        pGeometry = Nothing

        ' get Containers in smaller levels
        Dim oMatRel As CD_MaterialRelation
        ' The first part of the parent path is the plant's "name" attribute.
        Dim linename As String = oCDataMan.oCE5_Client.oBDO_Plant.GetAttribute("name")
        Dim stationname As String
        Dim areaname As String
        ' Walks levels 1 to lShelfLevelsCount looking for a visible material that has a container,
        ' and takes the area and station names from it. If the relation sits on an outside corner,
        ' the names come from that corner's area; otherwise they come from its own container area.
        ' Exit For leaves only the inner loop, but the Nothing test stops later levels from
        ' overwriting the first names found.
        For i As Integer = 1 To m_oShelf.lShelfLevelsCount
            For Each oMatRel In m_oShelf.collMatRelation(i)
                If IsSomething(oMatRel.oMaterial) And oMatRel.bIsVisibleInContainerArea Then
                    If IsSomething(oMatRel.oMaterial.oContainer) Then
                        If (stationname Is Nothing) And (areaname Is Nothing) Then
                            If IsSomething(oMatRel.oOutsideCorner) Then
                                areaname = oMatRel.oOutsideCorner.oContainerArea.sName
                                stationname = oMatRel.oOutsideCorner.oContainerArea.oStation.sName
                            Else
                                areaname = oMatRel.oContainerArea.sName
                                stationname = oMatRel.oContainerArea.oStation.sName
                            End If
                        End If
                        Exit For
                    End If
                End If
            Next
        Next
        ' If no container was found, stationname and areaname are still Nothing, and VB
        ' concatenation turns them into empty path segments; the tooltip carries the same full
        ' path text.
        lblParentobject.Text = linename & " / " & oCDAta.oLine.sName & " / " & stationname & " / " & areaname
        ToolTip1.SetToolTip(lblParentobject, lblParentobject.Text)

        ' The columns must exist before the rebuild, because it writes sub items by fixed column
        ' index.
        InitContainerListView()
        UpdateContainerList()

    End Sub

    ''' <summary>
    ''' Builds eight columns whose positions the rest of the dialog relies on: 0 level header text,
    ''' 1 container, 2 part name, 3 part number, 4 process, 5 level number, 6 length x depth, 7 OID.
    ''' </summary>
    Private Sub InitContainerListView()
        Dim col As ColumnHeader
        Dim colwidth As Integer

        lvContainers.Columns.Clear()
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(0).Text = TT("Level  ( Length x Depth x Height [mm] )")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(1).Text = TT("Container")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(2).Text = TT("Part name")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(3).Text = TT("Part number")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(4).Text = TT("Process")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(5).Text = TT("Level")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(6).Text = TT("Length X Depth [mm]")
        lvContainers.Columns.Add(New ColumnHeader)
        lvContainers.Columns(7).Text = TT("OID")

        ' Columns titled "OID" or the translated "Level" are hidden with width 0. The others take
        ' the stored width from LoadColumnWidth, and a result of -1 leaves the current width.
        For Each col In lvContainers.Columns
            If col.Text = "OID" Or col.Text = TT("Level") Then col.Width = 0 : Continue For
            colwidth = -1
            colwidth = LoadColumnWidth(Me.Name, lvContainers.Name, col.Text)
            If colwidth <> -1 Then lvContainers.Columns.Item(col.Index).Width = colwidth
        Next col

    End Sub
#End Region

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Tag records which button ended the dialog, since the form is only hidden here and not
        ' closed.
        Me.Tag = "CANCEL"
        lvContainers.Items.Clear()
        Me.Visible = False
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        ' Tag is set to "OK" before the check, so it already reads "OK" even when an inconsistency
        ' keeps the dialog open.
        Me.Tag = "OK"

        ' If all bins in the shelf are listed in dark blue then close the window or else throw
        ' a message for inappropriate material handeling.
        Dim listitem As ListViewItem
        ' UpdateContainerListforLevel paints a level header row ORANGE when that level is
        ' overfilled; one such row is enough to keep the dialog open with a message.
        For Each listitem In lvContainers.Items
            With listitem.SubItems
                If IsSomething(.Item(0)) Then
                    If listitem.BackColor = ColorTranslator.FromOle(ORANGE) Then
                        MsgBox(gFPrint(TT("Inconsistency observed in filling within the Shelf Levels.Please reorder the filling within the levels.")), MsgBoxStyle.Information, TT("Inconsistency in Shelf Planning"))
                        Return
                    End If
                End If
            End With
        Next
        Me.Hide()
    End Sub

    Private Sub dlgShelfPlanning_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' The typed character is compared with Keys.Escape, whose code is 27, to close the dialog
        ' from the keyboard.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            ' Same rule as FormClosing: when not overfilled, column widths and the window position
            ' are saved before hiding. When overfilled, the message is shown and Handled stops
            ' further processing of the key.
            If m_shelfoverfilled = False Then
                SaveColumnsForListview(Me, lvContainers)
                'Save Last position
                SaveMDIWindowPosition(Me, True, False)
                Me.Hide()
            Else
                MsgBox(gFPrint(TT("Inconsistency observed in filling within the shelf levels. Please reorder the filling within the levels.")), MsgBoxStyle.Information, TT("Inconsistency in Shelf Planning"))
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub dlgShelfPlanning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' hide form
        Me.SetBounds(CInt(VB6.TwipsToPixelsX(300)), CInt(VB6.TwipsToPixelsY(600)), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        lvContainers.FullRowSelect = True
        m_bShelfPlanningChanged = False
        oCApp.gCenterForm(Me)
        ' The icon is taken from the main window; TW marks the form's labels for translation.
        Me.Icon = oCApp.frmmain.Icon

        ' define that the form need label translation.
        TW(Me, Nothing)

        ' The list view gets a drag-drop provider that carries the container-move command, and the
        ' shared ListViewDragDrop handler starts drags on ItemDrag; the drop itself is handled in
        ' lvContainers_DragDrop.
        Dim dragDropProvider As IDragDropProvider = New ListViewDragDrop(lvContainers, New ICommand() {ActionCommand.CreateCommand(enumAction.A_CONTAINERMOVE)})
        Me.DragDropExtender1.SetDragDropProvider(Me.lvContainers, dragDropProvider)
        AddHandler Me.lvContainers.ItemDrag, AddressOf ListViewDragDrop.ContainersDragHandler

        TranslateContextMenu(Me.MnuPopUp)
        Dim lvContainerskey As String = ""
        Dim hasfocuskey As String = ""
        Dim topkey As String = ""
        Dim leftkey As String = ""
        Dim heightkey As String = ""
        Dim widthkey As String = ""
        ' The saved window position lives under RegKey\balancingwindows\<form
        ' name>\defaultPosition in HKEY_CURRENT_USER.
        Dim regkeypath As String = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\defaultPosition"
        lvContainerskey = gGetKeyValue(regkeypath, "state", HKEY_CURRENT_USER, "", False)
        hasfocuskey = gGetKeyValue(regkeypath, "hasfocus", HKEY_CURRENT_USER, "", False)
        topkey = gGetKeyValue(regkeypath, "top", HKEY_CURRENT_USER, "", False)
        leftkey = gGetKeyValue(regkeypath, "left", HKEY_CURRENT_USER, "", False)
        heightkey = gGetKeyValue(regkeypath, "height", HKEY_CURRENT_USER, "", False)
        widthkey = gGetKeyValue(regkeypath, "width", HKEY_CURRENT_USER, "", False)
        ' The saved position is applied only when all four values are present, and it is applied
        ' after centring so that it wins. A stored value that is not numeric makes CInt throw.
        If topkey <> "" And leftkey <> "" And heightkey <> "" And widthkey <> "" Then
            Me.Top = CInt(topkey)
            Me.Left = CInt(leftkey)
            Me.Height = CInt(heightkey)
            Me.Width = CInt(widthkey)
        End If

        ' With a fixed layout, the OK button is hidden. The edit handlers treat a hidden or
        ' disabled OK as read-only mode and pass the H_NOTHING hint.
        If oCDAta.bFixLayout Then
            cmdOk.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Closing is cancelled while any level is overfilled; otherwise column widths and the window
    ''' position are saved first.
    ''' </summary>
    Private Sub dlgShelfPlanning_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If m_shelfoverfilled = False Then
            SaveColumnsForListview(Me, lvContainers)
            SaveMDIWindowPosition(Me, True, False)
        Else
            MsgBox(gFPrint(TT("Inconsistency observed in filling within the shelf levels. Please reorder the filling within the levels.")), MsgBoxStyle.Information, TT("Inconsistency in Shelf Planning"))
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub dlgShelfPlanning_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        lvContainers.Items.Clear()
    End Sub

    ''' <summary>
    ''' Double-clicking a container row opens its editor. Level header rows have a single sub item
    ''' and return at once. Summary rows, rows without a container name, and row 0 (always the top
    ''' level header) give no relation.
    ''' </summary>
    Private Sub lvContainers_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lvContainers.DoubleClick
        Dim index As Integer
        Dim oMatRel As New CD_MaterialRelation
        Dim oAction As New CD_Action

        ' Assumes a selected row, which the double click itself provides.
        index = lvContainers.SelectedItems(0).Index

        If lvContainers.Items.Item(index).SubItems.Count > 1 Then
            If (index <> 0) AndAlso lvContainers.SelectedItems(0).SubItems(1).Text <> "" Then

                GetMatRelFromItemIndex(index, oMatRel)
            Else
                oMatRel = Nothing
            End If
        Else
            Return
        End If

        If IsSomething(oMatRel) Then
            With CType(oMatRel, _CDDataObject)
                oAction.eAction = enumAction.A_EDIT
                ' Read-only path: the editor opens with H_NOTHING and the list is rebuilt, but the
                ' change flag and the OK button are left alone.
                If (cmdOk.Enabled = False) Or (cmdOk.Visible = False) Then
                    oAction.lHint = enumHint.H_NOTHING
                    .Modify(oAction)
                    UpdateContainerList()
                    lvContainers.Refresh()
                Else
                    ' Editable path: only when Modify reports a change is the dialog marked
                    ' changed, OK enabled, the list rebuilt and the views updated.
                    oAction.lHint = enumHint.H_UPDATE
                    If CBool(.Modify(oAction)) Then
                        m_bShelfPlanningChanged = True
                        cmdOk.Enabled = True
                        UpdateContainerList()

                        lblFilled.Text = CStr(CInt(m_oShelf.dFilled * 100)) & " %"

                        lvContainers.Refresh()
                        oCViewController.Update(True)
                    End If
                End If
            End With
        End If
        ' Gives focus back to the dialog after the editor closes.
        Me.Focus()
    End Sub

#Region "Popup Menu"

    ''' <summary>
    ''' Toggles the relation's fix-side flag through the view controller and rebuilds the list so
    ''' the change shows.
    ''' </summary>
    Private Sub MnuPopUpFixSide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPopUpFixSide.Click
        Dim oAction As New CD_Action
        If IsSomething(oPointedMatRel) Then
            oAction.oObject = oPointedMatRel
            oAction.eAction = enumAction.A_CONTAINER_SWITCH_FIXSIDEFLAG
            oCViewController.Modify(oAction)
            UpdateContainerList()
            m_bShelfPlanningChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles the relation's fix-position flag through the view controller and rebuilds the list.
    ''' </summary>
    Private Sub MnuPopUpFixPosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPopUpFixPosition.Click
        Dim oAction As New CD_Action
        If IsSomething(oPointedMatRel) Then
            oAction.oObject = oPointedMatRel
            oAction.eAction = enumAction.A_CONTAINER_SWITCH_FIXPOSFLAG
            oCViewController.Modify(oAction)
            UpdateContainerList()
            m_bShelfPlanningChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the graphic of the right-clicked relation's material through the balancing view.
    ''' </summary>
    Private Sub MnuPopUpShowGraphic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPopUpShowGraphic.Click
        If IsSomething(oPointedMatRel) Then
            oCV_Balancing.ShowGraphic(oPointedMatRel.oMaterial)
        End If
        Me.Focus()
    End Sub

    Private Sub MnuPopUpRemoveFromShelf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPopUpRemoveFromShelf.Click
        Dim oAction As New CD_Action
        If IsSomething(oPointedMatRel) Then
            oAction.oObject = oPointedMatRel
            ' Advanced material planning uses its own remove action; both variants go through the
            ' view controller before the list and the filled percentage are refreshed.
            If oFeature.IsAdvMatPlan Then
                oAction.eAction = enumAction.A_CONTAINER_REMOVE_FROM_SHELF_NEW
            Else
                oAction.eAction = enumAction.A_CONTAINER_REMOVE_FROM_SHELF
            End If
            oCViewController.Modify(oAction)
            UpdateContainerList()
            lblFilled.Text = CStr(CInt(m_oShelf.dFilled * 100)) & " %"
            m_bShelfPlanningChanged = True
        End If
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Same read-only and editable paths as the double-click handler, applied to the right-clicked
    ''' relation.
    ''' </summary>
    Private Sub MnuPopUpProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPopUpProperties.Click
        Dim oAction As New CD_Action
        Dim oMatRel As _CDDataObject
        If IsSomething(oPointedMatRel) Then
            oMatRel = oPointedMatRel
            oAction.eAction = enumAction.A_EDIT

            If (cmdOk.Enabled = False) Or (cmdOk.Visible = False) Then
                oAction.lHint = enumHint.H_NOTHING
                oMatRel.Modify(oAction)
                UpdateContainerList()
                lvContainers.Refresh()
            Else
                oAction.lHint = enumHint.H_UPDATE
                If CBool(oMatRel.Modify(oAction)) Then
                    m_bShelfPlanningChanged = True
                    cmdOk.Enabled = True
                    UpdateContainerList()

                    lblFilled.Text = CStr(CInt(m_oShelf.dFilled * 100)) & " %"

                    lvContainers.Refresh()
                    oCViewController.Update(True)
                End If
            End If
        End If
        Me.Focus()
    End Sub

    ' popup routines are taken from Li2 shelf planning window project.
    Private Sub MnuPopUp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvContainers.MouseUp, MnuPopUp.MouseUp
        ' Handles mouse-up from both the list view and the popup menu; only the right button opens
        ' the menu.
        If Not e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub

        If lvContainers.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim index As Integer
        Dim i As Integer
        index = lvContainers.SelectedItems(0).Index

        If lvContainers.Items.Item(index).SubItems.Count > 1 Then
            ' Only container rows with a container name qualify; header and summary rows hide the
            ' menu and return.
            If (lvContainers.Items.Item(index).SubItems(1).Text <> "") And (index <> 0) Then
                'Retrieve the material relation responding to the selection of the list view items

                GetMatRelFromItemIndex(index, oPointedMatRel)

                MnuPopupMoveTo.Visible = True
                MnuPopupMoveTo.DropDown.Items.Clear()
                ' One Move To entry per level, with the relation's current level (hidden column 5)
                ' disabled. For example, with 3 levels and a relation on level 2, the entries are
                ' Level 1, Level 2 (disabled) and Level 3. Entry position i stands for level i+1,
                ' which UpdateListView relies on.
                For i = 0 To (m_oShelf.lShelfLevelsCount - 1)
                    MnuPopupMoveTo.DropDown.Items.Add(TT("Level") & " " & CStr(i + 1))
                    If (i + 1) = CDbl(lvContainers.Items.Item(index).SubItems(5).Text) Then
                        MnuPopupMoveTo.DropDown.Items(i).Enabled = False
                    End If
                Next
            Else
                MnuPopUp.Visible = False
                Exit Sub
            End If
        Else
            MnuPopUp.Visible = False
            Exit Sub
        End If
        If IsSomething(oPointedMatRel) Then
            MnuPopUpFixPosition.Checked = oPointedMatRel.bFixPos()
            MnuPopUpFixSide.Checked = oPointedMatRel.bFixSide()
        End If

        ' With a fixed layout, fix position, fix side and remove are disabled, while Move To, Show
        ' graphic and Properties stay available.
        If oCDAta.bFixLayout Then
            MnuPopUpFixPosition.Enabled = False
            MnuPopUpFixSide.Enabled = False
            MnuPopUpRemoveFromShelf.Enabled = False
        Else
            MnuPopUpFixPosition.Enabled = True
            MnuPopUpFixSide.Enabled = True
            MnuPopUpRemoveFromShelf.Enabled = True
        End If
        ' The menu opens at the mouse position in list view coordinates.
        MnuPopUp.Show(lvContainers, New System.Drawing.Point(e.X, e.Y))
    End Sub

#End Region

    ''' <summary>
    ''' On every layout pass, hides the OID and Level columns and applies any stored widths, as
    ''' InitContainerListView does.
    ''' </summary>
    Private Sub lvContainers_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles lvContainers.Layout
        Dim Column As ColumnHeader
        Dim colwidth As Integer
        For Each Column In lvContainers.Columns
            If Column.Text = "OID" Or Column.Text = TT("Level") Then Column.Width = 0 : Continue For
            colwidth = -1
            colwidth = LoadColumnWidth(Me.Name, lvContainers.Name, Column.Text)
            If colwidth <> -1 Then lvContainers.Columns.Item(Column.Index).Width = colwidth

        Next Column

    End Sub

    ''' <summary>
    ''' Finds the relation behind a list row. It reads the level from hidden column 5 and looks the
    ''' OID from column 7 up in that level's collection. Row 0 exits without assigning, so the
    ''' caller's value stays as it was.
    ''' </summary>
    Private Sub GetMatRelFromItemIndex(ByVal index As Integer, ByRef matRel As CD_MaterialRelation)
        Dim iItem, iLevelIndex As Integer
        If (index <> 0) Then
            iLevelIndex = CInt(lvContainers.Items.Item(index).SubItems(5).Text)
        Else
            Exit Sub
        End If

        iItem = 0
        Dim firstLevelRowIndex As Integer = 1
        While (iItem < lvContainers.Items.Count) And (CInt(lvContainers.Items.Item(index).SubItems(5).Text) <> iLevelIndex)
            iItem += 1
        End While
        Try
            matRel = m_oShelf.collMatRelation(iLevelIndex).GetObjFromOID(lvContainers.Items.Item(index).SubItems(7).Text)
        Catch ex As Exception
            Dim iLevel As Integer
            For iLevel = firstLevelRowIndex To m_oShelf.lShelfLevelsCount
                Dim oMatRel As CD_MaterialRelation
                For Each oMatRel In m_oShelf.collMatRelation(iLevel)
                    If oMatRel.oMaterial.oContainer.sName = lvContainers.Items.Item(index).SubItems(1).Text AndAlso _
                       oMatRel.oMaterial.sName = lvContainers.Items.Item(index).SubItems(2).Text AndAlso _
                       oMatRel.oMaterial.oProcess.sName = lvContainers.Items.Item(index).SubItems(4).Text Then
                        matRel = oMatRel
                        Exit Sub
                    End If
                Next
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "length x width" text of a relation and pads each number with two spaces per
    ''' missing digit below four. For example, length 600 and width 1200 give "  600 x 1200". Values
    ''' of four or more characters, counting any sign or decimal point, get no padding.
    ''' </summary>
    Private Sub GetMeasurementStrFormMaterRel(ByVal matRel As CD_MaterialRelation, ByRef measureStr As String)
        measureStr = ""
        Dim i As Short = 0
        If Len(CStr(matRel.GetTotalLength)) < 4 Then
            i = CShort(4 - Len(CStr(matRel.GetTotalLength)))
        End If
        measureStr = VB.Space(i * 2) & CStr(matRel.GetTotalLength)
        measureStr = measureStr & " x "
        i = 0
        If Len(CStr(matRel.GetTotalWidth)) < 4 Then
            i = CShort(4 - Len(CStr(matRel.GetTotalWidth)))
        End If
        measureStr = measureStr & VB.Space(i * 2) & CStr(matRel.GetTotalWidth)
    End Sub

    ''' <summary>
    ''' Kept as the single call point for a list rebuild used by the handlers.
    ''' </summary>
    Private Sub UpdateContainerList()

        UpdateContainerListforLevel()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, going from the highest level down to level 1, so higher
    ''' levels are listed first. Each level adds a header row, one row per visible material, and an
    ''' italic summary row with the filled length. For example, two levels give: Level 2 header, its
    ''' containers, Level 2 summary, then Level 1 header, its containers, Level 1 summary.
    ''' </summary>
    Public Sub UpdateContainerListforLevel()
        Dim LevelLoopVar As Integer
        Dim iCurRow As System.Windows.Forms.ListViewItem
        Dim oMatRel As CD_MaterialRelation
        Dim measureStr As String
        Dim matMeasureStr As String
        Dim innMeasureWidth As String
        Dim innMeasHeight As String
        Dim intfilledWidth As String
        Dim i As Integer

        lvContainers.Items.Clear()
        ' Cleared before the levels are checked, so it reflects only the current state.
        m_shelfoverfilled = False

        Dim iLastlevel As Integer = m_oShelf.lShelfLevelsCount

        ' get Containers in smaller levels
        For LevelLoopVar = iLastlevel To 1 Step -1

            ' The filled length of the level becomes the first half of the summary row's "length x
            ' depth" text.
            intfilledWidth = m_oShelf.dFilledLenghtforlevels(LevelLoopVar)

            innMeasureWidth = CStr(m_oShelf.pInnerGeometry.Width)

            measureStr = intfilledWidth & " x " & innMeasureWidth  ' Length x Depth
            innMeasHeight = CStr(m_oShelf.pInnerGeometry.Heigth)

            ' The height shown for a level is inner height / level count × level number, rounded.
            ' For example, inner height 1500 with 3 levels gives 1000 for level 2 and 1500 for
            ' level 3.
            innMeasHeight = CStr(Math.Round(CDbl(innMeasHeight) / m_oShelf.lShelfLevelsCount * LevelLoopVar))
            iCurRow = lvContainers.Items.Add(TT("Level") & " " & CStr(LevelLoopVar) & " (" & CStr(m_oShelf.pInnerGeometry.Length) & " x " & _
                                                               CStr(m_oShelf.pInnerGeometry.Width) & " x " & _
                                                               innMeasHeight & ")")

            ' A negative filled length or inner width marks the level as overfilled. The ORANGE
            ' header colour is what cmdOk_Click looks for, and the flag is what Escape and
            ' FormClosing check.
            If CDbl(intfilledWidth) < 0 Or CDbl(innMeasureWidth) < 0 Then
                iCurRow.BackColor = ColorTranslator.FromOle(ORANGE)
                m_shelfoverfilled = True
            Else
                iCurRow.BackColor = ColorTranslator.FromOle(BALLIST_WP_HEADER)
            End If

            ' Only relations with a material that is visible in the container area are listed.
            For Each oMatRel In m_oShelf.collMatRelation(LevelLoopVar)
                If IsSomething(oMatRel.oMaterial) And oMatRel.bIsVisibleInContainerArea Then

                    'kurze statt lange aufrufe
                    If IsSomething(oMatRel.oMaterial.oContainer) Then
                        ' Container rows get an empty column 0, which is how DragDrop tells them
                        ' apart from level headers. A material without a container gets an empty
                        ' column 1, and the click and popup handlers treat such a row as not
                        ' selectable.
                        iCurRow = lvContainers.Items.Add("")
                        iCurRow.SubItems.Add(oMatRel.oMaterial.oContainer.sName)
                    Else
                        iCurRow = lvContainers.Items.Add(New ListViewItem)
                        iCurRow.SubItems.Add("")
                    End If


                    ' A new row holds exactly two sub items at this point, so the Insert branches
                    ' fill columns 2 to 7 in order.
                    If iCurRow.SubItems.Count > 2 Then
                        iCurRow.SubItems(2).Text = oMatRel.oMaterial.sName
                    Else
                        iCurRow.SubItems.Insert(2, New ListViewItem.ListViewSubItem(iCurRow, oMatRel.oMaterial.sName))
                    End If

                    If iCurRow.SubItems.Count > 3 Then
                        iCurRow.SubItems(3).Text = oMatRel.oMaterial.sNumber
                    Else
                        iCurRow.SubItems.Insert(3, New ListViewItem.ListViewSubItem(iCurRow, oMatRel.oMaterial.sNumber))
                    End If

                    If iCurRow.SubItems.Count > 4 Then
                        ' The process shown comes from the relation's container bunch, not from
                        ' the material.
                        iCurRow.SubItems(4).Text = oMatRel.oContainerBunch.oProcess.sName
                    Else
                        iCurRow.SubItems.Insert(4, New ListViewItem.ListViewSubItem(iCurRow, oMatRel.oContainerBunch.oProcess.sName))
                    End If

                    If iCurRow.SubItems.Count > 5 Then
                        iCurRow.SubItems(5).Text = CStr(oMatRel.lShelfLevel)
                    Else
                        iCurRow.SubItems.Insert(5, New ListViewItem.ListViewSubItem(iCurRow, CStr(oMatRel.lShelfLevel)))
                    End If

                    matMeasureStr = ""
                    GetMeasurementStrFormMaterRel(oMatRel, matMeasureStr)
                    If iCurRow.SubItems.Count > 6 Then
                        iCurRow.SubItems(6).Text = matMeasureStr
                    Else
                        iCurRow.SubItems.Insert(6, New ListViewItem.ListViewSubItem(iCurRow, matMeasureStr))
                    End If

                    If iCurRow.SubItems.Count > 7 Then
                        iCurRow.SubItems(7).Text = oMatRel.sOID
                    Else
                        iCurRow.SubItems.Insert(7, New ListViewItem.ListViewSubItem(iCurRow, oMatRel.sOID))
                    End If

                End If
            Next 'oMatRel

            ' Summary row: seven empty sub items, then measureStr is inserted at index 6, which
            ' pushes an empty OID to index 7. Columns 0, 5 and 7 stay empty and column 6 does not;
            ' DragDrop relies on this to recognise a drop at the end of a level.
            iCurRow = lvContainers.Items.Add("")
            For i = 1 To 6
                iCurRow.SubItems.Add("")
            Next
            iCurRow.SubItems.Insert(6, New ListViewItem.ListViewSubItem(iCurRow, measureStr))
            iCurRow.Font = New Font(iCurRow.Font, iCurRow.Font.Style Or FontStyle.Italic)
        Next 'LevelLoopVar

        ' The shelf's father relation is submitted for update so the other views redraw after each
        ' rebuild.
        oCViewController.Submit(m_oShelf.oFatherMatRel, enumHint.H_UPDATE)
        oCViewController.Update(True)

        ' Loadcolum width from register for sorted listbox.
        Dim Column As ColumnHeader
        Dim colwidth As Integer
        ' Column widths are applied again after the rebuild, with OID and Level hidden.
        For Each Column In lvContainers.Columns
            If Column.Text = "OID" Or Column.Text = TT("Level") Then Column.Width = 0 : Continue For
            colwidth = -1
            colwidth = LoadColumnWidth(Me.Name, lvContainers.Name, Column.Text)
            If colwidth <> -1 Then lvContainers.Columns.Item(Column.Index).Width = colwidth

        Next Column
        lblFilled.Text = CStr(CInt(m_oShelf.dFilled * 100)) & " %"
    End Sub

    ''' <summary>
    ''' Moves the right-clicked relation to the level chosen in the Move To submenu. Like the
    ''' drag-drop handler, it first sends an A_INFO action for the shelf to the view controller.
    ''' </summary>
    Private Sub MnuPopupMoveTo_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MnuPopupMoveTo.DropDownItemClicked

        Dim oAction As New CD_Action
        oAction.SetData(m_oShelf, enumAction.A_INFO, Nothing, Nothing, -1)
        oCViewController.Modify(oAction)

        If IsSomething(e) Then
            UpdateListView(e)
        End If
        Me.Focus()
    End Sub


    Private Sub UpdateListView(ByRef e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' The entry's position plus one is the target level, matching how MnuPopUp_MouseUp built
        ' the submenu; for example, the third entry means level 3.
        Dim level As Integer = MnuPopupMoveTo.DropDownItems.IndexOf(e.ClickedItem) + 1
        Dim previousLevel As Integer
        If IsSomething(oPointedMatRel) Then
            previousLevel = oPointedMatRel.lShelfLevel
        End If
        ' The relation is removed from its old level's collection by OID only when it has a level
        ' and that collection is not empty. It is then appended at the end of the chosen level and
        ' the list is rebuilt.
        If (previousLevel > 0) AndAlso (m_oShelf.collMatRelation(previousLevel).Count > 0) Then
            m_oShelf.collMatRelation(previousLevel).Remove(oPointedMatRel.sOID)
        End If
        oPointedMatRel.lShelfLevel = level
        m_oShelf.collMatRelation(level).AddReferenceAtEnd(oPointedMatRel, 1)
        lvContainers.Update()
        UpdateContainerListforLevel()

    End Sub

    ''' <summary>
    ''' Applies the same column hiding and stored widths on every resize of the list view.
    ''' </summary>
    Private Sub lvContainers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvContainers.Resize
        Dim col As ColumnHeader
        Dim colwidth As Integer
        For Each col In lvContainers.Columns
            If col.Text = "OID" Or col.Text = TT("Level") Then col.Width = 0 : Continue For
            colwidth = -1
            colwidth = LoadColumnWidth(Me.Name, lvContainers.Name, col.Text)
            If colwidth <> -1 Then lvContainers.Columns.Item(col.Index).Width = colwidth
        Next col

    End Sub

    ''' <summary>
    ''' Moves the dragged container row to the drop target. The dragged row is the first selected
    ''' item, and the target is the row under the drop point converted to list coordinates. Only
    ''' container rows and summary rows (empty column 0 and non-empty column 6) accept a drop; level
    ''' headers and empty space reject it.
    ''' </summary>
    Private Sub lvContainers_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvContainers.DragDrop

        Dim selecteditem As ListViewItem
        selecteditem = lvContainers.SelectedItems(0)
        Dim targetitem As ListViewItem
        Dim targetpoint As System.Drawing.Point
        targetpoint = lvContainers.PointToClient(New System.Drawing.Point(e.X, e.Y))
        targetitem = lvContainers.GetItemAt(targetpoint.X, targetpoint.Y)

        Dim oAction As New CD_Action
        oAction.SetData(m_oShelf, enumAction.A_INFO, Nothing, Nothing, -1)
        oCViewController.Modify(oAction)

        ' The dragged relation is looked up in the data by the OID in hidden column 7.
        Dim oMatrel As CD_MaterialRelation = oCDAta.GetMatRelFromOID(selecteditem.SubItems(7).Text)

        If targetitem Is Nothing Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        If targetitem.SubItems(0).Text = "" Then
            If Not String.IsNullOrEmpty(targetitem.SubItems(6).Text) Then
                ' A target whose level differs from the dragged row's level moves the relation to
                ' another level. Summary rows have an empty column 5, so they always take this
                ' branch, even within the same level.
                If IsSomething(targetitem.SubItems(5).Text) And targetitem.SubItems(5).Text <> selecteditem.SubItems(5).Text Then
                    m_oShelf.collMatRelation(oMatrel.lShelfLevel).Remove(oMatrel.sOID)
                    If targetitem.SubItems(5).Text <> "" Then
                        oMatrel.lShelfLevel = CInt(targetitem.SubItems(5).Text)
                    ElseIf targetitem.SubItems(7).Text = "" Then
                        Dim locationItemIndex As Integer = targetitem.Index - 1
                        targetitem = lvContainers.Items(locationItemIndex)
                        Dim level As Integer
                        If targetitem.SubItems.Count > 1 Then
                            level = CInt(targetitem.SubItems(5).Text)
                            locationItemIndex = targetitem.Index + 1
                            targetitem = lvContainers.Items(locationItemIndex)
                        Else
                            level = CInt(targetitem.SubItems(0).Text.Split(" ").GetValue(1))
                        End If
                        oMatrel.lShelfLevel = level
                    End If
                    If (m_oShelf.collMatRelation(oMatrel.lShelfLevel).Count > 0) Then
                        ' Dropping on a container row places the relation at the position of the
                        ' first entry in the level whose container name equals the target's column
                        ' 1. If the target's OID is not in that collection, AddReference is used
                        ' instead. Dropping on a summary row appends at the end, and an empty
                        ' level uses AddReference.
                        If targetitem.SubItems(7).Text <> "" Then
                            Dim iter As Integer = 1
                            While iter <= m_oShelf.collMatRelation(oMatrel.lShelfLevel).Count
                                If targetitem.SubItems(1).Text = m_oShelf.collMatRelation(oMatrel.lShelfLevel)(iter).oMaterial.oContainer.sName Then
                                    m_oShelf.collMatRelation(oMatrel.lShelfLevel).AddReferenceAtBegining(oMatrel, iter)
                                    Exit While
                                End If
                                iter += 1
                            End While
                            If Not m_oShelf.collMatRelation(oMatrel.lShelfLevel).IsItem(targetitem.SubItems(7).Text) Then
                                m_oShelf.collMatRelation(oMatrel.lShelfLevel).AddReference(oMatrel, False, False)
                            End If
                        Else
                            m_oShelf.collMatRelation(oMatrel.lShelfLevel).AddReferenceAtEnd(oMatrel, 1)
                        End If
                    Else
                        m_oShelf.collMatRelation(oMatrel.lShelfLevel).AddReference(oMatrel, False, False)
                    End If
                    lvContainers.Update()
                    UpdateContainerListforLevel()
                ElseIf targetitem.SubItems(5).Text = selecteditem.SubItems(5).Text Then
                    Dim targetmatrel As CD_MaterialRelation = oCDAta.GetMatRelFromOID(targetitem.SubItems(7).Text)
                    Dim matrel As CD_MaterialRelation
                    Dim targenindex As Integer
                    For index As Integer = 1 To m_oShelf.collMatRelation(oMatrel.lShelfLevel).Count
                        matrel = m_oShelf.collMatRelation(oMatrel.lShelfLevel)(index)
                        If matrel.sOID = targetmatrel.sOID Then
                            targenindex = index
                        End If
                    Next
                    For ind As Integer = 1 To m_oShelf.collMatRelation(oMatrel.lShelfLevel).Count
                        matrel = m_oShelf.collMatRelation(oMatrel.lShelfLevel)(ind)
                        If matrel.sOID = oMatrel.sOID Then
                            m_oShelf.collMatRelation(oMatrel.lShelfLevel).Remove(oMatrel.sOID)
                            m_oShelf.collMatRelation(oMatrel.lShelfLevel).AddReferenceAtBegining(oMatrel, targenindex)
                            Exit For
                        End If
                    Next
                    lvContainers.Update()
                    UpdateContainerListforLevel()
                End If
            End If

        Else

            e.Effect = DragDropEffects.None

        End If


        Me.Focus()
    End Sub

    ''' <summary>
    ''' Applies stored widths to every column of any form's list view, without hiding the OID and
    ''' Level columns.
    ''' </summary>
    Private Sub lLoadListViewColumnWidth(ByVal oForm As System.Windows.Forms.Form, ByVal lvListView As System.Windows.Forms.ListView)

        Dim colHeader As System.Windows.Forms.ColumnHeader
        Dim iWidth As Integer = -1

        For Each colHeader In lvListView.Columns
            iWidth = LoadColumnWidth(oForm.Name, lvListView.Name, colHeader.Text)
            If iWidth <> -1 Then lvListView.Columns.Item(colHeader.Index).Width = iWidth
        Next colHeader

    End Sub

    Private Sub dlgShelfPlanning_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The Static variable keeps its value between calls, and nothing here assigns it, so it
        ' holds FormWindowState.Normal. The layout is therefore redone for normal and maximized
        ' windows and skipped when the window is minimized.
        Static WindowState_Renamed As FormWindowState

        If IsInitializing Then Exit Sub
        With Me
            If .WindowState = WindowState_Renamed Then dlgshelfplanning_Resized(.WindowState)
            If Not WindowState = FormWindowState.Minimized Then
                'store Window Placement
            End If
            If WindowState = FormWindowState.Maximized Then dlgshelfplanning_Resized(.WindowState)
        End With

    End Sub

    ''' <summary>
    ''' Below 550 x 268 nothing is moved, so the controls keep their last layout. For example, a
    ''' form of 800 x 600 gets a list 766 wide and 300 high at top 240, and the OK button at left
    ''' 685, top 545.
    ''' </summary>
    Private Sub dlgshelfplanning_Resized(ByVal eWindowState As FormWindowState)

        If IsInitializing Then Exit Sub

        If Me.Width < 550 Then Exit Sub
        If Me.Height < 268 Then Exit Sub

        Me.txtName.Width = Me.Width - 10
        Me.txtNumber.Width = Me.Width - 10
        Me.lblLevels.Width = Me.Width - 10
        Me.lblInnerGeom.Width = Me.Width - 10
        Me.lblFilled.Width = Me.Width - 10
        Me.lblFloorHeight.Width = Me.Width - 10
        Me.LblOuterGeom.Width = Me.Width - 10
        Me.lblParentobject.Width = Me.Width - 10
        Me.labelContent.Top = 220
        Me.lvContainers.Top = 240
        Me.lvContainers.Width = Me.Width - 34
        Me.lvContainers.Height = Me.Height - 300
        lvContainers.Update()

        Me.cmdOk.Left = Me.Width - 115
        Me.cmdOk.Top = Me.Height - 55

    End Sub

    ''' <summary>
    ''' Writes every column's current width as REG_SZ under RegKey\balancingwindows\&lt;form
    ''' name&gt;\&lt;list name&gt;, keyed by column title, on each mouse move over the form.
    ''' </summary>
    Private Sub dlgShelfPlanning_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim windowKey As String = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\" & lvContainers.Name
        'list view columns
        Dim listViewCol As ColumnHeader
        For Each listViewCol In lvContainers.Columns
            gSetKeyValue(windowKey, listViewCol.Text, listViewCol.Width, REG_SZ, HKEY_CURRENT_USER)
        Next listViewCol

    End Sub

    ''' <summary>
    ''' The same width write as the form's MouseMove, run on each mouse move over the list view.
    ''' </summary>
    Private Sub lvContainers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvContainers.MouseMove
        Dim windowKey As String = oCApp.RegKey & "\" & "balancingwindows\" & Me.Name & "\" & lvContainers.Name
        'list view columns
        Dim listViewCol As ColumnHeader
        For Each listViewCol In lvContainers.Columns
            gSetKeyValue(windowKey, listViewCol.Text, listViewCol.Width, REG_SZ, HKEY_CURRENT_USER)
        Next listViewCol
    End Sub

    Private Sub dlgShelfPlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim bResult As Boolean

        ' Ctrl+Z runs the main window's undo only when the action stack holds undo data for this
        ' shelf. The shelf is then read again from oCDAta.collShelves by its OID, so the rebuilt
        ' list uses the object the collection now holds.
        If e.KeyCode = System.Windows.Forms.Keys.Z Then
            If e.Control Then
                If IsSomething(m_oShelf) Then
                    bResult = oActionStack.ChechInUndoData(m_oShelf)
                    If bResult Then
                        oCApp.frmmain.mnuB_Undo_Click(sender, e)
                        m_oShelf = oCDAta.collShelves.Item(m_oShelf.sOID)
                        UpdateContainerListforLevel()
                    End If
                End If
            End If
        End If

        ' Ctrl+Y does the same with redo data and the main window's redo handler.
        If e.KeyCode = System.Windows.Forms.Keys.Y Then
            If e.Control Then
                If IsSomething(m_oShelf) Then
                    bResult = oActionStack.ChechInRedoData(m_oShelf)
                    If bResult Then
                        oCApp.frmmain.mnuB_Redo_Click(sender, e)
                        m_oShelf = oCDAta.collShelves.Item(m_oShelf.sOID)
                        UpdateContainerListforLevel()
                    End If
                End If
            End If
        End If
    End Sub
End Class
