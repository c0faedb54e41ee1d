Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgChangeShelf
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
	Public WithEvents lblPossibleShelves As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblDefaultShelf As System.Windows.Forms.Label
	Public WithEvents LabelStandardShelf As System.Windows.Forms.Label
	Public WithEvents lblGeometry As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents labelGeom As System.Windows.Forms.Label
	Public WithEvents labelName As System.Windows.Forms.Label
	Public WithEvents frmContainer As System.Windows.Forms.GroupBox
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.frmContainer = New System.Windows.Forms.GroupBox
		Me.lblPossibleShelves = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.lblDefaultShelf = New System.Windows.Forms.Label
		Me.LabelStandardShelf = New System.Windows.Forms.Label
		Me.lblGeometry = New System.Windows.Forms.Label
		Me.lblName = New System.Windows.Forms.Label
		Me.labelGeom = New System.Windows.Forms.Label
		Me.labelName = New System.Windows.Forms.Label
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.lvShelves = New System.Windows.Forms.ListView
		Me.frmContainer.SuspendLayout()
		Me.SuspendLayout()
		Me.frmContainer.BackColor = System.Drawing.SystemColors.Control
		Me.frmContainer.Controls.Add(Me.lblPossibleShelves)
		Me.frmContainer.Controls.Add(Me.Label2)
		Me.frmContainer.Controls.Add(Me.lblDefaultShelf)
		Me.frmContainer.Controls.Add(Me.LabelStandardShelf)
		Me.frmContainer.Controls.Add(Me.lblGeometry)
		Me.frmContainer.Controls.Add(Me.lblName)
		Me.frmContainer.Controls.Add(Me.labelGeom)
		Me.frmContainer.Controls.Add(Me.labelName)
		Me.frmContainer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmContainer.Location = New System.Drawing.Point(8, 8)
		Me.frmContainer.Name = "frmContainer"
		Me.frmContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmContainer.Size = New System.Drawing.Size(481, 113)
		Me.frmContainer.TabIndex = 7
		Me.frmContainer.TabStop = False
		Me.frmContainer.Text = "Container"
		Me.lblPossibleShelves.BackColor = System.Drawing.Color.Transparent
		Me.lblPossibleShelves.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblPossibleShelves.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPossibleShelves.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPossibleShelves.Location = New System.Drawing.Point(144, 88)
		Me.lblPossibleShelves.Name = "lblPossibleShelves"
		Me.lblPossibleShelves.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPossibleShelves.Size = New System.Drawing.Size(329, 17)
		Me.lblPossibleShelves.TabIndex = 12
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(16, 88)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(121, 17)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Possible shelves"
		Me.lblDefaultShelf.BackColor = System.Drawing.Color.Transparent
		Me.lblDefaultShelf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblDefaultShelf.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDefaultShelf.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDefaultShelf.Location = New System.Drawing.Point(144, 64)
		Me.lblDefaultShelf.Name = "lblDefaultShelf"
		Me.lblDefaultShelf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDefaultShelf.Size = New System.Drawing.Size(329, 17)
		Me.lblDefaultShelf.TabIndex = 5
		Me.lblDefaultShelf.Text = "Label3"
		Me.LabelStandardShelf.BackColor = System.Drawing.Color.Transparent
		Me.LabelStandardShelf.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelStandardShelf.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelStandardShelf.Location = New System.Drawing.Point(16, 64)
		Me.LabelStandardShelf.Name = "LabelStandardShelf"
		Me.LabelStandardShelf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelStandardShelf.Size = New System.Drawing.Size(97, 17)
		Me.LabelStandardShelf.TabIndex = 10
		Me.LabelStandardShelf.Text = "Standard shelf"
		Me.lblGeometry.BackColor = System.Drawing.Color.Transparent
		Me.lblGeometry.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblGeometry.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGeometry.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblGeometry.Location = New System.Drawing.Point(144, 40)
		Me.lblGeometry.Name = "lblGeometry"
		Me.lblGeometry.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGeometry.Size = New System.Drawing.Size(329, 17)
		Me.lblGeometry.TabIndex = 4
		Me.lblGeometry.Text = "Label5"
		Me.lblName.BackColor = System.Drawing.Color.Transparent
		Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(144, 16)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(329, 17)
		Me.lblName.TabIndex = 3
		Me.lblName.Text = "Label4"
		Me.labelGeom.BackColor = System.Drawing.Color.Transparent
		Me.labelGeom.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelGeom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelGeom.Location = New System.Drawing.Point(16, 40)
		Me.labelGeom.Name = "labelGeom"
		Me.labelGeom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelGeom.Size = New System.Drawing.Size(105, 17)
		Me.labelGeom.TabIndex = 9
		Me.labelGeom.Text = "Dimension"
		Me.labelName.BackColor = System.Drawing.Color.Transparent
		Me.labelName.Cursor = System.Windows.Forms.Cursors.Default
		Me.labelName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labelName.Location = New System.Drawing.Point(16, 16)
		Me.labelName.Name = "labelName"
		Me.labelName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labelName.Size = New System.Drawing.Size(89, 17)
		Me.labelName.TabIndex = 8
		Me.labelName.Text = "Name"
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(408, 312)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(81, 25)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		Me.btnOK.BackColor = System.Drawing.SystemColors.Control
		Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnOK.Location = New System.Drawing.Point(312, 312)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOK.Size = New System.Drawing.Size(81, 25)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "&OK"
		Me.btnOK.UseVisualStyleBackColor = False
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 136)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(377, 17)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Choose the new shelf"
		Me.lvShelves.Location = New System.Drawing.Point(15, 156)
		Me.lvShelves.Name = "lvShelves"
		Me.lvShelves.Size = New System.Drawing.Size(466, 144)
		Me.lvShelves.TabIndex = 8
		Me.lvShelves.UseCompatibleStateImageBehavior = False
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(498, 349)
		Me.Controls.Add(Me.lvShelves)
		Me.Controls.Add(Me.frmContainer)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(238, 170)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgChangeShelf"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Change Shelf"
		Me.frmContainer.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents lvShelves As System.Windows.Forms.ListView
#End Region 
End Class
