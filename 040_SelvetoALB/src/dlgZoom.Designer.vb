<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class dlgZoom
#Region "Dispose"
	Inherits System.Windows.Forms.Form
	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#End Region
	
	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _cmdOk_1 As System.Windows.Forms.Button
    Public WithEvents hsbGroesse As System.Windows.Forms.HScrollBar
    Public WithEvents txtGroesse As System.Windows.Forms.TextBox
	Public WithEvents lblVergroessern As System.Windows.Forms.Label
	Public WithEvents lblVerkleinern As System.Windows.Forms.Label
    Public WithEvents fraGroesse As System.Windows.Forms.GroupBox
    Public WithEvents cmdAbbruch As System.Windows.Forms.Button
    Public WithEvents _cmdOk_0 As System.Windows.Forms.Button
    Public WithEvents cmdOk As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
	'Sie kann mit dem Windows Form-Designer modifiziert werden.
	'Die Verwendung des Codeeditors zum Ändern ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdOk_1 = New System.Windows.Forms.Button
        Me.fraGroesse = New System.Windows.Forms.GroupBox
        Me.hsbGroesse = New System.Windows.Forms.HScrollBar
        Me.txtGroesse = New System.Windows.Forms.TextBox
        Me.lblVergroessern = New System.Windows.Forms.Label
        Me.lblVerkleinern = New System.Windows.Forms.Label
        Me.cmdAbbruch = New System.Windows.Forms.Button
        Me._cmdOk_0 = New System.Windows.Forms.Button
        Me.cmdOk = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraGroesse.SuspendLayout()
        CType(Me.cmdOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdOk_1
        '
        Me._cmdOk_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdOk_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdOk_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.SetIndex(Me._cmdOk_1, CType(1, Short))
        Me._cmdOk_1.Location = New System.Drawing.Point(176, 100)
        Me._cmdOk_1.Name = "_cmdOk_1"
        Me._cmdOk_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdOk_1.Size = New System.Drawing.Size(77, 23)
        Me._cmdOk_1.TabIndex = 7
        Me._cmdOk_1.Text = "&Apply"
        Me._cmdOk_1.UseVisualStyleBackColor = False
        '
        'fraGroesse
        '
        Me.fraGroesse.BackColor = System.Drawing.SystemColors.Control
        Me.fraGroesse.Controls.Add(Me.hsbGroesse)
        Me.fraGroesse.Controls.Add(Me.txtGroesse)
        Me.fraGroesse.Controls.Add(Me.lblVergroessern)
        Me.fraGroesse.Controls.Add(Me.lblVerkleinern)
        Me.fraGroesse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGroesse.Location = New System.Drawing.Point(8, 0)
        Me.fraGroesse.Name = "fraGroesse"
        Me.fraGroesse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraGroesse.Size = New System.Drawing.Size(241, 89)
        Me.fraGroesse.TabIndex = 2
        Me.fraGroesse.TabStop = False
        '
        'hsbGroesse
        '
        Me.hsbGroesse.Cursor = System.Windows.Forms.Cursors.Default
        Me.hsbGroesse.Location = New System.Drawing.Point(8, 64)
        Me.hsbGroesse.Maximum = 209
        Me.hsbGroesse.Minimum = 10
        Me.hsbGroesse.Name = "hsbGroesse"
        Me.hsbGroesse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hsbGroesse.Size = New System.Drawing.Size(225, 17)
        Me.hsbGroesse.TabIndex = 4
        Me.hsbGroesse.TabStop = True
        Me.hsbGroesse.Value = 100
        '
        'txtGroesse
        '
        Me.txtGroesse.AcceptsReturn = True
        Me.txtGroesse.BackColor = System.Drawing.Color.White
        Me.txtGroesse.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroesse.Enabled = False
        Me.txtGroesse.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGroesse.ForeColor = System.Drawing.Color.Black
        Me.txtGroesse.Location = New System.Drawing.Point(8, 16)
        Me.txtGroesse.MaxLength = 0
        Me.txtGroesse.Multiline = True
        Me.txtGroesse.Name = "txtGroesse"
        Me.txtGroesse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroesse.Size = New System.Drawing.Size(225, 25)
        Me.txtGroesse.TabIndex = 3
        Me.txtGroesse.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVergroessern
        '
        Me.lblVergroessern.BackColor = System.Drawing.SystemColors.Control
        Me.lblVergroessern.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVergroessern.ForeColor = System.Drawing.Color.Black
        Me.lblVergroessern.Location = New System.Drawing.Point(168, 48)
        Me.lblVergroessern.Name = "lblVergroessern"
        Me.lblVergroessern.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVergroessern.Size = New System.Drawing.Size(65, 17)
        Me.lblVergroessern.TabIndex = 6
        Me.lblVergroessern.Text = "Enlarge"
        Me.lblVergroessern.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVerkleinern
        '
        Me.lblVerkleinern.BackColor = System.Drawing.SystemColors.Control
        Me.lblVerkleinern.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVerkleinern.ForeColor = System.Drawing.Color.Black
        Me.lblVerkleinern.Location = New System.Drawing.Point(8, 48)
        Me.lblVerkleinern.Name = "lblVerkleinern"
        Me.lblVerkleinern.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVerkleinern.Size = New System.Drawing.Size(65, 17)
        Me.lblVerkleinern.TabIndex = 5
        Me.lblVerkleinern.Text = "Reduce"
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbbruch.Location = New System.Drawing.Point(92, 100)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbbruch.Size = New System.Drawing.Size(77, 23)
        Me.cmdAbbruch.TabIndex = 1
        Me.cmdAbbruch.Text = "&Cancel"
        Me.cmdAbbruch.UseVisualStyleBackColor = False
        '
        '_cmdOk_0
        '
        Me._cmdOk_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdOk_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdOk_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.SetIndex(Me._cmdOk_0, CType(0, Short))
        Me._cmdOk_0.Location = New System.Drawing.Point(8, 100)
        Me._cmdOk_0.Name = "_cmdOk_0"
        Me._cmdOk_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdOk_0.Size = New System.Drawing.Size(77, 23)
        Me._cmdOk_0.TabIndex = 0
        Me._cmdOk_0.Text = "&Ok"
        Me._cmdOk_0.UseVisualStyleBackColor = False
        '
        'dlgZoom
        '
        Me.AcceptButton = Me._cmdOk_0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(258, 129)
        Me.ControlBox = False
        Me.Controls.Add(Me._cmdOk_1)
        Me.Controls.Add(Me.fraGroesse)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me._cmdOk_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(566, 116)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgZoom"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Representation size of Precedence Graph"
        Me.fraGroesse.ResumeLayout(False)
        Me.fraGroesse.PerformLayout()
        CType(Me.cmdOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
