' Yes/no dialog that leaves its answer in Tag, either "YES" or empty, after either button hides
' the form.
Option Strict Off
Option Explicit On
Friend Class dlgKapacityOverflow
	Inherits System.Windows.Forms.Form
	Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNo.Click
		' Hiding rather than closing keeps the form and its Tag available to read after the dialog
		' is dismissed.
		Me.Tag = ""
		Me.Hide()
	End Sub

	Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYes.Click
		Me.Tag = "YES"
		Me.Hide()
	End Sub


	Private Sub dlgKapacityOverflow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        modMain.oCApp.gCenterForm(Me)
        TW(Me, Me.ToolTip1)
	End Sub
End Class
