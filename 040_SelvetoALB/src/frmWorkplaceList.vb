' Shows the contents of a workplace in a list view, with a combo box that picks which workplace is
' shown. Clicks, double-clicks and context-menu commands treat each row's first-column text as an
' object ID. That ID is resolved through oCV_WPList, oCViewController or oCDAta, and the result
' goes to selection, editing, moving or oCBalancing. Load adds product-variant columns tagged "PV"
' and then user-defined attribute columns. Closing saves the window position and columns, clears
' the workplace object and unchecks the main-menu item. Mouse movement writes every column's
' display index and width to the registry.
Option Strict Off
Option Explicit On
Partial Friend Class frmWorkplaceList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while UnbalanceSelectedProcess runs from the context menu, so code reading
    ''' bUnbalanceInitiatedFromWPList during that call can tell the request came from this list.
    ''' </summary>
    Private m_bUnbalanceInitiatedFromWPList As Boolean = False

    Private Sub cmbWPList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWPList.SelectedIndexChanged
        ' Events raised while the designer sets up controls are ignored.
        If Me.IsInitializing Then
            Return
        End If
        ' SelectedIndex is -1 when nothing is chosen; otherwise the zero-based index is shifted by
        ' one, so the first entry (index 0) asks for workplace 1.
        If cmbWPList.SelectedIndex <> -1 Then
            oCV_WPList.SetWorkplace(Nothing, cmbWPList.SelectedIndex + 1, enumView.V_WALKWAY)
        End If
    End Sub


    Private Sub frmWorkplaceList_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Call SaveMDIWindowPosition(Me, True, False)

        ' Column layout is saved here, while the list view still exists.
        Call modS_HelperFunctions.SaveColumnsForListview(Me, lvWPList)

    End Sub
    Private Sub frmWorkplaceList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The workplace object is cleared only if one is loaded.
        If Not oCV_WPList.oWorkplace Is Nothing Then
            oCV_WPList.ClearWorkplaceObject()
        End If

        oCV_WPList.Visible = False 'always need to be set, necessary for synchronize formvisibilities
        ' Unchecked here and set again in Load and Shown, so the main-menu check follows whether
        ' this window is open.
        oCApp.frmmain.mnuAnsWPList.Checked = False

    End Sub
    Private Sub frmWorkplaceList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
    End Sub
    Private Sub lvWPList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWPList.MouseDown


        Me.Activate()

        Dim oItem As System.Windows.Forms.ListViewItem
        ' GetItemAt returns Nothing when the click misses every row, and the handler then stops.
        oItem = lvWPList.GetItemAt(e.X, e.Y)

        If Not IsSomething(oItem) Then
            Exit Sub
        End If

        ' A row with empty first-column text has no ID to build a lookup key from.
        If Len(oItem.Text) = 0 Then
            Exit Sub
        End If

        ' The key combines the row's ID with the workplace view and no hint; rows with no matching
        ' screen object are ignored.
        Dim oWPScreenObject As CV_ScreenObject = oCV_WPList.ScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oItem.Text, enumView.V_WORKPLACE, enumHint.H_NOTHING))

        If Not IsSomething(oWPScreenObject) Then
            Exit Sub
        End If


        ' The row index is passed so the screen object knows which row was hit before it becomes
        ' the selection.
        oWPScreenObject.SetData(Nothing, oItem.Index)
        oCViewController.SetSelectedObject(oWPScreenObject, enumView.V_WORKPLACE)

    End Sub
    Private Sub frmWorkplaceList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Icon = oCApp.frmmain.Icon

        TW(Me, ToolTip1)

        oCApp.frmmain.mnuAnsWPList.Checked = True

        ' Dropping onto the list can run either the process-move command or the
        ' insert-standard-processes command, and ItemDrag starts drags from the list with the
        ' shared default handler.
        Dim oCWPTarget As IDragDropProvider

        'this can be done better, this is just for this prototype
			oCWPTarget = New ListViewDragDrop(Me.lvWPList, New ICommand() {ActionCommand.CreateCommand(enumAction.A_PROCESSESMOVE), ActionCommand.CreateCommand(enumAction.A_INSERT_STANDARD_PROCESSES)})

			DragDropExtender1.SetDragDropProvider(lvWPList, oCWPTarget)
			AddHandler lvWPList.ItemDrag, AddressOf ListViewDragDrop.DefaultItemDragHandler

			'Init the Product variants
			lInitProductVariantAttrColums()

			'Init the user-defined attributes colums
			lInitUserDefinedAttrColums()

	End Sub

    ''' <summary>
    ''' Columns 2 and 3 share whatever client width is left after the fixed columns. Nothing happens
    ''' while the form is below its minimum size.
    ''' </summary>
    Public Sub LayoutWPList()
        Dim [redim] As Double
        Dim lListviewColumnWidth As Double

        If Me.Width < Me.MinimumSize.Width Then Exit Sub 'Nothing
        If Me.Height < Me.MinimumSize.Height Then Exit Sub 'Nothing

        If Me.lvWPList.Columns.Count > 0 Then
            ' Column 0 carries the ID text and is hidden with zero width.
            Me.lvWPList.Columns.Item(0).Width = 0
            Me.lvWPList.Columns.Item(1).Width = 50
            For I As Integer = 4 To (Me.lvWPList.Columns.Count) - 1
                Me.lvWPList.Columns.Item(I).Width = 95
            Next

            ' Expects at least ten columns; only column 1 and columns 4 to 9 are subtracted.
            lListviewColumnWidth = lvWPList.Columns(1).Width + lvWPList.Columns(4).Width + lvWPList.Columns(5).Width + lvWPList.Columns(6).Width + lvWPList.Columns(7).Width + lvWPList.Columns(8).Width + lvWPList.Columns(9).Width
            ' Example: client width 1000, column 1 at 50 and six columns at 95 leave 1000 - 620 =
            ' 380.
            [redim] = lvWPList.ClientSize.Width - lListviewColumnWidth

            ' With 380 left, column 2 gets 152 and column 3 gets 228; the Double result is
            ' converted to the Integer width.
            Me.lvWPList.Columns.Item(2).Width = [redim] * 0.4
            Me.lvWPList.Columns.Item(3).Width = [redim] * 0.6

        End If
    End Sub
    Private Sub mnuPopUpMarkProcess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopUpMarkProcess.Click

        Me.Activate()

        Dim oItem As System.Windows.Forms.ListViewItem
        ' Takes the first selected row; the Opening handler enables this item only when rows are
        ' selected.
        oItem = lvWPList.SelectedItems(0)

        If Not IsSomething(oItem) Then
            Exit Sub
        End If

        If Len(oItem.Text) = 0 Then
            Exit Sub
        End If

        Dim oWPScreenObject As CV_ScreenObject = oCV_WPList.ScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oItem.Text, enumView.V_WORKPLACE, enumHint.H_NOTHING))

        If Not IsSomething(oWPScreenObject) Then
            Exit Sub
        End If


        oWPScreenObject.SetData(Nothing, oItem.Index)
        oCViewController.SetSelectedObject(oWPScreenObject, enumView.V_WORKPLACE)

    End Sub

    Private Sub MnuPopUpMoveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpMoveTo.Click
        oCV_WPList.ShowMoveToDlg()
    End Sub

    Private Sub frmWorkplaceList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Me.Activate()
    End Sub

    Private Sub lvWPList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvWPList.DoubleClick


        Dim oAction As New CD_Action
        ' The edit action is built only when the view controller knows an object for the row's ID.
        Dim oItem As ListViewItem = lvWPList.SelectedItems(0)

        If IsSomething(oItem) Then
            If Len(oItem.Text) Then

                If IsSomething(oCViewController.GetObjectFromOID(oItem.Text)) Then
                    oAction.eAction = enumAction.A_EDIT
                    oAction.oObject = oCViewController.GetObjectFromOID(oItem.Text)
                    oCViewController.Modify(oAction)
                End If
            End If
        End If

    End Sub

    Private Sub mnuPopUpWPList_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPopUpWPList.Opening
        ' Menu captions are translated each time the menu opens.
        TranslateContextMenu(mnuPopUpWPList)

        ' Starts enabled if anything is selected. The loop turns it off at the first row whose ID
        ' is unknown to oCDAta or is not a process. For example, one process row plus one
        ' workplace row disables the items.
        Dim bIsActive As Boolean = (lvWPList.SelectedItems.Count <> 0)

        For Each oItem As ListViewItem In lvWPList.SelectedItems
            ' get corresponding CDDataobject
            Dim sOID As String = oItem.Text
            Dim oPrc As _CDDataObject = oCDAta.GetObjFromOID(sOID)

            If Not IsSomething(oPrc) OrElse oPrc.eClass <> enumClassType.CT_PROCESS Then
                bIsActive = False
                Exit For
            End If
        Next

        mnuPopUpMoveTo.Enabled = bIsActive

        ' Mark and unbalance use the same condition as Move To.
        If (lvWPList.SelectedItems.Count <> 0) And bIsActive Then
            mnuPopUpMarkProcess.Enabled = True
            mnuPopupWPUnbalanceProcess.Enabled = True
        Else
            mnuPopUpMarkProcess.Enabled = False
            mnuPopupWPUnbalanceProcess.Enabled = False
        End If

    End Sub
    Private Sub lvWPList_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown, lvWPList.VisibleChanged, lvWPList.SizeChanged
    End Sub

    Private Sub frmWorkplaceList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown checks the menu item again each time the form appears, after FormClosed has
        ' unchecked it.
        oCApp.frmmain.mnuAnsWPList.Checked = True
    End Sub

    Private Sub mnuPopupWPUnbalanceProcess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopupWPUnbalanceProcess.Click
        Dim oCDProcess As New CD_Process
        Dim oCDProcessColl As New CD_ProcessColl
        Dim oIUnbalancedEntity As Object
        ' Every selected row is looked up by ID; only rows that resolve to a CD_Process are
        ' collected, through the view controller's object for that ID.
        For Each oItem As System.Windows.Forms.ListViewItem In lvWPList.SelectedItems
            oIUnbalancedEntity = oItem
            If IsSomething(oIUnbalancedEntity) Then
                If Len(oItem.Text) Then
                    oIUnbalancedEntity = oCDAta.GetObjFromOID(oItem.Text)
                    If IsSomething(oIUnbalancedEntity) Then
                        If TypeOf oIUnbalancedEntity Is CD_Process Then
                            oCDProcess = oIUnbalancedEntity
                            oCDProcessColl.AddReference(oCViewController.GetObjectFromOID(oCDProcess.sOID), -1, False)
                        End If
                    End If
                End If
            End If
        Next

        ' No balancing call is made when no selected row is a process.
        If oCDProcessColl.Count > 0 Then
            ' The flag is raised only for the duration of this call and then lowered again.
            bUnbalanceInitiatedFromWPList = True
            oCBalancing.UnbalanceSelectedProcess(oCDProcessColl)
            bUnbalanceInitiatedFromWPList = False
        End If

    End Sub
    Friend Property bUnbalanceInitiatedFromWPList() As Boolean
        Get
            Return m_bUnbalanceInitiatedFromWPList
        End Get
        Set(ByVal value As Boolean)
            m_bUnbalanceInitiatedFromWPList = value
        End Set
    End Property
	'This method is used to retrieve user-defined attribute for CD_process
	Private Sub lInitUserDefinedAttrColums()

		Dim lListViewColum As System.Windows.Forms.ColumnHeader

		Dim oConfig As C_Configuration = modMain.oConfig
		Dim oPTs As C_AttributeConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)
		Dim oColumnCol As List(Of System.Windows.Forms.ColumnHeader) = New List(Of System.Windows.Forms.ColumnHeader)

		' Only attributes that are both user-defined and shown in dialogs get a column; the header
		' shows the UI name and the Tag keeps the attribute configuration.
		For Each oPT As C_AttributeConfig In oPTs
			If oPT.bUserDefined And oPT.bShowInDialog Then
				lListViewColum = New System.Windows.Forms.ColumnHeader
				lListViewColum.Text = oPT.sUIName
				lListViewColum.Tag = oPT
				oColumnCol.Add(lListViewColum)
			End If
		Next

		' All new columns are appended in one AddRange, after any product-variant columns added
		' earlier in Load.
		lvWPList.Columns.AddRange(oColumnCol.ToArray)

	End Sub

	''' <summary>
	''' Public so the product-variant columns can be rebuilt: old "PV" columns are removed, and one
	''' column per variant is appended at the end of the list.
	''' </summary>
	Public Sub lInitProductVariantAttrColums()
		Dim lListViewColum As System.Windows.Forms.ColumnHeader
		Dim oConfig As C_Configuration = modMain.oConfig
		Dim oPTs As C_AttributeConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)
		Dim oColumnCol As List(Of System.Windows.Forms.ColumnHeader) = New List(Of System.Windows.Forms.ColumnHeader)

		'remove the old product variant from the listview 
		lListViewColum = New System.Windows.Forms.ColumnHeader

		' The columns are copied into an ArrayList first, because removing from the collection
		' being enumerated would break the loop.
		For Each lListViewColum In New ArrayList(lvWPList.Columns)
			If IsSomething(lListViewColum.Tag) Then
				' Only columns whose Tag text is "PV" are removed, so designer and attribute
				' columns stay.
				If (lListViewColum.Tag.ToString = "PV") Then
					lvWPList.Columns.Remove(lListViewColum)
				End If
			End If
		Next lListViewColum

		For Each oPV As CD_ProductVariant In oCDAta.colProductVariant

			lListViewColum = New System.Windows.Forms.ColumnHeader()

			If oPV.bActive Then
				' The active variant is marked in its header text.
				lListViewColum.Text = oPV.sName & " (Active)"
			Else
				lListViewColum.Text = oPV.sName
			End If

			lListViewColum.Tag = "PV"

			oColumnCol.Add(lListViewColum)

		Next

		lvWPList.Columns.AddRange(oColumnCol.ToArray)

	End Sub


	Private Sub lvWPList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWPList.MouseMove
		' Runs on every mouse move over the list. Display indexes go under a "columnindex" subkey
		' and widths under a subkey named after the list view. Values are keyed by header text, so
		' columns with equal text share one registry value.
		Dim listViewColumnsIndexSubKey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\columnindex"
		Dim listViewColumnsSubKey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & lvWPList.Name

		'Save Column Indexes and Widths 
		For Each oCol As System.Windows.Forms.ColumnHeader In lvWPList.Columns
			gSetKeyValue(listViewColumnsIndexSubKey, oCol.Text, oCol.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
		Next

		For Each oCol As System.Windows.Forms.ColumnHeader In lvWPList.Columns
			gSetKeyValue(listViewColumnsSubKey, oCol.Text, oCol.Width, REG_SZ, HKEY_CURRENT_USER)
		Next
	End Sub

	''' <summary>
	''' Same registry save as the list view's handler, triggered by mouse movement over the form
	''' surface itself.
	''' </summary>
	Private Sub frmWorkplaceList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
		Dim listViewColumnsIndexSubKey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\columnindex"
		Dim listViewColumnsSubKey As String = oCApp.RegKey & "\balancingwindows\" & Me.Name & "\" & lvWPList.Name

		'Save Column Indexes and Widths 
		For Each oCol As System.Windows.Forms.ColumnHeader In lvWPList.Columns
			gSetKeyValue(listViewColumnsIndexSubKey, oCol.Text, oCol.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
		Next

		For Each oCol As System.Windows.Forms.ColumnHeader In lvWPList.Columns
			gSetKeyValue(listViewColumnsSubKey, oCol.Text, oCol.Width, REG_SZ, HKEY_CURRENT_USER)
		Next
	End Sub


End Class
