<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class dlgProjectSettings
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
	Public WithEvents cmbLogisticsPlanning As System.Windows.Forms.ComboBox
	Public WithEvents fraLogisticsPlanning As System.Windows.Forms.GroupBox
	Public WithEvents chkFixLayout As System.Windows.Forms.CheckBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtLine As System.Windows.Forms.TextBox
	Public WithEvents txtProzessGraph As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblStationsBreite As System.Windows.Forms.Label
	Public WithEvents lblErsteStation As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtBezeichnung As System.Windows.Forms.TextBox
	Public WithEvents lblAuto As System.Windows.Forms.Label
	Public WithEvents lblWegeRed As System.Windows.Forms.Label
	Public WithEvents lblWegeSta As System.Windows.Forms.Label
	Public WithEvents frawege As System.Windows.Forms.GroupBox
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents cmdStarten As System.Windows.Forms.Button
	Public WithEvents lblLine As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblBez As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdStarten = New System.Windows.Forms.Button
        Me.fraLogisticsPlanning = New System.Windows.Forms.GroupBox
        Me.cmbLogisticsPlanning = New System.Windows.Forms.ComboBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.chkFixLayout = New System.Windows.Forms.CheckBox
        Me.txtLine = New System.Windows.Forms.TextBox
        Me.txtProzessGraph = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.nudStationLength = New System.Windows.Forms.NumericUpDown
        Me.nudStationWidth = New System.Windows.Forms.NumericUpDown
        Me.nudMaterialAreaWidth = New System.Windows.Forms.NumericUpDown
        Me.nudDriftBound = New System.Windows.Forms.NumericUpDown
        Me.nudFirstStation = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStationsBreite = New System.Windows.Forms.Label
        Me.lblErsteStation = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtBezeichnung = New System.Windows.Forms.TextBox
        Me.frawege = New System.Windows.Forms.GroupBox
        Me.nudIdleTimeAutomaticStation = New System.Windows.Forms.NumericUpDown
        Me.nudAdditionMultiCycle = New System.Windows.Forms.NumericUpDown
        Me.nudSingleCycle = New System.Windows.Forms.NumericUpDown
        Me.lblAuto = New System.Windows.Forms.Label
        Me.lblWegeRed = New System.Windows.Forms.Label
        Me.lblWegeSta = New System.Windows.Forms.Label
        Me.cmdAbbruch = New System.Windows.Forms.Button
        Me.lblLine = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblBez = New System.Windows.Forms.Label
        Me.lblTakt = New System.Windows.Forms.Label
        Me.lblMaxKap = New System.Windows.Forms.Label
        Me.lblCalcPeriod = New System.Windows.Forms.Label
        Me.nudCycleTime = New System.Windows.Forms.NumericUpDown
        Me.nudMaxCap = New System.Windows.Forms.NumericUpDown
        Me.nudCalcPeriod = New System.Windows.Forms.NumericUpDown
        Me.fraTakt = New System.Windows.Forms.GroupBox
        Me.epProjectSettings = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FrameAdvMatpln = New System.Windows.Forms.GroupBox
        Me.chkAdvMatPlanning = New System.Windows.Forms.CheckBox
        Me.ColorBox = New System.Windows.Forms.TextBox
        Me.chkMarkIncMatArea = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.nudSnapDist = New System.Windows.Forms.NumericUpDown
        Me.chkSnap = New System.Windows.Forms.CheckBox
        Me.nudRowsMatArea = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.nudRowGap = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.fraLogisticsPlanning.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.nudStationLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStationWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaterialAreaWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDriftBound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFirstStation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frawege.SuspendLayout()
        CType(Me.nudIdleTimeAutomaticStation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAdditionMultiCycle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSingleCycle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCycleTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxCap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCalcPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTakt.SuspendLayout()
        CType(Me.epProjectSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameAdvMatpln.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nudSnapDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRowsMatArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRowGap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdStarten
        '
        Me.cmdStarten.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStarten.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStarten.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStarten.Location = New System.Drawing.Point(192, 664)
        Me.cmdStarten.Name = "cmdStarten"
        Me.cmdStarten.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStarten.Size = New System.Drawing.Size(67, 25)
        Me.cmdStarten.TabIndex = 5
        Me.cmdStarten.Text = "&Ok"
        Me.ToolTip1.SetToolTip(Me.cmdStarten, "Process Balancing")
        Me.cmdStarten.UseVisualStyleBackColor = False
        '
        'fraLogisticsPlanning
        '
        Me.fraLogisticsPlanning.BackColor = System.Drawing.SystemColors.Control
        Me.fraLogisticsPlanning.Controls.Add(Me.cmbLogisticsPlanning)
        Me.fraLogisticsPlanning.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLogisticsPlanning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLogisticsPlanning.Location = New System.Drawing.Point(8, 433)
        Me.fraLogisticsPlanning.Name = "fraLogisticsPlanning"
        Me.fraLogisticsPlanning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLogisticsPlanning.Size = New System.Drawing.Size(321, 49)
        Me.fraLogisticsPlanning.TabIndex = 4
        Me.fraLogisticsPlanning.TabStop = False
        Me.fraLogisticsPlanning.Text = "Logistics Planning"
        '
        'cmbLogisticsPlanning
        '
        Me.cmbLogisticsPlanning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLogisticsPlanning.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLogisticsPlanning.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLogisticsPlanning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogisticsPlanning.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLogisticsPlanning.Location = New System.Drawing.Point(6, 19)
        Me.cmbLogisticsPlanning.Name = "cmbLogisticsPlanning"
        Me.cmbLogisticsPlanning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLogisticsPlanning.Size = New System.Drawing.Size(309, 22)
        Me.cmbLogisticsPlanning.TabIndex = 0
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.chkFixLayout)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 389)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(321, 40)
        Me.Frame2.TabIndex = 3
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Layout"
        '
        'chkFixLayout
        '
        Me.chkFixLayout.BackColor = System.Drawing.SystemColors.Control
        Me.chkFixLayout.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFixLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFixLayout.Location = New System.Drawing.Point(6, 17)
        Me.chkFixLayout.Name = "chkFixLayout"
        Me.chkFixLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFixLayout.Size = New System.Drawing.Size(297, 17)
        Me.chkFixLayout.TabIndex = 0
        Me.chkFixLayout.Text = "Layout fixed"
        Me.chkFixLayout.UseVisualStyleBackColor = False
        '
        'txtLine
        '
        Me.txtLine.AcceptsReturn = True
        Me.txtLine.BackColor = System.Drawing.SystemColors.Control
        Me.txtLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLine.Location = New System.Drawing.Point(112, 4)
        Me.txtLine.MaxLength = 0
        Me.txtLine.Name = "txtLine"
        Me.txtLine.ReadOnly = True
        Me.txtLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLine.Size = New System.Drawing.Size(220, 20)
        Me.txtLine.TabIndex = 8
        '
        'txtProzessGraph
        '
        Me.txtProzessGraph.AcceptsReturn = True
        Me.txtProzessGraph.BackColor = System.Drawing.SystemColors.Control
        Me.txtProzessGraph.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProzessGraph.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProzessGraph.Location = New System.Drawing.Point(112, 52)
        Me.txtProzessGraph.MaxLength = 0
        Me.txtProzessGraph.Name = "txtProzessGraph"
        Me.txtProzessGraph.ReadOnly = True
        Me.txtProzessGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProzessGraph.Size = New System.Drawing.Size(220, 20)
        Me.txtProzessGraph.TabIndex = 12
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.nudStationLength)
        Me.Frame1.Controls.Add(Me.nudStationWidth)
        Me.Frame1.Controls.Add(Me.nudMaterialAreaWidth)
        Me.Frame1.Controls.Add(Me.nudDriftBound)
        Me.Frame1.Controls.Add(Me.nudFirstStation)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.lblStationsBreite)
        Me.Frame1.Controls.Add(Me.lblErsteStation)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.ForeColor = System.Drawing.Color.Black
        Me.Frame1.Location = New System.Drawing.Point(8, 275)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(325, 110)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Station data (new station)"
        '
        'nudStationLength
        '
        Me.nudStationLength.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStationLength.DecimalPlaces = 2
        Me.nudStationLength.Location = New System.Drawing.Point(105, 36)
        Me.nudStationLength.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudStationLength.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudStationLength.Name = "nudStationLength"
        Me.nudStationLength.Size = New System.Drawing.Size(57, 20)
        Me.nudStationLength.TabIndex = 3
        Me.nudStationLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudStationLength.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'nudStationWidth
        '
        Me.nudStationWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStationWidth.DecimalPlaces = 2
        Me.nudStationWidth.Location = New System.Drawing.Point(262, 36)
        Me.nudStationWidth.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudStationWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudStationWidth.Name = "nudStationWidth"
        Me.nudStationWidth.Size = New System.Drawing.Size(57, 20)
        Me.nudStationWidth.TabIndex = 5
        Me.nudStationWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudStationWidth.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'nudMaterialAreaWidth
        '
        Me.nudMaterialAreaWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudMaterialAreaWidth.DecimalPlaces = 2
        Me.nudMaterialAreaWidth.Location = New System.Drawing.Point(246, 60)
        Me.nudMaterialAreaWidth.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudMaterialAreaWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudMaterialAreaWidth.Name = "nudMaterialAreaWidth"
        Me.nudMaterialAreaWidth.Size = New System.Drawing.Size(73, 20)
        Me.nudMaterialAreaWidth.TabIndex = 7
        Me.nudMaterialAreaWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudMaterialAreaWidth.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'nudDriftBound
        '
        Me.nudDriftBound.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudDriftBound.Location = New System.Drawing.Point(246, 84)
        Me.nudDriftBound.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudDriftBound.Minimum = New Decimal(New Integer() {101, 0, 0, 0})
        Me.nudDriftBound.Name = "nudDriftBound"
        Me.nudDriftBound.Size = New System.Drawing.Size(73, 20)
        Me.nudDriftBound.TabIndex = 9
        Me.nudDriftBound.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudDriftBound.Value = New Decimal(New Integer() {101, 0, 0, 0})
        '
        'nudFirstStation
        '
        Me.nudFirstStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudFirstStation.Location = New System.Drawing.Point(246, 12)
        Me.nudFirstStation.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nudFirstStation.Name = "nudFirstStation"
        Me.nudFirstStation.Size = New System.Drawing.Size(73, 20)
        Me.nudFirstStation.TabIndex = 1
        Me.nudFirstStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(80, 14)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Drift Bound [%]"
        '
        'lblStationsBreite
        '
        Me.lblStationsBreite.AutoSize = True
        Me.lblStationsBreite.BackColor = System.Drawing.SystemColors.Control
        Me.lblStationsBreite.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStationsBreite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStationsBreite.Location = New System.Drawing.Point(165, 39)
        Me.lblStationsBreite.Name = "lblStationsBreite"
        Me.lblStationsBreite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStationsBreite.Size = New System.Drawing.Size(91, 14)
        Me.lblStationsBreite.TabIndex = 4
        Me.lblStationsBreite.Text = "Default width [m]:"
        '
        'lblErsteStation
        '
        Me.lblErsteStation.AutoSize = True
        Me.lblErsteStation.BackColor = System.Drawing.SystemColors.Control
        Me.lblErsteStation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErsteStation.ForeColor = System.Drawing.Color.Black
        Me.lblErsteStation.Location = New System.Drawing.Point(6, 16)
        Me.lblErsteStation.Name = "lblErsteStation"
        Me.lblErsteStation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErsteStation.Size = New System.Drawing.Size(118, 14)
        Me.lblErsteStation.TabIndex = 0
        Me.lblErsteStation.Text = "Number of first Station:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(6, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(168, 14)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Standard Width Material Area [m]:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(6, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(93, 14)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Default length [m]:"
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.AcceptsReturn = True
        Me.txtBezeichnung.BackColor = System.Drawing.SystemColors.Control
        Me.txtBezeichnung.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBezeichnung.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBezeichnung.Location = New System.Drawing.Point(112, 28)
        Me.txtBezeichnung.MaxLength = 0
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.ReadOnly = True
        Me.txtBezeichnung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBezeichnung.Size = New System.Drawing.Size(220, 20)
        Me.txtBezeichnung.TabIndex = 10
        '
        'frawege
        '
        Me.frawege.BackColor = System.Drawing.SystemColors.Control
        Me.frawege.Controls.Add(Me.nudIdleTimeAutomaticStation)
        Me.frawege.Controls.Add(Me.nudAdditionMultiCycle)
        Me.frawege.Controls.Add(Me.nudSingleCycle)
        Me.frawege.Controls.Add(Me.lblAuto)
        Me.frawege.Controls.Add(Me.lblWegeRed)
        Me.frawege.Controls.Add(Me.lblWegeSta)
        Me.frawege.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frawege.ForeColor = System.Drawing.Color.Black
        Me.frawege.Location = New System.Drawing.Point(8, 175)
        Me.frawege.Name = "frawege"
        Me.frawege.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frawege.Size = New System.Drawing.Size(325, 95)
        Me.frawege.TabIndex = 1
        Me.frawege.TabStop = False
        Me.frawege.Text = "Walk Back Times"
        '
        'nudIdleTimeAutomaticStation
        '
        Me.nudIdleTimeAutomaticStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudIdleTimeAutomaticStation.DecimalPlaces = 4
        Me.nudIdleTimeAutomaticStation.Location = New System.Drawing.Point(246, 69)
        Me.nudIdleTimeAutomaticStation.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudIdleTimeAutomaticStation.Name = "nudIdleTimeAutomaticStation"
        Me.nudIdleTimeAutomaticStation.Size = New System.Drawing.Size(73, 20)
        Me.nudIdleTimeAutomaticStation.TabIndex = 5
        Me.nudIdleTimeAutomaticStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudAdditionMultiCycle
        '
        Me.nudAdditionMultiCycle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudAdditionMultiCycle.DecimalPlaces = 4
        Me.nudAdditionMultiCycle.Location = New System.Drawing.Point(246, 43)
        Me.nudAdditionMultiCycle.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudAdditionMultiCycle.Name = "nudAdditionMultiCycle"
        Me.nudAdditionMultiCycle.Size = New System.Drawing.Size(73, 20)
        Me.nudAdditionMultiCycle.TabIndex = 3
        Me.nudAdditionMultiCycle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudSingleCycle
        '
        Me.nudSingleCycle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudSingleCycle.DecimalPlaces = 4
        Me.nudSingleCycle.Location = New System.Drawing.Point(246, 17)
        Me.nudSingleCycle.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudSingleCycle.Name = "nudSingleCycle"
        Me.nudSingleCycle.Size = New System.Drawing.Size(73, 20)
        Me.nudSingleCycle.TabIndex = 1
        Me.nudSingleCycle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAuto
        '
        Me.lblAuto.AutoSize = True
        Me.lblAuto.BackColor = System.Drawing.SystemColors.Control
        Me.lblAuto.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuto.ForeColor = System.Drawing.Color.Black
        Me.lblAuto.Location = New System.Drawing.Point(6, 68)
        Me.lblAuto.Name = "lblAuto"
        Me.lblAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuto.Size = New System.Drawing.Size(154, 14)
        Me.lblAuto.TabIndex = 4
        Me.lblAuto.Text = "Idle time automatic station [min]"
        '
        'lblWegeRed
        '
        Me.lblWegeRed.AutoSize = True
        Me.lblWegeRed.BackColor = System.Drawing.SystemColors.Control
        Me.lblWegeRed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWegeRed.ForeColor = System.Drawing.Color.Black
        Me.lblWegeRed.Location = New System.Drawing.Point(6, 45)
        Me.lblWegeRed.Name = "lblWegeRed"
        Me.lblWegeRed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWegeRed.Size = New System.Drawing.Size(124, 14)
        Me.lblWegeRed.TabIndex = 2
        Me.lblWegeRed.Text = "Addition multi cycle [min]"
        '
        'lblWegeSta
        '
        Me.lblWegeSta.AutoSize = True
        Me.lblWegeSta.BackColor = System.Drawing.SystemColors.Control
        Me.lblWegeSta.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWegeSta.ForeColor = System.Drawing.Color.Black
        Me.lblWegeSta.Location = New System.Drawing.Point(6, 19)
        Me.lblWegeSta.Name = "lblWegeSta"
        Me.lblWegeSta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWegeSta.Size = New System.Drawing.Size(90, 14)
        Me.lblWegeSta.TabIndex = 0
        Me.lblWegeSta.Text = "Single cycle [min]"
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbbruch.Location = New System.Drawing.Point(264, 664)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbbruch.Size = New System.Drawing.Size(67, 25)
        Me.cmdAbbruch.TabIndex = 6
        Me.cmdAbbruch.Text = "&Cancel"
        Me.cmdAbbruch.UseVisualStyleBackColor = False
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLine.ForeColor = System.Drawing.Color.Black
        Me.lblLine.Location = New System.Drawing.Point(8, 8)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLine.Size = New System.Drawing.Size(27, 14)
        Me.lblLine.TabIndex = 7
        Me.lblLine.Text = "Line"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(83, 14)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Process Graph:"
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.BackColor = System.Drawing.SystemColors.Control
        Me.lblBez.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBez.ForeColor = System.Drawing.Color.Black
        Me.lblBez.Location = New System.Drawing.Point(8, 32)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBez.Size = New System.Drawing.Size(64, 14)
        Me.lblBez.TabIndex = 9
        Me.lblBez.Text = "Description:"
        '
        'lblTakt
        '
        Me.lblTakt.AutoSize = True
        Me.lblTakt.BackColor = System.Drawing.SystemColors.Control
        Me.lblTakt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTakt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTakt.ForeColor = System.Drawing.Color.Black
        Me.lblTakt.Location = New System.Drawing.Point(6, 19)
        Me.lblTakt.Name = "lblTakt"
        Me.lblTakt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTakt.Size = New System.Drawing.Size(74, 14)
        Me.lblTakt.TabIndex = 0
        Me.lblTakt.Text = "Takt time [min]"
        '
        'lblMaxKap
        '
        Me.lblMaxKap.AutoSize = True
        Me.lblMaxKap.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxKap.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxKap.ForeColor = System.Drawing.Color.Black
        Me.lblMaxKap.Location = New System.Drawing.Point(6, 45)
        Me.lblMaxKap.Name = "lblMaxKap"
        Me.lblMaxKap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxKap.Size = New System.Drawing.Size(158, 14)
        Me.lblMaxKap.TabIndex = 2
        Me.lblMaxKap.Text = "Max. capacity [value * takt time]"
        '
        'lblCalcPeriod
        '
        Me.lblCalcPeriod.AutoSize = True
        Me.lblCalcPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalcPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalcPeriod.ForeColor = System.Drawing.Color.Black
        Me.lblCalcPeriod.Location = New System.Drawing.Point(6, 71)
        Me.lblCalcPeriod.Name = "lblCalcPeriod"
        Me.lblCalcPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalcPeriod.Size = New System.Drawing.Size(117, 14)
        Me.lblCalcPeriod.TabIndex = 4
        Me.lblCalcPeriod.Text = "Calculation period [min]"
        Me.lblCalcPeriod.Visible = False
        '
        'nudCycleTime
        '
        Me.nudCycleTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCycleTime.DecimalPlaces = 4
        Me.nudCycleTime.Location = New System.Drawing.Point(246, 17)
        Me.nudCycleTime.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudCycleTime.Name = "nudCycleTime"
        Me.nudCycleTime.Size = New System.Drawing.Size(73, 20)
        Me.nudCycleTime.TabIndex = 1
        Me.nudCycleTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudMaxCap
        '
        Me.nudMaxCap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudMaxCap.Location = New System.Drawing.Point(246, 43)
        Me.nudMaxCap.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudMaxCap.Name = "nudMaxCap"
        Me.nudMaxCap.Size = New System.Drawing.Size(73, 20)
        Me.nudMaxCap.TabIndex = 3
        Me.nudMaxCap.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudCalcPeriod
        '
        Me.nudCalcPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCalcPeriod.DecimalPlaces = 4
        Me.nudCalcPeriod.Location = New System.Drawing.Point(246, 69)
        Me.nudCalcPeriod.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudCalcPeriod.Name = "nudCalcPeriod"
        Me.nudCalcPeriod.Size = New System.Drawing.Size(73, 20)
        Me.nudCalcPeriod.TabIndex = 5
        Me.nudCalcPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'fraTakt
        '
        Me.fraTakt.BackColor = System.Drawing.SystemColors.Control
        Me.fraTakt.Controls.Add(Me.nudCalcPeriod)
        Me.fraTakt.Controls.Add(Me.nudMaxCap)
        Me.fraTakt.Controls.Add(Me.nudCycleTime)
        Me.fraTakt.Controls.Add(Me.lblCalcPeriod)
        Me.fraTakt.Controls.Add(Me.lblMaxKap)
        Me.fraTakt.Controls.Add(Me.lblTakt)
        Me.fraTakt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTakt.ForeColor = System.Drawing.Color.Black
        Me.fraTakt.Location = New System.Drawing.Point(8, 76)
        Me.fraTakt.Name = "fraTakt"
        Me.fraTakt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTakt.Size = New System.Drawing.Size(325, 95)
        Me.fraTakt.TabIndex = 0
        Me.fraTakt.TabStop = False
        Me.fraTakt.Text = "Takt"
        '
        'epProjectSettings
        '
        Me.epProjectSettings.ContainerControl = Me
        '
        'FrameAdvMatpln
        '
        Me.FrameAdvMatpln.Controls.Add(Me.chkAdvMatPlanning)
        Me.FrameAdvMatpln.Controls.Add(Me.ColorBox)
        Me.FrameAdvMatpln.Controls.Add(Me.chkMarkIncMatArea)
        Me.FrameAdvMatpln.Controls.Add(Me.GroupBox3)
        Me.FrameAdvMatpln.Controls.Add(Me.nudRowsMatArea)
        Me.FrameAdvMatpln.Controls.Add(Me.Label4)
        Me.FrameAdvMatpln.Controls.Add(Me.nudRowGap)
        Me.FrameAdvMatpln.Controls.Add(Me.Label3)
        Me.FrameAdvMatpln.Location = New System.Drawing.Point(8, 486)
        Me.FrameAdvMatpln.Name = "FrameAdvMatpln"
        Me.FrameAdvMatpln.Size = New System.Drawing.Size(321, 157)
        Me.FrameAdvMatpln.TabIndex = 13
        Me.FrameAdvMatpln.TabStop = False
        Me.FrameAdvMatpln.Text = "Advanced Material Planning"
        '
        'chkAdvMatPlanning
        '
        Me.chkAdvMatPlanning.AutoSize = True
        Me.chkAdvMatPlanning.Location = New System.Drawing.Point(9, 19)
        Me.chkAdvMatPlanning.Name = "chkAdvMatPlanning"
        Me.chkAdvMatPlanning.Size = New System.Drawing.Size(159, 18)
        Me.chkAdvMatPlanning.TabIndex = 16
        Me.chkAdvMatPlanning.Text = "Free Placement of Part Bins"
        Me.chkAdvMatPlanning.UseVisualStyleBackColor = True
        '
        'ColorBox
        '
        Me.ColorBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ColorBox.Enabled = False
        Me.ColorBox.Location = New System.Drawing.Point(285, 131)
        Me.ColorBox.Name = "ColorBox"
        Me.ColorBox.ReadOnly = True
        Me.ColorBox.Size = New System.Drawing.Size(24, 20)
        Me.ColorBox.TabIndex = 15
        '
        'chkMarkIncMatArea
        '
        Me.chkMarkIncMatArea.AutoSize = True
        Me.chkMarkIncMatArea.Location = New System.Drawing.Point(11, 132)
        Me.chkMarkIncMatArea.Name = "chkMarkIncMatArea"
        Me.chkMarkIncMatArea.Size = New System.Drawing.Size(180, 18)
        Me.chkMarkIncMatArea.TabIndex = 14
        Me.chkMarkIncMatArea.Text = "Mark Inconsistent Material Area:"
        Me.chkMarkIncMatArea.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.nudSnapDist)
        Me.GroupBox3.Controls.Add(Me.chkSnap)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(310, 39)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Material Usage"
        '
        'nudSnapDist
        '
        Me.nudSnapDist.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudSnapDist.DecimalPlaces = 2
        Me.nudSnapDist.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudSnapDist.Location = New System.Drawing.Point(247, 14)
        Me.nudSnapDist.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudSnapDist.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudSnapDist.Name = "nudSnapDist"
        Me.nudSnapDist.Size = New System.Drawing.Size(57, 20)
        Me.nudSnapDist.TabIndex = 13
        Me.nudSnapDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSnapDist.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'chkSnap
        '
        Me.chkSnap.AutoSize = True
        Me.chkSnap.Location = New System.Drawing.Point(5, 16)
        Me.chkSnap.Name = "chkSnap"
        Me.chkSnap.Size = New System.Drawing.Size(206, 18)
        Me.chkSnap.TabIndex = 12
        Me.chkSnap.Text = "Snap part bins when at distance [m] :"
        Me.chkSnap.UseVisualStyleBackColor = True
        '
        'nudRowsMatArea
        '
        Me.nudRowsMatArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRowsMatArea.Location = New System.Drawing.Point(244, 41)
        Me.nudRowsMatArea.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudRowsMatArea.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRowsMatArea.Name = "nudRowsMatArea"
        Me.nudRowsMatArea.Size = New System.Drawing.Size(71, 20)
        Me.nudRowsMatArea.TabIndex = 10
        Me.nudRowsMatArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudRowsMatArea.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(7, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(155, 14)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "No. of rows per material area :"
        '
        'nudRowGap
        '
        Me.nudRowGap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRowGap.DecimalPlaces = 2
        Me.nudRowGap.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudRowGap.Location = New System.Drawing.Point(257, 65)
        Me.nudRowGap.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudRowGap.Name = "nudRowGap"
        Me.nudRowGap.Size = New System.Drawing.Size(58, 20)
        Me.nudRowGap.TabIndex = 10
        Me.nudRowGap.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudRowGap.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(8, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(147, 14)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Walkway between rows [m]:"
        '
        'dlgProjectSettings
        '
        Me.AcceptButton = Me.cmdStarten
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(334, 694)
        Me.ControlBox = False
        Me.Controls.Add(Me.FrameAdvMatpln)
        Me.Controls.Add(Me.fraLogisticsPlanning)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.txtLine)
        Me.Controls.Add(Me.txtProzessGraph)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.fraTakt)
        Me.Controls.Add(Me.txtBezeichnung)
        Me.Controls.Add(Me.frawege)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.cmdStarten)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblBez)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(549, 223)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgProjectSettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parameters for balancing"
        Me.fraLogisticsPlanning.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.nudStationLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStationWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaterialAreaWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDriftBound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFirstStation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frawege.ResumeLayout(False)
        Me.frawege.PerformLayout()
        CType(Me.nudIdleTimeAutomaticStation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAdditionMultiCycle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSingleCycle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCycleTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxCap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCalcPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTakt.ResumeLayout(False)
        Me.fraTakt.PerformLayout()
        CType(Me.epProjectSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameAdvMatpln.ResumeLayout(False)
        Me.FrameAdvMatpln.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nudSnapDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRowsMatArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRowGap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nudSingleCycle As System.Windows.Forms.NumericUpDown
    Public WithEvents lblTakt As System.Windows.Forms.Label
    Public WithEvents lblMaxKap As System.Windows.Forms.Label
    Public WithEvents lblCalcPeriod As System.Windows.Forms.Label
    Friend WithEvents nudCycleTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMaxCap As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCalcPeriod As System.Windows.Forms.NumericUpDown
    Public WithEvents fraTakt As System.Windows.Forms.GroupBox
    Friend WithEvents nudAdditionMultiCycle As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudIdleTimeAutomaticStation As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudFirstStation As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudDriftBound As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMaterialAreaWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStationWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStationLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents epProjectSettings As System.Windows.Forms.ErrorProvider
    Friend WithEvents FrameAdvMatpln As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nudSnapDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSnap As System.Windows.Forms.CheckBox
    Friend WithEvents nudRowsMatArea As System.Windows.Forms.NumericUpDown
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudRowGap As System.Windows.Forms.NumericUpDown
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkMarkIncMatArea As System.Windows.Forms.CheckBox
    Friend WithEvents ColorBox As System.Windows.Forms.TextBox
    Friend WithEvents chkAdvMatPlanning As System.Windows.Forms.CheckBox
#End Region
End Class
