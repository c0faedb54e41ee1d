' Menu and status-bar handlers of the main MDI window open and close the child views, arrange the
' windows and keep the bottom info bar in step with the process under the mouse. Most view menu
' items work the same way: if the item is unchecked, the view controller's Show is called,
' otherwise the controller's form is closed. Some handlers set Checked themselves. For the others,
' the child form updates the item, as frmProcessGraph does for mnuAnsVRG in its Load and
' FormClosed handlers. Other handlers build a CD_Action or recalculate container positions and
' then go through oCViewController so that the open views refresh. The child forms' mouse handlers
' call SetStatusBar and UpdateActiveProductVariantLabel.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMDIMain
    Inherits System.Windows.Forms.Form

    Public Sub mnuWindowUebereinander_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindowUebereinander.Click
        ' TileHorizontal lays the MDI children of the main form out as full-width bands stacked
        ' one above the other.
        oCApp.frmmain.LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
    End Sub

    Private Sub picInfoLeiste_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picInfoLeiste.Resize
        ' Everything is in twips, at 15 twips per pixel on a 96 DPI screen. With lblAVOBereich at
        ' Left 200px and Width 100px, lblActivePV 80px wide and a 500-twip margin, the sum is
        ' 3000+1500+1200+500=6200. A 500px form (7500) moves the label, while a 400px form (6000)
        ' leaves it where it is.
        If Not VB6.PixelsToTwipsX(lblAVOBereich.Left) + VB6.PixelsToTwipsX(lblAVOBereich.Width) + VB6.PixelsToTwipsX(lblActivePV.Width) + 500 < VB6.PixelsToTwipsX(Me.Width) _
                Then Exit Sub
        ' Move ActivePV label to the right
        lblActivePV.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - ((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.ClientRectangle.Width)) / 2) - VB6.PixelsToTwipsX(lblActivePV.Width) - 150)
        ' Half of (outer width minus client width) is one border's thickness. For an 800px form
        ' with a 784px client area: 12000-(12000-11760)/2-1500 (a 100px label)-150 = 10230 twips,
        ' which is 682px.
        lblActivePV.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - ((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.ClientRectangle.Width)) / 2) - VB6.PixelsToTwipsX(lblActivePV.Width) - 150)
    End Sub

    Private Sub picKontrollLeiste_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picKontrollLeiste.MouseUp
        ' MouseButtons.Left, Right and Middle are &H100000, &H200000 and &H400000. Integer
        ' division by &H100000 turns them into 1, 2 and 4, the values of the VB6 mouse button
        ' constants.
        Dim iButton As Short = eventArgs.Button \ &H100000
        ' Keys.Shift, Control and Alt are &H10000, &H20000 and &H40000, so this gives 1, 2 or 4
        ' per key. Shift+Alt gives 5.
        Dim iShift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim iStation As CD_Station
        Dim oWorkplace As CD_Workplace
        ' Only a right-click with exactly Shift and Alt held passes. Adding Ctrl makes iShift 7,
        ' so the test fails.
        If iButton = VB6.MouseButtonConstants.RightButton And iShift = _
                VB6.ShiftConstants.ShiftMask + VB6.ShiftConstants.AltMask Then

            Dim frmAbout As New dlgAbout
            gShowDialog(frmAbout)

            ' Close is called once gShowDialog has returned.
            frmAbout.Close()

            For Each iStation In oCDAta.oLine.collStations
                For Each oWorkplace In iStation.collWorkPlace
                Next oWorkplace
            Next iStation
        End If

    End Sub

    Private Sub timTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timTimer.Tick
        ' Each tick adds one. On reaching 100 the counter is reset, so it only ever holds 0 to 99.
        glMilisecond = glMilisecond + 1
        If glMilisecond = 100 Then glMilisecond = 0
    End Sub


    Private Sub mnuALBUnbalance_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        oCViewController.UnbalanceAllProcesses()
    End Sub

    Private Sub frmMDIMain_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

    End Sub

    Public Sub mnuListBalancing_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuListBalancing.Click

        ' Neither branch changes Checked. Closing also sets the controller's Visible to False.
        If oCApp.frmmain.mnuListBalancing.Checked = False Then
            oCV_ListBalancing.Show("", "", "", "", "")
        Else
            oCV_ListBalancing.oForm.Close()
            oCV_ListBalancing.Visible = False
        End If
    End Sub

    Public Sub mnuBarGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBarGraph.Click

        If oCApp.frmmain.mnuBarGraph.Checked = False Then
            ' Checked is set before Show, and unchecking happens only through the Else branch.
            oCApp.frmmain.mnuBarGraph.Checked = True
            oCV_BarGraph.Show("", "", "", "", "")
        Else
            oCV_BarGraph.oForm.Close()
            oCApp.frmmain.mnuBarGraph.Checked = False
        End If

    End Sub

    Public Sub mnuAnsStatistik_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsStatistik.Click
        If oCApp.frmmain.mnuAnsStatistik.Checked = False Then
            oCApp.frmmain.mnuAnsStatistik.Checked = True

            oCV_Statistics.Show("", "", "", "", "")

        Else
            oCV_Statistics.oForm.Close()
            oCApp.frmmain.mnuAnsStatistik.Checked = False
        End If
    End Sub

    Public Sub mnuAnsWPList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsWPList.Click
        If oCApp.frmmain.mnuAnsWPList.Checked = False Then
            oCV_WPList.Show("", "", "", "", "")
        Else
            oCV_WPList.oForm.Close()
        End If
    End Sub

    Public Sub mnuAnsUebersicht_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsUebersicht.Click

        If oCApp.frmmain.mnuAnsUebersicht.Checked = False Then
            oCV_ProcList.Show("", "", "", "", "")
        Else
            oCV_ProcList.oForm.Close()
        End If
    End Sub

    Public Sub mnuAnsALB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsAlb.Click
        If oCApp.frmmain.mnuAnsAlb.Checked = False Then
            oCV_Balancing.Show("", "", "", "", "")
        Else
            oCV_Balancing.oForm.Close()
        End If
    End Sub


    Public Sub mnuAnsLauf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsLauf.Click
        If oCApp.frmmain.mnuAnsLauf.Checked = False Then
            oCV_WalkwayList.Show("", "", "", "", "")
        Else
            oCV_WalkwayList.oForm.Close()
        End If
    End Sub

    Public Sub mnuAnsVRG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnsVRG.Click

        If oCApp.frmmain.mnuAnsVRG.Checked = False Then

            oCV_ProcGraph.Show("", "", "", "", "")
        Else
            oCV_ProcGraph.oForm.Close()
        End If
    End Sub

    Private Sub tsmiWorkerMachineAssignment_Click(sender As System.Object, e As System.EventArgs) Handles tsmiWorkerMachineAssignment.Click
        ' The action carries oCDAta and A_ASSIGN_WORKINGUNIT_TO_STATION with no objects and index
        ' -1. The hourglass stays on while the view controller applies it.
        Dim oActionLoc As New CD_Action
        oCApp.SetHourglass(True)
        oActionLoc.SetData(oCDAta, enumAction.A_ASSIGN_WORKINGUNIT_TO_STATION, Nothing, Nothing, -1)
        oCViewController.Modify(oActionLoc)
        oCApp.SetHourglass(False)
    End Sub

    Private Sub mnuAnsResourceBarChart_Click(sender As Object, e As EventArgs) Handles mnuAnsResourceBarChart.Click
        If oCApp.frmmain.mnuAnsResourceBarChart.Checked = False Then
            oCV_ResourceBarGraph.Show("", "", "", "", "")
        Else
            oCV_ResourceBarGraph.oForm.Close()
        End If
    End Sub

    ' ALB-128 Workplace ToolTimeList
    Private Sub mnuWpToolList_Click(sender As Object, e As EventArgs) Handles mnuWpToolList.Click
        If oCApp.frmmain.mnuWpToolList.Checked = False Then
            ' This controller's Show takes six arguments, one more than the other views.
            oCV_WorkplaceToolList.Show("", "", "", "", "", "")
        Else
            oCV_WorkplaceToolList.oForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' If oProcess is Nothing, the five process labels keep their previous text and only the
    ''' product variant label is refreshed.
    ''' </summary>
    Public Sub SetStatusBar(ByRef oProcess As CD_Process)
        If Not oProcess Is Nothing Then
            With oCApp.frmmain
                If Not oProcess Is Nothing Then
                    .lblAVONummer.Text = oProcess.sNR
                    .lblAVOName.Text = oProcess.sName
                    ' Times are shown with three decimals, so 1.5 becomes "1.500".
                    .lblAVOZeit.Text = VB6.Format(oProcess.dTime, "0.000")
                    .lblAVOMaxZeit.Text = VB6.Format(oProcess.dMaxTime, "0.000")
                    .lblAVOBereich.Text = oProcess.oWorkArea.GetName(False)
                Else
                    .lblAVONummer.Text = ""
                    .lblAVOName.Text = ""
                    .lblAVOZeit.Text = ""
                    .lblAVOMaxZeit.Text = ""
                    .lblAVOBereich.Text = ""
                End If

            End With
        End If
        ' Runs in both cases, so the variant label is refreshed on every call.
        UpdateActiveProductVariantLabel()
    End Sub

    ' RWAC-2228
    ''' <summary>
    '''   Updates the active product variant label.
    ''' </summary>
    Public Sub UpdateActiveProductVariantLabel()

        ' Show the product variant only if there is more than 1 variant.
        If oCDAta.colProductVariant.Count > 1 Then

            ' The label is hidden when there are zero or one variants and shown only when there
            ' are two or more.
            oCApp.frmmain.lblActivePV.Visible = True

            ' Get the active model.
            Dim oProductVariant As CD_ProductVariant = oCDAta.GetActiveModel
            ' If no active model is found, the label stays visible with its old text and
            ' gDebugStop receives the message.
            If Not oProductVariant Is Nothing Then
                oCApp.frmmain.lblActivePV.Text = oProductVariant.sName
            Else
                Dim sMsg As String = "No active product variant found!!" & vbNewLine & "There is something wrong in the data!!"
                gDebugStop(sMsg)
            End If

        Else
            oCApp.frmmain.lblActivePV.Visible = False

        End If

    End Sub

    Private Sub MaterialAreaToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim ct As New ColorDialog

        ct.ShowDialog()

    End Sub

    Private Sub LeftSideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LeftSideToolStripMenuItem.Click
        ' Recalculates every station's left container area first, before the single Submit and
        ' Update below. The views therefore refresh once after all stations are done, not once per
        ' station.
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            oStation.oContainerArea(enumSide.S_LEFT).CalcContainerPositionsNew(False, Nothing, False, True, True, False)
        Next

        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        oCViewController.Update(True)

    End Sub

    Private Sub RightSideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RightSideToolStripMenuItem.Click
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            ' Mirrors the left-side handler for enumSide.S_RIGHT.
            oStation.oContainerArea(enumSide.S_RIGHT).CalcContainerPositionsNew(False, Nothing, False, True, True, False)
        Next

        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        oCViewController.Update(True)
    End Sub



    ''' <summary>
    ''' Visibility is recomputed each time the menu opens, so changes to feature flags or balancing
    ''' settings take effect on the next open.
    ''' </summary>
    Private Sub mnuALB_DropDownOpening(sender As Object, e As EventArgs) Handles mnuALB.DropDownOpening

        If oFeature.IsAdvMatPlan() Then
            DadsaToolStripMenuItem.Visible = True
        Else
            DadsaToolStripMenuItem.Visible = False
        End If

        ' RWAC-8431, RWAC-9439: option to warn and merge
        If oFeature.IsAdvMatPlan() Then
            ' The merge item is visible only when both IsAdvMatPlan and IsMergeIndependent are
            ' true.
            If oFeature.IsMergeIndependent() Then
                mnuALBMerge.Visible = True
                'RWAC-1744 - Enabling merge part bin option only if Use Master for SAME parts for same station or same material area
                If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
                    oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                    ' It is enabled only for the two LP_USE_MASTER_FOR_SAME_PARTS modes, per
                    ' station or per material area.
                    mnuALBMerge.Enabled = True
                Else
                    mnuALBMerge.Enabled = False
                End If
            Else
                mnuALBMerge.Visible = False
            End If
        Else
            mnuALBMerge.Visible = False
        End If
    End Sub

    ''' <summary>
    '''   RWAC-8431 / RWAC-9439: dialog for setting merge bound warn constraint
    '''   Keep the dialog modeless like for the resource assignment or parts dialog so nothing gets mixed up in MDI mode
    ''' </summary>
    Private Sub mnuALBMerge_Click(sender As Object, e As EventArgs) Handles mnuALBMerge.Click
        ' A new dialog instance is created on every click.
        Dim dlg As New dlgMergePartBins
        gShowDialog(dlg)
    End Sub

End Class
