<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessList
#Region "Windows Form Designer generated code "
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
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdShowBalancedProcesses = New System.Windows.Forms.Button()
        Me.cmdShowUnbalancedProcesses = New System.Windows.Forms.Button()
        Me.mnuPopupProcessList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopupProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpMoveTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPupUpMarkProcess = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvProcesses = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader()
        Me.statusStripSumLine = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelMaxProcCaption = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelMaxProcTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelEmptyCell = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelMaxCarProcCaption = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelMaxCarProcTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusMaxCarProcessTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusMaxCarProcessTimeValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmdShowAllProcesses = New System.Windows.Forms.Button()
        Me.cmdShowStandardProcesses = New System.Windows.Forms.Button()
        Me.DragDropExtender1 = New Selveto.ALB.DragDropExtender(Me.components)
        Me.WindowBoundsPersistency1 = New Selveto.ALB.WindowBoundsPersistency(Me.components)
        Me.mnuPopupProcessList.SuspendLayout()
        Me.statusStripSumLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdShowBalancedProcesses
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.cmdShowBalancedProcesses, Nothing)
        Me.cmdShowBalancedProcesses.Location = New System.Drawing.Point(190, 3)
        Me.cmdShowBalancedProcesses.Name = "cmdShowBalancedProcesses"
        Me.cmdShowBalancedProcesses.Size = New System.Drawing.Size(180, 27)
        Me.cmdShowBalancedProcesses.TabIndex = 3
        Me.cmdShowBalancedProcesses.Text = "Balanced Processes"
        Me.cmdShowBalancedProcesses.UseVisualStyleBackColor = True
        '
        'cmdShowUnbalancedProcesses
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.cmdShowUnbalancedProcesses, Nothing)
        Me.cmdShowUnbalancedProcesses.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowUnbalancedProcesses.Location = New System.Drawing.Point(375, 3)
        Me.cmdShowUnbalancedProcesses.Name = "cmdShowUnbalancedProcesses"
        Me.cmdShowUnbalancedProcesses.Size = New System.Drawing.Size(180, 27)
        Me.cmdShowUnbalancedProcesses.TabIndex = 4
        Me.cmdShowUnbalancedProcesses.Text = "Unbalanced Processes"
        Me.cmdShowUnbalancedProcesses.UseVisualStyleBackColor = True
        '
        'mnuPopupProcessList
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.mnuPopupProcessList, Nothing)
        Me.mnuPopupProcessList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopupProperties, Me.mnuPopUpMoveTo, Me.mnuPupUpMarkProcess})
        Me.mnuPopupProcessList.Name = "mnuPopupProcessListBalance"
        Me.mnuPopupProcessList.Size = New System.Drawing.Size(240, 70)
        '
        'mnuPopupProperties
        '
        Me.mnuPopupProperties.Name = "mnuPopupProperties"
        Me.mnuPopupProperties.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopupProperties.Text = "Properties"
        '
        'mnuPopUpMoveTo
        '
        Me.mnuPopUpMoveTo.Name = "mnuPopUpMoveTo"
        Me.mnuPopUpMoveTo.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpMoveTo.Text = "Move Selected Processes To..."
        '
        'mnuPupUpMarkProcess
        '
        Me.mnuPupUpMarkProcess.Name = "mnuPupUpMarkProcess"
        Me.mnuPupUpMarkProcess.Size = New System.Drawing.Size(239, 22)
        Me.mnuPupUpMarkProcess.Text = "Highlight Process In All Windows"
        '
        'lvProcesses
        '
        Me.lvProcesses.AllowColumnReorder = True
        Me.lvProcesses.AllowDrop = True
        Me.lvProcesses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17})
        Me.DragDropExtender1.SetDragDropProvider(Me.lvProcesses, Nothing)
        Me.lvProcesses.FullRowSelect = True
        Me.lvProcesses.GridLines = True
        Me.lvProcesses.HideSelection = False
        Me.lvProcesses.Location = New System.Drawing.Point(1, 33)
        Me.lvProcesses.Name = "lvProcesses"
        Me.lvProcesses.Size = New System.Drawing.Size(680, 392)
        Me.lvProcesses.TabIndex = 5
        Me.lvProcesses.UseCompatibleStateImageBehavior = False
        Me.lvProcesses.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "OID"
        Me.ColumnHeader1.Width = 0
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Proc.No."
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Stations"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Proc.No."
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Process Description"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Type"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "VA"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Max car"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Max. process time"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Option weight"
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Process time"
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Area"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Station Link."
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "No. parts"
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "No. tools"
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "Ergo"
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "Product variant"
        '
        'statusStripSumLine
        '
        Me.statusStripSumLine.AutoSize = False
        Me.statusStripSumLine.Dock = System.Windows.Forms.DockStyle.None
        Me.DragDropExtender1.SetDragDropProvider(Me.statusStripSumLine, Nothing)
        Me.statusStripSumLine.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelMaxProcCaption, Me.ToolStripStatusLabelMaxProcTime, Me.ToolStripStatusLabelEmptyCell, Me.ToolStripStatusLabelMaxCarProcCaption, Me.ToolStripStatusLabelMaxCarProcTime, Me.ToolStripStatusLabel1, Me.ToolStripStatusMaxCarProcessTime, Me.ToolStripStatusMaxCarProcessTimeValue})
        Me.statusStripSumLine.Location = New System.Drawing.Point(0, 426)
        Me.statusStripSumLine.Name = "statusStripSumLine"
        Me.statusStripSumLine.Size = New System.Drawing.Size(673, 22)
        Me.statusStripSumLine.SizingGrip = False
        Me.statusStripSumLine.TabIndex = 6
        Me.statusStripSumLine.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelMaxProcCaption
        '
        Me.ToolStripStatusLabelMaxProcCaption.Name = "ToolStripStatusLabelMaxProcCaption"
        Me.ToolStripStatusLabelMaxProcCaption.Size = New System.Drawing.Size(96, 17)
        Me.ToolStripStatusLabelMaxProcCaption.Text = "Max Process Time:"
        '
        'ToolStripStatusLabelMaxProcTime
        '
        Me.ToolStripStatusLabelMaxProcTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelMaxProcTime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabelMaxProcTime.Name = "ToolStripStatusLabelMaxProcTime"
        Me.ToolStripStatusLabelMaxProcTime.Size = New System.Drawing.Size(33, 17)
        Me.ToolStripStatusLabelMaxProcTime.Text = "Time"
        '
        'ToolStripStatusLabelEmptyCell
        '
        Me.ToolStripStatusLabelEmptyCell.AutoSize = False
        Me.ToolStripStatusLabelEmptyCell.Name = "ToolStripStatusLabelEmptyCell"
        Me.ToolStripStatusLabelEmptyCell.Size = New System.Drawing.Size(80, 17)
        '
        'ToolStripStatusLabelMaxCarProcCaption
        '
        Me.ToolStripStatusLabelMaxCarProcCaption.Name = "ToolStripStatusLabelMaxCarProcCaption"
        Me.ToolStripStatusLabelMaxCarProcCaption.Size = New System.Drawing.Size(116, 17)
        Me.ToolStripStatusLabelMaxCarProcCaption.Text = "Max Car Process Time:"
        '
        'ToolStripStatusLabelMaxCarProcTime
        '
        Me.ToolStripStatusLabelMaxCarProcTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabelMaxCarProcTime.Name = "ToolStripStatusLabelMaxCarProcTime"
        Me.ToolStripStatusLabelMaxCarProcTime.Size = New System.Drawing.Size(33, 17)
        Me.ToolStripStatusLabelMaxCarProcTime.Text = "Time"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(80, 17)
        '
        'ToolStripStatusMaxCarProcessTime
        '
        Me.ToolStripStatusMaxCarProcessTime.Name = "ToolStripStatusMaxCarProcessTime"
        Me.ToolStripStatusMaxCarProcessTime.Size = New System.Drawing.Size(116, 17)
        Me.ToolStripStatusMaxCarProcessTime.Text = "Max Car Process Time:"
        '
        'ToolStripStatusMaxCarProcessTimeValue
        '
        Me.ToolStripStatusMaxCarProcessTimeValue.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusMaxCarProcessTimeValue.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusMaxCarProcessTimeValue.Name = "ToolStripStatusMaxCarProcessTimeValue"
        Me.ToolStripStatusMaxCarProcessTimeValue.Size = New System.Drawing.Size(33, 17)
        Me.ToolStripStatusMaxCarProcessTimeValue.Text = "Time"
        '
        'cmdShowAllProcesses
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.cmdShowAllProcesses, Nothing)
        Me.cmdShowAllProcesses.Location = New System.Drawing.Point(5, 3)
        Me.cmdShowAllProcesses.Name = "cmdShowAllProcesses"
        Me.cmdShowAllProcesses.Size = New System.Drawing.Size(180, 27)
        Me.cmdShowAllProcesses.TabIndex = 7
        Me.cmdShowAllProcesses.Text = "All Processes"
        Me.cmdShowAllProcesses.UseVisualStyleBackColor = True
        '
        'cmdShowStandardProcesses
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.cmdShowStandardProcesses, Nothing)
        Me.cmdShowStandardProcesses.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowStandardProcesses.Location = New System.Drawing.Point(561, 3)
        Me.cmdShowStandardProcesses.Name = "cmdShowStandardProcesses"
        Me.cmdShowStandardProcesses.Size = New System.Drawing.Size(180, 27)
        Me.cmdShowStandardProcesses.TabIndex = 8
        Me.cmdShowStandardProcesses.Text = "StandardProcesses"
        Me.cmdShowStandardProcesses.UseVisualStyleBackColor = True
        '
        'frmProcessList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(744, 448)
        Me.Controls.Add(Me.cmdShowStandardProcesses)
        Me.Controls.Add(Me.statusStripSumLine)
        Me.Controls.Add(Me.lvProcesses)
        Me.Controls.Add(Me.cmdShowAllProcesses)
        Me.Controls.Add(Me.cmdShowBalancedProcesses)
        Me.Controls.Add(Me.cmdShowUnbalancedProcesses)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me, Nothing)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Location = New System.Drawing.Point(2, 153)
        Me.Name = "frmProcessList"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "3236f499-f27d-42b7-aa9d-f42aa2c732ae")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Process List"
        Me.mnuPopupProcessList.ResumeLayout(False)
        Me.statusStripSumLine.ResumeLayout(False)
        Me.statusStripSumLine.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdShowBalancedProcesses As System.Windows.Forms.Button
    Friend WithEvents cmdShowUnbalancedProcesses As System.Windows.Forms.Button
    Friend WithEvents mnuPopupProcessList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopupProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvProcesses As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents statusStripSumLine As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelMaxProcCaption As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelMaxProcTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelMaxCarProcCaption As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelMaxCarProcTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelEmptyCell As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdShowAllProcesses As System.Windows.Forms.Button
    Friend WithEvents mnuPopUpMoveTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdShowStandardProcesses As System.Windows.Forms.Button
    Friend WithEvents DragDropExtender1 As Selveto.ALB.DragDropExtender
    Friend WithEvents mnuPupUpMarkProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowBoundsPersistency1 As WindowBoundsPersistency
    Friend WithEvents ToolStripStatusMaxCarProcessTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusMaxCarProcessTimeValue As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel

#End Region
End Class
