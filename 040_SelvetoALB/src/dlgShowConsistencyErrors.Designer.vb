<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgShowConsistencyErrors
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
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
	Public WithEvents cmdExpand As System.Windows.Forms.Button
	Public WithEvents cmdAbbruch As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdAnzeigen As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdExpand = New System.Windows.Forms.Button
        Me.cmdAbbruch = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdAnzeigen = New System.Windows.Forms.Button
        Me.tvwInconsistencies = New System.Windows.Forms.TreeView
        Me.WindowBoundsPersistency1 = New WindowBoundsPersistency(Me.components)
        Me.SuspendLayout()
        '
        'cmdExpand
        '
        Me.cmdExpand.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExpand.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpand.Location = New System.Drawing.Point(187, 448)
        Me.cmdExpand.Name = "cmdExpand"
        Me.cmdExpand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpand.Size = New System.Drawing.Size(77, 24)
        Me.cmdExpand.TabIndex = 2
        Me.cmdExpand.Text = "&Expand"
        Me.cmdExpand.UseVisualStyleBackColor = False
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbbruch.Location = New System.Drawing.Point(278, 448)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbbruch.Size = New System.Drawing.Size(77, 24)
        Me.cmdAbbruch.TabIndex = 3
        Me.cmdAbbruch.Text = "Cl&ose"
        Me.cmdAbbruch.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(104, 448)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(77, 24)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Re&fresh"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdAnzeigen
        '
        Me.cmdAnzeigen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnzeigen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnzeigen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnzeigen.Location = New System.Drawing.Point(4, 448)
        Me.cmdAnzeigen.Name = "cmdAnzeigen"
        Me.cmdAnzeigen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnzeigen.Size = New System.Drawing.Size(77, 24)
        Me.cmdAnzeigen.TabIndex = 0
        Me.cmdAnzeigen.Text = "S&how"
        Me.cmdAnzeigen.UseVisualStyleBackColor = False
        '
        'tvwInconsistencies
        '
        Me.tvwInconsistencies.Location = New System.Drawing.Point(4, 6)
        Me.tvwInconsistencies.Name = "tvwInconsistencies"
        Me.tvwInconsistencies.Size = New System.Drawing.Size(351, 428)
        Me.tvwInconsistencies.TabIndex = 5
        '
        'dlgShowConsistencyErrors
        '
        Me.AcceptButton = Me.cmdAnzeigen
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(362, 482)
        Me.Controls.Add(Me.tvwInconsistencies)
        Me.Controls.Add(Me.cmdExpand)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdAnzeigen)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(523, 160)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(370, 250)
        Me.Name = "dlgShowConsistencyErrors"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "5e2a2e66-582f-48c6-ac62-aaddada62d60")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Consistency Check"
        Me.ResumeLayout(False)

	End Sub
	Friend WithEvents tvwInconsistencies As System.Windows.Forms.TreeView
    Friend WithEvents WindowBoundsPersistency1 As WindowBoundsPersistency
#End Region
End Class
