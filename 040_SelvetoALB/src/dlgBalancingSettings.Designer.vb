<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgBalancingSettings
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
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents txtLine As System.Windows.Forms.TextBox
	Public WithEvents txtOID As System.Windows.Forms.TextBox
	Public WithEvents txtProzessGraph As System.Windows.Forms.TextBox
	Public WithEvents ChkheightMan As System.Windows.Forms.CheckBox
	Public WithEvents _optRangwertRegel_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optRangwertRegel_0 As System.Windows.Forms.RadioButton
	Public WithEvents optMinSTAZeit As System.Windows.Forms.RadioButton
	Public WithEvents optZufaellig As System.Windows.Forms.RadioButton
	Public WithEvents fraStationswahl As System.Windows.Forms.Panel
	Public WithEvents _optRangwertRegel_1 As System.Windows.Forms.RadioButton
	Public WithEvents _lblSubTitle_1 As System.Windows.Forms.Label
	Public WithEvents _lblSubTitle_0 As System.Windows.Forms.Label
	Public WithEvents fraRegel As System.Windows.Forms.GroupBox
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents cmdStarten As System.Windows.Forms.Button
	Public WithEvents lblLine As System.Windows.Forms.Label
	Public WithEvents lblOID As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblSubTitle As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents optRangwertRegel As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgBalancingSettings))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdBack = New System.Windows.Forms.Button
		Me.txtLine = New System.Windows.Forms.TextBox
		Me.txtOID = New System.Windows.Forms.TextBox
		Me.txtProzessGraph = New System.Windows.Forms.TextBox
		Me.fraRegel = New System.Windows.Forms.GroupBox
		Me.ChkheightMan = New System.Windows.Forms.CheckBox
		Me._optRangwertRegel_2 = New System.Windows.Forms.RadioButton
		Me._optRangwertRegel_0 = New System.Windows.Forms.RadioButton
		Me.fraStationswahl = New System.Windows.Forms.Panel
		Me.optMinSTAZeit = New System.Windows.Forms.RadioButton
		Me.optZufaellig = New System.Windows.Forms.RadioButton
		Me._optRangwertRegel_1 = New System.Windows.Forms.RadioButton
		Me._lblSubTitle_1 = New System.Windows.Forms.Label
		Me._lblSubTitle_0 = New System.Windows.Forms.Label
		Me.cmdAbbruch = New System.Windows.Forms.Button
		Me.cmdStarten = New System.Windows.Forms.Button
		Me.lblLine = New System.Windows.Forms.Label
		Me.lblOID = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblSubTitle = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.optRangwertRegel = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
		Me.fraRegel.SuspendLayout()
		Me.fraStationswahl.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.lblSubTitle, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optRangwertRegel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "Parameters for balancing"
		Me.ClientSize = New System.Drawing.Size(337, 434)
		Me.Location = New System.Drawing.Point(390, 220)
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
		Me.Name = "dlgBalancingSettings"
		Me.cmdBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBack.Text = "&Back"
		Me.cmdBack.Size = New System.Drawing.Size(67, 25)
		Me.cmdBack.Location = New System.Drawing.Point(120, 400)
		Me.cmdBack.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.cmdBack, "Process Balancing")
		Me.cmdBack.CausesValidation = True
		Me.cmdBack.Enabled = True
		Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBack.TabStop = True
		Me.cmdBack.Name = "cmdBack"
		Me.txtLine.AutoSize = False
		Me.txtLine.BackColor = System.Drawing.SystemColors.Control
		Me.txtLine.Size = New System.Drawing.Size(221, 21)
		Me.txtLine.Location = New System.Drawing.Point(112, 28)
		Me.txtLine.ReadOnly = True
		Me.txtLine.TabIndex = 9
		Me.txtLine.TabStop = False
		Me.txtLine.AcceptsReturn = True
		Me.txtLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtLine.CausesValidation = True
		Me.txtLine.Enabled = True
		Me.txtLine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLine.HideSelection = True
		Me.txtLine.MaxLength = 0
		Me.txtLine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLine.MultiLine = False
		Me.txtLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLine.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtLine.Visible = True
		Me.txtLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtLine.Name = "txtLine"
		Me.txtOID.AutoSize = False
		Me.txtOID.BackColor = System.Drawing.SystemColors.Control
		Me.txtOID.Size = New System.Drawing.Size(213, 21)
		Me.txtOID.Location = New System.Drawing.Point(104, 364)
		Me.txtOID.ReadOnly = True
		Me.txtOID.TabIndex = 10
		Me.txtOID.TabStop = False
		Me.txtOID.Visible = False
		Me.txtOID.AcceptsReturn = True
		Me.txtOID.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtOID.CausesValidation = True
		Me.txtOID.Enabled = True
		Me.txtOID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtOID.HideSelection = True
		Me.txtOID.MaxLength = 0
		Me.txtOID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtOID.MultiLine = False
		Me.txtOID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtOID.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtOID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtOID.Name = "txtOID"
		Me.txtProzessGraph.AutoSize = False
		Me.txtProzessGraph.BackColor = System.Drawing.SystemColors.Control
		Me.txtProzessGraph.Size = New System.Drawing.Size(221, 21)
		Me.txtProzessGraph.Location = New System.Drawing.Point(112, 4)
		Me.txtProzessGraph.ReadOnly = True
		Me.txtProzessGraph.TabIndex = 8
		Me.txtProzessGraph.TabStop = False
		Me.txtProzessGraph.AcceptsReturn = True
		Me.txtProzessGraph.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtProzessGraph.CausesValidation = True
		Me.txtProzessGraph.Enabled = True
		Me.txtProzessGraph.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtProzessGraph.HideSelection = True
		Me.txtProzessGraph.MaxLength = 0
		Me.txtProzessGraph.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtProzessGraph.MultiLine = False
		Me.txtProzessGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtProzessGraph.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtProzessGraph.Visible = True
		Me.txtProzessGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtProzessGraph.Name = "txtProzessGraph"
		Me.fraRegel.Text = "Automatic Calculation"
		Me.fraRegel.ForeColor = System.Drawing.Color.Black
		Me.fraRegel.Size = New System.Drawing.Size(325, 289)
		Me.fraRegel.Location = New System.Drawing.Point(8, 60)
		Me.fraRegel.TabIndex = 11
		Me.fraRegel.BackColor = System.Drawing.SystemColors.Control
		Me.fraRegel.Enabled = True
		Me.fraRegel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraRegel.Visible = True
		Me.fraRegel.Name = "fraRegel"
		Me.ChkheightMan.Text = "Manage undefined station heights automatically"
		Me.ChkheightMan.Size = New System.Drawing.Size(273, 25)
		Me.ChkheightMan.Location = New System.Drawing.Point(16, 248)
		Me.ChkheightMan.TabIndex = 18
		Me.ChkheightMan.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ChkheightMan.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ChkheightMan.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.ChkheightMan.BackColor = System.Drawing.SystemColors.Control
		Me.ChkheightMan.CausesValidation = True
		Me.ChkheightMan.Enabled = True
		Me.ChkheightMan.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkheightMan.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkheightMan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkheightMan.Appearance = System.Windows.Forms.Appearance.Normal
		Me.ChkheightMan.TabStop = True
		Me.ChkheightMan.Visible = True
		Me.ChkheightMan.Name = "ChkheightMan"
		Me._optRangwertRegel_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_2.Text = "Random Selection"
		Me._optRangwertRegel_2.ForeColor = System.Drawing.Color.Black
		Me._optRangwertRegel_2.Size = New System.Drawing.Size(257, 21)
		Me._optRangwertRegel_2.Location = New System.Drawing.Point(24, 108)
		Me._optRangwertRegel_2.TabIndex = 5
		Me._optRangwertRegel_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_2.BackColor = System.Drawing.SystemColors.Control
		Me._optRangwertRegel_2.CausesValidation = True
		Me._optRangwertRegel_2.Enabled = True
		Me._optRangwertRegel_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRangwertRegel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRangwertRegel_2.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optRangwertRegel_2.TabStop = True
		Me._optRangwertRegel_2.Checked = False
		Me._optRangwertRegel_2.Visible = True
		Me._optRangwertRegel_2.Name = "_optRangwertRegel_2"
		Me._optRangwertRegel_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_0.Text = "Ranking value rule (Sum of successors)"
		Me._optRangwertRegel_0.ForeColor = System.Drawing.Color.Black
		Me._optRangwertRegel_0.Size = New System.Drawing.Size(261, 17)
		Me._optRangwertRegel_0.Location = New System.Drawing.Point(24, 60)
		Me._optRangwertRegel_0.TabIndex = 3
		Me._optRangwertRegel_0.Checked = True
		Me._optRangwertRegel_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_0.BackColor = System.Drawing.SystemColors.Control
		Me._optRangwertRegel_0.CausesValidation = True
		Me._optRangwertRegel_0.Enabled = True
		Me._optRangwertRegel_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRangwertRegel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRangwertRegel_0.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optRangwertRegel_0.TabStop = True
		Me._optRangwertRegel_0.Visible = True
		Me._optRangwertRegel_0.Name = "_optRangwertRegel_0"
		Me.fraStationswahl.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.fraStationswahl.Size = New System.Drawing.Size(277, 65)
		Me.fraStationswahl.Location = New System.Drawing.Point(16, 172)
		Me.fraStationswahl.TabIndex = 14
		Me.ToolTip1.SetToolTip(Me.fraStationswahl, "Scheduling principle for Processes that can be performed on various stations.")
		Me.fraStationswahl.BackColor = System.Drawing.SystemColors.Control
		Me.fraStationswahl.Enabled = True
		Me.fraStationswahl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStationswahl.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraStationswahl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStationswahl.Visible = True
		Me.fraStationswahl.Name = "fraStationswahl"
		Me.optMinSTAZeit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optMinSTAZeit.Text = "Workplace with min. utilization"
		Me.optMinSTAZeit.ForeColor = System.Drawing.Color.Black
		Me.optMinSTAZeit.Size = New System.Drawing.Size(257, 21)
		Me.optMinSTAZeit.Location = New System.Drawing.Point(8, 8)
		Me.optMinSTAZeit.TabIndex = 6
		Me.ToolTip1.SetToolTip(Me.optMinSTAZeit, "Scheduling principle for Processes that can be performed on various stations.")
		Me.optMinSTAZeit.Checked = True
		Me.optMinSTAZeit.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optMinSTAZeit.BackColor = System.Drawing.SystemColors.Control
		Me.optMinSTAZeit.CausesValidation = True
		Me.optMinSTAZeit.Enabled = True
		Me.optMinSTAZeit.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMinSTAZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMinSTAZeit.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optMinSTAZeit.TabStop = True
		Me.optMinSTAZeit.Visible = True
		Me.optMinSTAZeit.Name = "optMinSTAZeit"
		Me.optZufaellig.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optZufaellig.Text = "Random Selection"
		Me.optZufaellig.ForeColor = System.Drawing.Color.Black
		Me.optZufaellig.Size = New System.Drawing.Size(257, 21)
		Me.optZufaellig.Location = New System.Drawing.Point(8, 32)
		Me.optZufaellig.TabIndex = 7
		Me.ToolTip1.SetToolTip(Me.optZufaellig, "Scheduling principle for Processes that can be performed on various stations.")
		Me.optZufaellig.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optZufaellig.BackColor = System.Drawing.SystemColors.Control
		Me.optZufaellig.CausesValidation = True
		Me.optZufaellig.Enabled = True
		Me.optZufaellig.Cursor = System.Windows.Forms.Cursors.Default
		Me.optZufaellig.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optZufaellig.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optZufaellig.TabStop = True
		Me.optZufaellig.Checked = False
		Me.optZufaellig.Visible = True
		Me.optZufaellig.Name = "optZufaellig"
		Me._optRangwertRegel_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_1.Text = "Ranking value rule (Maximum of successors)"
		Me._optRangwertRegel_1.ForeColor = System.Drawing.Color.Black
		Me._optRangwertRegel_1.Size = New System.Drawing.Size(261, 17)
		Me._optRangwertRegel_1.Location = New System.Drawing.Point(24, 84)
		Me._optRangwertRegel_1.TabIndex = 4
		Me._optRangwertRegel_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optRangwertRegel_1.BackColor = System.Drawing.SystemColors.Control
		Me._optRangwertRegel_1.CausesValidation = True
		Me._optRangwertRegel_1.Enabled = True
		Me._optRangwertRegel_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRangwertRegel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRangwertRegel_1.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optRangwertRegel_1.TabStop = True
		Me._optRangwertRegel_1.Checked = False
		Me._optRangwertRegel_1.Visible = True
		Me._optRangwertRegel_1.Name = "_optRangwertRegel_1"
		Me._lblSubTitle_1.Text = "Scheduled for Station areas"
		Me._lblSubTitle_1.ForeColor = System.Drawing.Color.Black
		Me._lblSubTitle_1.Size = New System.Drawing.Size(155, 14)
		Me._lblSubTitle_1.Location = New System.Drawing.Point(16, 160)
		Me._lblSubTitle_1.TabIndex = 13
		Me._lblSubTitle_1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblSubTitle_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblSubTitle_1.Enabled = True
		Me._lblSubTitle_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSubTitle_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSubTitle_1.UseMnemonic = True
		Me._lblSubTitle_1.Visible = True
		Me._lblSubTitle_1.AutoSize = True
		Me._lblSubTitle_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblSubTitle_1.Name = "_lblSubTitle_1"
		Me._lblSubTitle_0.Text = "Selection Rule for Processes"
		Me._lblSubTitle_0.ForeColor = System.Drawing.Color.Black
		Me._lblSubTitle_0.Size = New System.Drawing.Size(134, 14)
		Me._lblSubTitle_0.Location = New System.Drawing.Point(16, 40)
		Me._lblSubTitle_0.TabIndex = 12
		Me._lblSubTitle_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblSubTitle_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblSubTitle_0.Enabled = True
		Me._lblSubTitle_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSubTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSubTitle_0.UseMnemonic = True
		Me._lblSubTitle_0.Visible = True
		Me._lblSubTitle_0.AutoSize = True
		Me._lblSubTitle_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblSubTitle_0.Name = "_lblSubTitle_0"
		Me.cmdAbbruch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdAbbruch
		Me.cmdAbbruch.Text = "&Cancel"
		Me.cmdAbbruch.Size = New System.Drawing.Size(67, 25)
		Me.cmdAbbruch.Location = New System.Drawing.Point(264, 400)
		Me.cmdAbbruch.TabIndex = 1
		Me.cmdAbbruch.CausesValidation = True
		Me.cmdAbbruch.Enabled = True
		Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbbruch.TabStop = True
		Me.cmdAbbruch.Name = "cmdAbbruch"
		Me.cmdStarten.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdStarten.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStarten.Text = "&Run"
		Me.AcceptButton = Me.cmdStarten
		Me.cmdStarten.Size = New System.Drawing.Size(67, 25)
		Me.cmdStarten.Location = New System.Drawing.Point(192, 400)
		Me.cmdStarten.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.cmdStarten, "Process Balancing")
		Me.cmdStarten.CausesValidation = True
		Me.cmdStarten.Enabled = True
		Me.cmdStarten.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStarten.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdStarten.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdStarten.TabStop = True
		Me.cmdStarten.Name = "cmdStarten"
		Me.lblLine.Text = "Line:"
		Me.lblLine.ForeColor = System.Drawing.Color.Black
		Me.lblLine.Size = New System.Drawing.Size(25, 14)
		Me.lblLine.Location = New System.Drawing.Point(8, 32)
		Me.lblLine.TabIndex = 17
		Me.lblLine.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblLine.BackColor = System.Drawing.SystemColors.Control
		Me.lblLine.Enabled = True
		Me.lblLine.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLine.UseMnemonic = True
		Me.lblLine.Visible = True
		Me.lblLine.AutoSize = True
		Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblLine.Name = "lblLine"
		Me.lblOID.Text = "Command$:"
		Me.lblOID.ForeColor = System.Drawing.Color.Black
		Me.lblOID.Size = New System.Drawing.Size(56, 14)
		Me.lblOID.Location = New System.Drawing.Point(20, 368)
		Me.lblOID.TabIndex = 16
		Me.lblOID.Visible = False
		Me.lblOID.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblOID.BackColor = System.Drawing.SystemColors.Control
		Me.lblOID.Enabled = True
		Me.lblOID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOID.UseMnemonic = True
		Me.lblOID.AutoSize = True
		Me.lblOID.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblOID.Name = "lblOID"
		Me.Label1.Text = "Process Graph:"
		Me.Label1.ForeColor = System.Drawing.Color.Black
		Me.Label1.Size = New System.Drawing.Size(73, 14)
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.TabIndex = 15
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = True
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.Controls.Add(cmdBack)
		Me.Controls.Add(txtLine)
		Me.Controls.Add(txtOID)
		Me.Controls.Add(txtProzessGraph)
		Me.Controls.Add(fraRegel)
		Me.Controls.Add(cmdAbbruch)
		Me.Controls.Add(cmdStarten)
		Me.Controls.Add(lblLine)
		Me.Controls.Add(lblOID)
		Me.Controls.Add(Label1)
		Me.fraRegel.Controls.Add(ChkheightMan)
		Me.fraRegel.Controls.Add(_optRangwertRegel_2)
		Me.fraRegel.Controls.Add(_optRangwertRegel_0)
		Me.fraRegel.Controls.Add(fraStationswahl)
		Me.fraRegel.Controls.Add(_optRangwertRegel_1)
		Me.fraRegel.Controls.Add(_lblSubTitle_1)
		Me.fraRegel.Controls.Add(_lblSubTitle_0)
		Me.fraStationswahl.Controls.Add(optMinSTAZeit)
		Me.fraStationswahl.Controls.Add(optZufaellig)
		Me.lblSubTitle.SetIndex(_lblSubTitle_1, CType(1, Short))
		Me.lblSubTitle.SetIndex(_lblSubTitle_0, CType(0, Short))
		Me.optRangwertRegel.SetIndex(_optRangwertRegel_2, CType(2, Short))
		Me.optRangwertRegel.SetIndex(_optRangwertRegel_0, CType(0, Short))
		Me.optRangwertRegel.SetIndex(_optRangwertRegel_1, CType(1, Short))
		CType(Me.optRangwertRegel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblSubTitle, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraRegel.ResumeLayout(False)
		Me.fraStationswahl.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
