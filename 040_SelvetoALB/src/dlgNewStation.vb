' Dialog that edits one station's name, process type, allowed heights, container rotation flag and
' number of parallel stations. LoadData binds the station into m_oStation and fills the controls,
' so it must run before SaveData, the OK button or any rotation work. SaveData writes the controls
' back, and when the rotation flag flips it calls RotateAllPartBins. RotateAllPartBins resizes
' every part bin on both container areas and, through ReportPBsExceedingLengthAfterRotate, asks
' what to do with bins that no longer fit. The buttons set Tag to "OK" or "CANCEL" and hide the
' form rather than closing it, so the caller can still read Tag and the controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dlgNewStation
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Station being edited. It is set only by LoadData and read by every other method here,
    ''' including the rotation prompt, which uses its flag to choose the message direction.
    ''' </summary>
    Private m_oStation As CD_Station
    Public Sub LoadData(ByRef oStation As CD_Station)
        m_oStation = oStation

        ' %1 takes the station's sequence number and %2 its name, so the title reads, for example,
        ' "Properties of station no. 3/Press".
        Me.Text = gFPrint(TT("Properties of station no. %1/%2"), oStation.GetSequenceNumber(), oStation.sName)
        Me.txtName.Text = oStation.sName

        'set Station type
        If (oStation.Processtype = enumStationType.ST_AUTO) Then
            ' Only the automatic option is set here. For any other process type the manual option
            ' keeps whatever state the form already had.
            optAuto.Checked = True
        End If

        'set Station height
        ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkHeMedi.CheckState = System.Windows.Forms.CheckState.Unchecked
        ChkheiLow.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' IIf returns 1 or 0 as an Object, and Option Strict Off lets it convert to CheckState
        ' Checked (1) or Unchecked (0).
        ChkRotateContainersInStn_PMS.CheckState = IIf(m_oStation.bRotateContainers, 1, 0)
        If oStation.oHeight.MatchesExact(enumStationHeight.SH_VERYHIGH) Then
            ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If oStation.oHeight.MatchesExact(enumStationHeight.SH_HIGH) Then
            chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If oStation.oHeight.MatchesExact(enumStationHeight.SH_MEDIUM) Then
            chkHeMedi.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If oStation.oHeight.MatchesExact(enumStationHeight.SH_LOW) Then
            ChkheiLow.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If oStation.oHeight.MatchesExact(enumStationHeight.SH_VERYLOW) Then
            chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Width and length are filled from the project defaults rather than from the station, and
        ' SaveData does not read them back.
        txtStationWidth.Text = CStr(oCDAta.oCSettings.oProject.DefaultStationWidth)
        txtStationLenght.Text = CStr(oCDAta.oCSettings.oProject.DefaultStationLength)

        ' A count of zero leaves the field untouched. An empty field is later treated as one
        ' station by the OK handler.
        If oStation.NumberOfParallelStations <> 0 Then
            noOfStations.Text = CStr(oStation.NumberOfParallelStations)
        End If

    End Sub

    Public Sub SaveData()
        ' Fresh height object that collects only the boxes checked now. Its combined value is
        ' compared with the station's below to detect a change.
        Dim oHeight As New C_StationHeight
        m_oStation.sName = txtName.Text

        ' If neither option is checked, the process type stays as it was.
        If optAuto.Checked = True Then
            m_oStation.Processtype = enumStationType.ST_AUTO
        End If

        If optMan.Checked = True Then
            m_oStation.Processtype = enumStationType.ST_MANU
        End If

        oHeight.ResetHeight()
        If ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Checked Then
            oHeight.AddHeight(enumStationHeight.SH_VERYHIGH)
        End If

        If chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Checked Then
            oHeight.AddHeight(enumStationHeight.SH_HIGH)
        End If

        If chkHeMedi.CheckState = System.Windows.Forms.CheckState.Checked Then
            oHeight.AddHeight(enumStationHeight.SH_MEDIUM)
        End If

        If ChkheiLow.CheckState = System.Windows.Forms.CheckState.Checked Then
            oHeight.AddHeight(enumStationHeight.SH_LOW)
        End If

        If chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Checked Then
            oHeight.AddHeight(enumStationHeight.SH_VERYLOW)
        End If

        ' The old flag is kept so the bins are only reworked when the flag actually changes. For
        ' fixed-area bins the rotation code swaps length and width in both directions, so running
        ' it twice with the same flag would undo the swap.
        Dim bOldRotateContainer As Boolean = m_oStation.bRotateContainers
        ' IIf yields an Object, which Option Strict Off converts back to Boolean.
        m_oStation.bRotateContainers = IIf(ChkRotateContainersInStn_PMS.CheckState = CheckState.Checked, True, False)
        If Not m_oStation.bRotateContainers = bOldRotateContainer Then
            RotateAllPartBins(m_oStation)
        End If

        ' Only a change in heights marks the station dirty and submits a view update here. Name,
        ' type and rotation changes alone do not reach this branch.
        If Not m_oStation.oHeight.iAllHeights = oHeight.iAllHeights Then
            m_oStation.oHeight.iAllHeights = oHeight.iAllHeights
            m_oStation.SetDirty(True)
            oCViewController.Submit(m_oStation, enumHint.H_UPDATE)
        End If

    End Sub

    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
        ' Hide keeps the instance alive so the caller can read Tag after the dialog returns.
        Tag = "CANCEL"
        Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Tag = "OK"
        Dim iNumberOfStations As Integer

        ' An empty field counts as one station. For example, "3" gives 3, while "0" is rejected
        ' below.
        If noOfStations.Text.Length = 0 Then
            iNumberOfStations = 1
        Else
            iNumberOfStations = CInt(noOfStations.Text)
        End If

        ' Only counts from 1 to 9 pass. The KeyPress handler lets through digits and backspace
        ' only, so the count cannot be negative.
        If iNumberOfStations > 9 Then
            MsgBox(gFPrint(TT("Parallel Stations cannot be more than %1"), 9))
            Exit Sub
        ElseIf iNumberOfStations = 0 Then
            MsgBox(TT("Parallel Stations cannot be 0"))
            Exit Sub
        End If

        ' Parallel stations are arranged only after validation passes, and the update is then
        ' submitted to the view controller.
        m_oStation.ArrangeParallelStationNumber(iNumberOfStations)
        DialogResult = System.Windows.Forms.DialogResult.OK
        oCViewController.Submit(m_oStation, enumHint.H_UPDATE)
        Hide()
    End Sub

    Private Sub dlgNewStation_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Each time the form activates, the name box gets focus and the caret goes to the end of
        ' the existing text.
        txtName.Focus()
        txtName.SelectionStart = Len(txtName.Text)
    End Sub

    Private Sub dlgNewStation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        oCApp.gCenterForm(Me)
        TW(Me, ToolTip1)
    End Sub

    Private Sub noOfStations_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles noOfStations.KeyDown
        Select Case e.KeyValue

            ' Pressing Enter in the count field runs the same validation and submit as the OK
            ' button.
            Case System.Windows.Forms.Keys.Enter
                cmdOk_Click(sender, e)
        End Select
    End Sub

    Private Sub noOfStations_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles noOfStations.KeyPress
        ' Allowed characters are the digits and backspace (Chr(8)). KeyAscii coming back as 0
        ' means the key was rejected.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        gKeyCheckOK(noOfStations, "1234567890" & Chr(8), 1, KeyAscii)
        If KeyAscii = 0 Then
            ' Marking the event handled stops the rejected character from reaching the text box.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' For each visible bin that has a material and a container, the code sets bRotated from the
    ''' station flag and resizes the bin. Fixed-area bins have their current length and width
    ''' swapped. Other bins take their size from the container geometry, with length set to the
    ''' container width when rotated and to the container length when not. A running total of bin
    ''' lengths is checked against the area's usable length after each bin.
    ''' </summary>
    Private Function RotateAllPartBins(ByRef oStation As CD_Station)
        With oStation


            Dim iCount As Integer
            ' Both flags are shared by every bin on both sides, so a "to all" answer given on the
            ' left side also governs the right side. True here means the prompt is still shown.
            Dim bDoNotRepeatMessage As Boolean = True
            Dim bNoToAll As Boolean = False
            Dim dTotalPBLength As Double
            Dim oPBWidth As Double
            Dim oPBLength As Double

            For Each oBin As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                With oBin
                    If IsSomething(.oMaterial) AndAlso IsSomething(.oMaterial.oContainer) Then
                        If .bIsVisibleInContainerArea Then
                            If m_oStation.bRotateContainers Then
                                .bRotated = True
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBLength = .dFixLength
                                    oPBWidth = .dFixWidth
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Width
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Length
                                End If
                            Else
                                .bRotated = False
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBWidth = .dFixWidth
                                    oPBLength = .dFixLength
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Length
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Width
                                End If
                            End If
                            ' The running total includes this bin at its new size.
                            dTotalPBLength = dTotalPBLength + .GetTotalLength()

                            ' Usable length is the area length minus the locked length. Example: a
                            ' length of 2000 with 200 locked leaves 1800. Bins of 900, 700 and 400
                            ' reach 2000 at the third bin, so only that bin is reported.
                            If dTotalPBLength > oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Length - oStation.oContainerArea(enumSide.S_LEFT).GetOverallLockLength() Then
                                ' The bin is taken out of the total before the prompt and added
                                ' back after it, because the prompt may restore its previous size.
                                dTotalPBLength = dTotalPBLength - .GetTotalLength()
                                ReportPBsExceedingLengthAfterRotate(oBin, bDoNotRepeatMessage, bNoToAll)
                                dTotalPBLength = dTotalPBLength + .GetTotalLength()
                            End If
                            ' Material area size is recomputed from whatever size the bin kept
                            ' after the prompt.
                            .RecalcMaterialAreaSize()
                        End If
                    End If
                End With
            Next
            ' The right side has its own length budget, so the total restarts at zero, while the
            ' prompt flags carry over.
            dTotalPBLength = 0.0
            For Each oBin As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                With oBin
                    If IsSomething(.oMaterial) AndAlso IsSomething(.oMaterial.oContainer) Then
                        If .bIsVisibleInContainerArea Then
                            If m_oStation.bRotateContainers Then
                                .bRotated = True
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBLength = .dFixLength
                                    oPBWidth = .dFixWidth
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Width
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Length
                                End If
                            Else
                                .bRotated = False
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBWidth = .dFixWidth
                                    oPBLength = .dFixLength
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Length
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Width
                                End If
                            End If

                            dTotalPBLength = dTotalPBLength + .GetTotalLength()

                            If dTotalPBLength > oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Length - oStation.oContainerArea(enumSide.S_RIGHT).GetOverallLockLength() Then
                                dTotalPBLength = dTotalPBLength - .GetTotalLength()
                                ReportPBsExceedingLengthAfterRotate(oBin, bDoNotRepeatMessage, bNoToAll)
                                dTotalPBLength = dTotalPBLength + .GetTotalLength()
                            End If
                            .RecalcMaterialAreaSize()
                        End If
                    End If
                End With
            Next
            ' Container positions are recalculated after both sides are resized and before the
            ' outside corners are handled.
            oStation.CalcContainerPositions(True)

            ' Outside-corner bins get the same rotation rule, but with no visibility filter and no
            ' length check. Both areas are then rearranged.
            If oFeature.IsAdvMatPlan Then
                For Each oBin As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                    With oBin
                        If IsSomething(.oMaterial) AndAlso IsSomething(.oMaterial.oContainer) Then
                            If m_oStation.bRotateContainers Then
                                .bRotated = True
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBLength = .dFixLength
                                    oPBWidth = .dFixWidth
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Width
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Length
                                End If
                            Else
                                .bRotated = False
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBWidth = .dFixWidth
                                    oPBLength = .dFixLength
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Length
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Width
                                End If
                            End If
                        End If
                    End With
                Next
                For Each oBin As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                    With oBin
                        If IsSomething(.oMaterial) AndAlso IsSomething(.oMaterial.oContainer) Then
                            If m_oStation.bRotateContainers Then
                                .bRotated = True
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBLength = .dFixLength
                                    oPBWidth = .dFixWidth
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Width
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Length
                                End If
                            Else
                                .bRotated = False
                                If .eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    oPBWidth = .dFixWidth
                                    oPBLength = .dFixLength
                                    .dFixLength = oPBWidth
                                    .dFixWidth = oPBLength
                                Else
                                    .dFixLength = .oMaterial.oContainer.pGeometry.Length
                                    .dFixWidth = .oMaterial.oContainer.pGeometry.Width
                                End If
                            End If
                        End If
                    End With
                Next
                oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_LEFT), False)
                oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_RIGHT), False)
            End If

        End With
    End Function
    ''' <summary>
    ''' Asks about one bin that exceeds its area after the rotation change. A "to all" answer is
    ''' stored in the ByRef flags so the caller's later bins are handled without asking. The
    ''' function returns True on every path.
    ''' </summary>
    Public Function ReportPBsExceedingLengthAfterRotate(ByRef oExceedMatRel As CD_MaterialRelation, ByRef bDoNotRepeatMessage As Boolean, ByRef bNoToAll As Boolean) As Boolean
        ReportPBsExceedingLengthAfterRotate = False

        If IsSomething(oExceedMatRel) AndAlso (IsSomething(oExceedMatRel.oMaterial) And IsSomething(oExceedMatRel.oMaterial.oContainer)) Then
            Dim sDoc As String
            Dim eResult As enumMsgBoxResult
            ' Once a "to all" answer has been given, no dialog appears. Yes to all leaves the new
            ' size, and No to all restores each later bin silently.
            If bDoNotRepeatMessage Then
                If (m_oStation.bRotateContainers) Then
                    ' The wording depends on whether the change applied rotation or removed it.
                    sDoc = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf & _
                           TT("Continue the Rotation of Partbin?") & vbCrLf & vbCrLf & _
                            TT("Yes            : Rotate Partbin") & vbCrLf & _
                            TT("Yes to all     : Rotate all the Partbins") & vbCrLf & _
                            TT("No             : Retain Previous Rotation") & vbCrLf & _
                            TT("No to all      : Retain Previous Rotation for all the Partbins")
                Else
                    sDoc = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after removing rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf & _
                          TT("Continue Removing Rotation of Partbin?") & vbCrLf & vbCrLf & _
                           TT("Yes            : Remove Rotation of Partbin") & vbCrLf & _
                           TT("Yes to all     : Remove Rotation of all the Partbins") & vbCrLf & _
                           TT("No             : Retain Previous Rotation") & vbCrLf & _
                           TT("No to all      : Retain Previous Rotation for all the Partbins")
                End If

                ' The buttons are passed in the order Yes, Yes to all, No, No to all and are
                ' tested below as MBR_BUTTON1 to MBR_BUTTON4 using bitwise And.
                eResult = dlgMsgBox.ShowDialog_Renamed(sDoc, "Rotation Violation", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes to all"), TT("No"), TT("No to all"), "")

                ' Yes keeps the bin at its new size, so nothing is changed.
                If (eResult And enumMsgBoxResult.MBR_BUTTON1) Then
                    ' DO NOTHING
                End If
                ' Yes to all only stops further prompts. With bNoToAll still False, later bins
                ' keep their new size.
                If (eResult And enumMsgBoxResult.MBR_BUTTON2) Then
                    bDoNotRepeatMessage = False
                End If
                ' "No" restores this bin's previous rotation and size.
                If (eResult And enumMsgBoxResult.MBR_BUTTON3) Then
                    oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
                End If
                ' No to all restores this bin and sets both flags, so every later overflowing bin
                ' is restored without a prompt.
                If (eResult And enumMsgBoxResult.MBR_BUTTON4) Then
                    oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
                    bDoNotRepeatMessage = False
                    bNoToAll = True
                End If
            Else
                ' This branch is reached only after a "to all" answer. bNoToAll separates the "No
                ' to all" case from "Yes to all".
                If (bNoToAll) Then
                    oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
                End If
            End If
        End If
        ReportPBsExceedingLengthAfterRotate = True
    End Function
End Class
