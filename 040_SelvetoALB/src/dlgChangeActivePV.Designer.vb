<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgChangeActivePV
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
	Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents _txtWeight_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtPG_0 As System.Windows.Forms.TextBox
	Public WithEvents _opActive_0 As System.Windows.Forms.RadioButton
	Public WithEvents frameActive As System.Windows.Forms.Panel
	Public WithEvents _opMainPV_0 As System.Windows.Forms.RadioButton
	Public WithEvents frameMainPV As System.Windows.Forms.Panel
	Public WithEvents txtSum As System.Windows.Forms.Label
	Public WithEvents lblSum As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Picture2 As System.Windows.Forms.Panel
	Public WithEvents Picture1 As System.Windows.Forms.Panel
	Public WithEvents frFrame As System.Windows.Forms.GroupBox
	Public WithEvents opActive As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents opMainPV As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents txtPG As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtWeight As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._txtWeight_0 = New System.Windows.Forms.TextBox
        Me._txtPG_0 = New System.Windows.Forms.TextBox
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.frFrame = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.Panel
        Me.Picture2 = New System.Windows.Forms.Panel
        Me.frameActive = New System.Windows.Forms.Panel
        Me._opActive_0 = New System.Windows.Forms.RadioButton
        Me.frameMainPV = New System.Windows.Forms.Panel
        Me._opMainPV_0 = New System.Windows.Forms.RadioButton
        Me.txtSum = New System.Windows.Forms.Label
        Me.lblSum = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.opActive = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.opMainPV = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.txtPG = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.txtWeight = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.frFrame.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.Picture2.SuspendLayout()
        Me.frameActive.SuspendLayout()
        Me.frameMainPV.SuspendLayout()
        CType(Me.opActive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.opMainPV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_txtWeight_0
        '
        Me._txtWeight_0.AcceptsReturn = True
        Me._txtWeight_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtWeight_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtWeight_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWeight.SetIndex(Me._txtWeight_0, CType(0, Short))
        Me._txtWeight_0.Location = New System.Drawing.Point(448, 48)
        Me._txtWeight_0.MaxLength = 0
        Me._txtWeight_0.Name = "_txtWeight_0"
        Me._txtWeight_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtWeight_0.Size = New System.Drawing.Size(55, 20)
        Me._txtWeight_0.TabIndex = 16
        Me._txtWeight_0.Text = "0,00"
        Me._txtWeight_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me._txtWeight_0, "Weight")
        '
        '_txtPG_0
        '
        Me._txtPG_0.AcceptsReturn = True
        Me._txtPG_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtPG_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtPG_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPG.SetIndex(Me._txtPG_0, CType(0, Short))
        Me._txtPG_0.Location = New System.Drawing.Point(129, 48)
        Me._txtPG_0.MaxLength = 0
        Me._txtPG_0.Name = "_txtPG_0"
        Me._txtPG_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtPG_0.Size = New System.Drawing.Size(312, 20)
        Me._txtPG_0.TabIndex = 14
        Me._txtPG_0.Text = "not available"
        Me.ToolTip1.SetToolTip(Me._txtPG_0, "Process graph")
        '
        'VScroll1
        '
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.LargeChange = 1
        Me.VScroll1.Location = New System.Drawing.Point(537, 15)
        Me.VScroll1.Maximum = 32767
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(17, 125)
        Me.VScroll1.TabIndex = 18
        Me.VScroll1.TabStop = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(464, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(81, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(376, 160)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(81, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'frFrame
        '
        Me.frFrame.BackColor = System.Drawing.SystemColors.Control
        Me.frFrame.Controls.Add(Me.Picture1)
        Me.frFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frFrame.Location = New System.Drawing.Point(8, 8)
        Me.frFrame.Name = "frFrame"
        Me.frFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frFrame.Size = New System.Drawing.Size(547, 134)
        Me.frFrame.TabIndex = 2
        Me.frFrame.TabStop = False
        Me.frFrame.Text = "Product variants"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Controls.Add(Me.Picture2)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(8, 16)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(521, 113)
        Me.Picture1.TabIndex = 3
        Me.Picture1.TabStop = True
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Controls.Add(Me._txtWeight_0)
        Me.Picture2.Controls.Add(Me._txtPG_0)
        Me.Picture2.Controls.Add(Me.frameActive)
        Me.Picture2.Controls.Add(Me.frameMainPV)
        Me.Picture2.Controls.Add(Me.txtSum)
        Me.Picture2.Controls.Add(Me.lblSum)
        Me.Picture2.Controls.Add(Me.Label10)
        Me.Picture2.Controls.Add(Me.Label9)
        Me.Picture2.Controls.Add(Me.Label8)
        Me.Picture2.Controls.Add(Me.Label7)
        Me.Picture2.Controls.Add(Me.Label6)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Location = New System.Drawing.Point(0, 0)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(521, 113)
        Me.Picture2.TabIndex = 4
        Me.Picture2.TabStop = True
        '
        'frameActive
        '
        Me.frameActive.BackColor = System.Drawing.SystemColors.Control
        Me.frameActive.Controls.Add(Me._opActive_0)
        Me.frameActive.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameActive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameActive.Location = New System.Drawing.Point(74, 48)
        Me.frameActive.Name = "frameActive"
        Me.frameActive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameActive.Size = New System.Drawing.Size(49, 25)
        Me.frameActive.TabIndex = 12
        Me.frameActive.Text = "Frame1"
        '
        '_opActive_0
        '
        Me._opActive_0.BackColor = System.Drawing.SystemColors.Control
        Me._opActive_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opActive_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opActive.SetIndex(Me._opActive_0, CType(0, Short))
        Me._opActive_0.Location = New System.Drawing.Point(16, 1)
        Me._opActive_0.Name = "_opActive_0"
        Me._opActive_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opActive_0.Size = New System.Drawing.Size(25, 23)
        Me._opActive_0.TabIndex = 13
        Me._opActive_0.TabStop = True
        Me._opActive_0.UseVisualStyleBackColor = False
        '
        'frameMainPV
        '
        Me.frameMainPV.BackColor = System.Drawing.SystemColors.Control
        Me.frameMainPV.Controls.Add(Me._opMainPV_0)
        Me.frameMainPV.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameMainPV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameMainPV.Location = New System.Drawing.Point(8, 48)
        Me.frameMainPV.Name = "frameMainPV"
        Me.frameMainPV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameMainPV.Size = New System.Drawing.Size(49, 25)
        Me.frameMainPV.TabIndex = 10
        Me.frameMainPV.Text = "Frame1"
        '
        '_opMainPV_0
        '
        Me._opMainPV_0.BackColor = System.Drawing.SystemColors.Control
        Me._opMainPV_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opMainPV_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opMainPV.SetIndex(Me._opMainPV_0, CType(0, Short))
        Me._opMainPV_0.Location = New System.Drawing.Point(16, 1)
        Me._opMainPV_0.Name = "_opMainPV_0"
        Me._opMainPV_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opMainPV_0.Size = New System.Drawing.Size(25, 23)
        Me._opMainPV_0.TabIndex = 11
        Me._opMainPV_0.TabStop = True
        Me._opMainPV_0.UseVisualStyleBackColor = False
        '
        'txtSum
        '
        Me.txtSum.BackColor = System.Drawing.SystemColors.Window
        Me.txtSum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSum.Location = New System.Drawing.Point(448, 80)
        Me.txtSum.Name = "txtSum"
        Me.txtSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSum.Size = New System.Drawing.Size(55, 21)
        Me.txtSum.TabIndex = 17
        Me.txtSum.Text = "100,00"
        Me.txtSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSum
        '
        Me.lblSum.BackColor = System.Drawing.SystemColors.Control
        Me.lblSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSum.Location = New System.Drawing.Point(308, 82)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSum.Size = New System.Drawing.Size(133, 17)
        Me.lblSum.TabIndex = 15
        Me.lblSum.Text = "Sum:"
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(435, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(70, 17)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "[%]"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(448, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(55, 15)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Weight"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(129, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Process graph"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(74, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(49, 32)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Active variant"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(49, 33)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Main variant"
        '
        'txtPG
        '
        '
        'txtWeight
        '
        '
        'dlgChangeActivePV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(562, 191)
        Me.ControlBox = False
        Me.Controls.Add(Me.VScroll1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.frFrame)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgChangeActivePV"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product variants properties"
        Me.frFrame.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Picture2.ResumeLayout(False)
        Me.Picture2.PerformLayout()
        Me.frameActive.ResumeLayout(False)
        Me.frameMainPV.ResumeLayout(False)
        CType(Me.opActive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.opMainPV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
