' Lets the user choose one of four body directions for the line held in oCDAta.oLine. Loading
' checks the option button that matches the stored direction; OK writes the checked button back,
' and Cancel leaves the direction unchanged. Both only hide the form and set Tag to "TRUE" or
' "FALSE", so the caller reads the outcome from Tag afterwards.
Partial Friend Class dlgBodyDirection
	Inherits System.Windows.Forms.Form
	'**********************************************

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		
		If OptBodyDirection(0).Checked = True Then
			oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_RIGHT
		ElseIf OptBodyDirection(1).Checked = True Then 
			oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_LEFT
		ElseIf OptBodyDirection(2).Checked = True Then 
			oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_DOWN
		Else
			' This branch runs for button 3 and also when no button is checked, so BD_UP is the
			' fallback.
			oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_UP
		End If
		
		Me.Tag = "TRUE"
		Me.Hide()
	End Sub

	'**********************************************

	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		
		Me.Tag = "FALSE"
		Me.Hide()
		
		Call TW(Me, Me.ToolTip1)		 'MVO-10769
		
	End Sub

	'**********************************************

	Private Sub dlgBodyDirection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		oCApp.gCenterForm(Me)
		
		
		Call TW(Me, Me.ToolTip1)		 'MVO-10769
		
		
		Select Case oCDAta.oLine.eBodyDirection
			Case enumBodyDirection.BD_RIGHT
				OptBodyDirection(0).Checked = True
			Case enumBodyDirection.BD_LEFT
				OptBodyDirection(1).Checked = True
			Case enumBodyDirection.BD_DOWN
				OptBodyDirection(2).Checked = True
			Case enumBodyDirection.BD_UP
				OptBodyDirection(3).Checked = True
			Case Else
				' Any other stored value checks no button here.
				Call gDebugStop("")
		End Select
		
	End Sub

End Class
