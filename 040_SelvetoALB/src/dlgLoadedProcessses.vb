' Shows the processes found new, deleted, updated or with changed relations in one list, and lets
' the user accept or cancel applying them. The caller fills it through LoadData, then reads Tag,
' which OK and Cancel set before hiding the form. The caption of btnDetails doubles as the display
' mode: "Details >>" is the compact form 280 wide, and "Details <<" is the form 988 wide that
' shows the list. Resize enforces each mode's size and lays out the list columns, while Move and
' Resize share dLeftFormpos to hold the compact form's left edge.
Option Strict Off
Option Explicit On
Friend Class dlgLoadedProcessses
	Inherits System.Windows.Forms.Form

	Dim IsInitializing As Boolean
	Private m_bSortOrder As Boolean
	''' <summary>
	''' Left edge held for compact mode, first taken in Load after centering; Move and Resize put
	''' the form back on it when a width change shifts it.
	''' </summary>
	Private dLeftFormpos As Double

	Private Sub btnDetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDetails.Click
		' The form is returned to Normal first, so the widths set below apply to the window the
		' user sees.
		If Me.WindowState <> System.Windows.Forms.FormWindowState.Normal Then
			Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		End If
		' The caption first: Resize, raised by the new width, holds the size of the mode read from it.
		If Me.Width > 281 Then
			btnDetails.Text = TT("Details >>")
			Me.Width = 280
		Else
			btnDetails.Text = TT("Details <<")
			Me.Width = 988
		End If
		' Called directly too, because assigning a Width the form already has raises no Resize,
		' yet the layout must follow the new caption.
		dlgLoadedProcessses_Resize(Me, New System.EventArgs())
		oCApp.gCenterForm(Me)
	End Sub

	Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
		' Hiding rather than closing keeps the form and its Tag for the caller to read.
		Me.Tag = "CANCEL"
		Me.Hide()
	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Me.Tag = "OK"
		Me.Hide()
	End Sub

	Private Sub dlgLoadedProcessses_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		oCApp.gCenterForm(Me)
		TW(Me, ToolTip1)
        Me.Icon = oCApp.frmMain.Icon
		dLeftFormpos = Me.Left
	End Sub

	''' <summary>
	''' Fills the list from the four collections, then bolds each summary whose count is above zero
	''' and picks the info text. The collections are only read.
	''' </summary>
	Sub LoadData(ByRef collNewProcesses As CD_ProcessColl, ByRef collDelProcesses As CD_ProcessColl, ByRef collUpdProcesses As CD_ProcessColl, ByRef collUpdRelProcesses As CD_ProcessColl)
		Dim oProcess As CD_Process
		Dim bHasChanges As Boolean
		Dim lZeile As Integer

		lZeile = 0
		oCApp.SetHourglass(True)
		Try
			lFormatCols()
			' Rows are numbered on across all four sets in this order. With 2 new and 1 deleted,
			' the new ones are rows 1 and 2 and the deleted one is row 3.
			For Each oProcess In collNewProcesses
				lZeile = lZeile + 1
				lFillData(oProcess, lZeile, "new")
			Next oProcess
			For Each oProcess In collDelProcesses
				lZeile = lZeile + 1
				lFillData(oProcess, lZeile, "deleted")
			Next oProcess
			For Each oProcess In collUpdProcesses
				lZeile = lZeile + 1
				lFillData(oProcess, lZeile, "updated")
			Next oProcess
			For Each oProcess In collUpdRelProcesses
				lZeile = lZeile + 1
                lFillData(oProcess, lZeile, "relation changed")
			Next oProcess

			' Any non-empty collection counts as a change, and its label and count are shown bold.
			bHasChanges = False
			If collNewProcesses.Count > 0 Then
				bHasChanges = True
				LabelNew.Font = VB6.FontChangeBold(LabelNew.Font, True)
				SummaryNew.Font = VB6.FontChangeBold(SummaryNew.Font, True)
			Else
				LabelNew.Font = VB6.FontChangeBold(LabelNew.Font, False)
				SummaryNew.Font = VB6.FontChangeBold(SummaryNew.Font, False)
			End If
			If collUpdProcesses.Count > 0 Then
				bHasChanges = True
				LabelUpd.Font = VB6.FontChangeBold(LabelUpd.Font, True)
				SummryUpd.Font = VB6.FontChangeBold(SummryUpd.Font, True)
			Else
				LabelUpd.Font = VB6.FontChangeBold(LabelUpd.Font, False)
				SummryUpd.Font = VB6.FontChangeBold(SummryUpd.Font, False)
			End If
			If collDelProcesses.Count > 0 Then
				bHasChanges = True
				LabelDel.Font = VB6.FontChangeBold(LabelDel.Font, True)
				SummaryDel.Font = VB6.FontChangeBold(SummaryDel.Font, True)
			Else
				LabelDel.Font = VB6.FontChangeBold(LabelDel.Font, False)
				SummaryDel.Font = VB6.FontChangeBold(SummaryDel.Font, False)
			End If
			If collUpdRelProcesses.Count > 0 Then
				bHasChanges = True
				LabelRelUpd.Font = VB6.FontChangeBold(LabelRelUpd.Font, True)
				SummaryRelUpd.Font = VB6.FontChangeBold(SummaryRelUpd.Font, True)
			Else
				LabelRelUpd.Font = VB6.FontChangeBold(LabelRelUpd.Font, False)
				SummaryRelUpd.Font = VB6.FontChangeBold(SummaryRelUpd.Font, False)
			End If

			' Only the no-change text is made bold. Nothing here sets it back to regular.
			If bHasChanges Then
                InfoText.Text = TT("OK to apply the changes.")
			Else
                InfoText.Text = TT("No changes on reload.")
				InfoText.Font = VB6.FontChangeBold(InfoText.Font, True)
			End If

			SummaryNew.Text = gFPrint("%1", collNewProcesses.Count)
			SummaryDel.Text = gFPrint("%1", collDelProcesses.Count)
			SummryUpd.Text = gFPrint("%1", collUpdProcesses.Count)
			SummaryRelUpd.Text = gFPrint("%1", collUpdRelProcesses.Count)
			oCApp.SetHourglass(False)
			' The layout runs again now that the columns exist, so their widths follow the current
			' mode.
			dlgLoadedProcessses_Resize(Me, New System.EventArgs())
		Catch ex As Exception
			' Rows added before the failure stay in the list. The error is logged and shown, not
			' rethrown.
			Dim strStack As String

			oCApp.SetHourglass(False)

			strStack = TT("There is a failure.") & vbCrLf & vbCrLf & TT("Message: " & ex.Message) & vbCrLf & TT("Source : " & ex.Source) & vbCrLf & TT("Method : " & ex.TargetSite.ToString) & vbCrLf & TT("Stack  : " & ex.StackTrace)
			oCApp.Log(strStack, "Exception")
			MsgBox(strStack)
		End Try

	End Sub

	''' <summary>
	''' One row per process: the running number, then the process number, name, variant name and the
	''' translated type word.
	''' </summary>
	Private Sub lFillData(ByRef oProcess As CD_Process, ByRef lZeile As Integer, ByRef sText As String)
		Dim objItem As System.Windows.Forms.ListViewItem

		objItem = New System.Windows.Forms.ListViewItem(CStr(lZeile))
		objItem.SubItems.Add(oProcess.sNR)
		objItem.SubItems.Add(oProcess.sName)
		objItem.SubItems.Add(oProcess.oProductVariant.sName)
		objItem.SubItems.Add(TT(sText))
		' The list's own font is bold (see lFormatCols), so the bold style is taken off each row
		' to keep the data in regular type.
		objItem.Font = New System.Drawing.Font(objItem.Font, objItem.Font.Style And Not System.Drawing.FontStyle.Bold)
		lvNewProc.Items.Add(objItem)
	End Sub


	''' <summary>
	''' Clears the rows and sets up the detail view. The bold list font marks the headers, and the
	''' -1 widths size each column to its widest item until Resize sets fixed widths.
	''' </summary>
	Private Sub lFormatCols()

		With lvNewProc

			lvNewProc.Tag = ""
			lvNewProc.FullRowSelect = True
			lvNewProc.View = System.Windows.Forms.View.Details
			lvNewProc.GridLines = True
			lvNewProc.Items.Clear()
			lvNewProc.Font = New System.Drawing.Font(lvNewProc.Font, lvNewProc.Font.Style Or System.Drawing.FontStyle.Bold)

			lvNewProc.Columns.Add("> " & TT("No."), -1, System.Windows.Forms.HorizontalAlignment.Center)
			lvNewProc.Columns.Add(TT("Proc-No."), -1, System.Windows.Forms.HorizontalAlignment.Center)
			lvNewProc.Columns.Add(TT("Description"), -1, System.Windows.Forms.HorizontalAlignment.Center)
			lvNewProc.Columns.Add(TT("Variant"), -1, System.Windows.Forms.HorizontalAlignment.Center)
			lvNewProc.Columns.Add(TT("Type"), -1, System.Windows.Forms.HorizontalAlignment.Center)

		End With
	End Sub

	Private Sub dlgLoadedProcessses_Move(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Move
		' Only in compact mode. A new left is recorded while the width is exactly 280. Otherwise,
		' while the width is changing, the form may not drift right of the recorded edge.
		If btnDetails.Text = TT("Details >>") Then
			If dLeftFormpos <> Me.Left And Me.Width = 280 Then
				dLeftFormpos = Me.Left
			End If
			If dLeftFormpos < Me.Left Then
                Me.Left = CInt(dLeftFormpos)
			End If
		End If
	End Sub

	''' <summary>
	''' Keeps the form at the size of its mode, sets the caption from the resulting width, and in
	''' expanded mode fits the list and its columns.
	''' </summary>
	Private Sub dlgLoadedProcessses_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Dim dWidth As Double

		Try
			If IsInitializing Then
				Exit Sub
			End If
			If btnDetails.Text = TT("Details >>") Then
				If dLeftFormpos > Me.Left And Me.Width = 280 Then
					dLeftFormpos = Me.Left
				End If
				If dLeftFormpos > Me.Left And Me.Width > 280 Then
					Me.Left = CInt(dLeftFormpos)
				Else
					dLeftFormpos = Me.Left
				End If
				' The compact form is locked to exactly 280 by 369, so it can't be resized by
				' dragging.
				If Me.Width > 280 Or Me.Width < 280 Then
					Me.Width = 280
				End If
				If Me.Height > 369 Or Me.Height < 369 Then
					Me.Height = 369
				End If

			End If

			If btnDetails.Text = TT("Details <<") Then
				If Me.Width < 988 Then
					Me.Width = 988
				End If
				If Me.Height < 369 Then
					Me.Height = 369
				End If
			End If

			' After the size rules the width decides the caption, so a form 281 or wider is always
			' treated as expanded.
			If Me.Width < 281 Then
				btnDetails.Text = TT("Details >>")
			Else
				btnDetails.Text = TT("Details <<")
			End If

			' The list sits right of the summary area, and the margins leave room for the form
			' border.
			If btnDetails.Text = TT("Details <<") Then
				lvNewProc.Top = 16
				lvNewProc.Left = 272
				lvNewProc.Width = Me.Width - 285
				lvNewProc.Height = Me.Height - 55
				dWidth = VB6.PixelsToTwipsX(lvNewProc.Width)

				' Above 10545 twips, Description and Variant grow with the list width. At 13860
				' twips Description gets (13860-3615)/6930*4130 ≈ 6106 twips and Variant
				' (13860-3680)/6865*2745 ≈ 4071. At exactly 10545 both formulas give the fixed
				' widths 4130 and 2745.
				If dWidth > 10545 Then
					lvNewProc.Columns.Item(0).Width = CInt(VB6.TwipsToPixelsX(1005))
					lvNewProc.Columns.Item(1).Width = CInt(VB6.TwipsToPixelsX(1005))
					lvNewProc.Columns.Item(2).Width = CInt(VB6.TwipsToPixelsX(((dWidth - 3615) / 6930) * 4130))
					lvNewProc.Columns.Item(3).Width = CInt(VB6.TwipsToPixelsX(((dWidth - 3680) / 6865) * 2745))
					lvNewProc.Columns.Item(4).Width = CInt(VB6.TwipsToPixelsX(1605))
				Else
					lvNewProc.Columns.Item(0).Width = CInt(VB6.TwipsToPixelsX(1005))
					lvNewProc.Columns.Item(1).Width = CInt(VB6.TwipsToPixelsX(1005))
					lvNewProc.Columns.Item(2).Width = CInt(VB6.TwipsToPixelsX(4130))
					lvNewProc.Columns.Item(3).Width = CInt(VB6.TwipsToPixelsX(2745))
					lvNewProc.Columns.Item(4).Width = CInt(VB6.TwipsToPixelsX(1605))
				End If
			End If
		Catch ex As Exception
			Dim strStack As String

			strStack = TT("There is a failure.") & vbCrLf & vbCrLf & TT("Message: " & ex.Message) & vbCrLf & TT("Source : " & ex.Source) & vbCrLf & TT("Method : " & ex.TargetSite.ToString) & vbCrLf & TT("Stack  : " & ex.StackTrace)
			oCApp.Log(strStack, "Exception")
			MsgBox(strStack)
		End Try
	End Sub

	Private Sub lvNewProc_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvNewProc.ColumnClick

		' The direction flips on every click, whichever column is clicked. Assigning a new
		' comparer makes the list sort again by the clicked column.
		If lvNewProc.Sorting = System.Windows.Forms.SortOrder.Ascending Then
			lvNewProc.Sorting = System.Windows.Forms.SortOrder.Descending
		Else
			lvNewProc.Sorting = System.Windows.Forms.SortOrder.Ascending
		End If

		lvNewProc.ListViewItemSorter = New ListViewItemComparer(e.Column, lvNewProc.Sorting)

	End Sub

End Class
