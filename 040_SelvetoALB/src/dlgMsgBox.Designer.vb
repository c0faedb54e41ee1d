Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMsgBox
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
	Public WithEvents chkButtonField As System.Windows.Forms.CheckBox
	Public WithEvents _ButtonField_0 As System.Windows.Forms.Button
	Public WithEvents QuestionImage As System.Windows.Forms.PictureBox
	Public WithEvents InformationImage As System.Windows.Forms.PictureBox
	Public WithEvents ExclamationImage As System.Windows.Forms.PictureBox
	Public WithEvents CriticalImage As System.Windows.Forms.PictureBox
	Public WithEvents MsgLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents ButtonField As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgMsgBox))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkButtonField = New System.Windows.Forms.CheckBox()
		Me._ButtonField_0 = New System.Windows.Forms.Button()
		Me.QuestionImage = New System.Windows.Forms.PictureBox()
		Me.InformationImage = New System.Windows.Forms.PictureBox()
		Me.ExclamationImage = New System.Windows.Forms.PictureBox()
		Me.CriticalImage = New System.Windows.Forms.PictureBox()
		Me.MsgLabel = New System.Windows.Forms.Label()
		Me.ButtonField = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.ButtonField, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ControlBox = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.ClientSize = New System.Drawing.Size(218, 207)
		Me.Location = New System.Drawing.Point(74, 190)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "dlgMsgBox"
		Me.chkButtonField.Text = "empty"
		Me.chkButtonField.Size = New System.Drawing.Size(97, 25)
		Me.chkButtonField.Location = New System.Drawing.Point(8, 144)
		Me.chkButtonField.TabIndex = 2
		Me.chkButtonField.Visible = False
		Me.chkButtonField.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkButtonField.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkButtonField.BackColor = System.Drawing.SystemColors.Control
		Me.chkButtonField.CausesValidation = True
		Me.chkButtonField.Enabled = True
		Me.chkButtonField.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkButtonField.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkButtonField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkButtonField.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkButtonField.TabStop = True
		Me.chkButtonField.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkButtonField.Name = "chkButtonField"
		Me._ButtonField_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me._ButtonField_0.Text = "Command1"
		Me._ButtonField_0.Size = New System.Drawing.Size(97, 25)
		Me._ButtonField_0.Location = New System.Drawing.Point(8, 176)
		Me._ButtonField_0.TabIndex = 0
		Me._ButtonField_0.BackColor = System.Drawing.SystemColors.Control
		Me._ButtonField_0.CausesValidation = True
		Me._ButtonField_0.Enabled = True
		Me._ButtonField_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._ButtonField_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._ButtonField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._ButtonField_0.TabStop = True
		Me._ButtonField_0.Name = "_ButtonField_0"
		Me.QuestionImage.Size = New System.Drawing.Size(34, 34)
		Me.QuestionImage.Location = New System.Drawing.Point(8, 8)
		Me.QuestionImage.Image = CType(resources.GetObject("QuestionImage.Image"), System.Drawing.Image)
		Me.QuestionImage.Visible = False
		Me.QuestionImage.Enabled = True
		Me.QuestionImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.QuestionImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.QuestionImage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.QuestionImage.Name = "QuestionImage"
		Me.InformationImage.Size = New System.Drawing.Size(34, 34)
		Me.InformationImage.Location = New System.Drawing.Point(8, 8)
		Me.InformationImage.Image = CType(resources.GetObject("InformationImage.Image"), System.Drawing.Image)
		Me.InformationImage.Visible = False
		Me.InformationImage.Enabled = True
		Me.InformationImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.InformationImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.InformationImage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.InformationImage.Name = "InformationImage"
		Me.ExclamationImage.Size = New System.Drawing.Size(34, 34)
		Me.ExclamationImage.Location = New System.Drawing.Point(8, 8)
		Me.ExclamationImage.Image = CType(resources.GetObject("ExclamationImage.Image"), System.Drawing.Image)
		Me.ExclamationImage.Visible = False
		Me.ExclamationImage.Enabled = True
		Me.ExclamationImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.ExclamationImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.ExclamationImage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ExclamationImage.Name = "ExclamationImage"
		Me.CriticalImage.Size = New System.Drawing.Size(34, 34)
		Me.CriticalImage.Location = New System.Drawing.Point(8, 8)
		Me.CriticalImage.Image = CType(resources.GetObject("CriticalImage.Image"), System.Drawing.Image)
		Me.CriticalImage.Visible = False
		Me.CriticalImage.Enabled = True
		Me.CriticalImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.CriticalImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.CriticalImage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.CriticalImage.Name = "CriticalImage"
		Me.MsgLabel.Size = New System.Drawing.Size(1, 13)
		Me.MsgLabel.Location = New System.Drawing.Point(8, 8)
		Me.MsgLabel.TabIndex = 1
		Me.MsgLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.MsgLabel.BackColor = System.Drawing.SystemColors.Control
		Me.MsgLabel.Enabled = True
		Me.MsgLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MsgLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.MsgLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MsgLabel.UseMnemonic = True
		Me.MsgLabel.Visible = True
		Me.MsgLabel.AutoSize = True
		Me.MsgLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.MsgLabel.Name = "MsgLabel"
		Me.Controls.Add(chkButtonField)
		Me.Controls.Add(_ButtonField_0)
		Me.Controls.Add(QuestionImage)
		Me.Controls.Add(InformationImage)
		Me.Controls.Add(ExclamationImage)
		Me.Controls.Add(CriticalImage)
		Me.Controls.Add(MsgLabel)
		Me.ButtonField.SetIndex(_ButtonField_0, CType(0, Short))
		CType(Me.ButtonField, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
