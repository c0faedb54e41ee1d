<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmBalancingList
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
    Public WithEvents cmbStation As System.Windows.Forms.ComboBox
    Public WithEvents lblGoTo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbStation = New System.Windows.Forms.ComboBox
        Me.lblGoTo = New System.Windows.Forms.Label
        Me.mnuListALBPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpListAlbInsertStation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBDeleteStation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBSeperator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPopUpListALBMoveTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBMarkProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBSeperator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPopUpListALBLockArbeitsplatz = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBCreateDrift = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBReleaseWorkplace = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpListALBSeperator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPopUpListALBUnbalanceProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.lvWPList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.DragDropExtender1 = New Selveto.ALB.DragDropExtender(Me.components)
        Me.WindowBoundsPersistency1 = New Selveto.ALB.WindowBoundsPersistency(Me.components)
        Me.mnuListALBPopUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbStation
        '
        Me.cmbStation.BackColor = System.Drawing.SystemColors.Window
        Me.cmbStation.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(cmbStation, Nothing)
        Me.cmbStation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbStation.Location = New System.Drawing.Point(56, 6)
        Me.cmbStation.Name = "cmbStation"
        Me.cmbStation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbStation.Size = New System.Drawing.Size(169, 21)
        Me.cmbStation.TabIndex = 1
        '
        'lblGoTo
        '
        Me.lblGoTo.BackColor = System.Drawing.SystemColors.Control
        Me.lblGoTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(lblGoTo, Nothing)
        Me.lblGoTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGoTo.Location = New System.Drawing.Point(8, 8)
        Me.lblGoTo.Name = "lblGoTo"
        Me.lblGoTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGoTo.Size = New System.Drawing.Size(49, 17)
        Me.lblGoTo.TabIndex = 2
        Me.lblGoTo.Text = "Go to"
        '
        'mnuListALBPopUp
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.mnuListALBPopUp, Nothing)
        Me.mnuListALBPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpListAlbInsertStation, Me.mnuPopUpListALBDeleteStation, Me.mnuPopUpListALBTools, Me.mnuPopUpListALBSeperator1, Me.mnuPopUpListALBMoveTo, Me.mnuPopUpListALBMarkProcess, Me.mnuPopUpListALBSeperator2, Me.mnuPopUpListALBLockArbeitsplatz, Me.mnuPopUpListALBCreateDrift, Me.mnuPopUpListALBReleaseWorkplace, Me.mnuPopUpListALBSeperator3, Me.mnuPopUpListALBUnbalanceProcess})
        Me.mnuListALBPopUp.Name = "ContextMenuStrip1"
        Me.mnuListALBPopUp.Size = New System.Drawing.Size(240, 198)
        '
        'mnuPopUpListAlbInsertStation
        '
        Me.mnuPopUpListAlbInsertStation.Name = "mnuPopUpListAlbInsertStation"
        Me.mnuPopUpListAlbInsertStation.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListAlbInsertStation.Tag = "1"
        Me.mnuPopUpListAlbInsertStation.Text = "Insert Station"
        '
        'mnuPopUpListALBDeleteStation
        '
        Me.mnuPopUpListALBDeleteStation.Name = "mnuPopUpListALBDeleteStation"
        Me.mnuPopUpListALBDeleteStation.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBDeleteStation.Tag = "2"
        Me.mnuPopUpListALBDeleteStation.Text = "Delete Station"
        '
        'mnuPopUpListALBTools
        '
        Me.mnuPopUpListALBTools.Name = "mnuPopUpListALBTools"
        Me.mnuPopUpListALBTools.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBTools.Text = "Tools"
        '
        'mnuPopUpListALBSeperator1
        '
        Me.mnuPopUpListALBSeperator1.Name = "mnuPopUpListALBSeperator1"
        Me.mnuPopUpListALBSeperator1.Size = New System.Drawing.Size(236, 6)
        Me.mnuPopUpListALBSeperator1.Tag = "3"
        '
        'mnuPopUpListALBMoveTo
        '
        Me.mnuPopUpListALBMoveTo.Name = "mnuPopUpListALBMoveTo"
        Me.mnuPopUpListALBMoveTo.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBMoveTo.Tag = "4"
        Me.mnuPopUpListALBMoveTo.Text = "Move Selected Processes To..."
        '
        'mnuPopUpListALBMarkProcess
        '
        Me.mnuPopUpListALBMarkProcess.Name = "mnuPopUpListALBMarkProcess"
        Me.mnuPopUpListALBMarkProcess.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBMarkProcess.Text = "Highlight Process In All Windows"
        '
        'mnuPopUpListALBSeperator2
        '
        Me.mnuPopUpListALBSeperator2.Name = "mnuPopUpListALBSeperator2"
        Me.mnuPopUpListALBSeperator2.Size = New System.Drawing.Size(236, 6)
        Me.mnuPopUpListALBSeperator2.Tag = "7"
        '
        'mnuPopUpListALBLockArbeitsplatz
        '
        Me.mnuPopUpListALBLockArbeitsplatz.Name = "mnuPopUpListALBLockArbeitsplatz"
        Me.mnuPopUpListALBLockArbeitsplatz.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBLockArbeitsplatz.Tag = "8"
        Me.mnuPopUpListALBLockArbeitsplatz.Text = "Block Workplace"
        '
        'mnuPopUpListALBCreateDrift
        '
        Me.mnuPopUpListALBCreateDrift.Name = "mnuPopUpListALBCreateDrift"
        Me.mnuPopUpListALBCreateDrift.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBCreateDrift.Tag = "9"
        Me.mnuPopUpListALBCreateDrift.Text = "Insert Drift Area"
        '
        'mnuPopUpListALBReleaseWorkplace
        '
        Me.mnuPopUpListALBReleaseWorkplace.Name = "mnuPopUpListALBReleaseWorkplace"
        Me.mnuPopUpListALBReleaseWorkplace.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBReleaseWorkplace.Tag = "10"
        Me.mnuPopUpListALBReleaseWorkplace.Text = "Release Workplace"
        '
        'mnuPopUpListALBSeperator3
        '
        Me.mnuPopUpListALBSeperator3.Name = "mnuPopUpListALBSeperator3"
        Me.mnuPopUpListALBSeperator3.Size = New System.Drawing.Size(236, 6)
        '
        'mnuPopUpListALBUnbalanceProcess
        '
        Me.mnuPopUpListALBUnbalanceProcess.Name = "mnuPopUpListALBUnbalanceProcess"
        Me.mnuPopUpListALBUnbalanceProcess.Size = New System.Drawing.Size(239, 22)
        Me.mnuPopUpListALBUnbalanceProcess.Text = "Unbalance"
        '
        'lvWPList
        '
        Me.lvWPList.AllowColumnReorder = True
        Me.lvWPList.AllowDrop = True
        Me.lvWPList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12})
        Me.DragDropExtender1.SetDragDropProvider(Me.lvWPList, Nothing)
        Me.lvWPList.FullRowSelect = True
        Me.lvWPList.GridLines = True
        Me.lvWPList.HideSelection = False
        Me.lvWPList.LabelWrap = False
        Me.lvWPList.Location = New System.Drawing.Point(1, 33)
        Me.lvWPList.Name = "lvWPList"
        Me.lvWPList.Size = New System.Drawing.Size(729, 401)
        Me.lvWPList.TabIndex = 3
        Me.lvWPList.UseCompatibleStateImageBehavior = False
        Me.lvWPList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "OID"
        Me.ColumnHeader1.Width = 0
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Proc. No."
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Process Description"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Type"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Process time"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Max car"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Max. process time"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Option weight"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Area"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Station Link."
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "No. parts"
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "No. tools"
        '
        'frmBalancingList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(732, 438)
        Me.Controls.Add(Me.lvWPList)
        Me.Controls.Add(Me.cmbStation)
        Me.Controls.Add(Me.lblGoTo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me, Nothing)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmBalancingList"
        Me.WindowBoundsPersistency1.SetPersistBounds(Me, True)
        Me.WindowBoundsPersistency1.SetPersistenceKey(Me, "8b951f3e-1562-4967-bc6c-548febf45d52")
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Balancing list"
        Me.mnuListALBPopUp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuListALBPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpListAlbInsertStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBDeleteStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBSeperator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpListALBMoveTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBSeperator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpListALBLockArbeitsplatz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBCreateDrift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBReleaseWorkplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvWPList As System.Windows.Forms.ListView
    Friend WithEvents mnuPopUpListALBSeperator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpListALBUnbalanceProcess As System.Windows.Forms.ToolStripMenuItem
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

    Friend WithEvents DragDropExtender1 As Selveto.ALB.DragDropExtender
    Friend WithEvents mnuPopUpListALBMarkProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpListALBTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowBoundsPersistency1 As Selveto.ALB.WindowBoundsPersistency
#End Region
End Class
