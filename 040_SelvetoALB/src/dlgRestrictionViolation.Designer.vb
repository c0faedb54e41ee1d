<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRestrictionViolation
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
	Protected WithEvents cmdNo As System.Windows.Forms.Button
	Protected WithEvents cmdYes As System.Windows.Forms.Button
	Public WithEvents _lblerror_5 As System.Windows.Forms.Label
	Public WithEvents _imgerror_5 As System.Windows.Forms.PictureBox
	Public WithEvents _lblerror_8 As System.Windows.Forms.Label
	Public WithEvents _imgerror_8 As System.Windows.Forms.PictureBox
	Public WithEvents _lblerror_7 As System.Windows.Forms.Label
	Public WithEvents _lblerror_6 As System.Windows.Forms.Label
	Public WithEvents _lblerror_4 As System.Windows.Forms.Label
	Public WithEvents _lblerror_3 As System.Windows.Forms.Label
	Public WithEvents _lblerror_2 As System.Windows.Forms.Label
	Public WithEvents _lblerror_1 As System.Windows.Forms.Label
	Protected WithEvents lblDescription As System.Windows.Forms.Label
	Public WithEvents _imgerror_7 As System.Windows.Forms.PictureBox
	Public WithEvents _imgerror_6 As System.Windows.Forms.PictureBox
	Public WithEvents _imgerror_4 As System.Windows.Forms.PictureBox
	Public WithEvents _imgerror_3 As System.Windows.Forms.PictureBox
	Public WithEvents _imgerror_2 As System.Windows.Forms.PictureBox
	Protected WithEvents lblQuestion As System.Windows.Forms.Label
	Public WithEvents _imgerror_1 As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents imgerror As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents lblerror As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgRestrictionViolation))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdNo = New System.Windows.Forms.Button
		Me.cmdYes = New System.Windows.Forms.Button
		Me._lblerror_5 = New System.Windows.Forms.Label
		Me._imgerror_5 = New System.Windows.Forms.PictureBox
		Me._lblerror_8 = New System.Windows.Forms.Label
		Me._imgerror_8 = New System.Windows.Forms.PictureBox
		Me._lblerror_7 = New System.Windows.Forms.Label
		Me._lblerror_6 = New System.Windows.Forms.Label
		Me._lblerror_4 = New System.Windows.Forms.Label
		Me._lblerror_3 = New System.Windows.Forms.Label
		Me._lblerror_2 = New System.Windows.Forms.Label
		Me._lblerror_1 = New System.Windows.Forms.Label
		Me.lblDescription = New System.Windows.Forms.Label
		Me._imgerror_7 = New System.Windows.Forms.PictureBox
		Me._imgerror_6 = New System.Windows.Forms.PictureBox
		Me._imgerror_4 = New System.Windows.Forms.PictureBox
		Me._imgerror_3 = New System.Windows.Forms.PictureBox
		Me._imgerror_2 = New System.Windows.Forms.PictureBox
		Me.lblQuestion = New System.Windows.Forms.Label
		Me._imgerror_1 = New System.Windows.Forms.PictureBox
		Me.imgerror = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
		Me.lblerror = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		CType(Me._imgerror_5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgerror_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imgerror, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblerror, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdNo
		'
		Me.cmdNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdNo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNo.Location = New System.Drawing.Point(630, 386)
		Me.cmdNo.Name = "cmdNo"
		Me.cmdNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNo.Size = New System.Drawing.Size(75, 23)
		Me.cmdNo.TabIndex = 1
		Me.cmdNo.Text = "No"
		Me.cmdNo.UseVisualStyleBackColor = False
		'
		'cmdYes
		'
		Me.cmdYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdYes.BackColor = System.Drawing.SystemColors.Control
		Me.cmdYes.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdYes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdYes.Location = New System.Drawing.Point(549, 386)
		Me.cmdYes.Name = "cmdYes"
		Me.cmdYes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdYes.Size = New System.Drawing.Size(75, 23)
		Me.cmdYes.TabIndex = 0
		Me.cmdYes.Text = "Yes"
		Me.cmdYes.UseVisualStyleBackColor = False
		'
		'_lblerror_5
		'
		Me._lblerror_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_5.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_5.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_5, CType(5, Short))
		Me._lblerror_5.Location = New System.Drawing.Point(360, 238)
		Me._lblerror_5.Name = "_lblerror_5"
		Me._lblerror_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_5.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_5.TabIndex = 11
		Me._lblerror_5.Text = "Precedence Relation violated inside the workplace"
		Me._lblerror_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_5.Visible = False
		'
		'_imgerror_5
		'
		Me._imgerror_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_5.Image = CType(resources.GetObject("_imgerror_5.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_5, CType(5, Short))
		Me._imgerror_5.Location = New System.Drawing.Point(356, 154)
		Me._imgerror_5.Name = "_imgerror_5"
		Me._imgerror_5.Size = New System.Drawing.Size(80, 81)
		Me._imgerror_5.TabIndex = 12
		Me._imgerror_5.TabStop = False
		Me._imgerror_5.Visible = False
		'
		'_lblerror_8
		'
		Me._lblerror_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_8.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_8.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_8, CType(8, Short))
		Me._lblerror_8.Location = New System.Drawing.Point(620, 238)
		Me._lblerror_8.Name = "_lblerror_8"
		Me._lblerror_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_8.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_8.TabIndex = 10
		Me._lblerror_8.Text = "Wrong Height"
		Me._lblerror_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_8.Visible = False
		'
		'_imgerror_8
		'
		Me._imgerror_8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_8.Image = CType(resources.GetObject("_imgerror_8.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_8, CType(8, Short))
		Me._imgerror_8.Location = New System.Drawing.Point(612, 154)
		Me._imgerror_8.Name = "_imgerror_8"
		Me._imgerror_8.Size = New System.Drawing.Size(80, 80)
		Me._imgerror_8.TabIndex = 13
		Me._imgerror_8.TabStop = False
		Me._imgerror_8.Visible = False
		'
		'_lblerror_7
		'
		Me._lblerror_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_7.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_7.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_7, CType(7, Short))
		Me._lblerror_7.Location = New System.Drawing.Point(532, 238)
		Me._lblerror_7.Name = "_lblerror_7"
		Me._lblerror_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_7.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_7.TabIndex = 9
		Me._lblerror_7.Text = "Station blocked"
		Me._lblerror_7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_7.Visible = False
		'
		'_lblerror_6
		'
		Me._lblerror_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_6.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_6, CType(6, Short))
		Me._lblerror_6.Location = New System.Drawing.Point(436, 238)
		Me._lblerror_6.Name = "_lblerror_6"
		Me._lblerror_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_6.Size = New System.Drawing.Size(81, 69)
		Me._lblerror_6.TabIndex = 8
		Me._lblerror_6.Text = "Material cannot be placed"
		Me._lblerror_6.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_6.Visible = False
		'
		'_lblerror_4
		'
		Me._lblerror_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_4.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_4.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_4, CType(4, Short))
		Me._lblerror_4.Location = New System.Drawing.Point(272, 238)
		Me._lblerror_4.Name = "_lblerror_4"
		Me._lblerror_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_4.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_4.TabIndex = 7
		Me._lblerror_4.Text = "Precedence relations corrupted"
		Me._lblerror_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_4.Visible = False
		'
		'_lblerror_3
		'
		Me._lblerror_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_3.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_3.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_3, CType(3, Short))
		Me._lblerror_3.Location = New System.Drawing.Point(192, 238)
		Me._lblerror_3.Name = "_lblerror_3"
		Me._lblerror_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_3.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_3.TabIndex = 6
		Me._lblerror_3.Text = "Station linkage corrupted"
		Me._lblerror_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_3.Visible = False
		'
		'_lblerror_2
		'
		Me._lblerror_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_2.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_2, CType(2, Short))
		Me._lblerror_2.Location = New System.Drawing.Point(104, 238)
		Me._lblerror_2.Name = "_lblerror_2"
		Me._lblerror_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_2.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_2.TabIndex = 5
		Me._lblerror_2.Text = "Wrong area"
		Me._lblerror_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_2.Visible = False
		'
		'_lblerror_1
		'
		Me._lblerror_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._lblerror_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblerror_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblerror_1.ForeColor = System.Drawing.Color.Black
		Me.lblerror.SetIndex(Me._lblerror_1, CType(1, Short))
		Me._lblerror_1.Location = New System.Drawing.Point(8, 238)
		Me._lblerror_1.Name = "_lblerror_1"
		Me._lblerror_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblerror_1.Size = New System.Drawing.Size(73, 69)
		Me._lblerror_1.TabIndex = 4
		Me._lblerror_1.Text = "Wrong station type"
		Me._lblerror_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._lblerror_1.Visible = False
		'
		'lblDescription
		'
		Me.lblDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.ForeColor = System.Drawing.Color.Black
		Me.lblDescription.Location = New System.Drawing.Point(8, 8)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.Size = New System.Drawing.Size(697, 143)
		Me.lblDescription.TabIndex = 3
		Me.lblDescription.Text = "Moving this object leads to the following restriction violations:"
		'
		'_imgerror_7
		'
		Me._imgerror_7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_7.Image = CType(resources.GetObject("_imgerror_7.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_7, CType(7, Short))
		Me._imgerror_7.Location = New System.Drawing.Point(524, 154)
		Me._imgerror_7.Name = "_imgerror_7"
		Me._imgerror_7.Size = New System.Drawing.Size(80, 80)
		Me._imgerror_7.TabIndex = 14
		Me._imgerror_7.TabStop = False
		Me._imgerror_7.Visible = False
		'
		'_imgerror_6
		'
		Me._imgerror_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_6.Image = CType(resources.GetObject("_imgerror_6.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_6, CType(6, Short))
		Me._imgerror_6.Location = New System.Drawing.Point(436, 154)
		Me._imgerror_6.Name = "_imgerror_6"
		Me._imgerror_6.Size = New System.Drawing.Size(81, 81)
		Me._imgerror_6.TabIndex = 15
		Me._imgerror_6.TabStop = False
		Me._imgerror_6.Visible = False
		'
		'_imgerror_4
		'
		Me._imgerror_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_4.Image = CType(resources.GetObject("_imgerror_4.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_4, CType(4, Short))
		Me._imgerror_4.Location = New System.Drawing.Point(268, 154)
		Me._imgerror_4.Name = "_imgerror_4"
		Me._imgerror_4.Size = New System.Drawing.Size(80, 81)
		Me._imgerror_4.TabIndex = 16
		Me._imgerror_4.TabStop = False
		Me._imgerror_4.Visible = False
		'
		'_imgerror_3
		'
		Me._imgerror_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_3.Image = CType(resources.GetObject("_imgerror_3.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_3, CType(3, Short))
		Me._imgerror_3.Location = New System.Drawing.Point(184, 154)
		Me._imgerror_3.Name = "_imgerror_3"
		Me._imgerror_3.Size = New System.Drawing.Size(81, 80)
		Me._imgerror_3.TabIndex = 17
		Me._imgerror_3.TabStop = False
		Me._imgerror_3.Visible = False
		'
		'_imgerror_2
		'
		Me._imgerror_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_2.Image = CType(resources.GetObject("_imgerror_2.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_2, CType(2, Short))
		Me._imgerror_2.Location = New System.Drawing.Point(96, 154)
		Me._imgerror_2.Name = "_imgerror_2"
		Me._imgerror_2.Size = New System.Drawing.Size(81, 81)
		Me._imgerror_2.TabIndex = 18
		Me._imgerror_2.TabStop = False
		Me._imgerror_2.Visible = False
		'
		'lblQuestion
		'
		Me.lblQuestion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblQuestion.BackColor = System.Drawing.SystemColors.Control
		Me.lblQuestion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQuestion.ForeColor = System.Drawing.Color.Black
		Me.lblQuestion.Location = New System.Drawing.Point(8, 330)
		Me.lblQuestion.Name = "lblQuestion"
		Me.lblQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQuestion.Size = New System.Drawing.Size(697, 33)
		Me.lblQuestion.TabIndex = 2
		Me.lblQuestion.Text = "Do you want to shift this object anyway?"
		'
		'_imgerror_1
		'
		Me._imgerror_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._imgerror_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._imgerror_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgerror_1.Image = CType(resources.GetObject("_imgerror_1.Image"), System.Drawing.Image)
		Me.imgerror.SetIndex(Me._imgerror_1, CType(1, Short))
		Me._imgerror_1.Location = New System.Drawing.Point(8, 150)
		Me._imgerror_1.Name = "_imgerror_1"
		Me._imgerror_1.Size = New System.Drawing.Size(80, 80)
		Me._imgerror_1.TabIndex = 19
		Me._imgerror_1.TabStop = False
		Me._imgerror_1.Visible = False
		'
		'dlgRestrictionViolation
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(717, 421)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdNo)
		Me.Controls.Add(Me.cmdYes)
		Me.Controls.Add(Me._lblerror_5)
		Me.Controls.Add(Me._imgerror_5)
		Me.Controls.Add(Me._lblerror_8)
		Me.Controls.Add(Me._imgerror_8)
		Me.Controls.Add(Me._lblerror_7)
		Me.Controls.Add(Me._lblerror_6)
		Me.Controls.Add(Me._lblerror_4)
		Me.Controls.Add(Me._lblerror_3)
		Me.Controls.Add(Me._lblerror_2)
		Me.Controls.Add(Me._lblerror_1)
		Me.Controls.Add(Me.lblDescription)
		Me.Controls.Add(Me._imgerror_7)
		Me.Controls.Add(Me._imgerror_6)
		Me.Controls.Add(Me._imgerror_4)
		Me.Controls.Add(Me._imgerror_3)
		Me.Controls.Add(Me._imgerror_2)
		Me.Controls.Add(Me.lblQuestion)
		Me.Controls.Add(Me._imgerror_1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(748, 184)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgRestrictionViolation"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Restriction violation"
		CType(Me._imgerror_5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_8, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgerror_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.imgerror, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblerror, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
