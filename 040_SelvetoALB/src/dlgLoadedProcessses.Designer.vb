<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLoadedProcessses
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents btnDetails As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdAbbruch As System.Windows.Forms.Button
    Public WithEvents InfoText As System.Windows.Forms.Label
    Public WithEvents LabelUpd As System.Windows.Forms.Label
    Public WithEvents LabelRelUpd As System.Windows.Forms.Label
    Public WithEvents LabelDel As System.Windows.Forms.Label
    Public WithEvents LabelNew As System.Windows.Forms.Label
    Public WithEvents SummaryDel As System.Windows.Forms.Label
    Public WithEvents SummaryRelUpd As System.Windows.Forms.Label
    Public WithEvents SummryUpd As System.Windows.Forms.Label
    Public WithEvents SummaryNew As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Me.InfoText = New System.Windows.Forms.Label()
        Me.LabelUpd = New System.Windows.Forms.Label()
        Me.LabelRelUpd = New System.Windows.Forms.Label()
        Me.LabelDel = New System.Windows.Forms.Label()
        Me.LabelNew = New System.Windows.Forms.Label()
        Me.SummaryDel = New System.Windows.Forms.Label()
        Me.SummaryRelUpd = New System.Windows.Forms.Label()
        Me.SummryUpd = New System.Windows.Forms.Label()
        Me.SummaryNew = New System.Windows.Forms.Label()
        Me.lvNewProc = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'btnDetails
        '
        Me.btnDetails.BackColor = System.Drawing.SystemColors.Control
        Me.btnDetails.CausesValidation = False
        Me.btnDetails.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDetails.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDetails.Location = New System.Drawing.Point(8, 80)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDetails.Size = New System.Drawing.Size(237, 25)
        Me.btnDetails.TabIndex = 3
        Me.btnDetails.Text = "Details >>"
        Me.ToolTip1.SetToolTip(Me.btnDetails, "Shows more details of the processes changed.")
        Me.btnDetails.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(16, 296)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(77, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbbruch.Location = New System.Drawing.Point(176, 296)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbbruch.Size = New System.Drawing.Size(77, 25)
        Me.cmdAbbruch.TabIndex = 2
        Me.cmdAbbruch.Text = "&Cancel"
        Me.cmdAbbruch.UseVisualStyleBackColor = False
        '
        'InfoText
        '
        Me.InfoText.BackColor = System.Drawing.SystemColors.Control
        Me.InfoText.Cursor = System.Windows.Forms.Cursors.Default
        Me.InfoText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InfoText.Location = New System.Drawing.Point(8, 24)
        Me.InfoText.Name = "InfoText"
        Me.InfoText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InfoText.Size = New System.Drawing.Size(241, 49)
        Me.InfoText.TabIndex = 4
        Me.InfoText.Tag = "false"
        Me.InfoText.Text = "The processes have been reloaded."
        '
        'LabelUpd
        '
        Me.LabelUpd.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUpd.Location = New System.Drawing.Point(48, 208)
        Me.LabelUpd.Name = "LabelUpd"
        Me.LabelUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUpd.Size = New System.Drawing.Size(185, 25)
        Me.LabelUpd.TabIndex = 10
        Me.LabelUpd.Text = "Process(es) changed"
        '
        'LabelRelUpd
        '
        Me.LabelRelUpd.BackColor = System.Drawing.SystemColors.Control
        Me.LabelRelUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelRelUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelRelUpd.Location = New System.Drawing.Point(48, 256)
        Me.LabelRelUpd.Name = "LabelRelUpd"
        Me.LabelRelUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelRelUpd.Size = New System.Drawing.Size(225, 25)
        Me.LabelRelUpd.TabIndex = 12
        Me.LabelRelUpd.Text = "Process(es) with changed relations"
        '
        'LabelDel
        '
        Me.LabelDel.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDel.Location = New System.Drawing.Point(48, 160)
        Me.LabelDel.Name = "LabelDel"
        Me.LabelDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDel.Size = New System.Drawing.Size(185, 25)
        Me.LabelDel.TabIndex = 8
        Me.LabelDel.Text = "Process(es) deleted"
        '
        'LabelNew
        '
        Me.LabelNew.BackColor = System.Drawing.SystemColors.Control
        Me.LabelNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelNew.Location = New System.Drawing.Point(48, 112)
        Me.LabelNew.Name = "LabelNew"
        Me.LabelNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelNew.Size = New System.Drawing.Size(185, 25)
        Me.LabelNew.TabIndex = 6
        Me.LabelNew.Text = "Process(es) new"
        '
        'SummaryDel
        '
        Me.SummaryDel.BackColor = System.Drawing.SystemColors.Control
        Me.SummaryDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SummaryDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SummaryDel.Location = New System.Drawing.Point(8, 160)
        Me.SummaryDel.Name = "SummaryDel"
        Me.SummaryDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SummaryDel.Size = New System.Drawing.Size(27, 25)
        Me.SummaryDel.TabIndex = 7
        Me.SummaryDel.Text = "5"
        Me.SummaryDel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SummaryRelUpd
        '
        Me.SummaryRelUpd.BackColor = System.Drawing.SystemColors.Control
        Me.SummaryRelUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.SummaryRelUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SummaryRelUpd.Location = New System.Drawing.Point(8, 256)
        Me.SummaryRelUpd.Name = "SummaryRelUpd"
        Me.SummaryRelUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SummaryRelUpd.Size = New System.Drawing.Size(27, 25)
        Me.SummaryRelUpd.TabIndex = 11
        Me.SummaryRelUpd.Text = "1200"
        Me.SummaryRelUpd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SummryUpd
        '
        Me.SummryUpd.BackColor = System.Drawing.SystemColors.Control
        Me.SummryUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.SummryUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SummryUpd.Location = New System.Drawing.Point(8, 208)
        Me.SummryUpd.Name = "SummryUpd"
        Me.SummryUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SummryUpd.Size = New System.Drawing.Size(27, 25)
        Me.SummryUpd.TabIndex = 9
        Me.SummryUpd.Text = "23"
        Me.SummryUpd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SummaryNew
        '
        Me.SummaryNew.BackColor = System.Drawing.SystemColors.Control
        Me.SummaryNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.SummaryNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SummaryNew.Location = New System.Drawing.Point(8, 112)
        Me.SummaryNew.Name = "SummaryNew"
        Me.SummaryNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SummaryNew.Size = New System.Drawing.Size(27, 25)
        Me.SummaryNew.TabIndex = 5
        Me.SummaryNew.Text = " 5"
        Me.SummaryNew.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lvNewProc
        '
        Me.lvNewProc.Location = New System.Drawing.Point(284, 12)
        Me.lvNewProc.Name = "lvNewProc"
        Me.lvNewProc.Size = New System.Drawing.Size(684, 153)
        Me.lvNewProc.TabIndex = 14
        Me.lvNewProc.UseCompatibleStateImageBehavior = False
        '
        'dlgLoadedProcessses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(980, 336)
        Me.Controls.Add(Me.lvNewProc)
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.InfoText)
        Me.Controls.Add(Me.LabelUpd)
        Me.Controls.Add(Me.LabelRelUpd)
        Me.Controls.Add(Me.LabelDel)
        Me.Controls.Add(Me.LabelNew)
        Me.Controls.Add(Me.SummaryDel)
        Me.Controls.Add(Me.SummaryRelUpd)
        Me.Controls.Add(Me.SummryUpd)
        Me.Controls.Add(Me.SummaryNew)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(203, 30)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgLoadedProcessses"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Reload processes - Changes"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvNewProc As System.Windows.Forms.ListView
#End Region
End Class
