''' <summary>
''' About box of Help > About and of Shift+Alt+right click on the toolbar: product, version and
''' copyright from the assembly, closed with OK.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Class dlgAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The word "About" is translated through TT so the caption follows the current language,
        ' while the title is taken unchanged from the assembly.
        Me.Text = TT("About") & " " & My.Application.Info.Title
        ' This has to run after InitializeComponent, which creates lblInfo. The three parts are
        ' joined with vbCrLf, so each appears on its own line.
        lblInfo.Text = My.Application.Info.ProductName & vbCrLf & _
                       TT("Version") & " " & My.Application.Info.Version.ToString & vbCrLf & _
                       My.Application.Info.Copyright
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents cmdOk As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(300, 60)
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(237, 80)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 23)
        Me.cmdOk.Text = "OK"
        '
        'dlgAbout
        '
        Me.AcceptButton = Me.cmdOk
        Me.ClientSize = New System.Drawing.Size(324, 115)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

End Class
