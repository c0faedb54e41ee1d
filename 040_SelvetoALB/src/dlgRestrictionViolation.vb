''' <summary>
''' Yes/no prompt about a restriction violation: the caller sets the text with SetDescription, shows
''' the form, then reads Tag once it hides, which is "TRUE" for Yes and "FALSE" for No.
''' </summary>
Friend Class dlgRestrictionViolation
    Inherits System.Windows.Forms.Form

    Public Sub SetDescription(ByVal description As String)
        Me.lblDescription.Text = description
    End Sub

    Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNo.Click
        Me.Tag = "FALSE"
        ' Hiding instead of closing keeps the instance alive, so the caller can still read Tag.
        Me.Hide()
    End Sub

    Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYes.Click
        Me.Tag = "TRUE"
        Me.Hide()
    End Sub

    Private Sub dlgRestrictionViolation_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Me.lblQuestion.BringToFront()
        ' Yes gets the focus each time the form activates, so pressing Enter chooses Yes.
        Me.cmdYes.Focus()
    End Sub

    Private Sub dlgRestrictionViolation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        modS_Language.TW(Me, Me.ToolTip1)
    End Sub
End Class
