<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgNewChangeActivePV
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlMainPV = New System.Windows.Forms.Panel
        Me._opMainPV_0 = New System.Windows.Forms.RadioButton
        Me.lblSumValue = New System.Windows.Forms.Label
        Me.lblSum = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtPG = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me._txtPG_0 = New System.Windows.Forms.TextBox
        Me.txtWeight = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me._txtWeight_0 = New System.Windows.Forms.TextBox
        Me.txtTaktTime = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me._texttaktTime = New System.Windows.Forms.TextBox
        Me.opMainPV = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.opActive = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me._opActive_0 = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cbVisible_0 = New System.Windows.Forms.CheckBox
        Me.lVisible = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._Vtaktbtn = New System.Windows.Forms.Button
        Me.pnlActive = New System.Windows.Forms.Panel
        Me.grpProductVariants = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.pnlCycleTimeUnitContainer = New System.Windows.Forms.Panel
        Me.pnlCycleTimeContainer = New System.Windows.Forms.Panel
        Me.pnlSumContainer = New System.Windows.Forms.Panel
        Me.pnlScroll = New System.Windows.Forms.Panel
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.VtaktTime = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cbVisible = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.pnlMainPV.SuspendLayout()
        CType(Me.txtPG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTaktTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.opMainPV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.opActive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlActive.SuspendLayout()
        Me.grpProductVariants.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlCycleTimeUnitContainer.SuspendLayout()
        Me.pnlCycleTimeContainer.SuspendLayout()
        Me.pnlSumContainer.SuspendLayout()
        Me.pnlScroll.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        CType(Me.VtaktTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbVisible, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMainPV
        '
        Me.pnlMainPV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlMainPV.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainPV.Controls.Add(Me._opMainPV_0)
        Me.pnlMainPV.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlMainPV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlMainPV.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainPV.Name = "pnlMainPV"
        Me.pnlMainPV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlMainPV.Size = New System.Drawing.Size(57, 31)
        Me.pnlMainPV.TabIndex = 0
        Me.pnlMainPV.Text = "Frame1"
        '
        '_opMainPV_0
        '
        Me._opMainPV_0.BackColor = System.Drawing.SystemColors.Control
        Me._opMainPV_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opMainPV_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMainPV.SetIndex(Me._opMainPV_0, CType(0, Short))
        Me._opMainPV_0.Location = New System.Drawing.Point(11, 3)
        Me._opMainPV_0.Name = "_opMainPV_0"
        Me._opMainPV_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opMainPV_0.Size = New System.Drawing.Size(24, 24)
        Me._opMainPV_0.TabIndex = 0
        Me._opMainPV_0.TabStop = True
        Me._opMainPV_0.UseVisualStyleBackColor = False
        '
        'lblSumValue
        '
        Me.lblSumValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSumValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblSumValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSumValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSumValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSumValue.Location = New System.Drawing.Point(385, 0)
        Me.lblSumValue.Name = "lblSumValue"
        Me.lblSumValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSumValue.Size = New System.Drawing.Size(65, 21)
        Me.lblSumValue.TabIndex = 1
        Me.lblSumValue.Text = "100,00"
        Me.lblSumValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSum
        '
        Me.lblSum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSum.BackColor = System.Drawing.SystemColors.Control
        Me.lblSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSum.Location = New System.Drawing.Point(3, 4)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSum.Size = New System.Drawing.Size(376, 13)
        Me.lblSum.TabIndex = 0
        Me.lblSum.Text = "Sum:"
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(558, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(65, 20)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Weight"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(176, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Process graph"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(558, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(65, 20)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "[%]"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_txtPG_0
        '
        Me._txtPG_0.AcceptsReturn = True
        Me._txtPG_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._txtPG_0.BackColor = System.Drawing.SystemColors.Control
        Me._txtPG_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtPG_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPG.SetIndex(Me._txtPG_0, CType(0, Short))
        Me._txtPG_0.Location = New System.Drawing.Point(176, 6)
        Me._txtPG_0.MaxLength = 0
        Me._txtPG_0.Name = "_txtPG_0"
        Me._txtPG_0.ReadOnly = True
        Me._txtPG_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtPG_0.Size = New System.Drawing.Size(376, 20)
        Me._txtPG_0.TabIndex = 3
        Me._txtPG_0.Text = "not available"
        Me.ToolTip1.SetToolTip(Me._txtPG_0, "Process graph")
        '
        '_txtWeight_0
        '
        Me._txtWeight_0.AcceptsReturn = True
        Me._txtWeight_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._txtWeight_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtWeight_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtWeight_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWeight.SetIndex(Me._txtWeight_0, CType(0, Short))
        Me._txtWeight_0.Location = New System.Drawing.Point(558, 6)
        Me._txtWeight_0.MaxLength = 0
        Me._txtWeight_0.Name = "_txtWeight_0"
        Me._txtWeight_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtWeight_0.Size = New System.Drawing.Size(65, 20)
        Me._txtWeight_0.TabIndex = 4
        Me._txtWeight_0.Text = "0,00"
        Me._txtWeight_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._txtWeight_0, "Weight")
        '
        '_texttaktTime
        '
        Me._texttaktTime.AcceptsReturn = True
        Me._texttaktTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._texttaktTime.BackColor = System.Drawing.SystemColors.Window
        Me._texttaktTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._texttaktTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTaktTime.SetIndex(Me._texttaktTime, CType(0, Short))
        Me._texttaktTime.Location = New System.Drawing.Point(629, 6)
        Me._texttaktTime.MaxLength = 0
        Me._texttaktTime.Name = "_texttaktTime"
        Me._texttaktTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._texttaktTime.Size = New System.Drawing.Size(65, 20)
        Me._texttaktTime.TabIndex = 5
        Me._texttaktTime.Text = "0,00"
        Me._texttaktTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._texttaktTime, "Takt time")
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(62, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.SetRowSpan(Me.Label7, 2)
        Me.Label7.Size = New System.Drawing.Size(50, 40)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Active variant"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.SetRowSpan(Me.Label6, 2)
        Me.Label6.Size = New System.Drawing.Size(53, 40)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Main variant"
        '
        '_opActive_0
        '
        Me._opActive_0.BackColor = System.Drawing.SystemColors.Control
        Me._opActive_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opActive_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opActive.SetIndex(Me._opActive_0, CType(0, Short))
        Me._opActive_0.Location = New System.Drawing.Point(11, 3)
        Me._opActive_0.Name = "_opActive_0"
        Me._opActive_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opActive_0.Size = New System.Drawing.Size(25, 25)
        Me._opActive_0.TabIndex = 0
        Me._opActive_0.TabStop = True
        Me._opActive_0.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(760, 147)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(81, 25)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(672, 147)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(81, 25)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        '_cbVisible_0
        '
        Me.cbVisible.SetIndex(Me._cbVisible_0, CType(0, Short))
        Me._cbVisible_0.Location = New System.Drawing.Point(134, 9)
        Me._cbVisible_0.Name = "_cbVisible_0"
        Me._cbVisible_0.Size = New System.Drawing.Size(15, 14)
        Me._cbVisible_0.TabIndex = 2
        Me._cbVisible_0.UseVisualStyleBackColor = True
        '
        'lVisible
        '
        Me.lVisible.BackColor = System.Drawing.SystemColors.Control
        Me.lVisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.lVisible.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lVisible.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lVisible.Location = New System.Drawing.Point(118, 0)
        Me.lVisible.Name = "lVisible"
        Me.lVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.SetRowSpan(Me.lVisible, 2)
        Me.lVisible.Size = New System.Drawing.Size(52, 40)
        Me.lVisible.TabIndex = 2
        Me.lVisible.Text = "Visible"
        Me.lVisible.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Takt time"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(3, -3)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "[min]"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Vtaktbtn
        '
        Me._Vtaktbtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Vtaktbtn.BackColor = System.Drawing.SystemColors.Control
        Me._Vtaktbtn.Cursor = System.Windows.Forms.Cursors.Default
        Me._Vtaktbtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VtaktTime.SetIndex(Me._Vtaktbtn, CType(0, Short))
        Me._Vtaktbtn.Location = New System.Drawing.Point(700, 3)
        Me._Vtaktbtn.Name = "_Vtaktbtn"
        Me._Vtaktbtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Vtaktbtn.Size = New System.Drawing.Size(94, 25)
        Me._Vtaktbtn.TabIndex = 6
        Me._Vtaktbtn.Text = "Vary Takt time"
        Me.ToolTip1.SetToolTip(Me._Vtaktbtn, "Create a copy of this variant")
        Me._Vtaktbtn.UseVisualStyleBackColor = False
        '
        'pnlActive
        '
        Me.pnlActive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlActive.BackColor = System.Drawing.SystemColors.Control
        Me.pnlActive.Controls.Add(Me._opActive_0)
        Me.pnlActive.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlActive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlActive.Location = New System.Drawing.Point(56, 0)
        Me.pnlActive.Name = "pnlActive"
        Me.pnlActive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlActive.Size = New System.Drawing.Size(57, 31)
        Me.pnlActive.TabIndex = 1
        Me.pnlActive.Text = "Frame1"
        '
        'grpProductVariants
        '
        Me.grpProductVariants.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProductVariants.BackColor = System.Drawing.SystemColors.Control
        Me.grpProductVariants.Controls.Add(Me.TableLayoutPanel1)
        Me.grpProductVariants.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpProductVariants.Location = New System.Drawing.Point(12, 12)
        Me.grpProductVariants.Name = "grpProductVariants"
        Me.grpProductVariants.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpProductVariants.Size = New System.Drawing.Size(829, 129)
        Me.grpProductVariants.TabIndex = 1
        Me.grpProductVariants.TabStop = False
        Me.grpProductVariants.Text = "Product variants"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 56.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 58.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 191.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlCycleTimeUnitContainer, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlCycleTimeContainer, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lVisible, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlSumContainer, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlScroll, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(817, 104)
        Me.TableLayoutPanel1.TabIndex = 27
        '
        'pnlCycleTimeUnitContainer
        '
        Me.pnlCycleTimeUnitContainer.Controls.Add(Me.Label1)
        Me.pnlCycleTimeUnitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCycleTimeUnitContainer.Location = New System.Drawing.Point(629, 23)
        Me.pnlCycleTimeUnitContainer.Name = "pnlCycleTimeUnitContainer"
        Me.pnlCycleTimeUnitContainer.Size = New System.Drawing.Size(185, 14)
        Me.pnlCycleTimeUnitContainer.TabIndex = 6
        '
        'pnlCycleTimeContainer
        '
        Me.pnlCycleTimeContainer.Controls.Add(Me.Label2)
        Me.pnlCycleTimeContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCycleTimeContainer.Location = New System.Drawing.Point(629, 3)
        Me.pnlCycleTimeContainer.Name = "pnlCycleTimeContainer"
        Me.pnlCycleTimeContainer.Size = New System.Drawing.Size(185, 14)
        Me.pnlCycleTimeContainer.TabIndex = 22
        '
        'pnlSumContainer
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlSumContainer, 3)
        Me.pnlSumContainer.Controls.Add(Me.lblSumValue)
        Me.pnlSumContainer.Controls.Add(Me.lblSum)
        Me.pnlSumContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSumContainer.Location = New System.Drawing.Point(176, 80)
        Me.pnlSumContainer.Name = "pnlSumContainer"
        Me.pnlSumContainer.Size = New System.Drawing.Size(638, 21)
        Me.pnlSumContainer.TabIndex = 7
        '
        'pnlScroll
        '
        Me.pnlScroll.AutoScroll = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlScroll, 6)
        Me.pnlScroll.Controls.Add(Me.pnlContent)
        Me.pnlScroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlScroll.Location = New System.Drawing.Point(3, 43)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(811, 31)
        Me.pnlScroll.TabIndex = 28
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.SystemColors.Control
        Me.pnlContent.Controls.Add(Me._cbVisible_0)
        Me.pnlContent.Controls.Add(Me.pnlMainPV)
        Me.pnlContent.Controls.Add(Me.pnlActive)
        Me.pnlContent.Controls.Add(Me._txtPG_0)
        Me.pnlContent.Controls.Add(Me._txtWeight_0)
        Me.pnlContent.Controls.Add(Me._Vtaktbtn)
        Me.pnlContent.Controls.Add(Me._texttaktTime)
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(794, 31)
        Me.pnlContent.TabIndex = 26
        '
        'dlgNewChangeActivePV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(853, 184)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpProductVariants)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgNewChangeActivePV"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product Variants Properties"
        Me.pnlMainPV.ResumeLayout(False)
        CType(Me.txtPG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTaktTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.opMainPV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.opActive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlActive.ResumeLayout(False)
        Me.grpProductVariants.ResumeLayout(False)
        Me.grpProductVariants.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.pnlCycleTimeUnitContainer.ResumeLayout(False)
        Me.pnlCycleTimeContainer.ResumeLayout(False)
        Me.pnlSumContainer.ResumeLayout(False)
        Me.pnlScroll.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.pnlContent.PerformLayout()
        CType(Me.VtaktTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbVisible, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents pnlMainPV As System.Windows.Forms.Panel
    Public WithEvents _opMainPV_0 As System.Windows.Forms.RadioButton
    Public WithEvents opMainPV As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents lblSumValue As System.Windows.Forms.Label
    Public WithEvents lblSum As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents txtPG As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents _txtPG_0 As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtWeight As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents _txtWeight_0 As System.Windows.Forms.TextBox
    Public WithEvents txtTaktTime As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents _texttaktTime As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents opActive As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents _opActive_0 As System.Windows.Forms.RadioButton
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents pnlActive As System.Windows.Forms.Panel
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents grpProductVariants As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents VtaktTime As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents _Vtaktbtn As System.Windows.Forms.Button
    Public WithEvents lVisible As System.Windows.Forms.Label
    Friend WithEvents _cbVisible_0 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVisible As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlSumContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents pnlCycleTimeContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlCycleTimeUnitContainer As System.Windows.Forms.Panel
End Class
