Partial Friend Class frmWorkplaceToolList
	Inherits System.Windows.Forms.Form

	'''''''''''''''''''''''''''''''''''''
	'''''''
	'''''''             Klassenfensterform für die Werkzeugliste der Arbeitsplätze
	'''''''
	'''''''''''''''''''''''''''''''''''''


	Dim IsInitializing As Boolean

	''' <summary>
	''' Sets IsInitializing around InitializeComponent. Resize events raised while the designer code
	''' sets the size are then ignored by the Resize handler.
	''' </summary>
	Public Sub New()

		MyBase.New()

		IsInitializing = True

		' Must stay between the two IsInitializing assignments, or the Resize handler runs against
		' a half-built form.
		Call InitializeComponent()

		IsInitializing = False

		'--- im Vordergrund anzeigen?
		Me.MdiParent = oCApp.frmmain


	End Sub

#Region " Load, Resize, Close "
	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''   Closing, Resize und Load der Form
	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''
	'''   Load:
	'''        Beim Laden Texte übersetzen, Icon setzen
	'''        und Menucheckmark setzen
	'''
	'''''''''''''''''''''''''''''''''''''''''''''''''

	Private Sub frmWorkplaceToolList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Call TW(Me, Me.ToolTip1)

		Me.Icon = oCApp.frmmain.Icon

		'--- setze Menucheckmarks
		oCApp.frmmain.mnuWpToolList.Checked = True

	End Sub

	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''
	'''   Formclosing:
	'''        Positionen der Forms merken und Spaltenbreite
	'''        merken
	'''
	'''''''''''''''''''''''''''''''''''''''''''''''''

	Private Sub frmWorkplaceToolList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Position and column widths are saved in FormClosing, while the form and list still
		' exist; FormClosed follows.
		Call SaveMDIWindowPosition(Me, True, False)
		Call SaveColumnsForListview(Me, Me.lvWpToolsProcs)
	End Sub

	''' <summary>
	''' Undoes what Load set: clears the visible flag and the menu check mark, whichever way the
	''' form is closed.
	''' </summary>
	Private Sub frmWorkplaceToolList_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		'--- Variable setzen
		oCV_WorkplaceToolList.Visible = False
		
		'--- setze Menucheckmarks
		oCApp.frmmain.mnuWpToolList.Checked = False
	End Sub

	'''''''''''''''''''''''''
	''''''                  resizing der Form
	'''''''''''''''''''''''''
	Private Sub frmWorkplaceToolList_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

		'--- erledigt?
		If IsInitializing Then Exit Sub

		'--- die form ist maximiert
		With Me
			' Minimized does nothing, so the list keeps its last layout until the form is
			' restored.
			Select Case .WindowState
				Case FormWindowState.Minimized
				Case FormWindowState.Maximized
					Call Me.frmWorkplaceToolList_Resized(.WindowState)
				Case FormWindowState.Normal
					Call Me.frmWorkplaceToolList_Resized(.WindowState)
			End Select
		End With

	End Sub

	''' <summary>
	''' Width uses the form's outer Width; Height fills the ClientSize below Top 33. For example, a form 800 wide
	''' gives a list 790 wide starting at Left 1. A hidden form is skipped.
	''' </summary>
	Private Sub frmWorkplaceToolList_Resized(ByVal eWindowState As FormWindowState)

		'--- sichtbar oder nich
		If Not Me.Visible Then Exit Sub

		'--- anders nicht zu machen leider, das Form hat komischen Maße
		lvWpToolsProcs.Top = 33
		lvWpToolsProcs.Left = 1
		lvWpToolsProcs.Width = Me.Width - 10
		lvWpToolsProcs.Height = Me.ClientSize.Height - 33

	End Sub

#End Region

#Region " Listview Events, MouseState-Änderung Form "
	Private Sub lvWpToolsProcs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvWpToolsProcs.DoubleClick
		'''''''''''''''''''''''''''''''''''''''''''''''
		'''
		'''    Doppelklick auf das ListviewItem
		'''       Es wird in den CDE Modus gewechslt und 
		'''       das entsprechende Obj im Layout angezeigt
		'''
		'''   Parameter: keine
		'''   Rückgabe:  keine
		'''
		'''''''''''''''''''''''''''''''''''''''''''''''

		Dim oLi As ListViewItem
		Dim oAction As CD_Action

		oLi = lvWpToolsProcs.SelectedItems(0)

		With oLi
			If IsSomething(oLi) Then
				' Objects with a temporary ID are not opened in the editor; only persisted OIDs
				' are looked up.
				If Not oCDataMan.IsTempID(oLi.Text) Then
					If IsSomething(oCViewController.GetObjectFromOID(oLi.Text)) Then
						'--- Modify Objekt im ViewController aufrufen
						oAction = New CD_Action
						oAction.eAction = enumAction.A_EDIT
						' The object is looked up a second time by the same OID for the edit
						' action.
						oAction.oObject = oCViewController.GetObjectFromOID(oLi.Text)
						oCViewController.Modify(oAction)
					Else
						'--- Fehler
					End If
				End If
			End If
		End With


	End Sub

	''' <summary>
	''' Activating on MouseDown makes Activated fire, so the main menu switches to this view as soon
	''' as the list is clicked.
	''' </summary>
	Private Sub lvWpToolsProcs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWpToolsProcs.MouseDown
		'''''''''''''''''''''''''''''''''''''''''''''''
		'''
		'''    MouseDown: 
		'''       aktiviert die Form, wenn Maus drinnen ist
		'''
		'''   Parameter: keine
		'''   Rückgabe:  keine
		'''
		'''''''''''''''''''''''''''''''''''''''''''''''
		Me.Activate()
	End Sub

	Private Sub frmWorkplaceToolList_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		' Runs on every activation, so the menu always matches the focused form.
		oCViewController.UpdateMenu("Toolsview")

	End Sub
#End Region


End Class
