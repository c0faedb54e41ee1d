' Edits the walkway settings: car body length and width, walk speed and the body's start position
' in the station. LoadData fills the four text boxes from oCDAta.oCSettings.oWalkways. The OK
' handler validates them, calls SaveData to write them back, may recalculate every workplace
' walkway, then hides the form with Tag "OK", while Cancel only hides it with Tag "CANCEL". The
' KeyPress, Enter and Leave handlers filter typing, select the text on entry and flag bad values
' as each box is left.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Friend Class dlgWalkway
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Hiding instead of closing keeps the form instance alive, so its Tag can still be read
	''' afterwards to tell which button ended the dialog.
	''' </summary>
	Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
		Me.Tag = "CANCEL"
		Me.Hide()
	End Sub
	
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim oStation As CD_Station
        Dim oWorkPlace As CD_Workplace

        ' All four fields are first checked for being numeric, in this order, and only then
        ' range-checked. The first failure shows a message and ends the handler without saving or
        ' hiding. The start position gets no range check and may be negative.
        If Not IsNumeric(txtLength.Text) Then
            MsgBox(TT("Wrong input!") + vbNewLine + TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtLength)
        ElseIf Not IsNumeric(txtWidth.Text) Then
            MsgBox(TT("Wrong input!") + vbNewLine + TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtWidth)
        ElseIf Not IsNumeric(txtWalkSpeed.Text) Then
            MsgBox(TT("Wrong input!") + vbNewLine + TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtWalkSpeed)
        ElseIf Not IsNumeric(txtStartPos.Text) Then
            MsgBox(TT("Wrong input!") + vbNewLine + TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtStartPos)
        ElseIf CDbl(txtLength.Text) >= oCDAta.oCSettings.oProject.DefaultStationLength Then
            MsgBox(TT("Length of car body is bigger or equal to station length!"), MsgBoxStyle.Critical)
            lSelectAll(txtLength)
        ElseIf CDbl(txtWidth.Text) >= oCDAta.oCSettings.oProject.DefaultStationWidth Then
            MsgBox(TT("Width of car body is bigger or equal to station width!"), MsgBoxStyle.Critical)
            lSelectAll(txtWidth)
        ElseIf CDbl(txtWalkSpeed.Text) <= 0 Then
            MsgBox(TT("Walk speed must be bigger than 0!"), MsgBoxStyle.Critical)
            lSelectAll(txtWalkSpeed)
        Else
            ' SaveData must run before the loop, because the walkway recalculation below works on
            ' the settings it has just written.
            SaveData()
            If oFeature.IsFeatureSet(enumFeature.F_WALKWAY_VIEW) Then
                ' Recalculate all walkways now
                For Each oStation In oCDAta.oLine.collStations
                    For Each oWorkPlace In oStation.collWorkPlace
                        ' Every workplace of every station in the line is recalculated, but only
                        ' when the walkway view feature is set.
                        oWorkPlace.CalcWalkway("")
                    Next oWorkPlace
                Next oStation
            End If

            Me.Tag = "OK"
            Me.Hide()
        End If
    End Sub
	
	Public Sub LoadData()
		txtLength.Text = CStr(oCDAta.oCSettings.oWalkways.lBodyLength)
		txtWidth.Text = CStr(oCDAta.oCSettings.oWalkways.lBodyWidth)
		txtWalkSpeed.Text = CStr(oCDAta.oCSettings.oWalkways.dWalkSpeed)
        txtStartPos.Text = CStr(oCDAta.oCSettings.oWalkways.lBodyInStationLength)
        ' A negative start position is shown in red (OLE colour &HFF), as the Leave handler also
        ' does.
        If CDbl(txtStartPos.Text) < 0 Then
            txtStartPos.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
	End Sub
	
	Public Sub SaveData()
		' CInt rounds to the nearest integer with halves going to even, so a typed 12.5 is stored
		' as 12 and 13.5 as 14. Only the walk speed keeps its fraction.
		oCDAta.oCSettings.oWalkways.lBodyLength = CInt(txtLength.Text)
		oCDAta.oCSettings.oWalkways.lBodyWidth = CInt(txtWidth.Text)
		oCDAta.oCSettings.oWalkways.dWalkSpeed = CDbl(txtWalkSpeed.Text)
        oCDAta.oCSettings.oWalkways.lBodyInStationLength = CInt(txtStartPos.Text)
        ' After the settings are written, the whole data object goes to the view controller with
        ' the update hint.
        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
	End Sub
	
	Private Sub dlgWalkway_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TW(Me, ToolTip1)
	End Sub
	
    Private Sub txtLength_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' The allowed characters are digits, the locale decimal separator and backspace (Chr(8)),
        ' plus a length value. If KeyAscii comes back as 0, the key is swallowed by setting
        ' Handled below.
        gKeyCheckOK(txtLength, "1234567890" & gsDec_Sep() & Chr(8), 5, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtStartPos_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStartPos.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Unlike the other fields, the start position also accepts "-" and "+", and its length
        ' value is 6 instead of 5.
        gKeyCheckOK(txtStartPos, "1234567890-+" & gsDec_Sep() & Chr(8), 6, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtWalkSpeed_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWalkSpeed.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        gKeyCheckOK(txtWalkSpeed, "1234567890," & gsDec_Sep() & Chr(8), 5, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtWidth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        gKeyCheckOK(txtWidth, "1234567890" & gsDec_Sep() & Chr(8), 5, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtLength_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLength.Leave
        ' Leaving a box only warns. A non-numeric value is marked but focus is not forced back,
        ' and the OK handler repeats every check before saving.
        If Not IsNumeric(txtLength.Text) Then
            gMarkiereFalscheEingabe(txtLength)
        ElseIf CDbl(txtLength.Text) >= oCDAta.oCSettings.oProject.DefaultStationLength Then
            MsgBox(TT("Length of car body is bigger or equal to station length!"), MsgBoxStyle.Critical)
            txtLength.Focus()
        Else
        End If
    End Sub

    Private Sub txtWidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWidth.Leave
        If Not IsNumeric(txtWidth.Text) Then
            gMarkiereFalscheEingabe(txtWidth)
        ElseIf CDbl(txtWidth.Text) >= oCDAta.oCSettings.oProject.DefaultStationWidth Then
            MsgBox(TT("Width of car body is bigger or equal to station width!"), MsgBoxStyle.Critical)
            txtWidth.Focus()
        Else
        End If
    End Sub

    Private Sub txtWalkSpeed_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWalkSpeed.Leave
        If Not IsNumeric(txtWalkSpeed.Text) Then
            gMarkiereFalscheEingabe(txtWalkSpeed)
        ElseIf CDbl(txtWalkSpeed.Text) <= 0 Then
            MsgBox(TT("Walk speed must be bigger than 0!"), MsgBoxStyle.Critical)
            txtWalkSpeed.Focus()
        Else
        End If
    End Sub

    Private Sub txtStartPos_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartPos.Leave
        ' A non-numeric start position keeps the focus without any message.
        If Not IsNumeric(txtStartPos.Text) Then
            txtStartPos.Focus()
            Exit Sub
        End If
        If CDbl(txtStartPos.Text) < 0 Then
            txtStartPos.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub

    Private Sub txtLength_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLength.Enter
        lSelectAll(txtLength)
    End Sub

    Private Sub txtStartPos_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartPos.Enter
        lSelectAll(txtStartPos)
        ' The colour is reset to black while the box is being edited. Leave turns it red again if
        ' the value is still negative.
        txtStartPos.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
    End Sub

    Private Sub txtWalkSpeed_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWalkSpeed.Enter
        lSelectAll(txtWalkSpeed)
    End Sub

    Private Sub txtWidth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWidth.Enter
        lSelectAll(txtWidth)
    End Sub

    Private Sub lSelectAll(ByRef oText As TextBox)
        ' The whole text is selected so that typing replaces the old value.
        oText.SelectionStart = 0
        oText.SelectionLength = Len(oText.Text)
    End Sub
End Class
