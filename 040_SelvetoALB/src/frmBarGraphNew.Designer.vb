<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmBarGraph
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
    Friend WithEvents picSTALeiste As System.Windows.Forms.Panel
    Friend WithEvents WindowBoundsPersistency1 As WindowBoundsPersistency

    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picSTALeiste = New System.Windows.Forms.Panel()
        Me.AddFlow_BarGraph = New Lassalle.Flow.AddFlow()
        Me.WindowBoundsPersistency1 = New WindowBoundsPersistency(Me.components)
        Me.SuspendLayout()
        '
        'picSTALeiste
        '
        Me.picSTALeiste.AutoScroll = True
        Me.picSTALeiste.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picSTALeiste.Location = New System.Drawing.Point(0, 237)
        Me.picSTALeiste.Name = "picSTALeiste"
        Me.picSTALeiste.Size = New System.Drawing.Size(298, 3)
        Me.picSTALeiste.TabIndex = 1
        '
        'AddFlow_BarGraph
        '
        Me.AddFlow_BarGraph.AutoScrollMinSize = New System.Drawing.Size(160, 140)
        Me.AddFlow_BarGraph.BackColor = System.Drawing.Color.White
        Me.AddFlow_BarGraph.CanDrawNode = False
        Me.AddFlow_BarGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFlow_BarGraph.Location = New System.Drawing.Point(0, 0)
        Me.AddFlow_BarGraph.Name = "AddFlow_BarGraph"
        Me.AddFlow_BarGraph.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.Visible
        Me.AddFlow_BarGraph.Size = New System.Drawing.Size(298, 237)
        Me.AddFlow_BarGraph.TabIndex = 6
        '
        'WindowBoundsPersistency1
        '
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "8b5fe2a1-c6ad-468b-99b9-b1bbcb638a12")
        '
        'frmBarGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(298, 240)
        Me.Controls.Add(Me.AddFlow_BarGraph)
        Me.Controls.Add(Me.picSTALeiste)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmBarGraph"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Bar Chart"
        Me.ResumeLayout(false)

	End Sub

    Public WithEvents AddFlow_BarGraph As Lassalle.Flow.AddFlow
#End Region
End Class
