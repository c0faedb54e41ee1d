<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgStationManagement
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
	Public WithEvents _lblWorkPlace_0 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents picLeft As System.Windows.Forms.Panel
	Public WithEvents picRight As System.Windows.Forms.PictureBox
	Public WithEvents _chkWorkplaceLock_0 As System.Windows.Forms.CheckBox
	Public WithEvents _cmbLeft_0 As System.Windows.Forms.ComboBox
	Public WithEvents _fraMatLinks_0 As System.Windows.Forms.Panel
	Public WithEvents _cmbRight_0 As System.Windows.Forms.ComboBox
	Public WithEvents _fraMatRechts_0 As System.Windows.Forms.Panel
	Public WithEvents _fraStation_0 As System.Windows.Forms.GroupBox
	Public WithEvents picMiddle As System.Windows.Forms.Panel
	Public WithEvents HScroll1 As System.Windows.Forms.HScrollBar
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents chkWorkplaceLock As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents cmbLeft As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents cmbRight As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents fraMatLinks As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	Public WithEvents fraMatRechts As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	Public WithEvents fraStation As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents lblWorkPlace As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgStationManagement))
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.picLeft = New System.Windows.Forms.Panel
		Me._lblWorkPlace_0 = New System.Windows.Forms.Label
		Me._Label1_0 = New System.Windows.Forms.Label
		Me._Label1_1 = New System.Windows.Forms.Label
		Me.picRight = New System.Windows.Forms.PictureBox
		Me.picMiddle = New System.Windows.Forms.Panel
		Me._fraStation_0 = New System.Windows.Forms.GroupBox
		Me._chkWorkplaceLock_0 = New System.Windows.Forms.CheckBox
		Me._fraMatLinks_0 = New System.Windows.Forms.Panel
		Me._cmbLeft_0 = New System.Windows.Forms.ComboBox
		Me._fraMatRechts_0 = New System.Windows.Forms.Panel
		Me._cmbRight_0 = New System.Windows.Forms.ComboBox
		Me.HScroll1 = New System.Windows.Forms.HScrollBar
		Me.cmdAbbruch = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.chkWorkplaceLock = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.cmbLeft = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
		Me.cmbRight = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
		Me.fraMatLinks = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
		Me.fraMatRechts = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
		Me.fraStation = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me.lblWorkPlace = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.picLeft.SuspendLayout()
		Me.picMiddle.SuspendLayout()
		Me._fraStation_0.SuspendLayout()
		Me._fraMatLinks_0.SuspendLayout()
		Me._fraMatRechts_0.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkWorkplaceLock, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmbLeft, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmbRight, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraMatLinks, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraMatRechts, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraStation, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblWorkPlace, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Station Management"
		Me.ClientSize = New System.Drawing.Size(575, 278)
		Me.Location = New System.Drawing.Point(796, 240)
		Me.ControlBox = False
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.Black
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
		Me.Name = "dlgStationsverwaltung"
		Me.picLeft.Size = New System.Drawing.Size(85, 217)
		Me.picLeft.Location = New System.Drawing.Point(0, 0)
		Me.picLeft.TabIndex = 11
		Me.picLeft.Dock = System.Windows.Forms.DockStyle.None
		Me.picLeft.BackColor = System.Drawing.SystemColors.Control
		Me.picLeft.CausesValidation = True
		Me.picLeft.Enabled = True
		Me.picLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picLeft.Cursor = System.Windows.Forms.Cursors.Default
		Me.picLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picLeft.TabStop = True
		Me.picLeft.Visible = True
		Me.picLeft.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picLeft.Name = "picLeft"
		Me._lblWorkPlace_0.Text = "WorkPlace1"
		Me._lblWorkPlace_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblWorkPlace_0.ForeColor = System.Drawing.Color.Black
		Me._lblWorkPlace_0.Size = New System.Drawing.Size(65, 17)
		Me._lblWorkPlace_0.Location = New System.Drawing.Point(4, 39)
		Me._lblWorkPlace_0.TabIndex = 14
		Me.ToolTip1.SetToolTip(Me._lblWorkPlace_0, "Selected Areas will be blocked in the following run")
		Me._lblWorkPlace_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblWorkPlace_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblWorkPlace_0.Enabled = True
		Me._lblWorkPlace_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblWorkPlace_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblWorkPlace_0.UseMnemonic = True
		Me._lblWorkPlace_0.Visible = True
		Me._lblWorkPlace_0.AutoSize = False
		Me._lblWorkPlace_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblWorkPlace_0.Name = "_lblWorkPlace_0"
		Me._Label1_0.Text = "Material(L)"
		Me._Label1_0.ForeColor = System.Drawing.Color.Black
		Me._Label1_0.Size = New System.Drawing.Size(53, 17)
		Me._Label1_0.Location = New System.Drawing.Point(4, 4)
		Me._Label1_0.TabIndex = 13
		Me._Label1_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Enabled = True
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.UseMnemonic = True
		Me._Label1_0.Visible = True
		Me._Label1_0.AutoSize = False
		Me._Label1_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_1.Text = "Material(R)"
		Me._Label1_1.ForeColor = System.Drawing.Color.Black
		Me._Label1_1.Size = New System.Drawing.Size(53, 17)
		Me._Label1_1.Location = New System.Drawing.Point(4, 148)
		Me._Label1_1.TabIndex = 12
		Me._Label1_1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Enabled = True
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.UseMnemonic = True
		Me._Label1_1.Visible = True
		Me._Label1_1.AutoSize = False
		Me._Label1_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._Label1_1.Name = "_Label1_1"
		Me.picRight.Size = New System.Drawing.Size(17, 217)
		Me.picRight.Location = New System.Drawing.Point(556, 0)
		Me.picRight.TabIndex = 10
		Me.picRight.Dock = System.Windows.Forms.DockStyle.None
		Me.picRight.BackColor = System.Drawing.SystemColors.Control
		Me.picRight.CausesValidation = True
		Me.picRight.Enabled = True
		Me.picRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picRight.Cursor = System.Windows.Forms.Cursors.Default
		Me.picRight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picRight.TabStop = True
		Me.picRight.Visible = True
		Me.picRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.picRight.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picRight.Name = "picRight"
		Me.picMiddle.Size = New System.Drawing.Size(385, 217)
		Me.picMiddle.Location = New System.Drawing.Point(86, 0)
		Me.picMiddle.TabIndex = 3
		Me.picMiddle.Dock = System.Windows.Forms.DockStyle.None
		Me.picMiddle.BackColor = System.Drawing.SystemColors.Control
		Me.picMiddle.CausesValidation = True
		Me.picMiddle.Enabled = True
		Me.picMiddle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picMiddle.Cursor = System.Windows.Forms.Cursors.Default
		Me.picMiddle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picMiddle.TabStop = True
		Me.picMiddle.Visible = True
		Me.picMiddle.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picMiddle.Name = "picMiddle"
		Me._fraStation_0.Text = "1"
		Me._fraStation_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraStation_0.ForeColor = System.Drawing.Color.Black
		Me._fraStation_0.Size = New System.Drawing.Size(57, 209)
		Me._fraStation_0.Location = New System.Drawing.Point(0, 0)
		Me._fraStation_0.TabIndex = 4
		Me.ToolTip1.SetToolTip(Me._fraStation_0, "Selected Areas will be blocked in the following run")
		Me._fraStation_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraStation_0.Enabled = True
		Me._fraStation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraStation_0.Visible = True
		Me._fraStation_0.Name = "_fraStation_0"
		Me._chkWorkplaceLock_0.ForeColor = System.Drawing.Color.Black
		Me._chkWorkplaceLock_0.Size = New System.Drawing.Size(21, 20)
		Me._chkWorkplaceLock_0.Location = New System.Drawing.Point(16, 64)
		Me._chkWorkplaceLock_0.TabIndex = 9
		Me.ToolTip1.SetToolTip(Me._chkWorkplaceLock_0, "Selected Areas will be blocked in the following run")
		Me._chkWorkplaceLock_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._chkWorkplaceLock_0.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me._chkWorkplaceLock_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkWorkplaceLock_0.Text = ""
		Me._chkWorkplaceLock_0.CausesValidation = True
		Me._chkWorkplaceLock_0.Enabled = True
		Me._chkWorkplaceLock_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkWorkplaceLock_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkWorkplaceLock_0.Appearance = System.Windows.Forms.Appearance.Normal
		Me._chkWorkplaceLock_0.TabStop = True
		Me._chkWorkplaceLock_0.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me._chkWorkplaceLock_0.Visible = True
		Me._chkWorkplaceLock_0.Name = "_chkWorkplaceLock_0"
		Me._fraMatLinks_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._fraMatLinks_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraMatLinks_0.ForeColor = System.Drawing.Color.Black
		Me._fraMatLinks_0.Size = New System.Drawing.Size(51, 25)
		Me._fraMatLinks_0.Location = New System.Drawing.Point(4, 24)
		Me._fraMatLinks_0.TabIndex = 7
		Me._fraMatLinks_0.Enabled = True
		Me._fraMatLinks_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraMatLinks_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMatLinks_0.Visible = True
		Me._fraMatLinks_0.Name = "_fraMatLinks_0"
		Me._cmbLeft_0.Size = New System.Drawing.Size(49, 22)
		Me._cmbLeft_0.Location = New System.Drawing.Point(0, 0)
		Me._cmbLeft_0.TabIndex = 8
		Me.ToolTip1.SetToolTip(Me._cmbLeft_0, "Please choose the length to be locked [m]")
		Me._cmbLeft_0.BackColor = System.Drawing.SystemColors.Window
		Me._cmbLeft_0.CausesValidation = True
		Me._cmbLeft_0.Enabled = True
		Me._cmbLeft_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._cmbLeft_0.IntegralHeight = True
		Me._cmbLeft_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmbLeft_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmbLeft_0.Sorted = False
		Me._cmbLeft_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
		Me._cmbLeft_0.TabStop = True
		Me._cmbLeft_0.Visible = True
		Me._cmbLeft_0.Name = "_cmbLeft_0"
		Me._fraMatRechts_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._fraMatRechts_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraMatRechts_0.Text = "Frame1"
		Me._fraMatRechts_0.ForeColor = System.Drawing.Color.Black
		Me._fraMatRechts_0.Size = New System.Drawing.Size(51, 25)
		Me._fraMatRechts_0.Location = New System.Drawing.Point(4, 168)
		Me._fraMatRechts_0.TabIndex = 5
		Me._fraMatRechts_0.Enabled = True
		Me._fraMatRechts_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraMatRechts_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraMatRechts_0.Visible = True
		Me._fraMatRechts_0.Name = "_fraMatRechts_0"
		Me._cmbRight_0.Size = New System.Drawing.Size(49, 22)
		Me._cmbRight_0.Location = New System.Drawing.Point(0, 0)
		Me._cmbRight_0.TabIndex = 6
		Me.ToolTip1.SetToolTip(Me._cmbRight_0, "Please choose the length to be locked [m]")
		Me._cmbRight_0.BackColor = System.Drawing.SystemColors.Window
		Me._cmbRight_0.CausesValidation = True
		Me._cmbRight_0.Enabled = True
		Me._cmbRight_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._cmbRight_0.IntegralHeight = True
		Me._cmbRight_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmbRight_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmbRight_0.Sorted = False
		Me._cmbRight_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
		Me._cmbRight_0.TabStop = True
		Me._cmbRight_0.Visible = True
		Me._cmbRight_0.Name = "_cmbRight_0"
		Me.HScroll1.Size = New System.Drawing.Size(417, 17)
		Me.HScroll1.Location = New System.Drawing.Point(84, 224)
		Me.HScroll1.TabIndex = 2
		Me.HScroll1.CausesValidation = True
		Me.HScroll1.Enabled = True
		Me.HScroll1.LargeChange = 1
		Me.HScroll1.Maximum = 32767
		Me.HScroll1.Minimum = 0
		Me.HScroll1.Cursor = System.Windows.Forms.Cursors.Default
		Me.HScroll1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HScroll1.SmallChange = 1
		Me.HScroll1.TabStop = True
		Me.HScroll1.Value = 0
		Me.HScroll1.Visible = True
		Me.HScroll1.Name = "HScroll1"
		Me.cmdAbbruch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdAbbruch
		Me.cmdAbbruch.Text = "&Cancel"
		Me.cmdAbbruch.Size = New System.Drawing.Size(74, 25)
		Me.cmdAbbruch.Location = New System.Drawing.Point(496, 248)
		Me.cmdAbbruch.TabIndex = 1
		Me.cmdAbbruch.CausesValidation = True
		Me.cmdAbbruch.Enabled = True
		Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbbruch.TabStop = True
		Me.cmdAbbruch.Name = "cmdAbbruch"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Text = "&OK"
		Me.AcceptButton = Me.cmdOK
		Me.cmdOK.Size = New System.Drawing.Size(74, 25)
		Me.cmdOK.Location = New System.Drawing.Point(408, 248)
		Me.cmdOK.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.cmdOK, "Process Balancing")
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.Controls.Add(picLeft)
		Me.Controls.Add(picRight)
		Me.Controls.Add(picMiddle)
		Me.Controls.Add(HScroll1)
		Me.Controls.Add(cmdAbbruch)
		Me.Controls.Add(cmdOK)
		Me.picLeft.Controls.Add(_lblWorkPlace_0)
		Me.picLeft.Controls.Add(_Label1_0)
		Me.picLeft.Controls.Add(_Label1_1)
		Me.picMiddle.Controls.Add(_fraStation_0)
		Me._fraStation_0.Controls.Add(_chkWorkplaceLock_0)
		Me._fraStation_0.Controls.Add(_fraMatLinks_0)
		Me._fraStation_0.Controls.Add(_fraMatRechts_0)
		Me._fraMatLinks_0.Controls.Add(_cmbLeft_0)
		Me._fraMatRechts_0.Controls.Add(_cmbRight_0)
		Me.Label1.SetIndex(_Label1_0, CType(0, Short))
		Me.Label1.SetIndex(_Label1_1, CType(1, Short))
		Me.chkWorkplaceLock.SetIndex(_chkWorkplaceLock_0, CType(0, Short))
		Me.cmbLeft.SetIndex(_cmbLeft_0, CType(0, Short))
		Me.cmbRight.SetIndex(_cmbRight_0, CType(0, Short))
		Me.fraMatLinks.SetIndex(_fraMatLinks_0, CType(0, Short))
		Me.fraMatRechts.SetIndex(_fraMatRechts_0, CType(0, Short))
		Me.fraStation.SetIndex(_fraStation_0, CType(0, Short))
		Me.lblWorkPlace.SetIndex(_lblWorkPlace_0, CType(0, Short))
		CType(Me.lblWorkPlace, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraStation, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraMatRechts, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraMatLinks, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmbRight, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmbLeft, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkWorkplaceLock, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.picLeft.ResumeLayout(False)
		Me.picMiddle.ResumeLayout(False)
		Me._fraStation_0.ResumeLayout(False)
		Me._fraMatLinks_0.ResumeLayout(False)
		Me._fraMatRechts_0.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
