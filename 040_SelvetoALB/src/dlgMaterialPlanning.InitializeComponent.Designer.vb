Partial Friend Class dlgMaterialPlanning
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMaterialPlanning))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.imglistDefaultIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.fraMaterial = New System.Windows.Forms.GroupBox
        Me.lblMat = New System.Windows.Forms.Label
        Me.lblTTNR = New System.Windows.Forms.Label
        Me.lblAnzText = New System.Windows.Forms.Label
        Me.lblAnz = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.frmErgebnis = New System.Windows.Forms.GroupBox
        Me.lblPlatz = New System.Windows.Forms.Label
        Me.lblBandText = New System.Windows.Forms.Label
        Me.lblBand = New System.Windows.Forms.Label
        Me.lblPlatzMtr = New System.Windows.Forms.Label
        Me.lblstreifenmtr = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraAVO = New System.Windows.Forms.GroupBox
        Me.lblHaeuf = New System.Windows.Forms.Label
        Me.lblAVOHaeuf = New System.Windows.Forms.Label
        Me.lblAVO = New System.Windows.Forms.Label
        Me._fraPlanung_0 = New System.Windows.Forms.Panel
        Me._optFixLength_2 = New System.Windows.Forms.RadioButton
        Me._optFixLength_1 = New System.Windows.Forms.RadioButton
        Me.tabInputData = New System.Windows.Forms.TabControl
        Me.TPMontage1 = New System.Windows.Forms.TabPage
        Me.panelMontage1 = New System.Windows.Forms.Panel
        Me.ButApply1 = New System.Windows.Forms.Button
        Me.chkGedreht = New System.Windows.Forms.CheckBox
        Me.cmbStapel = New System.Windows.Forms.ComboBox
        Me.cmbReihen = New System.Windows.Forms.ComboBox
        Me.cmbSafety = New System.Windows.Forms.ComboBox
        Me.txtBeschickung = New System.Windows.Forms.TextBox
        Me.lblStapel = New System.Windows.Forms.Label
        Me.lblfach = New System.Windows.Forms.Label
        Me.lblReih = New System.Windows.Forms.Label
        Me.lblfach2 = New System.Windows.Forms.Label
        Me.lblBeschickung = New System.Windows.Forms.Label
        Me.lneTrenn = New System.Windows.Forms.Label
        Me.lblSafety = New System.Windows.Forms.Label
        Me.Shape1 = New System.Windows.Forms.Label
        Me.TPMontage2 = New System.Windows.Forms.TabPage
        Me._fraPlanung_1 = New System.Windows.Forms.Panel
        Me.ButApply2 = New System.Windows.Forms.Button
        Me.chkRotated = New System.Windows.Forms.CheckBox
        Me.txtContainerCount = New System.Windows.Forms.TextBox
        Me.txtContainerPrinciple = New System.Windows.Forms.TextBox
        Me.ShapeMontageNew = New System.Windows.Forms.Label
        Me.lblNumberContainersPerPart = New System.Windows.Forms.Label
        Me.lblContainerPrinciple = New System.Windows.Forms.Label
        Me.TPLogistik = New System.Windows.Forms.TabPage
        Me._fraPlanung_2 = New System.Windows.Forms.Panel
        Me.chkRotatedLogistics = New System.Windows.Forms.CheckBox
        Me.lblContainerRotatedLogistics = New System.Windows.Forms.Label
        Me.lvLogistikData = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ButApply3 = New System.Windows.Forms.Button
        Me.txtSupplyType = New System.Windows.Forms.TextBox
        Me.txtPartFamily = New System.Windows.Forms.TextBox
        Me.chkAdditionalPart = New System.Windows.Forms.CheckBox
        Me.chkJISLeadPart = New System.Windows.Forms.CheckBox
        Me.lblPartFamily = New System.Windows.Forms.Label
        Me.lblSupplyType = New System.Windows.Forms.Label
        Me.TPFesteFlaeche = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtFixLength = New System.Windows.Forms.TextBox
        Me.txtFixDepth = New System.Windows.Forms.TextBox
        Me.ButApply4 = New System.Windows.Forms.Button
        Me.txtFixLaenge = New System.Windows.Forms.TextBox
        Me.txtFixTiefe = New System.Windows.Forms.TextBox
        Me._fraPlanung_3 = New System.Windows.Forms.Panel
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.fraPlanung = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.optFixLength = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.tabPartbins = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.panelPartBinView = New System.Windows.Forms.Panel
        Me.ChkInWalkWay = New System.Windows.Forms.CheckBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblContainer = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblContainerCount = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.lblDepth = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblStandardShelf = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblPossibleShelves = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.fraMaterial.SuspendLayout()
        Me.frmErgebnis.SuspendLayout()
        Me.fraAVO.SuspendLayout()
        Me._fraPlanung_0.SuspendLayout()
        Me.tabInputData.SuspendLayout()
        Me.TPMontage1.SuspendLayout()
        Me.panelMontage1.SuspendLayout()
        Me.TPMontage2.SuspendLayout()
        Me._fraPlanung_1.SuspendLayout()
        Me.TPLogistik.SuspendLayout()
        Me._fraPlanung_2.SuspendLayout()
        Me.TPFesteFlaeche.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me._fraPlanung_3.SuspendLayout()
        CType(Me.fraPlanung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optFixLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPartbins.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.panelPartBinView.SuspendLayout()
        Me.SuspendLayout()
        '
        'imglistDefaultIcon
        '
        Me.imglistDefaultIcon.ImageStream = CType(resources.GetObject("imglistDefaultIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglistDefaultIcon.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imglistDefaultIcon.Images.SetKeyName(0, "")
        Me.imglistDefaultIcon.Images.SetKeyName(1, "")
        '
        'fraMaterial
        '
        Me.fraMaterial.BackColor = System.Drawing.SystemColors.Control
        Me.fraMaterial.Controls.Add(Me.lblMat)
        Me.fraMaterial.Controls.Add(Me.lblTTNR)
        Me.fraMaterial.Controls.Add(Me.lblAnzText)
        Me.fraMaterial.Controls.Add(Me.lblAnz)
        Me.fraMaterial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMaterial.Location = New System.Drawing.Point(8, 48)
        Me.fraMaterial.Name = "fraMaterial"
        Me.fraMaterial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMaterial.Size = New System.Drawing.Size(481, 45)
        Me.fraMaterial.TabIndex = 36
        Me.fraMaterial.TabStop = False
        Me.fraMaterial.Text = "Material"
        '
        'lblMat
        '
        Me.lblMat.AutoSize = True
        Me.lblMat.BackColor = System.Drawing.SystemColors.Control
        Me.lblMat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMat.ForeColor = System.Drawing.Color.Black
        Me.lblMat.Location = New System.Drawing.Point(12, 16)
        Me.lblMat.Name = "lblMat"
        Me.lblMat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMat.Size = New System.Drawing.Size(67, 13)
        Me.lblMat.TabIndex = 40
        Me.lblMat.Text = "Part number:"
        Me.lblMat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTTNR
        '
        Me.lblTTNR.BackColor = System.Drawing.SystemColors.Control
        Me.lblTTNR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTTNR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTTNR.ForeColor = System.Drawing.Color.Black
        Me.lblTTNR.Location = New System.Drawing.Point(88, 15)
        Me.lblTTNR.Name = "lblTTNR"
        Me.lblTTNR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTTNR.Size = New System.Drawing.Size(228, 20)
        Me.lblTTNR.TabIndex = 39
        Me.lblTTNR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAnzText
        '
        Me.lblAnzText.BackColor = System.Drawing.SystemColors.Control
        Me.lblAnzText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnzText.ForeColor = System.Drawing.Color.Black
        Me.lblAnzText.Location = New System.Drawing.Point(328, 16)
        Me.lblAnzText.Name = "lblAnzText"
        Me.lblAnzText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnzText.Size = New System.Drawing.Size(81, 17)
        Me.lblAnzText.TabIndex = 38
        Me.lblAnzText.Text = "Parts/Process:"
        Me.lblAnzText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAnz
        '
        Me.lblAnz.BackColor = System.Drawing.SystemColors.Control
        Me.lblAnz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAnz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnz.ForeColor = System.Drawing.Color.Black
        Me.lblAnz.Location = New System.Drawing.Point(415, 16)
        Me.lblAnz.Name = "lblAnz"
        Me.lblAnz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnz.Size = New System.Drawing.Size(49, 20)
        Me.lblAnz.TabIndex = 37
        Me.lblAnz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(297, 600)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(85, 25)
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'frmErgebnis
        '
        Me.frmErgebnis.BackColor = System.Drawing.SystemColors.Control
        Me.frmErgebnis.Controls.Add(Me.lblPlatz)
        Me.frmErgebnis.Controls.Add(Me.lblBandText)
        Me.frmErgebnis.Controls.Add(Me.lblBand)
        Me.frmErgebnis.Controls.Add(Me.lblPlatzMtr)
        Me.frmErgebnis.Controls.Add(Me.lblstreifenmtr)
        Me.frmErgebnis.Controls.Add(Me.Label2)
        Me.frmErgebnis.ForeColor = System.Drawing.Color.Black
        Me.frmErgebnis.Location = New System.Drawing.Point(8, 512)
        Me.frmErgebnis.Name = "frmErgebnis"
        Me.frmErgebnis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmErgebnis.Size = New System.Drawing.Size(481, 81)
        Me.frmErgebnis.TabIndex = 29
        Me.frmErgebnis.TabStop = False
        Me.frmErgebnis.Text = "Result"
        '
        'lblPlatz
        '
        Me.lblPlatz.AutoSize = True
        Me.lblPlatz.BackColor = System.Drawing.SystemColors.Control
        Me.lblPlatz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlatz.ForeColor = System.Drawing.Color.Black
        Me.lblPlatz.Location = New System.Drawing.Point(245, 56)
        Me.lblPlatz.Name = "lblPlatz"
        Me.lblPlatz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlatz.Size = New System.Drawing.Size(170, 13)
        Me.lblPlatz.TabIndex = 35
        Me.lblPlatz.Text = "Space required alongside Line [m]:"
        Me.lblPlatz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBandText
        '
        Me.lblBandText.AutoSize = True
        Me.lblBandText.BackColor = System.Drawing.SystemColors.Control
        Me.lblBandText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBandText.ForeColor = System.Drawing.Color.Black
        Me.lblBandText.Location = New System.Drawing.Point(6, 55)
        Me.lblBandText.Name = "lblBandText"
        Me.lblBandText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBandText.Size = New System.Drawing.Size(105, 13)
        Me.lblBandText.TabIndex = 34
        Me.lblBandText.Text = "Containers along line"
        Me.lblBandText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBand
        '
        Me.lblBand.BackColor = System.Drawing.SystemColors.Control
        Me.lblBand.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBand.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBand.ForeColor = System.Drawing.Color.Black
        Me.lblBand.Location = New System.Drawing.Point(140, 51)
        Me.lblBand.Name = "lblBand"
        Me.lblBand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBand.Size = New System.Drawing.Size(58, 20)
        Me.lblBand.TabIndex = 33
        Me.lblBand.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPlatzMtr
        '
        Me.lblPlatzMtr.BackColor = System.Drawing.SystemColors.Control
        Me.lblPlatzMtr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPlatzMtr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlatzMtr.ForeColor = System.Drawing.Color.Black
        Me.lblPlatzMtr.Location = New System.Drawing.Point(415, 51)
        Me.lblPlatzMtr.Name = "lblPlatzMtr"
        Me.lblPlatzMtr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlatzMtr.Size = New System.Drawing.Size(54, 20)
        Me.lblPlatzMtr.TabIndex = 32
        Me.lblPlatzMtr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblstreifenmtr
        '
        Me.lblstreifenmtr.BackColor = System.Drawing.SystemColors.Control
        Me.lblstreifenmtr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblstreifenmtr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblstreifenmtr.ForeColor = System.Drawing.Color.Black
        Me.lblstreifenmtr.Location = New System.Drawing.Point(415, 23)
        Me.lblstreifenmtr.Name = "lblstreifenmtr"
        Me.lblstreifenmtr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblstreifenmtr.Size = New System.Drawing.Size(54, 20)
        Me.lblstreifenmtr.TabIndex = 31
        Me.lblstreifenmtr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(245, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(130, 13)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Space required Width [m]:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(393, 600)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(85, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'fraAVO
        '
        Me.fraAVO.BackColor = System.Drawing.SystemColors.Control
        Me.fraAVO.Controls.Add(Me.lblHaeuf)
        Me.fraAVO.Controls.Add(Me.lblAVOHaeuf)
        Me.fraAVO.Controls.Add(Me.lblAVO)
        Me.fraAVO.ForeColor = System.Drawing.Color.Black
        Me.fraAVO.Location = New System.Drawing.Point(8, 4)
        Me.fraAVO.Name = "fraAVO"
        Me.fraAVO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAVO.Size = New System.Drawing.Size(481, 45)
        Me.fraAVO.TabIndex = 3
        Me.fraAVO.TabStop = False
        Me.fraAVO.Text = "Process"
        '
        'lblHaeuf
        '
        Me.lblHaeuf.BackColor = System.Drawing.SystemColors.Control
        Me.lblHaeuf.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHaeuf.ForeColor = System.Drawing.Color.Black
        Me.lblHaeuf.Location = New System.Drawing.Point(328, 20)
        Me.lblHaeuf.Name = "lblHaeuf"
        Me.lblHaeuf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHaeuf.Size = New System.Drawing.Size(81, 17)
        Me.lblHaeuf.TabIndex = 8
        Me.lblHaeuf.Text = "Weight:"
        Me.lblHaeuf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAVOHaeuf
        '
        Me.lblAVOHaeuf.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVOHaeuf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVOHaeuf.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVOHaeuf.ForeColor = System.Drawing.Color.Black
        Me.lblAVOHaeuf.Location = New System.Drawing.Point(415, 16)
        Me.lblAVOHaeuf.Name = "lblAVOHaeuf"
        Me.lblAVOHaeuf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVOHaeuf.Size = New System.Drawing.Size(49, 20)
        Me.lblAVOHaeuf.TabIndex = 7
        Me.lblAVOHaeuf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAVO
        '
        Me.lblAVO.AutoEllipsis = True
        Me.lblAVO.BackColor = System.Drawing.SystemColors.Control
        Me.lblAVO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAVO.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAVO.ForeColor = System.Drawing.Color.Black
        Me.lblAVO.Location = New System.Drawing.Point(8, 16)
        Me.lblAVO.Name = "lblAVO"
        Me.lblAVO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAVO.Size = New System.Drawing.Size(310, 20)
        Me.lblAVO.TabIndex = 6
        Me.lblAVO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_fraPlanung_0
        '
        Me._fraPlanung_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraPlanung_0.Controls.Add(Me._optFixLength_2)
        Me._fraPlanung_0.Controls.Add(Me._optFixLength_1)
        Me._fraPlanung_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPlanung_0.ForeColor = System.Drawing.Color.Black
        Me.fraPlanung.SetIndex(Me._fraPlanung_0, CType(0, Short))
        Me._fraPlanung_0.Location = New System.Drawing.Point(8, 344)
        Me._fraPlanung_0.Name = "_fraPlanung_0"
        Me._fraPlanung_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPlanung_0.Size = New System.Drawing.Size(456, 133)
        Me._fraPlanung_0.TabIndex = 9
        Me._fraPlanung_0.Text = "Surface"
        '
        '_optFixLength_2
        '
        Me._optFixLength_2.BackColor = System.Drawing.SystemColors.Control
        Me._optFixLength_2.Checked = True
        Me._optFixLength_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFixLength_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFixLength.SetIndex(Me._optFixLength_2, CType(2, Short))
        Me._optFixLength_2.Location = New System.Drawing.Point(16, 64)
        Me._optFixLength_2.Name = "_optFixLength_2"
        Me._optFixLength_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFixLength_2.Size = New System.Drawing.Size(17, 21)
        Me._optFixLength_2.TabIndex = 15
        Me._optFixLength_2.TabStop = True
        Me._optFixLength_2.UseVisualStyleBackColor = False
        '
        '_optFixLength_1
        '
        Me._optFixLength_1.BackColor = System.Drawing.SystemColors.Control
        Me._optFixLength_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFixLength_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFixLength.SetIndex(Me._optFixLength_1, CType(1, Short))
        Me._optFixLength_1.Location = New System.Drawing.Point(16, 16)
        Me._optFixLength_1.Name = "_optFixLength_1"
        Me._optFixLength_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFixLength_1.Size = New System.Drawing.Size(17, 21)
        Me._optFixLength_1.TabIndex = 14
        Me._optFixLength_1.UseVisualStyleBackColor = False
        '
        'tabInputData
        '
        Me.tabInputData.Controls.Add(Me.TPMontage1)
        Me.tabInputData.Controls.Add(Me.TPMontage2)
        Me.tabInputData.Controls.Add(Me.TPLogistik)
        Me.tabInputData.Controls.Add(Me.TPFesteFlaeche)
        Me.tabInputData.ImageList = Me.imglistDefaultIcon
        Me.tabInputData.Location = New System.Drawing.Point(8, 292)
        Me.tabInputData.Name = "tabInputData"
        Me.tabInputData.SelectedIndex = 0
        Me.tabInputData.Size = New System.Drawing.Size(478, 214)
        Me.tabInputData.TabIndex = 0
        Me.tabInputData.TabStop = False
        '
        'TPMontage1
        '
        Me.TPMontage1.Controls.Add(Me.panelMontage1)
        Me.TPMontage1.Location = New System.Drawing.Point(4, 23)
        Me.TPMontage1.Name = "TPMontage1"
        Me.TPMontage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TPMontage1.Size = New System.Drawing.Size(470, 187)
        Me.TPMontage1.TabIndex = 0
        Me.TPMontage1.Text = "Assembly (1)"
        Me.TPMontage1.ToolTipText = "Eingangsdaten Montage (1)"
        Me.TPMontage1.UseVisualStyleBackColor = True
        '
        'panelMontage1
        '
        Me.panelMontage1.Controls.Add(Me.ButApply1)
        Me.panelMontage1.Controls.Add(Me.chkGedreht)
        Me.panelMontage1.Controls.Add(Me.cmbStapel)
        Me.panelMontage1.Controls.Add(Me.cmbReihen)
        Me.panelMontage1.Controls.Add(Me.cmbSafety)
        Me.panelMontage1.Controls.Add(Me.txtBeschickung)
        Me.panelMontage1.Controls.Add(Me.lblStapel)
        Me.panelMontage1.Controls.Add(Me.lblfach)
        Me.panelMontage1.Controls.Add(Me.lblReih)
        Me.panelMontage1.Controls.Add(Me.lblfach2)
        Me.panelMontage1.Controls.Add(Me.lblBeschickung)
        Me.panelMontage1.Controls.Add(Me.lneTrenn)
        Me.panelMontage1.Controls.Add(Me.lblSafety)
        Me.panelMontage1.Controls.Add(Me.Shape1)
        Me.panelMontage1.Location = New System.Drawing.Point(0, 0)
        Me.panelMontage1.Name = "panelMontage1"
        Me.panelMontage1.Size = New System.Drawing.Size(470, 187)
        Me.panelMontage1.TabIndex = 19
        '
        'ButApply1
        '
        Me.ButApply1.BackColor = System.Drawing.SystemColors.Control
        Me.ButApply1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButApply1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButApply1.Image = CType(resources.GetObject("ButApply1.Image"), System.Drawing.Image)
        Me.ButApply1.Location = New System.Drawing.Point(360, 130)
        Me.ButApply1.MaximumSize = New System.Drawing.Size(105, 50)
        Me.ButApply1.Name = "ButApply1"
        Me.ButApply1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButApply1.Size = New System.Drawing.Size(105, 50)
        Me.ButApply1.TabIndex = 4
        Me.ButApply1.Text = "Apply"
        Me.ButApply1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButApply1.UseVisualStyleBackColor = False
        '
        'chkGedreht
        '
        Me.chkGedreht.BackColor = System.Drawing.SystemColors.Control
        Me.chkGedreht.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGedreht.ForeColor = System.Drawing.Color.Black
        Me.chkGedreht.Location = New System.Drawing.Point(72, 85)
        Me.chkGedreht.Name = "chkGedreht"
        Me.chkGedreht.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGedreht.Size = New System.Drawing.Size(91, 20)
        Me.chkGedreht.TabIndex = 5
        Me.chkGedreht.Text = "90° rotated"
        Me.chkGedreht.UseVisualStyleBackColor = False
        '
        'cmbStapel
        '
        Me.cmbStapel.BackColor = System.Drawing.Color.White
        Me.cmbStapel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbStapel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStapel.ForeColor = System.Drawing.Color.Black
        Me.cmbStapel.Location = New System.Drawing.Point(76, 21)
        Me.cmbStapel.Name = "cmbStapel"
        Me.cmbStapel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbStapel.Size = New System.Drawing.Size(49, 21)
        Me.cmbStapel.TabIndex = 0
        '
        'cmbReihen
        '
        Me.cmbReihen.BackColor = System.Drawing.Color.White
        Me.cmbReihen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbReihen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReihen.ForeColor = System.Drawing.Color.Black
        Me.cmbReihen.Location = New System.Drawing.Point(76, 53)
        Me.cmbReihen.Name = "cmbReihen"
        Me.cmbReihen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbReihen.Size = New System.Drawing.Size(49, 21)
        Me.cmbReihen.TabIndex = 1
        '
        'cmbSafety
        '
        Me.cmbSafety.BackColor = System.Drawing.Color.White
        Me.cmbSafety.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSafety.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSafety.ForeColor = System.Drawing.Color.Black
        Me.cmbSafety.Location = New System.Drawing.Point(308, 53)
        Me.cmbSafety.Name = "cmbSafety"
        Me.cmbSafety.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSafety.Size = New System.Drawing.Size(58, 21)
        Me.cmbSafety.TabIndex = 3
        '
        'txtBeschickung
        '
        Me.txtBeschickung.AcceptsReturn = True
        Me.txtBeschickung.BackColor = System.Drawing.Color.White
        Me.txtBeschickung.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBeschickung.ForeColor = System.Drawing.Color.Black
        Me.txtBeschickung.Location = New System.Drawing.Point(308, 22)
        Me.txtBeschickung.MaxLength = 0
        Me.txtBeschickung.Name = "txtBeschickung"
        Me.txtBeschickung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBeschickung.Size = New System.Drawing.Size(57, 20)
        Me.txtBeschickung.TabIndex = 2
        Me.txtBeschickung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblStapel
        '
        Me.lblStapel.AutoSize = True
        Me.lblStapel.BackColor = System.Drawing.SystemColors.Control
        Me.lblStapel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStapel.ForeColor = System.Drawing.Color.Black
        Me.lblStapel.Location = New System.Drawing.Point(20, 24)
        Me.lblStapel.Name = "lblStapel"
        Me.lblStapel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStapel.Size = New System.Drawing.Size(38, 13)
        Me.lblStapel.TabIndex = 44
        Me.lblStapel.Text = "Stack:"
        Me.lblStapel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblfach
        '
        Me.lblfach.AutoSize = True
        Me.lblfach.BackColor = System.Drawing.SystemColors.Control
        Me.lblfach.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfach.ForeColor = System.Drawing.Color.Black
        Me.lblfach.Location = New System.Drawing.Point(132, 24)
        Me.lblfach.Name = "lblfach"
        Me.lblfach.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfach.Size = New System.Drawing.Size(34, 13)
        Me.lblfach.TabIndex = 43
        Me.lblfach.Text = " times"
        Me.lblfach.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReih
        '
        Me.lblReih.AutoSize = True
        Me.lblReih.BackColor = System.Drawing.SystemColors.Control
        Me.lblReih.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReih.ForeColor = System.Drawing.Color.Black
        Me.lblReih.Location = New System.Drawing.Point(20, 56)
        Me.lblReih.Name = "lblReih"
        Me.lblReih.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReih.Size = New System.Drawing.Size(45, 13)
        Me.lblReih.TabIndex = 42
        Me.lblReih.Text = "Line up:"
        Me.lblReih.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblfach2
        '
        Me.lblfach2.AutoSize = True
        Me.lblfach2.BackColor = System.Drawing.SystemColors.Control
        Me.lblfach2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfach2.ForeColor = System.Drawing.Color.Black
        Me.lblfach2.Location = New System.Drawing.Point(132, 57)
        Me.lblfach2.Name = "lblfach2"
        Me.lblfach2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfach2.Size = New System.Drawing.Size(34, 13)
        Me.lblfach2.TabIndex = 41
        Me.lblfach2.Text = " times"
        Me.lblfach2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBeschickung
        '
        Me.lblBeschickung.AutoSize = True
        Me.lblBeschickung.BackColor = System.Drawing.SystemColors.Control
        Me.lblBeschickung.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBeschickung.ForeColor = System.Drawing.Color.Black
        Me.lblBeschickung.Location = New System.Drawing.Point(200, 24)
        Me.lblBeschickung.Name = "lblBeschickung"
        Me.lblBeschickung.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBeschickung.Size = New System.Drawing.Size(66, 13)
        Me.lblBeschickung.TabIndex = 40
        Me.lblBeschickung.Text = "Filling [Vhcl]:"
        Me.lblBeschickung.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lneTrenn
        '
        Me.lneTrenn.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lneTrenn.Location = New System.Drawing.Point(179, 9)
        Me.lneTrenn.Name = "lneTrenn"
        Me.lneTrenn.Size = New System.Drawing.Size(1, 88)
        Me.lneTrenn.TabIndex = 45
        '
        'lblSafety
        '
        Me.lblSafety.AutoSize = True
        Me.lblSafety.BackColor = System.Drawing.SystemColors.Control
        Me.lblSafety.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSafety.ForeColor = System.Drawing.Color.Black
        Me.lblSafety.Location = New System.Drawing.Point(200, 56)
        Me.lblSafety.Name = "lblSafety"
        Me.lblSafety.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSafety.Size = New System.Drawing.Size(87, 13)
        Me.lblSafety.TabIndex = 39
        Me.lblSafety.Text = "Safety factor [%]:"
        Me.lblSafety.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Shape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Shape1.Location = New System.Drawing.Point(12, 81)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(49, 25)
        Me.Shape1.TabIndex = 46
        '
        'TPMontage2
        '
        Me.TPMontage2.Controls.Add(Me._fraPlanung_1)
        Me.TPMontage2.Location = New System.Drawing.Point(4, 23)
        Me.TPMontage2.Name = "TPMontage2"
        Me.TPMontage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TPMontage2.Size = New System.Drawing.Size(470, 187)
        Me.TPMontage2.TabIndex = 1
        Me.TPMontage2.Text = "Assembly (2)"
        Me.TPMontage2.ToolTipText = "Eingangsdaten Montage (2)"
        Me.TPMontage2.UseVisualStyleBackColor = True
        '
        '_fraPlanung_1
        '
        Me._fraPlanung_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraPlanung_1.Controls.Add(Me.ButApply2)
        Me._fraPlanung_1.Controls.Add(Me.chkRotated)
        Me._fraPlanung_1.Controls.Add(Me.txtContainerCount)
        Me._fraPlanung_1.Controls.Add(Me.txtContainerPrinciple)
        Me._fraPlanung_1.Controls.Add(Me.ShapeMontageNew)
        Me._fraPlanung_1.Controls.Add(Me.lblNumberContainersPerPart)
        Me._fraPlanung_1.Controls.Add(Me.lblContainerPrinciple)
        Me._fraPlanung_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPlanung_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraPlanung_1.Location = New System.Drawing.Point(0, 0)
        Me._fraPlanung_1.Name = "_fraPlanung_1"
        Me._fraPlanung_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPlanung_1.Size = New System.Drawing.Size(470, 187)
        Me._fraPlanung_1.TabIndex = 63
        Me._fraPlanung_1.Text = "Assembly (2)"
        '
        'ButApply2
        '
        Me.ButApply2.BackColor = System.Drawing.SystemColors.Control
        Me.ButApply2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButApply2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButApply2.Image = CType(resources.GetObject("ButApply2.Image"), System.Drawing.Image)
        Me.ButApply2.Location = New System.Drawing.Point(360, 130)
        Me.ButApply2.MaximumSize = New System.Drawing.Size(105, 50)
        Me.ButApply2.Name = "ButApply2"
        Me.ButApply2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButApply2.Size = New System.Drawing.Size(105, 50)
        Me.ButApply2.TabIndex = 3
        Me.ButApply2.Text = "Apply"
        Me.ButApply2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButApply2.UseVisualStyleBackColor = False
        '
        'chkRotated
        '
        Me.chkRotated.AutoSize = True
        Me.chkRotated.BackColor = System.Drawing.SystemColors.Control
        Me.chkRotated.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRotated.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRotated.Location = New System.Drawing.Point(244, 39)
        Me.chkRotated.Name = "chkRotated"
        Me.chkRotated.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRotated.Size = New System.Drawing.Size(78, 17)
        Me.chkRotated.TabIndex = 2
        Me.chkRotated.Text = "90° rotated"
        Me.chkRotated.UseVisualStyleBackColor = False
        '
        'txtContainerCount
        '
        Me.txtContainerCount.AcceptsReturn = True
        Me.txtContainerCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtContainerCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContainerCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtContainerCount.Location = New System.Drawing.Point(152, 72)
        Me.txtContainerCount.MaximumSize = New System.Drawing.Size(60, 60)
        Me.txtContainerCount.MaxLength = 0
        Me.txtContainerCount.Name = "txtContainerCount"
        Me.txtContainerCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContainerCount.Size = New System.Drawing.Size(57, 20)
        Me.txtContainerCount.TabIndex = 1
        Me.txtContainerCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContainerPrinciple
        '
        Me.txtContainerPrinciple.AcceptsReturn = True
        Me.txtContainerPrinciple.BackColor = System.Drawing.SystemColors.Window
        Me.txtContainerPrinciple.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContainerPrinciple.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtContainerPrinciple.Location = New System.Drawing.Point(152, 40)
        Me.txtContainerPrinciple.MaximumSize = New System.Drawing.Size(60, 60)
        Me.txtContainerPrinciple.MaxLength = 0
        Me.txtContainerPrinciple.Name = "txtContainerPrinciple"
        Me.txtContainerPrinciple.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContainerPrinciple.Size = New System.Drawing.Size(57, 20)
        Me.txtContainerPrinciple.TabIndex = 0
        Me.txtContainerPrinciple.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ShapeMontageNew
        '
        Me.ShapeMontageNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShapeMontageNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeMontageNew.Location = New System.Drawing.Point(333, 35)
        Me.ShapeMontageNew.Name = "ShapeMontageNew"
        Me.ShapeMontageNew.Size = New System.Drawing.Size(51, 25)
        Me.ShapeMontageNew.TabIndex = 75
        '
        'lblNumberContainersPerPart
        '
        Me.lblNumberContainersPerPart.AutoSize = True
        Me.lblNumberContainersPerPart.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumberContainersPerPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumberContainersPerPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumberContainersPerPart.Location = New System.Drawing.Point(7, 75)
        Me.lblNumberContainersPerPart.Name = "lblNumberContainersPerPart"
        Me.lblNumberContainersPerPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumberContainersPerPart.Size = New System.Drawing.Size(140, 13)
        Me.lblNumberContainersPerPart.TabIndex = 66
        Me.lblNumberContainersPerPart.Text = "Number of containers / part:"
        Me.lblNumberContainersPerPart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblContainerPrinciple
        '
        Me.lblContainerPrinciple.AutoSize = True
        Me.lblContainerPrinciple.BackColor = System.Drawing.SystemColors.Control
        Me.lblContainerPrinciple.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContainerPrinciple.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContainerPrinciple.Location = New System.Drawing.Point(7, 43)
        Me.lblContainerPrinciple.Name = "lblContainerPrinciple"
        Me.lblContainerPrinciple.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContainerPrinciple.Size = New System.Drawing.Size(97, 13)
        Me.lblContainerPrinciple.TabIndex = 64
        Me.lblContainerPrinciple.Text = "Container principle:"
        Me.lblContainerPrinciple.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TPLogistik
        '
        Me.TPLogistik.Controls.Add(Me._fraPlanung_2)
        Me.TPLogistik.Location = New System.Drawing.Point(4, 23)
        Me.TPLogistik.Name = "TPLogistik"
        Me.TPLogistik.Size = New System.Drawing.Size(470, 187)
        Me.TPLogistik.TabIndex = 2
        Me.TPLogistik.Text = "Logistic"
        Me.TPLogistik.ToolTipText = "Eingangsdaten Logistik"
        Me.TPLogistik.UseVisualStyleBackColor = True
        '
        '_fraPlanung_2
        '
        Me._fraPlanung_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraPlanung_2.Controls.Add(Me.chkRotatedLogistics)
        Me._fraPlanung_2.Controls.Add(Me.lblContainerRotatedLogistics)
        Me._fraPlanung_2.Controls.Add(Me.lvLogistikData)
        Me._fraPlanung_2.Controls.Add(Me.ButApply3)
        Me._fraPlanung_2.Controls.Add(Me.txtSupplyType)
        Me._fraPlanung_2.Controls.Add(Me.txtPartFamily)
        Me._fraPlanung_2.Controls.Add(Me.chkAdditionalPart)
        Me._fraPlanung_2.Controls.Add(Me.chkJISLeadPart)
        Me._fraPlanung_2.Controls.Add(Me.lblPartFamily)
        Me._fraPlanung_2.Controls.Add(Me.lblSupplyType)
        Me._fraPlanung_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPlanung_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraPlanung_2.Location = New System.Drawing.Point(3, 0)
        Me._fraPlanung_2.Name = "_fraPlanung_2"
        Me._fraPlanung_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPlanung_2.Size = New System.Drawing.Size(471, 187)
        Me._fraPlanung_2.TabIndex = 59
        Me._fraPlanung_2.Text = "Logistic"
        '
        'chkRotatedLogistics
        '
        Me.chkRotatedLogistics.BackColor = System.Drawing.SystemColors.Control
        Me.chkRotatedLogistics.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRotatedLogistics.ForeColor = System.Drawing.Color.Black
        Me.chkRotatedLogistics.Location = New System.Drawing.Point(360, 19)
        Me.chkRotatedLogistics.Name = "chkRotatedLogistics"
        Me.chkRotatedLogistics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRotatedLogistics.Size = New System.Drawing.Size(91, 20)
        Me.chkRotatedLogistics.TabIndex = 78
        Me.chkRotatedLogistics.Text = "90° rotated"
        Me.chkRotatedLogistics.UseVisualStyleBackColor = False
        '
        'lblContainerRotatedLogistics
        '
        Me.lblContainerRotatedLogistics.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblContainerRotatedLogistics.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblContainerRotatedLogistics.Location = New System.Drawing.Point(360, 48)
        Me.lblContainerRotatedLogistics.Name = "lblContainerRotatedLogistics"
        Me.lblContainerRotatedLogistics.Size = New System.Drawing.Size(49, 25)
        Me.lblContainerRotatedLogistics.TabIndex = 79
        '
        'lvLogistikData
        '
        Me.lvLogistikData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvLogistikData.FullRowSelect = True
        Me.lvLogistikData.HideSelection = False
        Me.lvLogistikData.Location = New System.Drawing.Point(14, 79)
        Me.lvLogistikData.Name = "lvLogistikData"
        Me.lvLogistikData.Size = New System.Drawing.Size(325, 99)
        Me.lvLogistikData.TabIndex = 77
        Me.lvLogistikData.UseCompatibleStateImageBehavior = False
        Me.lvLogistikData.View = System.Windows.Forms.View.Details
        '
        'ButApply3
        '
        Me.ButApply3.BackColor = System.Drawing.SystemColors.Control
        Me.ButApply3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButApply3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButApply3.Image = CType(resources.GetObject("ButApply3.Image"), System.Drawing.Image)
        Me.ButApply3.Location = New System.Drawing.Point(357, 130)
        Me.ButApply3.MaximumSize = New System.Drawing.Size(105, 50)
        Me.ButApply3.Name = "ButApply3"
        Me.ButApply3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButApply3.Size = New System.Drawing.Size(105, 50)
        Me.ButApply3.TabIndex = 3
        Me.ButApply3.Text = "Apply"
        Me.ButApply3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButApply3.UseVisualStyleBackColor = False
        '
        'txtSupplyType
        '
        Me.txtSupplyType.AcceptsReturn = True
        Me.txtSupplyType.BackColor = System.Drawing.SystemColors.Control
        Me.txtSupplyType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSupplyType.Enabled = False
        Me.txtSupplyType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSupplyType.Location = New System.Drawing.Point(107, 16)
        Me.txtSupplyType.MaximumSize = New System.Drawing.Size(119, 4)
        Me.txtSupplyType.MaxLength = 0
        Me.txtSupplyType.Name = "txtSupplyType"
        Me.txtSupplyType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSupplyType.Size = New System.Drawing.Size(119, 20)
        Me.txtSupplyType.TabIndex = 60
        '
        'txtPartFamily
        '
        Me.txtPartFamily.AcceptsReturn = True
        Me.txtPartFamily.BackColor = System.Drawing.SystemColors.Control
        Me.txtPartFamily.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPartFamily.Enabled = False
        Me.txtPartFamily.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPartFamily.Location = New System.Drawing.Point(107, 48)
        Me.txtPartFamily.MaxLength = 0
        Me.txtPartFamily.Name = "txtPartFamily"
        Me.txtPartFamily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPartFamily.Size = New System.Drawing.Size(119, 20)
        Me.txtPartFamily.TabIndex = 58
        '
        'chkAdditionalPart
        '
        Me.chkAdditionalPart.AutoSize = True
        Me.chkAdditionalPart.BackColor = System.Drawing.SystemColors.Control
        Me.chkAdditionalPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAdditionalPart.Enabled = False
        Me.chkAdditionalPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAdditionalPart.Location = New System.Drawing.Point(241, 18)
        Me.chkAdditionalPart.Name = "chkAdditionalPart"
        Me.chkAdditionalPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAdditionalPart.Size = New System.Drawing.Size(92, 17)
        Me.chkAdditionalPart.TabIndex = 1
        Me.chkAdditionalPart.Text = "additional part"
        Me.chkAdditionalPart.UseVisualStyleBackColor = False
        '
        'chkJISLeadPart
        '
        Me.chkJISLeadPart.AutoSize = True
        Me.chkJISLeadPart.BackColor = System.Drawing.SystemColors.Control
        Me.chkJISLeadPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkJISLeadPart.Enabled = False
        Me.chkJISLeadPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkJISLeadPart.Location = New System.Drawing.Point(241, 48)
        Me.chkJISLeadPart.Name = "chkJISLeadPart"
        Me.chkJISLeadPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkJISLeadPart.Size = New System.Drawing.Size(85, 17)
        Me.chkJISLeadPart.TabIndex = 2
        Me.chkJISLeadPart.Text = "JIS lead part"
        Me.chkJISLeadPart.UseVisualStyleBackColor = False
        '
        'lblPartFamily
        '
        Me.lblPartFamily.AutoSize = True
        Me.lblPartFamily.BackColor = System.Drawing.SystemColors.Control
        Me.lblPartFamily.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPartFamily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPartFamily.Location = New System.Drawing.Point(11, 50)
        Me.lblPartFamily.Name = "lblPartFamily"
        Me.lblPartFamily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPartFamily.Size = New System.Drawing.Size(57, 13)
        Me.lblPartFamily.TabIndex = 59
        Me.lblPartFamily.Text = "part family:"
        Me.lblPartFamily.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSupplyType
        '
        Me.lblSupplyType.AutoSize = True
        Me.lblSupplyType.BackColor = System.Drawing.SystemColors.Control
        Me.lblSupplyType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSupplyType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSupplyType.Location = New System.Drawing.Point(11, 19)
        Me.lblSupplyType.Name = "lblSupplyType"
        Me.lblSupplyType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSupplyType.Size = New System.Drawing.Size(65, 13)
        Me.lblSupplyType.TabIndex = 61
        Me.lblSupplyType.Text = "Supply type:"
        Me.lblSupplyType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TPFesteFlaeche
        '
        Me.TPFesteFlaeche.Controls.Add(Me.Panel1)
        Me.TPFesteFlaeche.Location = New System.Drawing.Point(4, 23)
        Me.TPFesteFlaeche.Name = "TPFesteFlaeche"
        Me.TPFesteFlaeche.Size = New System.Drawing.Size(470, 187)
        Me.TPFesteFlaeche.TabIndex = 3
        Me.TPFesteFlaeche.Text = "Fixed surface"
        Me.TPFesteFlaeche.ToolTipText = "Feste Flaeche"
        Me.TPFesteFlaeche.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtFixLength)
        Me.Panel1.Controls.Add(Me.txtFixDepth)
        Me.Panel1.Controls.Add(Me.ButApply4)
        Me.Panel1.Controls.Add(Me.txtFixLaenge)
        Me.Panel1.Controls.Add(Me.txtFixTiefe)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(470, 187)
        Me.Panel1.TabIndex = 0
        '
        'txtFixLength
        '
        Me.txtFixLength.AcceptsReturn = True
        Me.txtFixLength.BackColor = System.Drawing.SystemColors.Window
        Me.txtFixLength.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixLength.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFixLength.Location = New System.Drawing.Point(243, 55)
        Me.txtFixLength.MaxLength = 0
        Me.txtFixLength.Name = "txtFixLength"
        Me.txtFixLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixLength.Size = New System.Drawing.Size(57, 20)
        Me.txtFixLength.TabIndex = 0
        Me.txtFixLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFixDepth
        '
        Me.txtFixDepth.AcceptsReturn = True
        Me.txtFixDepth.BackColor = System.Drawing.SystemColors.Window
        Me.txtFixDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFixDepth.Location = New System.Drawing.Point(244, 25)
        Me.txtFixDepth.MaxLength = 0
        Me.txtFixDepth.Name = "txtFixDepth"
        Me.txtFixDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixDepth.Size = New System.Drawing.Size(56, 20)
        Me.txtFixDepth.TabIndex = 1
        Me.txtFixDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ButApply4
        '
        Me.ButApply4.BackColor = System.Drawing.SystemColors.Control
        Me.ButApply4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButApply4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButApply4.Image = CType(resources.GetObject("ButApply4.Image"), System.Drawing.Image)
        Me.ButApply4.Location = New System.Drawing.Point(360, 130)
        Me.ButApply4.MaximumSize = New System.Drawing.Size(105, 50)
        Me.ButApply4.Name = "ButApply4"
        Me.ButApply4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButApply4.Size = New System.Drawing.Size(105, 50)
        Me.ButApply4.TabIndex = 3
        Me.ButApply4.Text = "Apply"
        Me.ButApply4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButApply4.UseVisualStyleBackColor = False
        '
        'txtFixLaenge
        '
        Me.txtFixLaenge.AcceptsReturn = True
        Me.txtFixLaenge.BackColor = System.Drawing.Color.White
        Me.txtFixLaenge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixLaenge.ForeColor = System.Drawing.Color.Black
        Me.txtFixLaenge.Location = New System.Drawing.Point(78, 101)
        Me.txtFixLaenge.MaxLength = 5
        Me.txtFixLaenge.Name = "txtFixLaenge"
        Me.txtFixLaenge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixLaenge.Size = New System.Drawing.Size(57, 20)
        Me.txtFixLaenge.TabIndex = 0
        Me.txtFixLaenge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFixLaenge.Visible = False
        '
        'txtFixTiefe
        '
        Me.txtFixTiefe.AcceptsReturn = True
        Me.txtFixTiefe.BackColor = System.Drawing.Color.White
        Me.txtFixTiefe.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixTiefe.ForeColor = System.Drawing.Color.Black
        Me.txtFixTiefe.Location = New System.Drawing.Point(243, 100)
        Me.txtFixTiefe.MaxLength = 5
        Me.txtFixTiefe.Name = "txtFixTiefe"
        Me.txtFixTiefe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixTiefe.Size = New System.Drawing.Size(57, 20)
        Me.txtFixTiefe.TabIndex = 1
        Me.txtFixTiefe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFixTiefe.Visible = False
        '
        '_fraPlanung_3
        '
        Me._fraPlanung_3.BackColor = System.Drawing.SystemColors.Control
        Me._fraPlanung_3.Controls.Add(Me.Label13)
        Me._fraPlanung_3.Controls.Add(Me.Label11)
        Me._fraPlanung_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPlanung_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPlanung.SetIndex(Me._fraPlanung_3, CType(3, Short))
        Me._fraPlanung_3.Location = New System.Drawing.Point(7, 415)
        Me._fraPlanung_3.Name = "_fraPlanung_3"
        Me._fraPlanung_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPlanung_3.Size = New System.Drawing.Size(285, 189)
        Me._fraPlanung_3.TabIndex = 68
        Me._fraPlanung_3.Text = "Fixed surface"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(80, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(170, 13)
        Me.Label13.TabIndex = 72
        Me.Label13.Text = "Space required alongside Line [m]:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(114, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(130, 13)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Space required Width [m]:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tabPartbins
        '
        Me.tabPartbins.Controls.Add(Me.TabPage1)
        Me.tabPartbins.Location = New System.Drawing.Point(8, 99)
        Me.tabPartbins.Name = "tabPartbins"
        Me.tabPartbins.SelectedIndex = 0
        Me.tabPartbins.Size = New System.Drawing.Size(481, 175)
        Me.tabPartbins.TabIndex = 69
        Me.tabPartbins.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.panelPartBinView)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(473, 149)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'panelPartBinView
        '
        Me.panelPartBinView.Controls.Add(Me.ChkInWalkWay)
        Me.panelPartBinView.Controls.Add(Me.Label20)
        Me.panelPartBinView.Controls.Add(Me.lblContainer)
        Me.panelPartBinView.Controls.Add(Me.Label18)
        Me.panelPartBinView.Controls.Add(Me.lblContainerCount)
        Me.panelPartBinView.Controls.Add(Me.Label16)
        Me.panelPartBinView.Controls.Add(Me.Label15)
        Me.panelPartBinView.Controls.Add(Me.lblLength)
        Me.panelPartBinView.Controls.Add(Me.lblDepth)
        Me.panelPartBinView.Controls.Add(Me.Label8)
        Me.panelPartBinView.Controls.Add(Me.lblStandardShelf)
        Me.panelPartBinView.Controls.Add(Me.Label5)
        Me.panelPartBinView.Controls.Add(Me.lblPossibleShelves)
        Me.panelPartBinView.Location = New System.Drawing.Point(4, 6)
        Me.panelPartBinView.Name = "panelPartBinView"
        Me.panelPartBinView.Size = New System.Drawing.Size(463, 140)
        Me.panelPartBinView.TabIndex = 1
        '
        'ChkInWalkWay
        '
        Me.ChkInWalkWay.BackColor = System.Drawing.SystemColors.Control
        Me.ChkInWalkWay.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkInWalkWay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkInWalkWay.Location = New System.Drawing.Point(7, 103)
        Me.ChkInWalkWay.Name = "ChkInWalkWay"
        Me.ChkInWalkWay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkInWalkWay.Size = New System.Drawing.Size(269, 17)
        Me.ChkInWalkWay.TabIndex = 5
        Me.ChkInWalkWay.Text = "Part must be fetched from container."
        Me.ChkInWalkWay.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(2, 21)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(84, 13)
        Me.Label20.TabIndex = 88
        Me.Label20.Text = "Container name:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblContainer
        '
        Me.lblContainer.BackColor = System.Drawing.SystemColors.Control
        Me.lblContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContainer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContainer.Location = New System.Drawing.Point(98, 20)
        Me.lblContainer.Name = "lblContainer"
        Me.lblContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContainer.Size = New System.Drawing.Size(358, 20)
        Me.lblContainer.TabIndex = 87
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(308, 49)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(100, 13)
        Me.Label18.TabIndex = 86
        Me.Label18.Text = "Parts per Container:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblContainerCount
        '
        Me.lblContainerCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblContainerCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContainerCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContainerCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContainerCount.Location = New System.Drawing.Point(412, 47)
        Me.lblContainerCount.Name = "lblContainerCount"
        Me.lblContainerCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContainerCount.Size = New System.Drawing.Size(44, 20)
        Me.lblContainerCount.TabIndex = 85
        Me.lblContainerCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(2, 46)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(68, 13)
        Me.Label16.TabIndex = 84
        Me.Label16.Text = "Length [mm]:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(177, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(64, 13)
        Me.Label15.TabIndex = 83
        Me.Label15.Text = "Depth [mm]:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLength
        '
        Me.lblLength.BackColor = System.Drawing.SystemColors.Control
        Me.lblLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLength.Location = New System.Drawing.Point(98, 44)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLength.Size = New System.Drawing.Size(49, 20)
        Me.lblLength.TabIndex = 82
        Me.lblLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDepth
        '
        Me.lblDepth.BackColor = System.Drawing.SystemColors.Control
        Me.lblDepth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDepth.Location = New System.Drawing.Point(247, 47)
        Me.lblDepth.Name = "lblDepth"
        Me.lblDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDepth.Size = New System.Drawing.Size(49, 20)
        Me.lblDepth.TabIndex = 81
        Me.lblDepth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(2, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(90, 17)
        Me.Label8.TabIndex = 80
        Me.Label8.Text = "Standard shelf"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStandardShelf
        '
        Me.lblStandardShelf.BackColor = System.Drawing.Color.Transparent
        Me.lblStandardShelf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStandardShelf.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStandardShelf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStandardShelf.Location = New System.Drawing.Point(98, 74)
        Me.lblStandardShelf.Name = "lblStandardShelf"
        Me.lblStandardShelf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStandardShelf.Size = New System.Drawing.Size(49, 20)
        Me.lblStandardShelf.TabIndex = 79
        Me.lblStandardShelf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(156, 77)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 78
        Me.Label5.Text = "Possible shelves"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPossibleShelves
        '
        Me.lblPossibleShelves.BackColor = System.Drawing.Color.Transparent
        Me.lblPossibleShelves.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPossibleShelves.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPossibleShelves.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPossibleShelves.Location = New System.Drawing.Point(247, 74)
        Me.lblPossibleShelves.Name = "lblPossibleShelves"
        Me.lblPossibleShelves.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPossibleShelves.Size = New System.Drawing.Size(209, 20)
        Me.lblPossibleShelves.TabIndex = 77
        Me.lblPossibleShelves.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(99, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Space required Width [m]:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(60, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(170, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Space required alongside Line [m]:"
        '
        'dlgMaterialPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(496, 635)
        Me.Controls.Add(Me.fraMaterial)
        Me.Controls.Add(Me.tabInputData)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.frmErgebnis)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraAVO)
        Me.Controls.Add(Me._fraPlanung_0)
        Me.Controls.Add(Me._fraPlanung_3)
        Me.Controls.Add(Me.tabPartbins)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(281, 304)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMaterialPlanning"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Material Supply"
        Me.fraMaterial.ResumeLayout(False)
        Me.fraMaterial.PerformLayout()
        Me.frmErgebnis.ResumeLayout(False)
        Me.frmErgebnis.PerformLayout()
        Me.fraAVO.ResumeLayout(False)
        Me._fraPlanung_0.ResumeLayout(False)
        Me.tabInputData.ResumeLayout(False)
        Me.TPMontage1.ResumeLayout(False)
        Me.panelMontage1.ResumeLayout(False)
        Me.panelMontage1.PerformLayout()
        Me.TPMontage2.ResumeLayout(False)
        Me._fraPlanung_1.ResumeLayout(False)
        Me._fraPlanung_1.PerformLayout()
        Me.TPLogistik.ResumeLayout(False)
        Me._fraPlanung_2.ResumeLayout(False)
        Me._fraPlanung_2.PerformLayout()
        Me.TPFesteFlaeche.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me._fraPlanung_3.ResumeLayout(False)
        Me._fraPlanung_3.PerformLayout()
        CType(Me.fraPlanung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optFixLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPartbins.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.panelPartBinView.ResumeLayout(False)
        Me.panelPartBinView.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
