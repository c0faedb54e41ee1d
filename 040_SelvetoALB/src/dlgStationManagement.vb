' Lets the user set, per station of the line, a locked length at the far end of the left and right
' material areas and a manual lock on each workplace. On Load the form records the station count
' and the largest workplace count, builds control arrays laid out in twips, sizes itself and the
' scroll bar, then fills the controls from the line data. The controls map to the data by
' position: combo index is station number minus one, and checkbox index runs through all
' workplaces of all stations in order. OK checks the lengths, writes the changes through
' oCViewController.Submit and sets Tag to "TRUE"; Cancel sets "FALSE". Both only hide the form.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class dlgStationManagement
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Largest workplace count of any station, set in Load; it fixes the number of label rows and
    ''' the picture height, so stations with fewer workplaces leave rows empty.
    ''' </summary>
    Private m_lMaxWorkplaces As Integer
    ''' <summary>
    ''' Station count, set in Load; bounds the combo loops in lIsInputOk and SaveData and the scroll
    ''' range.
    ''' </summary>
    Private m_lMaxStations As Integer
    ''' <summary>
    ''' Margin in twips (90), used around the panels, scroll bar and buttons and as picRight's
    ''' width.
    ''' </summary>
    Private m_lSpace As Integer
    ''' <summary>
    ''' Set by PositionControls so the form height can include the scroll bar only when it is shown.
    ''' </summary>
    Private m_bScrollVisible As Boolean

Private Sub CreateControls()
	
	Dim oStation As CD_Station
	Dim oWorkplace As CD_Workplace
	Dim lMatArea As Integer
	Dim lTop As Integer
	Dim lCheckTop As Integer
	Dim lStationLeft As Integer
	Dim lStation As Integer
	Dim lWorkplace As Integer
	
	lWorkplace = 0
	lMatArea = 1
	lStation = 0
	
	' picLeft is a fixed 1250-twip column holding the row captions that stay put while picMiddle
	' scrolls under it.
	picLeft.SetBounds(0, 0, VB6.TwipsToPixelsX(1250), VB6.TwipsToPixelsY(lCalcPictureHeigth))
	
	' Material Link
	Label1(0).Parent = picLeft
	Label1(0).Text = TT("Material(L)")
	Label1(0).SetBounds(VB6.TwipsToPixelsX(120), VB6.TwipsToPixelsY(200), VB6.TwipsToPixelsX(1000), VB6.TwipsToPixelsY(255))
	
	' WorkplaceName
	lTop = 680
    ' Row captions come from the first station's workplaces, one row every 480 twips starting at
    ' 680.
    If modMain.oCDAta.oLine.collStations.Count > 0 Then
        oStation = modMain.oCDAta.oLine.collStations.Item(1)
        lMatArea = 0
        For Each oWorkplace In oStation.collWorkPlace
            If lMatArea > 0 Then
                ' Element 0 of each control array exists already; further elements are loaded
                ' before use, so every array is filled in index order.
                lblWorkPlace.Load(lMatArea)
            End If
            With lblWorkPlace(lMatArea)
                .Parent = picLeft
                .Text = oWorkplace.oWorkArea.GetName(False)
                .Visible = True
            End With
            lblWorkPlace(lMatArea).SetBounds(VB6.TwipsToPixelsX(120), VB6.TwipsToPixelsY(lTop), VB6.TwipsToPixelsX(1000), VB6.TwipsToPixelsY(255))
            lTop = lTop + 480
            lMatArea = lMatArea + 1
        Next
    End If
    ' Recomputed from the maximum count so the right-material caption sits below the tallest
    ' station, e.g. 3 workplaces gives 680 + 1440 = 2120.
    lTop = 680 + 480 * m_lMaxWorkplaces
    ' Material Right
    Label1(1).Parent = picLeft
    Label1(1).Text = TT("Material(R)")
    Label1(1).SetBounds(VB6.TwipsToPixelsX(120), VB6.TwipsToPixelsY(lTop), VB6.TwipsToPixelsX(1000), VB6.TwipsToPixelsY(255))
    ' After adding 300, lTop becomes the height of every station frame.
    lTop = lTop + 300
    ' Each station takes a 1050-twip column: a 1000-twip frame plus a 50-twip gap.
    picMiddle.SetBounds(picLeft.Width, 0, VB6.TwipsToPixelsX(m_lMaxStations * 1050), VB6.TwipsToPixelsY(lCalcPictureHeigth))
    With picMiddle
        .Top = 0
        .Left = picLeft.Width
        .Height = VB6.TwipsToPixelsY(lCalcPictureHeigth)
        .Width = VB6.TwipsToPixelsX(m_lMaxStations * 1050)
    End With
    With picRight
        .Top = 0
        .Height = VB6.TwipsToPixelsY(lCalcPictureHeigth)
        .Width = VB6.TwipsToPixelsX(m_lSpace)
    End With
    lStationLeft = 0
	
    For lStation = 1 To oCDAta.oLine.collStations.Count
        oStation = oCDAta.oLine.collStations.Item(lStation)
        If lStation > 1 Then
            Me.fraStation.Load(lStation - 1)
            Me.fraMatRechts.Load(lStation - 1)
            Me.fraMatLinks.Load(lStation - 1)
            Me.cmbRight.Load(lStation - 1)
            Me.cmbLeft.Load(lStation - 1)
        End If
        With fraStation(lStation - 1)
            .Parent = picMiddle
            .Text = CStr(lStation)
            ' The caption shows only the station number; the station name goes into the tooltip.
            Me.ToolTip1.SetToolTip(fraStation(lStation - 1), oCDAta.oLine.collStations.Item(lStation).sName)
            .Visible = True
        End With
        fraStation(lStation - 1).SetBounds(CInt(VB6.TwipsToPixelsX(lStationLeft)), CInt(VB6.TwipsToPixelsY(10)), CInt(VB6.TwipsToPixelsX(1000)), CInt(VB6.TwipsToPixelsY(lTop)))
        lStationLeft = lStationLeft + 1050
    	
        With Me.fraMatLinks(lStation - 1)
            .Parent = fraStation(lStation - 1)
            .Visible = True
        End With
        fraMatLinks(lStation - 1).SetBounds(VB6.TwipsToPixelsX(50), VB6.TwipsToPixelsY(180), VB6.TwipsToPixelsX(900), VB6.TwipsToPixelsY(400))
    	
        With Me.cmbLeft(lStation - 1)
            .Parent = fraMatLinks(lStation - 1)
            .Top = VB6.TwipsToPixelsY(35)
            .Left = VB6.TwipsToPixelsX(50)
            .Width = VB6.TwipsToPixelsX(800)
            .Visible = True
            ' The container area's OID is kept in Tag and resolved again by GetObjectFromOID in
            ' lIsInputOk and SaveData.
            .Tag = oStation.oContainerArea(enumSide.S_LEFT).sOID
            ' Entries are "0", then the current locked length in metres when exactly one locked
            ' area is shorter than the area, then the full area length, all from millimetres
            ' divided by 1000 to three places. E.g. area 4500 with lock 1200 gives "0", "1.2",
            ' "4.5".
            .Items.Add("0")
            If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count = 1 Then
                If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Item(1).GetLength <> oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Length Then
                    .Items.Add(CStr(System.Math.Round(oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Item(1).GetLength / 1000, 3)))
                End If
            End If
            .Items.Add(CStr(System.Math.Round(oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Length / 1000, 3)))
            ' With any locked area, index 1 is chosen: the partial length if it was added,
            ' otherwise the full length.
            If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count = 0 Then
                .SelectedIndex = 0
            Else
                .SelectedIndex = 1
            End If
        End With
    	
        With Me.fraMatRechts(lStation - 1)
            .Parent = fraStation(lStation - 1)
            ' The right-material box sits 480 twips above the bottom of its station frame.
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraStation(lStation - 1).Height) - 480)
            .Left = VB6.TwipsToPixelsX(50)
            .Height = VB6.TwipsToPixelsY(400)
            .Width = VB6.TwipsToPixelsX(900)
            .Visible = True
        End With
    	
        With Me.cmbRight(lStation - 1)
            .Parent = fraMatRechts(lStation - 1)
            .Top = VB6.TwipsToPixelsY(35)
            .Left = VB6.TwipsToPixelsX(50)
            .Width = VB6.TwipsToPixelsX(800)
            .Visible = True
            .Tag = oStation.oContainerArea(enumSide.S_RIGHT).sOID
            .Items.Add("0")
            If oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count = 1 Then
                If oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Item(1).GetLength <> oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Length Then
                    .Items.Add(CStr(System.Math.Round(oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Item(1).GetLength / 1000, 3)))
                End If
            End If
            .Items.Add(CStr(System.Math.Round(oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Length / 1000, 3)))
            If oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count = 0 Then
                .SelectedIndex = 0
            Else
                .SelectedIndex = 1
            End If
        End With
    	
        ' Checkboxes start 600 twips into the frame and step 480, matching the caption rows in
        ' picLeft.
        lCheckTop = 600
        For lMatArea = 1 To oStation.collWorkPlace.Count
            oWorkplace = oStation.collWorkPlace.Item(lMatArea)
            ' lWorkplace is never reset per station, so checkbox indices run on across stations in
            ' the same order LoadData and SaveData use.
            If lWorkplace > 0 Then
                Me.chkWorkplaceLock.Load(lWorkplace)
            End If
            With Me.chkWorkplaceLock(lWorkplace)
                .Parent = fraStation(lStation - 1)
                .Visible = True
                .Top = VB6.TwipsToPixelsY(lCheckTop)
                .Left = VB6.TwipsToPixelsX(400)
                .Height = VB6.TwipsToPixelsY(360)
                .Width = VB6.TwipsToPixelsX(200)
                .Tag = oWorkplace.sOID
                lCheckTop = lCheckTop + 480
            End With
            lWorkplace = lWorkplace + 1
        Next lMatArea
    Next
	
End Sub
''' <summary>
''' One 480-twip row per workplace plus two material rows, plus 150; e.g. 3 workplaces gives 480 * 5
''' + 150 = 2550 twips.
''' </summary>
Private Function lCalcPictureHeigth() As Integer
	
    lCalcPictureHeigth = 480 * (m_lMaxWorkplaces + 2) + 150
	
End Function
''' <summary>
''' Walks stations and workplaces in the same order as CreateControls so both counters hit the
''' matching controls; it sets no return value.
''' </summary>
Friend Function LoadData() As Boolean

	Dim oStation As CD_Station
	Dim oWorkplace As CD_Workplace
    Dim iIndex As Integer
    Dim iCheckBoxArrayIndex As Integer
    Dim bStationLeftLength As Boolean
    Dim bStationRightLength As Boolean

    iIndex = 0
    iCheckBoxArrayIndex = 0
    For Each oStation In oCDAta.oLine.collStations
        bStationLeftLength = True
        bStationRightLength = True
        For Each oWorkplace In oStation.collWorkPlace
            ' Both manually and automatically locked workplaces show as checked.
            If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Or oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                Me.chkWorkplaceLock(iCheckBoxArrayIndex).CheckState = System.Windows.Forms.CheckState.Checked
            End If
            ' A checkbox is editable only when the workplace has no process and is open or
            ' manually locked, so automatic locks stay read-only.
            If Not oWorkplace.HasProcess(True, "") And (oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Or oWorkplace.LockStatus = enumLockStatus.SS_OPEN) Then
                Me.chkWorkplaceLock(iCheckBoxArrayIndex).Enabled = True
            Else
                Me.chkWorkplaceLock(iCheckBoxArrayIndex).Enabled = False
            End If
            ' With the PMS feature every workplace checkbox is read-only.
            If oFeature.IsPMS Then
                Me.chkWorkplaceLock(iCheckBoxArrayIndex).Enabled = False
            End If
            iCheckBoxArrayIndex = iCheckBoxArrayIndex + 1
        Next
        ' A first locked area ending before the project's default station length marks that side
        ' as not editable.
        If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count > 0 Then
            If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Item(1).lEnd < oCDAta.oCSettings.oProject.DefaultStationLength Then
                bStationLeftLength = False
            End If
        End If
        If oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count > 0 Then
            If oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Item(1).lEnd < oCDAta.oCSettings.oProject.DefaultStationLength Then
                bStationRightLength = False
            End If
        End If
        ' A side's combo is disabled when its area is not empty, has more than one locked area, or
        ' failed the length test above; SaveData then leaves that side unchanged.
        If Not oStation.oContainerArea(enumSide.S_LEFT).IsEmpty Or oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count > 1 Or bStationLeftLength = False Then
            Me.cmbLeft(iIndex).Enabled = False
        End If
        If Not oStation.oContainerArea(enumSide.S_RIGHT).IsEmpty Or oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count > 1 Or bStationRightLength = False Then
            Me.cmbRight(iIndex).Enabled = False
        End If
        iIndex = iIndex + 1
    Next oStation
		
End Function
''' <summary>
''' Converts each combo's text from metres to millimetres and compares it with the area length,
''' stopping at the first excess; e.g. "5" on a 4500 area gives 5000 &gt; 4500 and False. Disabled
''' combos are checked too.
''' </summary>
Private Function lIsInputOk() As Boolean
	
	Dim oContainerArea As CD_ContainerArea
	Dim lIndex As Integer
	
	lIsInputOk = True
	
    For lIndex = 0 To m_lMaxStations - 1 Step 1
        oContainerArea = oCViewController.GetObjectFromOID(CStr(Me.cmbLeft(lIndex).Tag))
        If CDbl(Me.cmbLeft(lIndex).Text) * 1000 > oContainerArea.pGeometry.Length Then
            lIsInputOk = False
            Exit For
        End If
        oContainerArea = oCViewController.GetObjectFromOID(CStr(Me.cmbRight(lIndex).Tag))
        If CDbl(Me.cmbRight(lIndex).Text) * 1000 > oContainerArea.pGeometry.Length Then
            lIsInputOk = False
            Exit For
        End If
    Next lIndex

