<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatistik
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
	Public WithEvents cmdCloseDlg As System.Windows.Forms.Button
    Public WithEvents lblProcGraph As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents lblProcPlan As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents fraProjekt As System.Windows.Forms.GroupBox
    Public WithEvents lblAuto As System.Windows.Forms.Label
	Public WithEvents lblMan As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents lblStationen As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblPlanung As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblALB As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblTakt As System.Windows.Forms.Label
	Public WithEvents fraProjectInfo As System.Windows.Forms.GroupBox
	Public WithEvents lblAuslMinT As System.Windows.Forms.Label
	Public WithEvents lblAuslMaxT As System.Windows.Forms.Label
	Public WithEvents lblAuslST As System.Windows.Forms.Label
	Public WithEvents lblAuslMin As System.Windows.Forms.Label
	Public WithEvents lblAuslMax As System.Windows.Forms.Label
	Public WithEvents lblAuslSigma As System.Windows.Forms.Label
	Public WithEvents fraAuslastung As System.Windows.Forms.GroupBox
	Public WithEvents lblErgoT As System.Windows.Forms.Label
	Public WithEvents lblErgoA As System.Windows.Forms.Label
	Public WithEvents lblErgoAT As System.Windows.Forms.Label
	Public WithEvents lblErgoBT As System.Windows.Forms.Label
	Public WithEvents lblErgoB As System.Windows.Forms.Label
	Public WithEvents lblErgoCT As System.Windows.Forms.Label
	Public WithEvents lblErgoC As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lblErgo As System.Windows.Forms.Label
	Public WithEvents lblAusl As System.Windows.Forms.Label
	Public WithEvents lblAP As System.Windows.Forms.Label
	Public WithEvents lblAuslT As System.Windows.Forms.Label
	Public WithEvents lblAnzT As System.Windows.Forms.Label
    Public WithEvents fraArbeit As System.Windows.Forms.GroupBox
    Friend WithEvents tabProductVariants As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents WindowBoundsPersistency1 As Selveto.ALB.WindowBoundsPersistency
    Friend WithEvents Label5 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblProcPlan = New System.Windows.Forms.Label
        Me.cmdCloseDlg = New System.Windows.Forms.Button
        Me.fraProjekt = New System.Windows.Forms.GroupBox
        Me.lblProcGraph = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.fraProjectInfo = New System.Windows.Forms.GroupBox
        Me.lblAuto = New System.Windows.Forms.Label
        Me.lblMan = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblStationen = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPlanung = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblALB = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblTakt = New System.Windows.Forms.Label
        Me.fraArbeit = New System.Windows.Forms.GroupBox
        Me.fraAuslastung = New System.Windows.Forms.GroupBox
        Me.lblAuslMinT = New System.Windows.Forms.Label
        Me.lblAuslMaxT = New System.Windows.Forms.Label
        Me.lblAuslST = New System.Windows.Forms.Label
        Me.lblAuslMin = New System.Windows.Forms.Label
        Me.lblAuslMax = New System.Windows.Forms.Label
        Me.lblAuslSigma = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.lblErgoT = New System.Windows.Forms.Label
        Me.lblErgoA = New System.Windows.Forms.Label
        Me.lblErgoAT = New System.Windows.Forms.Label
        Me.lblErgoBT = New System.Windows.Forms.Label
        Me.lblErgoB = New System.Windows.Forms.Label
        Me.lblErgoCT = New System.Windows.Forms.Label
        Me.lblErgoC = New System.Windows.Forms.Label
        Me.lblErgo = New System.Windows.Forms.Label
        Me.lblAusl = New System.Windows.Forms.Label
        Me.lblAP = New System.Windows.Forms.Label
        Me.lblAuslT = New System.Windows.Forms.Label
        Me.lblAnzT = New System.Windows.Forms.Label
        Me.tabProductVariants = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label5 = New System.Windows.Forms.Label
        Me.WindowBoundsPersistency1 = New Selveto.ALB.WindowBoundsPersistency(Me.components)
        Me.fraProjekt.SuspendLayout()
        Me.fraProjectInfo.SuspendLayout()
        Me.fraArbeit.SuspendLayout()
        Me.fraAuslastung.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.tabProductVariants.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProcPlan
        '
        Me.lblProcPlan.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcPlan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcPlan.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcPlan.ForeColor = System.Drawing.Color.Black
        Me.lblProcPlan.Location = New System.Drawing.Point(8, 36)
        Me.lblProcPlan.Name = "lblProcPlan"
        Me.lblProcPlan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcPlan.Size = New System.Drawing.Size(169, 20)
        Me.lblProcPlan.TabIndex = 25
        Me.lblProcPlan.Text = "flat"
        '
        'cmdCloseDlg
        '
        Me.cmdCloseDlg.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCloseDlg.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCloseDlg.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCloseDlg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCloseDlg.Location = New System.Drawing.Point(405, 407)
        Me.cmdCloseDlg.Name = "cmdCloseDlg"
        Me.cmdCloseDlg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCloseDlg.Size = New System.Drawing.Size(85, 25)
        Me.cmdCloseDlg.TabIndex = 40
        Me.cmdCloseDlg.Text = "Close"
        Me.cmdCloseDlg.UseVisualStyleBackColor = False
        '
        'fraProjekt
        '
        Me.fraProjekt.BackColor = System.Drawing.SystemColors.Control
        Me.fraProjekt.Controls.Add(Me.lblProcGraph)
        Me.fraProjekt.Controls.Add(Me.Label6)
        Me.fraProjekt.Controls.Add(Me.lblProcPlan)
        Me.fraProjekt.Controls.Add(Me.Label8)
        Me.fraProjekt.ForeColor = System.Drawing.Color.Black
        Me.fraProjekt.Location = New System.Drawing.Point(5, 12)
        Me.fraProjekt.Name = "fraProjekt"
        Me.fraProjekt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraProjekt.Size = New System.Drawing.Size(459, 71)
        Me.fraProjekt.TabIndex = 23
        Me.fraProjekt.TabStop = False
        Me.fraProjekt.Text = "Project Data"
        '
        'lblProcGraph
        '
        Me.lblProcGraph.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcGraph.ForeColor = System.Drawing.Color.Black
        Me.lblProcGraph.Location = New System.Drawing.Point(184, 36)
        Me.lblProcGraph.Name = "lblProcGraph"
        Me.lblProcGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcGraph.Size = New System.Drawing.Size(265, 20)
        Me.lblProcGraph.TabIndex = 27
        Me.lblProcGraph.Text = "process graph"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(184, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Process graph"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(8, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(113, 17)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Process plan"
        '
        'fraProjectInfo
        '
        Me.fraProjectInfo.BackColor = System.Drawing.SystemColors.Control
        Me.fraProjectInfo.Controls.Add(Me.Label5)
        Me.fraProjectInfo.Controls.Add(Me.lblAuto)
        Me.fraProjectInfo.Controls.Add(Me.lblMan)
        Me.fraProjectInfo.Controls.Add(Me.Label10)
        Me.fraProjectInfo.Controls.Add(Me.lblStationen)
        Me.fraProjectInfo.Controls.Add(Me.Label4)
        Me.fraProjectInfo.Controls.Add(Me.Label1)
        Me.fraProjectInfo.Controls.Add(Me.lblPlanung)
        Me.fraProjectInfo.Controls.Add(Me.Label2)
        Me.fraProjectInfo.Controls.Add(Me.lblALB)
        Me.fraProjectInfo.Controls.Add(Me.Label3)
        Me.fraProjectInfo.Controls.Add(Me.lblTakt)
        Me.fraProjectInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraProjectInfo.Location = New System.Drawing.Point(8, 8)
        Me.fraProjectInfo.Name = "fraProjectInfo"
        Me.fraProjectInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraProjectInfo.Size = New System.Drawing.Size(481, 115)
        Me.fraProjectInfo.TabIndex = 22
        Me.fraProjectInfo.TabStop = False
        Me.fraProjectInfo.Text = "Project Data"
        '
        'lblAuto
        '
        Me.lblAuto.BackColor = System.Drawing.Color.Transparent
        Me.lblAuto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuto.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuto.ForeColor = System.Drawing.Color.Black
        Me.lblAuto.Location = New System.Drawing.Point(318, 78)
        Me.lblAuto.Name = "lblAuto"
        Me.lblAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuto.Size = New System.Drawing.Size(41, 20)
        Me.lblAuto.TabIndex = 39
        Me.lblAuto.Text = "auto"
        Me.lblAuto.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMan
        '
        Me.lblMan.BackColor = System.Drawing.Color.Transparent
        Me.lblMan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMan.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMan.ForeColor = System.Drawing.Color.Black
        Me.lblMan.Location = New System.Drawing.Point(411, 79)
        Me.lblMan.Name = "lblMan"
        Me.lblMan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMan.Size = New System.Drawing.Size(48, 19)
        Me.lblMan.TabIndex = 37
        Me.lblMan.Text = "man"
        Me.lblMan.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(363, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "manual"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStationen
        '
        Me.lblStationen.BackColor = System.Drawing.Color.Transparent
        Me.lblStationen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStationen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStationen.ForeColor = System.Drawing.Color.Black
        Me.lblStationen.Location = New System.Drawing.Point(114, 78)
        Me.lblStationen.Name = "lblStationen"
        Me.lblStationen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStationen.Size = New System.Drawing.Size(48, 20)
        Me.lblStationen.TabIndex = 35
        Me.lblStationen.Text = "stat"
        Me.lblStationen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(19, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Number of stations"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(18, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Project"
        '
        'lblPlanung
        '
        Me.lblPlanung.BackColor = System.Drawing.SystemColors.Control
        Me.lblPlanung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPlanung.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlanung.ForeColor = System.Drawing.Color.Black
        Me.lblPlanung.Location = New System.Drawing.Point(19, 43)
        Me.lblPlanung.Name = "lblPlanung"
        Me.lblPlanung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlanung.Size = New System.Drawing.Size(169, 20)
        Me.lblPlanung.TabIndex = 32
        Me.lblPlanung.Text = "project"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(195, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Balancing"
        '
        'lblALB
        '
        Me.lblALB.BackColor = System.Drawing.SystemColors.Control
        Me.lblALB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblALB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALB.ForeColor = System.Drawing.Color.Black
        Me.lblALB.Location = New System.Drawing.Point(195, 43)
        Me.lblALB.Name = "lblALB"
        Me.lblALB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALB.Size = New System.Drawing.Size(185, 20)
        Me.lblALB.TabIndex = 30
        Me.lblALB.Text = "alb"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(387, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Takt time"
        '
        'lblTakt
        '
        Me.lblTakt.BackColor = System.Drawing.SystemColors.Control
        Me.lblTakt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTakt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTakt.ForeColor = System.Drawing.Color.Black
        Me.lblTakt.Location = New System.Drawing.Point(387, 43)
        Me.lblTakt.Name = "lblTakt"
        Me.lblTakt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTakt.Size = New System.Drawing.Size(73, 20)
        Me.lblTakt.TabIndex = 28
        Me.lblTakt.Text = "takt"
        '
        'fraArbeit
        '
        Me.fraArbeit.BackColor = System.Drawing.SystemColors.Control
        Me.fraArbeit.Controls.Add(Me.fraAuslastung)
        Me.fraArbeit.Controls.Add(Me.Frame1)
        Me.fraArbeit.Controls.Add(Me.lblErgo)
        Me.fraArbeit.Controls.Add(Me.lblAusl)
        Me.fraArbeit.Controls.Add(Me.lblAP)
        Me.fraArbeit.Controls.Add(Me.lblAuslT)
        Me.fraArbeit.Controls.Add(Me.lblAnzT)
        Me.fraArbeit.ForeColor = System.Drawing.Color.Black
        Me.fraArbeit.Location = New System.Drawing.Point(3, 90)
        Me.fraArbeit.Name = "fraArbeit"
        Me.fraArbeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraArbeit.Size = New System.Drawing.Size(459, 149)
        Me.fraArbeit.TabIndex = 1
        Me.fraArbeit.TabStop = False
        Me.fraArbeit.Text = "Workstations"
        '
        'fraAuslastung
        '
        Me.fraAuslastung.BackColor = System.Drawing.SystemColors.Control
        Me.fraAuslastung.Controls.Add(Me.lblAuslMinT)
        Me.fraAuslastung.Controls.Add(Me.lblAuslMaxT)
        Me.fraAuslastung.Controls.Add(Me.lblAuslST)
        Me.fraAuslastung.Controls.Add(Me.lblAuslMin)
        Me.fraAuslastung.Controls.Add(Me.lblAuslMax)
        Me.fraAuslastung.Controls.Add(Me.lblAuslSigma)
        Me.fraAuslastung.ForeColor = System.Drawing.Color.Black
        Me.fraAuslastung.Location = New System.Drawing.Point(240, 17)
        Me.fraAuslastung.Name = "fraAuslastung"
        Me.fraAuslastung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAuslastung.Size = New System.Drawing.Size(209, 121)
        Me.fraAuslastung.TabIndex = 10
        Me.fraAuslastung.TabStop = False
        Me.fraAuslastung.Text = "Utilization"
        '
        'lblAuslMinT
        '
        Me.lblAuslMinT.AutoSize = True
        Me.lblAuslMinT.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslMinT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslMinT.ForeColor = System.Drawing.Color.Black
        Me.lblAuslMinT.Location = New System.Drawing.Point(24, 24)
        Me.lblAuslMinT.Name = "lblAuslMinT"
        Me.lblAuslMinT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslMinT.Size = New System.Drawing.Size(48, 13)
        Me.lblAuslMinT.TabIndex = 16
        Me.lblAuslMinT.Text = "Minimum"
        '
        'lblAuslMaxT
        '
        Me.lblAuslMaxT.AutoSize = True
        Me.lblAuslMaxT.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslMaxT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslMaxT.ForeColor = System.Drawing.Color.Black
        Me.lblAuslMaxT.Location = New System.Drawing.Point(24, 56)
        Me.lblAuslMaxT.Name = "lblAuslMaxT"
        Me.lblAuslMaxT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslMaxT.Size = New System.Drawing.Size(51, 13)
        Me.lblAuslMaxT.TabIndex = 15
        Me.lblAuslMaxT.Text = "Maximum"
        '
        'lblAuslST
        '
        Me.lblAuslST.AutoSize = True
        Me.lblAuslST.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslST.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslST.ForeColor = System.Drawing.Color.Black
        Me.lblAuslST.Location = New System.Drawing.Point(24, 88)
        Me.lblAuslST.Name = "lblAuslST"
        Me.lblAuslST.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslST.Size = New System.Drawing.Size(96, 13)
        Me.lblAuslST.TabIndex = 14
        Me.lblAuslST.Text = "Standard deviation"
        '
        'lblAuslMin
        '
        Me.lblAuslMin.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslMin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuslMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslMin.ForeColor = System.Drawing.Color.Black
        Me.lblAuslMin.Location = New System.Drawing.Point(144, 24)
        Me.lblAuslMin.Name = "lblAuslMin"
        Me.lblAuslMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslMin.Size = New System.Drawing.Size(57, 20)
        Me.lblAuslMin.TabIndex = 13
        Me.lblAuslMin.Text = ".min"
        Me.lblAuslMin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAuslMax
        '
        Me.lblAuslMax.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslMax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuslMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslMax.ForeColor = System.Drawing.Color.Black
        Me.lblAuslMax.Location = New System.Drawing.Point(144, 56)
        Me.lblAuslMax.Name = "lblAuslMax"
        Me.lblAuslMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslMax.Size = New System.Drawing.Size(57, 20)
        Me.lblAuslMax.TabIndex = 12
        Me.lblAuslMax.Text = "max"
        Me.lblAuslMax.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAuslSigma
        '
        Me.lblAuslSigma.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslSigma.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuslSigma.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslSigma.ForeColor = System.Drawing.Color.Black
        Me.lblAuslSigma.Location = New System.Drawing.Point(144, 88)
        Me.lblAuslSigma.Name = "lblAuslSigma"
        Me.lblAuslSigma.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslSigma.Size = New System.Drawing.Size(57, 20)
        Me.lblAuslSigma.TabIndex = 11
        Me.lblAuslSigma.Text = "sigma"
        Me.lblAuslSigma.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.lblErgoT)
        Me.Frame1.Controls.Add(Me.lblErgoA)
        Me.Frame1.Controls.Add(Me.lblErgoAT)
        Me.Frame1.Controls.Add(Me.lblErgoBT)
        Me.Frame1.Controls.Add(Me.lblErgoB)
        Me.Frame1.Controls.Add(Me.lblErgoCT)
        Me.Frame1.Controls.Add(Me.lblErgoC)
        Me.Frame1.ForeColor = System.Drawing.Color.Black
        Me.Frame1.Location = New System.Drawing.Point(8, 76)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(205, 61)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "ergonomics"
        '
        'lblErgoT
        '
        Me.lblErgoT.AutoSize = True
        Me.lblErgoT.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoT.ForeColor = System.Drawing.Color.Black
        Me.lblErgoT.Location = New System.Drawing.Point(8, 24)
        Me.lblErgoT.Name = "lblErgoT"
        Me.lblErgoT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoT.Size = New System.Drawing.Size(86, 13)
        Me.lblErgoT.TabIndex = 9
        Me.lblErgoT.Text = "Workplaces with"
        '
        'lblErgoA
        '
        Me.lblErgoA.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblErgoA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoA.ForeColor = System.Drawing.Color.Black
        Me.lblErgoA.Location = New System.Drawing.Point(136, 44)
        Me.lblErgoA.Name = "lblErgoA"
        Me.lblErgoA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoA.Size = New System.Drawing.Size(57, 20)
        Me.lblErgoA.TabIndex = 8
        Me.lblErgoA.Text = "ergomin"
        Me.lblErgoA.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblErgoAT
        '
        Me.lblErgoAT.AutoSize = True
        Me.lblErgoAT.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoAT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoAT.ForeColor = System.Drawing.Color.Black
        Me.lblErgoAT.Location = New System.Drawing.Point(12, 48)
        Me.lblErgoAT.Name = "lblErgoAT"
        Me.lblErgoAT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoAT.Size = New System.Drawing.Size(57, 13)
        Me.lblErgoAT.TabIndex = 7
        Me.lblErgoAT.Text = "Low stress"
        '
        'lblErgoBT
        '
        Me.lblErgoBT.AutoSize = True
        Me.lblErgoBT.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoBT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoBT.ForeColor = System.Drawing.Color.Black
        Me.lblErgoBT.Location = New System.Drawing.Point(12, 72)
        Me.lblErgoBT.Name = "lblErgoBT"
        Me.lblErgoBT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoBT.Size = New System.Drawing.Size(74, 13)
        Me.lblErgoBT.TabIndex = 6
        Me.lblErgoBT.Text = "Medium stress"
        '
        'lblErgoB
        '
        Me.lblErgoB.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblErgoB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoB.ForeColor = System.Drawing.Color.Black
        Me.lblErgoB.Location = New System.Drawing.Point(136, 68)
        Me.lblErgoB.Name = "lblErgoB"
        Me.lblErgoB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoB.Size = New System.Drawing.Size(57, 20)
        Me.lblErgoB.TabIndex = 5
        Me.lblErgoB.Text = "ergomax"
        Me.lblErgoB.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblErgoCT
        '
        Me.lblErgoCT.AutoSize = True
        Me.lblErgoCT.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoCT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoCT.ForeColor = System.Drawing.Color.Black
        Me.lblErgoCT.Location = New System.Drawing.Point(12, 96)
        Me.lblErgoCT.Name = "lblErgoCT"
        Me.lblErgoCT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoCT.Size = New System.Drawing.Size(57, 13)
        Me.lblErgoCT.TabIndex = 4
        Me.lblErgoCT.Text = "high stress"
        '
        'lblErgoC
        '
        Me.lblErgoC.BackColor = System.Drawing.Color.Transparent
        Me.lblErgoC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblErgoC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgoC.ForeColor = System.Drawing.Color.Black
        Me.lblErgoC.Location = New System.Drawing.Point(136, 92)
        Me.lblErgoC.Name = "lblErgoC"
        Me.lblErgoC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgoC.Size = New System.Drawing.Size(57, 20)
        Me.lblErgoC.TabIndex = 3
        Me.lblErgoC.Text = "ergosigma"
        Me.lblErgoC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblErgo
        '
        Me.lblErgo.BackColor = System.Drawing.SystemColors.Control
        Me.lblErgo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblErgo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErgo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblErgo.Location = New System.Drawing.Point(24, 392)
        Me.lblErgo.Name = "lblErgo"
        Me.lblErgo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErgo.Size = New System.Drawing.Size(65, 25)
        Me.lblErgo.TabIndex = 21
        Me.lblErgo.Text = "ergo"
        Me.lblErgo.Visible = False
        '
        'lblAusl
        '
        Me.lblAusl.BackColor = System.Drawing.Color.Transparent
        Me.lblAusl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAusl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAusl.ForeColor = System.Drawing.Color.Black
        Me.lblAusl.Location = New System.Drawing.Point(108, 50)
        Me.lblAusl.Name = "lblAusl"
        Me.lblAusl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAusl.Size = New System.Drawing.Size(57, 20)
        Me.lblAusl.TabIndex = 20
        Me.lblAusl.Text = "100,83%"
        Me.lblAusl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAP
        '
        Me.lblAP.BackColor = System.Drawing.Color.Transparent
        Me.lblAP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAP.ForeColor = System.Drawing.Color.Black
        Me.lblAP.Location = New System.Drawing.Point(108, 21)
        Me.lblAP.Name = "lblAP"
        Me.lblAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAP.Size = New System.Drawing.Size(57, 20)
        Me.lblAP.TabIndex = 19
        Me.lblAP.Text = "ap"
        Me.lblAP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAuslT
        '
        Me.lblAuslT.AutoSize = True
        Me.lblAuslT.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslT.ForeColor = System.Drawing.Color.Black
        Me.lblAuslT.Location = New System.Drawing.Point(16, 50)
        Me.lblAuslT.Name = "lblAuslT"
        Me.lblAuslT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslT.Size = New System.Drawing.Size(52, 13)
        Me.lblAuslT.TabIndex = 18
        Me.lblAuslT.Text = "Utilization"
        '
        'lblAnzT
        '
        Me.lblAnzT.AutoSize = True
        Me.lblAnzT.BackColor = System.Drawing.Color.Transparent
        Me.lblAnzT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnzT.ForeColor = System.Drawing.Color.Black
        Me.lblAnzT.Location = New System.Drawing.Point(16, 21)
        Me.lblAnzT.Name = "lblAnzT"
        Me.lblAnzT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnzT.Size = New System.Drawing.Size(42, 13)
        Me.lblAnzT.TabIndex = 17
        Me.lblAnzT.Text = "Worker"
        '
        'tabProductVariants
        '
        Me.tabProductVariants.Controls.Add(Me.TabPage1)
        Me.tabProductVariants.Location = New System.Drawing.Point(8, 129)
        Me.tabProductVariants.Name = "tabProductVariants"
        Me.tabProductVariants.SelectedIndex = 0
        Me.tabProductVariants.Size = New System.Drawing.Size(482, 268)
        Me.tabProductVariants.TabIndex = 41
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.fraArbeit)
        Me.TabPage1.Controls.Add(Me.fraProjekt)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(474, 242)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(161, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label5.Size = New System.Drawing.Size(148, 13)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Number of automated stations"
        '
        'frmStatistik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(500, 440)
        Me.Controls.Add(Me.tabProductVariants)
        Me.Controls.Add(Me.cmdCloseDlg)
        Me.Controls.Add(Me.fraProjectInfo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(560, 515)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatistik"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "86e2eae1-7ba4-469a-98b6-51d65c63d5d2")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Statistics"
        Me.fraProjekt.ResumeLayout(False)
        Me.fraProjekt.PerformLayout()
        Me.fraProjectInfo.ResumeLayout(False)
        Me.fraProjectInfo.PerformLayout()
        Me.fraArbeit.ResumeLayout(False)
        Me.fraArbeit.PerformLayout()
        Me.fraAuslastung.ResumeLayout(False)
        Me.fraAuslastung.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.tabProductVariants.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
