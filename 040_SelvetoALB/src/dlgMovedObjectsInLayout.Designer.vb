<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgMovedObjectsInLayout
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents ExclamationImage As System.Windows.Forms.PictureBox
	Public WithEvents lblText As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMovedObjectsInLayout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ExclamationImage = New System.Windows.Forms.PictureBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.tvwResult = New System.Windows.Forms.TreeView()
        CType(Me.ExclamationImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(200, 304)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'ExclamationImage
        '
        Me.ExclamationImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExclamationImage.Image = CType(resources.GetObject("ExclamationImage.Image"), System.Drawing.Image)
        Me.ExclamationImage.Location = New System.Drawing.Point(8, 8)
        Me.ExclamationImage.Name = "ExclamationImage"
        Me.ExclamationImage.Size = New System.Drawing.Size(34, 34)
        Me.ExclamationImage.TabIndex = 3
        Me.ExclamationImage.TabStop = False
        '
        'lblText
        '
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText.Location = New System.Drawing.Point(64, 8)
        Me.lblText.Name = "lblText"
        Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText.Size = New System.Drawing.Size(409, 33)
        Me.lblText.TabIndex = 0
        Me.lblText.Text = "Hint: These objects have been moved in the layout since the last Save of the bala" & _
    "ncing. The new position will be adopted in ALB."
        '
        'tvwResult
        '
        Me.tvwResult.HideSelection = False
        Me.tvwResult.Location = New System.Drawing.Point(8, 48)
        Me.tvwResult.Name = "tvwResult"
        Me.tvwResult.Size = New System.Drawing.Size(473, 249)
        Me.tvwResult.TabIndex = 2
        '
        'dlgMovedObjectsInLayout
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(492, 336)
        Me.ControlBox = False
        Me.Controls.Add(Me.tvwResult)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.ExclamationImage)
        Me.Controls.Add(Me.lblText)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMovedObjectsInLayout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "dlgMovedObjectsInLayout"
        CType(Me.ExclamationImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents tvwResult As System.Windows.Forms.TreeView
#End Region
End Class
