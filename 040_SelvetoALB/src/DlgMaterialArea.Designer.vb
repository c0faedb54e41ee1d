<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgMaterialArea
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        IsInitializing = True 'MUSS bei TWINSystem als ERSTE Anweisung im NEW stehen
        InitializeComponent()
        IsInitializing = False
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents btnAbbruch As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents framePartInfo As System.Windows.Forms.GroupBox
    Public WithEvents frameShelfInfo As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.framePartInfo = New System.Windows.Forms.GroupBox
        Me.lvContainer = New System.Windows.Forms.ListView
        Me.frameShelfInfo = New System.Windows.Forms.GroupBox
        Me.lvShelfList = New System.Windows.Forms.ListView
        Me.OCorMAbtn = New System.Windows.Forms.Button
        Me.framePartInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAbbruch
        '
        Me.btnAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.btnAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAbbruch.Location = New System.Drawing.Point(912, 520)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAbbruch.Size = New System.Drawing.Size(73, 25)
        Me.btnAbbruch.TabIndex = 2
        Me.btnAbbruch.Text = "&Cancel"
        Me.btnAbbruch.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(824, 520)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(73, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'framePartInfo
        '
        Me.framePartInfo.BackColor = System.Drawing.SystemColors.Control
        Me.framePartInfo.Controls.Add(Me.lvContainer)
        Me.framePartInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framePartInfo.Location = New System.Drawing.Point(8, 8)
        Me.framePartInfo.Name = "framePartInfo"
        Me.framePartInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framePartInfo.Size = New System.Drawing.Size(977, 241)
        Me.framePartInfo.TabIndex = 4
        Me.framePartInfo.TabStop = False
        Me.framePartInfo.Text = "Part Information"
        '
        'lvContainer
        '
        Me.lvContainer.Location = New System.Drawing.Point(8, 20)
        Me.lvContainer.Name = "lvContainer"
        Me.lvContainer.Size = New System.Drawing.Size(961, 210)
        Me.lvContainer.TabIndex = 0
        Me.lvContainer.UseCompatibleStateImageBehavior = False
        '
        'frameShelfInfo
        '
        Me.frameShelfInfo.BackColor = System.Drawing.SystemColors.Control
        Me.frameShelfInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameShelfInfo.Location = New System.Drawing.Point(8, 264)
        Me.frameShelfInfo.Name = "frameShelfInfo"
        Me.frameShelfInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameShelfInfo.Size = New System.Drawing.Size(977, 241)
        Me.frameShelfInfo.TabIndex = 5
        Me.frameShelfInfo.TabStop = False
        Me.frameShelfInfo.Text = "Shelf Information"
        '
        'lvShelfList
        '
        Me.lvShelfList.Location = New System.Drawing.Point(16, 285)
        Me.lvShelfList.Name = "lvShelfList"
        Me.lvShelfList.Size = New System.Drawing.Size(961, 210)
        Me.lvShelfList.TabIndex = 6
        Me.lvShelfList.UseCompatibleStateImageBehavior = False
        '
        'OCorMAbtn
        '
        Me.OCorMAbtn.Location = New System.Drawing.Point(25, 519)
        Me.OCorMAbtn.Name = "OCorMAbtn"
        Me.OCorMAbtn.Size = New System.Drawing.Size(191, 30)
        Me.OCorMAbtn.TabIndex = 7
        Me.OCorMAbtn.Text = "Outside Corner Information"
        Me.OCorMAbtn.UseVisualStyleBackColor = True
        '
        'dlgMaterialArea
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnAbbruch
        Me.ClientSize = New System.Drawing.Size(996, 554)
        Me.Controls.Add(Me.OCorMAbtn)
        Me.Controls.Add(Me.lvShelfList)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.framePartInfo)
        Me.Controls.Add(Me.frameShelfInfo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMaterialArea"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Material Area Properties of"
        Me.framePartInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvContainer As System.Windows.Forms.ListView
    Friend WithEvents lvShelfList As System.Windows.Forms.ListView
    Friend WithEvents OCorMAbtn As System.Windows.Forms.Button 'OutsideCornerButton

#End Region
End Class
