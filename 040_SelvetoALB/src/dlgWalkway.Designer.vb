<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgWalkway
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
	Public WithEvents txtStartPos As System.Windows.Forms.TextBox
	Public WithEvents txtWalkSpeed As System.Windows.Forms.TextBox
	Public WithEvents txtWidth As System.Windows.Forms.TextBox
	Public WithEvents txtLength As System.Windows.Forms.TextBox
	Public WithEvents lblStartPos As System.Windows.Forms.Label
	Public WithEvents lblWalkSpeed As System.Windows.Forms.Label
	Public WithEvents lblWidth As System.Windows.Forms.Label
	Public WithEvents lblLength As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgWalkway))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtStartPos = New System.Windows.Forms.TextBox
        Me.txtWalkSpeed = New System.Windows.Forms.TextBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.lblStartPos = New System.Windows.Forms.Label
        Me.lblWalkSpeed = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'dlgWalkway
        '
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Walkways"
        Me.ClientSize = New System.Drawing.Size(320, 219)
        Me.Location = New System.Drawing.Point(336, 153)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "dlgWalkway"
        '
        'Frame1
        '
        Me.Frame1.Text = "Base data"
        Me.Frame1.Size = New System.Drawing.Size(317, 161)
        Me.Frame1.Location = New System.Drawing.Point(0, 8)
        Me.Frame1.TabIndex = 0
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Name = "Frame1"
        '
        'txtStartPos
        '
        Me.txtStartPos.AutoSize = False
        Me.txtStartPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtStartPos.Size = New System.Drawing.Size(41, 19)
        Me.txtStartPos.Location = New System.Drawing.Point(256, 96)
        Me.txtStartPos.MaxLength = 6
        Me.txtStartPos.TabIndex = 3
        Me.txtStartPos.Text = "0"
        Me.txtStartPos.AcceptsReturn = True
        Me.txtStartPos.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartPos.CausesValidation = True
        Me.txtStartPos.Enabled = True
        Me.txtStartPos.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartPos.HideSelection = True
        Me.txtStartPos.ReadOnly = False
        Me.txtStartPos.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartPos.MultiLine = False
        Me.txtStartPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStartPos.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtStartPos.TabStop = True
        Me.txtStartPos.Visible = True
        Me.txtStartPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStartPos.Name = "txtStartPos"
        '
        'txtWalkSpeed
        '
        Me.txtWalkSpeed.AutoSize = False
        Me.txtWalkSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtWalkSpeed.Size = New System.Drawing.Size(41, 19)
        Me.txtWalkSpeed.Location = New System.Drawing.Point(256, 120)
        Me.txtWalkSpeed.MaxLength = 5
        Me.txtWalkSpeed.TabIndex = 4
        Me.txtWalkSpeed.Text = "2"
        Me.txtWalkSpeed.AcceptsReturn = True
        Me.txtWalkSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.txtWalkSpeed.CausesValidation = True
        Me.txtWalkSpeed.Enabled = True
        Me.txtWalkSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWalkSpeed.HideSelection = True
        Me.txtWalkSpeed.ReadOnly = False
        Me.txtWalkSpeed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWalkSpeed.MultiLine = False
        Me.txtWalkSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWalkSpeed.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtWalkSpeed.TabStop = True
        Me.txtWalkSpeed.Visible = True
        Me.txtWalkSpeed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtWalkSpeed.Name = "txtWalkSpeed"
        '
        'txtWidth
        '
        Me.txtWidth.AutoSize = False
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtWidth.Size = New System.Drawing.Size(41, 19)
        Me.txtWidth.Location = New System.Drawing.Point(256, 56)
        Me.txtWidth.MaxLength = 5
        Me.txtWidth.TabIndex = 2
        Me.txtWidth.Text = "2500"
        Me.txtWidth.AcceptsReturn = True
        Me.txtWidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtWidth.CausesValidation = True
        Me.txtWidth.Enabled = True
        Me.txtWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWidth.HideSelection = True
        Me.txtWidth.ReadOnly = False
        Me.txtWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWidth.MultiLine = False
        Me.txtWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWidth.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtWidth.TabStop = True
        Me.txtWidth.Visible = True
        Me.txtWidth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtWidth.Name = "txtWidth"
        '
        'txtLength
        '
        Me.txtLength.AutoSize = False
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLength.Size = New System.Drawing.Size(41, 19)
        Me.txtLength.Location = New System.Drawing.Point(256, 32)
        Me.txtLength.MaxLength = 5
        Me.txtLength.TabIndex = 1
        Me.txtLength.Text = "5000"
        Me.txtLength.AcceptsReturn = True
        Me.txtLength.BackColor = System.Drawing.SystemColors.Window
        Me.txtLength.CausesValidation = True
        Me.txtLength.Enabled = True
        Me.txtLength.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLength.HideSelection = True
        Me.txtLength.ReadOnly = False
        Me.txtLength.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLength.MultiLine = False
        Me.txtLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLength.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtLength.TabStop = True
        Me.txtLength.Visible = True
        Me.txtLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtLength.Name = "txtLength"
        '
        'lblStartPos
        '
        Me.lblStartPos.Text = "Start position of body [mm]"
        Me.lblStartPos.Size = New System.Drawing.Size(172, 13)
        Me.lblStartPos.Location = New System.Drawing.Point(40, 96)
        Me.lblStartPos.TabIndex = 10
        Me.lblStartPos.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStartPos.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartPos.Enabled = True
        Me.lblStartPos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartPos.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartPos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartPos.UseMnemonic = True
        Me.lblStartPos.Visible = True
        Me.lblStartPos.AutoSize = True
        Me.lblStartPos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblStartPos.Name = "lblStartPos"
        '
        'lblWalkSpeed
        '
        Me.lblWalkSpeed.Text = "Walking speed [m/s]"
        Me.lblWalkSpeed.Size = New System.Drawing.Size(124, 13)
        Me.lblWalkSpeed.Location = New System.Drawing.Point(40, 120)
        Me.lblWalkSpeed.TabIndex = 9
        Me.lblWalkSpeed.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblWalkSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.lblWalkSpeed.Enabled = True
        Me.lblWalkSpeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWalkSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWalkSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWalkSpeed.UseMnemonic = True
        Me.lblWalkSpeed.Visible = True
        Me.lblWalkSpeed.AutoSize = True
        Me.lblWalkSpeed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblWalkSpeed.Name = "lblWalkSpeed"
        '
        'lblWidth
        '
        Me.lblWidth.Text = "Width of body [mm]"
        Me.lblWidth.Size = New System.Drawing.Size(124, 13)
        Me.lblWidth.Location = New System.Drawing.Point(40, 56)
        Me.lblWidth.TabIndex = 7
        Me.lblWidth.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblWidth.BackColor = System.Drawing.SystemColors.Control
        Me.lblWidth.Enabled = True
        Me.lblWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWidth.UseMnemonic = True
        Me.lblWidth.Visible = True
        Me.lblWidth.AutoSize = True
        Me.lblWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblWidth.Name = "lblWidth"
        '
        'lblLength
        '
        Me.lblLength.Text = "Length of body [mm]"
        Me.lblLength.Size = New System.Drawing.Size(127, 13)
        Me.lblLength.Location = New System.Drawing.Point(40, 32)
        Me.lblLength.TabIndex = 5
        Me.lblLength.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblLength.BackColor = System.Drawing.SystemColors.Control
        Me.lblLength.Enabled = True
        Me.lblLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLength.UseMnemonic = True
        Me.lblLength.Visible = True
        Me.lblLength.AutoSize = True
        Me.lblLength.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLength.Name = "lblLength"
        '
        'cmdOk
        '
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOk.Text = "&OK"
        Me.AcceptButton = Me.cmdOk
        Me.cmdOk.Size = New System.Drawing.Size(77, 25)
        Me.cmdOk.Location = New System.Drawing.Point(156, 184)
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.CausesValidation = True
        Me.cmdOk.Enabled = True
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.TabStop = True
        Me.cmdOk.Name = "cmdOk"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.Cancel_Button
        Me.Cancel_Button.Text = "&Cancel"
        Me.Cancel_Button.Size = New System.Drawing.Size(77, 25)
        Me.Cancel_Button.Location = New System.Drawing.Point(240, 184)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.CausesValidation = True
        Me.Cancel_Button.Enabled = True
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel_Button.TabStop = True
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Controls.Add(Frame1)
        Me.Controls.Add(cmdOk)
        Me.Controls.Add(Cancel_Button)
        Me.Frame1.Controls.Add(txtStartPos)
        Me.Frame1.Controls.Add(txtWalkSpeed)
        Me.Frame1.Controls.Add(txtWidth)
        Me.Frame1.Controls.Add(txtLength)
        Me.Frame1.Controls.Add(lblStartPos)
        Me.Frame1.Controls.Add(lblWalkSpeed)
        Me.Frame1.Controls.Add(lblWidth)
        Me.Frame1.Controls.Add(lblLength)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
