<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgKapacityOverflow
#Region "Windows-Form-Designer generierter Code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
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
	Public WithEvents _txtNeu_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtNeu_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtNeu_0 As System.Windows.Forms.TextBox
	Public WithEvents lblNeu As System.Windows.Forms.Label
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents _Label6_1 As System.Windows.Forms.Label
	Public WithEvents _Label5_1 As System.Windows.Forms.Label
	Public WithEvents _Label20_1 As System.Windows.Forms.Label
	Public WithEvents fraStaNeu As System.Windows.Forms.GroupBox
	Public WithEvents _txtAlt_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtAlt_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtAlt_0 As System.Windows.Forms.TextBox
	Public WithEvents lblALt As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Image3 As System.Windows.Forms.PictureBox
	Public WithEvents fraStaAlt As System.Windows.Forms.GroupBox
	Public WithEvents cmdNo As System.Windows.Forms.Button
    Public WithEvents cmdYes As System.Windows.Forms.Button
	Public WithEvents lblText As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label20 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label5 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label6 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents txtAlt As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtNeu As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'HINWEIS:  Die folgende Prozedur ist für den Windows Form-Designer erforderlich
	'Kann mit dem Windows Form-Designer modifiziert werden.
	'Die Verwendung des Code-Editors zur Bearbeitung ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgKapacityOverflow))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraStaNeu = New System.Windows.Forms.GroupBox
        Me._txtNeu_2 = New System.Windows.Forms.TextBox
        Me._txtNeu_1 = New System.Windows.Forms.TextBox
        Me._txtNeu_0 = New System.Windows.Forms.TextBox
        Me.lblNeu = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me._Label6_1 = New System.Windows.Forms.Label
        Me._Label5_1 = New System.Windows.Forms.Label
        Me._Label20_1 = New System.Windows.Forms.Label
        Me.fraStaAlt = New System.Windows.Forms.GroupBox
        Me._txtAlt_2 = New System.Windows.Forms.TextBox
        Me._txtAlt_1 = New System.Windows.Forms.TextBox
        Me._txtAlt_0 = New System.Windows.Forms.TextBox
        Me.lblALt = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Image3 = New System.Windows.Forms.PictureBox
        Me.cmdNo = New System.Windows.Forms.Button
        Me.cmdYes = New System.Windows.Forms.Button
        Me.lblText = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label20 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label5 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label6 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.txtAlt = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.txtNeu = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.fraStaNeu.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraStaAlt.SuspendLayout()
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAlt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNeu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraStaNeu
        '
        Me.fraStaNeu.BackColor = System.Drawing.SystemColors.Control
        Me.fraStaNeu.Controls.Add(Me._txtNeu_2)
        Me.fraStaNeu.Controls.Add(Me._txtNeu_1)
        Me.fraStaNeu.Controls.Add(Me._txtNeu_0)
        Me.fraStaNeu.Controls.Add(Me.lblNeu)
        Me.fraStaNeu.Controls.Add(Me.Image1)
        Me.fraStaNeu.Controls.Add(Me._Label6_1)
        Me.fraStaNeu.Controls.Add(Me._Label5_1)
        Me.fraStaNeu.Controls.Add(Me._Label20_1)
        Me.fraStaNeu.ForeColor = System.Drawing.Color.Black
        Me.fraStaNeu.Location = New System.Drawing.Point(160, 48)
        Me.fraStaNeu.Name = "fraStaNeu"
        Me.fraStaNeu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStaNeu.Size = New System.Drawing.Size(129, 193)
        Me.fraStaNeu.TabIndex = 15
        Me.fraStaNeu.TabStop = False
        Me.fraStaNeu.Text = "Target Station"
        '
        '_txtNeu_2
        '
        Me._txtNeu_2.AcceptsReturn = True
        Me._txtNeu_2.BackColor = System.Drawing.SystemColors.Control
        Me._txtNeu_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtNeu_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNeu.SetIndex(Me._txtNeu_2, CType(2, Short))
        Me._txtNeu_2.Location = New System.Drawing.Point(56, 100)
        Me._txtNeu_2.MaxLength = 0
        Me._txtNeu_2.Multiline = True
        Me._txtNeu_2.Name = "_txtNeu_2"
        Me._txtNeu_2.ReadOnly = True
        Me._txtNeu_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtNeu_2.Size = New System.Drawing.Size(41, 19)
        Me._txtNeu_2.TabIndex = 7
        Me._txtNeu_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtNeu_1
        '
        Me._txtNeu_1.AcceptsReturn = True
        Me._txtNeu_1.BackColor = System.Drawing.SystemColors.Control
        Me._txtNeu_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtNeu_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNeu.SetIndex(Me._txtNeu_1, CType(1, Short))
        Me._txtNeu_1.Location = New System.Drawing.Point(56, 64)
        Me._txtNeu_1.MaxLength = 0
        Me._txtNeu_1.Multiline = True
        Me._txtNeu_1.Name = "_txtNeu_1"
        Me._txtNeu_1.ReadOnly = True
        Me._txtNeu_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtNeu_1.Size = New System.Drawing.Size(41, 19)
        Me._txtNeu_1.TabIndex = 6
        Me._txtNeu_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtNeu_0
        '
        Me._txtNeu_0.AcceptsReturn = True
        Me._txtNeu_0.BackColor = System.Drawing.SystemColors.Control
        Me._txtNeu_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtNeu_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNeu.SetIndex(Me._txtNeu_0, CType(0, Short))
        Me._txtNeu_0.Location = New System.Drawing.Point(56, 24)
        Me._txtNeu_0.MaxLength = 0
        Me._txtNeu_0.Multiline = True
        Me._txtNeu_0.Name = "_txtNeu_0"
        Me._txtNeu_0.ReadOnly = True
        Me._txtNeu_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtNeu_0.Size = New System.Drawing.Size(41, 19)
        Me._txtNeu_0.TabIndex = 5
        Me._txtNeu_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNeu
        '
        Me.lblNeu.BackColor = System.Drawing.Color.Yellow
        Me.lblNeu.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNeu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNeu.Location = New System.Drawing.Point(48, 144)
        Me.lblNeu.Name = "lblNeu"
        Me.lblNeu.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNeu.Size = New System.Drawing.Size(20, 17)
        Me.lblNeu.TabIndex = 19
        Me.lblNeu.Text = "Label2"
        Me.lblNeu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(40, 128)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(54, 55)
        Me.Image1.TabIndex = 20
        Me.Image1.TabStop = False
        '
        '_Label6_1
        '
        Me._Label6_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label6_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label6_1.ForeColor = System.Drawing.Color.Black
        Me.Label6.SetIndex(Me._Label6_1, CType(1, Short))
        Me._Label6_1.Location = New System.Drawing.Point(16, 104)
        Me._Label6_1.Name = "_Label6_1"
        Me._Label6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label6_1.Size = New System.Drawing.Size(25, 17)
        Me._Label6_1.TabIndex = 18
        Me._Label6_1.Text = "left"
        '
        '_Label5_1
        '
        Me._Label5_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label5_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label5_1.ForeColor = System.Drawing.Color.Black
        Me.Label5.SetIndex(Me._Label5_1, CType(1, Short))
        Me._Label5_1.Location = New System.Drawing.Point(16, 64)
        Me._Label5_1.Name = "_Label5_1"
        Me._Label5_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label5_1.Size = New System.Drawing.Size(33, 17)
        Me._Label5_1.TabIndex = 17
        Me._Label5_1.Text = "center"
        '
        '_Label20_1
        '
        Me._Label20_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label20_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label20_1.ForeColor = System.Drawing.Color.Black
        Me.Label20.SetIndex(Me._Label20_1, CType(1, Short))
        Me._Label20_1.Location = New System.Drawing.Point(16, 24)
        Me._Label20_1.Name = "_Label20_1"
        Me._Label20_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label20_1.Size = New System.Drawing.Size(41, 17)
        Me._Label20_1.TabIndex = 16
        Me._Label20_1.Text = "right"
        '
        'fraStaAlt
        '
        Me.fraStaAlt.BackColor = System.Drawing.SystemColors.Control
        Me.fraStaAlt.Controls.Add(Me._txtAlt_2)
        Me.fraStaAlt.Controls.Add(Me._txtAlt_1)
        Me.fraStaAlt.Controls.Add(Me._txtAlt_0)
        Me.fraStaAlt.Controls.Add(Me.lblALt)
        Me.fraStaAlt.Controls.Add(Me.Label3)
        Me.fraStaAlt.Controls.Add(Me.Label2)
        Me.fraStaAlt.Controls.Add(Me.Label1)
        Me.fraStaAlt.Controls.Add(Me.Image3)
        Me.fraStaAlt.ForeColor = System.Drawing.Color.Black
        Me.fraStaAlt.Location = New System.Drawing.Point(12, 52)
        Me.fraStaAlt.Name = "fraStaAlt"
        Me.fraStaAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStaAlt.Size = New System.Drawing.Size(129, 193)
        Me.fraStaAlt.TabIndex = 9
        Me.fraStaAlt.TabStop = False
        Me.fraStaAlt.Text = "Previous station"
        '
        '_txtAlt_2
        '
        Me._txtAlt_2.AcceptsReturn = True
        Me._txtAlt_2.BackColor = System.Drawing.SystemColors.Control
        Me._txtAlt_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtAlt_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlt.SetIndex(Me._txtAlt_2, CType(2, Short))
        Me._txtAlt_2.Location = New System.Drawing.Point(56, 104)
        Me._txtAlt_2.MaxLength = 0
        Me._txtAlt_2.Multiline = True
        Me._txtAlt_2.Name = "_txtAlt_2"
        Me._txtAlt_2.ReadOnly = True
        Me._txtAlt_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtAlt_2.Size = New System.Drawing.Size(41, 19)
        Me._txtAlt_2.TabIndex = 4
        Me._txtAlt_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtAlt_1
        '
        Me._txtAlt_1.AcceptsReturn = True
        Me._txtAlt_1.BackColor = System.Drawing.SystemColors.Control
        Me._txtAlt_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtAlt_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlt.SetIndex(Me._txtAlt_1, CType(1, Short))
        Me._txtAlt_1.Location = New System.Drawing.Point(56, 64)
        Me._txtAlt_1.MaxLength = 0
        Me._txtAlt_1.Multiline = True
        Me._txtAlt_1.Name = "_txtAlt_1"
        Me._txtAlt_1.ReadOnly = True
        Me._txtAlt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtAlt_1.Size = New System.Drawing.Size(41, 19)
        Me._txtAlt_1.TabIndex = 3
        Me._txtAlt_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtAlt_0
        '
        Me._txtAlt_0.AcceptsReturn = True
        Me._txtAlt_0.BackColor = System.Drawing.SystemColors.Control
        Me._txtAlt_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtAlt_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlt.SetIndex(Me._txtAlt_0, CType(0, Short))
        Me._txtAlt_0.Location = New System.Drawing.Point(56, 24)
        Me._txtAlt_0.MaxLength = 0
        Me._txtAlt_0.Multiline = True
        Me._txtAlt_0.Name = "_txtAlt_0"
        Me._txtAlt_0.ReadOnly = True
        Me._txtAlt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtAlt_0.Size = New System.Drawing.Size(41, 19)
        Me._txtAlt_0.TabIndex = 2
        Me._txtAlt_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblALt
        '
        Me.lblALt.BackColor = System.Drawing.Color.Yellow
        Me.lblALt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblALt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblALt.Location = New System.Drawing.Point(48, 144)
        Me.lblALt.Name = "lblALt"
        Me.lblALt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblALt.Size = New System.Drawing.Size(20, 17)
        Me.lblALt.TabIndex = 14
        Me.lblALt.Text = "Label7"
        Me.lblALt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(16, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(25, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "left"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(33, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "center"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(41, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "right"
        '
        'Image3
        '
        Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
        Me.Image3.Location = New System.Drawing.Point(40, 128)
        Me.Image3.Name = "Image3"
        Me.Image3.Size = New System.Drawing.Size(54, 55)
        Me.Image3.TabIndex = 15
        Me.Image3.TabStop = False
        '
        'cmdNo
        '
        Me.cmdNo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNo.Location = New System.Drawing.Point(212, 288)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNo.Size = New System.Drawing.Size(77, 25)
        Me.cmdNo.TabIndex = 1
        Me.cmdNo.Text = "No"
        Me.cmdNo.UseVisualStyleBackColor = False
        '
        'cmdYes
        '
        Me.cmdYes.BackColor = System.Drawing.SystemColors.Control
        Me.cmdYes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdYes.Location = New System.Drawing.Point(128, 288)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdYes.Size = New System.Drawing.Size(77, 25)
        Me.cmdYes.TabIndex = 0
        Me.cmdYes.Text = "Yes"
        Me.cmdYes.UseVisualStyleBackColor = False
        '
        'lblText
        '
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText.ForeColor = System.Drawing.Color.Black
        Me.lblText.Location = New System.Drawing.Point(4, 8)
        Me.lblText.Name = "lblText"
        Me.lblText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText.Size = New System.Drawing.Size(297, 17)
        Me.lblText.TabIndex = 13
        Me.lblText.Text = "This transaction requires the following capacity adjustments:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(8, 256)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(230, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Do you want to execute the shift?"
        '
        'dlgKapacityOverflow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdNo
        Me.ClientSize = New System.Drawing.Size(300, 319)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraStaNeu)
        Me.Controls.Add(Me.fraStaAlt)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.Label4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(359, 511)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgKapacityOverflow"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Capacity Overflow"
        Me.fraStaNeu.ResumeLayout(False)
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraStaAlt.ResumeLayout(False)
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAlt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNeu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