End Function
''' <summary>
''' Always takes item 1 until the collection is empty, so removal never disturbs an enumeration;
''' each removal is submitted as a delete.
''' </summary>
Private Sub lDeleteLockedAreas(ByRef oContainerArea As CD_ContainerArea)
	
	Dim oLockedArea As CD_LockedArea
	
	Do While oContainerArea.collLockedAreas.Count > 0
		oLockedArea = oContainerArea.collLockedAreas.Item(1)
		oContainerArea.RemoveLockedArea(oLockedArea)
		oCViewController.Submit(oLockedArea, enumHint.H_DELETE)
	Loop 
	
End Sub
''' <summary>
''' Enabled sides first lose all locked areas; a value above 0 then creates one locked area from
''' length minus value to length. E.g. area 4500 and "1.2" gives 3300 to 4500. Both sides pass the
''' same start and end.
''' </summary>
Friend Function SaveData() As Boolean
	
	Dim lIndex As Integer
	Dim lTotalWP As Integer
	Dim lLockedPosition As Integer
	Dim lLockedLength As Integer
	Dim oContainerArea As CD_ContainerArea
	Dim oLockedArea As CD_LockedArea
	Dim oWorkplace As CD_Workplace
	
	' The total workplace count equals the number of checkboxes CreateControls loaded.
	lTotalWP = oCDAta.oLine.collStations.GetTotalWorkplaceQuantity()
	
    For lIndex = 0 To m_lMaxStations - 1 Step 1
        If Me.cmbLeft(lIndex).Enabled Then
            oContainerArea = oCViewController.GetObjectFromOID(CStr(Me.cmbLeft(lIndex).Tag))
            ' Alle vorhandenen Locked Areas löschen
            lDeleteLockedAreas(oContainerArea)
            If CDbl(Me.cmbLeft(lIndex).Text) > 0 Then
                ' The Double result is stored in an Integer, which rounds under Option Strict Off.
                lLockedPosition = oContainerArea.pGeometry.Length - CDbl(Me.cmbLeft(lIndex).Text) * 1000
                lLockedLength = oContainerArea.pGeometry.Length
                oLockedArea = oContainerArea.CreateLockedArea(lLockedPosition, lLockedLength)
                oCViewController.Submit(oLockedArea, enumHint.H_INSERT)
            End If
        End If
        If Me.cmbRight(lIndex).Enabled Then
            oContainerArea = oCViewController.GetObjectFromOID(CStr(Me.cmbRight(lIndex).Tag))
            ' Alle vorhandenen Locked Areas löschen
            lDeleteLockedAreas(oContainerArea)
            If CDbl(Me.cmbRight(lIndex).Text) > 0 Then
                lLockedLength = oContainerArea.pGeometry.Length - CDbl(Me.cmbRight(lIndex).Text) * 1000
                lLockedPosition = oContainerArea.pGeometry.Length
                oLockedArea = oContainerArea.CreateLockedArea(lLockedLength, lLockedPosition)
                oCViewController.Submit(oLockedArea, enumHint.H_INSERT)
            End If
        End If
    Next lIndex
		
	For lIndex = 0 To lTotalWP - 1
        ' Disabled checkboxes are skipped, so those workplaces keep their lock status.
        If Me.chkWorkplaceLock(lIndex).Enabled Then
            oWorkplace = oCViewController.GetObjectFromOID(CStr(Me.chkWorkplaceLock(lIndex).Tag))
            ' An OID that does not resolve to an object is skipped.
            If IsSomething(oWorkplace) Then
                If Me.chkWorkplaceLock(lIndex).CheckState = System.Windows.Forms.CheckState.Checked Then
                    oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED
                Else
                    oWorkplace.LockStatus = enumLockStatus.SS_OPEN
                End If
            End If
        End If
	Next 
	
End Function
    Private Sub cmbLeft_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbLeft.KeyPress
        ' Passes digits, the decimal separator from gsDec_Sep and backspace as the allowed
        ' characters, with 5, to gKeyCheckOK; a KeyAscii of 0 returned from it marks the key as
        ' handled so it is dropped.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = Me.cmbLeft.GetIndex(eventSender)
        gKeyCheckOK(Me.cmbLeft(Index), "1234567890" & gsDec_Sep() & Chr(8), 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Same filtering as cmbLeft_KeyPress for the right-side combos.
    ''' </summary>
    Private Sub cmbRight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbRight.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = Me.cmbRight.GetIndex(eventSender)
        gKeyCheckOK(Me.cmbRight(Index), "1234567890" & gsDec_Sep() & Chr(8), 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

''' <summary>
''' Tag carries the result; Hide rather than Close keeps the instance so Tag stays readable.
''' </summary>
Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
	
	Me.Tag = "FALSE"
	Me.Hide()
	
End Sub

''' <summary>
''' Control reaches ErrorHandler on success too, so only a nonzero Err.Number is reported.
''' </summary>
Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

	On Error GoTo ErrorHandler
	
	If lIsInputOk Then
		SaveData()
		Me.Tag = "TRUE"
		Me.Hide()
	Else
		' On invalid input the form stays open for correction.
		MsgBox(TT("The locked length of the material area must be shorter or equal to the station length!"))
	End If
	
ErrorHandler: 
	If Err.Number Then
		Call gReportError("frmStationsverwaltung.cmdOK_Click", Err.Number, Err.Description)
	End If
	
End Sub

''' <summary>
''' Without stations no controls are built. The fields must be set before CreateControls, which
''' sizes the panels that PositionControls needs, and LoadData needs the loaded controls.
''' </summary>
Private Sub dlgStationsverwaltung_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	
	On Error GoTo ErrorHandler
    If oCDAta.oLine.collStations.Count = 0 Then Exit Sub
    m_lMaxStations = oCDAta.oLine.collStations.Count
    m_lMaxWorkplaces = oCDAta.oLine.collStations.GetMaxWorkplaceQuantity
    m_lSpace = 90

	CreateControls()
	
	PositionControls()
	Call LoadData()
	
	Call oCApp.gCenterForm(Me)
	Call TW(Me, Me.ToolTip1)
	
ErrorHandler: 
	If Err.Number Then
		Call gReportError("dlgStationsverwaltung::Form_Load", Err.Number, Err.Description)
	End If
	
End Sub

''' <summary>
''' Reached only from HScroll1_Scroll at EndScroll.
''' </summary>
Private Sub HScroll1_Change(ByVal newScrollValue As Integer)
	
	Call MoveCanvas()
	
End Sub

Private Sub MoveCanvas()
	
	' Only the X coordinate changes: picMiddle shifts left by 1050 twips per step, e.g. Value 2
	' puts it 2100 twips left of picLeft's right edge.
	picMiddle.SetBounds(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picLeft.Width) - HScroll1.Value * 1050.0), 0, 0, 0, System.Windows.Forms.BoundsSpecified.X)
	
	' The side panels are raised so the moving picMiddle slides beneath them.
	picLeft.BringToFront()
	picRight.BringToFront()
	
End Sub

Private Sub lInitScrollScale()
	
	Dim lVisibleStationQuantity As Integer
	Dim iSmallChange As Short
	
    ' Counts whole 1050-twip station columns between picLeft's right edge and picRight's left
    ' edge.
    lVisibleStationQuantity = Int((VB6.PixelsToTwipsX(picRight.Left) - (VB6.PixelsToTwipsX(picLeft.Left) + VB6.PixelsToTwipsX(picLeft.Width))) / 1050)
    With HScroll1
        ' Maximum is set so the highest reachable Value, Maximum - LargeChange + 1, equals
        ' stations minus visible. It is then shifted by the same amount LargeChange changes to 10,
        ' keeping that value: 12 stations, 8 visible gives Maximum 13, reachable 4.
        .Maximum = m_lMaxStations - lVisibleStationQuantity + .LargeChange - 1
        .Minimum = 0
        .SmallChange = 1
        iSmallChange = 10
        .Maximum = .Maximum + iSmallChange - .LargeChange
        .LargeChange = iSmallChange
        .Value = .Minimum
    End With
End Sub

Private Sub PositionControls()


	Dim lOnePixelOffset As Integer
	Dim lFormHeight As Integer
	
	' Width taken by the window border: outer width minus client width, in twips.
	lOnePixelOffset = VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.ClientRectangle.Width)
	
	With Me
		.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picLeft.Width) + VB6.PixelsToTwipsX(picMiddle.Width) + VB6.PixelsToTwipsX(picRight.Width) + lOnePixelOffset)
        ' Capped at four fifths of the primary screen width, e.g. 1536 pixels on a 1920-pixel
        ' screen.
        If .Width > CInt(Screen.PrimaryScreen.Bounds.Width * 4 / 5) Then
            .Width = CInt(Screen.PrimaryScreen.Bounds.Width * 4 / 5)
        End If
	End With
	
    With picRight
        ' picRight's width equals m_lSpace, so it fills the last 90 twips of the client area.
        .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - m_lSpace)
    End With
    picMiddle.Top = 0
    picMiddle.Left = picLeft.Width
    With HScroll1
        .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(picLeft.Width) - VB6.PixelsToTwipsX(picRight.Width))
        ' The scroll bar appears only when the space between the side panels is more than 6 twips
        ' narrower than picMiddle.
        If VB6.PixelsToTwipsX(.Width) < VB6.PixelsToTwipsX(picMiddle.Width) - 6 Then
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picMiddle.Top) + VB6.PixelsToTwipsY(picMiddle.Height) + m_lSpace)
            .Left = picMiddle.Left
            lInitScrollScale()
            m_bScrollVisible = True
            .Visible = True
        Else
            m_bScrollVisible = False
            .Visible = False
        End If
    End With
    ' Height of title bar and borders, added back so the client area fits the content.
    lFormHeight = VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(Me.ClientRectangle.Height)
    ' Client height = picture + OK button + two margins, plus the scroll bar and one margin when
    ' it is visible.
    Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picMiddle.Height) + VB6.PixelsToTwipsY(cmdOK.Height) + 2 * m_lSpace + IIf(m_bScrollVisible, VB6.PixelsToTwipsY(HScroll1.Height) + m_lSpace, 0) + lFormHeight)
    ' Cancel goes to the bottom-right corner and OK one margin to its left, on the same top.
    cmdAbbruch.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - m_lSpace - VB6.PixelsToTwipsX(cmdAbbruch.Width))
    cmdAbbruch.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - m_lSpace - VB6.PixelsToTwipsY(cmdAbbruch.Height))
    cmdOK.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdAbbruch.Left) - m_lSpace - VB6.PixelsToTwipsX(cmdOK.Width))
    cmdOK.Top = cmdAbbruch.Top
End Sub

''' <summary>
''' Thumb-tracking events are ignored; the canvas moves only when scrolling ends.
''' </summary>
Private Sub HScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScroll1.Scroll
        Select Case eventArgs.Type
    		Case System.Windows.Forms.ScrollEventType.EndScroll
    			HScroll1_Change(eventArgs.NewValue)
    	End Select
End Sub
End Class
