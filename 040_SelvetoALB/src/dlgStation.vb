' Dialog that edits one station: LoadData copies the station's name, process type, height set and
' container-rotation flag into the controls and keeps a reference to the station, and SaveData
' writes the control values back into that same object. The OK and cancel buttons only record the
' choice in Tag and hide the form, so LoadData must run before SaveData, which relies on the
' stored reference. When the rotation check box changes, SaveData swaps length and width of the
' affected part bins on both container-area sides and asks the user about bins that no longer fit
' the area length. With advanced material planning it also turns the outside-corner bins and
' rearranges both areas. A changed height set marks the station dirty and sends an update hint to
' the view controller.
Option Strict Off
Option Explicit On
Friend Class dlgStation
   Inherits System.Windows.Forms.Form

   '
   ' local object for data container:
   '
   Private m_oStation As CD_Station


   ''' <summary>
   ''' Keeps the passed station in m_oStation so SaveData, RotateAllPartBins and the prompt later
   ''' all read and change that same object.
   ''' </summary>
   Public Sub LoadData(ByRef oStation As CD_Station)
      m_oStation = oStation
      ' TT supplies the title text whose %1 and %2 placeholders gFPrint fills with the station's
      ' sequence number and name.
      Me.Text = gFPrint(TT("Properties of station no. %1/%2"), oStation.GetSequenceNumber(), oStation.sName)
      txtName.Text = oStation.sName

      If oStation.Processtype = enumStationType.ST_AUTO Then optAuto.Checked = True
      '
      ' deselect all height options:
      '
      ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Unchecked
      chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Unchecked
      chkHeMedi.CheckState = System.Windows.Forms.CheckState.Unchecked
      ChkheiLow.CheckState = System.Windows.Forms.CheckState.Unchecked
      chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Unchecked
      ' With Option Strict Off the IIf result 1 or 0 converts to the CheckState values Checked or
      ' Unchecked.
      ChkRotateContainersInStn.CheckState = IIf(m_oStation.bRotateContainers, 1, 0)
      '
      ' select buttons for all managed heights:
      '

      If oStation.oHeight.MatchesExact(5) Then ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Checked
      ' Each number from 5 down to 1 drives the same check box that SaveData maps to SH_VERYHIGH
      ' down to SH_VERYLOW, and each is tested with MatchesExact on its own.
      If oStation.oHeight.MatchesExact(4) Then chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Checked
      If oStation.oHeight.MatchesExact(3) Then chkHeMedi.CheckState = System.Windows.Forms.CheckState.Checked
      If oStation.oHeight.MatchesExact(2) Then ChkheiLow.CheckState = System.Windows.Forms.CheckState.Checked
      If oStation.oHeight.MatchesExact(1) Then chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Checked
      ' Both size boxes are filled from the project defaults, not from the station.
      txtStationWidth.Text = oCDAta.oCSettings.oProject.DefaultStationWidth
      txtStationLenght.Text = oCDAta.oCSettings.oProject.DefaultStationLength
   End Sub

   ''' <summary>
   ''' Writes the controls back into the station kept by LoadData. Heights are collected in a fresh
   ''' C_StationHeight and compared as a whole through iAllHeights, so only a real change in the
   ''' height set leads to SetDirty and the update hint; name, type and rotation are written
   ''' straight into the station.
   ''' </summary>
   Public Sub SaveData()
      Dim oHeight As C_StationHeight
      Dim bCurrentRotate As Boolean
      oHeight = New C_StationHeight

      '
      ' handle name:
      '
      m_oStation.sName = txtName.Text

      '
      ' handle stationtype:
      '
      If optAuto.Checked Then m_oStation.Processtype = enumStationType.ST_AUTO
      If optMan.Checked Then m_oStation.Processtype = enumStationType.ST_MANU

      ' Starts from an empty height set so only boxes checked now count; checking only the high
      ' and low boxes gives a set of SH_HIGH and SH_LOW.
      oHeight.ResetHeight()
      '
      ' handle heights:
      '
      If ChkHeiVHigh.CheckState = System.Windows.Forms.CheckState.Checked Then oHeight.AddHeight(enumStationHeight.SH_VERYHIGH)
      If chkHeiHigh.CheckState = System.Windows.Forms.CheckState.Checked Then oHeight.AddHeight(enumStationHeight.SH_HIGH)
      If chkHeMedi.CheckState = System.Windows.Forms.CheckState.Checked Then oHeight.AddHeight(enumStationHeight.SH_MEDIUM)
      If ChkheiLow.CheckState = System.Windows.Forms.CheckState.Checked Then oHeight.AddHeight(enumStationHeight.SH_LOW)
      If chkHeiVLow.CheckState = System.Windows.Forms.CheckState.Checked Then oHeight.AddHeight(enumStationHeight.SH_VERYLOW)
      '
      'handle bRotateAllPartBins for currently open station-side:
      '
      bCurrentRotate = m_oStation.bRotateContainers
      ' The old flag is kept first because RotateAllPartBins and the prompt read the new value
      ' from m_oStation to pick the direction, and the rotation must only run on a real toggle: a
      ' second run with an unchanged flag would swap the fixed-area sizes again.
      m_oStation.bRotateContainers = IIf(ChkRotateContainersInStn.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
      If Not m_oStation.bRotateContainers = bCurrentRotate Then RotateAllPartBins(m_oStation)


      '
      ' anything beyond heights changed?
      '
      If Not m_oStation.oHeight.iAllHeights = oHeight.iAllHeights Then
         ' Copies only the number into the existing height object rather than replacing it.
         m_oStation.oHeight.iAllHeights = oHeight.iAllHeights
         m_oStation.SetDirty(True)
         oCViewController.Submit(m_oStation, enumHint.H_UPDATE)
      End If
   End Sub

   ''' <summary>
   ''' Hide keeps the form and its controls alive, so Tag and the control values stay readable after
   ''' the dialog is gone; "CANCEL" and "OK" are the only values set here.
   ''' </summary>
   Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
      Me.Tag = "CANCEL"
      Me.Hide()
   End Sub

   ''' <summary>
   ''' Nothing is saved here; the button only records "OK" in Tag.
   ''' </summary>
   Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
      Me.Tag = "OK"
      Me.Hide()
   End Sub

   ''' <summary>
   ''' Runs on every activation and puts the caret after the last character of the name, so typing
   ''' appends to it.
   ''' </summary>
   Private Sub dlgStation_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
      txtName.Focus()
      txtName.SelectionStart = Len(txtName.Text)
   End Sub

   Private Sub dlgStation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
      oCApp.gCenterForm(Me)
      TW(Me, ToolTip1)
   End Sub

   ''' <summary>
   ''' The direction comes from m_oStation.bRotateContainers, already set by SaveData, not from the
   ''' oStation argument. Declared without a return type and never assigns a result, so callers get
   ''' nothing back.
   ''' </summary>
   Private Function RotateAllPartBins(ByRef oStation As CD_Station)
      Dim bDoNotRepeatMessage As Boolean
      Dim bNoToAll As Boolean
      Dim dTotalLengthMatRel As Double
      Dim pro_dLength As Double
      Dim pro_dWidth As Double
      ' True here means the prompt is still shown; both flags are shared by both sides, so a "to
      ' all" answer given for a left bin also holds for the right side.
      bDoNotRepeatMessage = True

      'left side of station:
      For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
         ' Bins without material or container, or not visible in the container area, are left
         ' unchanged and do not count towards the length total.
         If IsSomething(oMatRel.oMaterial) Then
            If IsSomething(oMatRel.oMaterial.oContainer) Then
               If oMatRel.bIsVisibleInContainerArea Then
                  If m_oStation.bRotateContainers Then
                     oMatRel.bRotated = True
                     ' In the fixed-area tab the stored size is swapped, so 600 by 400 becomes 400
                     ' by 600; otherwise the size is taken fresh from the container geometry with
                     ' length and width exchanged.
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixLength
                        pro_dWidth = oMatRel.dFixWidth
                        oMatRel.dFixLength = pro_dWidth
                        oMatRel.dFixWidth = pro_dLength
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                     End If
                  Else
                     oMatRel.bRotated = False
                     ' This also swaps the stored fixed size, only through the temporaries the
                     ' other way round, so turning rotation off turns 400 by 600 back into 600 by
                     ' 400.
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixWidth
                        pro_dWidth = oMatRel.dFixLength
                        oMatRel.dFixLength = pro_dLength
                        oMatRel.dFixWidth = pro_dWidth
                     Else
                        ' Unrotated bins get the container's own length and width.
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                     End If
                  End If
                  ' The running sum is checked against the area length less its lock length: with
                  ' an area of 2000 and locks of 200 the limit is 1800, so bins of 1000 and 900
                  ' trigger the prompt at 1900. The sum is taken before any answer reverts the
                  ' bin, and while lengths are positive every later bin on this side is reported
                  ' too.
                  dTotalLengthMatRel = dTotalLengthMatRel + oMatRel.GetTotalLength
                  If dTotalLengthMatRel > oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Length - oStation.oContainerArea(enumSide.S_LEFT).GetOverallLockLength Then
                     ReportPBsExceedingLengthAfterRotate(oMatRel, bDoNotRepeatMessage, bNoToAll)
                  End If
                  ' Runs after the prompt, so it works with whatever size the answer left on the
                  ' bin.
                  oMatRel.RecalcMaterialAreaSize()
               End If
            End If
         End If
      Next
      ' Each side is measured against its own area, so the total restarts.
      dTotalLengthMatRel = 0
      'right side of station:
      For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
         If IsSomething(oMatRel.oMaterial) Then
            If IsSomething(oMatRel.oMaterial.oContainer) Then
               If oMatRel.bIsVisibleInContainerArea Then
                  If m_oStation.bRotateContainers Then
                     oMatRel.bRotated = True
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixLength
                        pro_dWidth = oMatRel.dFixWidth
                        oMatRel.dFixLength = pro_dWidth
                        oMatRel.dFixWidth = pro_dLength
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                     End If
                  Else
                     oMatRel.bRotated = False
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixWidth
                        pro_dWidth = oMatRel.dFixLength
                        oMatRel.dFixLength = pro_dLength
                        oMatRel.dFixWidth = pro_dWidth
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                     End If
                  End If
                  dTotalLengthMatRel = dTotalLengthMatRel + oMatRel.GetTotalLength
                  If dTotalLengthMatRel > oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Length - oStation.oContainerArea(enumSide.S_RIGHT).GetOverallLockLength Then
                     ReportPBsExceedingLengthAfterRotate(oMatRel, bDoNotRepeatMessage, bNoToAll)
                  End If

                  oMatRel.RecalcMaterialAreaSize()
               End If
            End If
         End If
      Next

      ' Positions are recomputed once both sides have their final sizes.
      oStation.CalcContainerPositions(True)
      ' Outside-corner bins follow the same swap rules but have no visibility test, no length
      ' check or prompt and no RecalcMaterialAreaSize; both areas are rearranged afterwards.
      If oFeature.IsAdvMatPlan Then
         'rotate also OutsideCorners:
         For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
            If IsSomething(oMatRel.oMaterial) Then
               If IsSomething(oMatRel.oMaterial.oContainer) Then
                  If m_oStation.bRotateContainers Then
                     oMatRel.bRotated = True
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixLength
                        pro_dWidth = oMatRel.dFixWidth
                        oMatRel.dFixLength = pro_dWidth
                        oMatRel.dFixWidth = pro_dLength
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                     End If
                  Else
                     oMatRel.bRotated = False
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixWidth
                        pro_dWidth = oMatRel.dFixLength
                        oMatRel.dFixLength = pro_dLength
                        oMatRel.dFixWidth = pro_dWidth
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                     End If
                  End If
               End If
            End If
         Next
         For Each oMatRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
            If IsSomething(oMatRel.oMaterial) Then
               If IsSomething(oMatRel.oMaterial.oContainer) Then
                  If m_oStation.bRotateContainers Then
                     oMatRel.bRotated = True
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixLength
                        pro_dWidth = oMatRel.dFixWidth
                        oMatRel.dFixLength = pro_dWidth
                        oMatRel.dFixWidth = pro_dLength
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                     End If
                  Else
                     oMatRel.bRotated = False
                     If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        pro_dLength = oMatRel.dFixWidth
                        pro_dWidth = oMatRel.dFixLength
                        oMatRel.dFixLength = pro_dLength
                        oMatRel.dFixWidth = pro_dWidth
                     Else
                        oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                        oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                     End If
                  End If
               End If
            End If
         Next
         oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_LEFT), False)
         oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_RIGHT), False)
      End If

   End Function

   ''' <summary>
   ''' Asks how to treat one bin that overflows after the size swap and updates the two ByRef flags,
   ''' so the choice carries over to later bins. Always returns True.
   ''' </summary>
   Function ReportPBsExceedingLengthAfterRotate(ByRef oExceedMatRel As CD_MaterialRelation, ByRef bDoNotRepeatMessage As Boolean, ByRef bNoToAll As Boolean) As Boolean
      Dim sMsg As String
      Dim eRet As enumMsgBoxResult
      If IsSomething(oExceedMatRel) Then
         If IsSomething(oExceedMatRel.oMaterial) And IsSomething(oExceedMatRel.oMaterial.oContainer) Then
            ' While prompting is on, the wording depends on whether rotation was switched on or
            ' off.
            If bDoNotRepeatMessage Then
               If m_oStation.bRotateContainers Then
                  sMsg = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after rotation."), oExceedMatRel.oMaterial.oContainer.sName, _
                                 oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbNewLine & _
                         TT("Continue the Rotation of Partbin?") & vbNewLine & vbNewLine & _
                         TT("Yes            : Rotate Partbin") & vbNewLine & _
                         TT("Yes to all     : Rotate all the Partbins") & vbNewLine & _
                         TT("No             : Retain Previous Rotation") & vbNewLine & _
                         TT("No to all      : Retain Previous Rotation for all the Partbins")
               Else
                  sMsg = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after removing rotation."), oExceedMatRel.oMaterial.oContainer.sName, _
                                 oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbNewLine & _
                         TT("Continue Removing Rotation of Partbin?") & vbNewLine & vbNewLine & _
                         TT("Yes            : Remove Rotation of Partbin") & vbNewLine & _
                         TT("Yes to all     : Remove Rotation of all the Partbins") & vbNewLine & _
                         TT("No             : Retain Previous Rotation") & vbNewLine & _
                         TT("No to all      : Retain Previous Rotation for all the Partbins")
               End If
               ' The answer is tested bit by bit with And, and under Option Strict Off a nonzero
               ' result counts as True. An answer with none of the bits MBR_BUTTON2 to MBR_BUTTON4
               ' leaves the new size in place.
               eRet = dlgMsgBox.ShowDialog_Renamed(sMsg, "Rotation Violation", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes to all"), TT("No"), TT("No to all"), "")
               ' This bit only stops further prompts and leaves bNoToAll False, so later
               ' overflowing bins keep their new size, as the "Yes to all" line of the message
               ' says.
               If eRet And enumMsgBoxResult.MBR_BUTTON2 Then
                  bDoNotRepeatMessage = False
               End If
               ' "No" gives the bin back its previous orientation and its previous length and
               ' width.
               If eRet And enumMsgBoxResult.MBR_BUTTON3 Then
                  oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
               End If
               ' Reverts this bin and sets bNoToAll, so every later overflowing bin is reverted
               ' without a prompt in the Else branch.
               If eRet And enumMsgBoxResult.MBR_BUTTON4 Then
                  oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
                  bDoNotRepeatMessage = False
                  bNoToAll = True
               End If

            Else
               ' Prompting is off: bins are reverted only after a "No to all" answer and otherwise
               ' keep the new size.
               If bNoToAll Then
                  oExceedMatRel.RetainPreviousRotation(m_oStation.bRotateContainers)
               End If
            End If
         End If
      End If

      ReportPBsExceedingLengthAfterRotate = True
   End Function
End Class
