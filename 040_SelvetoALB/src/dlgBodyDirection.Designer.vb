<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgBodyDirection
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
	Public WithEvents _OptBodyDirection_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBodyDirection_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBodyDirection_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBodyDirection_3 As System.Windows.Forms.RadioButton
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents Image3 As System.Windows.Forms.PictureBox
	Public WithEvents Image4 As System.Windows.Forms.PictureBox
	Public WithEvents fraFrame As System.Windows.Forms.GroupBox
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	'****************************************************************************
	'Any object declared WithEvents must be public. Do not use a Dim statement.
	'****************************************************************************
	'UPGRADE_WARNING: Event OKButton.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	'UPGRADE_WARNING: Event Cancel_Button.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Image5 As System.Windows.Forms.PictureBox
	Public WithEvents OptBodyDirection As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBodyDirection))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraFrame = New System.Windows.Forms.GroupBox()
		Me._OptBodyDirection_0 = New System.Windows.Forms.RadioButton()
		Me._OptBodyDirection_1 = New System.Windows.Forms.RadioButton()
		Me._OptBodyDirection_2 = New System.Windows.Forms.RadioButton()
		Me._OptBodyDirection_3 = New System.Windows.Forms.RadioButton()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Image1 = New System.Windows.Forms.PictureBox()
		Me.Image2 = New System.Windows.Forms.PictureBox()
		Me.Image3 = New System.Windows.Forms.PictureBox()
		Me.Image4 = New System.Windows.Forms.PictureBox()
		Me.Cancel_Button = New System.Windows.Forms.Button()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Image5 = New System.Windows.Forms.PictureBox()
		Me.OptBodyDirection = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fraFrame.SuspendLayout()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OptBodyDirection, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraFrame
		'
		Me.fraFrame.BackColor = System.Drawing.SystemColors.Control
		Me.fraFrame.Controls.Add(Me._OptBodyDirection_0)
		Me.fraFrame.Controls.Add(Me._OptBodyDirection_1)
		Me.fraFrame.Controls.Add(Me._OptBodyDirection_2)
		Me.fraFrame.Controls.Add(Me._OptBodyDirection_3)
		Me.fraFrame.Controls.Add(Me.Label6)
		Me.fraFrame.Controls.Add(Me.Label7)
		Me.fraFrame.Controls.Add(Me.Label8)
		Me.fraFrame.Controls.Add(Me.Label9)
		Me.fraFrame.Controls.Add(Me.Image1)
		Me.fraFrame.Controls.Add(Me.Image2)
		Me.fraFrame.Controls.Add(Me.Image3)
		Me.fraFrame.Controls.Add(Me.Image4)
		Me.fraFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraFrame.Location = New System.Drawing.Point(8, 36)
		Me.fraFrame.Name = "fraFrame"
		Me.fraFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraFrame.Size = New System.Drawing.Size(317, 257)
		Me.fraFrame.TabIndex = 6
		Me.fraFrame.TabStop = False
		Me.fraFrame.Text = "Body Position"
		'
		'_OptBodyDirection_0
		'
		Me._OptBodyDirection_0.BackColor = System.Drawing.SystemColors.Control
		Me._OptBodyDirection_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBodyDirection_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBodyDirection.SetIndex(Me._OptBodyDirection_0, CType(0, Short))
		Me._OptBodyDirection_0.Location = New System.Drawing.Point(12, 20)
		Me._OptBodyDirection_0.Name = "_OptBodyDirection_0"
		Me._OptBodyDirection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBodyDirection_0.Size = New System.Drawing.Size(18, 25)
		Me._OptBodyDirection_0.TabIndex = 2
		Me._OptBodyDirection_0.TabStop = True
		Me._OptBodyDirection_0.UseVisualStyleBackColor = False
		'
		'_OptBodyDirection_1
		'
		Me._OptBodyDirection_1.BackColor = System.Drawing.SystemColors.Control
		Me._OptBodyDirection_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBodyDirection_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBodyDirection.SetIndex(Me._OptBodyDirection_1, CType(1, Short))
		Me._OptBodyDirection_1.Location = New System.Drawing.Point(12, 80)
		Me._OptBodyDirection_1.Name = "_OptBodyDirection_1"
		Me._OptBodyDirection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBodyDirection_1.Size = New System.Drawing.Size(20, 21)
		Me._OptBodyDirection_1.TabIndex = 3
		Me._OptBodyDirection_1.TabStop = True
		Me._OptBodyDirection_1.UseVisualStyleBackColor = False
		'
		'_OptBodyDirection_2
		'
		Me._OptBodyDirection_2.BackColor = System.Drawing.SystemColors.Control
		Me._OptBodyDirection_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBodyDirection_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBodyDirection.SetIndex(Me._OptBodyDirection_2, CType(2, Short))
		Me._OptBodyDirection_2.Location = New System.Drawing.Point(12, 140)
		Me._OptBodyDirection_2.Name = "_OptBodyDirection_2"
		Me._OptBodyDirection_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBodyDirection_2.Size = New System.Drawing.Size(18, 18)
		Me._OptBodyDirection_2.TabIndex = 4
		Me._OptBodyDirection_2.TabStop = True
		Me._OptBodyDirection_2.UseVisualStyleBackColor = False
		'
		'_OptBodyDirection_3
		'
		Me._OptBodyDirection_3.BackColor = System.Drawing.SystemColors.Control
		Me._OptBodyDirection_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBodyDirection_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBodyDirection.SetIndex(Me._OptBodyDirection_3, CType(3, Short))
		Me._OptBodyDirection_3.Location = New System.Drawing.Point(12, 200)
		Me._OptBodyDirection_3.Name = "_OptBodyDirection_3"
		Me._OptBodyDirection_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBodyDirection_3.Size = New System.Drawing.Size(14, 18)
		Me._OptBodyDirection_3.TabIndex = 5
		Me._OptBodyDirection_3.TabStop = True
		Me._OptBodyDirection_3.UseVisualStyleBackColor = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(101, 20)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(200, 30)
		Me.Label6.TabIndex = 10
		Me.Label6.Text = "Body along forward to body direction"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(101, 80)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(204, 30)
		Me.Label7.TabIndex = 9
		Me.Label7.Text = "Body along backward to body direction"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(96, 136)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(209, 40)
		Me.Label8.TabIndex = 8
		Me.Label8.Text = "Lateral position  -  right justified to escapement direction"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(96, 200)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(209, 40)
		Me.Label9.TabIndex = 7
		Me.Label9.Text = "Lateral position  -  left justified to escapement direction"
		'
		'Image1
		'
		Me.Image1.BackColor = System.Drawing.SystemColors.Control
		Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
		Me.Image1.Location = New System.Drawing.Point(36, 16)
		Me.Image1.Name = "Image1"
		Me.Image1.Size = New System.Drawing.Size(61, 39)
		Me.Image1.TabIndex = 11
		Me.Image1.TabStop = False
		'
		'Image2
		'
		Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
		Me.Image2.Location = New System.Drawing.Point(32, 72)
		Me.Image2.Name = "Image2"
		Me.Image2.Size = New System.Drawing.Size(60, 39)
		Me.Image2.TabIndex = 12
		Me.Image2.TabStop = False
		'
		'Image3
		'
		Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
		Me.Image3.Location = New System.Drawing.Point(48, 120)
		Me.Image3.Name = "Image3"
		Me.Image3.Size = New System.Drawing.Size(39, 56)
		Me.Image3.TabIndex = 13
		Me.Image3.TabStop = False
		'
		'Image4
		'
		Me.Image4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image4.Image = CType(resources.GetObject("Image4.Image"), System.Drawing.Image)
		Me.Image4.Location = New System.Drawing.Point(48, 184)
		Me.Image4.Name = "Image4"
		Me.Image4.Size = New System.Drawing.Size(40, 57)
		Me.Image4.TabIndex = 14
		Me.Image4.TabStop = False
		'
		'Cancel_Button
		'
		Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
		Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cancel_Button.Location = New System.Drawing.Point(256, 304)
		Me.Cancel_Button.Name = "Cancel_Button"
		Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
		Me.Cancel_Button.TabIndex = 1
		Me.Cancel_Button.Text = "&Cancel"
		Me.Cancel_Button.UseVisualStyleBackColor = False
		'
		'OKButton
		'
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Location = New System.Drawing.Point(184, 304)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OKButton.Size = New System.Drawing.Size(67, 25)
		Me.OKButton.TabIndex = 0
		Me.OKButton.Text = "&OK"
		Me.OKButton.UseVisualStyleBackColor = False
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(12, 8)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(93, 13)
		Me.Label5.TabIndex = 11
		Me.Label5.Text = "Escapement Direction:"
		'
		'Image5
		'
		Me.Image5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image5.Image = CType(resources.GetObject("Image5.Image"), System.Drawing.Image)
		Me.Image5.Location = New System.Drawing.Point(144, 3)
		Me.Image5.Name = "Image5"
		Me.Image5.Size = New System.Drawing.Size(127, 28)
		Me.Image5.TabIndex = 12
		Me.Image5.TabStop = False
		'
		'dlgBodyDirection
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(331, 335)
		Me.Controls.Add(Me.fraFrame)
		Me.Controls.Add(Me.Cancel_Button)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Image5)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(407, 56)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgBodyDirection"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Body Alignment"
		Me.fraFrame.ResumeLayout(False)
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OptBodyDirection, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
