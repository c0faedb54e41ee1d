' Shows planning data for a material relation and recalculates the result with CalcResult whenever
' an input value, a rotation flag, the selected list entry or an apply button changes. Picking a
' row in the list view lvLogistikData calls ShowLoadTab, which loads one entry of
' m_oMatRelation.collAllMatRelsForMaterial into the part-bin tab, the container labels and the
' material fields. AddLoadTabs prepares the single TabPage1 from one relation's container, and all
' part-bin tabs share the one panel panelPartBinView. The input tab chosen by an apply button is
' stored in m_iMPSelTab, and SnapActiveModeData writes that tab's fields out as a pipe-separated
' string. The fields m_lSelTabPos and m_lFastChange are reset on load and then updated by list
' navigation and apply clicks.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class dlgMaterialPlanning
	Inherits System.Windows.Forms.Form
#Region "Member Variables and Constants"
	''' <summary>
	''' Groups one set of planning values (stack, rotation, fixed depth and length, feed, safety,
	''' container quantity) into a single record.
	''' </summary>
	Private Structure typeChangedVars
		Dim lStapel As Integer
		Dim bRotated As Boolean
		Dim sFixDepth As Double
		Dim sFixLength As Double
		Dim lFeed As Integer
		Dim dSafety As Double
		Dim lContainerQuantity As Integer
	End Structure
#End Region
	
#Region "Special Events"
	
	''' <summary>
	''' The dialog is centred on its parent unless a stricter test passes. Take dlgProcess.Top =
	''' 1000 twips and a dialog height of 6000 twips: the limit is 1000 + 600 + 6000 = 7600. On a
	''' 10800-twip screen that fits, so the dialog is placed at 1300 twips down and 300 twips right
	''' of dlgProcess.
	''' </summary>
	Private Sub dlgMaterialPlanning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim sFunktionsname As String
		
		sFunktionsname = "dlgMaterialPlanning.Form_Load"
		' If any later step fails, the rest of the setup is skipped and the error is reported
		' through gReportError under this function name.
		On Error GoTo ErrorHandler
		
		Dim bScreenTest As Boolean
        Dim iScreenLimit As Double

        StartPosition = Windows.Forms.FormStartPosition.CenterParent
        iScreenLimit = VB6.PixelsToTwipsY(dlgProcess.Top) + 600 + VB6.PixelsToTwipsY(Height)
        bScreenTest = iScreenLimit < VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height)

        If bScreenTest Then
            Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(dlgProcess.Top) + 300)
            Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(dlgProcess.Left) + 300)
        End If

		' -1 means no list position has been recorded yet. The list key and mouse handlers
		' overwrite it.
		m_lSelTabPos = -1
		m_lFastChange = 0
        TW(Me, ToolTip1)
        ' The dialog uses the main form's icon.
        Icon = oCApp.frmmain.Icon

		Exit Sub
		
