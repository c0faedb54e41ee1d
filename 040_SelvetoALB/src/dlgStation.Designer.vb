Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgStation
	Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

   Private components As System.ComponentModel.IContainer
   Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtStationWidth As System.Windows.Forms.TextBox
	Public WithEvents txtStationLenght As System.Windows.Forms.TextBox
	Public WithEvents _lblDlgStation_1 As System.Windows.Forms.Label
	Public WithEvents _lblDlgStation_2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents ChkHeiUndef As System.Windows.Forms.CheckBox
	Public WithEvents chkHeiVLow As System.Windows.Forms.CheckBox
	Public WithEvents ChkheiLow As System.Windows.Forms.CheckBox
	Public WithEvents chkHeMedi As System.Windows.Forms.CheckBox
	Public WithEvents chkHeiHigh As System.Windows.Forms.CheckBox
	Public WithEvents ChkHeiVHigh As System.Windows.Forms.CheckBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents optAuto As System.Windows.Forms.RadioButton
	Public WithEvents optMan As System.Windows.Forms.RadioButton
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents fraName As System.Windows.Forms.GroupBox
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents lblDlgStation As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.optAuto = New System.Windows.Forms.RadioButton
      Me.optMan = New System.Windows.Forms.RadioButton
      Me.Frame1 = New System.Windows.Forms.GroupBox
      Me.txtStationWidth = New System.Windows.Forms.TextBox
      Me.txtStationLenght = New System.Windows.Forms.TextBox
      Me._lblDlgStation_1 = New System.Windows.Forms.Label
      Me._lblDlgStation_2 = New System.Windows.Forms.Label
      Me.Frame3 = New System.Windows.Forms.GroupBox
      Me.ChkHeiUndef = New System.Windows.Forms.CheckBox
      Me.chkHeiVLow = New System.Windows.Forms.CheckBox
      Me.ChkheiLow = New System.Windows.Forms.CheckBox
      Me.chkHeMedi = New System.Windows.Forms.CheckBox
      Me.chkHeiHigh = New System.Windows.Forms.CheckBox
      Me.ChkHeiVHigh = New System.Windows.Forms.CheckBox
      Me.Frame2 = New System.Windows.Forms.GroupBox
      Me.fraName = New System.Windows.Forms.GroupBox
      Me.txtName = New System.Windows.Forms.TextBox
      Me.cmdOk = New System.Windows.Forms.Button
      Me.cmdAbbruch = New System.Windows.Forms.Button
      Me.lblDlgStation = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
      Me.ChkRotateContainersInStn = New System.Windows.Forms.CheckBox
      Me.Frame1.SuspendLayout()
      Me.Frame3.SuspendLayout()
      Me.Frame2.SuspendLayout()
      Me.fraName.SuspendLayout()
      CType(Me.lblDlgStation, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'optAuto
      '
      Me.optAuto.BackColor = System.Drawing.SystemColors.Control
      Me.optAuto.Cursor = System.Windows.Forms.Cursors.Default
      Me.optAuto.ForeColor = System.Drawing.Color.Black
      Me.optAuto.Location = New System.Drawing.Point(16, 24)
      Me.optAuto.Name = "optAuto"
      Me.optAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.optAuto.Size = New System.Drawing.Size(89, 17)
      Me.optAuto.TabIndex = 1
      Me.optAuto.TabStop = True
      Me.optAuto.Text = "automated"
      Me.ToolTip1.SetToolTip(Me.optAuto, "Automated Process")
      Me.optAuto.UseVisualStyleBackColor = False
      '
      'optMan
      '
      Me.optMan.BackColor = System.Drawing.SystemColors.Control
      Me.optMan.Checked = True
      Me.optMan.Cursor = System.Windows.Forms.Cursors.Default
      Me.optMan.ForeColor = System.Drawing.SystemColors.ControlText
      Me.optMan.Location = New System.Drawing.Point(16, 56)
      Me.optMan.Name = "optMan"
      Me.optMan.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.optMan.Size = New System.Drawing.Size(97, 25)
      Me.optMan.TabIndex = 2
      Me.optMan.TabStop = True
      Me.optMan.Text = "manual"
      Me.ToolTip1.SetToolTip(Me.optMan, "Manually executed process")
      Me.optMan.UseVisualStyleBackColor = False
      '
      'Frame1
      '
      Me.Frame1.BackColor = System.Drawing.SystemColors.Control
      Me.Frame1.Controls.Add(Me.txtStationWidth)
      Me.Frame1.Controls.Add(Me.txtStationLenght)
      Me.Frame1.Controls.Add(Me._lblDlgStation_1)
      Me.Frame1.Controls.Add(Me._lblDlgStation_2)
      Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame1.Location = New System.Drawing.Point(128, 56)
      Me.Frame1.Name = "Frame1"
      Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame1.Size = New System.Drawing.Size(149, 105)
      Me.Frame1.TabIndex = 14
      Me.Frame1.TabStop = False
      Me.Frame1.Text = "Measurements (mm)"
      '
      'txtStationWidth
      '
      Me.txtStationWidth.AcceptsReturn = True
      Me.txtStationWidth.BackColor = System.Drawing.SystemColors.Control
      Me.txtStationWidth.Cursor = System.Windows.Forms.Cursors.IBeam
      Me.txtStationWidth.ForeColor = System.Drawing.Color.Black
      Me.txtStationWidth.Location = New System.Drawing.Point(56, 24)
      Me.txtStationWidth.MaxLength = 0
      Me.txtStationWidth.Name = "txtStationWidth"
      Me.txtStationWidth.ReadOnly = True
      Me.txtStationWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.txtStationWidth.Size = New System.Drawing.Size(73, 20)
      Me.txtStationWidth.TabIndex = 16
      '
      'txtStationLenght
      '
      Me.txtStationLenght.AcceptsReturn = True
      Me.txtStationLenght.BackColor = System.Drawing.SystemColors.Control
      Me.txtStationLenght.Cursor = System.Windows.Forms.Cursors.IBeam
      Me.txtStationLenght.ForeColor = System.Drawing.Color.Black
      Me.txtStationLenght.Location = New System.Drawing.Point(56, 64)
      Me.txtStationLenght.MaxLength = 0
      Me.txtStationLenght.Name = "txtStationLenght"
      Me.txtStationLenght.ReadOnly = True
      Me.txtStationLenght.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.txtStationLenght.Size = New System.Drawing.Size(73, 20)
      Me.txtStationLenght.TabIndex = 15
      '
      '_lblDlgStation_1
      '
      Me._lblDlgStation_1.AutoSize = True
      Me._lblDlgStation_1.BackColor = System.Drawing.Color.Transparent
      Me._lblDlgStation_1.Cursor = System.Windows.Forms.Cursors.Default
      Me._lblDlgStation_1.ForeColor = System.Drawing.Color.Black
      Me.lblDlgStation.SetIndex(Me._lblDlgStation_1, CType(1, Short))
      Me._lblDlgStation_1.Location = New System.Drawing.Point(16, 24)
      Me._lblDlgStation_1.Name = "_lblDlgStation_1"
      Me._lblDlgStation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me._lblDlgStation_1.Size = New System.Drawing.Size(35, 13)
      Me._lblDlgStation_1.TabIndex = 18
      Me._lblDlgStation_1.Text = "Width"
      '
      '_lblDlgStation_2
      '
      Me._lblDlgStation_2.AutoSize = True
      Me._lblDlgStation_2.BackColor = System.Drawing.Color.Transparent
      Me._lblDlgStation_2.Cursor = System.Windows.Forms.Cursors.Default
      Me._lblDlgStation_2.ForeColor = System.Drawing.Color.Black
      Me.lblDlgStation.SetIndex(Me._lblDlgStation_2, CType(2, Short))
      Me._lblDlgStation_2.Location = New System.Drawing.Point(16, 64)
      Me._lblDlgStation_2.Name = "_lblDlgStation_2"
      Me._lblDlgStation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me._lblDlgStation_2.Size = New System.Drawing.Size(40, 13)
      Me._lblDlgStation_2.TabIndex = 17
      Me._lblDlgStation_2.Text = "Length"
      '
      'Frame3
      '
      Me.Frame3.BackColor = System.Drawing.SystemColors.Control
      Me.Frame3.Controls.Add(Me.ChkHeiUndef)
      Me.Frame3.Controls.Add(Me.chkHeiVLow)
      Me.Frame3.Controls.Add(Me.ChkheiLow)
      Me.Frame3.Controls.Add(Me.chkHeMedi)
      Me.Frame3.Controls.Add(Me.chkHeiHigh)
      Me.Frame3.Controls.Add(Me.ChkHeiVHigh)
      Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame3.Location = New System.Drawing.Point(4, 56)
      Me.Frame3.Name = "Frame3"
      Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame3.Size = New System.Drawing.Size(113, 145)
      Me.Frame3.TabIndex = 7
      Me.Frame3.TabStop = False
      Me.Frame3.Text = "Station heights"
      '
      'ChkHeiUndef
      '
      Me.ChkHeiUndef.BackColor = System.Drawing.SystemColors.Control
      Me.ChkHeiUndef.Checked = True
      Me.ChkHeiUndef.CheckState = System.Windows.Forms.CheckState.Checked
      Me.ChkHeiUndef.Cursor = System.Windows.Forms.Cursors.Default
      Me.ChkHeiUndef.ForeColor = System.Drawing.SystemColors.ControlText
      Me.ChkHeiUndef.Location = New System.Drawing.Point(104, 24)
      Me.ChkHeiUndef.Name = "ChkHeiUndef"
      Me.ChkHeiUndef.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.ChkHeiUndef.Size = New System.Drawing.Size(97, 17)
      Me.ChkHeiUndef.TabIndex = 13
      Me.ChkHeiUndef.Text = "Undefined"
      Me.ChkHeiUndef.UseVisualStyleBackColor = False
      Me.ChkHeiUndef.Visible = False
      '
      'chkHeiVLow
      '
      Me.chkHeiVLow.BackColor = System.Drawing.SystemColors.Control
      Me.chkHeiVLow.Cursor = System.Windows.Forms.Cursors.Default
      Me.chkHeiVLow.ForeColor = System.Drawing.SystemColors.ControlText
      Me.chkHeiVLow.Location = New System.Drawing.Point(16, 120)
      Me.chkHeiVLow.Name = "chkHeiVLow"
      Me.chkHeiVLow.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.chkHeiVLow.Size = New System.Drawing.Size(89, 17)
      Me.chkHeiVLow.TabIndex = 12
      Me.chkHeiVLow.Text = "very low"
      Me.chkHeiVLow.UseVisualStyleBackColor = False
      '
      'ChkheiLow
      '
      Me.ChkheiLow.BackColor = System.Drawing.SystemColors.Control
      Me.ChkheiLow.Cursor = System.Windows.Forms.Cursors.Default
      Me.ChkheiLow.ForeColor = System.Drawing.SystemColors.ControlText
      Me.ChkheiLow.Location = New System.Drawing.Point(16, 96)
      Me.ChkheiLow.Name = "ChkheiLow"
      Me.ChkheiLow.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.ChkheiLow.Size = New System.Drawing.Size(89, 17)
      Me.ChkheiLow.TabIndex = 11
      Me.ChkheiLow.Text = "low"
      Me.ChkheiLow.UseVisualStyleBackColor = False
      '
      'chkHeMedi
      '
      Me.chkHeMedi.BackColor = System.Drawing.SystemColors.Control
      Me.chkHeMedi.Cursor = System.Windows.Forms.Cursors.Default
      Me.chkHeMedi.ForeColor = System.Drawing.SystemColors.ControlText
      Me.chkHeMedi.Location = New System.Drawing.Point(16, 72)
      Me.chkHeMedi.Name = "chkHeMedi"
      Me.chkHeMedi.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.chkHeMedi.Size = New System.Drawing.Size(89, 17)
      Me.chkHeMedi.TabIndex = 10
      Me.chkHeMedi.Text = "medium"
      Me.chkHeMedi.UseVisualStyleBackColor = False
      '
      'chkHeiHigh
      '
      Me.chkHeiHigh.BackColor = System.Drawing.SystemColors.Control
      Me.chkHeiHigh.Cursor = System.Windows.Forms.Cursors.Default
      Me.chkHeiHigh.ForeColor = System.Drawing.SystemColors.ControlText
      Me.chkHeiHigh.Location = New System.Drawing.Point(16, 48)
      Me.chkHeiHigh.Name = "chkHeiHigh"
      Me.chkHeiHigh.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.chkHeiHigh.Size = New System.Drawing.Size(89, 17)
      Me.chkHeiHigh.TabIndex = 9
      Me.chkHeiHigh.Text = "high"
      Me.chkHeiHigh.UseVisualStyleBackColor = False
      '
      'ChkHeiVHigh
      '
      Me.ChkHeiVHigh.BackColor = System.Drawing.SystemColors.Control
      Me.ChkHeiVHigh.Cursor = System.Windows.Forms.Cursors.Default
      Me.ChkHeiVHigh.ForeColor = System.Drawing.SystemColors.ControlText
      Me.ChkHeiVHigh.Location = New System.Drawing.Point(16, 24)
      Me.ChkHeiVHigh.Name = "ChkHeiVHigh"
      Me.ChkHeiVHigh.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.ChkHeiVHigh.Size = New System.Drawing.Size(81, 17)
      Me.ChkHeiVHigh.TabIndex = 8
      Me.ChkHeiVHigh.Text = "Very high"
      Me.ChkHeiVHigh.UseVisualStyleBackColor = False
      '
      'Frame2
      '
      Me.Frame2.BackColor = System.Drawing.SystemColors.Control
      Me.Frame2.Controls.Add(Me.optAuto)
      Me.Frame2.Controls.Add(Me.optMan)
      Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
      Me.Frame2.Location = New System.Drawing.Point(288, 56)
      Me.Frame2.Name = "Frame2"
      Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.Frame2.Size = New System.Drawing.Size(120, 105)
      Me.Frame2.TabIndex = 6
      Me.Frame2.TabStop = False
      Me.Frame2.Text = "Station type"
      '
      'fraName
      '
      Me.fraName.BackColor = System.Drawing.SystemColors.Control
      Me.fraName.Controls.Add(Me.txtName)
      Me.fraName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.fraName.ForeColor = System.Drawing.Color.Black
      Me.fraName.Location = New System.Drawing.Point(4, 4)
      Me.fraName.Name = "fraName"
      Me.fraName.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.fraName.Size = New System.Drawing.Size(404, 45)
      Me.fraName.TabIndex = 5
      Me.fraName.TabStop = False
      Me.fraName.Text = "Description"
      '
      'txtName
      '
      Me.txtName.AcceptsReturn = True
      Me.txtName.BackColor = System.Drawing.Color.White
      Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
      Me.txtName.ForeColor = System.Drawing.Color.Black
      Me.txtName.Location = New System.Drawing.Point(12, 16)
      Me.txtName.MaxLength = 0
      Me.txtName.Name = "txtName"
      Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.txtName.Size = New System.Drawing.Size(377, 20)
      Me.txtName.TabIndex = 0
      '
      'cmdOk
      '
      Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
      Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
      Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
      Me.cmdOk.Location = New System.Drawing.Point(246, 194)
      Me.cmdOk.Name = "cmdOk"
      Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.cmdOk.Size = New System.Drawing.Size(77, 25)
      Me.cmdOk.TabIndex = 3
      Me.cmdOk.Text = "&Ok"
      Me.cmdOk.UseVisualStyleBackColor = False
      '
      'cmdAbbruch
      '
      Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
      Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
      Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
      Me.cmdAbbruch.Location = New System.Drawing.Point(334, 194)
      Me.cmdAbbruch.Name = "cmdAbbruch"
      Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.cmdAbbruch.Size = New System.Drawing.Size(77, 25)
      Me.cmdAbbruch.TabIndex = 4
      Me.cmdAbbruch.Text = "&Cancel"
      Me.cmdAbbruch.UseVisualStyleBackColor = False
      '
      'ChkRotateContainersInStn
      '
      Me.ChkRotateContainersInStn.AutoSize = True
      Me.ChkRotateContainersInStn.Location = New System.Drawing.Point(128, 171)
      Me.ChkRotateContainersInStn.Name = "ChkRotateContainersInStn"
      Me.ChkRotateContainersInStn.Size = New System.Drawing.Size(157, 17)
      Me.ChkRotateContainersInStn.TabIndex = 15
      Me.ChkRotateContainersInStn.Text = "Rotate all Containers by 90°"
      Me.ChkRotateContainersInStn.UseVisualStyleBackColor = True
      '
      'dlgStation
      '
      Me.AcceptButton = Me.cmdOk
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.SystemColors.Control
      Me.CancelButton = Me.cmdAbbruch
      Me.ClientSize = New System.Drawing.Size(456, 245)
      Me.Controls.Add(Me.ChkRotateContainersInStn)
      Me.Controls.Add(Me.Frame1)
      Me.Controls.Add(Me.Frame3)
      Me.Controls.Add(Me.Frame2)
      Me.Controls.Add(Me.fraName)
      Me.Controls.Add(Me.cmdOk)
      Me.Controls.Add(Me.cmdAbbruch)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.ForeColor = System.Drawing.Color.Black
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Location = New System.Drawing.Point(289, 543)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "dlgStation"
      Me.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
      Me.Text = "Form1"
      Me.Frame1.ResumeLayout(False)
      Me.Frame1.PerformLayout()
      Me.Frame3.ResumeLayout(False)
      Me.Frame2.ResumeLayout(False)
      Me.fraName.ResumeLayout(False)
      Me.fraName.PerformLayout()
      CType(Me.lblDlgStation, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents ChkRotateContainersInStn As System.Windows.Forms.CheckBox
End Class
