''' <summary>
''' Shows a read-only list of affected processes, one row each with product variant name, number,
''' process name and a translated status text. InitDialog fills the list from three collections in a
''' fixed order: missing TSAs first, then changed data, then changed sequences. The OK button closes
''' the dialog with DialogResult.OK.
''' </summary>
Public Class dlgChangedProcesses

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rows are only appended and the list is never cleared, so calling this twice duplicates every
    ''' row. A process found in several collections gets one row per collection. Each process needs
    ''' a non-null oProductVariant, or building its row throws.
    ''' </summary>
    Friend Sub InitDialog(ByVal collNewTSAs As CD_ProcessColl, ByVal collProcesses As CD_ProcessColl, ByVal collChangedSequences As CD_ProcessColl)
        Dim listItemTemp As ListViewItem
        For Each oProcess As CD_Process In collNewTSAs
            listItemTemp = lvProcessList.Items.Add(oProcess.oProductVariant.sName)
            listItemTemp.SubItems.Add(oProcess.sNR)
            listItemTemp.SubItems.Add(oProcess.sName)
            listItemTemp.SubItems.Add(TT("TSA is missing and will be created"))
        Next
        For Each oProcess As CD_Process In collProcesses
            listItemTemp = lvProcessList.Items.Add(oProcess.oProductVariant.sName)
            listItemTemp.SubItems.Add(oProcess.sNR)
            listItemTemp.SubItems.Add(oProcess.sName)
            listItemTemp.SubItems.Add(TT("Data was changed"))
        Next
        For Each oProcess As CD_Process In collChangedSequences
            listItemTemp = lvProcessList.Items.Add(oProcess.oProductVariant.sName)
            listItemTemp.SubItems.Add(oProcess.sNR)
            listItemTemp.SubItems.Add(oProcess.sName)
            listItemTemp.SubItems.Add(TT("Sequence has changed"))
        Next
    End Sub

    Private Sub dlgChangedProcesses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call TW(Me, Nothing)
    End Sub
End Class
