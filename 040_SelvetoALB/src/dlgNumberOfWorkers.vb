' Lets the user pick a worker count and hands the result back through the form's Tag, which the
' caller reads after the dialog hides itself. On load the combo box is filled with 1 to 5 entries,
' or 1 to 50 when the 50-workplace feature is set, and the detected workplace count is
' preselected. Changing the selection swaps the preview picture and decides whether the first
' option button may be chosen.
Option Strict Off
Option Explicit On

Friend Class dlgNumberOfWorkers
	Inherits System.Windows.Forms.Form

    Private m_lMaxNumberOfWorkers As Integer
	
	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		Dim lAns As Short
		' Only Yes hides the dialog with "FALSE"; any other answer leaves it open and marks the
		' Tag "NoCANCEL".
		lAns = MsgBox(modS_Language.TT("Do you really want to quit?"), MsgBoxStyle.YesNo + MsgBoxStyle.Critical)
		Select Case lAns
			Case MsgBoxResult.Yes
				Me.Tag = "FALSE"
				Me.Hide()
			Case Else
				Me.Tag = "NoCANCEL"
		End Select
	End Sub
	
	
	Private Sub cmbWrkNr_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWrkNr.SelectedIndexChanged

        ' Indices 0 to 4 mean 1 to 5 workers, each with its own picture. Index 49 (50 workers) can
        ' only exist with the feature set and reuses picture 5.
        If cmbWrkNr.SelectedIndex < 5 Then
            picStandardWorkArea.Image = ImageList1.Images(cmbWrkNr.SelectedIndex)
            Option1(0).Enabled = True
            Option1(0).Checked = True
        Else
            picStandardWorkArea.Image = Nothing
            If oFeature.IsFeatureSet(modMain.enumFeature.F_50_WORKPLACES) Then
                If cmbWrkNr.SelectedIndex = 49 Then
                    Option1(0).Enabled = True
                    Option1(0).Checked = True
                    picStandardWorkArea.Image = ImageList1.Images(5)
                Else
                    Option1(1).Checked = True
                    Option1(0).Enabled = False
                End If
            Else
                Option1(1).Checked = True
                Option1(0).Enabled = False
            End If
        End If

    End Sub
	
	
	Private Sub dlgNumberOfWorkers_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		If oFeature.IsFeatureSet(modMain.enumFeature.F_50_WORKPLACES) Then
			m_lMaxNumberOfWorkers = 50
		Else
			m_lMaxNumberOfWorkers = 5
		End If
		
		oCApp.gCenterForm(Me)
		TW(Me, ToolTip1)
		
		Dim lCount As Integer
		' Load runs again when the form is shown again after Cancel: the list is filled anew.
		cmbWrkNr.Items.Clear()
		' Entry i shows i+1, so index = count - 1.
		For lCount = 1 To m_lMaxNumberOfWorkers
			cmbWrkNr.Items.Add(CStr(lCount))
		Next lCount
		Dim lWPNumber As Integer
		lWPNumber = oCDataMan.DetectNumberOfWorkplaces()
		' A zero or negative detected count falls back to one worker.
		If lWPNumber > 0 Then
			Call SetNumberOfWorkers(lWPNumber)
		Else
			cmbWrkNr.SelectedIndex = 0
		End If
	End Sub
	
	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Me.Tag = "TRUE"
		Me.Hide()
	End Sub
	
	Public Sub SetNumberOfWorkers(ByRef lIndex As Integer)
		' Setting SelectedIndex raises SelectedIndexChanged, e.g. 3 workers selects index 2 and
		' picture 2.
		cmbWrkNr.SelectedIndex = lIndex - 1
		If lIndex >= 1 AndAlso lIndex <= 5 Then picStandardWorkArea.Image = ImageList1.Images(lIndex - 1)
	End Sub
End Class
