Partial Class frmBalancing2D
    Inherits System.Windows.Forms.Form

    'HinweisRequired by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBalancing2D))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picSTALeiste = New System.Windows.Forms.Panel()
        Me.lblCalcPeriod = New System.Windows.Forms.Label()
        Me.lblALBCalcPeriod = New System.Windows.Forms.Label()
        Me.lblALBIdleTime = New System.Windows.Forms.Label()
        Me.lblIdleTime = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblOFI = New System.Windows.Forms.Label()
        Me.lblUtilization = New System.Windows.Forms.Label()
        Me.lblALBUtiliyation = New System.Windows.Forms.Label()
        Me.lblVA = New System.Windows.Forms.Label()
        Me.lblALBOFI = New System.Windows.Forms.Label()
        Me.lblWork = New System.Windows.Forms.Label()
        Me.lblALBWork = New System.Windows.Forms.Label()
        Me.imgCarbodyDirection = New System.Windows.Forms.PictureBox()
        Me.LblFahrzeugrichtung = New System.Windows.Forms.Label()
        Me.lblALBAnzSTA = New System.Windows.Forms.Label()
        Me.lblAnzSTA = New System.Windows.Forms.Label()
        Me.lblALBAuslastung = New System.Windows.Forms.Label()
        Me.lblALBAnzAP = New System.Windows.Forms.Label()
        Me.lblALBWegezeit = New System.Windows.Forms.Label()
        Me.lblALBTaktzeit = New System.Windows.Forms.Label()
        Me.lblWegezeit = New System.Windows.Forms.Label()
        Me.lblTaktzeit = New System.Windows.Forms.Label()
        Me.lblAuslastung = New System.Windows.Forms.Label()
        Me.lblAnzAP = New System.Windows.Forms.Label()
        Me.AddFlowALB = New Lassalle.Flow.AddFlow()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuContainerAreaPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuContainerAreaPopUpLockAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContainerAreaPopUpRelease = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContainerAreaPopUpReleaseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuContainerAreaPopUpEditLockedAreas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContainerAreaPopUpShowContainers = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuContainerAreaPopUpRotatePartbins = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuReArrangeMaterialArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSnapContainers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMat = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopupMatFixSide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatFixPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatSeperator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopupMatSwitchSide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatSeperator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopupMatGrafik = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatInNewShelf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatRemoveShelf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatReplaceShelfDlg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupMatSeperator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopupMatEigenschaften = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProcessPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopupProcAllContainerToLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupProcAllContainerToRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcessPopUpToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopUpProcHighlightProcess = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnbalanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStationPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpStationInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopUpStationLockWorkplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationInsertDrift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationReleaseWorkplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopUpStationSupressMulticycle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationRecreateMulticycle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopUpStationEditWorkplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationRenameWorkplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationSeiteDerMaterialbereitstellung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStationSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopUpStationShowWalkways = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParallelStationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowBoundsPersistency1 = New WindowBoundsPersistency(Me.components)
        Me.picSTALeiste.SuspendLayout()
        CType(Me.imgCarbodyDirection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContainerAreaPopUp.SuspendLayout()
        Me.mnuPopupMat.SuspendLayout()
        Me.mnuProcessPopUp.SuspendLayout()
        Me.mnuStationPopUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'picSTALeiste
        '
        Me.picSTALeiste.BackColor = System.Drawing.SystemColors.Control
        Me.picSTALeiste.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picSTALeiste.Controls.Add(Me.lblCalcPeriod)
        Me.picSTALeiste.Controls.Add(Me.lblALBCalcPeriod)
        Me.picSTALeiste.Controls.Add(Me.lblALBIdleTime)
        Me.picSTALeiste.Controls.Add(Me.lblIdleTime)
        Me.picSTALeiste.Controls.Add(Me.Label2)
        Me.picSTALeiste.Controls.Add(Me.lblOFI)
        Me.picSTALeiste.Controls.Add(Me.lblUtilization)
        Me.picSTALeiste.Controls.Add(Me.lblALBUtiliyation)
        Me.picSTALeiste.Controls.Add(Me.lblVA)
        Me.picSTALeiste.Controls.Add(Me.lblALBOFI)
        Me.picSTALeiste.Controls.Add(Me.lblWork)
        Me.picSTALeiste.Controls.Add(Me.lblALBWork)
        Me.picSTALeiste.Controls.Add(Me.imgCarbodyDirection)
        Me.picSTALeiste.Controls.Add(Me.LblFahrzeugrichtung)
        Me.picSTALeiste.Controls.Add(Me.lblALBAnzSTA)
        Me.picSTALeiste.Controls.Add(Me.lblAnzSTA)
        Me.picSTALeiste.Controls.Add(Me.lblALBAuslastung)
        Me.picSTALeiste.Controls.Add(Me.lblALBAnzAP)
        Me.picSTALeiste.Controls.Add(Me.lblALBWegezeit)
        Me.picSTALeiste.Controls.Add(Me.lblALBTaktzeit)
        Me.picSTALeiste.Controls.Add(Me.lblWegezeit)
        Me.picSTALeiste.Controls.Add(Me.lblTaktzeit)
        Me.picSTALeiste.Controls.Add(Me.lblAuslastung)
        Me.picSTALeiste.Controls.Add(Me.lblAnzAP)
        Me.picSTALeiste.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSTALeiste.Dock = System.Windows.Forms.DockStyle.Top
        Me.picSTALeiste.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picSTALeiste.Location = New System.Drawing.Point(0, 0)
        Me.picSTALeiste.Name = "picSTALeiste"
        Me.picSTALeiste.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSTALeiste.Size = New System.Drawing.Size(859, 54)
        Me.picSTALeiste.TabIndex = 1
        Me.picSTALeiste.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picSTALeiste, "Information for balancing")
        '
        'lblCalcPeriod
        '
        Me.lblCalcPeriod.BackColor = System.Drawing.Color.Transparent
        Me.lblCalcPeriod.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCalcPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalcPeriod.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalcPeriod.ForeColor = System.Drawing.Color.Black
        Me.lblCalcPeriod.Location = New System.Drawing.Point(790, 2)
        Me.lblCalcPeriod.Name = "lblCalcPeriod"
        Me.lblCalcPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalcPeriod.Size = New System.Drawing.Size(60, 20)
        Me.lblCalcPeriod.TabIndex = 24
        Me.lblCalcPeriod.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblCalcPeriod, "Calculation period")
        Me.lblCalcPeriod.Visible = False
        '
        'lblALBCalcPeriod
        '
        Me.lblALBCalcPeriod.AutoSize = True
        Me.lblALBCalcPeriod.BackColor = System.Drawing.Color.Transparent
        Me.lblALBCalcPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBCalcPeriod.ForeColor = System.Drawing.Color.Black
        Me.lblALBCalcPeriod.Location = New System.Drawing.Point(702, 6)
        Me.lblALBCalcPeriod.Name = "lblALBCalcPeriod"
        Me.lblALBCalcPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBCalcPeriod.Size = New System.Drawing.Size(66, 13)
        Me.lblALBCalcPeriod.TabIndex = 23
        Me.lblALBCalcPeriod.Text = "Calc. period:"
        Me.lblALBCalcPeriod.Visible = False
        '
        'lblALBIdleTime
        '
        Me.lblALBIdleTime.AutoSize = True
        Me.lblALBIdleTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblALBIdleTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBIdleTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblALBIdleTime.Location = New System.Drawing.Point(702, 29)
        Me.lblALBIdleTime.Name = "lblALBIdleTime"
        Me.lblALBIdleTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBIdleTime.Size = New System.Drawing.Size(78, 13)
        Me.lblALBIdleTime.TabIndex = 22
        Me.lblALBIdleTime.Text = "Idle Time [min]:"
        '
        'lblIdleTime
        '
        Me.lblIdleTime.BackColor = System.Drawing.Color.Transparent
        Me.lblIdleTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIdleTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIdleTime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdleTime.ForeColor = System.Drawing.Color.Black
        Me.lblIdleTime.Location = New System.Drawing.Point(790, 27)
        Me.lblIdleTime.Name = "lblIdleTime"
        Me.lblIdleTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIdleTime.Size = New System.Drawing.Size(60, 20)
        Me.lblIdleTime.TabIndex = 21
        Me.lblIdleTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblIdleTime, "Idle Time of the whole system")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(272, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Opr.time (NVA):"
        '
        'lblOFI
        '
        Me.lblOFI.BackColor = System.Drawing.Color.Transparent
        Me.lblOFI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOFI.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOFI.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOFI.ForeColor = System.Drawing.Color.Black
        Me.lblOFI.Location = New System.Drawing.Point(360, 27)
        Me.lblOFI.Name = "lblOFI"
        Me.lblOFI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOFI.Size = New System.Drawing.Size(60, 20)
        Me.lblOFI.TabIndex = 19
        Me.lblOFI.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblOFI, "Sum of all NVA operations")
        '
        'lblUtilization
        '
        Me.lblUtilization.BackColor = System.Drawing.Color.Transparent
        Me.lblUtilization.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUtilization.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUtilization.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUtilization.ForeColor = System.Drawing.Color.Black
        Me.lblUtilization.Location = New System.Drawing.Point(639, 27)
        Me.lblUtilization.Name = "lblUtilization"
        Me.lblUtilization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUtilization.Size = New System.Drawing.Size(60, 20)
        Me.lblUtilization.TabIndex = 18
        Me.lblUtilization.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblUtilization, "VA utilization of the whole system")
        '
        'lblALBUtiliyation
        '
        Me.lblALBUtiliyation.AutoSize = True
        Me.lblALBUtiliyation.BackColor = System.Drawing.SystemColors.Control
        Me.lblALBUtiliyation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBUtiliyation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblALBUtiliyation.Location = New System.Drawing.Point(551, 29)
        Me.lblALBUtiliyation.Name = "lblALBUtiliyation"
        Me.lblALBUtiliyation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBUtiliyation.Size = New System.Drawing.Size(64, 13)
        Me.lblALBUtiliyation.TabIndex = 17
        Me.lblALBUtiliyation.Text = "Utiliza. (VA):"
        '
        'lblVA
        '
        Me.lblVA.BackColor = System.Drawing.Color.Transparent
        Me.lblVA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVA.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVA.ForeColor = System.Drawing.Color.Black
        Me.lblVA.Location = New System.Drawing.Point(210, 27)
        Me.lblVA.Name = "lblVA"
        Me.lblVA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVA.Size = New System.Drawing.Size(60, 20)
        Me.lblVA.TabIndex = 16
        Me.lblVA.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblVA, "Sum of all VA operations")
        '
        'lblALBOFI
        '
        Me.lblALBOFI.AutoSize = True
        Me.lblALBOFI.BackColor = System.Drawing.SystemColors.Control
        Me.lblALBOFI.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBOFI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblALBOFI.Location = New System.Drawing.Point(121, 29)
        Me.lblALBOFI.Name = "lblALBOFI"
        Me.lblALBOFI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBOFI.Size = New System.Drawing.Size(72, 13)
        Me.lblALBOFI.TabIndex = 15
        Me.lblALBOFI.Text = "Opr.time (VA):"
        '
        'lblWork
        '
        Me.lblWork.BackColor = System.Drawing.Color.Transparent
        Me.lblWork.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWork.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWork.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWork.ForeColor = System.Drawing.Color.Black
        Me.lblWork.Location = New System.Drawing.Point(58, 27)
        Me.lblWork.Name = "lblWork"
        Me.lblWork.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWork.Size = New System.Drawing.Size(60, 20)
        Me.lblWork.TabIndex = 14
        Me.lblWork.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblWork, "total process time")
        '
        'lblALBWork
        '
        Me.lblALBWork.AutoSize = True
        Me.lblALBWork.BackColor = System.Drawing.SystemColors.Control
        Me.lblALBWork.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBWork.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblALBWork.Location = New System.Drawing.Point(4, 29)
        Me.lblALBWork.Name = "lblALBWork"
        Me.lblALBWork.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBWork.Size = New System.Drawing.Size(49, 13)
        Me.lblALBWork.TabIndex = 13
        Me.lblALBWork.Text = "Opr.time:"
        '
        'imgCarbodyDirection
        '
        Me.imgCarbodyDirection.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgCarbodyDirection.Image = CType(resources.GetObject("imgCarbodyDirection.Image"), System.Drawing.Image)
        Me.imgCarbodyDirection.Location = New System.Drawing.Point(639, 2)
        Me.imgCarbodyDirection.Name = "imgCarbodyDirection"
        Me.imgCarbodyDirection.Size = New System.Drawing.Size(46, 22)
        Me.imgCarbodyDirection.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgCarbodyDirection.TabIndex = 25
        Me.imgCarbodyDirection.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imgCarbodyDirection, "Body direction along line")
        Me.imgCarbodyDirection.Visible = False
        '
        'LblFahrzeugrichtung
        '
        Me.LblFahrzeugrichtung.BackColor = System.Drawing.SystemColors.Control
        Me.LblFahrzeugrichtung.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblFahrzeugrichtung.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblFahrzeugrichtung.Location = New System.Drawing.Point(551, 6)
        Me.LblFahrzeugrichtung.Name = "LblFahrzeugrichtung"
        Me.LblFahrzeugrichtung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblFahrzeugrichtung.Size = New System.Drawing.Size(77, 13)
        Me.LblFahrzeugrichtung.TabIndex = 12
        Me.LblFahrzeugrichtung.Text = "Body Direct.:"
        Me.LblFahrzeugrichtung.Visible = False
        '
        'lblALBAnzSTA
        '
        Me.lblALBAnzSTA.AutoSize = True
        Me.lblALBAnzSTA.BackColor = System.Drawing.Color.Transparent
        Me.lblALBAnzSTA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBAnzSTA.ForeColor = System.Drawing.Color.Black
        Me.lblALBAnzSTA.Location = New System.Drawing.Point(272, 6)
        Me.lblALBAnzSTA.Name = "lblALBAnzSTA"
        Me.lblALBAnzSTA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBAnzSTA.Size = New System.Drawing.Size(48, 13)
        Me.lblALBAnzSTA.TabIndex = 11
        Me.lblALBAnzSTA.Text = "Stations:"
        '
        'lblAnzSTA
        '
        Me.lblAnzSTA.BackColor = System.Drawing.Color.Transparent
        Me.lblAnzSTA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAnzSTA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnzSTA.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnzSTA.ForeColor = System.Drawing.Color.Black
        Me.lblAnzSTA.Location = New System.Drawing.Point(360, 2)
        Me.lblAnzSTA.Name = "lblAnzSTA"
        Me.lblAnzSTA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnzSTA.Size = New System.Drawing.Size(60, 20)
        Me.lblAnzSTA.TabIndex = 10
        Me.lblAnzSTA.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblAnzSTA, "Total number of stations")
        '
        'lblALBAuslastung
        '
        Me.lblALBAuslastung.AutoSize = True
        Me.lblALBAuslastung.BackColor = System.Drawing.Color.Transparent
        Me.lblALBAuslastung.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBAuslastung.ForeColor = System.Drawing.Color.Black
        Me.lblALBAuslastung.Location = New System.Drawing.Point(423, 29)
        Me.lblALBAuslastung.Name = "lblALBAuslastung"
        Me.lblALBAuslastung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBAuslastung.Size = New System.Drawing.Size(55, 13)
        Me.lblALBAuslastung.TabIndex = 9
        Me.lblALBAuslastung.Text = "Utilization:"
        '
        'lblALBAnzAP
        '
        Me.lblALBAnzAP.AutoSize = True
        Me.lblALBAnzAP.BackColor = System.Drawing.Color.Transparent
        Me.lblALBAnzAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBAnzAP.ForeColor = System.Drawing.Color.Black
        Me.lblALBAnzAP.Location = New System.Drawing.Point(423, 6)
        Me.lblALBAnzAP.Name = "lblALBAnzAP"
        Me.lblALBAnzAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBAnzAP.Size = New System.Drawing.Size(45, 13)
        Me.lblALBAnzAP.TabIndex = 8
        Me.lblALBAnzAP.Text = "Worker:"
        '
        'lblALBWegezeit
        '
        Me.lblALBWegezeit.AutoSize = True
        Me.lblALBWegezeit.BackColor = System.Drawing.Color.Transparent
        Me.lblALBWegezeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBWegezeit.ForeColor = System.Drawing.Color.Black
        Me.lblALBWegezeit.Location = New System.Drawing.Point(121, 6)
        Me.lblALBWegezeit.Name = "lblALBWegezeit"
        Me.lblALBWegezeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBWegezeit.Size = New System.Drawing.Size(83, 13)
        Me.lblALBWegezeit.TabIndex = 7
        Me.lblALBWegezeit.Text = "WalkBackTime:"
        '
        'lblALBTaktzeit
        '
        Me.lblALBTaktzeit.AutoSize = True
        Me.lblALBTaktzeit.BackColor = System.Drawing.Color.Transparent
        Me.lblALBTaktzeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALBTaktzeit.ForeColor = System.Drawing.Color.Black
        Me.lblALBTaktzeit.Location = New System.Drawing.Point(4, 6)
        Me.lblALBTaktzeit.Name = "lblALBTaktzeit"
        Me.lblALBTaktzeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALBTaktzeit.Size = New System.Drawing.Size(58, 13)
        Me.lblALBTaktzeit.TabIndex = 6
        Me.lblALBTaktzeit.Text = "Takt time:"
        '
        'lblWegezeit
        '
        Me.lblWegezeit.BackColor = System.Drawing.Color.Transparent
        Me.lblWegezeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWegezeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWegezeit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWegezeit.ForeColor = System.Drawing.Color.Black
        Me.lblWegezeit.Location = New System.Drawing.Point(210, 2)
        Me.lblWegezeit.Name = "lblWegezeit"
        Me.lblWegezeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWegezeit.Size = New System.Drawing.Size(60, 20)
        Me.lblWegezeit.TabIndex = 5
        Me.lblWegezeit.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblWegezeit, "Walk Time")
        '
        'lblTaktzeit
        '
        Me.lblTaktzeit.BackColor = System.Drawing.Color.Transparent
        Me.lblTaktzeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTaktzeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaktzeit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaktzeit.ForeColor = System.Drawing.Color.Black
        Me.lblTaktzeit.Location = New System.Drawing.Point(58, 2)
        Me.lblTaktzeit.Name = "lblTaktzeit"
        Me.lblTaktzeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaktzeit.Size = New System.Drawing.Size(60, 20)
        Me.lblTaktzeit.TabIndex = 4
        Me.lblTaktzeit.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblTaktzeit, "Takt time")
        '
        'lblAuslastung
        '
        Me.lblAuslastung.BackColor = System.Drawing.Color.Transparent
        Me.lblAuslastung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuslastung.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuslastung.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuslastung.ForeColor = System.Drawing.Color.Black
        Me.lblAuslastung.Location = New System.Drawing.Point(486, 27)
        Me.lblAuslastung.Name = "lblAuslastung"
        Me.lblAuslastung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuslastung.Size = New System.Drawing.Size(60, 20)
        Me.lblAuslastung.TabIndex = 3
        Me.lblAuslastung.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblAuslastung, "Utilization of the whole system")
        '
        'lblAnzAP
        '
        Me.lblAnzAP.BackColor = System.Drawing.Color.Transparent
        Me.lblAnzAP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAnzAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnzAP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnzAP.ForeColor = System.Drawing.Color.Black
        Me.lblAnzAP.Location = New System.Drawing.Point(486, 2)
        Me.lblAnzAP.Name = "lblAnzAP"
        Me.lblAnzAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnzAP.Size = New System.Drawing.Size(60, 20)
        Me.lblAnzAP.TabIndex = 2
        Me.lblAnzAP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblAnzAP, "Number of manned stations")
        '
        'AddFlowALB
        '
        Me.AddFlowALB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFlowALB.Location = New System.Drawing.Point(0, 54)
        Me.AddFlowALB.Name = "AddFlowALB"
        Me.AddFlowALB.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.BindingScrollbarsToContentSize
        Me.AddFlowALB.Size = New System.Drawing.Size(859, 267)
        Me.AddFlowALB.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "laengs vorwaerts.gif")
        Me.ImageList1.Images.SetKeyName(1, "laengs rueckwaerts.gif")
        Me.ImageList1.Images.SetKeyName(2, "rechts.gif")
        Me.ImageList1.Images.SetKeyName(3, "links.gif")
        '
        'mnuContainerAreaPopUp
        '
        Me.mnuContainerAreaPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContainerAreaPopUpLockAll, Me.mnuContainerAreaPopUpRelease, Me.mnuContainerAreaPopUpReleaseAll, Me.ToolStripSeparator1, Me.mnuContainerAreaPopUpEditLockedAreas, Me.mnuContainerAreaPopUpShowContainers, Me.ToolStripSeparator3, Me.mnuContainerAreaPopUpRotatePartbins, Me.ToolStripSeparator2, Me.mnuReArrangeMaterialArea, Me.mnuSnapContainers})
        Me.mnuContainerAreaPopUp.Name = "mnuContainerAreaPopUp"
        Me.mnuContainerAreaPopUp.ShowCheckMargin = True
        Me.mnuContainerAreaPopUp.ShowImageMargin = False
        Me.mnuContainerAreaPopUp.Size = New System.Drawing.Size(222, 220)
        '
        'mnuContainerAreaPopUpLockAll
        '
        Me.mnuContainerAreaPopUpLockAll.Name = "mnuContainerAreaPopUpLockAll"
        Me.mnuContainerAreaPopUpLockAll.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpLockAll.Text = "Lock &All"
        '
        'mnuContainerAreaPopUpRelease
        '
        Me.mnuContainerAreaPopUpRelease.Name = "mnuContainerAreaPopUpRelease"
        Me.mnuContainerAreaPopUpRelease.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpRelease.Text = "&Unlock"
        '
        'mnuContainerAreaPopUpReleaseAll
        '
        Me.mnuContainerAreaPopUpReleaseAll.Name = "mnuContainerAreaPopUpReleaseAll"
        Me.mnuContainerAreaPopUpReleaseAll.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpReleaseAll.Text = "U&nlock All"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(218, 6)
        '
        'mnuContainerAreaPopUpEditLockedAreas
        '
        Me.mnuContainerAreaPopUpEditLockedAreas.Name = "mnuContainerAreaPopUpEditLockedAreas"
        Me.mnuContainerAreaPopUpEditLockedAreas.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpEditLockedAreas.Text = "Locked A&reas..."
        '
        'mnuContainerAreaPopUpShowContainers
        '
        Me.mnuContainerAreaPopUpShowContainers.Name = "mnuContainerAreaPopUpShowContainers"
        Me.mnuContainerAreaPopUpShowContainers.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpShowContainers.Text = "&Parts bins and Shelves..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(218, 6)
        '
        'mnuContainerAreaPopUpRotatePartbins
        '
        Me.mnuContainerAreaPopUpRotatePartbins.CheckOnClick = True
        Me.mnuContainerAreaPopUpRotatePartbins.Name = "mnuContainerAreaPopUpRotatePartbins"
        Me.mnuContainerAreaPopUpRotatePartbins.Size = New System.Drawing.Size(221, 22)
        Me.mnuContainerAreaPopUpRotatePartbins.Text = "Rotate all Containers by 90°"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(218, 6)
        '
        'mnuReArrangeMaterialArea
        '
        Me.mnuReArrangeMaterialArea.Name = "mnuReArrangeMaterialArea"
        Me.mnuReArrangeMaterialArea.Size = New System.Drawing.Size(221, 22)
        Me.mnuReArrangeMaterialArea.Text = "&Re-Arrange Material"
        '
        'mnuSnapContainers
        '
        Me.mnuSnapContainers.Checked = True
        Me.mnuSnapContainers.CheckOnClick = True
        Me.mnuSnapContainers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSnapContainers.Name = "mnuSnapContainers"
        Me.mnuSnapContainers.Size = New System.Drawing.Size(221, 22)
        Me.mnuSnapContainers.Text = "&Snap"
        '
        'mnuPopupMat
        '
        Me.mnuPopupMat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopupMatFixSide, Me.mnuPopupMatFixPosition, Me.mnuPopupMatSeperator1, Me.mnuPopupMatSwitchSide, Me.mnuPopupMatSeperator2, Me.mnuPopupMatGrafik, Me.mnuPopupMatInNewShelf, Me.mnuPopupMatRemoveShelf, Me.mnuPopupMatReplaceShelfDlg, Me.mnuPopupMatSeperator3, Me.mnuPopupMatEigenschaften})
        Me.mnuPopupMat.Name = "ContextMenuStrip1"
        Me.mnuPopupMat.ShowCheckMargin = True
        Me.mnuPopupMat.ShowImageMargin = False
        Me.mnuPopupMat.Size = New System.Drawing.Size(202, 198)
        '
        'mnuPopupMatFixSide
        '
        Me.mnuPopupMatFixSide.Name = "mnuPopupMatFixSide"
        Me.mnuPopupMatFixSide.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatFixSide.Text = "Fixed Side"
        '
        'mnuPopupMatFixPosition
        '
        Me.mnuPopupMatFixPosition.Name = "mnuPopupMatFixPosition"
        Me.mnuPopupMatFixPosition.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatFixPosition.Text = "Fixed Position"
        '
        'mnuPopupMatSeperator1
        '
        Me.mnuPopupMatSeperator1.Name = "mnuPopupMatSeperator1"
        Me.mnuPopupMatSeperator1.Size = New System.Drawing.Size(198, 6)
        '
        'mnuPopupMatSwitchSide
        '
        Me.mnuPopupMatSwitchSide.Name = "mnuPopupMatSwitchSide"
        Me.mnuPopupMatSwitchSide.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatSwitchSide.Text = "Switch to other Side"
        '
        'mnuPopupMatSeperator2
        '
        Me.mnuPopupMatSeperator2.Name = "mnuPopupMatSeperator2"
        Me.mnuPopupMatSeperator2.Size = New System.Drawing.Size(198, 6)
        '
        'mnuPopupMatGrafik
        '
        Me.mnuPopupMatGrafik.Name = "mnuPopupMatGrafik"
        Me.mnuPopupMatGrafik.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatGrafik.Text = "Show graphics"
        '
        'mnuPopupMatInNewShelf
        '
        Me.mnuPopupMatInNewShelf.Name = "mnuPopupMatInNewShelf"
        Me.mnuPopupMatInNewShelf.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatInNewShelf.Text = "In new shelf"
        '
        'mnuPopupMatRemoveShelf
        '
        Me.mnuPopupMatRemoveShelf.Name = "mnuPopupMatRemoveShelf"
        Me.mnuPopupMatRemoveShelf.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatRemoveShelf.Text = "Remove shelf"
        '
        'mnuPopupMatReplaceShelfDlg
        '
        Me.mnuPopupMatReplaceShelfDlg.Name = "mnuPopupMatReplaceShelfDlg"
        Me.mnuPopupMatReplaceShelfDlg.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatReplaceShelfDlg.Text = "Replace with other shelf"
        '
        'mnuPopupMatSeperator3
        '
        Me.mnuPopupMatSeperator3.Name = "mnuPopupMatSeperator3"
        Me.mnuPopupMatSeperator3.Size = New System.Drawing.Size(198, 6)
        '
        'mnuPopupMatEigenschaften
        '
        Me.mnuPopupMatEigenschaften.Name = "mnuPopupMatEigenschaften"
        Me.mnuPopupMatEigenschaften.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopupMatEigenschaften.Text = "Properties"
        '
        'mnuProcessPopUp
        '
        Me.mnuProcessPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopupProcAllContainerToLeft, Me.mnuPopupProcAllContainerToRight, Me.ProcessPopUpToolStripSeparator1, Me.mnuPopUpProcHighlightProcess, Me.UnbalanceToolStripMenuItem})
        Me.mnuProcessPopUp.Name = "mnuProcessPopUp"
        Me.mnuProcessPopUp.ShowImageMargin = False
        Me.mnuProcessPopUp.Size = New System.Drawing.Size(275, 98)
        '
        'mnuPopupProcAllContainerToLeft
        '
        Me.mnuPopupProcAllContainerToLeft.Name = "mnuPopupProcAllContainerToLeft"
        Me.mnuPopupProcAllContainerToLeft.Size = New System.Drawing.Size(274, 22)
        Me.mnuPopupProcAllContainerToLeft.Text = "Move Containers of the Process to left Side"
        '
        'mnuPopupProcAllContainerToRight
        '
        Me.mnuPopupProcAllContainerToRight.Name = "mnuPopupProcAllContainerToRight"
        Me.mnuPopupProcAllContainerToRight.Size = New System.Drawing.Size(274, 22)
        Me.mnuPopupProcAllContainerToRight.Text = "Move Containers of the Process to right Side"
        '
        'ProcessPopUpToolStripSeparator1
        '
        Me.ProcessPopUpToolStripSeparator1.Name = "ProcessPopUpToolStripSeparator1"
        Me.ProcessPopUpToolStripSeparator1.Size = New System.Drawing.Size(271, 6)
        '
        'mnuPopUpProcHighlightProcess
        '
        Me.mnuPopUpProcHighlightProcess.Name = "mnuPopUpProcHighlightProcess"
        Me.mnuPopUpProcHighlightProcess.Size = New System.Drawing.Size(274, 22)
        Me.mnuPopUpProcHighlightProcess.Text = "Highlight Process In All Windows"
        '
        'UnbalanceToolStripMenuItem
        '
        Me.UnbalanceToolStripMenuItem.Name = "UnbalanceToolStripMenuItem"
        Me.UnbalanceToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.UnbalanceToolStripMenuItem.Text = "Unbalance"
        '
        'mnuStationPopUp
        '
        Me.mnuStationPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpStationInsert, Me.mnuPopUpStationDelete, Me.ToolStripMenuItem1, Me.mnuPopUpStationTools, Me.mnuPopUpStationSeparator1, Me.mnuPopUpStationLockWorkplace, Me.mnuPopUpStationInsertDrift, Me.mnuPopUpStationReleaseWorkplace, Me.mnuPopUpStationSeparator2, Me.mnuPopUpStationSupressMulticycle, Me.mnuPopUpStationRecreateMulticycle, Me.mnuPopUpStationSeparator3, Me.mnuPopUpStationEditWorkplace, Me.mnuPopUpStationRenameWorkplace, Me.mnuPopUpStationSeiteDerMaterialbereitstellung, Me.mnuPopUpStationSeparator4, Me.mnuPopUpStationShowWalkways})
        Me.mnuStationPopUp.Name = "mnuStationPopUp"
        Me.mnuStationPopUp.ShowImageMargin = False
        Me.mnuStationPopUp.Size = New System.Drawing.Size(208, 314)
        '
        'mnuPopUpStationInsert
        '
        Me.mnuPopUpStationInsert.Name = "mnuPopUpStationInsert"
        Me.mnuPopUpStationInsert.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationInsert.Text = "Insert Station"
        '
        'mnuPopUpStationDelete
        '
        Me.mnuPopUpStationDelete.Name = "mnuPopUpStationDelete"
        Me.mnuPopUpStationDelete.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationDelete.Text = "Delete Station"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(207, 22)
        Me.ToolStripMenuItem1.Text = "Parallel station"
        '
        'mnuPopUpStationTools
        '
        Me.mnuPopUpStationTools.Name = "mnuPopUpStationTools"
        Me.mnuPopUpStationTools.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationTools.Text = "Tools"
        '
        'mnuPopUpStationSeparator1
        '
        Me.mnuPopUpStationSeparator1.Name = "mnuPopUpStationSeparator1"
        Me.mnuPopUpStationSeparator1.Size = New System.Drawing.Size(204, 6)
        '
        'mnuPopUpStationLockWorkplace
        '
        Me.mnuPopUpStationLockWorkplace.Name = "mnuPopUpStationLockWorkplace"
        Me.mnuPopUpStationLockWorkplace.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationLockWorkplace.Text = "Block Workplace"
        '
        'mnuPopUpStationInsertDrift
        '
        Me.mnuPopUpStationInsertDrift.Name = "mnuPopUpStationInsertDrift"
        Me.mnuPopUpStationInsertDrift.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationInsertDrift.Text = "Insert Drift Area"
        '
        'mnuPopUpStationReleaseWorkplace
        '
        Me.mnuPopUpStationReleaseWorkplace.Name = "mnuPopUpStationReleaseWorkplace"
        Me.mnuPopUpStationReleaseWorkplace.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationReleaseWorkplace.Text = "Release Workplace"
        '
        'mnuPopUpStationSeparator2
        '
        Me.mnuPopUpStationSeparator2.Name = "mnuPopUpStationSeparator2"
        Me.mnuPopUpStationSeparator2.Size = New System.Drawing.Size(204, 6)
        '
        'mnuPopUpStationSupressMulticycle
        '
        Me.mnuPopUpStationSupressMulticycle.Name = "mnuPopUpStationSupressMulticycle"
        Me.mnuPopUpStationSupressMulticycle.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationSupressMulticycle.Text = "Suppress multi-cycles"
        '
        'mnuPopUpStationRecreateMulticycle
        '
        Me.mnuPopUpStationRecreateMulticycle.Name = "mnuPopUpStationRecreateMulticycle"
        Me.mnuPopUpStationRecreateMulticycle.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationRecreateMulticycle.Text = "Re-create multi-cycles"
        '
        'mnuPopUpStationSeparator3
        '
        Me.mnuPopUpStationSeparator3.Name = "mnuPopUpStationSeparator3"
        Me.mnuPopUpStationSeparator3.Size = New System.Drawing.Size(204, 6)
        '
        'mnuPopUpStationEditWorkplace
        '
        Me.mnuPopUpStationEditWorkplace.Name = "mnuPopUpStationEditWorkplace"
        Me.mnuPopUpStationEditWorkplace.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationEditWorkplace.Text = "Edit Workplace"
        '
        'mnuPopUpStationRenameWorkplace
        '
        Me.mnuPopUpStationRenameWorkplace.Name = "mnuPopUpStationRenameWorkplace"
        Me.mnuPopUpStationRenameWorkplace.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationRenameWorkplace.Text = "Rename Workplace"
        '
        'mnuPopUpStationSeiteDerMaterialbereitstellung
        '
        Me.mnuPopUpStationSeiteDerMaterialbereitstellung.Name = "mnuPopUpStationSeiteDerMaterialbereitstellung"
        Me.mnuPopUpStationSeiteDerMaterialbereitstellung.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationSeiteDerMaterialbereitstellung.Text = "Change side of material supply"
        '
        'mnuPopUpStationSeparator4
        '
        Me.mnuPopUpStationSeparator4.Name = "mnuPopUpStationSeparator4"
        Me.mnuPopUpStationSeparator4.Size = New System.Drawing.Size(204, 6)
        '
        'mnuPopUpStationShowWalkways
        '
        Me.mnuPopUpStationShowWalkways.Name = "mnuPopUpStationShowWalkways"
        Me.mnuPopUpStationShowWalkways.Size = New System.Drawing.Size(207, 22)
        Me.mnuPopUpStationShowWalkways.Text = "Show Walkways"
        '
        'ParallelStationToolStripMenuItem
        '
        Me.ParallelStationToolStripMenuItem.Name = "ParallelStationToolStripMenuItem"
        Me.ParallelStationToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.ParallelStationToolStripMenuItem.Text = "Parallel station"
        '
        'frmBalancing2D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(859, 321)
        Me.Controls.Add(Me.AddFlowALB)
        Me.Controls.Add(Me.picSTALeiste)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(261, 467)
        Me.Name = "frmBalancing2D"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "1e64822d-ebb6-439d-a505-642423f626a1")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Balancing"
        Me.picSTALeiste.ResumeLayout(False)
        Me.picSTALeiste.PerformLayout()
        CType(Me.imgCarbodyDirection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContainerAreaPopUp.ResumeLayout(False)
        Me.mnuPopupMat.ResumeLayout(False)
        Me.mnuProcessPopUp.ResumeLayout(False)
        Me.mnuStationPopUp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
