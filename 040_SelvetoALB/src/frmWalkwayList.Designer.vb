<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWalkwayList
#Region "Windows Form Designer generated code "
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lvWorkplaceList = New System.Windows.Forms.ListView
		Me.WindowBoundsPersistency1 = New Selveto.ALB.WindowBoundsPersistency(components)
		Me.SuspendLayout()
		'
		'lvWorkplaceList
		'
		Me.lvWorkplaceList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lvWorkplaceList.Location = New System.Drawing.Point(12, 12)
		Me.lvWorkplaceList.Name = "lvWorkplaceList"
		Me.lvWorkplaceList.Size = New System.Drawing.Size(876, 309)
		Me.lvWorkplaceList.TabIndex = 1
		Me.lvWorkplaceList.UseCompatibleStateImageBehavior = False
		'
		'frmWalkwayList
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(900, 333)
		Me.Controls.Add(Me.lvWorkplaceList)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Location = New System.Drawing.Point(4, 19)
		Me.MinimumSize = New System.Drawing.Size(600, 200)
		Me.Name = "frmWalkwayList"
		Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
		Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "a5079cf3-1b57-4ced-90bd-db45e7837504")
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
		Me.Text = "Workplace list"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lvWorkplaceList As System.Windows.Forms.ListView
	Friend WithEvents WindowBoundsPersistency1 As Selveto.ALB.WindowBoundsPersistency
#End Region 
End Class
