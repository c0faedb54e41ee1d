<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgProcess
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
	Public WithEvents chkMasterForMaterialPlanning As System.Windows.Forms.CheckBox
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents txtAVO_nr As System.Windows.Forms.TextBox
	Public WithEvents optAuto As System.Windows.Forms.RadioButton
	Public WithEvents optMan As System.Windows.Forms.RadioButton
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents grpName As System.Windows.Forms.GroupBox
    Public WithEvents Label5 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblWS As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.optAuto = New System.Windows.Forms.RadioButton
		Me.optMan = New System.Windows.Forms.RadioButton
		Me.Label6 = New System.Windows.Forms.Label
		Me.lblMaxZeit = New System.Windows.Forms.Label
		Me.lblZeit = New System.Windows.Forms.Label
		Me.fraZeit = New System.Windows.Forms.GroupBox
		Me.txtMaxZeit = New System.Windows.Forms.TextBox
		Me.txtCoderegel = New System.Windows.Forms.TextBox
		Me.chkMaxCar = New System.Windows.Forms.CheckBox
		Me.txtVariante = New System.Windows.Forms.TextBox
		Me.txtZeit = New System.Windows.Forms.TextBox
		Me._Label5_5 = New System.Windows.Forms.Label
		Me._Label5_4 = New System.Windows.Forms.Label
		Me.lblVariante = New System.Windows.Forms.Label
		Me.chkMasterForMaterialPlanning = New System.Windows.Forms.CheckBox
		Me.cmdAbbruch = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.txtAVO_nr = New System.Windows.Forms.TextBox
		Me.grpName = New System.Windows.Forms.GroupBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.Label5 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.lblWS = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.lvListMat = New System.Windows.Forms.ListView
		Me.contextMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.MaterialPlanningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ShowGraphicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.lvListBemi = New System.Windows.Forms.ListView
		Me.TabControlLV = New System.Windows.Forms.TabControl
		Me.TabPageMaterial = New System.Windows.Forms.TabPage
		Me.TabPageBemi = New System.Windows.Forms.TabPage
		Me._Label5_0 = New System.Windows.Forms.Label
		Me.lblStatBis = New System.Windows.Forms.Label
		Me._Label5_3 = New System.Windows.Forms.Label
		Me._lblWS_0 = New System.Windows.Forms.Label
		Me._lblWS_1 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.sAddInfo = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtStatVon = New System.Windows.Forms.TextBox
		Me.txtStatBis = New System.Windows.Forms.TextBox
		Me.txtWS = New System.Windows.Forms.TextBox
		Me.txtNWS = New System.Windows.Forms.TextBox
		Me.txtBodyPoints = New System.Windows.Forms.TextBox
		Me.txtProcessHeight = New System.Windows.Forms.TextBox
		Me.fraRest = New System.Windows.Forms.Panel
		Me.gvAttrGeneral = New System.Windows.Forms.DataGridView
		Me.optErgoC = New System.Windows.Forms.RadioButton
		Me.optErgoB = New System.Windows.Forms.RadioButton
		Me.optErgoA = New System.Windows.Forms.RadioButton
		Me.lblErgonomie = New System.Windows.Forms.Label
		Me.TabControlMain = New System.Windows.Forms.TabControl
		Me.TabPageGeneral = New System.Windows.Forms.TabPage
		Me.TabPageUsrAttr1 = New System.Windows.Forms.TabPage
		Me.gvAttrUserDefined = New System.Windows.Forms.DataGridView
		Me.lblStatus = New System.Windows.Forms.Label
		Me.TabPageUsrAttr2 = New System.Windows.Forms.TabPage
		Me.longText = New System.Windows.Forms.RichTextBox
		Me.chkUseMasterForMatPlanning = New System.Windows.Forms.CheckBox
		Me.fraZeit.SuspendLayout()
		Me.grpName.SuspendLayout()
		CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblWS, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.contextMenu1.SuspendLayout()
		Me.TabControlLV.SuspendLayout()
		Me.TabPageMaterial.SuspendLayout()
		Me.TabPageBemi.SuspendLayout()
		Me.fraRest.SuspendLayout()
		CType(Me.gvAttrGeneral, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabControlMain.SuspendLayout()
		Me.TabPageGeneral.SuspendLayout()
		Me.TabPageUsrAttr1.SuspendLayout()
		CType(Me.gvAttrUserDefined, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPageUsrAttr2.SuspendLayout()
		Me.SuspendLayout()
		'
		'optAuto
		'
		Me.optAuto.BackColor = System.Drawing.SystemColors.Control
		Me.optAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAuto.Enabled = False
		Me.optAuto.ForeColor = System.Drawing.Color.Black
		Me.optAuto.Location = New System.Drawing.Point(348, 48)
		Me.optAuto.Name = "optAuto"
		Me.optAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAuto.Size = New System.Drawing.Size(89, 17)
		Me.optAuto.TabIndex = 3
		Me.optAuto.TabStop = True
		Me.optAuto.Text = "automated"
		Me.ToolTip1.SetToolTip(Me.optAuto, "Process executed by a machine or a robot")
		Me.optAuto.UseVisualStyleBackColor = False
		'
		'optMan
		'
		Me.optMan.BackColor = System.Drawing.SystemColors.Control
		Me.optMan.Checked = True
		Me.optMan.Cursor = System.Windows.Forms.Cursors.Default
		Me.optMan.Enabled = False
		Me.optMan.ForeColor = System.Drawing.Color.Black
		Me.optMan.Location = New System.Drawing.Point(260, 48)
		Me.optMan.Name = "optMan"
		Me.optMan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optMan.Size = New System.Drawing.Size(73, 17)
		Me.optMan.TabIndex = 2
		Me.optMan.TabStop = True
		Me.optMan.Text = "manual"
		Me.ToolTip1.SetToolTip(Me.optMan, "manual Process")
		Me.optMan.UseVisualStyleBackColor = False
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.Black
		Me.Label6.Location = New System.Drawing.Point(9, 47)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(66, 14)
		Me.Label6.TabIndex = 21
		Me.Label6.Text = "Process No."
		Me.ToolTip1.SetToolTip(Me.Label6, "Please enter Time according to the following sample: 0,123")
		'
		'lblMaxZeit
		'
		Me.lblMaxZeit.AutoSize = True
		Me.lblMaxZeit.BackColor = System.Drawing.Color.Transparent
		Me.lblMaxZeit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaxZeit.ForeColor = System.Drawing.Color.Black
		Me.lblMaxZeit.Location = New System.Drawing.Point(8, 20)
		Me.lblMaxZeit.Name = "lblMaxZeit"
		Me.lblMaxZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaxZeit.Size = New System.Drawing.Size(156, 14)
		Me.lblMaxZeit.TabIndex = 16
		Me.lblMaxZeit.Text = "Maximum accord. to MTM [min]:"
		Me.ToolTip1.SetToolTip(Me.lblMaxZeit, "Please enter Time according to the following sample: 0,123")
		'
		'lblZeit
		'
		Me.lblZeit.AutoSize = True
		Me.lblZeit.BackColor = System.Drawing.Color.Transparent
		Me.lblZeit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblZeit.ForeColor = System.Drawing.Color.Black
		Me.lblZeit.Location = New System.Drawing.Point(256, 20)
		Me.lblZeit.Name = "lblZeit"
		Me.lblZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblZeit.Size = New System.Drawing.Size(77, 14)
		Me.lblZeit.TabIndex = 15
		Me.lblZeit.Text = "Average [min]:"
		Me.ToolTip1.SetToolTip(Me.lblZeit, "Please enter Time according to the following sample: 0,123")
		'
		'fraZeit
		'
		Me.fraZeit.BackColor = System.Drawing.SystemColors.Control
		Me.fraZeit.Controls.Add(Me.txtMaxZeit)
		Me.fraZeit.Controls.Add(Me.txtCoderegel)
		Me.fraZeit.Controls.Add(Me.chkMaxCar)
		Me.fraZeit.Controls.Add(Me.txtVariante)
		Me.fraZeit.Controls.Add(Me.txtZeit)
		Me.fraZeit.Controls.Add(Me._Label5_5)
		Me.fraZeit.Controls.Add(Me._Label5_4)
		Me.fraZeit.Controls.Add(Me.lblZeit)
		Me.fraZeit.Controls.Add(Me.lblVariante)
		Me.fraZeit.Controls.Add(Me.lblMaxZeit)
		Me.fraZeit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraZeit.ForeColor = System.Drawing.Color.Black
		Me.fraZeit.Location = New System.Drawing.Point(6, 6)
		Me.fraZeit.Name = "fraZeit"
		Me.fraZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraZeit.Size = New System.Drawing.Size(459, 91)
		Me.fraZeit.TabIndex = 14
		Me.fraZeit.TabStop = False
		Me.fraZeit.Text = "Process time"
		Me.ToolTip1.SetToolTip(Me.fraZeit, "Please enter Time according to the following sample: 0,123")
		'
		'txtMaxZeit
		'
		Me.txtMaxZeit.BackColor = System.Drawing.SystemColors.Control
		Me.txtMaxZeit.Location = New System.Drawing.Point(176, 14)
		Me.txtMaxZeit.Name = "txtMaxZeit"
		Me.txtMaxZeit.Size = New System.Drawing.Size(54, 20)
		Me.txtMaxZeit.TabIndex = 21
		Me.txtMaxZeit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtCoderegel
		'
		Me.txtCoderegel.AcceptsReturn = True
		Me.txtCoderegel.BackColor = System.Drawing.SystemColors.Control
		Me.txtCoderegel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCoderegel.ForeColor = System.Drawing.Color.Black
		Me.txtCoderegel.Location = New System.Drawing.Point(176, 64)
		Me.txtCoderegel.MaxLength = 0
		Me.txtCoderegel.Multiline = True
		Me.txtCoderegel.Name = "txtCoderegel"
		Me.txtCoderegel.ReadOnly = True
		Me.txtCoderegel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCoderegel.Size = New System.Drawing.Size(275, 21)
		Me.txtCoderegel.TabIndex = 6
		'
		'chkMaxCar
		'
		Me.chkMaxCar.BackColor = System.Drawing.SystemColors.Control
		Me.chkMaxCar.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMaxCar.Enabled = False
		Me.chkMaxCar.ForeColor = System.Drawing.Color.Black
		Me.chkMaxCar.Location = New System.Drawing.Point(404, 44)
		Me.chkMaxCar.Name = "chkMaxCar"
		Me.chkMaxCar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkMaxCar.Size = New System.Drawing.Size(17, 17)
		Me.chkMaxCar.TabIndex = 8
		Me.chkMaxCar.UseVisualStyleBackColor = False
		'
		'txtVariante
		'
		Me.txtVariante.AcceptsReturn = True
		Me.txtVariante.BackColor = System.Drawing.SystemColors.Control
		Me.txtVariante.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVariante.ForeColor = System.Drawing.Color.Black
		Me.txtVariante.Location = New System.Drawing.Point(176, 40)
		Me.txtVariante.MaxLength = 6
		Me.txtVariante.Multiline = True
		Me.txtVariante.Name = "txtVariante"
		Me.txtVariante.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVariante.Size = New System.Drawing.Size(54, 21)
		Me.txtVariante.TabIndex = 5
		Me.txtVariante.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtZeit
		'
		Me.txtZeit.AcceptsReturn = True
		Me.txtZeit.BackColor = System.Drawing.SystemColors.Control
		Me.txtZeit.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtZeit.ForeColor = System.Drawing.Color.Black
		Me.txtZeit.Location = New System.Drawing.Point(404, 16)
		Me.txtZeit.MaxLength = 0
		Me.txtZeit.Multiline = True
		Me.txtZeit.Name = "txtZeit"
		Me.txtZeit.ReadOnly = True
		Me.txtZeit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtZeit.Size = New System.Drawing.Size(48, 21)
		Me.txtZeit.TabIndex = 7
		Me.txtZeit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_Label5_5
		'
		Me._Label5_5.AutoSize = True
		Me._Label5_5.BackColor = System.Drawing.Color.Transparent
		Me._Label5_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label5_5.ForeColor = System.Drawing.Color.Black
		Me._Label5_5.Location = New System.Drawing.Point(8, 68)
		Me._Label5_5.Name = "_Label5_5"
		Me._Label5_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label5_5.Size = New System.Drawing.Size(86, 14)
		Me._Label5_5.TabIndex = 20
		Me._Label5_5.Text = "Option code rule"
		'
		'_Label5_4
		'
		Me._Label5_4.AutoSize = True
		Me._Label5_4.BackColor = System.Drawing.Color.Transparent
		Me._Label5_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label5_4.ForeColor = System.Drawing.Color.Black
		Me._Label5_4.Location = New System.Drawing.Point(256, 44)
		Me._Label5_4.Name = "_Label5_4"
		Me._Label5_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label5_4.Size = New System.Drawing.Size(50, 14)
		Me._Label5_4.TabIndex = 19
		Me._Label5_4.Text = "Max. Car"
		'
		'lblVariante
		'
		Me.lblVariante.AutoSize = True
		Me.lblVariante.BackColor = System.Drawing.Color.Transparent
		Me.lblVariante.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVariante.ForeColor = System.Drawing.Color.Black
		Me.lblVariante.Location = New System.Drawing.Point(8, 44)
		Me.lblVariante.Name = "lblVariante"
		Me.lblVariante.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVariante.Size = New System.Drawing.Size(117, 14)
		Me.lblVariante.TabIndex = 17
		Me.lblVariante.Text = "Version weighting [%]:"
		'
		'chkMasterForMaterialPlanning
		'
		Me.chkMasterForMaterialPlanning.BackColor = System.Drawing.SystemColors.Control
		Me.chkMasterForMaterialPlanning.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMasterForMaterialPlanning.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkMasterForMaterialPlanning.Location = New System.Drawing.Point(16, 426)
		Me.chkMasterForMaterialPlanning.Name = "chkMasterForMaterialPlanning"
		Me.chkMasterForMaterialPlanning.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkMasterForMaterialPlanning.Size = New System.Drawing.Size(473, 20)
		Me.chkMasterForMaterialPlanning.TabIndex = 52
		Me.chkMasterForMaterialPlanning.Text = "Main process for material planning"
		Me.chkMasterForMaterialPlanning.UseVisualStyleBackColor = False
		'
		'cmdAbbruch
		'
		Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAbbruch.Location = New System.Drawing.Point(400, 615)
		Me.cmdAbbruch.Name = "cmdAbbruch"
		Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbbruch.Size = New System.Drawing.Size(77, 25)
		Me.cmdAbbruch.TabIndex = 11
		Me.cmdAbbruch.Text = "&Cancel"
		Me.cmdAbbruch.UseVisualStyleBackColor = False
		'
		'cmdOk
		'
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(308, 615)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(77, 25)
		Me.cmdOk.TabIndex = 10
		Me.cmdOk.Text = "&Ok"
		Me.cmdOk.UseVisualStyleBackColor = False
		'
		'txtAVO_nr
		'
		Me.txtAVO_nr.AcceptsReturn = True
		Me.txtAVO_nr.BackColor = System.Drawing.SystemColors.Control
		Me.txtAVO_nr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAVO_nr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAVO_nr.Location = New System.Drawing.Point(87, 44)
		Me.txtAVO_nr.MaxLength = 0
		Me.txtAVO_nr.Name = "txtAVO_nr"
		Me.txtAVO_nr.ReadOnly = True
		Me.txtAVO_nr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAVO_nr.Size = New System.Drawing.Size(149, 20)
		Me.txtAVO_nr.TabIndex = 1
		'
		'grpName
		'
		Me.grpName.BackColor = System.Drawing.SystemColors.Control
		Me.grpName.Controls.Add(Me.optAuto)
		Me.grpName.Controls.Add(Me.optMan)
		Me.grpName.Controls.Add(Me.txtName)
		Me.grpName.Controls.Add(Me.Label6)
		Me.grpName.Controls.Add(Me.txtAVO_nr)
		Me.grpName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpName.ForeColor = System.Drawing.Color.Black
		Me.grpName.Location = New System.Drawing.Point(8, 0)
		Me.grpName.Name = "grpName"
		Me.grpName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpName.Size = New System.Drawing.Size(480, 73)
		Me.grpName.TabIndex = 13
		Me.grpName.TabStop = False
		Me.grpName.Text = "Description"
		'
		'txtName
		'
		Me.txtName.AcceptsReturn = True
		Me.txtName.BackColor = System.Drawing.SystemColors.Control
		Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtName.Location = New System.Drawing.Point(12, 16)
		Me.txtName.MaxLength = 0
		Me.txtName.Name = "txtName"
		Me.txtName.ReadOnly = True
		Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtName.Size = New System.Drawing.Size(449, 20)
		Me.txtName.TabIndex = 0
		'
		'lvListMat
		'
		Me.lvListMat.ContextMenuStrip = Me.contextMenu1
		Me.lvListMat.Location = New System.Drawing.Point(6, 6)
		Me.lvListMat.Name = "lvListMat"
		Me.lvListMat.Size = New System.Drawing.Size(461, 91)
		Me.lvListMat.TabIndex = 55
		Me.lvListMat.UseCompatibleStateImageBehavior = False
		'
		'contextMenu1
		'
		Me.contextMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MaterialPlanningToolStripMenuItem, Me.ShowGraphicToolStripMenuItem})
		Me.contextMenu1.Name = "ContextMenuStrip1"
		Me.contextMenu1.Size = New System.Drawing.Size(179, 48)
		'
		'MaterialPlanningToolStripMenuItem
		'
		Me.MaterialPlanningToolStripMenuItem.Name = "MaterialPlanningToolStripMenuItem"
		Me.MaterialPlanningToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
		Me.MaterialPlanningToolStripMenuItem.Text = "Material planning..."
		'
		'ShowGraphicToolStripMenuItem
		'
		Me.ShowGraphicToolStripMenuItem.Name = "ShowGraphicToolStripMenuItem"
		Me.ShowGraphicToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
		Me.ShowGraphicToolStripMenuItem.Text = "Show graphic"
		'
		'lvListBemi
		'
		Me.lvListBemi.ContextMenuStrip = Me.contextMenu1
		Me.lvListBemi.Location = New System.Drawing.Point(6, 6)
		Me.lvListBemi.Name = "lvListBemi"
		Me.lvListBemi.Size = New System.Drawing.Size(461, 91)
		Me.lvListBemi.TabIndex = 56
		Me.lvListBemi.UseCompatibleStateImageBehavior = False
		'
		'TabControlLV
		'
		Me.TabControlLV.Controls.Add(Me.TabPageMaterial)
		Me.TabControlLV.Controls.Add(Me.TabPageBemi)
		Me.TabControlLV.Location = New System.Drawing.Point(8, 475)
		Me.TabControlLV.Name = "TabControlLV"
		Me.TabControlLV.SelectedIndex = 0
		Me.TabControlLV.Size = New System.Drawing.Size(480, 132)
		Me.TabControlLV.TabIndex = 57
		'
		'TabPageMaterial
		'
		Me.TabPageMaterial.Controls.Add(Me.lvListMat)
		Me.TabPageMaterial.Location = New System.Drawing.Point(4, 23)
		Me.TabPageMaterial.Name = "TabPageMaterial"
		Me.TabPageMaterial.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageMaterial.Size = New System.Drawing.Size(472, 105)
		Me.TabPageMaterial.TabIndex = 0
		Me.TabPageMaterial.Text = "Material supply"
		Me.TabPageMaterial.UseVisualStyleBackColor = True
		'
		'TabPageBemi
		'
		Me.TabPageBemi.Controls.Add(Me.lvListBemi)
		Me.TabPageBemi.Location = New System.Drawing.Point(4, 23)
		Me.TabPageBemi.Name = "TabPageBemi"
		Me.TabPageBemi.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageBemi.Size = New System.Drawing.Size(472, 105)
		Me.TabPageBemi.TabIndex = 1
		Me.TabPageBemi.Text = "Resources"
		Me.TabPageBemi.UseVisualStyleBackColor = True
		'
		'_Label5_0
		'
		Me._Label5_0.AutoSize = True
		Me._Label5_0.BackColor = System.Drawing.Color.Transparent
		Me._Label5_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label5_0.ForeColor = System.Drawing.Color.Black
		Me._Label5_0.Location = New System.Drawing.Point(8, 77)
		Me._Label5_0.Name = "_Label5_0"
		Me._Label5_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label5_0.Size = New System.Drawing.Size(72, 14)
		Me._Label5_0.TabIndex = 31
		Me._Label5_0.Text = "Body location"
		'
		'lblStatBis
		'
		Me.lblStatBis.AutoSize = True
		Me.lblStatBis.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatBis.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatBis.ForeColor = System.Drawing.Color.Black
		Me.lblStatBis.Location = New System.Drawing.Point(248, 52)
		Me.lblStatBis.Name = "lblStatBis"
		Me.lblStatBis.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatBis.Size = New System.Drawing.Size(16, 14)
		Me.lblStatBis.TabIndex = 32
		Me.lblStatBis.Text = "to"
		Me.lblStatBis.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_Label5_3
		'
		Me._Label5_3.AutoSize = True
		Me._Label5_3.BackColor = System.Drawing.Color.Transparent
		Me._Label5_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label5_3.ForeColor = System.Drawing.Color.Black
		Me._Label5_3.Location = New System.Drawing.Point(8, 26)
		Me._Label5_3.Name = "_Label5_3"
		Me._Label5_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label5_3.Size = New System.Drawing.Size(70, 14)
		Me._Label5_3.TabIndex = 33
		Me._Label5_3.Text = "Value adding"
		'
		'_lblWS_0
		'
		Me._lblWS_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblWS_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblWS_0.ForeColor = System.Drawing.Color.Black
		Me._lblWS_0.Location = New System.Drawing.Point(115, 26)
		Me._lblWS_0.Name = "_lblWS_0"
		Me._lblWS_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblWS_0.Size = New System.Drawing.Size(37, 17)
		Me._lblWS_0.TabIndex = 34
		Me._lblWS_0.Text = "VA"
		Me._lblWS_0.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblWS_1
		'
		Me._lblWS_1.AutoSize = True
		Me._lblWS_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblWS_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblWS_1.ForeColor = System.Drawing.Color.Black
		Me._lblWS_1.Location = New System.Drawing.Point(234, 26)
		Me._lblWS_1.Name = "_lblWS_1"
		Me._lblWS_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblWS_1.Size = New System.Drawing.Size(30, 14)
		Me._lblWS_1.TabIndex = 35
		Me._lblWS_1.Text = "NVA"
		Me._lblWS_1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.Black
		Me.Label1.Location = New System.Drawing.Point(210, 26)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(17, 17)
		Me.Label1.TabIndex = 36
		Me.Label1.Text = "%"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.Black
		Me.Label4.Location = New System.Drawing.Point(322, 26)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(17, 14)
		Me.Label4.TabIndex = 37
		Me.Label4.Text = "%"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.Color.Transparent
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(328, 77)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(64, 14)
		Me.Label7.TabIndex = 38
		Me.Label7.Text = "Work height"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 52)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(62, 14)
		Me.Label2.TabIndex = 48
		Me.Label2.Text = "Station Link"
		'
		'sAddInfo
		'
		Me.sAddInfo.BackColor = System.Drawing.SystemColors.Control
		Me.sAddInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.sAddInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.sAddInfo.Location = New System.Drawing.Point(350, 38)
		Me.sAddInfo.Name = "sAddInfo"
		Me.sAddInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sAddInfo.Size = New System.Drawing.Size(105, 25)
		Me.sAddInfo.TabIndex = 49
		Me.sAddInfo.Text = "Add. Info"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(118, 52)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(34, 17)
		Me.Label3.TabIndex = 54
		Me.Label3.Text = "from"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'txtStatVon
		'
		Me.txtStatVon.AcceptsReturn = True
		Me.txtStatVon.BackColor = System.Drawing.SystemColors.Control
		Me.txtStatVon.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStatVon.ForeColor = System.Drawing.Color.Black
		Me.txtStatVon.Location = New System.Drawing.Point(158, 48)
		Me.txtStatVon.MaxLength = 6
		Me.txtStatVon.Multiline = True
		Me.txtStatVon.Name = "txtStatVon"
		Me.txtStatVon.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStatVon.Size = New System.Drawing.Size(41, 20)
		Me.txtStatVon.TabIndex = 25
		Me.txtStatVon.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtStatBis
		'
		Me.txtStatBis.AcceptsReturn = True
		Me.txtStatBis.BackColor = System.Drawing.SystemColors.Control
		Me.txtStatBis.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStatBis.ForeColor = System.Drawing.Color.Black
		Me.txtStatBis.Location = New System.Drawing.Point(270, 48)
		Me.txtStatBis.MaxLength = 6
		Me.txtStatBis.Multiline = True
		Me.txtStatBis.Name = "txtStatBis"
		Me.txtStatBis.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStatBis.Size = New System.Drawing.Size(41, 20)
		Me.txtStatBis.TabIndex = 26
		Me.txtStatBis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtWS
		'
		Me.txtWS.AcceptsReturn = True
		Me.txtWS.BackColor = System.Drawing.SystemColors.Control
		Me.txtWS.CausesValidation = False
		Me.txtWS.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWS.ForeColor = System.Drawing.Color.Black
		Me.txtWS.Location = New System.Drawing.Point(158, 22)
		Me.txtWS.MaxLength = 0
		Me.txtWS.Name = "txtWS"
		Me.txtWS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWS.Size = New System.Drawing.Size(41, 20)
		Me.txtWS.TabIndex = 27
		Me.txtWS.Text = "67,32"
		Me.txtWS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtNWS
		'
		Me.txtNWS.AcceptsReturn = True
		Me.txtNWS.BackColor = System.Drawing.SystemColors.Control
		Me.txtNWS.CausesValidation = False
		Me.txtNWS.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNWS.ForeColor = System.Drawing.Color.Black
		Me.txtNWS.Location = New System.Drawing.Point(270, 22)
		Me.txtNWS.MaxLength = 0
		Me.txtNWS.Name = "txtNWS"
		Me.txtNWS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNWS.Size = New System.Drawing.Size(41, 20)
		Me.txtNWS.TabIndex = 28
		Me.txtNWS.Text = "32,68"
		Me.txtNWS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtBodyPoints
		'
		Me.txtBodyPoints.AcceptsReturn = True
		Me.txtBodyPoints.BackColor = System.Drawing.SystemColors.Control
		Me.txtBodyPoints.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBodyPoints.ForeColor = System.Drawing.Color.Black
		Me.txtBodyPoints.Location = New System.Drawing.Point(158, 74)
		Me.txtBodyPoints.MaxLength = 20
		Me.txtBodyPoints.Name = "txtBodyPoints"
		Me.txtBodyPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBodyPoints.Size = New System.Drawing.Size(113, 20)
		Me.txtBodyPoints.TabIndex = 29
		Me.txtBodyPoints.Text = "fgsdg"
		'
		'txtProcessHeight
		'
		Me.txtProcessHeight.AcceptsReturn = True
		Me.txtProcessHeight.BackColor = System.Drawing.SystemColors.Control
		Me.txtProcessHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtProcessHeight.ForeColor = System.Drawing.Color.Black
		Me.txtProcessHeight.Location = New System.Drawing.Point(398, 74)
		Me.txtProcessHeight.MaxLength = 0
		Me.txtProcessHeight.Name = "txtProcessHeight"
		Me.txtProcessHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtProcessHeight.Size = New System.Drawing.Size(59, 20)
		Me.txtProcessHeight.TabIndex = 30
		Me.txtProcessHeight.Text = "fgnbfgn"
		'
		'fraRest
		'
		Me.fraRest.BackColor = System.Drawing.SystemColors.Control
		Me.fraRest.Controls.Add(Me.gvAttrGeneral)
		Me.fraRest.Controls.Add(Me.optErgoC)
		Me.fraRest.Controls.Add(Me.optErgoB)
		Me.fraRest.Controls.Add(Me.txtProcessHeight)
		Me.fraRest.Controls.Add(Me.txtBodyPoints)
		Me.fraRest.Controls.Add(Me.optErgoA)
		Me.fraRest.Controls.Add(Me.txtNWS)
		Me.fraRest.Controls.Add(Me.lblErgonomie)
		Me.fraRest.Controls.Add(Me.txtWS)
		Me.fraRest.Controls.Add(Me.txtStatBis)
		Me.fraRest.Controls.Add(Me.txtStatVon)
		Me.fraRest.Controls.Add(Me.Label3)
		Me.fraRest.Controls.Add(Me.sAddInfo)
		Me.fraRest.Controls.Add(Me.Label2)
		Me.fraRest.Controls.Add(Me.Label7)
		Me.fraRest.Controls.Add(Me.Label4)
		Me.fraRest.Controls.Add(Me.Label1)
		Me.fraRest.Controls.Add(Me._lblWS_1)
		Me.fraRest.Controls.Add(Me._lblWS_0)
		Me.fraRest.Controls.Add(Me._Label5_3)
		Me.fraRest.Controls.Add(Me.lblStatBis)
		Me.fraRest.Controls.Add(Me._Label5_0)
		Me.fraRest.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraRest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraRest.Location = New System.Drawing.Point(1, 103)
		Me.fraRest.Name = "fraRest"
		Me.fraRest.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraRest.Size = New System.Drawing.Size(465, 198)
		Me.fraRest.TabIndex = 24
		'
		'gvAttrGeneral
		'
		Me.gvAttrGeneral.AllowUserToAddRows = False
		Me.gvAttrGeneral.AllowUserToDeleteRows = False
		Me.gvAttrGeneral.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.gvAttrGeneral.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.gvAttrGeneral.Location = New System.Drawing.Point(7, 100)
		Me.gvAttrGeneral.Name = "gvAttrGeneral"
		Me.gvAttrGeneral.ReadOnly = True
		Me.gvAttrGeneral.RowTemplate.Height = 16
		Me.gvAttrGeneral.Size = New System.Drawing.Size(449, 98)
		Me.gvAttrGeneral.TabIndex = 55
		'
		'optErgoC
		'
		Me.optErgoC.BackColor = System.Drawing.SystemColors.Control
		Me.optErgoC.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErgoC.ForeColor = System.Drawing.Color.Black
		Me.optErgoC.Location = New System.Drawing.Point(368, 1)
		Me.optErgoC.Name = "optErgoC"
		Me.optErgoC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErgoC.Size = New System.Drawing.Size(89, 17)
		Me.optErgoC.TabIndex = 61
		Me.optErgoC.TabStop = True
		Me.optErgoC.Text = "C (difficult)"
		Me.optErgoC.UseVisualStyleBackColor = False
		'
		'optErgoB
		'
		Me.optErgoB.BackColor = System.Drawing.SystemColors.Control
		Me.optErgoB.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErgoB.ForeColor = System.Drawing.Color.Black
		Me.optErgoB.Location = New System.Drawing.Point(264, 1)
		Me.optErgoB.Name = "optErgoB"
		Me.optErgoB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErgoB.Size = New System.Drawing.Size(81, 17)
		Me.optErgoB.TabIndex = 62
		Me.optErgoB.TabStop = True
		Me.optErgoB.Text = "B (medium)"
		Me.optErgoB.UseVisualStyleBackColor = False
		'
		'optErgoA
		'
		Me.optErgoA.BackColor = System.Drawing.SystemColors.Control
		Me.optErgoA.Checked = True
		Me.optErgoA.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErgoA.ForeColor = System.Drawing.Color.Black
		Me.optErgoA.Location = New System.Drawing.Point(152, 1)
		Me.optErgoA.Name = "optErgoA"
		Me.optErgoA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErgoA.Size = New System.Drawing.Size(77, 17)
		Me.optErgoA.TabIndex = 60
		Me.optErgoA.TabStop = True
		Me.optErgoA.Text = "A (easy)"
		Me.optErgoA.UseVisualStyleBackColor = False
		'
		'lblErgonomie
		'
		Me.lblErgonomie.AutoSize = True
		Me.lblErgonomie.BackColor = System.Drawing.Color.Transparent
		Me.lblErgonomie.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblErgonomie.ForeColor = System.Drawing.Color.Black
		Me.lblErgonomie.Location = New System.Drawing.Point(4, 2)
		Me.lblErgonomie.Name = "lblErgonomie"
		Me.lblErgonomie.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblErgonomie.Size = New System.Drawing.Size(128, 14)
		Me.lblErgonomie.TabIndex = 63
		Me.lblErgonomie.Text = "Evaluation of ergonomics"
		Me.lblErgonomie.Visible = False
		'
		'TabControlMain
		'
		Me.TabControlMain.Controls.Add(Me.TabPageGeneral)
		Me.TabControlMain.Controls.Add(Me.TabPageUsrAttr1)
		Me.TabControlMain.Controls.Add(Me.TabPageUsrAttr2)
		Me.TabControlMain.Location = New System.Drawing.Point(8, 87)
		Me.TabControlMain.Name = "TabControlMain"
		Me.TabControlMain.SelectedIndex = 0
		Me.TabControlMain.Size = New System.Drawing.Size(480, 337)
		Me.TabControlMain.TabIndex = 58
		'
		'TabPageGeneral
		'
		Me.TabPageGeneral.Controls.Add(Me.fraZeit)
		Me.TabPageGeneral.Controls.Add(Me.fraRest)
		Me.TabPageGeneral.Location = New System.Drawing.Point(4, 23)
		Me.TabPageGeneral.Name = "TabPageGeneral"
		Me.TabPageGeneral.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageGeneral.Size = New System.Drawing.Size(472, 310)
		Me.TabPageGeneral.TabIndex = 0
		Me.TabPageGeneral.Text = "General"
		Me.TabPageGeneral.UseVisualStyleBackColor = True
		'
		'TabPageUsrAttr1
		'
		Me.TabPageUsrAttr1.Controls.Add(Me.gvAttrUserDefined)
		Me.TabPageUsrAttr1.Controls.Add(Me.lblStatus)
		Me.TabPageUsrAttr1.Location = New System.Drawing.Point(4, 23)
		Me.TabPageUsrAttr1.Name = "TabPageUsrAttr1"
		Me.TabPageUsrAttr1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageUsrAttr1.Size = New System.Drawing.Size(472, 310)
		Me.TabPageUsrAttr1.TabIndex = 1
		Me.TabPageUsrAttr1.Text = "User defined"
		Me.TabPageUsrAttr1.UseVisualStyleBackColor = True
		'
		'gvAttrUserDefined
		'
		Me.gvAttrUserDefined.AllowUserToAddRows = False
		Me.gvAttrUserDefined.AllowUserToDeleteRows = False
		Me.gvAttrUserDefined.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.gvAttrUserDefined.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.gvAttrUserDefined.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gvAttrUserDefined.Location = New System.Drawing.Point(3, 3)
		Me.gvAttrUserDefined.Name = "gvAttrUserDefined"
		Me.gvAttrUserDefined.ReadOnly = True
		Me.gvAttrUserDefined.RowTemplate.Height = 16
		Me.gvAttrUserDefined.Size = New System.Drawing.Size(466, 304)
		Me.gvAttrUserDefined.TabIndex = 56
		'
		'lblStatus
		'
		Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus.Location = New System.Drawing.Point(3, 3)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.Size = New System.Drawing.Size(466, 304)
		Me.lblStatus.TabIndex = 55
		Me.lblStatus.Text = "No attributes defined"
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblStatus.Visible = False
		'
		'TabPageUsrAttr2
		'
		Me.TabPageUsrAttr2.Controls.Add(Me.longText)
		Me.TabPageUsrAttr2.Location = New System.Drawing.Point(4, 23)
		Me.TabPageUsrAttr2.Name = "TabPageUsrAttr2"
		Me.TabPageUsrAttr2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPageUsrAttr2.Size = New System.Drawing.Size(472, 310)
		Me.TabPageUsrAttr2.TabIndex = 2
		Me.TabPageUsrAttr2.UseVisualStyleBackColor = True
		'
		'longText
		'
		Me.longText.Location = New System.Drawing.Point(6, 6)
		Me.longText.Name = "longText"
		Me.longText.Size = New System.Drawing.Size(459, 298)
		Me.longText.TabIndex = 0
		Me.longText.Text = ""
		'
		'chkUseMasterForMatPlanning
		'
		Me.chkUseMasterForMatPlanning.AutoSize = True
		Me.chkUseMasterForMatPlanning.Location = New System.Drawing.Point(16, 452)
		Me.chkUseMasterForMatPlanning.Name = "chkUseMasterForMatPlanning"
		Me.chkUseMasterForMatPlanning.Size = New System.Drawing.Size(221, 18)
		Me.chkUseMasterForMatPlanning.TabIndex = 59
		Me.chkUseMasterForMatPlanning.Text = "Use material planning from main process"
		Me.chkUseMasterForMatPlanning.UseVisualStyleBackColor = True
		'
		'dlgProcess
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdAbbruch
		Me.ClientSize = New System.Drawing.Size(493, 647)
		Me.Controls.Add(Me.chkUseMasterForMatPlanning)
		Me.Controls.Add(Me.TabControlMain)
		Me.Controls.Add(Me.TabControlLV)
		Me.Controls.Add(Me.chkMasterForMaterialPlanning)
		Me.Controls.Add(Me.cmdAbbruch)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.grpName)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.Black
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(321, 298)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgProcess"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Process"
		Me.fraZeit.ResumeLayout(False)
		Me.fraZeit.PerformLayout()
		Me.grpName.ResumeLayout(False)
		Me.grpName.PerformLayout()
		CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblWS, System.ComponentModel.ISupportInitialize).EndInit()
		Me.contextMenu1.ResumeLayout(False)
		Me.TabControlLV.ResumeLayout(False)
		Me.TabPageMaterial.ResumeLayout(False)
		Me.TabPageBemi.ResumeLayout(False)
		Me.fraRest.ResumeLayout(False)
		Me.fraRest.PerformLayout()
		CType(Me.gvAttrGeneral, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabControlMain.ResumeLayout(False)
		Me.TabPageGeneral.ResumeLayout(False)
		Me.TabPageUsrAttr1.ResumeLayout(False)
		CType(Me.gvAttrUserDefined, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabPageUsrAttr2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents lvListMat As System.Windows.Forms.ListView
    Friend WithEvents lvListBemi As System.Windows.Forms.ListView
    Friend WithEvents contextMenu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MaterialPlanningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowGraphicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControlLV As System.Windows.Forms.TabControl
    Friend WithEvents TabPageMaterial As System.Windows.Forms.TabPage
    Friend WithEvents TabPageBemi As System.Windows.Forms.TabPage
    Public WithEvents lblMaxZeit As System.Windows.Forms.Label
    Public WithEvents lblVariante As System.Windows.Forms.Label
    Public WithEvents lblZeit As System.Windows.Forms.Label
    Public WithEvents _Label5_4 As System.Windows.Forms.Label
    Public WithEvents _Label5_5 As System.Windows.Forms.Label
    Public WithEvents txtZeit As System.Windows.Forms.TextBox
    Public WithEvents txtVariante As System.Windows.Forms.TextBox
    Public WithEvents chkMaxCar As System.Windows.Forms.CheckBox
    Public WithEvents txtCoderegel As System.Windows.Forms.TextBox
    Public WithEvents fraZeit As System.Windows.Forms.GroupBox
    Public WithEvents _Label5_0 As System.Windows.Forms.Label
    Public WithEvents lblStatBis As System.Windows.Forms.Label
    Public WithEvents _Label5_3 As System.Windows.Forms.Label
    Public WithEvents _lblWS_0 As System.Windows.Forms.Label
    Public WithEvents _lblWS_1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents sAddInfo As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtStatVon As System.Windows.Forms.TextBox
    Public WithEvents txtStatBis As System.Windows.Forms.TextBox
    Public WithEvents txtWS As System.Windows.Forms.TextBox
    Public WithEvents txtNWS As System.Windows.Forms.TextBox
    Public WithEvents txtBodyPoints As System.Windows.Forms.TextBox
    Public WithEvents txtProcessHeight As System.Windows.Forms.TextBox
    Public WithEvents fraRest As System.Windows.Forms.Panel
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabPageUsrAttr1 As System.Windows.Forms.TabPage
    Friend WithEvents gvAttrGeneral As System.Windows.Forms.DataGridView
    Friend WithEvents chkUseMasterForMatPlanning As System.Windows.Forms.CheckBox
	Friend WithEvents TabPageUsrAttr2 As System.Windows.Forms.TabPage
	Friend WithEvents longText As System.Windows.Forms.RichTextBox
    Public WithEvents lblStatus As System.Windows.Forms.Label
	Public WithEvents optErgoB As System.Windows.Forms.RadioButton
	Public WithEvents optErgoC As System.Windows.Forms.RadioButton
    Public WithEvents optErgoA As System.Windows.Forms.RadioButton
    Public WithEvents lblErgonomie As System.Windows.Forms.Label
    Friend WithEvents gvAttrUserDefined As System.Windows.Forms.DataGridView
    Friend WithEvents txtMaxZeit As System.Windows.Forms.TextBox
#End Region
End Class
