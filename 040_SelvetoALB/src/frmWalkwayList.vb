' Shows walkways as a list view in a child window of the main application window. The form's open
' state is mirrored elsewhere: Load checks the main menu's mnuAnsLauf entry, and FormClosed
' unchecks it and hides oCV_WalkwayList. Clicking a row maps that row's position to a screen
' object and hands it to oCViewController as the selected walkway. Clicking a column header
' re-sorts the list, and closing the form saves its window position and list columns.
Imports VB = Microsoft.VisualBasic
#If CSVersion = 500 Then
Imports ERGOPLANDOIMPLLib
#Else
Imports EPIPDCLIENTLib
#End If
Friend Class frmWalkwayList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' True only while InitializeComponent runs in the constructor.
	''' </summary>
	Private IsInitializing As Boolean

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		' Set after the designer setup so the list opens inside the main window.
		Me.MdiParent = oCApp.frmmain
	End Sub
	
	Private Sub frmWalkwayList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Runs in FormClosing rather than FormClosed, while the form and its list view still exist
		' to be measured.
		SaveMDIWindowPosition(Me, True, False)
		SaveColumnsForListview(Me, lvWorkplaceList)
	End Sub
	
	Private Sub frmWalkwayList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Pairs with Load, which sets the check, so the menu entry reflects whether this window is
		' open.
		oCV_WalkwayList.Visible = False
		oCApp.frmmain.mnuAnsLauf.Checked = False
	End Sub

	Private Sub frmWalkwayList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		oCViewController.UpdateMenu("WalkwayList")
	End Sub

	Private Sub lvWorkplaceList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvWorkplaceList.MouseDown
		Dim oWPViewObject As CV_ScreenObject
		Dim oWorkplace As CD_Workplace
		
		' Activating first raises Activated, so the menu is updated for this list before the
		' selection changes.
		Activate()

		If IsSomething(lvWorkplaceList.GetItemAt(e.X, e.Y)) Then
			With lvWorkplaceList.GetItemAt(e.X, e.Y)
				' Rows whose first-column text is empty are ignored and change no selection.
				If Not String.IsNullOrEmpty(.Text) Then
					
					' The row's current position in the list is the line key used to find its
					' screen object.
					oWPViewObject = oCV_WalkwayList.ScreenObjects.ItemByLine(.Index)
					If IsSomething(oWPViewObject) Then
						Call oWPViewObject.SetData(Nothing, .Index, "", Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
						Call oCViewController.SetSelectedObject(oWPViewObject, enumView.V_WALKWAY)
					End If
				End If
			End With
		End If
    End Sub

    Private Sub frmWalkwayList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = oCApp.frmmain.Icon
        TW(Me, ToolTip1)
        oCApp.frmmain.mnuAnsLauf.Checked = True
    End Sub

    Private Sub LayoutWPList_UNUSED()
        If Me.Width < Me.MinimumSize.Width Then
            Exit Sub
        End If

        If Me.Height < Me.MinimumSize.Height Then
            Exit Sub
        End If

        If lvWorkplaceList.Columns.Count > 0 Then
            lvWorkplaceList.Columns(0).Width = 0
            lvWorkplaceList.Columns(1).Width = 50
            lvWorkplaceList.Columns(2).Width = 50

            Dim i As Integer
            For i = 4 To lvWorkplaceList.Columns.Count - 1
                lvWorkplaceList.Columns(i).Width = 100
            Next i

            Dim dbKnownColumnsWidth As Double
            dbKnownColumnsWidth = lvWorkplaceList.Columns(1).Width + lvWorkplaceList.Columns(2).Width + _
            lvWorkplaceList.Columns(4).Width + lvWorkplaceList.Columns(5).Width + _
            lvWorkplaceList.Columns(6).Width + lvWorkplaceList.Columns(7).Width + _
            lvWorkplaceList.Columns(8).Width + lvWorkplaceList.Columns(9).Width + _
            lvWorkplaceList.Columns(10).Width

            Dim dbInnerWidth As Double
            dbInnerWidth = lvWorkplaceList.ClientSize.Width - dbKnownColumnsWidth

            lvWorkplaceList.Columns.Item(3).Width = CInt(dbInnerWidth)
        End If
	End Sub

	Private Sub lvWorkplaceList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvWorkplaceList.ColumnClick
		' The direction flips on every header click, whichever column it is, so an ascending list
		' clicked on any column becomes a descending sort on that column.
		If lvWorkplaceList.Sorting = Windows.Forms.SortOrder.Ascending Then
			lvWorkplaceList.Sorting = Windows.Forms.SortOrder.Descending
		Else
			lvWorkplaceList.Sorting = Windows.Forms.SortOrder.Ascending
		End If

		lvWorkplaceList.ListViewItemSorter = New ListViewItemComparer(e.Column, lvWorkplaceList.Sorting)
	End Sub

End Class
