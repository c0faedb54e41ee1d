<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCustomerWorkareas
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
	Public WithEvents fraColor As System.Windows.Forms.TextBox
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents _chkBody_0 As System.Windows.Forms.CheckBox
	Public WithEvents txtWorkareaname As System.Windows.Forms.TextBox
	Public WithEvents cmdcolor As System.Windows.Forms.Button
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblCurTimes As System.Windows.Forms.Label
	Public WithEvents LblWANumber As System.Windows.Forms.Label
	Public WithEvents imgBodyPoints As System.Windows.Forms.PictureBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblcolor As System.Windows.Forms.Label
	Public WithEvents lblbody As System.Windows.Forms.Label
	Public WithEvents chkBody As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgCustomerWorkareas))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraColor = New System.Windows.Forms.TextBox
		Me.cmdOk = New System.Windows.Forms.Button
		Me._chkBody_0 = New System.Windows.Forms.CheckBox
		Me.txtWorkareaname = New System.Windows.Forms.TextBox
		Me.cmdcolor = New System.Windows.Forms.Button
		Me.cmdBack = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.lblCurTimes = New System.Windows.Forms.Label
		Me.LblWANumber = New System.Windows.Forms.Label
		Me.imgBodyPoints = New System.Windows.Forms.PictureBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.lblcolor = New System.Windows.Forms.Label
		Me.lblbody = New System.Windows.Forms.Label
		Me.chkBody = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(components)
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.chkBody, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Edit work areas"
		Me.ClientSize = New System.Drawing.Size(337, 415)
		Me.Location = New System.Drawing.Point(734, 202)
		Me.ForeColor = System.Drawing.Color.Black
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "dlgCustomerWorkareas"
		Me.fraColor.AutoSize = False
		Me.fraColor.BackColor = System.Drawing.SystemColors.Control
		Me.fraColor.Size = New System.Drawing.Size(129, 25)
		Me.fraColor.Location = New System.Drawing.Point(8, 328)
		Me.fraColor.ReadOnly = True
		Me.fraColor.TabIndex = 11
		Me.fraColor.AcceptsReturn = True
		Me.fraColor.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.fraColor.CausesValidation = True
		Me.fraColor.Enabled = True
		Me.fraColor.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraColor.HideSelection = True
		Me.fraColor.MaxLength = 0
		Me.fraColor.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.fraColor.MultiLine = False
		Me.fraColor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraColor.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.fraColor.TabStop = True
		Me.fraColor.Visible = True
		Me.fraColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.fraColor.Name = "fraColor"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Text = "&Continue"
		Me.AcceptButton = Me.cmdOk
		Me.cmdOk.Size = New System.Drawing.Size(67, 25)
		Me.cmdOk.Location = New System.Drawing.Point(100, 384)
		Me.cmdOk.TabIndex = 3
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me._chkBody_0.BackColor = System.Drawing.Color.Yellow
		Me._chkBody_0.ForeColor = System.Drawing.Color.Red
		Me._chkBody_0.Size = New System.Drawing.Size(14, 14)
		Me._chkBody_0.Location = New System.Drawing.Point(20, 104)
		Me._chkBody_0.TabIndex = 0
		Me._chkBody_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._chkBody_0.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me._chkBody_0.Text = ""
		Me._chkBody_0.CausesValidation = True
		Me._chkBody_0.Enabled = True
		Me._chkBody_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkBody_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkBody_0.Appearance = System.Windows.Forms.Appearance.Normal
		Me._chkBody_0.TabStop = True
		Me._chkBody_0.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me._chkBody_0.Visible = True
		Me._chkBody_0.Name = "_chkBody_0"
		Me.txtWorkareaname.AutoSize = False
		Me.txtWorkareaname.BackColor = System.Drawing.Color.White
		Me.txtWorkareaname.ForeColor = System.Drawing.Color.Black
		Me.txtWorkareaname.Size = New System.Drawing.Size(129, 25)
		Me.txtWorkareaname.Location = New System.Drawing.Point(8, 272)
		Me.txtWorkareaname.TabIndex = 1
		Me.txtWorkareaname.Text = " "
		Me.txtWorkareaname.AcceptsReturn = True
		Me.txtWorkareaname.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtWorkareaname.CausesValidation = True
		Me.txtWorkareaname.Enabled = True
		Me.txtWorkareaname.HideSelection = True
		Me.txtWorkareaname.ReadOnly = False
		Me.txtWorkareaname.MaxLength = 0
		Me.txtWorkareaname.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWorkareaname.MultiLine = False
		Me.txtWorkareaname.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWorkareaname.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtWorkareaname.TabStop = True
		Me.txtWorkareaname.Visible = True
		Me.txtWorkareaname.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtWorkareaname.Name = "txtWorkareaname"
		Me.cmdcolor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdcolor.BackColor = System.Drawing.SystemColors.Control
		Me.cmdcolor.Text = "Color..."
		Me.cmdcolor.Size = New System.Drawing.Size(73, 25)
		Me.cmdcolor.Location = New System.Drawing.Point(152, 328)
		Me.cmdcolor.TabIndex = 2
		Me.cmdcolor.CausesValidation = True
		Me.cmdcolor.Enabled = True
		Me.cmdcolor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdcolor.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdcolor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdcolor.TabStop = True
		Me.cmdcolor.Name = "cmdcolor"
		Me.cmdBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBack.Text = "&Back"
		Me.cmdBack.Enabled = False
		Me.cmdBack.Size = New System.Drawing.Size(67, 25)
		Me.cmdBack.Location = New System.Drawing.Point(180, 384)
		Me.cmdBack.TabIndex = 4
		Me.cmdBack.CausesValidation = True
		Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBack.TabStop = True
		Me.cmdBack.Name = "cmdBack"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(67, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(260, 384)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.lblCurTimes.Text = "Actual Workplace: "
		Me.lblCurTimes.ForeColor = System.Drawing.Color.Black
		Me.lblCurTimes.Size = New System.Drawing.Size(169, 17)
		Me.lblCurTimes.Location = New System.Drawing.Point(8, 36)
		Me.lblCurTimes.TabIndex = 10
		Me.lblCurTimes.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCurTimes.BackColor = System.Drawing.Color.Transparent
		Me.lblCurTimes.Enabled = True
		Me.lblCurTimes.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCurTimes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCurTimes.UseMnemonic = True
		Me.lblCurTimes.Visible = True
		Me.lblCurTimes.AutoSize = False
		Me.lblCurTimes.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCurTimes.Name = "lblCurTimes"
		Me.LblWANumber.Text = "Workplaces per Station: "
		Me.LblWANumber.ForeColor = System.Drawing.Color.Black
		Me.LblWANumber.Size = New System.Drawing.Size(321, 17)
		Me.LblWANumber.Location = New System.Drawing.Point(8, 8)
		Me.LblWANumber.TabIndex = 9
		Me.LblWANumber.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.LblWANumber.BackColor = System.Drawing.Color.Transparent
		Me.LblWANumber.Enabled = True
		Me.LblWANumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblWANumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblWANumber.UseMnemonic = True
		Me.LblWANumber.Visible = True
		Me.LblWANumber.AutoSize = False
		Me.LblWANumber.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.LblWANumber.Name = "LblWANumber"
		Me.imgBodyPoints.Size = New System.Drawing.Size(317, 138)
		Me.imgBodyPoints.Location = New System.Drawing.Point(8, 96)
		Me.imgBodyPoints.Image = CType(resources.GetObject("imgBodyPoints.Image"), System.Drawing.Image)
		Me.imgBodyPoints.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgBodyPoints.Enabled = True
		Me.imgBodyPoints.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgBodyPoints.Visible = True
		Me.imgBodyPoints.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.imgBodyPoints.Name = "imgBodyPoints"
		Me.Label3.Text = "2. Enter name:"
		Me.Label3.ForeColor = System.Drawing.Color.Black
		Me.Label3.Size = New System.Drawing.Size(108, 13)
		Me.Label3.Location = New System.Drawing.Point(12, 256)
		Me.Label3.TabIndex = 8
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = True
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.lblcolor.Text = "3. Define background color:"
		Me.lblcolor.ForeColor = System.Drawing.Color.Black
		Me.lblcolor.Size = New System.Drawing.Size(156, 13)
		Me.lblcolor.Location = New System.Drawing.Point(12, 312)
		Me.lblcolor.TabIndex = 7
		Me.lblcolor.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblcolor.BackColor = System.Drawing.Color.Transparent
		Me.lblcolor.Enabled = True
		Me.lblcolor.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblcolor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblcolor.UseMnemonic = True
		Me.lblcolor.Visible = True
		Me.lblcolor.AutoSize = True
		Me.lblcolor.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblcolor.Name = "lblcolor"
		Me.lblbody.Text = "1. Select body locations"
		Me.lblbody.ForeColor = System.Drawing.Color.Black
		Me.lblbody.Size = New System.Drawing.Size(175, 13)
		Me.lblbody.Location = New System.Drawing.Point(12, 80)
		Me.lblbody.TabIndex = 6
		Me.lblbody.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblbody.BackColor = System.Drawing.Color.Transparent
		Me.lblbody.Enabled = True
		Me.lblbody.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblbody.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblbody.UseMnemonic = True
		Me.lblbody.Visible = True
		Me.lblbody.AutoSize = True
		Me.lblbody.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblbody.Name = "lblbody"
		Me.Controls.Add(fraColor)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(_chkBody_0)
		Me.Controls.Add(txtWorkareaname)
		Me.Controls.Add(cmdcolor)
		Me.Controls.Add(cmdBack)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(lblCurTimes)
		Me.Controls.Add(LblWANumber)
		Me.Controls.Add(imgBodyPoints)
		Me.Controls.Add(Label3)
		Me.Controls.Add(lblcolor)
		Me.Controls.Add(lblbody)
		chkBody.SetIndex(_chkBody_0, CType(0, Short))
		CType(Me.chkBody, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
