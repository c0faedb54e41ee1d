' Shows a modal message box with an optional icon, up to five buttons set by their captions and an
' optional check box, and reports which button was pressed. ShowDialog_Renamed builds a fresh
' instance and calls Init on it to size and place the controls in twips. It then centers and shows
' that instance, and copies its result back before closing it. ButtonField_Click turns the clicked
' button's index into a result value, raises it by 32 when the check box is ticked, and closes the
' form. Init must run before the form is shown, because it resets the result and the check box and
' loads the extra button controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class dlgMsgBox
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Works on a separate new dialog, not on the instance it is called on. The result is also
	''' stored in this instance's m_eMsgBoxResult, so the caller's eMsgBoxResult matches the
	''' returned value afterwards. Closing the window without clicking a button leaves the
	''' MBR_NO_BUTTON_PRESSED value set by Init.
	''' </summary>
	Public Function ShowDialog_Renamed(ByRef sText As String, ByRef sTitle As String, ByRef eIcon As enumMsgBoxIcon, ByRef sCheckButton As String, _
                                    ByRef sButton1 As String, Optional ByRef sButton2 As String = "", Optional ByRef sButton3 As String = "", Optional ByRef sButton4 As String = "", Optional ByRef sButton5 As String = "") As enumMsgBoxResult
        Dim dlg As dlgMsgBox = New dlgMsgBox
		
		'init all property
		dlg.Init(sText, sTitle, eIcon, sButton1, sButton2, sButton3, sButton4, sButton5, sCheckButton)
		
        oCApp.gCenterForm(dlg) 
		
		Call gShowDialog(dlg)
		
		'The resultvalue
        m_eMsgBoxResult = dlg.eMsgBoxResult
		
		Call dlg.Close()
		
		'Rückgabewert
        ShowDialog_Renamed = m_eMsgBoxResult
		
	End Function
	
	Public ReadOnly Property eMsgBoxResult() As enumMsgBoxResult
		Get
			eMsgBoxResult = m_eMsgBoxResult
			
		End Get
	End Property
	''' <summary>
	''' Holds the pressed button as MBR_BUTTON1 to MBR_BUTTON5, plus 32 when the check box was
	''' ticked. Init resets it to MBR_NO_BUTTON_PRESSED.
	''' </summary>
	Private m_eMsgBoxResult As enumMsgBoxResult 'Buttonrückgabewert
	Private Sub ButtonField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonField.Click
		' Index 0 is the button for sButton1 and indices 1 to 4 are loaded by Init, so the index
		' follows the caption order sButton1 to sButton5.
		Dim Index As Short = ButtonField.GetIndex(eventSender)
		Select Case Index
			Case 0
				m_eMsgBoxResult = enumMsgBoxResult.MBR_BUTTON1
			Case 1
				m_eMsgBoxResult = enumMsgBoxResult.MBR_BUTTON2
			Case 2
				m_eMsgBoxResult = enumMsgBoxResult.MBR_BUTTON3
			Case 3
				m_eMsgBoxResult = enumMsgBoxResult.MBR_BUTTON4
			Case 4
				m_eMsgBoxResult = enumMsgBoxResult.MBR_BUTTON5
		End Select
		
		'CheckButton abfragen
        If chkButtonField.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The flag is added on top of the button value. For example, the third button with the
            ' box ticked yields MBR_BUTTON3 + 32, so callers subtract 32 to recover the button.
            m_eMsgBoxResult = m_eMsgBoxResult + 32 'Dialogergebniss um 32 erhöhen
        End If
		
		Me.Close()
		
	End Sub
	
	Private Sub dlgMsgBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        
        ' Centering runs again here, after Init has resized the form, so the final size is the one
        ' that gets centered.
        oCApp.gCenterForm(Me)
		
		'Dialog übersetzen
        TW(Me, ToolTip1)
	End Sub
	
	Private Sub Init(ByRef sText As String, ByRef sTitle As String, ByRef eIcon As enumMsgBoxIcon, ByRef sButton1 As String, _
                  Optional ByRef sButton2 As String = "", Optional ByRef sButton3 As String = "", Optional ByRef sButton4 As String = "", Optional ByRef sButton5 As String = "", Optional ByRef sCheckButton As String = "")
		
        Dim bIsIconVisible As Boolean
        Dim iButtonCount As Short
        ' Six slots are declared but only 0 to 4 are used, one per caption. An empty caption means
        ' that button is not shown.
        Dim sButtons(5) As String
        Dim iNeededWidth As Integer
        Dim tmpCounter As Short
        Dim vbLoopCounter As Integer
		Dim vbLoopCounter2 As Short

        Dim iVisibleButtons As Short ' Number of visible buttons
		
		'init
		m_eMsgBoxResult = enumMsgBoxResult.MBR_NO_BUTTON_PRESSED
		' Clearing the box here means the +32 in ButtonField_Click only reflects a tick made while
		' this dialog is showing.
		chkButtonField.CheckState = System.Windows.Forms.CheckState.Unchecked
		
		'ButtonNames in Array für schnellen Zugriff abspeichern
		sButtons(0) = sButton1
		sButtons(1) = sButton2
		sButtons(2) = sButton3
		sButtons(3) = sButton4
		sButtons(4) = sButton5
		
		'MsgBox - Dialogtitle
		If sTitle <> "" Then
			Me.Text = sTitle
		Else
            ' An empty title falls back to the main window's caption.
            Me.Text = oCApp.frmmain.Text
		End If
		
		'Label links positionieren
		MsgLabel.Left = TwipsToPixelsX(PixelsToTwipsX(CriticalImage.Width) + 240) 'Platz neben Bild = 1/8 Zoll + Breite der Icons
		
		'icon visible
		bIsIconVisible = True
		
		'Icon visible setzen und MsgBoxTitle übergeben
        Select Case eIcon
            ' Any icon value other than MBI_NONE keeps bIsIconVisible True, even a value that
            ' matches no case. That flag later reserves icon space in the label width.
            Case enumMsgBoxIcon.MBI_CRITICAL
                CriticalImage.Visible = True
            Case enumMsgBoxIcon.MBI_EXCLAMATION
                ExclamationImage.Visible = True
            Case enumMsgBoxIcon.MBI_INFORMATION
                InformationImage.Visible = True
            Case enumMsgBoxIcon.MBI_QUESTION
                QuestionImage.Visible = True
            Case enumMsgBoxIcon.MBI_NONE
                bIsIconVisible = False
                MsgLabel.Left = TwipsToPixelsX(120)
        End Select
		
		chkButtonField.Left = MsgLabel.Left
		
		
        ' Init Buttons
        ' Button 1, estimate what width the MessageBox needs
        If sButton1 <> "" Then
			'init somewhen
			ButtonField(0).Text = sButton1
			'Da nur ein Button
            Me.Width = TwipsToPixelsX(240 + PixelsToTwipsX(ButtonField(0).Width))
			
			If sButton2 = "" Then ButtonField(CType(0, Short)).Left = TwipsToPixelsX(1027) 'Center
		End If
		
		'Estimate the width that MsgBox needs
        iNeededWidth = Len(TT(sText))
		' The starting width is the length of TT's result for the text minus 10, assigned directly
		' as pixels. It replaces the width set above for the first button.
		iNeededWidth = iNeededWidth - 10
		Me.Width = iNeededWidth
		
		' Additional estimate
		' Use each visible button's width and the width between the buttons (120 twips)
		' and raise the form's width
		' Init button positions
		
		tmpCounter = 1 ' tmpCounter contains how many buttons were already processed
		
		'Buttons nur anzeigen, wenn welche vorliegen
		For vbLoopCounter = 1 To 4
			
            ' tmpCounter is one past the last shown button, so gaps in the captions are skipped.
            ' With captions in sButton1, sButton3 and sButton5, index 2 is placed 120 twips right
            ' of index 0, and index 4 is placed 120 twips right of index 2.
            If sButtons(vbLoopCounter) <> "" Then
                ' Init current button
                ButtonField.Load(CType(vbLoopCounter, System.Int16))
                ButtonField(CType(vbLoopCounter, Short)).Text = sButtons(vbLoopCounter) ' Set the buttun's caption
                ButtonField(CType(vbLoopCounter, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(tmpCounter - 1, Short)).Left) + PixelsToTwipsX(ButtonField(CType(tmpCounter - 1, Short)).Width) + 120)
                ButtonField(CType(vbLoopCounter, Short)).Visible = True
                ' Form's width
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(vbLoopCounter, Short)).Width) + 120)
                ' Next tmpCounter
                tmpCounter = vbLoopCounter + 1
            End If
		Next vbLoopCounter
		
		'iVisibleButtons
		iVisibleButtons = 0
		For vbLoopCounter2 = 1 To 4
            ' Counts the shown captions beyond the first, so the cases below run from 0 to 4.
            If sButtons(vbLoopCounter2) <> "" Then iVisibleButtons = iVisibleButtons + 1
		Next vbLoopCounter2
		
		' Each case widens the form by a multiple of the first button's width, then centers the
		' row. The first button's left edge is half of the form width minus the button widths, and
		' each following button comes after a fixed gap. For case 0, a 4000-twip form with a
		' 1200-twip button gives a left edge of (4000 - 1200) / 2 = 1400.
		Select Case iVisibleButtons '1,2,3,4 Buttons
			Case 0
				'The user has not specified any buttons => Init ok button
                AutoScroll = True
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) * 5 + 120)
                ButtonField(CType(0, Short)).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(ButtonField(CType(0, Short)).Width)) / 2)
			Case 1
				Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) * 4 + 120)
                ButtonField(CType(0, Short)).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(ButtonField(CType(0, Short)).Width) - PixelsToTwipsX(ButtonField(CType(1, Short)).Width)) / 2)
                ButtonField(CType(1, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(0, Short)).Left) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) + 120)
			Case 2
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) * 3)
                ButtonField(CType(0, Short)).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(ButtonField(CType(0, Short)).Width) - PixelsToTwipsX(ButtonField(CType(1, Short)).Width) - PixelsToTwipsX(ButtonField(CType(2, Short)).Width)) / 2)
                ButtonField(CType(1, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(0, Short)).Left) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) + 120)
                ButtonField(CType(2, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(1, Short)).Left) + PixelsToTwipsX(ButtonField(CType(1, Short)).Width) + 120)
			' With four buttons the gap is 240 twips instead of 120, and AutoScroll is switched on
			' as in case 0.
			Case 3
                AutoScroll = True
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) * 2)
                ButtonField(CType(0, Short)).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(ButtonField(CType(0, Short)).Width) - PixelsToTwipsX(ButtonField(CType(1, Short)).Width) - PixelsToTwipsX(ButtonField(CType(2, Short)).Width) - PixelsToTwipsX(ButtonField(CType(3, Short)).Width)) / 2)
                ButtonField(CType(1, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(0, Short)).Left) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) + 240)
                ButtonField(CType(2, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(1, Short)).Left) + PixelsToTwipsX(ButtonField(CType(1, Short)).Width) + 240)
                ButtonField(CType(3, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(2, Short)).Left) + PixelsToTwipsX(ButtonField(CType(2, Short)).Width) + 240)
			Case 4
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) - 240)
                ButtonField(CType(0, Short)).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(ButtonField(CType(0, Short)).Width) - PixelsToTwipsX(ButtonField(CType(1, Short)).Width) - PixelsToTwipsX(ButtonField(CType(2, Short)).Width) - PixelsToTwipsX(ButtonField(CType(3, Short)).Width) - PixelsToTwipsX(ButtonField(CType(4, Short)).Width) - 240) / 2)
                ButtonField(CType(1, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(0, Short)).Left) + PixelsToTwipsX(ButtonField(CType(0, Short)).Width) + 120)
                ButtonField(CType(2, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(1, Short)).Left) + PixelsToTwipsX(ButtonField(CType(1, Short)).Width) + 120)
                ButtonField(CType(3, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(2, Short)).Left) + PixelsToTwipsX(ButtonField(CType(2, Short)).Width) + 120)
                ButtonField(CType(4, Short)).Left = TwipsToPixelsX(PixelsToTwipsX(ButtonField(CType(3, Short)).Left) + PixelsToTwipsX(ButtonField(CType(3, Short)).Width) + 120)
		End Select

		'CheckBox Button sichtbar machen wenn ein Text übergeben wurde
		If Trim(sCheckButton) <> "" Then
			' Blank or whitespace-only captions leave the box untouched. The height and button
			' positions below use the same trimmed test.
			chkButtonField.Visible = True
            chkButtonField.Text = sCheckButton
		End If
		
		'Minimum width
        If PixelsToTwipsX(Me.Width) < 3510 Then Me.Width = TwipsToPixelsX(3510)
		
		' MsgBox - Text and height estimation
		' Init label
        MsgLabel.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - IIf(bIsIconVisible, PixelsToTwipsX(CriticalImage.Width) + 480, 240))
		' A label shorter than the icon is then raised to the icon height, so the height and the
		' button row worked out from MsgLabel.Height clear the icon.
		MsgLabel.Text = sText
		
		'Wenn Label kleiner als das CriticalImage
        If PixelsToTwipsY(MsgLabel.Height) < PixelsToTwipsY(CriticalImage.Height) Then MsgLabel.Height = CriticalImage.Height
		
		'Labelhöhe ist höher, als 11 Zeilen * 13 True Type Schrift
		Me.Height = TwipsToPixelsY(PixelsToTwipsY(MsgLabel.Height) + 360 + PixelsToTwipsY(ButtonField(CType(0, Short)).Height) + 360 + IIf(Trim(sCheckButton) <> "", PixelsToTwipsY(chkButtonField.Height), 0))
		
		'Position Buttons
        For tmpCounter = 0 To 4
            ' Every shown button gets the same top: the label height plus 240 twips, plus the
            ' check box height when a check caption was given. This leaves room for the check box
            ' above the row.
            If sButtons(tmpCounter) <> "" Then
                ButtonField(tmpCounter).Top = TwipsToPixelsY(PixelsToTwipsY(MsgLabel.Height) + 240 + IIf(Trim(sCheckButton) <> "", PixelsToTwipsY(chkButtonField.Height), 0))
            End If
        Next tmpCounter
		
		'CheckButton: sichtbarmachung ganz unten weil dort noch nicht die Gromma von ButtonOk bekannt ist (erst bei positionen von OK)
        chkButtonField.Top = TwipsToPixelsY(PixelsToTwipsY(ButtonField(CType(0, Short)).Top) - (PixelsToTwipsY(chkButtonField.Height) + 50))
		' The check box runs from its left edge across the form width less 250 twips, so long
		' captions are not cut at the label width.
		chkButtonField.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - 250) 'Halber Abstand zwischen Button
	End Sub
End Class
