<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmGroupOverview
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdclose As System.Windows.Forms.Button
    Public WithEvents cmdprint As System.Windows.Forms.Button
    Public WithEvents OLE1 As System.Windows.Forms.Label
    Public WithEvents OLE2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdclose = New System.Windows.Forms.Button
        Me.cmdprint = New System.Windows.Forms.Button
        Me.OLE1 = New System.Windows.Forms.Label
        Me.OLE2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdclose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdclose.Location = New System.Drawing.Point(608, 564)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdclose.Size = New System.Drawing.Size(85, 25)
        Me.cmdclose.TabIndex = 2
        Me.cmdclose.Text = "Close"
        Me.cmdclose.UseVisualStyleBackColor = False
        Me.cmdprint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdprint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdprint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdprint.Location = New System.Drawing.Point(516, 564)
        Me.cmdprint.Name = "cmdprint"
        Me.cmdprint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdprint.Size = New System.Drawing.Size(85, 25)
        Me.cmdprint.TabIndex = 1
        Me.cmdprint.Text = "Print"
        Me.cmdprint.UseVisualStyleBackColor = False
        Me.OLE1.BackColor = System.Drawing.Color.Red
        Me.OLE1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OLE1.Enabled = False
        Me.OLE1.ForeColor = System.Drawing.Color.Black
        Me.OLE1.Location = New System.Drawing.Point(0, 0)
        Me.OLE1.Name = "OLE1"
        Me.OLE1.Size = New System.Drawing.Size(689, 457)
        Me.OLE1.TabIndex = 0
        Me.OLE1.Text = "OLE1"
        Me.OLE2.BackColor = System.Drawing.Color.Red
        Me.OLE2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OLE2.Enabled = False
        Me.OLE2.ForeColor = System.Drawing.Color.Black
        Me.OLE2.Location = New System.Drawing.Point(8, 468)
        Me.OLE2.Name = "OLE2"
        Me.OLE2.Size = New System.Drawing.Size(689, 89)
        Me.OLE2.TabIndex = 3
        Me.OLE2.Text = "OLE2"
        Me.AcceptButton = Me.cmdclose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdclose
        Me.ClientSize = New System.Drawing.Size(700, 593)
        Me.Controls.Add(Me.cmdclose)
        Me.Controls.Add(Me.cmdprint)
        Me.Controls.Add(Me.OLE1)
        Me.Controls.Add(Me.OLE2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(113, 179)
        Me.MinimizeBox = False
        Me.Name = "frmGroupOverview"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Group overview"
        Me.ResumeLayout(False)
    End Sub
#End Region 
End Class
