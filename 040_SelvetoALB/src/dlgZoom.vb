' Lets the user pick a zoom percentage on a horizontal scroll bar and applies it to the view
' behind the active window. On activation the dialog reads the active MDI child's zoom factor,
' turns it into a percentage and fits it into the bar's reachable range. Scrolling mirrors the
' value into the text box, and OK divides it by 100 and passes it to the matching view's
' SetScrollZoom. Cancel only hides the form, so the instance and its settings stay for the next
' use.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class dlgZoom

	Private m_oCallingView As Object
	Private m_ParentForm As System.Windows.Forms.Form
	
    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
		Me.Hide()
	End Sub
	
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim Index As Short = cmdOk.GetIndex(eventSender)
		Dim ProcName As String = "dlgZoom.cmdOk_Click"
		
        ' The caption is checked first, so the precedence graph is zoomed whenever the dialog
        ' carries that title, even with no MDI child open.
        If Me.Text = TT("Representation size of Precedence Graph") Then
            ' Dividing by 100 turns the percentage back into a factor, e.g. 150 becomes 1.5.
            oCV_ProcGraph.SetScrollZoom(-10000, -10000, hsbGroesse.Value / 100)
        ElseIf Not IsNothing(oCApp.frmmain.ActiveMdiChild) Then
            If oCApp.frmmain.ActiveMdiChild.Name = "frmBalancing2D" Then
                oCV_Balancing.SetScrollZoom(-10000, -10000, hsbGroesse.Value / 100, 0)
            ElseIf oCApp.frmmain.ActiveMdiChild.Name = "frmWalkway2D" Then
                oCV_Walkway2D.SetScrollZoom(-10000, -10000, hsbGroesse.Value / 100, 0)
            End If
        End If

        ' Index 0 closes the dialog. Any other index keeps it open for further tries and relabels
        ' the cancel button, since the zoom has already been applied.
        If Index = 0 Then
            Me.Hide()
        Else  '  <cmdOK> endig geändert in <Close>
            cmdAbbruch.Text = TT("Cl&ose")
        End If
	End Sub
	
    Private Sub dlgZoom_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Try

            If IsNothing(oCApp.frmmain.ActiveMdiChild) Then Exit Sub

            Dim ZoomMax, iZoom As Integer

            ' A scroll bar can only reach Maximum minus LargeChange plus 1, e.g. Maximum 509 with
            ' LargeChange 10 gives 500.
            ZoomMax = hsbGroesse.Maximum - hsbGroesse.LargeChange + 1

            Select Case oCApp.frmmain.ActiveMdiChild.Name
                Case "frmBalancing2D"

                    ' Assigning to an Integer rounds the scaled factor, so 1.25 becomes 125.
                    iZoom = (CType(oCApp.frmmain.ActiveMdiChild, frmBalancing2D).ZoomFaktor * 100)
                    If iZoom > ZoomMax Then
                        iZoom = ZoomMax
                    ElseIf iZoom = 0 Then
                        iZoom = 100
                    ElseIf iZoom < hsbGroesse.Minimum Then
                        hsbGroesse.Minimum = iZoom
                    End If
                    hsbGroesse.Value = iZoom

                Case "frmProcessGraph"
                    iZoom = (CType(oCApp.frmmain.ActiveMdiChild, frmProcessGraph).ZoomFaktor * 100)
                    If iZoom > ZoomMax Then
                        iZoom = ZoomMax
                    ElseIf iZoom = 0 Then
                        iZoom = 100
                    ElseIf iZoom < hsbGroesse.Minimum Then
                        hsbGroesse.Minimum = iZoom
                    End If
                    hsbGroesse.Value = iZoom

                Case "frmWalkway2D"

                    iZoom = (CType(oCApp.frmmain.ActiveMdiChild, frmWalkway2D).ZoomFaktor * 100)
                    If iZoom > ZoomMax Then
                        iZoom = ZoomMax
                    ElseIf iZoom = 0 Then
                        iZoom = 100
                    ElseIf iZoom < hsbGroesse.Minimum Then
                        hsbGroesse.Minimum = iZoom
                    End If
                    hsbGroesse.Value = iZoom

            End Select
        Catch exp As Exception
            ' Errors are reported to the user and not rethrown, so activation goes on.
            gReportErrorEx(exp, False, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub dlgZoom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ProcName As String = "frmAnsicht.Form_Load"
        oCApp.gCenterForm(Me)
        TW(Me, ToolTip1)
    End Sub
	
    Private Sub hsbGroesse_Change(ByVal newScrollValue As Integer)

        Dim ProcName As String = "frmAnsicht.hsbGroesse_Change"

        ' Str puts a leading space before non-negative numbers, giving " 150 %".
        txtGroesse.Text = Str(newScrollValue) & " %"

    End Sub

    Private Sub hsbGroesse_ThumbTrack(ByVal newScrollValue As Integer)

        Dim ProcName As String = "frmAnsicht.hsbGroesse_Scroll"

        hsbGroesse_Change(newScrollValue)

    End Sub


    ''' <summary>
    ''' Only thumb dragging and the end of a scroll update the text here; other changes reach the
    ''' text box through ValueChanged.
    ''' </summary>
    Private Sub hsbGroesse_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles hsbGroesse.Scroll
        Dim oItem As System.Windows.Forms.ScrollEventType = eventArgs.Type

        If oItem = System.Windows.Forms.ScrollEventType.ThumbTrack Then

            hsbGroesse_ThumbTrack(eventArgs.NewValue)

        ElseIf oItem = System.Windows.Forms.ScrollEventType.EndScroll Then

            hsbGroesse_Change(eventArgs.NewValue)

        End If
    End Sub


    Friend Property frmmainView() As System.Windows.Forms.Form
        Get
            Return m_ParentForm
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_ParentForm = Value
        End Set
    End Property
	


    Private Sub hsbGroesse_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hsbGroesse.ValueChanged

        Dim ProcName As String = "frmAnsicht.hsbGroesse_ValueChanged"

        ' The value is read late-bound from sender, which compiles only because Option Strict is
        ' off.
        txtGroesse.Text = Str(sender.value) & " %"
    End Sub
End Class
