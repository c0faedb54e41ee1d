<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgSelectParentOfLine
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
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lvParentObjects As System.Windows.Forms.ListBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgSelectParentOfLine))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lvParentObjects = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'dlgSelectParentOfLine
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Choose parent object for line"
        Me.ClientSize = New System.Drawing.Size(392, 304)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.ControlBox = False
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
        Me.Name = "dlgSelectParentOfLine"
        '
        'btnOK
        '
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOK.Text = "&OK"
        Me.btnOK.Size = New System.Drawing.Size(81, 25)
        Me.btnOK.Location = New System.Drawing.Point(208, 272)
        Me.btnOK.TabIndex = 1
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.CausesValidation = True
        Me.btnOK.Enabled = True
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.TabStop = True
        Me.btnOK.Name = "btnOK"
        '
        'btnCancel
        '
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = btnCancel
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.Size = New System.Drawing.Size(81, 25)
        Me.btnCancel.Location = New System.Drawing.Point(304, 272)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.CausesValidation = True
        Me.btnCancel.Enabled = True
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.TabStop = True
        Me.btnCancel.Name = "btnCancel"
        '
        'lvParentObjects
        '
        Me.lvParentObjects.Size = New System.Drawing.Size(377, 215)
        Me.lvParentObjects.Location = New System.Drawing.Point(8, 48)
        Me.lvParentObjects.TabIndex = 0
        Me.lvParentObjects.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lvParentObjects.BackColor = System.Drawing.SystemColors.Window
        Me.lvParentObjects.CausesValidation = True
        Me.lvParentObjects.Enabled = True
        Me.lvParentObjects.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvParentObjects.IntegralHeight = True
        Me.lvParentObjects.Cursor = System.Windows.Forms.Cursors.Default
        Me.lvParentObjects.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lvParentObjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lvParentObjects.Sorted = False
        Me.lvParentObjects.TabStop = True
        Me.lvParentObjects.Visible = True
        Me.lvParentObjects.MultiColumn = False
        Me.lvParentObjects.Name = "lvParentObjects"
        '
        'Label1
        '
        Me.Label1.Text = "The line of the balancing was found more than one time. Please choose the father " & _
            "object of beyond the new line should be created."
        Me.Label1.Size = New System.Drawing.Size(377, 33)
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.TabIndex = 3
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        '
        'dlgSelectParentOfLine
        '
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        Me.Controls.Add(lvParentObjects)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()
	End Sub
#End Region 
End Class
