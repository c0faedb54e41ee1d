<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgNumberOfWorkers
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
	Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
	Public WithEvents picStandardWorkArea As System.Windows.Forms.PictureBox
	Public WithEvents cmbWrkNr As System.Windows.Forms.ComboBox
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Option1 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgNumberOfWorkers))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._Option1_1 = New System.Windows.Forms.RadioButton
		Me._Option1_0 = New System.Windows.Forms.RadioButton
		Me.picStandardWorkArea = New System.Windows.Forms.PictureBox
		Me.cmbWrkNr = New System.Windows.Forms.ComboBox
		Me.Cancel_Button = New System.Windows.Forms.Button
		Me.OKButton = New System.Windows.Forms.Button
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Option1 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		CType(Me.picStandardWorkArea, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Option1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_Option1_1
		'
		Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_1.ForeColor = System.Drawing.Color.Black
		Me.Option1.SetIndex(Me._Option1_1, CType(1, Short))
		Me._Option1_1.Location = New System.Drawing.Point(12, 336)
		Me._Option1_1.Name = "_Option1_1"
		Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_1.Size = New System.Drawing.Size(209, 21)
		Me._Option1_1.TabIndex = 2
		Me._Option1_1.TabStop = True
		Me._Option1_1.Text = "User defined"
		Me._Option1_1.UseVisualStyleBackColor = False
		'
		'_Option1_0
		'
		Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Option1_0.Checked = True
		Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option1_0.ForeColor = System.Drawing.Color.Black
		Me.Option1.SetIndex(Me._Option1_0, CType(0, Short))
		Me._Option1_0.Location = New System.Drawing.Point(12, 104)
		Me._Option1_0.Name = "_Option1_0"
		Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option1_0.Size = New System.Drawing.Size(213, 21)
		Me._Option1_0.TabIndex = 1
		Me._Option1_0.TabStop = True
		Me._Option1_0.Text = "Default"
		Me._Option1_0.UseVisualStyleBackColor = False
		'
		'picStandardWorkArea
		'
		Me.picStandardWorkArea.BackColor = System.Drawing.SystemColors.Control
		Me.picStandardWorkArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picStandardWorkArea.Cursor = System.Windows.Forms.Cursors.Default
		Me.picStandardWorkArea.ForeColor = System.Drawing.Color.Black
		Me.picStandardWorkArea.InitialImage = CType(resources.GetObject("picStandardWorkArea.InitialImage"), System.Drawing.Image)
		Me.picStandardWorkArea.Location = New System.Drawing.Point(28, 132)
		Me.picStandardWorkArea.Name = "picStandardWorkArea"
		Me.picStandardWorkArea.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picStandardWorkArea.Size = New System.Drawing.Size(246, 186)
		Me.picStandardWorkArea.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picStandardWorkArea.TabIndex = 5
		Me.picStandardWorkArea.TabStop = False
		'
		'cmbWrkNr
		'
		Me.cmbWrkNr.BackColor = System.Drawing.SystemColors.Control
		Me.cmbWrkNr.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbWrkNr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbWrkNr.ForeColor = System.Drawing.Color.Black
		Me.cmbWrkNr.Location = New System.Drawing.Point(176, 40)
		Me.cmbWrkNr.Name = "cmbWrkNr"
		Me.cmbWrkNr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbWrkNr.Size = New System.Drawing.Size(45, 21)
		Me.cmbWrkNr.TabIndex = 0
		'
		'Cancel_Button
		'
		Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
		Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cancel_Button.Location = New System.Drawing.Point(264, 384)
		Me.Cancel_Button.Name = "Cancel_Button"
		Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
		Me.Cancel_Button.TabIndex = 4
		Me.Cancel_Button.Text = "Cancel"
		Me.Cancel_Button.UseVisualStyleBackColor = False
		'
		'OKButton
		'
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Location = New System.Drawing.Point(192, 384)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OKButton.Size = New System.Drawing.Size(67, 25)
		Me.OKButton.TabIndex = 3
		Me.OKButton.Text = "OK"
		Me.OKButton.UseVisualStyleBackColor = False
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.Black
		Me.Label3.Location = New System.Drawing.Point(12, 88)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(173, 13)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Define workplace layout"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.Black
		Me.Label2.Location = New System.Drawing.Point(12, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(169, 13)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "1. Define number of workplaces"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.Black
		Me.Label1.Location = New System.Drawing.Point(12, 44)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(158, 17)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Number of workplaces:"
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "Copy of wpc1.gif")
		Me.ImageList1.Images.SetKeyName(1, "Copy of wpc2.gif")
		Me.ImageList1.Images.SetKeyName(2, "Copy of wpc3.gif")
		Me.ImageList1.Images.SetKeyName(3, "Copy of wpc4.gif")
		Me.ImageList1.Images.SetKeyName(4, "Copy of wpc5.gif")
		Me.ImageList1.Images.SetKeyName(5, "Copy of wpc50.gif")
		'
		'dlgNumberOfWorkers
		'
		Me.AcceptButton = Me.OKButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Cancel_Button
		Me.ClientSize = New System.Drawing.Size(337, 415)
		Me.Controls.Add(Me._Option1_1)
		Me.Controls.Add(Me._Option1_0)
		Me.Controls.Add(Me.picStandardWorkArea)
		Me.Controls.Add(Me.cmbWrkNr)
		Me.Controls.Add(Me.Cancel_Button)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(455, 221)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgNumberOfWorkers"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Define number of workplaces"
		CType(Me.picStandardWorkArea, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Option1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
#End Region 
End Class
