<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWalkway2D
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		Me.MdiParent = oCApp.frmmain
	End Sub
	
	Dim IsInitializing As Boolean
	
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


    Public WithEvents imgWalkwayButtons As System.Windows.Forms.ImageList
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cmdStep As System.Windows.Forms.Button
    Public WithEvents cmbWP As System.Windows.Forms.ComboBox
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Public WithEvents cmdPause As System.Windows.Forms.Button
    Public WithEvents cmdStart As System.Windows.Forms.Button
    Public WithEvents lblProcessName As System.Windows.Forms.Label
    Public WithEvents lblProcNumText As System.Windows.Forms.Label
    Public WithEvents lblProcStepNum As System.Windows.Forms.Label
    Public WithEvents lblGesamtzeit As System.Windows.Forms.Label
    Public WithEvents lblArbeitsplatz As System.Windows.Forms.Label
    Public WithEvents lblLaufwege As System.Windows.Forms.Label
    Public WithEvents picSTALeiste As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWalkway2D))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdStep = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdPause = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.lblGesamtzeit = New System.Windows.Forms.Label
        Me.lblArbeitsplatz = New System.Windows.Forms.Label
        Me.lblProcNumText = New System.Windows.Forms.Label
        Me.lblProcesssPath = New System.Windows.Forms.Label
        Me.lblProcessName = New System.Windows.Forms.Label
        Me.imgWalkwayButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.picSTALeiste = New System.Windows.Forms.Panel
        Me.ProcessPathDistance = New System.Windows.Forms.Label
        Me.cmbWP = New System.Windows.Forms.ComboBox
        Me.lblProcStepNum = New System.Windows.Forms.Label
        Me.lblLaufwege = New System.Windows.Forms.Label
        Me.AddFlow = New Lassalle.Flow.AddFlow
        Me.picSTALeiste.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdStep
        '
        Me.cmdStep.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStep.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStep.Location = New System.Drawing.Point(304, 0)
        Me.cmdStep.Name = "cmdStep"
        Me.cmdStep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStep.Size = New System.Drawing.Size(25, 20)
        Me.cmdStep.TabIndex = 9
        Me.cmdStep.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdStep, "Next Process")
        Me.cmdStep.UseVisualStyleBackColor = False
        '
        'cmdStop
        '
        Me.cmdStop.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStop.Location = New System.Drawing.Point(280, 0)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStop.Size = New System.Drawing.Size(25, 20)
        Me.cmdStop.TabIndex = 4
        Me.cmdStop.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdStop, "Stop Animation")
        Me.cmdStop.UseVisualStyleBackColor = False
        '
        'cmdPause
        '
        Me.cmdPause.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPause.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPause.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPause.Location = New System.Drawing.Point(256, 0)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPause.Size = New System.Drawing.Size(25, 20)
        Me.cmdPause.TabIndex = 3
        Me.cmdPause.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdPause, "Pause Animation")
        Me.cmdPause.UseVisualStyleBackColor = False
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStart.Location = New System.Drawing.Point(232, 0)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStart.Size = New System.Drawing.Size(25, 20)
        Me.cmdStart.TabIndex = 2
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdStart, "Start Animation")
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'lblGesamtzeit
        '
        Me.lblGesamtzeit.BackColor = System.Drawing.Color.Transparent
        Me.lblGesamtzeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGesamtzeit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGesamtzeit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGesamtzeit.Location = New System.Drawing.Point(994, 0)
        Me.lblGesamtzeit.Name = "lblGesamtzeit"
        Me.lblGesamtzeit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGesamtzeit.Size = New System.Drawing.Size(67, 20)
        Me.lblGesamtzeit.TabIndex = 5
        Me.lblGesamtzeit.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ToolTip1.SetToolTip(Me.lblGesamtzeit, "Total Walkway [m]")
        '
        'lblArbeitsplatz
        '
        Me.lblArbeitsplatz.AutoSize = True
        Me.lblArbeitsplatz.BackColor = System.Drawing.SystemColors.Control
        Me.lblArbeitsplatz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArbeitsplatz.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArbeitsplatz.Location = New System.Drawing.Point(8, 4)
        Me.lblArbeitsplatz.Name = "lblArbeitsplatz"
        Me.lblArbeitsplatz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArbeitsplatz.Size = New System.Drawing.Size(62, 13)
        Me.lblArbeitsplatz.TabIndex = 8
        Me.lblArbeitsplatz.Text = "Workplace:"
        Me.lblArbeitsplatz.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblArbeitsplatz, "Choose workplace")
        '
        'lblProcNumText
        '
        Me.lblProcNumText.AutoSize = True
        Me.lblProcNumText.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcNumText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcNumText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcNumText.Location = New System.Drawing.Point(384, 4)
        Me.lblProcNumText.Name = "lblProcNumText"
        Me.lblProcNumText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcNumText.Size = New System.Drawing.Size(85, 13)
        Me.lblProcNumText.TabIndex = 11
        Me.lblProcNumText.Text = "Current Process:"
        Me.lblProcNumText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblProcNumText, "The name of the current process in the simulation")
        '
        'lblProcesssPath
        '
        Me.lblProcesssPath.BackColor = System.Drawing.Color.Transparent
        Me.lblProcesssPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcesssPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcesssPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcesssPath.Location = New System.Drawing.Point(1205, 1)
        Me.lblProcesssPath.Name = "lblProcesssPath"
        Me.lblProcesssPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcesssPath.Size = New System.Drawing.Size(67, 20)
        Me.lblProcesssPath.TabIndex = 17
        Me.lblProcesssPath.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ToolTip1.SetToolTip(Me.lblProcesssPath, "Process Path Distance [m]")
        '
        'lblProcessName
        '
        Me.lblProcessName.AutoEllipsis = True
        Me.lblProcessName.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcessName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcessName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcessName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcessName.Location = New System.Drawing.Point(480, 0)
        Me.lblProcessName.Name = "lblProcessName"
        Me.lblProcessName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcessName.Size = New System.Drawing.Size(404, 20)
        Me.lblProcessName.TabIndex = 12
        Me.lblProcessName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'imgWalkwayButtons
        '
        Me.imgWalkwayButtons.ImageStream = CType(resources.GetObject("imgWalkwayButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgWalkwayButtons.TransparentColor = System.Drawing.Color.Black
        Me.imgWalkwayButtons.Images.SetKeyName(0, "")
        Me.imgWalkwayButtons.Images.SetKeyName(1, "pause_aktiv.bmp")
        Me.imgWalkwayButtons.Images.SetKeyName(2, "")
        Me.imgWalkwayButtons.Images.SetKeyName(3, "")
        Me.imgWalkwayButtons.Images.SetKeyName(4, "")
        Me.imgWalkwayButtons.Images.SetKeyName(5, "")
        Me.imgWalkwayButtons.Images.SetKeyName(6, "")
        Me.imgWalkwayButtons.Images.SetKeyName(7, "")
        Me.imgWalkwayButtons.Images.SetKeyName(8, "")
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'picSTALeiste
        '
        Me.picSTALeiste.BackColor = System.Drawing.SystemColors.Control
        Me.picSTALeiste.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picSTALeiste.Controls.Add(Me.lblProcesssPath)
        Me.picSTALeiste.Controls.Add(Me.cmdStep)
        Me.picSTALeiste.Controls.Add(Me.ProcessPathDistance)
        Me.picSTALeiste.Controls.Add(Me.cmbWP)
        Me.picSTALeiste.Controls.Add(Me.cmdStop)
        Me.picSTALeiste.Controls.Add(Me.cmdPause)
        Me.picSTALeiste.Controls.Add(Me.cmdStart)
        Me.picSTALeiste.Controls.Add(Me.lblProcessName)
        Me.picSTALeiste.Controls.Add(Me.lblProcNumText)
        Me.picSTALeiste.Controls.Add(Me.lblProcStepNum)
        Me.picSTALeiste.Controls.Add(Me.lblGesamtzeit)
        Me.picSTALeiste.Controls.Add(Me.lblArbeitsplatz)
        Me.picSTALeiste.Controls.Add(Me.lblLaufwege)
        Me.picSTALeiste.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSTALeiste.Dock = System.Windows.Forms.DockStyle.Top
        Me.picSTALeiste.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picSTALeiste.Location = New System.Drawing.Point(0, 0)
        Me.picSTALeiste.Name = "picSTALeiste"
        Me.picSTALeiste.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSTALeiste.Size = New System.Drawing.Size(1279, 26)
        Me.picSTALeiste.TabIndex = 6
        Me.picSTALeiste.TabStop = True
        '
        'ProcessPathDistance
        '
        Me.ProcessPathDistance.AutoSize = True
        Me.ProcessPathDistance.BackColor = System.Drawing.SystemColors.Control
        Me.ProcessPathDistance.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProcessPathDistance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProcessPathDistance.Location = New System.Drawing.Point(1069, 5)
        Me.ProcessPathDistance.Name = "ProcessPathDistance"
        Me.ProcessPathDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProcessPathDistance.Size = New System.Drawing.Size(135, 13)
        Me.ProcessPathDistance.TabIndex = 18
        Me.ProcessPathDistance.Text = "Process Path Distance [m]:"
        Me.ProcessPathDistance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbWP
        '
        Me.cmbWP.BackColor = System.Drawing.SystemColors.Window
        Me.cmbWP.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbWP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbWP.Location = New System.Drawing.Point(72, 0)
        Me.cmbWP.Name = "cmbWP"
        Me.cmbWP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbWP.Size = New System.Drawing.Size(153, 21)
        Me.cmbWP.TabIndex = 1
        '
        'lblProcStepNum
        '
        Me.lblProcStepNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcStepNum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcStepNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcStepNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcStepNum.Location = New System.Drawing.Point(336, 0)
        Me.lblProcStepNum.Name = "lblProcStepNum"
        Me.lblProcStepNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcStepNum.Size = New System.Drawing.Size(41, 20)
        Me.lblProcStepNum.TabIndex = 10
        Me.lblProcStepNum.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLaufwege
        '
        Me.lblLaufwege.AutoSize = True
        Me.lblLaufwege.BackColor = System.Drawing.SystemColors.Control
        Me.lblLaufwege.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLaufwege.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLaufwege.Location = New System.Drawing.Point(890, 4)
        Me.lblLaufwege.Name = "lblLaufwege"
        Me.lblLaufwege.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLaufwege.Size = New System.Drawing.Size(98, 13)
        Me.lblLaufwege.TabIndex = 7
        Me.lblLaufwege.Text = "Total Walkway [m]:"
        Me.lblLaufwege.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AddFlow
        '
        Me.AddFlow.AutoScroll = True
        Me.AddFlow.AutoScrollMinSize = New System.Drawing.Size(160, 140)
        Me.AddFlow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AddFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFlow.Location = New System.Drawing.Point(0, 26)
        Me.AddFlow.Name = "AddFlow"
        Me.AddFlow.ScrollbarsDisplayMode = CType(1, Lassalle.Flow.ScrollbarsDisplayMode)
        Me.AddFlow.Size = New System.Drawing.Size(1279, 465)
        Me.AddFlow.TabIndex = 0
        '
        'frmWalkway2D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1279, 491)
        Me.Controls.Add(Me.AddFlow)
        Me.Controls.Add(Me.picSTALeiste)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(261, 460)
        Me.Name = "frmWalkway2D"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.picSTALeiste.ResumeLayout(False)
        Me.picSTALeiste.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lblProcesssPath As System.Windows.Forms.Label
    Public WithEvents ProcessPathDistance As System.Windows.Forms.Label
    Public WithEvents AddFlow As Lassalle.Flow.AddFlow
#End Region 
End Class
