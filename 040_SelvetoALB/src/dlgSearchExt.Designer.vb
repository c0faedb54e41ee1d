<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSearchExt
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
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
    Public WithEvents cmbNumValues As System.Windows.Forms.ComboBox
    Public WithEvents cmbBool As System.Windows.Forms.ComboBox
    Public WithEvents CmbCompare As System.Windows.Forms.ComboBox
    Public WithEvents searchTxt As System.Windows.Forms.ComboBox
    Public WithEvents cmbAttribute As System.Windows.Forms.ComboBox
    Public WithEvents cmdAnzeigen As System.Windows.Forms.Button
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents cmdAbbruch As System.Windows.Forms.Button
    Public WithEvents lblContains As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbNumValues = New System.Windows.Forms.ComboBox
        Me.cmbBool = New System.Windows.Forms.ComboBox
        Me.CmbCompare = New System.Windows.Forms.ComboBox
        Me.searchTxt = New System.Windows.Forms.ComboBox
        Me.cmbAttribute = New System.Windows.Forms.ComboBox
        Me.cmdAnzeigen = New System.Windows.Forms.Button
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.cmdAbbruch = New System.Windows.Forms.Button
        Me.lblContains = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvResult = New System.Windows.Forms.ListView
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsslStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbNumValues
        '
        Me.cmbNumValues.BackColor = System.Drawing.SystemColors.Window
        Me.cmbNumValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbNumValues.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbNumValues.Location = New System.Drawing.Point(240, 64)
        Me.cmbNumValues.Name = "cmbNumValues"
        Me.cmbNumValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbNumValues.Size = New System.Drawing.Size(154, 21)
        Me.cmbNumValues.TabIndex = 12
        Me.cmbNumValues.Visible = False
        '
        'cmbBool
        '
        Me.cmbBool.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBool.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbBool.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBool.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbBool.Items.AddRange(New Object() {"True", "False"})
        Me.cmbBool.Location = New System.Drawing.Point(240, 48)
        Me.cmbBool.Name = "cmbBool"
        Me.cmbBool.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbBool.Size = New System.Drawing.Size(154, 21)
        Me.cmbBool.TabIndex = 11
        Me.cmbBool.Visible = False
        '
        'CmbCompare
        '
        Me.CmbCompare.BackColor = System.Drawing.SystemColors.Window
        Me.CmbCompare.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbCompare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCompare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbCompare.Items.AddRange(New Object() {"=", "<>", ">", ">=", "<", "<="})
        Me.CmbCompare.Location = New System.Drawing.Point(176, 32)
        Me.CmbCompare.Name = "CmbCompare"
        Me.CmbCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbCompare.Size = New System.Drawing.Size(49, 21)
        Me.CmbCompare.TabIndex = 9
        Me.CmbCompare.Visible = False
        '
        'searchTxt
        '
        Me.searchTxt.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.searchTxt.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.searchTxt.BackColor = System.Drawing.SystemColors.Window
        Me.searchTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.searchTxt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.searchTxt.Location = New System.Drawing.Point(240, 32)
        Me.searchTxt.Name = "searchTxt"
        Me.searchTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.searchTxt.Size = New System.Drawing.Size(154, 21)
        Me.searchTxt.TabIndex = 8
        '
        'cmbAttribute
        '
        Me.cmbAttribute.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAttribute.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAttribute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAttribute.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAttribute.Location = New System.Drawing.Point(16, 32)
        Me.cmbAttribute.Name = "cmbAttribute"
        Me.cmbAttribute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAttribute.Size = New System.Drawing.Size(154, 21)
        Me.cmbAttribute.TabIndex = 5
        '
        'cmdAnzeigen
        '
        Me.cmdAnzeigen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnzeigen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnzeigen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnzeigen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnzeigen.Location = New System.Drawing.Point(405, 12)
        Me.cmdAnzeigen.Name = "cmdAnzeigen"
        Me.cmdAnzeigen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnzeigen.Size = New System.Drawing.Size(77, 24)
        Me.cmdAnzeigen.TabIndex = 1
        Me.cmdAnzeigen.Text = "S&how"
        Me.cmdAnzeigen.UseVisualStyleBackColor = False
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(488, 12)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(77, 24)
        Me.cmdSearch.TabIndex = 0
        Me.cmdSearch.Text = "&Search"
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbbruch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbbruch.Location = New System.Drawing.Point(488, 42)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbbruch.Size = New System.Drawing.Size(77, 24)
        Me.cmdAbbruch.TabIndex = 2
        Me.cmdAbbruch.Text = "Cl&ose"
        Me.cmdAbbruch.UseVisualStyleBackColor = False
        '
        'lblContains
        '
        Me.lblContains.BackColor = System.Drawing.SystemColors.Control
        Me.lblContains.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContains.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContains.Location = New System.Drawing.Point(176, 16)
        Me.lblContains.Name = "lblContains"
        Me.lblContains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContains.Size = New System.Drawing.Size(57, 17)
        Me.lblContains.TabIndex = 10
        Me.lblContains.Text = "contains"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(240, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(81, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Value"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(137, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Search"
        '
        'lvResult
        '
        Me.lvResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvResult.FullRowSelect = True
        Me.lvResult.Location = New System.Drawing.Point(12, 72)
        Me.lvResult.Name = "lvResult"
        Me.lvResult.Size = New System.Drawing.Size(553, 143)
        Me.lvResult.TabIndex = 13
        Me.lvResult.UseCompatibleStateImageBehavior = False
        Me.lvResult.View = System.Windows.Forms.View.Details
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 218)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(577, 22)
        Me.StatusStrip1.TabIndex = 14
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsslStatus
        '
        Me.tsslStatus.Name = "tsslStatus"
        Me.tsslStatus.Size = New System.Drawing.Size(13, 17)
        Me.tsslStatus.Text = "0"
        '
        'dlgSearchExt
        '
        Me.AcceptButton = Me.cmdSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdAbbruch
        Me.ClientSize = New System.Drawing.Size(577, 240)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.lvResult)
        Me.Controls.Add(Me.cmbNumValues)
        Me.Controls.Add(Me.cmbBool)
        Me.Controls.Add(Me.CmbCompare)
        Me.Controls.Add(Me.cmbAttribute)
        Me.Controls.Add(Me.cmdAnzeigen)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.lblContains)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.searchTxt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(320, 664)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(585, 200)
        Me.Name = "dlgSearchExt"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Search Process"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvResult As System.Windows.Forms.ListView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslStatus As System.Windows.Forms.ToolStripStatusLabel
#End Region
End Class
