<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWorkplaceList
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
    Private IsInitializing As Boolean
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtUtilizationNVA As System.Windows.Forms.TextBox
   Public WithEvents txtUtilizationVA As System.Windows.Forms.TextBox
   Public WithEvents txtWorkTimeNVA As System.Windows.Forms.TextBox
   Public WithEvents txtWorkTimeVA As System.Windows.Forms.TextBox
   Public WithEvents txtWorkTime As System.Windows.Forms.TextBox
   Public WithEvents txtIdleTime As System.Windows.Forms.TextBox
   Public WithEvents txtUtilizationTotal As System.Windows.Forms.TextBox
   Public WithEvents TxtWayTime As System.Windows.Forms.TextBox
    Public WithEvents txtSuppressedMC As System.Windows.Forms.TextBox
    Public WithEvents txtMultiCycleCount As System.Windows.Forms.TextBox
    Public WithEvents txtCycleTime As System.Windows.Forms.TextBox
   Public WithEvents cmbWPList As System.Windows.Forms.ComboBox
   Public WithEvents _lblUtilizationNVA_0 As System.Windows.Forms.Label
   Public WithEvents _lblUtilizationVA_6 As System.Windows.Forms.Label
   Public WithEvents _lblWorkTimeVA_0 As System.Windows.Forms.Label
   Public WithEvents _lblWorkTime_6 As System.Windows.Forms.Label
   Public WithEvents _lblwplist_5 As System.Windows.Forms.Label
   Public WithEvents _lblwplist_4 As System.Windows.Forms.Label
   Public WithEvents _lblwplist_3 As System.Windows.Forms.Label
   Public WithEvents _lblwplist_1 As System.Windows.Forms.Label
   Public WithEvents _lblwplist_0 As System.Windows.Forms.Label
   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtUtilizationNVA = New System.Windows.Forms.TextBox
        Me.txtUtilizationVA = New System.Windows.Forms.TextBox
        Me.txtWorkTimeNVA = New System.Windows.Forms.TextBox
        Me.txtWorkTimeVA = New System.Windows.Forms.TextBox
        Me.txtWorkTime = New System.Windows.Forms.TextBox
        Me.txtIdleTime = New System.Windows.Forms.TextBox
        Me.txtUtilizationTotal = New System.Windows.Forms.TextBox
        Me.TxtWayTime = New System.Windows.Forms.TextBox
        Me.txtSuppressedMC = New System.Windows.Forms.TextBox
        Me.txtMultiCycleCount = New System.Windows.Forms.TextBox
        Me.txtCycleTime = New System.Windows.Forms.TextBox
        Me.cmbWPList = New System.Windows.Forms.ComboBox
        Me._lblUtilizationNVA_0 = New System.Windows.Forms.Label
        Me._lblUtilizationVA_6 = New System.Windows.Forms.Label
        Me._lblWorkTimeVA_0 = New System.Windows.Forms.Label
        Me._lblWorkTime_6 = New System.Windows.Forms.Label
        Me._lblwplist_5 = New System.Windows.Forms.Label
        Me._lblwplist_4 = New System.Windows.Forms.Label
        Me._lblwplist_3 = New System.Windows.Forms.Label
        Me._lblwplist_1 = New System.Windows.Forms.Label
        Me._lblwplist_0 = New System.Windows.Forms.Label
        Me.mnuPopUpWPList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpMoveTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpMarkProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopupWPUnbalanceProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.lvWPList = New System.Windows.Forms.ListView
        Me._lblWorkTimeNVA_1 = New System.Windows.Forms.Label
        Me._lblwplist_2 = New System.Windows.Forms.Label
        Me.DragDropExtender1 = New DragDropExtender(Me.components)
        Me.WindowBoundsPersistency1 = New WindowBoundsPersistency(Me.components)
        Me.mnuPopUpWPList.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtUtilizationNVA
        '
        Me.txtUtilizationNVA.AcceptsReturn = True
        Me.txtUtilizationNVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUtilizationNVA.BackColor = System.Drawing.SystemColors.Control
        Me.txtUtilizationNVA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtUtilizationNVA, Nothing)
        Me.txtUtilizationNVA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUtilizationNVA.Location = New System.Drawing.Point(469, 56)
        Me.txtUtilizationNVA.MaxLength = 0
        Me.txtUtilizationNVA.Name = "txtUtilizationNVA"
        Me.txtUtilizationNVA.ReadOnly = True
        Me.txtUtilizationNVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUtilizationNVA.Size = New System.Drawing.Size(45, 20)
        Me.txtUtilizationNVA.TabIndex = 22
        Me.txtUtilizationNVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtUtilizationVA
        '
        Me.txtUtilizationVA.AcceptsReturn = True
        Me.txtUtilizationVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUtilizationVA.BackColor = System.Drawing.SystemColors.Control
        Me.txtUtilizationVA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtUtilizationVA, Nothing)
        Me.txtUtilizationVA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUtilizationVA.Location = New System.Drawing.Point(469, 32)
        Me.txtUtilizationVA.MaxLength = 0
        Me.txtUtilizationVA.Name = "txtUtilizationVA"
        Me.txtUtilizationVA.ReadOnly = True
        Me.txtUtilizationVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUtilizationVA.Size = New System.Drawing.Size(45, 20)
        Me.txtUtilizationVA.TabIndex = 20
        Me.txtUtilizationVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWorkTimeNVA
        '
        Me.txtWorkTimeNVA.AcceptsReturn = True
        Me.txtWorkTimeNVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWorkTimeNVA.BackColor = System.Drawing.SystemColors.Control
        Me.txtWorkTimeNVA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtWorkTimeNVA, Nothing)
        Me.txtWorkTimeNVA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWorkTimeNVA.Location = New System.Drawing.Point(317, 56)
        Me.txtWorkTimeNVA.MaxLength = 0
        Me.txtWorkTimeNVA.Name = "txtWorkTimeNVA"
        Me.txtWorkTimeNVA.ReadOnly = True
        Me.txtWorkTimeNVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWorkTimeNVA.Size = New System.Drawing.Size(45, 20)
        Me.txtWorkTimeNVA.TabIndex = 18
        Me.txtWorkTimeNVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWorkTimeVA
        '
        Me.txtWorkTimeVA.AcceptsReturn = True
        Me.txtWorkTimeVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWorkTimeVA.BackColor = System.Drawing.SystemColors.Control
        Me.txtWorkTimeVA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtWorkTimeVA, Nothing)
        Me.txtWorkTimeVA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWorkTimeVA.Location = New System.Drawing.Point(317, 32)
        Me.txtWorkTimeVA.MaxLength = 0
        Me.txtWorkTimeVA.Name = "txtWorkTimeVA"
        Me.txtWorkTimeVA.ReadOnly = True
        Me.txtWorkTimeVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWorkTimeVA.Size = New System.Drawing.Size(45, 20)
        Me.txtWorkTimeVA.TabIndex = 16
        Me.txtWorkTimeVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWorkTime
        '
        Me.txtWorkTime.AcceptsReturn = True
        Me.txtWorkTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWorkTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtWorkTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtWorkTime, Nothing)
        Me.txtWorkTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWorkTime.Location = New System.Drawing.Point(317, 8)
        Me.txtWorkTime.MaxLength = 0
        Me.txtWorkTime.Name = "txtWorkTime"
        Me.txtWorkTime.ReadOnly = True
        Me.txtWorkTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWorkTime.Size = New System.Drawing.Size(45, 20)
        Me.txtWorkTime.TabIndex = 14
        Me.txtWorkTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIdleTime
        '
        Me.txtIdleTime.AcceptsReturn = True
        Me.txtIdleTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIdleTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtIdleTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtIdleTime, Nothing)
        Me.txtIdleTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIdleTime.Location = New System.Drawing.Point(634, 31)
        Me.txtIdleTime.MaxLength = 0
        Me.txtIdleTime.Name = "txtIdleTime"
        Me.txtIdleTime.ReadOnly = True
        Me.txtIdleTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIdleTime.Size = New System.Drawing.Size(45, 20)
        Me.txtIdleTime.TabIndex = 12
        Me.txtIdleTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtUtilizationTotal
        '
        Me.txtUtilizationTotal.AcceptsReturn = True
        Me.txtUtilizationTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUtilizationTotal.BackColor = System.Drawing.SystemColors.Control
        Me.txtUtilizationTotal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtUtilizationTotal, Nothing)
        Me.txtUtilizationTotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUtilizationTotal.Location = New System.Drawing.Point(469, 8)
        Me.txtUtilizationTotal.MaxLength = 0
        Me.txtUtilizationTotal.Name = "txtUtilizationTotal"
        Me.txtUtilizationTotal.ReadOnly = True
        Me.txtUtilizationTotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUtilizationTotal.Size = New System.Drawing.Size(45, 20)
        Me.txtUtilizationTotal.TabIndex = 11
        Me.txtUtilizationTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtWayTime
        '
        Me.TxtWayTime.AcceptsReturn = True
        Me.TxtWayTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWayTime.BackColor = System.Drawing.SystemColors.Control
        Me.TxtWayTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.TxtWayTime, Nothing)
        Me.TxtWayTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtWayTime.Location = New System.Drawing.Point(634, 57)
        Me.TxtWayTime.MaxLength = 0
        Me.TxtWayTime.Name = "TxtWayTime"
        Me.TxtWayTime.ReadOnly = True
        Me.TxtWayTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtWayTime.Size = New System.Drawing.Size(45, 20)
        Me.TxtWayTime.TabIndex = 9
        Me.TxtWayTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSuppressedMC
        '
        Me.txtSuppressedMC.AcceptsReturn = True
        Me.txtSuppressedMC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuppressedMC.BackColor = System.Drawing.SystemColors.Control
        Me.txtSuppressedMC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtSuppressedMC, Nothing)
        Me.txtSuppressedMC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSuppressedMC.Location = New System.Drawing.Point(165, 56)
        Me.txtSuppressedMC.MaxLength = 0
        Me.txtSuppressedMC.Name = "txtSuppressedMC"
        Me.txtSuppressedMC.ReadOnly = True
        Me.txtSuppressedMC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSuppressedMC.Size = New System.Drawing.Size(45, 20)
        Me.txtSuppressedMC.TabIndex = 7
        Me.txtSuppressedMC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMultiCycleCount
        '
        Me.txtMultiCycleCount.AcceptsReturn = True
        Me.txtMultiCycleCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMultiCycleCount.BackColor = System.Drawing.SystemColors.Control
        Me.txtMultiCycleCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtMultiCycleCount, Nothing)
        Me.txtMultiCycleCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMultiCycleCount.Location = New System.Drawing.Point(165, 32)
        Me.txtMultiCycleCount.MaxLength = 0
        Me.txtMultiCycleCount.Name = "txtMultiCycleCount"
        Me.txtMultiCycleCount.ReadOnly = True
        Me.txtMultiCycleCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMultiCycleCount.Size = New System.Drawing.Size(45, 20)
        Me.txtMultiCycleCount.TabIndex = 5
        Me.txtMultiCycleCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCycleTime
        '
        Me.txtCycleTime.AcceptsReturn = True
        Me.txtCycleTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCycleTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtCycleTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DragDropExtender1.SetDragDropProvider(Me.txtCycleTime, Nothing)
        Me.txtCycleTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleTime.Location = New System.Drawing.Point(634, 5)
        Me.txtCycleTime.MaxLength = 0
        Me.txtCycleTime.Name = "txtCycleTime"
        Me.txtCycleTime.ReadOnly = True
        Me.txtCycleTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleTime.Size = New System.Drawing.Size(45, 20)
        Me.txtCycleTime.TabIndex = 3
        Me.txtCycleTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbWPList
        '
        Me.cmbWPList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbWPList.BackColor = System.Drawing.Color.White
        Me.cmbWPList.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.cmbWPList, Nothing)
        Me.cmbWPList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWPList.ForeColor = System.Drawing.Color.Black
        Me.cmbWPList.Location = New System.Drawing.Point(8, 8)
        Me.cmbWPList.Name = "cmbWPList"
        Me.cmbWPList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbWPList.Size = New System.Drawing.Size(202, 21)
        Me.cmbWPList.TabIndex = 0
        '
        '_lblUtilizationNVA_0
        '
        Me._lblUtilizationNVA_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblUtilizationNVA_0.BackColor = System.Drawing.Color.Transparent
        Me._lblUtilizationNVA_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblUtilizationNVA_0, Nothing)
        Me._lblUtilizationNVA_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUtilizationNVA_0.Location = New System.Drawing.Point(365, 60)
        Me._lblUtilizationNVA_0.Name = "_lblUtilizationNVA_0"
        Me._lblUtilizationNVA_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUtilizationNVA_0.Size = New System.Drawing.Size(105, 13)
        Me._lblUtilizationNVA_0.TabIndex = 23
        Me._lblUtilizationNVA_0.Text = "Utilization NVA [%]:"
        '
        '_lblUtilizationVA_6
        '
        Me._lblUtilizationVA_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblUtilizationVA_6.BackColor = System.Drawing.Color.Transparent
        Me._lblUtilizationVA_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblUtilizationVA_6, Nothing)
        Me._lblUtilizationVA_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblUtilizationVA_6.Location = New System.Drawing.Point(365, 36)
        Me._lblUtilizationVA_6.Name = "_lblUtilizationVA_6"
        Me._lblUtilizationVA_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblUtilizationVA_6.Size = New System.Drawing.Size(105, 13)
        Me._lblUtilizationVA_6.TabIndex = 21
        Me._lblUtilizationVA_6.Text = "Utilization VA [%]:"
        '
        '_lblWorkTimeVA_0
        '
        Me._lblWorkTimeVA_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblWorkTimeVA_0.BackColor = System.Drawing.Color.Transparent
        Me._lblWorkTimeVA_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblWorkTimeVA_0, Nothing)
        Me._lblWorkTimeVA_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblWorkTimeVA_0.Location = New System.Drawing.Point(216, 35)
        Me._lblWorkTimeVA_0.Name = "_lblWorkTimeVA_0"
        Me._lblWorkTimeVA_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblWorkTimeVA_0.Size = New System.Drawing.Size(99, 13)
        Me._lblWorkTimeVA_0.TabIndex = 17
        Me._lblWorkTimeVA_0.Text = "Opr.time VA [min]:"
        '
        '_lblWorkTime_6
        '
        Me._lblWorkTime_6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblWorkTime_6.BackColor = System.Drawing.Color.Transparent
        Me._lblWorkTime_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblWorkTime_6, Nothing)
        Me._lblWorkTime_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblWorkTime_6.Location = New System.Drawing.Point(216, 12)
        Me._lblWorkTime_6.Name = "_lblWorkTime_6"
        Me._lblWorkTime_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblWorkTime_6.Size = New System.Drawing.Size(99, 13)
        Me._lblWorkTime_6.TabIndex = 15
        Me._lblWorkTime_6.Text = "Opr.time [min]:"
        '
        '_lblwplist_5
        '
        Me._lblwplist_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_5.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_5, Nothing)
        Me._lblwplist_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_5.Location = New System.Drawing.Point(520, 36)
        Me._lblwplist_5.Name = "_lblwplist_5"
        Me._lblwplist_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_5.Size = New System.Drawing.Size(112, 13)
        Me._lblwplist_5.TabIndex = 13
        Me._lblwplist_5.Text = "Idle Time [min]:"
        '
        '_lblwplist_4
        '
        Me._lblwplist_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_4.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_4, Nothing)
        Me._lblwplist_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_4.Location = New System.Drawing.Point(365, 12)
        Me._lblwplist_4.Name = "_lblwplist_4"
        Me._lblwplist_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_4.Size = New System.Drawing.Size(105, 13)
        Me._lblwplist_4.TabIndex = 10
        Me._lblwplist_4.Text = "Utilization [%]:"
        '
        '_lblwplist_3
        '
        Me._lblwplist_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_3.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_3, Nothing)
        Me._lblwplist_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_3.Location = New System.Drawing.Point(520, 60)
        Me._lblwplist_3.Name = "_lblwplist_3"
        Me._lblwplist_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_3.Size = New System.Drawing.Size(112, 13)
        Me._lblwplist_3.TabIndex = 8
        Me._lblwplist_3.Text = "WalkBackTime [min]:"
        '
        '_lblwplist_1
        '
        Me._lblwplist_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_1.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_1, Nothing)
        Me._lblwplist_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_1.Location = New System.Drawing.Point(6, 36)
        Me._lblwplist_1.Name = "_lblwplist_1"
        Me._lblwplist_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_1.Size = New System.Drawing.Size(160, 13)
        Me._lblwplist_1.TabIndex = 4
        Me._lblwplist_1.Text = "No. of multi-cycles:"
        '
        '_lblwplist_0
        '
        Me._lblwplist_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_0.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_0, Nothing)
        Me._lblwplist_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_0.Location = New System.Drawing.Point(520, 12)
        Me._lblwplist_0.Name = "_lblwplist_0"
        Me._lblwplist_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_0.Size = New System.Drawing.Size(112, 13)
        Me._lblwplist_0.TabIndex = 2
        Me._lblwplist_0.Text = "Takt time [min]:"
        '
        'mnuPopUpWPList
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.mnuPopUpWPList, Nothing)
        Me.mnuPopUpWPList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpMoveTo, Me.mnuPopUpMarkProcess, Me.mnuPopupWPUnbalanceProcess})
        Me.mnuPopUpWPList.Name = "MnuPopUpWPList"
        Me.mnuPopUpWPList.Size = New System.Drawing.Size(229, 70)
        '
        'mnuPopUpMoveTo
        '
        Me.mnuPopUpMoveTo.Name = "mnuPopUpMoveTo"
        Me.mnuPopUpMoveTo.Size = New System.Drawing.Size(228, 22)
        Me.mnuPopUpMoveTo.Text = "Move To..."
        '
        'mnuPopUpMarkProcess
        '
        Me.mnuPopUpMarkProcess.Name = "mnuPopUpMarkProcess"
        Me.mnuPopUpMarkProcess.Size = New System.Drawing.Size(228, 22)
        Me.mnuPopUpMarkProcess.Text = "Highlight Process In All Windows"
        '
        'mnuPopupWPUnbalanceProcess
        '
        Me.mnuPopupWPUnbalanceProcess.Name = "mnuPopupWPUnbalanceProcess"
        Me.mnuPopupWPUnbalanceProcess.Size = New System.Drawing.Size(228, 22)
        Me.mnuPopupWPUnbalanceProcess.Text = "Unbalance"
        '
        'lvWPList
        '
        Me.lvWPList.AllowColumnReorder = True
        Me.lvWPList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvWPList.ContextMenuStrip = Me.mnuPopUpWPList
        Me.DragDropExtender1.SetDragDropProvider(Me.lvWPList, Nothing)
        Me.lvWPList.HideSelection = False
        Me.lvWPList.Location = New System.Drawing.Point(8, 82)
        Me.lvWPList.Name = "lvWPList"
        Me.lvWPList.Size = New System.Drawing.Size(671, 576)
        Me.lvWPList.TabIndex = 24
        Me.lvWPList.UseCompatibleStateImageBehavior = False
        '
        '_lblWorkTimeNVA_1
        '
        Me._lblWorkTimeNVA_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblWorkTimeNVA_1.BackColor = System.Drawing.Color.Transparent
        Me._lblWorkTimeNVA_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblWorkTimeNVA_1, Nothing)
        Me._lblWorkTimeNVA_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblWorkTimeNVA_1.Location = New System.Drawing.Point(216, 58)
        Me._lblWorkTimeNVA_1.Name = "_lblWorkTimeNVA_1"
        Me._lblWorkTimeNVA_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblWorkTimeNVA_1.Size = New System.Drawing.Size(146, 18)
        Me._lblWorkTimeNVA_1.TabIndex = 26
        Me._lblWorkTimeNVA_1.Text = "Opr.time NVA [min]:"
        '
        '_lblwplist_2
        '
        Me._lblwplist_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblwplist_2.BackColor = System.Drawing.Color.Transparent
        Me._lblwplist_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me._lblwplist_2, Nothing)
        Me._lblwplist_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblwplist_2.Location = New System.Drawing.Point(6, 60)
        Me._lblwplist_2.Name = "_lblwplist_2"
        Me._lblwplist_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblwplist_2.Size = New System.Drawing.Size(204, 16)
        Me._lblwplist_2.TabIndex = 25
        Me._lblwplist_2.Text = "No. of suppressed multi-cycles:"
        '
        'frmWorkplaceList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(687, 667)
        Me.Controls.Add(Me.txtSuppressedMC)
        Me.Controls.Add(Me._lblwplist_2)
        Me.Controls.Add(Me.txtUtilizationNVA)
        Me.Controls.Add(Me.txtUtilizationVA)
        Me.Controls.Add(Me.txtWorkTimeNVA)
        Me.Controls.Add(Me.lvWPList)
        Me.Controls.Add(Me.txtWorkTimeVA)
        Me.Controls.Add(Me.txtWorkTime)
        Me.Controls.Add(Me.txtUtilizationTotal)
        Me.Controls.Add(Me.txtIdleTime)
        Me.Controls.Add(Me.TxtWayTime)
        Me.Controls.Add(Me.txtMultiCycleCount)
        Me.Controls.Add(Me.txtCycleTime)
        Me.Controls.Add(Me.cmbWPList)
        Me.Controls.Add(Me._lblUtilizationNVA_0)
        Me.Controls.Add(Me._lblUtilizationVA_6)
        Me.Controls.Add(Me._lblwplist_5)
        Me.Controls.Add(Me._lblWorkTimeVA_0)
        Me.Controls.Add(Me._lblWorkTime_6)
        Me.Controls.Add(Me._lblwplist_4)
        Me.Controls.Add(Me._lblwplist_3)
        Me.Controls.Add(Me._lblwplist_0)
        Me.Controls.Add(Me._lblwplist_1)
        Me.Controls.Add(Me._lblWorkTimeNVA_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me, Nothing)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(100, 212)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(695, 300)
        Me.Name = "frmWorkplaceList"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "8b951f3e-1562-4967-bc6c-548febf45d52frmWorkplaceList")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Process list  in one workplace "
        Me.mnuPopUpWPList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuPopUpWPList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpMoveTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvWPList As System.Windows.Forms.ListView
    Friend WithEvents DragDropExtender1 As DragDropExtender
    Friend WithEvents mnuPopUpMarkProcess As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _lblWorkTimeNVA_1 As System.Windows.Forms.Label
    Public WithEvents _lblwplist_2 As System.Windows.Forms.Label
    Friend WithEvents mnuPopupWPUnbalanceProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowBoundsPersistency1 As WindowBoundsPersistency
#End Region
End Class
