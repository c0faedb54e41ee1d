''' <summary>
''' Progress window of C_App.ShowProgress and SetActualProgress: a title (Text), the count of
''' steps (lblAnzAVOs), two lines of text (Label1, Label2) and the bar (prbAVOs).
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Class dlgProgress
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run here before any caller touches the controls, because the public
    ''' control fields stay Nothing until it creates them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose, not on the finalizer path.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The controls are Public, so callers set the bar and the labels directly.
    ''' </summary>
    Public WithEvents prbAVOs As System.Windows.Forms.ProgressBar
    Public WithEvents lblAnzAVOs As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.prbAVOs = New System.Windows.Forms.ProgressBar
        Me.lblAnzAVOs = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 20)
        '
        'lblAnzAVOs
        '
        Me.lblAnzAVOs.Location = New System.Drawing.Point(318, 12)
        Me.lblAnzAVOs.Name = "lblAnzAVOs"
        Me.lblAnzAVOs.Size = New System.Drawing.Size(60, 20)
        Me.lblAnzAVOs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prbAVOs
        '
        Me.prbAVOs.Location = New System.Drawing.Point(12, 40)
        Me.prbAVOs.Name = "prbAVOs"
        Me.prbAVOs.Size = New System.Drawing.Size(366, 20)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(366, 20)
        '
        'dlgProgress
        '
        Me.ClientSize = New System.Drawing.Size(390, 100)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAnzAVOs)
        Me.Controls.Add(Me.prbAVOs)
        Me.Controls.Add(Me.Label2)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "dlgProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub

End Class
