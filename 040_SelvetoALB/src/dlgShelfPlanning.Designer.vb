<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgShelfPlanning
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblFloorHeight As System.Windows.Forms.Label
	Public WithEvents lblFilled As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents LblOuterGeom As System.Windows.Forms.Label
	Public WithEvents LabelOuterGeom As System.Windows.Forms.Label
	Public WithEvents lblInnerGeom As System.Windows.Forms.Label
	Public WithEvents labelInnerGeom As System.Windows.Forms.Label
	Public WithEvents lblLevels As System.Windows.Forms.Label
	Public WithEvents labelContent As System.Windows.Forms.Label
	Public WithEvents labelName As System.Windows.Forms.Label
	Public WithEvents labelNumber As System.Windows.Forms.Label
	Public WithEvents labelNumberOfLevels As System.Windows.Forms.Label
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"1", "1.1"}, -1)
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"2", "2.2"}, -1)
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"3", "3.3"}, -1)
        Me.cmdOk = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblFloorHeight = New System.Windows.Forms.Label
        Me.lblFilled = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblOuterGeom = New System.Windows.Forms.Label
        Me.LabelOuterGeom = New System.Windows.Forms.Label
        Me.lblInnerGeom = New System.Windows.Forms.Label
        Me.labelInnerGeom = New System.Windows.Forms.Label
        Me.lblLevels = New System.Windows.Forms.Label
        Me.labelContent = New System.Windows.Forms.Label
        Me.labelName = New System.Windows.Forms.Label
        Me.labelNumber = New System.Windows.Forms.Label
        Me.labelNumberOfLevels = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuPopUpFixSide = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPopUpFixPosition = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPopUpSeperator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MnuPopUpShowGraphic = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPopUpRemoveFromShelf = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPopUpSeperator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MnuPopUpProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPopupMoveTo = New System.Windows.Forms.ToolStripMenuItem
        Me.LevelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lvContainers = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtNumber = New System.Windows.Forms.TextBox
        Me.DragDropExtender1 = New Selveto.ALB.DragDropExtender(Me.components)
        Me.lblParentobject = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MnuPopUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.cmdOk, Nothing)
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(536, 436)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(91, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Close"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.Label3, Nothing)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Floor height"
        '
        'lblFloorHeight
        '
        Me.lblFloorHeight.BackColor = System.Drawing.Color.Transparent
        Me.lblFloorHeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFloorHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.lblFloorHeight, Nothing)
        Me.lblFloorHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFloorHeight.Location = New System.Drawing.Point(117, 136)
        Me.lblFloorHeight.Name = "lblFloorHeight"
        Me.lblFloorHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFloorHeight.Size = New System.Drawing.Size(509, 17)
        Me.lblFloorHeight.TabIndex = 16
        Me.lblFloorHeight.Text = "lblFloorHeight"
        '
        'lblFilled
        '
        Me.lblFilled.BackColor = System.Drawing.Color.Transparent
        Me.lblFilled.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFilled.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.lblFilled, Nothing)
        Me.lblFilled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFilled.Location = New System.Drawing.Point(117, 160)
        Me.lblFilled.Name = "lblFilled"
        Me.lblFilled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFilled.Size = New System.Drawing.Size(509, 17)
        Me.lblFilled.TabIndex = 15
        Me.lblFilled.Text = "lblFilled"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.Label1, Nothing)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Filled to"
        '
        'LblOuterGeom
        '
        Me.LblOuterGeom.BackColor = System.Drawing.Color.Transparent
        Me.LblOuterGeom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblOuterGeom.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.LblOuterGeom, Nothing)
        Me.LblOuterGeom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblOuterGeom.Location = New System.Drawing.Point(117, 112)
        Me.LblOuterGeom.Name = "LblOuterGeom"
        Me.LblOuterGeom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblOuterGeom.Size = New System.Drawing.Size(509, 17)
        Me.LblOuterGeom.TabIndex = 7
        Me.LblOuterGeom.Text = "LblOuterGeom"
        '
        'LabelOuterGeom
        '
        Me.LabelOuterGeom.BackColor = System.Drawing.Color.Transparent
        Me.LabelOuterGeom.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.LabelOuterGeom, Nothing)
        Me.LabelOuterGeom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelOuterGeom.Location = New System.Drawing.Point(16, 112)
        Me.LabelOuterGeom.Name = "LabelOuterGeom"
        Me.LabelOuterGeom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOuterGeom.Size = New System.Drawing.Size(97, 17)
        Me.LabelOuterGeom.TabIndex = 13
        Me.LabelOuterGeom.Text = "Exterior measures"
        '
        'lblInnerGeom
        '
        Me.lblInnerGeom.BackColor = System.Drawing.Color.Transparent
        Me.lblInnerGeom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInnerGeom.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.lblInnerGeom, Nothing)
        Me.lblInnerGeom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInnerGeom.Location = New System.Drawing.Point(117, 88)
        Me.lblInnerGeom.Name = "lblInnerGeom"
        Me.lblInnerGeom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInnerGeom.Size = New System.Drawing.Size(509, 17)
        Me.lblInnerGeom.TabIndex = 6
        Me.lblInnerGeom.Text = "lblInnerGeom"
        '
        'labelInnerGeom
        '
        Me.labelInnerGeom.BackColor = System.Drawing.Color.Transparent
        Me.labelInnerGeom.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.labelInnerGeom, Nothing)
        Me.labelInnerGeom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelInnerGeom.Location = New System.Drawing.Point(16, 88)
        Me.labelInnerGeom.Name = "labelInnerGeom"
        Me.labelInnerGeom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelInnerGeom.Size = New System.Drawing.Size(97, 17)
        Me.labelInnerGeom.TabIndex = 12
        Me.labelInnerGeom.Text = "Inner measures"
        '
        'lblLevels
        '
        Me.lblLevels.BackColor = System.Drawing.Color.Transparent
        Me.lblLevels.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLevels.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.lblLevels, Nothing)
        Me.lblLevels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevels.Location = New System.Drawing.Point(117, 64)
        Me.lblLevels.Name = "lblLevels"
        Me.lblLevels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLevels.Size = New System.Drawing.Size(509, 17)
        Me.lblLevels.TabIndex = 5
        Me.lblLevels.Text = "lblLevels"
        '
        'labelContent
        '
        Me.labelContent.BackColor = System.Drawing.Color.Transparent
        Me.labelContent.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.labelContent, Nothing)
        Me.labelContent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelContent.Location = New System.Drawing.Point(16, 207)
        Me.labelContent.Name = "labelContent"
        Me.labelContent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelContent.Size = New System.Drawing.Size(89, 17)
        Me.labelContent.TabIndex = 11
        Me.labelContent.Text = "Content"
        '
        'labelName
        '
        Me.labelName.BackColor = System.Drawing.Color.Transparent
        Me.labelName.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.labelName, Nothing)
        Me.labelName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelName.Location = New System.Drawing.Point(16, 16)
        Me.labelName.Name = "labelName"
        Me.labelName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelName.Size = New System.Drawing.Size(89, 17)
        Me.labelName.TabIndex = 10
        Me.labelName.Text = "Name"
        '
        'labelNumber
        '
        Me.labelNumber.BackColor = System.Drawing.Color.Transparent
        Me.labelNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.labelNumber, Nothing)
        Me.labelNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNumber.Location = New System.Drawing.Point(16, 40)
        Me.labelNumber.Name = "labelNumber"
        Me.labelNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNumber.Size = New System.Drawing.Size(97, 17)
        Me.labelNumber.TabIndex = 9
        Me.labelNumber.Text = "Number"
        '
        'labelNumberOfLevels
        '
        Me.labelNumberOfLevels.BackColor = System.Drawing.Color.Transparent
        Me.labelNumberOfLevels.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.labelNumberOfLevels, Nothing)
        Me.labelNumberOfLevels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelNumberOfLevels.Location = New System.Drawing.Point(16, 64)
        Me.labelNumberOfLevels.Name = "labelNumberOfLevels"
        Me.labelNumberOfLevels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labelNumberOfLevels.Size = New System.Drawing.Size(89, 17)
        Me.labelNumberOfLevels.TabIndex = 8
        Me.labelNumberOfLevels.Text = "Number of levels"
        '
        'MainMenu1
        '
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.DragDropExtender1.SetDragDropProvider(Me.MainMenu1, Nothing)
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(202, 24)
        Me.MainMenu1.TabIndex = 18
        '
        'MnuPopUp
        '
        Me.DragDropExtender1.SetDragDropProvider(Me.MnuPopUp, Nothing)
        Me.MnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPopUpFixSide, Me.MnuPopUpFixPosition, Me.MnuPopUpSeperator1, Me.MnuPopUpShowGraphic, Me.MnuPopUpRemoveFromShelf, Me.MnuPopUpSeperator2, Me.MnuPopUpProperties, Me.MnuPopupMoveTo})
        Me.MnuPopUp.Name = "ContextMenuStrip1"
        Me.MnuPopUp.Size = New System.Drawing.Size(176, 148)
        '
        'MnuPopUpFixSide
        '
        Me.MnuPopUpFixSide.Name = "MnuPopUpFixSide"
        Me.MnuPopUpFixSide.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopUpFixSide.Text = "Fixed Side"
        Me.MnuPopUpFixSide.Visible = False
        '
        'MnuPopUpFixPosition
        '
        Me.MnuPopUpFixPosition.Name = "MnuPopUpFixPosition"
        Me.MnuPopUpFixPosition.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopUpFixPosition.Text = "Fixed Position"
        Me.MnuPopUpFixPosition.Visible = False
        '
        'MnuPopUpSeperator1
        '
        Me.MnuPopUpSeperator1.Name = "MnuPopUpSeperator1"
        Me.MnuPopUpSeperator1.Size = New System.Drawing.Size(172, 6)
        Me.MnuPopUpSeperator1.Visible = False
        '
        'MnuPopUpShowGraphic
        '
        Me.MnuPopUpShowGraphic.Name = "MnuPopUpShowGraphic"
        Me.MnuPopUpShowGraphic.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopUpShowGraphic.Text = "Show graphics"
        '
        'MnuPopUpRemoveFromShelf
        '
        Me.MnuPopUpRemoveFromShelf.Name = "MnuPopUpRemoveFromShelf"
        Me.MnuPopUpRemoveFromShelf.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopUpRemoveFromShelf.Text = "Remove from shelf"
        '
        'MnuPopUpSeperator2
        '
        Me.MnuPopUpSeperator2.Name = "MnuPopUpSeperator2"
        Me.MnuPopUpSeperator2.Size = New System.Drawing.Size(172, 6)
        '
        'MnuPopUpProperties
        '
        Me.MnuPopUpProperties.Name = "MnuPopUpProperties"
        Me.MnuPopUpProperties.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopUpProperties.Text = "Properties"
        '
        'MnuPopupMoveTo
        '
        Me.MnuPopupMoveTo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LevelsToolStripMenuItem})
        Me.MnuPopupMoveTo.Name = "MnuPopupMoveTo"
        Me.MnuPopupMoveTo.Size = New System.Drawing.Size(175, 22)
        Me.MnuPopupMoveTo.Text = "Move To"
        '
        'LevelsToolStripMenuItem
        '
        Me.LevelsToolStripMenuItem.Name = "LevelsToolStripMenuItem"
        Me.LevelsToolStripMenuItem.Size = New System.Drawing.Size(78, 22)
        '
        'lvContainers
        '
        Me.lvContainers.AllowDrop = True
        Me.lvContainers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.DragDropExtender1.SetDragDropProvider(Me.lvContainers, Nothing)
        Me.lvContainers.FullRowSelect = True
        Me.lvContainers.GridLines = True
        Me.lvContainers.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem13, ListViewItem14, ListViewItem15})
        Me.lvContainers.Location = New System.Drawing.Point(19, 227)
        Me.lvContainers.MultiSelect = False
        Me.lvContainers.Name = "lvContainers"
        Me.lvContainers.ShowGroups = False
        Me.lvContainers.Size = New System.Drawing.Size(607, 198)
        Me.lvContainers.TabIndex = 19
        Me.lvContainers.UseCompatibleStateImageBehavior = False
        Me.lvContainers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.DisplayIndex = 1
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.DisplayIndex = 2
        Me.ColumnHeader2.Text = "Container"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.DisplayIndex = 3
        Me.ColumnHeader3.Text = "Part Name"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.DisplayIndex = 4
        Me.ColumnHeader4.Text = "Part Number"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.DisplayIndex = 5
        Me.ColumnHeader5.Text = "Process"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.DisplayIndex = 6
        Me.ColumnHeader6.Text = "Level"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.DisplayIndex = 7
        Me.ColumnHeader7.Text = "Length X Depth [mm]"
        Me.ColumnHeader7.Width = 181
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.DisplayIndex = 0
        Me.ColumnHeader8.Text = "SOID"
        Me.ColumnHeader8.Width = 0
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtName.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.txtName, Nothing)
        Me.txtName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtName.Location = New System.Drawing.Point(117, 13)
        Me.txtName.MaxLength = 0
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(509, 20)
        Me.txtName.TabIndex = 20
        Me.txtName.Text = "txtName"
        '
        'txtNumber
        '
        Me.txtNumber.AcceptsReturn = True
        Me.txtNumber.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.txtNumber, Nothing)
        Me.txtNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtNumber.Location = New System.Drawing.Point(117, 37)
        Me.txtNumber.MaxLength = 0
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumber.Size = New System.Drawing.Size(509, 20)
        Me.txtNumber.TabIndex = 21
        Me.txtNumber.Text = "txtNumber"
        '
        'lblParentobject
        '
        Me.lblParentobject.BackColor = System.Drawing.Color.Transparent
        Me.lblParentobject.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblParentobject.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.lblParentobject, Nothing)
        Me.lblParentobject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblParentobject.Location = New System.Drawing.Point(117, 185)
        Me.lblParentobject.Name = "lblParentobject"
        Me.lblParentobject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblParentobject.Size = New System.Drawing.Size(509, 17)
        Me.lblParentobject.TabIndex = 23
        Me.lblParentobject.Text = "lblParentobject"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me.Label4, Nothing)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(16, 185)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(89, 17)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Parent Object"
        '
        'dlgShelfPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(636, 472)
        Me.Controls.Add(Me.lblParentobject)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lvContainers)
        Me.Controls.Add(Me.txtNumber)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblFloorHeight)
        Me.Controls.Add(Me.lblFilled)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblOuterGeom)
        Me.Controls.Add(Me.LabelOuterGeom)
        Me.Controls.Add(Me.lblInnerGeom)
        Me.Controls.Add(Me.labelInnerGeom)
        Me.Controls.Add(Me.lblLevels)
        Me.Controls.Add(Me.labelContent)
        Me.Controls.Add(Me.labelName)
        Me.Controls.Add(Me.labelNumber)
        Me.Controls.Add(Me.labelNumberOfLevels)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DragDropExtender1.SetDragDropProvider(Me, Nothing)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgShelfPlanning"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.MnuPopUp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuPopUpFixSide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPopUpFixPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPopUpShowGraphic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPopUpRemoveFromShelf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPopUpProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvContainers As System.Windows.Forms.ListView
    Friend WithEvents MnuPopUpSeperator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuPopUpSeperator2 As System.Windows.Forms.ToolStripSeparator

    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MnuPopupMoveTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LevelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DragDropExtender1 As Selveto.ALB.DragDropExtender
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Public WithEvents lblParentobject As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
#End Region
End Class
