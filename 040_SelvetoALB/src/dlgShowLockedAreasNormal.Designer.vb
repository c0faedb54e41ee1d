<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgShowLockedAreasNormal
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
	Public WithEvents btnUnlockAll_Adv As System.Windows.Forms.Button
	Public WithEvents btnLockAll_Adv As System.Windows.Forms.Button
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents sprList As AxFPSpread.AxvaSpread
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgShowLockedAreasNormal))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.btnUnlockAll_Adv = New System.Windows.Forms.Button
		Me.btnLockAll_Adv = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.sprList = New AxFPSpread.AxvaSpread
		Me.Frame1.SuspendLayout()
		CType(Me.sprList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.btnUnlockAll_Adv.BackColor = System.Drawing.SystemColors.Control
		Me.btnUnlockAll_Adv.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnUnlockAll_Adv.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnUnlockAll_Adv.Location = New System.Drawing.Point(259, 48)
		Me.btnUnlockAll_Adv.Name = "btnUnlockAll_Adv"
		Me.btnUnlockAll_Adv.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnUnlockAll_Adv.Size = New System.Drawing.Size(97, 25)
		Me.btnUnlockAll_Adv.TabIndex = 5
		Me.btnUnlockAll_Adv.Text = "Unlock all"
		Me.btnUnlockAll_Adv.UseVisualStyleBackColor = False
		Me.btnLockAll_Adv.BackColor = System.Drawing.SystemColors.Control
		Me.btnLockAll_Adv.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnLockAll_Adv.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnLockAll_Adv.Location = New System.Drawing.Point(259, 12)
		Me.btnLockAll_Adv.Name = "btnLockAll_Adv"
		Me.btnLockAll_Adv.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnLockAll_Adv.Size = New System.Drawing.Size(97, 25)
		Me.btnLockAll_Adv.TabIndex = 4
		Me.btnLockAll_Adv.Text = "Lock all"
		Me.btnLockAll_Adv.UseVisualStyleBackColor = False
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(259, 335)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(97, 25)
		Me.btnCancel.TabIndex = 3
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		Me.btnOK.BackColor = System.Drawing.SystemColors.Control
		Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnOK.Location = New System.Drawing.Point(259, 302)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOK.Size = New System.Drawing.Size(97, 25)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.sprList)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 0)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(237, 361)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.sprList.Location = New System.Drawing.Point(8, 16)
		Me.sprList.Name = "sprList"
		Me.sprList.OcxState = CType(resources.GetObject("sprList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.sprList.Size = New System.Drawing.Size(211, 337)
		Me.sprList.TabIndex = 1
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(372, 372)
		Me.Controls.Add(Me.btnUnlockAll_Adv)
		Me.Controls.Add(Me.btnLockAll_Adv)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgShowLockedAreasNormal"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "dlgShowLockedAreas"
		Me.Frame1.ResumeLayout(False)
		CType(Me.sprList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
