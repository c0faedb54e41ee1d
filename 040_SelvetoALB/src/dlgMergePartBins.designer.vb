<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMergePartBins
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbStation = New System.Windows.Forms.ComboBox
        Me.cmbDetails = New System.Windows.Forms.ComboBox
        Me.btnMergeConts = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Merge In:"
        '
        'cmbStation
        '
        Me.cmbStation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStation.Location = New System.Drawing.Point(107, 18)
        Me.cmbStation.MaxDropDownItems = 50
        Me.cmbStation.Name = "cmbStation"
        Me.cmbStation.Size = New System.Drawing.Size(205, 21)
        Me.cmbStation.TabIndex = 2
        '
        'cmbDetails
        '
        Me.cmbDetails.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDetails.Location = New System.Drawing.Point(107, 49)
        Me.cmbDetails.Name = "cmbDetails"
        Me.cmbDetails.Size = New System.Drawing.Size(205, 21)
        Me.cmbDetails.TabIndex = 3
        '
        'btnMergeConts
        '
        Me.btnMergeConts.Location = New System.Drawing.Point(336, 20)
        Me.btnMergeConts.Name = "btnMergeConts"
        Me.btnMergeConts.Size = New System.Drawing.Size(123, 22)
        Me.btnMergeConts.TabIndex = 4
        Me.btnMergeConts.Text = "Merge"
        Me.btnMergeConts.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(391, 52)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Close"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbDetails)
        Me.GroupBox1.Controls.Add(Me.cmbStation)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 81)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Merge of Partbins"
        '
        'dlgMergePartBins
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 92)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.btnMergeConts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMergePartBins"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Merge Part Bins"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbStation As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDetails As System.Windows.Forms.ComboBox
    Friend WithEvents btnMergeConts As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
