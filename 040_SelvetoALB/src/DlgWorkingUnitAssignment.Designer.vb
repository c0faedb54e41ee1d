<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgWorkingUnitAssignment
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Workers", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Machines", System.Windows.Forms.HorizontalAlignment.Left)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgWorkingUnitAssignment))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.listViewWorkingUnit = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.buttonWUNew = New System.Windows.Forms.Button
        Me.ButtonWUDelete = New System.Windows.Forms.Button
        Me.ButtonWUEdit = New System.Windows.Forms.Button
        Me.treeViewStations = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.buttonDeleteStation = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.buttonOK = New System.Windows.Forms.Button
        Me.localImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.listViewWorkingUnit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.treeViewStations)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Size = New System.Drawing.Size(626, 496)
        Me.SplitContainer1.SplitterDistance = 308
        Me.SplitContainer1.TabIndex = 0
        '
        'listViewWorkingUnit
        '
        Me.listViewWorkingUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listViewWorkingUnit.FullRowSelect = True
        ListViewGroup1.Header = "Workers"
        ListViewGroup1.Name = "ListViewGroupWorkers"
        ListViewGroup2.Header = "Machines"
        ListViewGroup2.Name = "ListViewGroupMachines"
        Me.listViewWorkingUnit.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.listViewWorkingUnit.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.listViewWorkingUnit.HideSelection = False
        Me.listViewWorkingUnit.Location = New System.Drawing.Point(0, 20)
        Me.listViewWorkingUnit.MultiSelect = False
        Me.listViewWorkingUnit.Name = "listViewWorkingUnit"
        Me.listViewWorkingUnit.Size = New System.Drawing.Size(308, 420)
        Me.listViewWorkingUnit.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.listViewWorkingUnit.TabIndex = 0
        Me.listViewWorkingUnit.UseCompatibleStateImageBehavior = False
        Me.listViewWorkingUnit.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(308, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Workers and Machines"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel2.Controls.Add(Me.buttonWUNew)
        Me.Panel2.Controls.Add(Me.ButtonWUDelete)
        Me.Panel2.Controls.Add(Me.ButtonWUEdit)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 440)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(308, 56)
        Me.Panel2.TabIndex = 0
        '
        'buttonWUNew
        '
        Me.buttonWUNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonWUNew.Location = New System.Drawing.Point(71, 18)
        Me.buttonWUNew.Name = "buttonWUNew"
        Me.buttonWUNew.Size = New System.Drawing.Size(75, 23)
        Me.buttonWUNew.TabIndex = 2
        Me.buttonWUNew.Text = "New"
        Me.buttonWUNew.UseVisualStyleBackColor = True
        '
        'ButtonWUDelete
        '
        Me.ButtonWUDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWUDelete.Location = New System.Drawing.Point(152, 18)
        Me.ButtonWUDelete.Name = "ButtonWUDelete"
        Me.ButtonWUDelete.Size = New System.Drawing.Size(75, 23)
        Me.ButtonWUDelete.TabIndex = 1
        Me.ButtonWUDelete.Text = "Delete"
        Me.ButtonWUDelete.UseVisualStyleBackColor = True
        '
        'ButtonWUEdit
        '
        Me.ButtonWUEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWUEdit.Location = New System.Drawing.Point(233, 18)
        Me.ButtonWUEdit.Name = "ButtonWUEdit"
        Me.ButtonWUEdit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonWUEdit.TabIndex = 0
        Me.ButtonWUEdit.Text = "Edit"
        Me.ButtonWUEdit.UseVisualStyleBackColor = True
        '
        'treeViewStations
        '
        Me.treeViewStations.AllowDrop = True
        Me.treeViewStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeViewStations.HideSelection = False
        Me.treeViewStations.Location = New System.Drawing.Point(0, 20)
        Me.treeViewStations.Name = "treeViewStations"
        Me.treeViewStations.ShowNodeToolTips = True
        Me.treeViewStations.Size = New System.Drawing.Size(314, 420)
        Me.treeViewStations.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(314, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Stations"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel3.Controls.Add(Me.buttonDeleteStation)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 440)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(314, 56)
        Me.Panel3.TabIndex = 0
        '
        'buttonDeleteStation
        '
        Me.buttonDeleteStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonDeleteStation.Location = New System.Drawing.Point(239, 18)
        Me.buttonDeleteStation.Name = "buttonDeleteStation"
        Me.buttonDeleteStation.Size = New System.Drawing.Size(75, 23)
        Me.buttonDeleteStation.TabIndex = 0
        Me.buttonDeleteStation.Text = "Delete"
        Me.buttonDeleteStation.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.buttonCancel)
        Me.Panel1.Controls.Add(Me.buttonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 510)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(650, 48)
        Me.Panel1.TabIndex = 0
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(563, 13)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 1
        Me.buttonCancel.Text = "Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonOK
        '
        Me.buttonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonOK.Location = New System.Drawing.Point(482, 13)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 0
        Me.buttonOK.Text = "OK"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'localImages
        '
        Me.localImages.ImageStream = CType(resources.GetObject("localImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.localImages.TransparentColor = System.Drawing.Color.Lime
        Me.localImages.Images.SetKeyName(0, "station.bmp")
        Me.localImages.Images.SetKeyName(1, "worker.bmp")
        Me.localImages.Images.SetKeyName(2, "machine.bmp")
        Me.localImages.Images.SetKeyName(3, "stationParallel.bmp")
        Me.localImages.Images.SetKeyName(4, "stationError.bmp")
        '
        'DlgWorkingUnitAssignment
        '
        Me.AcceptButton = Me.buttonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(650, 558)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(520, 210)
        Me.Name = "DlgWorkingUnitAssignment"
        Me.ShowInTaskbar = False
        Me.Text = "Working Unit Assignment"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents listViewWorkingUnit As System.Windows.Forms.ListView
    Friend WithEvents treeViewStations As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonWUEdit As System.Windows.Forms.Button
    Friend WithEvents buttonDeleteStation As System.Windows.Forms.Button
    Friend WithEvents buttonWUNew As System.Windows.Forms.Button
    Friend WithEvents ButtonWUDelete As System.Windows.Forms.Button
    Friend WithEvents localImages As System.Windows.Forms.ImageList
End Class
