<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessGraph
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Friend WithEvents WindowBoundsPersistency1 As Selveto.ALB.WindowBoundsPersistency

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.WindowBoundsPersistency1 = New Selveto.ALB.WindowBoundsPersistency(Me.components)
        Me.AddFlowVRG = New Lassalle.Flow.AddFlow()
        Me.SuspendLayout()
        '
        'AddFlowVRG
        '
        Me.AddFlowVRG.AutoScroll = True
        Me.AddFlowVRG.AutoScrollMinSize = New System.Drawing.Size(160, 140)
        Me.AddFlowVRG.CanDrawNode = False
        Me.AddFlowVRG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFlowVRG.Location = New System.Drawing.Point(0, 0)
        Me.AddFlowVRG.Name = "AddFlowVRG"
        Me.AddFlowVRG.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.Auto
        Me.AddFlowVRG.Size = New System.Drawing.Size(341, 175)
        Me.AddFlowVRG.TabIndex = 5
        '
        'frmProcessGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(341, 175)
        Me.Controls.Add(Me.AddFlowVRG)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(550, 256)
        Me.Name = "frmProcessGraph"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "b5054bdc-2aa5-4333-87a9-ddcfc71215ec")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Precedence Graph"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents AddFlowVRG As Lassalle.Flow.AddFlow
End Class
