<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLoadProductVariant
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents _btnQuit_1 As System.Windows.Forms.Button
    Public WithEvents _btnOK_0 As System.Windows.Forms.Button
    Public WithEvents lblAdd As System.Windows.Forms.Label
    Public WithEvents lblAssigned As System.Windows.Forms.Label
    Public WithEvents btnOK As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents btnQuit As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._btnQuit_1 = New System.Windows.Forms.Button()
        Me._btnOK_0 = New System.Windows.Forms.Button()
        Me.lblAdd = New System.Windows.Forms.Label()
        Me.lblAssigned = New System.Windows.Forms.Label()
        Me.btnOK = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.btnQuit = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lvListViewNewPV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvListViewAssignedPV = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnQuit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_btnQuit_1
        '
        Me._btnQuit_1.BackColor = System.Drawing.SystemColors.Control
        Me._btnQuit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnQuit_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._btnQuit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnQuit.SetIndex(Me._btnQuit_1, CType(1, Short))
        Me._btnQuit_1.Location = New System.Drawing.Point(560, 456)
        Me._btnQuit_1.Name = "_btnQuit_1"
        Me._btnQuit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnQuit_1.Size = New System.Drawing.Size(73, 25)
        Me._btnQuit_1.TabIndex = 3
        Me._btnQuit_1.Text = "&Cancel"
        Me._btnQuit_1.UseVisualStyleBackColor = False
        '
        '_btnOK_0
        '
        Me._btnOK_0.BackColor = System.Drawing.SystemColors.Control
        Me._btnOK_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._btnOK_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.SetIndex(Me._btnOK_0, CType(0, Short))
        Me._btnOK_0.Location = New System.Drawing.Point(448, 456)
        Me._btnOK_0.Name = "_btnOK_0"
        Me._btnOK_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btnOK_0.Size = New System.Drawing.Size(89, 25)
        Me._btnOK_0.TabIndex = 2
        Me._btnOK_0.Text = "&OK"
        Me._btnOK_0.UseVisualStyleBackColor = False
        '
        'lblAdd
        '
        Me.lblAdd.BackColor = System.Drawing.SystemColors.Control
        Me.lblAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdd.Location = New System.Drawing.Point(8, 8)
        Me.lblAdd.Name = "lblAdd"
        Me.lblAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdd.Size = New System.Drawing.Size(273, 25)
        Me.lblAdd.TabIndex = 5
        Me.lblAdd.Text = "Add product variants"
        '
        'lblAssigned
        '
        Me.lblAssigned.BackColor = System.Drawing.SystemColors.Control
        Me.lblAssigned.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAssigned.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAssigned.Location = New System.Drawing.Point(8, 328)
        Me.lblAssigned.Name = "lblAssigned"
        Me.lblAssigned.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAssigned.Size = New System.Drawing.Size(313, 17)
        Me.lblAssigned.TabIndex = 4
        Me.lblAssigned.Text = "Already assigned product variants:"
        '
        'lvListViewNewPV
        '
        Me.lvListViewNewPV.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lvListViewNewPV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvListViewNewPV.LabelWrap = False
        Me.lvListViewNewPV.Location = New System.Drawing.Point(9, 29)
        Me.lvListViewNewPV.MultiSelect = False
        Me.lvListViewNewPV.Name = "lvListViewNewPV"
        Me.lvListViewNewPV.Size = New System.Drawing.Size(623, 293)
        Me.lvListViewNewPV.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvListViewNewPV.TabIndex = 6
        Me.lvListViewNewPV.UseCompatibleStateImageBehavior = False
        Me.lvListViewNewPV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 618
        '
        'lvListViewAssignedPV
        '
        Me.lvListViewAssignedPV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvListViewAssignedPV.LabelWrap = False
        Me.lvListViewAssignedPV.Location = New System.Drawing.Point(9, 348)
        Me.lvListViewAssignedPV.MultiSelect = False
        Me.lvListViewAssignedPV.Name = "lvListViewAssignedPV"
        Me.lvListViewAssignedPV.Size = New System.Drawing.Size(623, 93)
        Me.lvListViewAssignedPV.TabIndex = 7
        Me.lvListViewAssignedPV.UseCompatibleStateImageBehavior = False
        Me.lvListViewAssignedPV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = ""
        Me.ColumnHeader2.Width = 618
        '
        'dlgLoadProductVariant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._btnQuit_1
        Me.ClientSize = New System.Drawing.Size(646, 492)
        Me.ControlBox = False
        Me.Controls.Add(Me.lvListViewAssignedPV)
        Me.Controls.Add(Me.lvListViewNewPV)
        Me.Controls.Add(Me._btnQuit_1)
        Me.Controls.Add(Me._btnOK_0)
        Me.Controls.Add(Me.lblAdd)
        Me.Controls.Add(Me.lblAssigned)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(159, 150)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgLoadProductVariant"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Load product variant"
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnQuit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvListViewNewPV As System.Windows.Forms.ListView
    Friend WithEvents lvListViewAssignedPV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
