Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmResourceBarGraph
#Region "VB6 Code"
#End Region
#Region "Vom Windows Form-Designer generierter Code "
	Inherits System.Windows.Forms.Form
	Private IsInitializing As Boolean
	
	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picSTALeiste = New System.Windows.Forms.Panel
        Me.AddFlow_BarGraph = New Lassalle.Flow.AddFlow
        Me.SuspendLayout()
        '
        'picSTALeiste
        '
        Me.picSTALeiste.AutoScroll = True
        Me.picSTALeiste.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picSTALeiste.Location = New System.Drawing.Point(0, 243)
        Me.picSTALeiste.Name = "picSTALeiste"
        Me.picSTALeiste.Size = New System.Drawing.Size(336, 3)
        Me.picSTALeiste.TabIndex = 1
        '
        'AddFlow_BarGraph
        '
        Me.AddFlow_BarGraph.AutoScroll = True
        Me.AddFlow_BarGraph.AutoScrollMinSize = New System.Drawing.Size(160, 140)
        Me.AddFlow_BarGraph.BackColor = System.Drawing.Color.White
        Me.AddFlow_BarGraph.CanDrawNode = False
        Me.AddFlow_BarGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFlow_BarGraph.Location = New System.Drawing.Point(0, 0)
        Me.AddFlow_BarGraph.Name = "AddFlow_BarGraph"
        Me.AddFlow_BarGraph.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.Auto
        Me.AddFlow_BarGraph.Size = New System.Drawing.Size(336, 243)
        Me.AddFlow_BarGraph.TabIndex = 7
        '
        'frmResourceBarGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(336, 246)
        Me.Controls.Add(Me.AddFlow_BarGraph)
        Me.Controls.Add(Me.picSTALeiste)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmResourceBarGraph"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Resource Bar Chart"
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents picSTALeiste As System.Windows.Forms.Panel
    Public WithEvents AddFlow_BarGraph As Lassalle.Flow.AddFlow
#End Region 
End Class
