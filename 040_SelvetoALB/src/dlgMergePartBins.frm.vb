' Lets the user choose a station and a scope (the whole station, the left container area or the
' right container area) and merges the part bins in that scope. The affected container areas are
' then submitted to the view controller, which is told to update. On load the form fills both
' combo boxes and translates its captions through TT.
Imports System.Windows.Forms

Public Class dlgMergePartBins
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub dlgMergePartBins_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oCDStation As CD_Station

        ' The combo lists stations in collection order, so a selected index plus one finds the
        ' same station in the 1-based collection.
        For Each oCDStation In oCDAta.oLine.collStations
            Me.cmbStation.Items.Add(oCDStation.sName)
        Next

        Me.cmbStation.SelectedIndex = 0

        ' The order of these entries must match the Select Case in btnMergeConts_Click: 0 is the
        ' whole station, 1 the left area, 2 the right area.
        Me.cmbDetails.Items.Add(TT("Whole Station"))
        Me.cmbDetails.Items.Add(TT("Left Container area"))
        Me.cmbDetails.Items.Add(TT("Right Container area"))

        Me.cmbDetails.SelectedIndex = 0

        Me.btnMergeConts.Text = TT("Merge")
        Me.OK_Button.Text = TT("Close")
        Me.Text = TT("Merge Part Bins")
        Me.GroupBox1.Text = TT("Merge of Partbins")
        Me.Label1.Text = TT("Merge In:")
    End Sub

    Private Sub btnMergeConts_Click(sender As System.Object, e As System.EventArgs) Handles btnMergeConts.Click
        Dim lStatIndex As Integer
        Dim lDetailIndex As Integer
        Dim oStation As CD_Station

        lStatIndex = Me.cmbStation.SelectedIndex
        lDetailIndex = Me.cmbDetails.SelectedIndex
        ' Converts the zero-based combo index to the collection's 1-based index, so index 0 reads
        ' Item(1).
        lStatIndex = lStatIndex + 1
        oStation = oCDAta.oLine.collStations.Item(lStatIndex)

        If (IsSomething(oStation)) Then
            Select Case (lDetailIndex)
                Case 0
                    ' After a whole-station merge, both container areas are submitted for update
                    ' before a single Update call.
                    oStation.MergeContainers(True, False, False)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                    oCViewController.Update(True)
                Case 1
                    oStation.oContainerArea(enumSide.S_LEFT).MergeContainers(True, False, False)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Update(True)
                Case 2
                    oStation.oContainerArea(enumSide.S_RIGHT).MergeContainers(True, False, False)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                    oCViewController.Update(True)
            End Select

        End If

    End Sub
End Class
