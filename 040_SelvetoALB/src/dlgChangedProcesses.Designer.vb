<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgChangedProcesses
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgChangedProcesses))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.lvProcessList = New System.Windows.Forms.ListView
        Me.columnProductVariant = New System.Windows.Forms.ColumnHeader
        Me.columnProcessNr = New System.Windows.Forms.ColumnHeader
        Me.columnProcessName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ExclamationImage = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ExclamationImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(545, 524)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(74, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'lvProcessList
        '
        Me.lvProcessList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnProductVariant, Me.columnProcessNr, Me.columnProcessName, Me.ColumnHeader1})
        Me.lvProcessList.FullRowSelect = True
        Me.lvProcessList.GridLines = True
        Me.lvProcessList.Location = New System.Drawing.Point(12, 56)
        Me.lvProcessList.Name = "lvProcessList"
        Me.lvProcessList.Size = New System.Drawing.Size(610, 465)
        Me.lvProcessList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvProcessList.TabIndex = 1
        Me.lvProcessList.UseCompatibleStateImageBehavior = False
        Me.lvProcessList.View = System.Windows.Forms.View.Details
        '
        'columnProductVariant
        '
        Me.columnProductVariant.Text = "Product variant"
        Me.columnProductVariant.Width = 179
        '
        'columnProcessNr
        '
        Me.columnProcessNr.Text = "Process number"
        Me.columnProcessNr.Width = 152
        '
        'columnProcessName
        '
        Me.columnProcessName.Text = "Process name"
        Me.columnProcessName.Width = 135
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Change"
        Me.ColumnHeader1.Width = 140
        '
        'ExclamationImage
        '
        Me.ExclamationImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExclamationImage.Image = CType(resources.GetObject("ExclamationImage.Image"), System.Drawing.Image)
        Me.ExclamationImage.Location = New System.Drawing.Point(12, 12)
        Me.ExclamationImage.Name = "ExclamationImage"
        Me.ExclamationImage.Size = New System.Drawing.Size(34, 38)
        Me.ExclamationImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ExclamationImage.TabIndex = 4
        Me.ExclamationImage.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Hint: These TSAs are different to their processes."
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(53, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(569, 38)
        Me.Panel1.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(376, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "The TSA data will be overwritten when the balancing is saved the next time."
        '
        'dlgChangedProcesses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 565)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ExclamationImage)
        Me.Controls.Add(Me.lvProcessList)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgChangedProcesses"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TSA is different to process"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.ExclamationImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lvProcessList As System.Windows.Forms.ListView
    Friend WithEvents columnProductVariant As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnProcessNr As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnProcessName As System.Windows.Forms.ColumnHeader
    Public WithEvents ExclamationImage As System.Windows.Forms.PictureBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
