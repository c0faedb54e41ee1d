Partial Class frmMDIMain
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form-Designer generierter Code"

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMDIMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picInfoLeiste = New System.Windows.Forms.Panel
        Me.lblActivePV = New System.Windows.Forms.Label
        Me.lblAVOBereich = New System.Windows.Forms.Label
        Me.lblAVOMaxZeit = New System.Windows.Forms.Label
        Me.lblAVOZeit = New System.Windows.Forms.Label
        Me.lblAVOName = New System.Windows.Forms.Label
        Me.lblAVONummer = New System.Windows.Forms.Label
        Me.cmdUpdateFromE5 = New System.Windows.Forms.Button
        Me.cmbDisplayValue = New System.Windows.Forms.ComboBox
        Me.cmdProcessColor = New System.Windows.Forms.Button
        Me.cmdAVOBreite = New System.Windows.Forms.Button
        Me.cmdDrucken = New System.Windows.Forms.Button
        Me.cmdSpeichern = New System.Windows.Forms.Button
        Me.cmdKnoten_suchen = New System.Windows.Forms.Button
        Me.cmdAnsicht = New System.Windows.Forms.Button
        Me.timTimer = New System.Windows.Forms.Timer(Me.components)
        Me.picKontrollLeiste = New System.Windows.Forms.Panel
        Me.cmbzoomResourceBarChart = New System.Windows.Forms.ComboBox
        Me.cmbzoomBarChart = New System.Windows.Forms.ComboBox
        Me.rtfText = New System.Windows.Forms.RichTextBox
        Me.cmbModel = New System.Windows.Forms.ComboBox
        Me.cmdMode = New System.Windows.Forms.Button
        Me.lstSorted = New System.Windows.Forms.ListBox
        Me.cmbzoom = New System.Windows.Forms.ComboBox
        Me.cdgProjektColor = New System.Windows.Forms.ColorDialog
        Me.mnuTestSub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._mnuTestSub_1 = New System.Windows.Forms.ToolStripMenuItem
        Me._mnuTestSub_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuDatei = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProjekt_speichern = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProjekt_speichern_unter = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProjekt_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.trenn3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProjectUpdateFromE5 = New System.Windows.Forms.ToolStripMenuItem
        Me.trenn2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProjektDrucken = New System.Windows.Forms.ToolStripMenuItem
        Me.trenn1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuBeenden = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBearbeiten = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuB_Redo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuB_Undo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuKnoten_suchen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuB_Suchen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuB_Kopieren = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsicht = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsAlb = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListBalancing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsUebersicht = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBarGraph = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsResourceBarChart = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAnsLauf = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsWPList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWpToolList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAnsVRG = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsStatistik = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsGruppeGuD = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBNeuBerechnen = New System.Windows.Forms.ToolStripMenuItem
        Me.DadsaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftSideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RightSideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBUnbalance = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuBodyDirection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseDataSet = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBStatVerw = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiWorkerMachineAssignment = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProductVariants = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddProductVariant = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveProductVariant = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBPVSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProcessGraphData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuALBAnsicht = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsALBVor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsALBZeit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsALBMaxZeit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuALBProcColor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsAlbWorkArea = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnsALBHeight = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_extra = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasExcelStaBel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasExcelVorgangliste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasExcelGruppe = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasOptionen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasOptionenEinstellungen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasOptionenLaufwege = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtrasConsistencyCheck = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowNebeneinander = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowUebereinander = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHilfe = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDokumentation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTest = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.picInfoLeiste.SuspendLayout()
        Me.picKontrollLeiste.SuspendLayout()
        CType(Me.mnuTestSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picInfoLeiste
        '
        Me.picInfoLeiste.BackColor = System.Drawing.SystemColors.Control
        Me.picInfoLeiste.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picInfoLeiste.Controls.Add(Me.lblActivePV)
        Me.picInfoLeiste.Controls.Add(Me.lblAVOBereich)
        Me.picInfoLeiste.Controls.Add(Me.lblAVOMaxZeit)
        Me.picInfoLeiste.Controls.Add(Me.lblAVOZeit)
        Me.picInfoLeiste.Controls.Add(Me.lblAVOName)
        Me.picInfoLeiste.Controls.Add(Me.lblAVONummer)
        Me.picInfoLeiste.Cursor = System.Windows.Forms.Cursors.Default
        Me.picInfoLeiste.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picInfoLeiste.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picInfoLeiste.Location = New System.Drawing.Point(0, 652)
        Me.picInfoLeiste.Name = "picInfoLeiste"
        Me.picInfoLeiste.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picInfoLeiste.Size = New System.Drawing.Size(1251, 27)
        Me.picInfoLeiste.TabIndex = 8
        Me.picInfoLeiste.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picInfoLeiste, "Process Infos")
        '
        'lblActivePV
        '
        Me.lblActivePV.BackColor = System.Drawing.SystemColors.Control
        Me.lblActivePV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblActivePV.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblActivePV.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivePV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActivePV.Location = New System.Drawing.Point(758, 2)
        Me.lblActivePV.Name = "lblActivePV"
        Me.lblActivePV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblActivePV.Size = New System.Drawing.Size(400, 20)
        Me.lblActivePV.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.lblActivePV, "Active product variant")
        Me.lblActivePV.Visible = False
        '
        'lblAVOBereich
        '
        Me.lblAVOBereich.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVOBereich.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVOBereich.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVOBereich.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVOBereich.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAVOBereich.Location = New System.Drawing.Point(683, 2)
        Me.lblAVOBereich.Name = "lblAVOBereich"
        Me.lblAVOBereich.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVOBereich.Size = New System.Drawing.Size(47, 20)
        Me.lblAVOBereich.TabIndex = 14
        Me.lblAVOBereich.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblAVOBereich, "Process Station")
        '
        'lblAVOMaxZeit
        '
        Me.lblAVOMaxZeit.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVOMaxZeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVOMaxZeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVOMaxZeit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVOMaxZeit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAVOMaxZeit.Location = New System.Drawing.Point(627, 2)
        Me.lblAVOMaxZeit.Name = "lblAVOMaxZeit"
        Me.lblAVOMaxZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVOMaxZeit.Size = New System.Drawing.Size(47, 20)
        Me.lblAVOMaxZeit.TabIndex = 13
        Me.lblAVOMaxZeit.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblAVOMaxZeit, "Max. process time")
        '
        'lblAVOZeit
        '
        Me.lblAVOZeit.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVOZeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVOZeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVOZeit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVOZeit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAVOZeit.Location = New System.Drawing.Point(571, 2)
        Me.lblAVOZeit.Name = "lblAVOZeit"
        Me.lblAVOZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVOZeit.Size = New System.Drawing.Size(47, 20)
        Me.lblAVOZeit.TabIndex = 12
        Me.lblAVOZeit.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblAVOZeit, "Process time")
        '
        'lblAVOName
        '
        Me.lblAVOName.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVOName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVOName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVOName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVOName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAVOName.Location = New System.Drawing.Point(204, 3)
        Me.lblAVOName.Name = "lblAVOName"
        Me.lblAVOName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVOName.Size = New System.Drawing.Size(361, 20)
        Me.lblAVOName.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.lblAVOName, "Process Description")
        '
        'lblAVONummer
        '
        Me.lblAVONummer.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVONummer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVONummer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVONummer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVONummer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAVONummer.Location = New System.Drawing.Point(4, 2)
        Me.lblAVONummer.Name = "lblAVONummer"
        Me.lblAVONummer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVONummer.Size = New System.Drawing.Size(194, 20)
        Me.lblAVONummer.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.lblAVONummer, "Process-No")
        '
        'cmdUpdateFromE5
        '
        Me.cmdUpdateFromE5.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdateFromE5.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpdateFromE5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateFromE5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdateFromE5.Image = CType(resources.GetObject("cmdUpdateFromE5.Image"), System.Drawing.Image)
        Me.cmdUpdateFromE5.Location = New System.Drawing.Point(34, 4)
        Me.cmdUpdateFromE5.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdUpdateFromE5.Name = "cmdUpdateFromE5"
        Me.cmdUpdateFromE5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpdateFromE5.Size = New System.Drawing.Size(25, 25)
        Me.cmdUpdateFromE5.TabIndex = 22
        Me.cmdUpdateFromE5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdUpdateFromE5, "Reload processes")
        Me.cmdUpdateFromE5.UseVisualStyleBackColor = False
        '
        'cmbDisplayValue
        '
        Me.cmbDisplayValue.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDisplayValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDisplayValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisplayValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDisplayValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDisplayValue.Location = New System.Drawing.Point(504, 4)
        Me.cmbDisplayValue.Name = "cmbDisplayValue"
        Me.cmbDisplayValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDisplayValue.Size = New System.Drawing.Size(137, 21)
        Me.cmbDisplayValue.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.cmbDisplayValue, "Switch of ")
        '
        'cmdProcessColor
        '
        Me.cmdProcessColor.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProcessColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdProcessColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcessColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProcessColor.Image = CType(resources.GetObject("cmdProcessColor.Image"), System.Drawing.Image)
        Me.cmdProcessColor.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdProcessColor.Location = New System.Drawing.Point(368, 4)
        Me.cmdProcessColor.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdProcessColor.Name = "cmdProcessColor"
        Me.cmdProcessColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdProcessColor.Size = New System.Drawing.Size(129, 25)
        Me.cmdProcessColor.TabIndex = 17
        Me.cmdProcessColor.Text = "Work area"
        Me.cmdProcessColor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdProcessColor, "Change process color body point / working height")
        Me.cmdProcessColor.UseVisualStyleBackColor = False
        Me.cmdProcessColor.Visible = False
        '
        'cmdAVOBreite
        '
        Me.cmdAVOBreite.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAVOBreite.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAVOBreite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAVOBreite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAVOBreite.Image = CType(resources.GetObject("cmdAVOBreite.Image"), System.Drawing.Image)
        Me.cmdAVOBreite.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAVOBreite.Location = New System.Drawing.Point(272, 4)
        Me.cmdAVOBreite.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdAVOBreite.Name = "cmdAVOBreite"
        Me.cmdAVOBreite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAVOBreite.Size = New System.Drawing.Size(89, 25)
        Me.cmdAVOBreite.TabIndex = 16
        Me.cmdAVOBreite.Text = "Normal"
        Me.cmdAVOBreite.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdAVOBreite, "Display of the extend of utilization in minutes or percent")
        Me.cmdAVOBreite.UseVisualStyleBackColor = False
        '
        'cmdDrucken
        '
        Me.cmdDrucken.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDrucken.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDrucken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrucken.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDrucken.Image = CType(resources.GetObject("cmdDrucken.Image"), System.Drawing.Image)
        Me.cmdDrucken.Location = New System.Drawing.Point(1120, 24)
        Me.cmdDrucken.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdDrucken.Name = "cmdDrucken"
        Me.cmdDrucken.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDrucken.Size = New System.Drawing.Size(25, 25)
        Me.cmdDrucken.TabIndex = 7
        Me.cmdDrucken.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdDrucken, "Print")
        Me.cmdDrucken.UseVisualStyleBackColor = False
        Me.cmdDrucken.Visible = False
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSpeichern.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSpeichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpeichern.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSpeichern.Image = CType(resources.GetObject("cmdSpeichern.Image"), System.Drawing.Image)
        Me.cmdSpeichern.Location = New System.Drawing.Point(4, 4)
        Me.cmdSpeichern.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSpeichern.Size = New System.Drawing.Size(25, 25)
        Me.cmdSpeichern.TabIndex = 4
        Me.cmdSpeichern.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdSpeichern, "Save Project")
        Me.cmdSpeichern.UseVisualStyleBackColor = False
        '
        'cmdKnoten_suchen
        '
        Me.cmdKnoten_suchen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdKnoten_suchen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdKnoten_suchen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKnoten_suchen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdKnoten_suchen.Image = CType(resources.GetObject("cmdKnoten_suchen.Image"), System.Drawing.Image)
        Me.cmdKnoten_suchen.Location = New System.Drawing.Point(64, 4)
        Me.cmdKnoten_suchen.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdKnoten_suchen.Name = "cmdKnoten_suchen"
        Me.cmdKnoten_suchen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdKnoten_suchen.Size = New System.Drawing.Size(25, 25)
        Me.cmdKnoten_suchen.TabIndex = 3
        Me.cmdKnoten_suchen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdKnoten_suchen, "Search process")
        Me.cmdKnoten_suchen.UseVisualStyleBackColor = False
        '
        'cmdAnsicht
        '
        Me.cmdAnsicht.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnsicht.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnsicht.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnsicht.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnsicht.Image = CType(resources.GetObject("cmdAnsicht.Image"), System.Drawing.Image)
        Me.cmdAnsicht.Location = New System.Drawing.Point(1024, 4)
        Me.cmdAnsicht.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdAnsicht.Name = "cmdAnsicht"
        Me.cmdAnsicht.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnsicht.Size = New System.Drawing.Size(34, 25)
        Me.cmdAnsicht.TabIndex = 1
        Me.cmdAnsicht.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdAnsicht, "Zoom factor")
        Me.cmdAnsicht.UseVisualStyleBackColor = False
        Me.cmdAnsicht.Visible = False
        '
        'timTimer
        '
        Me.timTimer.Interval = 1
        '
        'picKontrollLeiste
        '
        Me.picKontrollLeiste.BackColor = System.Drawing.SystemColors.Control
        Me.picKontrollLeiste.Controls.Add(Me.cmbzoomResourceBarChart)
        Me.picKontrollLeiste.Controls.Add(Me.cmbzoomBarChart)
        Me.picKontrollLeiste.Controls.Add(Me.rtfText)
        Me.picKontrollLeiste.Controls.Add(Me.cmdUpdateFromE5)
        Me.picKontrollLeiste.Controls.Add(Me.cmbDisplayValue)
        Me.picKontrollLeiste.Controls.Add(Me.cmbModel)
        Me.picKontrollLeiste.Controls.Add(Me.cmdMode)
        Me.picKontrollLeiste.Controls.Add(Me.cmdProcessColor)
        Me.picKontrollLeiste.Controls.Add(Me.cmdAVOBreite)
        Me.picKontrollLeiste.Controls.Add(Me.lstSorted)
        Me.picKontrollLeiste.Controls.Add(Me.cmdDrucken)
        Me.picKontrollLeiste.Controls.Add(Me.cmbzoom)
        Me.picKontrollLeiste.Controls.Add(Me.cmdSpeichern)
        Me.picKontrollLeiste.Controls.Add(Me.cmdKnoten_suchen)
        Me.picKontrollLeiste.Controls.Add(Me.cmdAnsicht)
        Me.picKontrollLeiste.Cursor = System.Windows.Forms.Cursors.Default
        Me.picKontrollLeiste.Dock = System.Windows.Forms.DockStyle.Top
        Me.picKontrollLeiste.Font = New System.Drawing.Font("Arial Narrow", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picKontrollLeiste.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.picKontrollLeiste.Location = New System.Drawing.Point(0, 24)
        Me.picKontrollLeiste.Name = "picKontrollLeiste"
        Me.picKontrollLeiste.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picKontrollLeiste.Size = New System.Drawing.Size(1251, 32)
        Me.picKontrollLeiste.TabIndex = 0
        Me.picKontrollLeiste.TabStop = True
        '
        'cmbzoomResourceBarChart
        '
        Me.cmbzoomResourceBarChart.BackColor = System.Drawing.SystemColors.Window
        Me.cmbzoomResourceBarChart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbzoomResourceBarChart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbzoomResourceBarChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbzoomResourceBarChart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbzoomResourceBarChart.Location = New System.Drawing.Point(105, 4)
        Me.cmbzoomResourceBarChart.Name = "cmbzoomResourceBarChart"
        Me.cmbzoomResourceBarChart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbzoomResourceBarChart.Size = New System.Drawing.Size(161, 21)
        Me.cmbzoomResourceBarChart.TabIndex = 25
        '
        'cmbzoomBarChart
        '
        Me.cmbzoomBarChart.BackColor = System.Drawing.SystemColors.Window
        Me.cmbzoomBarChart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbzoomBarChart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbzoomBarChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbzoomBarChart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbzoomBarChart.Location = New System.Drawing.Point(105, 4)
        Me.cmbzoomBarChart.Name = "cmbzoomBarChart"
        Me.cmbzoomBarChart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbzoomBarChart.Size = New System.Drawing.Size(161, 21)
        Me.cmbzoomBarChart.TabIndex = 24
        '
        'rtfText
        '
        Me.rtfText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfText.Location = New System.Drawing.Point(1048, 8)
        Me.rtfText.MinimumSize = New System.Drawing.Size(0, 25)
        Me.rtfText.Name = "rtfText"
        Me.rtfText.Size = New System.Drawing.Size(49, 25)
        Me.rtfText.TabIndex = 23
        Me.rtfText.Text = ""
        Me.rtfText.Visible = False
        '
        'cmbModel
        '
        Me.cmbModel.BackColor = System.Drawing.SystemColors.Window
        Me.cmbModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbModel.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbModel.Location = New System.Drawing.Point(760, 3)
        Me.cmbModel.Name = "cmbModel"
        Me.cmbModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbModel.Size = New System.Drawing.Size(300, 21)
        Me.cmbModel.TabIndex = 19
        Me.cmbModel.Visible = False
        '
        'cmdMode
        '
        Me.cmdMode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMode.Location = New System.Drawing.Point(656, 4)
        Me.cmdMode.MinimumSize = New System.Drawing.Size(0, 25)
        Me.cmdMode.Name = "cmdMode"
        Me.cmdMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMode.Size = New System.Drawing.Size(97, 25)
        Me.cmdMode.TabIndex = 18
        Me.cmdMode.Text = "Average"
        Me.cmdMode.UseVisualStyleBackColor = False
        Me.cmdMode.Visible = False
        '
        'lstSorted
        '
        Me.lstSorted.BackColor = System.Drawing.SystemColors.Window
        Me.lstSorted.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstSorted.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSorted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSorted.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSorted.Location = New System.Drawing.Point(1096, 8)
        Me.lstSorted.MinimumSize = New System.Drawing.Size(0, 25)
        Me.lstSorted.Name = "lstSorted"
        Me.lstSorted.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSorted.Size = New System.Drawing.Size(81, 15)
        Me.lstSorted.Sorted = True
        Me.lstSorted.TabIndex = 15
        Me.lstSorted.Visible = False
        '
        'cmbzoom
        '
        Me.cmbzoom.BackColor = System.Drawing.SystemColors.Window
        Me.cmbzoom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbzoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbzoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbzoom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbzoom.Location = New System.Drawing.Point(104, 4)
        Me.cmbzoom.Name = "cmbzoom"
        Me.cmbzoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbzoom.Size = New System.Drawing.Size(161, 21)
        Me.cmbzoom.TabIndex = 6
        '
        'cdgProjektColor
        '
        Me.cdgProjektColor.Color = System.Drawing.SystemColors.Control
        '
        'mnuTestSub
        '
        Me.mnuTestSub.SetIndex(Me._mnuTestSub_1, CType(1, Short))
        Me._mnuTestSub_1.Name = "_mnuTestSub_1"
        Me._mnuTestSub_1.Size = New System.Drawing.Size(137, 22)
        Me._mnuTestSub_1.Text = "sub menu1"
        Me.mnuTestSub.SetIndex(Me._mnuTestSub_2, CType(2, Short))
        Me._mnuTestSub_2.Name = "_mnuTestSub_2"
        Me._mnuTestSub_2.Size = New System.Drawing.Size(137, 22)
        Me._mnuTestSub_2.Text = "submenu 2"
        '
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDatei, Me.mnuBearbeiten, Me.mnuAnsicht, Me.mnuALB, Me.mnu_extra, Me.mnuWindow, Me.mnuHilfe, Me.mnuTest})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.MdiWindowListItem = Me.mnuWindow
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(1251, 24)
        Me.MainMenu1.TabIndex = 10
        '
        'mnuDatei
        '
        Me.mnuDatei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProjekt_speichern, Me.mnuProjekt_speichern_unter, Me.mnuProjekt_Delete, Me.trenn3, Me.mnuProjectUpdateFromE5, Me.trenn2, Me.mnuProjektDrucken, Me.trenn1, Me.mnuBeenden})
        Me.mnuDatei.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuDatei.Name = "mnuDatei"
        Me.mnuDatei.Size = New System.Drawing.Size(53, 20)
        Me.mnuDatei.Text = "&Project"
        '
        'mnuProjekt_speichern
        '
        Me.mnuProjekt_speichern.Name = "mnuProjekt_speichern"
        Me.mnuProjekt_speichern.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuProjekt_speichern.Size = New System.Drawing.Size(169, 22)
        Me.mnuProjekt_speichern.Text = "&Save"
        '
        'mnuProjekt_speichern_unter
        '
        Me.mnuProjekt_speichern_unter.Name = "mnuProjekt_speichern_unter"
        Me.mnuProjekt_speichern_unter.Size = New System.Drawing.Size(169, 22)
        Me.mnuProjekt_speichern_unter.Text = "&Save As..."
        '
        'mnuProjekt_Delete
        '
        Me.mnuProjekt_Delete.Enabled = False
        Me.mnuProjekt_Delete.Name = "mnuProjekt_Delete"
        Me.mnuProjekt_Delete.Size = New System.Drawing.Size(169, 22)
        Me.mnuProjekt_Delete.Text = "&Delete..."
        Me.mnuProjekt_Delete.Visible = False
        '
        'trenn3
        '
        Me.trenn3.Name = "trenn3"
        Me.trenn3.Size = New System.Drawing.Size(166, 6)
        '
        'mnuProjectUpdateFromE5
        '
        Me.mnuProjectUpdateFromE5.Name = "mnuProjectUpdateFromE5"
        Me.mnuProjectUpdateFromE5.Size = New System.Drawing.Size(169, 22)
        Me.mnuProjectUpdateFromE5.Text = "&Reload processes"
        '
        'trenn2
        '
        Me.trenn2.Name = "trenn2"
        Me.trenn2.Size = New System.Drawing.Size(166, 6)
        Me.trenn2.Visible = False
        '
        'mnuProjektDrucken
        '
        Me.mnuProjektDrucken.Name = "mnuProjektDrucken"
        Me.mnuProjektDrucken.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuProjektDrucken.Size = New System.Drawing.Size(169, 22)
        Me.mnuProjektDrucken.Text = "&Print"
        Me.mnuProjektDrucken.Visible = False
        '
        'trenn1
        '
        Me.trenn1.Name = "trenn1"
        Me.trenn1.Size = New System.Drawing.Size(166, 6)
        '
        'mnuBeenden
        '
        Me.mnuBeenden.Name = "mnuBeenden"
        Me.mnuBeenden.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.mnuBeenden.Size = New System.Drawing.Size(169, 22)
        Me.mnuBeenden.Text = "E&xit"
        '
        'mnuBearbeiten
        '
        Me.mnuBearbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuB_Redo, Me.mnuB_Undo, Me.mnuSep1, Me.mnuKnoten_suchen, Me.mnuSep3, Me.mnuSep4, Me.mnuB_Suchen, Me.mnuSep5, Me.mnuB_Kopieren})
        Me.mnuBearbeiten.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuBearbeiten.Name = "mnuBearbeiten"
        Me.mnuBearbeiten.Size = New System.Drawing.Size(37, 20)
        Me.mnuBearbeiten.Text = "&Edit"
        '
        'mnuB_Redo
        '
        Me.mnuB_Redo.Name = "mnuB_Redo"
        Me.mnuB_Redo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mnuB_Redo.Size = New System.Drawing.Size(208, 22)
        Me.mnuB_Redo.Text = "&Redo"
        '
        'mnuB_Undo
        '
        Me.mnuB_Undo.Name = "mnuB_Undo"
        Me.mnuB_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuB_Undo.Size = New System.Drawing.Size(208, 22)
        Me.mnuB_Undo.Text = "&Undo"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(205, 6)
        '
        'mnuKnoten_suchen
        '
        Me.mnuKnoten_suchen.Name = "mnuKnoten_suchen"
        Me.mnuKnoten_suchen.Size = New System.Drawing.Size(208, 22)
        Me.mnuKnoten_suchen.Text = "Process &search"
        '
        'mnuSep3
        '
        Me.mnuSep3.Name = "mnuSep3"
        Me.mnuSep3.Size = New System.Drawing.Size(205, 6)
        '
        'mnuSep4
        '
        Me.mnuSep4.Name = "mnuSep4"
        Me.mnuSep4.Size = New System.Drawing.Size(205, 6)
        '
        'mnuB_Suchen
        '
        Me.mnuB_Suchen.Name = "mnuB_Suchen"
        Me.mnuB_Suchen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuB_Suchen.Size = New System.Drawing.Size(208, 22)
        Me.mnuB_Suchen.Text = "&Search"
        '
        'mnuSep5
        '
        Me.mnuSep5.Name = "mnuSep5"
        Me.mnuSep5.Size = New System.Drawing.Size(205, 6)
        '
        'mnuB_Kopieren
        '
        Me.mnuB_Kopieren.Name = "mnuB_Kopieren"
        Me.mnuB_Kopieren.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuB_Kopieren.Size = New System.Drawing.Size(208, 22)
        Me.mnuB_Kopieren.Text = "Copy to clipboard"
        '
        'mnuAnsicht
        '
        Me.mnuAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnsAlb, Me.mnuListBalancing, Me.mnuAnsUebersicht, Me.mnuBarGraph, Me.mnuAnsResourceBarChart, Me.ToolStripSeparator1, Me.mnuAnsLauf, Me.mnuAnsWPList, Me.mnuWpToolList, Me.mnuAnsSep1, Me.mnuAnsVRG, Me.mnuAnsStatistik, Me.mnuAnsGruppeGuD})
        Me.mnuAnsicht.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuAnsicht.Name = "mnuAnsicht"
        Me.mnuAnsicht.Size = New System.Drawing.Size(41, 20)
        Me.mnuAnsicht.Text = "&View"
        '
        'mnuAnsAlb
        '
        Me.mnuAnsAlb.Name = "mnuAnsAlb"
        Me.mnuAnsAlb.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsAlb.Text = "&Balancing"
        '
        'mnuListBalancing
        '
        Me.mnuListBalancing.Name = "mnuListBalancing"
        Me.mnuListBalancing.Size = New System.Drawing.Size(179, 22)
        Me.mnuListBalancing.Text = "Balancing&list"
        '
        'mnuAnsUebersicht
        '
        Me.mnuAnsUebersicht.Name = "mnuAnsUebersicht"
        Me.mnuAnsUebersicht.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsUebersicht.Text = "&Process list"
        '
        'mnuBarGraph
        '
        Me.mnuBarGraph.Name = "mnuBarGraph"
        Me.mnuBarGraph.Size = New System.Drawing.Size(179, 22)
        Me.mnuBarGraph.Text = "&Bar Chart"
        '
        'mnuAnsResourceBarChart
        '
        Me.mnuAnsResourceBarChart.Name = "mnuAnsResourceBarChart"
        Me.mnuAnsResourceBarChart.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsResourceBarChart.Text = "Resource Bar Chart"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(176, 6)
        '
        'mnuAnsLauf
        '
        Me.mnuAnsLauf.Name = "mnuAnsLauf"
        Me.mnuAnsLauf.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsLauf.Text = "&Workplace list"
        '
        'mnuAnsWPList
        '
        Me.mnuAnsWPList.Name = "mnuAnsWPList"
        Me.mnuAnsWPList.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsWPList.Text = "&Workplace"
        '
        'mnuWpToolList
        '
        Me.mnuWpToolList.Name = "mnuWpToolList"
        Me.mnuWpToolList.Size = New System.Drawing.Size(179, 22)
        Me.mnuWpToolList.Text = "Tools"
        '
        'mnuAnsSep1
        '
        Me.mnuAnsSep1.Name = "mnuAnsSep1"
        Me.mnuAnsSep1.Size = New System.Drawing.Size(176, 6)
        '
        'mnuAnsVRG
        '
        Me.mnuAnsVRG.Name = "mnuAnsVRG"
        Me.mnuAnsVRG.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsVRG.Text = "&Pre&cedence Graph"
        '
        'mnuAnsStatistik
        '
        Me.mnuAnsStatistik.Name = "mnuAnsStatistik"
        Me.mnuAnsStatistik.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsStatistik.Text = "&Statistics"
        '
        'mnuAnsGruppeGuD
        '
        Me.mnuAnsGruppeGuD.Name = "mnuAnsGruppeGuD"
        Me.mnuAnsGruppeGuD.Size = New System.Drawing.Size(179, 22)
        Me.mnuAnsGruppeGuD.Text = "&Group overview"
        '
        'mnuALB
        '
        Me.mnuALB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuALBNeuBerechnen, Me.DadsaToolStripMenuItem, Me.mnuALBUnbalance, Me.mnuALBMerge, Me.mnuALBSep1, Me.mnuBodyDirection, Me.mnuBaseDataSet, Me.mnuALBStatVerw, Me.tsmiWorkerMachineAssignment, Me.mnuALBSep2, Me.mnuProductVariants, Me.mnuALBSep3, Me.mnuALBAnsicht, Me.mnuALBProcColor})
        Me.mnuALB.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuALB.Name = "mnuALB"
        Me.mnuALB.Size = New System.Drawing.Size(64, 20)
        Me.mnuALB.Text = "&Balancing"
        '
        'mnuALBNeuBerechnen
        '
        Me.mnuALBNeuBerechnen.Name = "mnuALBNeuBerechnen"
        Me.mnuALBNeuBerechnen.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBNeuBerechnen.Text = "&Recalculate..."
        '
        'DadsaToolStripMenuItem
        '
        Me.DadsaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftSideToolStripMenuItem, Me.RightSideToolStripMenuItem})
        Me.DadsaToolStripMenuItem.Name = "DadsaToolStripMenuItem"
        Me.DadsaToolStripMenuItem.Size = New System.Drawing.Size(233, 22)
        Me.DadsaToolStripMenuItem.Text = "Re-Arrange Material Area..."
        '
        'LeftSideToolStripMenuItem
        '
        Me.LeftSideToolStripMenuItem.Name = "LeftSideToolStripMenuItem"
        Me.LeftSideToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.LeftSideToolStripMenuItem.Text = "Left Side"
        '
        'RightSideToolStripMenuItem
        '
        Me.RightSideToolStripMenuItem.Name = "RightSideToolStripMenuItem"
        Me.RightSideToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.RightSideToolStripMenuItem.Text = "Right Side"
        '
        'mnuALBUnbalance
        '
        Me.mnuALBUnbalance.Name = "mnuALBUnbalance"
        Me.mnuALBUnbalance.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBUnbalance.Text = "Unbalance all processes"
        '
        'mnuALBMerge
        '
        Me.mnuALBMerge.Name = "mnuALBMerge"
        Me.mnuALBMerge.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBMerge.Text = "Merge Partbins"
        '
        'mnuALBSep1
        '
        Me.mnuALBSep1.Name = "mnuALBSep1"
        Me.mnuALBSep1.Size = New System.Drawing.Size(230, 6)
        '
        'mnuBodyDirection
        '
        Me.mnuBodyDirection.Name = "mnuBodyDirection"
        Me.mnuBodyDirection.Size = New System.Drawing.Size(233, 22)
        Me.mnuBodyDirection.Text = "&Body Direction..."
        '
        'mnuBaseDataSet
        '
        Me.mnuBaseDataSet.Name = "mnuBaseDataSet"
        Me.mnuBaseDataSet.Size = New System.Drawing.Size(233, 22)
        Me.mnuBaseDataSet.Text = "&Base Data..."
        '
        'mnuALBStatVerw
        '
        Me.mnuALBStatVerw.Name = "mnuALBStatVerw"
        Me.mnuALBStatVerw.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBStatVerw.Text = "Station Management..."
        '
        'tsmiWorkerMachineAssignment
        '
        Me.tsmiWorkerMachineAssignment.Name = "tsmiWorkerMachineAssignment"
        Me.tsmiWorkerMachineAssignment.Size = New System.Drawing.Size(233, 22)
        Me.tsmiWorkerMachineAssignment.Text = "Worker/Machine Assignment..."
        '
        'mnuALBSep2
        '
        Me.mnuALBSep2.Name = "mnuALBSep2"
        Me.mnuALBSep2.Size = New System.Drawing.Size(230, 6)
        '
        'mnuProductVariants
        '
        Me.mnuProductVariants.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddProductVariant, Me.mnuRemoveProductVariant, Me.mnuALBPVSeparator, Me.mnuProcessGraphData})
        Me.mnuProductVariants.Name = "mnuProductVariants"
        Me.mnuProductVariants.Size = New System.Drawing.Size(233, 22)
        Me.mnuProductVariants.Text = "Product &variants"
        Me.mnuProductVariants.Visible = False
        '
        'mnuAddProductVariant
        '
        Me.mnuAddProductVariant.Name = "mnuAddProductVariant"
        Me.mnuAddProductVariant.Size = New System.Drawing.Size(213, 22)
        Me.mnuAddProductVariant.Text = "&Add product variant..."
        '
        'mnuRemoveProductVariant
        '
        Me.mnuRemoveProductVariant.Name = "mnuRemoveProductVariant"
        Me.mnuRemoveProductVariant.Size = New System.Drawing.Size(213, 22)
        Me.mnuRemoveProductVariant.Text = "&Remove product variant..."
        '
        'mnuALBPVSeparator
        '
        Me.mnuALBPVSeparator.Name = "mnuALBPVSeparator"
        Me.mnuALBPVSeparator.Size = New System.Drawing.Size(210, 6)
        '
        'mnuProcessGraphData
        '
        Me.mnuProcessGraphData.Name = "mnuProcessGraphData"
        Me.mnuProcessGraphData.Size = New System.Drawing.Size(213, 22)
        Me.mnuProcessGraphData.Text = "&Properties..."
        '
        'mnuALBSep3
        '
        Me.mnuALBSep3.Name = "mnuALBSep3"
        Me.mnuALBSep3.Size = New System.Drawing.Size(230, 6)
        Me.mnuALBSep3.Visible = False
        '
        'mnuALBAnsicht
        '
        Me.mnuALBAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnsALBVor, Me.mnuAnsALBZeit, Me.mnuAnsALBMaxZeit})
        Me.mnuALBAnsicht.Name = "mnuALBAnsicht"
        Me.mnuALBAnsicht.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBAnsicht.Text = "Process Length"
        '
        'mnuAnsALBVor
        '
        Me.mnuAnsALBVor.Name = "mnuAnsALBVor"
        Me.mnuAnsALBVor.Size = New System.Drawing.Size(156, 22)
        Me.mnuAnsALBVor.Text = "Fix"
        '
        'mnuAnsALBZeit
        '
        Me.mnuAnsALBZeit.Name = "mnuAnsALBZeit"
        Me.mnuAnsALBZeit.Size = New System.Drawing.Size(156, 22)
        Me.mnuAnsALBZeit.Text = "Weighted Time"
        '
        'mnuAnsALBMaxZeit
        '
        Me.mnuAnsALBMaxZeit.Name = "mnuAnsALBMaxZeit"
        Me.mnuAnsALBMaxZeit.Size = New System.Drawing.Size(156, 22)
        Me.mnuAnsALBMaxZeit.Text = "Max Time"
        '
        'mnuALBProcColor
        '
        Me.mnuALBProcColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnsAlbWorkArea, Me.mnuAnsALBHeight})
        Me.mnuALBProcColor.Name = "mnuALBProcColor"
        Me.mnuALBProcColor.Size = New System.Drawing.Size(233, 22)
        Me.mnuALBProcColor.Text = "Process Color"
        '
        'mnuAnsAlbWorkArea
        '
        Me.mnuAnsAlbWorkArea.Name = "mnuAnsAlbWorkArea"
        Me.mnuAnsAlbWorkArea.Size = New System.Drawing.Size(135, 22)
        Me.mnuAnsAlbWorkArea.Text = "Work area"
        '
        'mnuAnsALBHeight
        '
        Me.mnuAnsALBHeight.Name = "mnuAnsALBHeight"
        Me.mnuAnsALBHeight.Size = New System.Drawing.Size(135, 22)
        Me.mnuAnsALBHeight.Text = "Height"
        '
        'mnu_extra
        '
        Me.mnu_extra.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExtrasExcel, Me.mnuExtrasOptionen, Me.mnuExtrasConsistencyCheck})
        Me.mnu_extra.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnu_extra.Name = "mnu_extra"
        Me.mnu_extra.Size = New System.Drawing.Size(44, 20)
        Me.mnu_extra.Text = "&Tools"
        '
        'mnuExtrasExcel
        '
        Me.mnuExtrasExcel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExtrasExcelStaBel, Me.mnuExtrasExcelVorgangliste, Me.mnuExtrasExcelGruppe})
        Me.mnuExtrasExcel.Name = "mnuExtrasExcel"
        Me.mnuExtrasExcel.Size = New System.Drawing.Size(225, 22)
        Me.mnuExtrasExcel.Text = "Excel Evaluation"
        '
        'mnuExtrasExcelStaBel
        '
        Me.mnuExtrasExcelStaBel.Name = "mnuExtrasExcelStaBel"
        Me.mnuExtrasExcelStaBel.Size = New System.Drawing.Size(177, 22)
        Me.mnuExtrasExcelStaBel.Text = "&Station Assignment"
        '
        'mnuExtrasExcelVorgangliste
        '
        Me.mnuExtrasExcelVorgangliste.Name = "mnuExtrasExcelVorgangliste"
        Me.mnuExtrasExcelVorgangliste.Size = New System.Drawing.Size(177, 22)
        Me.mnuExtrasExcelVorgangliste.Text = "&Process list"
        '
        'mnuExtrasExcelGruppe
        '
        Me.mnuExtrasExcelGruppe.Name = "mnuExtrasExcelGruppe"
        Me.mnuExtrasExcelGruppe.Size = New System.Drawing.Size(177, 22)
        Me.mnuExtrasExcelGruppe.Text = "&Group overview"
        '
        'mnuExtrasOptionen
        '
        Me.mnuExtrasOptionen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExtrasOptionenEinstellungen, Me.mnuExtrasOptionenLaufwege})
        Me.mnuExtrasOptionen.Name = "mnuExtrasOptionen"
        Me.mnuExtrasOptionen.Size = New System.Drawing.Size(225, 22)
        Me.mnuExtrasOptionen.Text = "&Options"
        '
        'mnuExtrasOptionenEinstellungen
        '
        Me.mnuExtrasOptionenEinstellungen.Name = "mnuExtrasOptionenEinstellungen"
        Me.mnuExtrasOptionenEinstellungen.Size = New System.Drawing.Size(145, 22)
        Me.mnuExtrasOptionenEinstellungen.Text = "&Settings..."
        '
        'mnuExtrasOptionenLaufwege
        '
        Me.mnuExtrasOptionenLaufwege.Name = "mnuExtrasOptionenLaufwege"
        Me.mnuExtrasOptionenLaufwege.Size = New System.Drawing.Size(145, 22)
        Me.mnuExtrasOptionenLaufwege.Text = "&Walkways..."
        '
        'mnuExtrasConsistencyCheck
        '
        Me.mnuExtrasConsistencyCheck.Name = "mnuExtrasConsistencyCheck"
        Me.mnuExtrasConsistencyCheck.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuExtrasConsistencyCheck.Size = New System.Drawing.Size(225, 22)
        Me.mnuExtrasConsistencyCheck.Text = "Consistency Check..."
        '
        'mnuWindow
        '
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowNebeneinander, Me.mnuWindowUebereinander})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Size = New System.Drawing.Size(57, 20)
        Me.mnuWindow.Text = "&Window"
        '
        'mnuWindowNebeneinander
        '
        Me.mnuWindowNebeneinander.Name = "mnuWindowNebeneinander"
        Me.mnuWindowNebeneinander.Size = New System.Drawing.Size(152, 22)
        Me.mnuWindowNebeneinander.Text = "Tile &Vertical"
        '
        'mnuWindowUebereinander
        '
        Me.mnuWindowUebereinander.Name = "mnuWindowUebereinander"
        Me.mnuWindowUebereinander.Size = New System.Drawing.Size(152, 22)
        Me.mnuWindowUebereinander.Text = "Tile &Horizontal"
        '
        'mnuHilfe
        '
        Me.mnuHilfe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDokumentation, Me.mnuSep2, Me.mnuInfo})
        Me.mnuHilfe.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuHilfe.Name = "mnuHilfe"
        Me.mnuHilfe.Size = New System.Drawing.Size(40, 20)
        Me.mnuHilfe.Text = "&Help"
        '
        'mnuDokumentation
        '
        Me.mnuDokumentation.Name = "mnuDokumentation"
        Me.mnuDokumentation.Size = New System.Drawing.Size(191, 22)
        Me.mnuDokumentation.Text = "Online-&Documentation"
        Me.mnuDokumentation.Visible = False
        '
        'mnuSep2
        '
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuSep2.Size = New System.Drawing.Size(188, 6)
        Me.mnuSep2.Visible = False
        '
        'mnuInfo
        '
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Size = New System.Drawing.Size(191, 22)
        Me.mnuInfo.Text = "&About..."
        '
        'mnuTest
        '
        Me.mnuTest.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuTestSub_1, Me._mnuTestSub_2})
        Me.mnuTest.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuTest.Name = "mnuTest"
        Me.mnuTest.Size = New System.Drawing.Size(66, 20)
        Me.mnuTest.Text = "TestMenu"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "WP_Info.bmp")
        Me.ImageList1.Images.SetKeyName(1, "neu_auto_1.bmp")
        Me.ImageList1.Images.SetKeyName(2, "start_2.bmp")
        Me.ImageList1.Images.SetKeyName(3, "mitte_3.bmp")
        Me.ImageList1.Images.SetKeyName(4, "ende_4.bmp")
        Me.ImageList1.Images.SetKeyName(5, "neu_startauto_5.bmp")
        Me.ImageList1.Images.SetKeyName(6, "neu_mitteauto_blocked_6.bmp")
        Me.ImageList1.Images.SetKeyName(7, "neu_endeauto_blocked_7.bmp")
        Me.ImageList1.Images.SetKeyName(8, "neu_startauto_8.bmp")
        Me.ImageList1.Images.SetKeyName(9, "neu_mitteauto_blocked_9.bmp")
        Me.ImageList1.Images.SetKeyName(10, "neu_endeauto_blocked_10.bmp")
        Me.ImageList1.Images.SetKeyName(11, "neu_auto_11.bmp")
        Me.ImageList1.Images.SetKeyName(12, "neu_auto_blocked_12.bmp")
        Me.ImageList1.Images.SetKeyName(13, "neu_auto_unterdrückt_13.bmp")
        Me.ImageList1.Images.SetKeyName(14, "neu_start_unterdrückt_14.bmp")
        '
        'ColorDialog1
        '
        '
        'frmMDIMain
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1251, 679)
        Me.Controls.Add(Me.picInfoLeiste)
        Me.Controls.Add(Me.picKontrollLeiste)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(12, 221)
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "frmMDIMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ALB"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.picInfoLeiste.ResumeLayout(False)
        Me.picKontrollLeiste.ResumeLayout(False)
        CType(Me.mnuTestSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
