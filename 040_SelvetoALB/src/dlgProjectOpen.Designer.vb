<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgProjectOpen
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
	Public WithEvents chkCopyProcessgraph As System.Windows.Forms.CheckBox
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents fraBandbelegung As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.fraBandbelegung = New System.Windows.Forms.GroupBox
		Me.chkCopyProcessgraph = New System.Windows.Forms.CheckBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.lblName = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.lvListView = New System.Windows.Forms.ListView
		Me.fraBandbelegung.SuspendLayout()
		Me.SuspendLayout()
		Me.fraBandbelegung.BackColor = System.Drawing.SystemColors.Control
		Me.fraBandbelegung.Controls.Add(Me.chkCopyProcessgraph)
		Me.fraBandbelegung.Controls.Add(Me.txtName)
		Me.fraBandbelegung.Controls.Add(Me.lblName)
		Me.fraBandbelegung.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraBandbelegung.Location = New System.Drawing.Point(4, 272)
		Me.fraBandbelegung.Name = "fraBandbelegung"
		Me.fraBandbelegung.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraBandbelegung.Size = New System.Drawing.Size(497, 77)
		Me.fraBandbelegung.TabIndex = 4
		Me.fraBandbelegung.TabStop = False
		Me.fraBandbelegung.Text = "New Line"
		Me.chkCopyProcessgraph.BackColor = System.Drawing.SystemColors.Control
		Me.chkCopyProcessgraph.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCopyProcessgraph.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCopyProcessgraph.Location = New System.Drawing.Point(16, 48)
		Me.chkCopyProcessgraph.Name = "chkCopyProcessgraph"
		Me.chkCopyProcessgraph.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCopyProcessgraph.Size = New System.Drawing.Size(305, 25)
		Me.chkCopyProcessgraph.TabIndex = 6
		Me.chkCopyProcessgraph.Text = "Create Copy of &Process Graph"
		Me.chkCopyProcessgraph.UseVisualStyleBackColor = False
		Me.txtName.AcceptsReturn = True
		Me.txtName.BackColor = System.Drawing.SystemColors.Window
		Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtName.Location = New System.Drawing.Point(79, 24)
		Me.txtName.MaxLength = 0
		Me.txtName.Name = "txtName"
		Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtName.Size = New System.Drawing.Size(410, 20)
		Me.txtName.TabIndex = 1
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(12, 25)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(38, 13)
		Me.lblName.TabIndex = 5
		Me.lblName.Text = "Name:"
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(512, 40)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(72, 23)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(512, 8)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(72, 23)
		Me.cmdClose.TabIndex = 2
		Me.cmdClose.Text = "&Open"
		Me.cmdClose.UseVisualStyleBackColor = False
		Me.lvListView.Location = New System.Drawing.Point(5, 8)
		Me.lvListView.Name = "lvListView"
		Me.lvListView.Size = New System.Drawing.Size(497, 256)
		Me.lvListView.TabIndex = 5
		Me.lvListView.UseCompatibleStateImageBehavior = False
		Me.AcceptButton = Me.cmdClose
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(589, 357)
		Me.Controls.Add(Me.lvListView)
		Me.Controls.Add(Me.fraBandbelegung)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdClose)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(111, 608)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgProjectOpen"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Open line"
		Me.fraBandbelegung.ResumeLayout(False)
		Me.fraBandbelegung.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lvListView As System.Windows.Forms.ListView
#End Region 
End Class
