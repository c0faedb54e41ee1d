Imports System.Reflection
Imports System.Windows.Forms
Imports Selveto.ALB

' The child programs and the windows of the tests share one X display, and the drag tests move the X mouse: one test at a time
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Entry point of this assembly when StartTests runs it as a child process: it runs the program's own Sub Main
''' (modMain.Main) with the child's command line and environment. Every message box the program opens is written to
''' the output ("MSGBOX text") and answered with its default button. Once the start has ended in the main window with
''' the Balancing 2D view, the view is written out ("VIEW ...", "PROCESSLIST ...") and Project > Exit is clicked.
''' The program ends the process itself (its End statement). A job before Exit, from the environment:
''' PROGRAMRUN_MOVES ("P1=S1W1 P2=S1W2") drags each process onto its workplace, PROGRAMRUN_CLICK names a main-window
''' menu item that is then clicked ("item>check box": in the dialog it opens, the check box and then OK). With PROGRAMRUN_E5JOB the child runs that job of E5ModeTests instead of Sub Main.
''' </summary>
Module ProgramRun

    Private m_bExitClicked As Boolean
    Private m_bDialogDone As Boolean
    ' the texts of the message boxes answered so far
    Friend colMessages As New List(Of String)

    Sub Main()
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, AddressOf Watch
        oTimer.Start()
        If Environment.GetEnvironmentVariable("PROGRAMRUN_E5JOB") <> "" Then
            m_bExitClicked = True
            E5ModeTests.RunJob(Environment.GetEnvironmentVariable("PROGRAMRUN_E5JOB"))
        Else
            modMain.Main()
        End If
    End Sub

    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        Dim colForms As New List(Of Form)
        For Each oForm As Form In Application.OpenForms
            colForms.Add(oForm)
        Next
        For Each oForm As Form In colForms
            If oForm.GetType().Name = "MessageBoxForm" Then
                Dim sText As String = CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm))
                Console.WriteLine("MSGBOX " & sText.Replace(vbCr, " ").Replace(vbLf, " "))
                colMessages.Add(sText)
                ' PROGRAMRUN_ANSWER names another button to click
                Dim sAnswer As String = Environment.GetEnvironmentVariable("PROGRAMRUN_ANSWER") & ""
                Dim oButton As Button = oForm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = sAnswer)
                If oButton Is Nothing Then oForm.AcceptButton.PerformClick() Else oButton.PerformClick()
                Return
            End If
        Next
        ' PROGRAMRUN_CLICK "item>check box": the check box of the dialog the item opened is clicked, then OK (after this tick)
        Dim sControl As String = (Environment.GetEnvironmentVariable("PROGRAMRUN_CLICK") & ">").Split(">"c)(1)
        Dim oDialog As Form = colForms.FirstOrDefault(Function(f) f.Visible And f.Modal)
        If sControl <> "" And oDialog IsNot Nothing And Not m_bDialogDone Then
            m_bDialogDone = True
            oDialog.BeginInvoke(New MethodInvoker(Sub()
                                                      Dim oBox As CheckBox = CType(oDialog.Controls.Find(sControl, True)(0), CheckBox)
                                                      oBox.CheckState = If(oBox.Checked, CheckState.Unchecked, CheckState.Checked)
                                                      oDialog.AcceptButton.PerformClick()
                                                  End Sub))
        End If
        ' the start has ended: the message loop of Sub Main runs, and only the main window and its views are open
        If m_bExitClicked OrElse Not Application.MessageLoop Then Return
        For Each oForm As Form In colForms
            If oForm.Visible And Not oForm Is oCApp.frmmain And Not oForm.IsMdiChild Then Return
        Next
        If Not oCV_Balancing.Visible Then Return
        m_bExitClicked = True
        Console.WriteLine("VIEW " & oCV_Balancing.oForm.Text & ": " & String.Join("|", ViewTexts()))
        Console.WriteLine("PROCESSLIST " & oCV_ProcList.oForm.Text & ": " & oCV_ProcList.oForm.lvProcesses.Items.Count)
        ' after this tick: a message box opened inside the tick would stop the timer
        oCApp.frmmain.BeginInvoke(New MethodInvoker(AddressOf RunJobAndExit))
    End Sub

    ' In the test: the child's output lines into colLines until its end, then the child's end. A message box that comes
    ' back without end (Mono's reports of X11 errors are no message), or a child that writes nothing for two minutes,
    ' ends the child and fails the test with its output.
    Friend Sub ReadToEnd(ByVal oProcess As Process, ByVal colLines As List(Of String))
        Dim lMessages As Integer
        Do
            Dim oLine As Threading.Tasks.Task(Of String) = oProcess.StandardOutput.ReadLineAsync()
            If Not oLine.Wait(120000) Then oProcess.Kill() : Xunit.Assert.True(False, "the program did not end" & vbLf & String.Join(vbLf, colLines))
            If oLine.Result Is Nothing Then Exit Do
            colLines.Add(oLine.Result)
            If oLine.Result.StartsWith("MSGBOX") Then lMessages += 1
            If lMessages > 500 Then oProcess.Kill() : Xunit.Assert.True(False, String.Join(vbLf, colLines.Skip(490)))
        Loop
        Xunit.Assert.True(oProcess.WaitForExit(120000), "the program did not end")
    End Sub

    ' The texts of the Balancing 2D view's nodes
    Friend Function ViewTexts() As List(Of String)
        Dim colTexts As New List(Of String)
        For Each oNode As Lassalle.Flow.Node In oCV_Balancing.oAddFlowALB.Nodes
            If Not String.IsNullOrEmpty(oNode.Text) Then colTexts.Add(oNode.Text.Trim())
        Next
        Return colTexts
    End Function

    Private Sub RunJobAndExit()
        For Each sMove As String In (Environment.GetEnvironmentVariable("PROGRAMRUN_MOVES") & "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim oAction As New CD_Action
            oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCDAta.colProductVariant(1).GetProcessFromRealOID(sMove.Split("="c)(0)), oCDAta.oLine.GetWorkplaceFromRealOID(sMove.Split("="c)(1)), -1)
            oCViewController.Modify(oAction)
        Next
        Dim sClick As String = Environment.GetEnvironmentVariable("PROGRAMRUN_CLICK")
        If sClick <> "" Then CallByName(oCApp.frmmain, sClick.Split(">"c)(0), CallType.Get).PerformClick()
        oCApp.frmmain.mnuBeenden.PerformClick()
    End Sub

End Module
