' Shows a dialog in which the user picks, opens or deletes a line, or names a copy of the current
' one, depending on the mode that InitDialog stores in m_eDlgType. That mode drives the captions,
' the focus, when the OK button is enabled and what cmdClose_Click does. The form's Load fills a
' two-column list view with each line's name and OID from the data manager. Results go back
' through Me.Tag: an OID for select and open, or a new name for save-as. The form is then hidden
' rather than closed, so the caller can still read Tag. Delete works in place, removing rows as it
' goes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Friend Class dlgProjectOpen
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set only by InitDialog. Until then it holds the enum's default, which none of the Select
	''' Case branches need to match.
	''' </summary>
	Private m_eDlgType As enumDlgProjectOpenAction
	
	''' <summary>
	''' Resets the shared controls to the compact layout with OK disabled, then applies the mode.
	''' sOldName is used only by save-as. The hourglass stays on for the whole mode setup.
	''' </summary>
	Public Sub InitDialog(ByVal eType As enumDlgProjectOpenAction, Optional ByRef sOldName As String = "")
		m_eDlgType = eType
		txtName.Visible = False
		lblName.Visible = False
		Me.Height = VB6.TwipsToPixelsY(4410)
		
		cmdClose.Enabled = False
		fraBandbelegung.Text = TT("New Line")
		
		modMain.oCApp.SetHourglass(True)
		Select Case m_eDlgType
			Case enumDlgProjectOpenAction.DLG_PO_SELECT
				InitSelection()
			Case enumDlgProjectOpenAction.DLG_PO_OPEN
				InitOpen()
			Case enumDlgProjectOpenAction.DLG_PO_DELETE
				InitDelete()
			Case enumDlgProjectOpenAction.DLG_PO_SAVEAS
				InitSaveAs(sOldName)
		End Select
		modMain.oCApp.SetHourglass(False)
	End Sub
	
	Private Sub InitSelection()
		Me.Text = TT("Select line")
		cmdClose.Text = TT("OK")
		cmdCancel.Text = TT("&Cancel")
		' Preselection finds rows only if lLoadLines has already filled the list; otherwise
		' nothing is selected and OK stays disabled.
		Call Me.PreselectValidBoundingBox()
	End Sub
	
	Private Sub InitOpen()
		Me.Text = TT("Open line")
		cmdClose.Text = TT("OK")
		cmdCancel.Text = TT("&Cancel")
		Call Me.PreselectValidBoundingBox()
	End Sub
	
	Private Sub InitDelete()
		Me.Text = TT("Delete line")
		cmdClose.Text = TT("Delete")
		cmdCancel.Text = TT("Cl&ose")
	End Sub
	
	Private Sub InitSaveAs(ByVal oldName As String)
		' Save-as makes the form taller than the 4410-twip default so the name label and text box
		' fit.
		Me.Height = VB6.TwipsToPixelsY(5775)
		Me.Text = TT("Line Save As")
		cmdClose.Text = TT("OK")
		cmdCancel.Text = TT("&Cancel")
		txtName.Visible = True
		lblName.Visible = True
		If Not String.IsNullOrEmpty(oldName) Then txtName.Text = oldName
		If modMain.oGlobalSettings.ePlanningMode = enumPlanningMode.PM_VARIANT_MATRIX Then
			chkCopyProcessgraph.Checked = False
			chkCopyProcessgraph.Enabled = False
			chkCopyProcessgraph.Visible = False
		End If
	End Sub
	
	Private Sub lLoadLines()
		Dim oLines As VB.Collection
		Dim oItem As CD_Line
		Dim oCDLine As _CDDataObject
		Dim oNewItemControl As System.Windows.Forms.ListViewItem
		
		' Progress jumps from 0 to 90 once GetAllLines returns, then is hidden after the rows are
		' built.
		modMain.oCApp.ShowProgress(True, 0, TT("Loading data"), 0, 100, " ", TT("Lines..."), - 10)
		
		oLines = modMain.oCDataMan.GetAllLines()
		
		modMain.oCApp.ShowProgress(True, 90, "", 0, 0, "", "", - 10)
		
		For	Each oItem In oLines
			oCDLine = CType(oItem, _CDDataObject)
			oNewItemControl = lvListView.Items.Add(oCDLine.sName)
			
			' A freshly added item holds only its own text as sub-item 0, so the else branch
			' inserts the OID at index 1. That second column is what lSelect and the delete path
			' read.
			If oNewItemControl.SubItems.Count > 1 Then
				oNewItemControl.SubItems(2).Text = oCDLine.sOIDReal
			Else
				oNewItemControl.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, oCDLine.sOIDReal))
			End If
			
		Next oItem
		modMain.oCApp.ShowProgress(False, 100, "", 0, 0, "", "", - 10)
		
	End Sub
	
	Private Sub dlgProjectOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		modMain.oCApp.gCenterForm(Me)
		Me.lvListView.FullRowSelect = True
		Me.lvListView.View = System.Windows.Forms.View.Details
		Call Me.lvListView.Columns.Add(New System.Windows.Forms.ColumnHeader)
		lvListView.Columns(0).Text = TT("Name")
		' The name column takes the list's full width. A width of -2 makes the second column size
		' itself to its header.
		lvListView.Columns(0).Width = lvListView.Width
		
		Call Me.lvListView.Columns.Add(New System.Windows.Forms.ColumnHeader)
		lvListView.Columns(1).Text = TT("Takt time")
		lvListView.Columns(1).Width = - 2
		
		lLoadLines()
		
		modS_Language.TW(Me, Nothing)
	End Sub
	
	Private Sub dlgProjectOpen_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Select Case m_eDlgType
			Case enumDlgProjectOpenAction.DLG_PO_OPEN, enumDlgProjectOpenAction.DLG_PO_DELETE
				lvListView.Focus()
			Case enumDlgProjectOpenAction.DLG_PO_SAVEAS
				txtName.Focus()
		End Select
	End Sub
	
	''' <summary>
	''' Selects only the first row whose second column reads "X" and enables OK for it. If no row
	''' matches, OK waits for a selection change.
	''' </summary>
	Private Sub PreselectValidBoundingBox()
		Dim oItem As System.Windows.Forms.ListViewItem
		
		For	Each oItem In Me.lvListView.Items
			If oItem.SubItems(1).Text = "X" Then
				oItem.Selected = True
				Me.cmdClose.Enabled = True
				Exit For
			End If
		Next oItem
	End Sub
	
	Private Sub lSelect()
		' With nothing selected, Tag is cleared but the dialog stays open.
		If Me.lvListView.SelectedItems.Count = 0 Then
			Me.Tag = ""
		Else
			' Tag gets the line's OID from the second column.
			Me.Tag = Me.lvListView.SelectedItems(0).SubItems(1).Text
			Me.Hide()
		End If
	End Sub
	
	Private Sub PerformDelete(ByVal OIDRealToDelete As String)
		Dim oCDLine As _CDDataObject
		Dim strMsg As String
		
		oCDLine = oCDAta.oLine
		' Refuses to delete the line currently held in oCDAta.oLine. An empty OID falls through
		' both branches and does nothing.
		If OIDRealToDelete = oCDLine.sOIDReal Then
			strMsg = TT("Line '%1' cannot be deleted, because it is loaded!")
			strMsg = gFPrint(strMsg, Me.lvListView.SelectedItems(0).Text)
			Call MsgBox(strMsg, MsgBoxStyle.Exclamation)
		ElseIf OIDRealToDelete <> "" Then
			strMsg = TT("Do you really want to delete the line '%1' definitively?")
			strMsg = gFPrint(strMsg, lvListView.SelectedItems(0).Text)
			If MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question) Then
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
				' The row leaves the list only when DeleteBandDeep reports success, so a failed
				' delete keeps the list in step with the data.
				If oCDataMan.DeleteBandDeep(OIDRealToDelete) Then
					Call Me.lvListView.Items.RemoveAt(Me.lvListView.SelectedItems(0).Index)
				End If
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End If
		End If
	End Sub
	
	Private Sub PrepareSaveAs()
		Dim item As System.Windows.Forms.ListViewItem
		Dim strMsg As String
		
		' An empty name is ignored silently, because typing can enable OK but clearing the box
		' never disables it.
		If String.IsNullOrEmpty(txtName.Text) Then Exit Sub
		
		For	Each item In Me.lvListView.Items
			' Picking an existing row copies its name into txtName. For example, selecting "L1"
			' and pressing OK unchanged hits this message, so the name must be edited first.
			If item.Text = Me.txtName.Text Then
				strMsg = TT("A line with name '%1' is already existing.%2Please use a different name!")
				strMsg = gFPrint(strMsg, item.Text, vbNewLine)
				Call MsgBox(strMsg, MsgBoxStyle.Exclamation)
				Exit Sub
			End If
		Next item
		
		Me.Tag = Me.txtName.Text
		Me.Hide()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Select Case m_eDlgType
			Case enumDlgProjectOpenAction.DLG_PO_OPEN, enumDlgProjectOpenAction.DLG_PO_DELETE
				' Select mode has no branch here, so on cancel Tag keeps whatever it last held.
				Me.Tag = 0
			Case enumDlgProjectOpenAction.DLG_PO_SAVEAS
				Me.Tag = ""
		End Select
		Me.Hide()
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Dim strOIDReal As String
		
		Select Case m_eDlgType
			Case enumDlgProjectOpenAction.DLG_PO_SELECT, enumDlgProjectOpenAction.DLG_PO_OPEN
				lSelect()
			Case enumDlgProjectOpenAction.DLG_PO_DELETE
				' PerformDelete reads SelectedItems(0), so this guard is what keeps it from
				' failing on an empty selection.
				If Me.lvListView.SelectedItems.Count = 0 Then Exit Sub
				
				strOIDReal = lvListView.SelectedItems(0).SubItems(1).Text
				PerformDelete(strOIDReal)
			Case enumDlgProjectOpenAction.DLG_PO_SAVEAS
				PrepareSaveAs()
		End Select
	End Sub
	
	Private Sub lvListView_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvListView.DoubleClick
		' Double-click routes through the same handler as OK without checking whether cmdClose is
		' enabled.
		cmdClose_Click(cmdClose, New System.EventArgs())
	End Sub
	
	Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
		If Not String.IsNullOrEmpty(txtName.Text) Then cmdClose.Enabled = True
	End Sub
	
	Private Sub lvListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvListView.SelectedIndexChanged
		Select Case m_eDlgType
			Case enumDlgProjectOpenAction.DLG_PO_SELECT, enumDlgProjectOpenAction.DLG_PO_OPEN, enumDlgProjectOpenAction.DLG_PO_DELETE
				' This event also fires when the selection is cleared, so OK can be enabled with
				' nothing selected. lSelect and the delete guard handle that case.
				cmdClose.Enabled = True
			Case enumDlgProjectOpenAction.DLG_PO_SAVEAS
				cmdClose.Enabled = True
				If lvListView.SelectedItems.Count > 0 Then txtName.Text = lvListView.SelectedItems(0).Text
		End Select
	End Sub
End Class
