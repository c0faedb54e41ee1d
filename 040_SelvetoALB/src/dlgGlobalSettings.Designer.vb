<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgGlobalSettings
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        IsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IsInitializing = False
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
    Public WithEvents chk8BitColorMode As System.Windows.Forms.CheckBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cmbScaleBalancing As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents chkSAAttribut As System.Windows.Forms.CheckBox
    Public WithEvents _optShowPartsbin_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optShowPartsbin_0 As System.Windows.Forms.RadioButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents frameViewBalancing As System.Windows.Forms.GroupBox
    Public WithEvents txtNodeHeigth As System.Windows.Forms.TextBox
    Public WithEvents txtNodeWidth As System.Windows.Forms.TextBox
    Public WithEvents chkShowAVOName As System.Windows.Forms.CheckBox
    Public WithEvents chkShowAVONummer As System.Windows.Forms.CheckBox
    Public WithEvents _LBLNodeHeigth_1 As System.Windows.Forms.Label
    Public WithEvents _LBLNodeHeigth_0 As System.Windows.Forms.Label
    Public WithEvents frameViewPrecedence As System.Windows.Forms.GroupBox
    Public WithEvents frameView As System.Windows.Forms.GroupBox
    Public WithEvents chkLoadPartsPerInstanceModel As System.Windows.Forms.CheckBox
    Public WithEvents chkLockProcesses As System.Windows.Forms.CheckBox
    Public WithEvents frameLoad As System.Windows.Forms.GroupBox
    Public WithEvents chkShowConsistencyCheckDlg As System.Windows.Forms.CheckBox
    Public WithEvents chkShowRestrictionViolation As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableUndo As System.Windows.Forms.CheckBox
    Public WithEvents frameAllgemein As System.Windows.Forms.GroupBox
    Public WithEvents cmdReset As System.Windows.Forms.Button
    Public WithEvents ChkheightMan As System.Windows.Forms.CheckBox
    Public WithEvents chkAutomaticShelfHandling As System.Windows.Forms.CheckBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents chkUnbelegte As System.Windows.Forms.CheckBox
    Public WithEvents frameBalancing As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents LBLNodeHeigth As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optShowPartsbin As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGlobalSettings))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameView = New System.Windows.Forms.GroupBox()
        Me.frameViewBalancing = New System.Windows.Forms.GroupBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.chk8BitColorMode = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.cmbScaleBalancing = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkSAAttribut = New System.Windows.Forms.CheckBox()
        Me._optShowPartsbin_1 = New System.Windows.Forms.RadioButton()
        Me._optShowPartsbin_0 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.frameViewPrecedence = New System.Windows.Forms.GroupBox()
        Me.txtNodeHeigth = New System.Windows.Forms.TextBox()
        Me.txtNodeWidth = New System.Windows.Forms.TextBox()
        Me.chkShowAVOName = New System.Windows.Forms.CheckBox()
        Me.chkShowAVONummer = New System.Windows.Forms.CheckBox()
        Me._LBLNodeHeigth_1 = New System.Windows.Forms.Label()
        Me._LBLNodeHeigth_0 = New System.Windows.Forms.Label()
        Me.frameLoad = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPartLoadMode = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbTSAMode = New System.Windows.Forms.ComboBox()
        Me.chkLoadPartsPerInstanceModel = New System.Windows.Forms.CheckBox()
        Me.chkLockProcesses = New System.Windows.Forms.CheckBox()
        Me.frameAllgemein = New System.Windows.Forms.GroupBox()
        Me.chkShowMovingIdenticalProcess = New System.Windows.Forms.CheckBox()
        Me.chkShowConsistencyCheckDlg = New System.Windows.Forms.CheckBox()
        Me.chkShowRestrictionViolation = New System.Windows.Forms.CheckBox()
        Me.chkEnableUndo = New System.Windows.Forms.CheckBox()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.frameBalancing = New System.Windows.Forms.GroupBox()
        Me.chkMergeToolsAutomatically = New System.Windows.Forms.CheckBox()
        Me.ChkheightMan = New System.Windows.Forms.CheckBox()
        Me.chkAutomaticShelfHandling = New System.Windows.Forms.CheckBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.chkUnbelegte = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.LBLNodeHeigth = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optShowPartsbin = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.frameMaterialPlanning = New System.Windows.Forms.GroupBox()
        Me.chkRotateContainer = New System.Windows.Forms.CheckBox()
        Me.frameView.SuspendLayout()
        Me.frameViewBalancing.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.frameViewPrecedence.SuspendLayout()
        Me.frameLoad.SuspendLayout()
        Me.frameAllgemein.SuspendLayout()
        Me.frameBalancing.SuspendLayout()
        CType(Me.LBLNodeHeigth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optShowPartsbin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameMaterialPlanning.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameView
        '
        Me.frameView.BackColor = System.Drawing.SystemColors.Control
        Me.frameView.Controls.Add(Me.frameViewBalancing)
        Me.frameView.Controls.Add(Me.frameViewPrecedence)
        Me.frameView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameView.Location = New System.Drawing.Point(8, 513)
        Me.frameView.Name = "frameView"
        Me.frameView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameView.Size = New System.Drawing.Size(473, 297)
        Me.frameView.TabIndex = 12
        Me.frameView.TabStop = False
        Me.frameView.Text = "Display"
        '
        'frameViewBalancing
        '
        Me.frameViewBalancing.BackColor = System.Drawing.SystemColors.Control
        Me.frameViewBalancing.Controls.Add(Me.Frame3)
        Me.frameViewBalancing.Controls.Add(Me.Frame2)
        Me.frameViewBalancing.Controls.Add(Me.Frame1)
        Me.frameViewBalancing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameViewBalancing.Location = New System.Drawing.Point(8, 16)
        Me.frameViewBalancing.Name = "frameViewBalancing"
        Me.frameViewBalancing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameViewBalancing.Size = New System.Drawing.Size(449, 193)
        Me.frameViewBalancing.TabIndex = 20
        Me.frameViewBalancing.TabStop = False
        Me.frameViewBalancing.Text = "Balancing"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.chk8BitColorMode)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(16, 144)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(425, 41)
        Me.Frame3.TabIndex = 27
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Colors"
        '
        'chk8BitColorMode
        '
        Me.chk8BitColorMode.BackColor = System.Drawing.SystemColors.Control
        Me.chk8BitColorMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chk8BitColorMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk8BitColorMode.Location = New System.Drawing.Point(8, 16)
        Me.chk8BitColorMode.Name = "chk8BitColorMode"
        Me.chk8BitColorMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk8BitColorMode.Size = New System.Drawing.Size(297, 17)
        Me.chk8BitColorMode.TabIndex = 28
        Me.chk8BitColorMode.Text = "8-Bit color mode"
        Me.chk8BitColorMode.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmbScaleBalancing)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 96)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(425, 41)
        Me.Frame2.TabIndex = 22
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Scaling"
        '
        'cmbScaleBalancing
        '
        Me.cmbScaleBalancing.BackColor = System.Drawing.SystemColors.Window
        Me.cmbScaleBalancing.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbScaleBalancing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScaleBalancing.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbScaleBalancing.Location = New System.Drawing.Point(192, 14)
        Me.cmbScaleBalancing.Name = "cmbScaleBalancing"
        Me.cmbScaleBalancing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbScaleBalancing.Size = New System.Drawing.Size(225, 21)
        Me.cmbScaleBalancing.TabIndex = 29
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(178, 17)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Show 2D View scaled:"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkSAAttribut)
        Me.Frame1.Controls.Add(Me._optShowPartsbin_1)
        Me.Frame1.Controls.Add(Me._optShowPartsbin_0)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 16)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(425, 73)
        Me.Frame1.TabIndex = 21
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Labeling"
        '
        'chkSAAttribut
        '
        Me.chkSAAttribut.BackColor = System.Drawing.SystemColors.Control
        Me.chkSAAttribut.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSAAttribut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSAAttribut.Location = New System.Drawing.Point(8, 24)
        Me.chkSAAttribut.Name = "chkSAAttribut"
        Me.chkSAAttribut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSAAttribut.Size = New System.Drawing.Size(409, 17)
        Me.chkSAAttribut.TabIndex = 25
        Me.chkSAAttribut.Text = "Show option-dependent processes highlighted"
        Me.chkSAAttribut.UseVisualStyleBackColor = False
        '
        '_optShowPartsbin_1
        '
        Me._optShowPartsbin_1.BackColor = System.Drawing.SystemColors.Control
        Me._optShowPartsbin_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optShowPartsbin_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optShowPartsbin.SetIndex(Me._optShowPartsbin_1, CType(1, Short))
        Me._optShowPartsbin_1.Location = New System.Drawing.Point(280, 48)
        Me._optShowPartsbin_1.Name = "_optShowPartsbin_1"
        Me._optShowPartsbin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optShowPartsbin_1.Size = New System.Drawing.Size(139, 17)
        Me._optShowPartsbin_1.TabIndex = 24
        Me._optShowPartsbin_1.TabStop = True
        Me._optShowPartsbin_1.Text = "Show Part Number"
        Me._optShowPartsbin_1.UseVisualStyleBackColor = False
        '
        '_optShowPartsbin_0
        '
        Me._optShowPartsbin_0.BackColor = System.Drawing.SystemColors.Control
        Me._optShowPartsbin_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optShowPartsbin_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optShowPartsbin.SetIndex(Me._optShowPartsbin_0, CType(0, Short))
        Me._optShowPartsbin_0.Location = New System.Drawing.Point(96, 48)
        Me._optShowPartsbin_0.Name = "_optShowPartsbin_0"
        Me._optShowPartsbin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optShowPartsbin_0.Size = New System.Drawing.Size(193, 17)
        Me._optShowPartsbin_0.TabIndex = 23
        Me._optShowPartsbin_0.TabStop = True
        Me._optShowPartsbin_0.Text = "Show Container Number"
        Me._optShowPartsbin_0.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(82, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Material Area:"
        '
        'frameViewPrecedence
        '
        Me.frameViewPrecedence.BackColor = System.Drawing.SystemColors.Control
        Me.frameViewPrecedence.Controls.Add(Me.txtNodeHeigth)
        Me.frameViewPrecedence.Controls.Add(Me.txtNodeWidth)
        Me.frameViewPrecedence.Controls.Add(Me.chkShowAVOName)
        Me.frameViewPrecedence.Controls.Add(Me.chkShowAVONummer)
        Me.frameViewPrecedence.Controls.Add(Me._LBLNodeHeigth_1)
        Me.frameViewPrecedence.Controls.Add(Me._LBLNodeHeigth_0)
        Me.frameViewPrecedence.ForeColor = System.Drawing.Color.Black
        Me.frameViewPrecedence.Location = New System.Drawing.Point(8, 216)
        Me.frameViewPrecedence.Name = "frameViewPrecedence"
        Me.frameViewPrecedence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameViewPrecedence.Size = New System.Drawing.Size(449, 73)
        Me.frameViewPrecedence.TabIndex = 13
        Me.frameViewPrecedence.TabStop = False
        Me.frameViewPrecedence.Text = "Precedence Graph"
        '
        'txtNodeHeigth
        '
        Me.txtNodeHeigth.AcceptsReturn = True
        Me.txtNodeHeigth.BackColor = System.Drawing.Color.White
        Me.txtNodeHeigth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNodeHeigth.ForeColor = System.Drawing.Color.Black
        Me.txtNodeHeigth.Location = New System.Drawing.Point(376, 44)
        Me.txtNodeHeigth.MaxLength = 0
        Me.txtNodeHeigth.Name = "txtNodeHeigth"
        Me.txtNodeHeigth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNodeHeigth.Size = New System.Drawing.Size(69, 20)
        Me.txtNodeHeigth.TabIndex = 17
        '
        'txtNodeWidth
        '
        Me.txtNodeWidth.AcceptsReturn = True
        Me.txtNodeWidth.BackColor = System.Drawing.Color.White
        Me.txtNodeWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNodeWidth.ForeColor = System.Drawing.Color.Black
        Me.txtNodeWidth.Location = New System.Drawing.Point(376, 16)
        Me.txtNodeWidth.MaxLength = 0
        Me.txtNodeWidth.Name = "txtNodeWidth"
        Me.txtNodeWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNodeWidth.Size = New System.Drawing.Size(69, 20)
        Me.txtNodeWidth.TabIndex = 16
        '
        'chkShowAVOName
        '
        Me.chkShowAVOName.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowAVOName.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowAVOName.ForeColor = System.Drawing.Color.Black
        Me.chkShowAVOName.Location = New System.Drawing.Point(12, 48)
        Me.chkShowAVOName.Name = "chkShowAVOName"
        Me.chkShowAVOName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowAVOName.Size = New System.Drawing.Size(201, 17)
        Me.chkShowAVOName.TabIndex = 15
        Me.chkShowAVOName.Text = "Show process name"
        Me.chkShowAVOName.UseVisualStyleBackColor = False
        '
        'chkShowAVONummer
        '
        Me.chkShowAVONummer.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowAVONummer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowAVONummer.ForeColor = System.Drawing.Color.Black
        Me.chkShowAVONummer.Location = New System.Drawing.Point(12, 24)
        Me.chkShowAVONummer.Name = "chkShowAVONummer"
        Me.chkShowAVONummer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowAVONummer.Size = New System.Drawing.Size(197, 17)
        Me.chkShowAVONummer.TabIndex = 14
        Me.chkShowAVONummer.Text = "Show process number"
        Me.chkShowAVONummer.UseVisualStyleBackColor = False
        '
        '_LBLNodeHeigth_1
        '
        Me._LBLNodeHeigth_1.AutoSize = True
        Me._LBLNodeHeigth_1.BackColor = System.Drawing.Color.Transparent
        Me._LBLNodeHeigth_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LBLNodeHeigth_1.ForeColor = System.Drawing.Color.Black
        Me.LBLNodeHeigth.SetIndex(Me._LBLNodeHeigth_1, CType(1, Short))
        Me._LBLNodeHeigth_1.Location = New System.Drawing.Point(292, 24)
        Me._LBLNodeHeigth_1.Name = "_LBLNodeHeigth_1"
        Me._LBLNodeHeigth_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LBLNodeHeigth_1.Size = New System.Drawing.Size(61, 13)
        Me._LBLNodeHeigth_1.TabIndex = 19
        Me._LBLNodeHeigth_1.Text = "Node width"
        '
        '_LBLNodeHeigth_0
        '
        Me._LBLNodeHeigth_0.AutoSize = True
        Me._LBLNodeHeigth_0.BackColor = System.Drawing.Color.Transparent
        Me._LBLNodeHeigth_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LBLNodeHeigth_0.ForeColor = System.Drawing.Color.Black
        Me.LBLNodeHeigth.SetIndex(Me._LBLNodeHeigth_0, CType(0, Short))
        Me._LBLNodeHeigth_0.Location = New System.Drawing.Point(292, 48)
        Me._LBLNodeHeigth_0.Name = "_LBLNodeHeigth_0"
        Me._LBLNodeHeigth_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LBLNodeHeigth_0.Size = New System.Drawing.Size(65, 13)
        Me._LBLNodeHeigth_0.TabIndex = 18
        Me._LBLNodeHeigth_0.Text = "Node height"
        '
        'frameLoad
        '
        Me.frameLoad.BackColor = System.Drawing.SystemColors.Control
        Me.frameLoad.Controls.Add(Me.Label4)
        Me.frameLoad.Controls.Add(Me.cmbPartLoadMode)
        Me.frameLoad.Controls.Add(Me.Label3)
        Me.frameLoad.Controls.Add(Me.cmbTSAMode)
        Me.frameLoad.Controls.Add(Me.chkLoadPartsPerInstanceModel)
        Me.frameLoad.Controls.Add(Me.chkLockProcesses)
        Me.frameLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLoad.Location = New System.Drawing.Point(8, 382)
        Me.frameLoad.Name = "frameLoad"
        Me.frameLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLoad.Size = New System.Drawing.Size(473, 122)
        Me.frameLoad.TabIndex = 9
        Me.frameLoad.TabStop = False
        Me.frameLoad.Text = "Load/Save"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Parts Load Mode"
        '
        'cmbPartLoadMode
        '
        Me.cmbPartLoadMode.Enabled = False
        Me.cmbPartLoadMode.FormattingEnabled = True
        Me.cmbPartLoadMode.Location = New System.Drawing.Point(122, 91)
        Me.cmbPartLoadMode.Name = "cmbPartLoadMode"
        Me.cmbPartLoadMode.Size = New System.Drawing.Size(250, 21)
        Me.cmbPartLoadMode.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "TSA save mode"
        '
        'cmbTSAMode
        '
        Me.cmbTSAMode.Enabled = False
        Me.cmbTSAMode.FormattingEnabled = True
        Me.cmbTSAMode.Location = New System.Drawing.Point(122, 63)
        Me.cmbTSAMode.Name = "cmbTSAMode"
        Me.cmbTSAMode.Size = New System.Drawing.Size(250, 21)
        Me.cmbTSAMode.TabIndex = 35
        '
        'chkLoadPartsPerInstanceModel
        '
        Me.chkLoadPartsPerInstanceModel.BackColor = System.Drawing.SystemColors.Control
        Me.chkLoadPartsPerInstanceModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLoadPartsPerInstanceModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLoadPartsPerInstanceModel.Location = New System.Drawing.Point(8, 40)
        Me.chkLoadPartsPerInstanceModel.Name = "chkLoadPartsPerInstanceModel"
        Me.chkLoadPartsPerInstanceModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLoadPartsPerInstanceModel.Size = New System.Drawing.Size(449, 17)
        Me.chkLoadPartsPerInstanceModel.TabIndex = 34
        Me.chkLoadPartsPerInstanceModel.Text = "Calculate Number of Parts by Number of Part Relations at a Process"
        Me.chkLoadPartsPerInstanceModel.UseVisualStyleBackColor = False
        '
        'chkLockProcesses
        '
        Me.chkLockProcesses.BackColor = System.Drawing.SystemColors.Control
        Me.chkLockProcesses.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLockProcesses.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLockProcesses.Location = New System.Drawing.Point(8, 16)
        Me.chkLockProcesses.Name = "chkLockProcesses"
        Me.chkLockProcesses.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLockProcesses.Size = New System.Drawing.Size(453, 17)
        Me.chkLockProcesses.TabIndex = 10
        Me.chkLockProcesses.Text = "Lock processes on startup"
        Me.chkLockProcesses.UseVisualStyleBackColor = False
        '
        'frameAllgemein
        '
        Me.frameAllgemein.BackColor = System.Drawing.SystemColors.Control
        Me.frameAllgemein.Controls.Add(Me.chkShowMovingIdenticalProcess)
        Me.frameAllgemein.Controls.Add(Me.chkShowConsistencyCheckDlg)
        Me.frameAllgemein.Controls.Add(Me.chkShowRestrictionViolation)
        Me.frameAllgemein.Controls.Add(Me.chkEnableUndo)
        Me.frameAllgemein.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameAllgemein.Location = New System.Drawing.Point(8, 8)
        Me.frameAllgemein.Name = "frameAllgemein"
        Me.frameAllgemein.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameAllgemein.Size = New System.Drawing.Size(473, 112)
        Me.frameAllgemein.TabIndex = 7
        Me.frameAllgemein.TabStop = False
        Me.frameAllgemein.Text = "General"
        '
        'chkShowMovingIdenticalProcess
        '
        Me.chkShowMovingIdenticalProcess.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowMovingIdenticalProcess.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowMovingIdenticalProcess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowMovingIdenticalProcess.Location = New System.Drawing.Point(16, 85)
        Me.chkShowMovingIdenticalProcess.Name = "chkShowMovingIdenticalProcess"
        Me.chkShowMovingIdenticalProcess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowMovingIdenticalProcess.Size = New System.Drawing.Size(445, 17)
        Me.chkShowMovingIdenticalProcess.TabIndex = 34
        Me.chkShowMovingIdenticalProcess.Text = "Show message when moving identical processes."
        Me.chkShowMovingIdenticalProcess.UseVisualStyleBackColor = False
        '
        'chkShowConsistencyCheckDlg
        '
        Me.chkShowConsistencyCheckDlg.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowConsistencyCheckDlg.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowConsistencyCheckDlg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowConsistencyCheckDlg.Location = New System.Drawing.Point(16, 62)
        Me.chkShowConsistencyCheckDlg.Name = "chkShowConsistencyCheckDlg"
        Me.chkShowConsistencyCheckDlg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowConsistencyCheckDlg.Size = New System.Drawing.Size(445, 17)
        Me.chkShowConsistencyCheckDlg.TabIndex = 32
        Me.chkShowConsistencyCheckDlg.Text = "Show consistency check after doing an automatic balancing"
        Me.chkShowConsistencyCheckDlg.UseVisualStyleBackColor = False
        '
        'chkShowRestrictionViolation
        '
        Me.chkShowRestrictionViolation.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowRestrictionViolation.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowRestrictionViolation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowRestrictionViolation.Location = New System.Drawing.Point(16, 39)
        Me.chkShowRestrictionViolation.Name = "chkShowRestrictionViolation"
        Me.chkShowRestrictionViolation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowRestrictionViolation.Size = New System.Drawing.Size(441, 17)
        Me.chkShowRestrictionViolation.TabIndex = 31
        Me.chkShowRestrictionViolation.Text = "Show restriction violations on moving"
        Me.chkShowRestrictionViolation.UseVisualStyleBackColor = False
        '
        'chkEnableUndo
        '
        Me.chkEnableUndo.BackColor = System.Drawing.SystemColors.Control
        Me.chkEnableUndo.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEnableUndo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEnableUndo.Location = New System.Drawing.Point(16, 16)
        Me.chkEnableUndo.Name = "chkEnableUndo"
        Me.chkEnableUndo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEnableUndo.Size = New System.Drawing.Size(445, 17)
        Me.chkEnableUndo.TabIndex = 8
        Me.chkEnableUndo.Text = "Enable Undo"
        Me.chkEnableUndo.UseVisualStyleBackColor = False
        '
        'cmdReset
        '
        Me.cmdReset.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReset.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReset.Location = New System.Drawing.Point(8, 833)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReset.Size = New System.Drawing.Size(89, 25)
        Me.cmdReset.TabIndex = 6
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = False
        '
        'frameBalancing
        '
        Me.frameBalancing.BackColor = System.Drawing.SystemColors.Control
        Me.frameBalancing.Controls.Add(Me.chkMergeToolsAutomatically)
        Me.frameBalancing.Controls.Add(Me.ChkheightMan)
        Me.frameBalancing.Controls.Add(Me.chkAutomaticShelfHandling)
        Me.frameBalancing.Controls.Add(Me.Text1)
        Me.frameBalancing.Controls.Add(Me.chkUnbelegte)
        Me.frameBalancing.ForeColor = System.Drawing.Color.Black
        Me.frameBalancing.Location = New System.Drawing.Point(8, 126)
        Me.frameBalancing.Name = "frameBalancing"
        Me.frameBalancing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameBalancing.Size = New System.Drawing.Size(473, 199)
        Me.frameBalancing.TabIndex = 5
        Me.frameBalancing.TabStop = False
        Me.frameBalancing.Text = "Balancing"
        '
        'chkMergeToolsAutomatically
        '
        Me.chkMergeToolsAutomatically.AutoSize = True
        Me.chkMergeToolsAutomatically.Location = New System.Drawing.Point(8, 169)
        Me.chkMergeToolsAutomatically.Name = "chkMergeToolsAutomatically"
        Me.chkMergeToolsAutomatically.Size = New System.Drawing.Size(145, 17)
        Me.chkMergeToolsAutomatically.TabIndex = 34
        Me.chkMergeToolsAutomatically.Text = "Merge tools automatically"
        Me.chkMergeToolsAutomatically.UseVisualStyleBackColor = True
        '
        'ChkheightMan
        '
        Me.ChkheightMan.BackColor = System.Drawing.SystemColors.Control
        Me.ChkheightMan.Checked = True
        Me.ChkheightMan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkheightMan.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkheightMan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkheightMan.Location = New System.Drawing.Point(6, 145)
        Me.ChkheightMan.Name = "ChkheightMan"
        Me.ChkheightMan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkheightMan.Size = New System.Drawing.Size(453, 18)
        Me.ChkheightMan.TabIndex = 33
        Me.ChkheightMan.Text = "Manage undefined station heights automatically"
        Me.ChkheightMan.UseVisualStyleBackColor = False
        '
        'chkAutomaticShelfHandling
        '
        Me.chkAutomaticShelfHandling.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutomaticShelfHandling.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutomaticShelfHandling.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutomaticShelfHandling.Location = New System.Drawing.Point(8, 119)
        Me.chkAutomaticShelfHandling.Name = "chkAutomaticShelfHandling"
        Me.chkAutomaticShelfHandling.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutomaticShelfHandling.Size = New System.Drawing.Size(449, 18)
        Me.chkAutomaticShelfHandling.TabIndex = 2
        Me.chkAutomaticShelfHandling.Text = "Manage shelves automatically"
        Me.chkAutomaticShelfHandling.UseVisualStyleBackColor = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.Color.Black
        Me.Text1.Location = New System.Drawing.Point(24, 40)
        Me.Text1.MaxLength = 0
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(437, 73)
        Me.Text1.TabIndex = 1
        Me.Text1.TabStop = False
        Me.Text1.Text = resources.GetString("Text1.Text")
        '
        'chkUnbelegte
        '
        Me.chkUnbelegte.BackColor = System.Drawing.SystemColors.Control
        Me.chkUnbelegte.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUnbelegte.ForeColor = System.Drawing.Color.Black
        Me.chkUnbelegte.Location = New System.Drawing.Point(8, 24)
        Me.chkUnbelegte.Name = "chkUnbelegte"
        Me.chkUnbelegte.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUnbelegte.Size = New System.Drawing.Size(449, 17)
        Me.chkUnbelegte.TabIndex = 0
        Me.chkUnbelegte.Text = "Manage unassigned stations automatically"
        Me.chkUnbelegte.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(312, 831)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(400, 830)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'optShowPartsbin
        '
        '
        'frameMaterialPlanning
        '
        Me.frameMaterialPlanning.Controls.Add(Me.chkRotateContainer)
        Me.frameMaterialPlanning.Location = New System.Drawing.Point(8, 331)
        Me.frameMaterialPlanning.Name = "frameMaterialPlanning"
        Me.frameMaterialPlanning.Size = New System.Drawing.Size(473, 44)
        Me.frameMaterialPlanning.TabIndex = 13
        Me.frameMaterialPlanning.TabStop = False
        Me.frameMaterialPlanning.Text = "Material Planning"
        '
        'chkRotateContainer
        '
        Me.chkRotateContainer.AutoSize = True
        Me.chkRotateContainer.Location = New System.Drawing.Point(8, 20)
        Me.chkRotateContainer.Name = "chkRotateContainer"
        Me.chkRotateContainer.Size = New System.Drawing.Size(147, 17)
        Me.chkRotateContainer.TabIndex = 0
        Me.chkRotateContainer.Text = "Rotate all part bins by 90°"
        Me.chkRotateContainer.UseVisualStyleBackColor = True
        '
        'dlgGlobalSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(490, 869)
        Me.Controls.Add(Me.frameMaterialPlanning)
        Me.Controls.Add(Me.frameView)
        Me.Controls.Add(Me.frameLoad)
        Me.Controls.Add(Me.frameAllgemein)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.frameBalancing)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(227, 170)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgGlobalSettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.frameView.ResumeLayout(False)
        Me.frameViewBalancing.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.frameViewPrecedence.ResumeLayout(False)
        Me.frameViewPrecedence.PerformLayout()
        Me.frameLoad.ResumeLayout(False)
        Me.frameLoad.PerformLayout()
        Me.frameAllgemein.ResumeLayout(False)
        Me.frameBalancing.ResumeLayout(False)
        Me.frameBalancing.PerformLayout()
        CType(Me.LBLNodeHeigth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optShowPartsbin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameMaterialPlanning.ResumeLayout(False)
        Me.frameMaterialPlanning.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbTSAMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents chkShowMovingIdenticalProcess As System.Windows.Forms.CheckBox
    Friend WithEvents chkMergeToolsAutomatically As System.Windows.Forms.CheckBox
    Friend WithEvents frameMaterialPlanning As System.Windows.Forms.GroupBox
    Friend WithEvents chkRotateContainer As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbPartLoadMode As System.Windows.Forms.ComboBox
#End Region
End Class