ErrorHandler: 
		
		gReportError(sFunktionsname, Err.Number, Err.Description, False, 16, "")
		
	End Sub
	
	
	''' <summary>
	''' Escape hides the form instead of closing it, so the instance and its control values stay
	''' available.
	''' </summary>
	Private Sub dlgMaterialPlanning_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		Select Case KeyAscii
			Case System.Windows.Forms.Keys.Escape
				Hide()
		End Select
	End Sub
	
    'UPGRADE_WARNING: Event txtFixTiefe.KeyPress may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtFixTiefe_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFixTiefe.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' The allowed characters are digits, the locale decimal separator gsDec_Sep and backspace.
        ' gKeyCheckOK receives KeyAscii ByRef and may change it.
        gKeyCheckOK(txtFixTiefe, "1234567890" & gsDec_Sep & Chr(System.Windows.Forms.Keys.Back), 5, KeyAscii)

        ' Writes the checked key back so the text box receives the result of gKeyCheckOK.
        eventArgs.KeyChar = Chr(KeyAscii)
        ' After the check, a KeyAscii of 0 marks the key as rejected, so the keystroke is
        ' suppressed.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Fits the frame at Index inside tabInputData, 50 twips in from each side and 350 twips below
    ''' the tab control's top edge. For example, a tab control 5000 twips wide gives a frame 4900
    ''' twips wide that starts 50 twips in.
    ''' </summary>
    Private Sub FormatFrame(ByVal Index As Short)
		
		fraPlanung(Index).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(tabInputData.Left) + 50)
        fraPlanung(Index).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(tabInputData.Top) + 350)
		fraPlanung(Index).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(tabInputData.Width) - 100)
		fraPlanung(Index).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(tabInputData.Height) - 410)
		fraPlanung(Index).Visible = True
		
	End Sub
    'UPGRADE_WARNING: Event txtFixDepth.TextChanged may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtFixDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFixDepth.TextChanged
        ' Stops recalculation while the form is still being built and the initial text is
        ' assigned.
        If IsInitializing Then Exit Sub

        CalcResult()
        ' Focus goes back to this box after the recalculation, so typing continues here.
        txtFixDepth.Focus()
    End Sub
    'UPGRADE_WARNING: Event txtFixDepth.KeyPress may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtFixDepth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFixDepth.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        gKeyCheckOK(txtFixDepth, "1234567890" & gsDec_Sep & Chr(System.Windows.Forms.Keys.Back), 5, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        ' Enter confirms the dialog through cmdOk_Click. Marking the key as handled keeps it from
        ' being inserted as text.
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            cmdOk_Click(eventSender, eventArgs)
        End If
    End Sub
    'UPGRADE_WARNING: Event txtFixLength.TextChanged may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtFixLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFixLength.TextChanged
        If IsInitializing Then Exit Sub

        CalcResult()
        txtFixLength.Focus()
    End Sub
    'UPGRADE_WARNING: Event txtFixLength.KeyPress may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtFixLength_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFixLength.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        gKeyCheckOK(txtFixLength, "1234567890" & gsDec_Sep & Chr(System.Windows.Forms.Keys.Back), 5, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            cmdOk_Click(eventSender, eventArgs)
        End If
    End Sub
	
	
#End Region
	
	
#Region "Loading of Tabs"
	''' <summary>
	''' Fills TabPage1 and the container labels from oMatRelation's container. When oMatRelation is
	''' Nothing, bHasContainer stays False, so the placeholder values are shown and the walk flag is
	''' taken from m_oMatRelation instead.
	''' </summary>
	Private Sub AddLoadTabs(ByVal iIndex As Short, ByRef oMatRelation As CD_MaterialRelation, ByVal strPossibleShelves As String)

        Dim bHasContainer As Boolean
        Dim bWalk As Boolean
		Dim sContainerName As String
		Dim sContainerNumber As String
		Dim sWidth As String
		Dim sLength As String
		Dim sCountPerLayer As String
		Dim strDefaultShelf As String

        If IsSomething(oMatRelation) Then
            If oMatRelation.HasContainer Then
                bHasContainer = True
                sContainerName = oMatRelation.oMaterial.oContainer.sName
                sContainerNumber = oMatRelation.oMaterial.oContainer.sNummer
                ' Under Option Strict Off, the numeric container values are converted to strings
                ' implicitly.
                sLength = oMatRelation.oMaterial.oContainer.pGeometry.Length
                sWidth = oMatRelation.oMaterial.oContainer.pGeometry.Width
                sCountPerLayer = oMatRelation.oMaterial.oContainer.lPartsQuantity
                strDefaultShelf = oMatRelation.oMaterial.oContainer.lDefaultShelfLevel
            End If
            bWalk = oMatRelation.bWalkToContainer
        Else
            bWalk = m_oMatRelation.bWalkToContainer
        End If
        ' Placeholder values are used both when the relation has no container and when no relation
        ' was passed.
        If Not bHasContainer Then
            sContainerName = TT("No parts bin assigned")
            sContainerNumber = ""
            sLength = "0"
            sWidth = "0"
            sCountPerLayer = "0"
            strDefaultShelf = "0"
        End If

        tabPartbins.TabPages.Add(TabPage1)
        ' Adding the panel moves it into this tab, because a control can have only one parent.
        TabPage1.Controls.Add(panelPartBinView)

        ' The tab caption is the container number if there is one, otherwise the container name or
        ' the "No parts bin assigned" text.
        If sContainerNumber = "" Then
            TabPage1.Text = sContainerName
        Else
            TabPage1.Text = sContainerNumber
        End If
        ' The tab's Tag carries the walk-to-container flag for this relation.
        TabPage1.Tag = bWalk

        TabPage1.Select()


        lblContainer.Text = sContainerName
        lblLength.Text = sLength
        lblDepth.Text = sWidth
        lblContainerCount.Text = sCountPerLayer
        lblPossibleShelves.Text = strPossibleShelves
        lblStandardShelf.Text = strDefaultShelf

    End Sub
    ''' <summary>
    ''' iIndex is a zero-based list position, but the relation collection is read from 1. For
    ''' example, iIndex 0 reads Item(1).
    ''' </summary>
    Private Sub ShowLoadTab(ByVal iIndex As Short)

        Dim oMat As CD_MaterialRelation
        Dim sPB_Name As String, i As Integer

        oMat = m_oMatRelation.collAllMatRelsForMaterial.Item(iIndex + 1)
		If oMat.HasContainer Then
			sPB_Name = lGetPartbinTabName(oMat.oMaterial.oContainer)
			' When tabs exist, the tab at the same index is renamed and selected, so tab positions
			' and list rows stay aligned.
			If tabPartbins.TabCount > 0 Then
				tabPartbins.TabPages.Item(iIndex).Text = sPB_Name
				tabPartbins.SelectedTab = tabPartbins.TabPages.Item(iIndex)
			Else
                tabPartbins.TabPages.Item(tabPartbins.TabPages.IndexOf(TabPage1)).Text = sPB_Name
			End If
            lblContainer.Text = oMat.oMaterial.oContainer.sName
            lblLength.Text = oMat.oMaterial.oContainer.pGeometry.Length
            lblDepth.Text = oMat.oMaterial.oContainer.pGeometry.Width
            lblContainerCount.Text = oMat.oMaterial.oContainer.lPartsQuantity
            lblStandardShelf.Text = oMat.oMaterial.oContainer.lDefaultShelfLevel

            lblPossibleShelves.Text = ""
			'Testing for each possible shelf level if it can be set to this shelf
			'Then putting it into the string of possible shelves
			For i = 1 To 35 'eigentlich nur 1 - 27
				If oMat.oMaterial.oContainer.CanBePutIntoShelf(i) Then lblPossibleShelves.Text = lblPossibleShelves.Text & i & ", "
			Next 
		Else
			lblContainer.Text = TT("No parts bin assigned")
			lblLength.Text = "0"
			lblDepth.Text = "0"
			lblContainerCount.Text = "0"
			lblStandardShelf.Text = "0"
			lblPossibleShelves.Text = ""
		End If
		' Removes the trailing separator. Empty text, as in the no-container case, is left
		' unchanged because its last two characters are not ", ".
		If VB.Right(lblPossibleShelves.Text, 2) = ", " Then
			lblPossibleShelves.Text = VB.Left(lblPossibleShelves.Text, Len(lblPossibleShelves.Text) - 2)
		End If
		
		txtSupplyType.Text = oMat.sSupplyType
		txtPartFamily.Text = oMat.sPartFamily
		
		' IIf returns an Object, which Option Strict Off converts to CheckState.
		chkAdditionalPart.CheckState = IIf(oMat.bAdditionalPart, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		chkJISLeadPart.CheckState = IIf(oMat.bJISLeadPart, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		' The tab is only switched when it differs from the current selection.
		If iIndex <> tabPartbins.SelectedIndex Then
			If tabPartbins.TabCount > 0 Then
                tabPartbins.SelectTab(iIndex)
			Else
                tabPartbins.SelectTab(tabPartbins.TabPages.IndexOf(TabPage1))
			End If
		End If
        ' Highlights the matching list row so the list and the tab show the same entry.
        lvLogistikData.Items(iIndex).Selected = True
        ' Moves the shared panel into whichever tab is now selected.
        tabPartbins.SelectedTab.Controls.Add(panelPartBinView)
	End Sub
    ''' <summary>
    ''' Needs m_iMPSelTab set first, as BtnApply_Click does. The loop assumes four input tabs (0 to
    ''' 3): the applied tab gets image 0 and the others get image 2.
    ''' </summary>
    Private Sub ApplyClick()

        tabInputData.SelectedTab = tabInputData.TabPages.Item(m_iMPSelTab)
        Dim i As Integer
        For I = 0 To 3

            If I <> tabInputData.SelectedIndex Then
                tabInputData.TabPages(I).ImageIndex = 2
            Else
                tabInputData.TabPages(I).ImageIndex = 0
            End If

        Next
        tabInputData.SelectedTab.ImageIndex = 0
        ' Stores the caption of the selected part-bin tab as the chosen container.
        m_sSelContainer = tabPartbins.SelectedTab.Text

        ' Counts apply actions since the form was loaded.
        m_lFastChange = m_lFastChange + 1
        CalcResult()

    End Sub
    ''' <summary>
    ''' All four apply buttons share this handler, so whichever input tab is open at the click
    ''' becomes the applied mode.
    ''' </summary>
    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButApply1.Click, ButApply2.Click, ButApply3.Click, ButApply4.Click

        m_iMPSelTab = tabInputData.SelectedIndex
        ApplyClick()

    End Sub

    ''' <summary>
    ''' Up and Down move to the neighbouring list entry through ShowLoadTab. At the first or last
    ''' entry nothing moves, but CalcResult still runs.
    ''' </summary>
    Private Sub lvLogistikData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvLogistikData.KeyDown
        Dim KeyCode As Short = e.KeyCode

        With lvLogistikData
            If .Items.Count > 0 Then
                'Pfeiltaste wurde gedrückt
                If .SelectedIndices.Count = 0 Then .Items.Item(0).Selected = True
                Select Case KeyCode
                    Case System.Windows.Forms.Keys.Up
                        If .SelectedIndices.Item(0) > 0 Then
                            ShowLoadTab(.SelectedIndices.Item(0) - 1)

                            .Select()
                            ' Records a position derived from the lowest selected index after the
                            ' move: plus 1 after Up here, and plus 2 after Down below.
                            If .SelectedIndices.Count > 0 Then m_lSelTabPos = .Items.Item(.SelectedIndices.Item(0)).Index + 1
                        End If
                        CalcResult()
                    Case System.Windows.Forms.Keys.Down
                        If .SelectedIndices.Item(0) < .Items.Count - 1 Then
                            ShowLoadTab(.SelectedIndices.Item(0) + 1)

                            .Select()
                            If .SelectedIndices.Count > 0 Then m_lSelTabPos = .Items.Item(.SelectedIndices.Item(0)).Index + 2
                        End If
                        CalcResult()
                End Select
                ' Keeps keyboard focus on the list so repeated arrow keys keep working.
                .Select()
            End If
        End With
    End Sub

    Private Sub lvLogistikData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvLogistikData.MouseDown
        Dim oListItem As New System.Windows.Forms.ListViewItem

        ' GetItemAt returns Nothing for a click on empty space, and such clicks are ignored.
        oListItem = lvLogistikData.GetItemAt(e.X, e.Y)

        If IsSomething(oListItem) Then
            With lvLogistikData
                If .SelectedIndices.Count > 0 Then
                    ' Deselects the first selected item before selecting the clicked one, leaving
                    ' the clicked item as the one ShowLoadTab reads.
                    .Items.Item(.SelectedIndices.Item(0)).Selected = False
                    oListItem.Selected = True
                    If .SelectedIndices.Count > 0 Then m_lSelTabPos = .Items.Item(.SelectedIndices.Item(0)).Index + 1 'Damit Click KeyDown nicht kollidiert...
                End If
                oListItem.Selected = True
                If Not .Items.Count = 0 Then
                    ' SelectedIndices.Item(0) is the lowest selected index, which gives the
                    ' clicked row once the previous selection is cleared.
                    ShowLoadTab(.SelectedIndices.Item(0))
                    CalcResult()
                End If
            End With
        End If

    End Sub
    'UPGRADE_WARNING: Event chkRotatedLogistics.CheckStateChanged may fire when form is initializing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub chkRotatedLogistics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRotatedLogistics.CheckedChanged
        ' Toggling the check swaps the label's width and height to show a rotated container, for
        ' example 1200×600 twips becomes 600×1200. Toggling again swaps them back.
        Dim iTempWidth As Short

        If IsInitializing Then Exit Sub

        'UPGRADE_ISSUE: Label property lblContainerRotatedLogistics.Orientation was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="ADC00AF1-4A8C-4572-9247-1B762A9C5A86"'
        With lblContainerRotatedLogistics
            iTempWidth = VB6.PixelsToTwipsX(.Width)
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsY(.Height))
            .Height = VB6.TwipsToPixelsY(iTempWidth)
        End With

        CalcResult()

    End Sub

#End Region

    ''' <summary>
    ''' Returns the result through the ByRef argument. The first field is the applied tab number,
    ''' and the values follow separated by "|". Check boxes become CInt(Boolean), which is -1 when
    ''' checked and 0 when not, so the logistics tab can give "1|A|4|-1".
    ''' </summary>
    Public Function SnapActiveModeData(ByRef strDataSnap As String)

        Dim objBuf As System.Text.StringBuilder

        objBuf = New System.Text.StringBuilder

        Select Case m_iMPSelTab
            Case 0 'Stapelung
                objBuf.Append("0")
                objBuf.Append("|" & cmbStapel.Text)
                objBuf.Append("|" & cmbReihen.Text)
                objBuf.Append("|" & txtBeschickung.Text)
                objBuf.Append("|" & cmbSafety.Text)
                objBuf.Append("|" & CInt(chkGedreht.Checked))
            Case 1 'Logistik
                objBuf.Append("1")
                objBuf.Append("|" & txtContainerPrinciple.Text)
                objBuf.Append("|" & txtContainerCount.Text)
                objBuf.Append("|" & CInt(chkRotated.Checked))
            Case 2 'Material
                ' Without logistic data the material tab writes nothing. A tab number outside 0 to
                ' 3 also leaves the string empty.
                If m_oMatRelation.bHasLogisticData Then
                    objBuf.Append("2")
                    objBuf.Append("|" & txtSupplyType.Text)
                    objBuf.Append("|" & txtPartFamily.Text)
                    objBuf.Append("|" & CInt(chkAdditionalPart.Checked))
                    objBuf.Append("|" & CInt(chkJISLeadPart.Checked))
                    objBuf.Append("|" & CInt(chkRotatedLogistics.Checked))
                End If
            Case 3 'Festen Rasterstecker platzieren
                objBuf.Append("3")
                objBuf.Append("|" & txtFixLength.Text)
                objBuf.Append("|" & txtFixDepth.Text)
                objBuf.Append("|" & txtFixLaenge.Text)
                objBuf.Append("|" & txtFixTiefe.Text)
        End Select

        strDataSnap = objBuf.ToString
        objBuf = Nothing


    End Function


End Class
