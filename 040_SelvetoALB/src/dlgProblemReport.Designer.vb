<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgProblemReport
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgProblemReport))
        Me.DialogTableLayout = New System.Windows.Forms.TableLayoutPanel
        Me.txtDetails = New System.Windows.Forms.TextBox
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.ButtonsFlowPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.btnDetails = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.DialogTableLayout.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonsFlowPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DialogTableLayout
        '
        Me.DialogTableLayout.ColumnCount = 2
        Me.DialogTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.DialogTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DialogTableLayout.Controls.Add(Me.txtDetails, 0, 2)
        Me.DialogTableLayout.Controls.Add(Me.picIcon, 0, 0)
        Me.DialogTableLayout.Controls.Add(Me.ButtonsFlowPanel, 0, 1)
        Me.DialogTableLayout.Controls.Add(Me.lblMessage, 1, 0)
        Me.DialogTableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DialogTableLayout.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.DialogTableLayout.Location = New System.Drawing.Point(0, 0)
        Me.DialogTableLayout.Name = "DialogTableLayout"
        Me.DialogTableLayout.RowCount = 3
        Me.DialogTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DialogTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.DialogTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DialogTableLayout.Size = New System.Drawing.Size(394, 262)
        Me.DialogTableLayout.TabIndex = 6
        '
        'txtDetails
        '
        Me.DialogTableLayout.SetColumnSpan(Me.txtDetails, 2)
        Me.txtDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDetails.Location = New System.Drawing.Point(3, 113)
        Me.txtDetails.Multiline = True
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ReadOnly = True
        Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDetails.Size = New System.Drawing.Size(388, 146)
        Me.txtDetails.TabIndex = 5
        Me.txtDetails.Text = "Problem Details"
        Me.txtDetails.WordWrap = False
        '
        'picIcon
        '
        Me.picIcon.Image = CType(resources.GetObject("picIcon.Image"), System.Drawing.Image)
        Me.picIcon.Location = New System.Drawing.Point(3, 3)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.picIcon.Size = New System.Drawing.Size(64, 69)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 2
        Me.picIcon.TabStop = False
        '
        'ButtonsFlowPanel
        '
        Me.ButtonsFlowPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonsFlowPanel.AutoSize = True
        Me.DialogTableLayout.SetColumnSpan(Me.ButtonsFlowPanel, 2)
        Me.ButtonsFlowPanel.Controls.Add(Me.btnDetails)
        Me.ButtonsFlowPanel.Controls.Add(Me.btnOk)
        Me.ButtonsFlowPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonsFlowPanel.Location = New System.Drawing.Point(229, 78)
        Me.ButtonsFlowPanel.Name = "ButtonsFlowPanel"
        Me.ButtonsFlowPanel.Size = New System.Drawing.Size(162, 29)
        Me.ButtonsFlowPanel.TabIndex = 8
        Me.ButtonsFlowPanel.WrapContents = False
        '
        'btnDetails
        '
        Me.btnDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDetails.Location = New System.Drawing.Point(84, 3)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(75, 23)
        Me.btnDetails.TabIndex = 4
        Me.btnDetails.Text = "Details >>"
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(3, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Location = New System.Drawing.Point(73, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.lblMessage.Size = New System.Drawing.Size(318, 75)
        Me.lblMessage.TabIndex = 9
        Me.lblMessage.Text = "Problem Message"
        '
        'dlgProblemReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(394, 262)
        Me.Controls.Add(Me.DialogTableLayout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgProblemReport"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Problem Title"
        Me.DialogTableLayout.ResumeLayout(False)
        Me.DialogTableLayout.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonsFlowPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents DialogTableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents ButtonsFlowPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
