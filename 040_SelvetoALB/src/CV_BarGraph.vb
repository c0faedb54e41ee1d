' Draws a bar chart of workplace load in the form's AddFlow diagram and keeps it in step with
' model changes. UpdateView is the entry point. A full rebuild (lUpdateAll) clears the diagram,
' lets lCalcCornerData derive the time scale and column indexes for every visible variant, then
' draws the ruler, table row headers, cycle-time lines, station and workplace columns with their
' cells, and the process bars. Smaller changes only move, create or remove the affected nodes.
' Handled objects are taken off the shared m_dictChanges, and m_dictScreenObjects maps OIDs to
' nodes. Layout is worked out in twips from m_OffsetX and the baseline m_OffsetY, then scaled and
' converted to pixels.
Imports Lassalle.Flow
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CV_BarGraph
    Inherits CV_AbstractView

    '#########################################################################################
    'Klasse: CV_BarGraph
    'Beschreibung: Klasse des Balkendiagramms zum Anzeigen der Belastung der Stationen
    '#########################################################################################

    'interne Konstanten
    Private Const E_VIEW As enumView = modMain.enumView.V_BARGRAPH 'Enumerations-Wert der View
    ''' <summary>
    ''' Last mode passed to SetScrollZoom. SetScrollBars and ScrollNode branch on it, so it has to
    ''' be set before they run.
    ''' </summary>
    Private m_iZoomMode As Integer = 0
    ''' <summary>
    ''' Pending changed data objects for the current UpdateView run. Drawing and update methods
    ''' remove each object once its node has been built or refreshed. UpdateView keeps looping until
    ''' this is empty or its pass limit is reached.
    ''' </summary>
    Private m_dictChanges As CV_DataObjectDict
    Private m_eDisplayedWPValue As enumDisplayWPValue

    Public m_oPointedNode As Lassalle.Flow.Node

    Public eViewModeALBMixmode As enumViewModeMixMode ' Anzeigmodus für variantenübergreifende Paketsichten
    Public eViewModeALBZeit As enumViewMode ' Anzeigmodus des Balkendiagramms: Time, MaxTime oder Sequenz

    ''' <summary>
    ''' Read by bHideProcess and, through oCV_BarGraph, by lProcessPosition. VMM_SHOWACTIVEMODE
    ''' limits which variants' bars are shown or selectable.
    ''' </summary>
    Public eViewModeMult As enumViewMultMode
    Public eProcessModeALBZeit As enumProcessMode
    ''' <summary>
    ''' Stretch factor read through dBalancing2DScaleFactor by the lScaleView functions. They apply
    ''' it only when it is above 1, so 0 or 1 leaves coordinates unscaled.
    ''' </summary>
    Private m_d2DViewScaleFactor As Double
    Private m_enumBalancing2DScaleMode As enumBalancing2DScaleModes
    Private m_Ruler As Lassalle.Flow.Node
    ''' <summary>
    ''' Largest time in minutes the chart must show, taken over all visible variants by
    ''' lCalcCornerData. lUpdateAll resets it to 0 before each rebuild. The full ruler height stands
    ''' for this many minutes.
    ''' </summary>
    Private m_MaxCapacityTime As Double
    Private m_CycleTime As Double
    ''' <summary>
    ''' Vertical scale: m_OffsetY divided by m_MaxCapacityTime. Example: a 4400-twip bar area
    ''' showing 4.4 minutes gives 1000 twips per minute, so a 0.5-minute process bar is 500 twips
    ''' tall before weighting.
    ''' </summary>
    Private m_TwipsPerMinute As Double
    ''' <summary>
    ''' m_TwipsPerMinute converted to pixels. It is set by lCreateRulerDashes and used there to
    ''' space the tics and compute their labels.
    ''' </summary>
    Private m_RScale As Double
    ''' <summary>
    ''' Height of the bar area in twips and also the Y of its baseline: bars grow upward from it and
    ''' the table rows start just below it. lCalcCornerData sets it only while it is still 0, so
    ''' later calls keep the first value.
    ''' </summary>
    Private m_OffsetY As Double

    ''' <summary>
    ''' Width of one station column in twips when PMS is off. With PMS on, it is reset to 0 and then
    ''' grows station by station in lCreateStations. lCreateStationCell therefore reads it as the
    ''' left edge of the station being drawn.
    ''' </summary>
    Private m_StationWidth As Integer
    ''' <summary>
    ''' Workplace count of the first station. Non-PMS layouts divide a station's width by it, so
    ''' every station is laid out as if it had that many workplaces.
    ''' </summary>
    Private m_WPperStation As Integer

    ''' <summary>
    ''' Width in twips of the ruler and the row-header column. Every column, cell and bar X starts
    ''' at m_OffsetX + 60.
    ''' </summary>
    Private m_OffsetX As Double
    ''' <summary>
    ''' 315 twips from the constructor. The seven table rows below the baseline are this tall, and
    ''' lCalcCornerData reserves their space when sizing the bar area.
    ''' </summary>
    Private m_RowHeight As Integer 'Höhe einer Zeile

    ''' <summary>
    ''' Holds every node added through lAddRulerNode, keyed TIC@1, TIC@2 and so on. That covers the
    ''' ruler frame, its tics and labels, and the cycle-time lines and blocks, and ClearRuler
    ''' removes them all.
    ''' </summary>
    Private m_colRulerNodes As Collection

    Private m_dAddFlowHeight As Integer

    Public m_iBarGraphHeight As Integer
    Private Const SCROLLBARWIDTH As Short = 265

    ''' <summary>
    ''' Width of one workplace column in twips. lCalcStationWidth sets it to the default node height
    ''' times one more than the number of visible variants, leaving one bar slot per visible variant
    ''' plus spare room.
    ''' </summary>
    Private m_lWorkplaceWidth As Integer

    ''' <summary>
    ''' PMS only: maps a station OID to the station's width in twips, which is its visible
    ''' workplaces times m_lWorkplaceWidth.
    ''' </summary>
    Private dictStation2Width As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps a workplace OID to its 0-based column index across the whole line, counting only
    ''' visible workplaces. Column X is m_OffsetX + 60 + m_lWorkplaceWidth times this index. It is
    ''' filled by lCalcCornerData and cleared by lUpdateAll.
    ''' </summary>
    Private dictWP2SeqNr As New SortedDictionary(Of String, Integer)
    ''' <summary>
    ''' Maps a variant OID to its 1-based position among visible variants, which picks the bar slot
    ''' inside a workplace column. lUpdateAll adds or overwrites entries but never clears them.
    ''' Looking up a variant that was never visible throws KeyNotFoundException.
    ''' </summary>
    Private dictPV2VisibleSeqNr As New SortedDictionary(Of String, Integer)

    '****************************************************************************
    '### Referenz zum Balkendiagramm-Fenster
    '****************************************************************************
    Private internForm As frmBarGraph

    ''' <summary>
    ''' Creates the form on first use and again after it has been disposed, so callers never get
    ''' Nothing. A freshly created form is not visible, which makes the update methods exit until
    ''' Show runs.
    ''' </summary>
    Public ReadOnly Property oForm() As frmBarGraph
        Get
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmBarGraph
            End If
            Return internForm
        End Get
    End Property

    ''' <summary>
    ''' The diagram control on the current form; every node of the chart lives in its Nodes
    ''' collection.
    ''' </summary>
    Friend ReadOnly Property m_AddFlow() As Lassalle.Flow.AddFlow
        Get
            Return oForm.AddFlow_BarGraph
        End Get
    End Property

    Friend Property Visible() As Boolean
        Get
            Return oForm.Visible
        End Get
        Set(ByVal value As Boolean)
            oForm.Visible = value
        End Set
    End Property

    Public Overrides ReadOnly Property eView() As modMain.enumView
        Get
            Return modMain.enumView.V_BARGRAPH
        End Get
    End Property

    ''' <summary>
    ''' Sets the default view modes and the fixed layout sizes in twips. m_OffsetY is left at 0, so
    ''' the first lCalcCornerData call derives it from the control height.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        formCollection.Add("frmBarGraph")
        eViewModeALBZeit = enumViewMode.VM_TIME
        eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED
        eProcessModeALBZeit = enumProcessMode.PM_WORKAREA
        eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_NONE
        m_colRulerNodes = New Collection
        m_RowHeight = 315
        m_OffsetX = 2000
    End Sub

    ''' <summary>
    ''' Shows the form and then rebuilds the whole chart. The form must be shown first, because
    ''' UpdateView does nothing while it is hidden. Position and size are applied only when all four
    ''' strings are given, and each is converted with CInt, so a non-numeric string throws.
    ''' </summary>
    Public Function Show(Optional ByVal strstate As String = "", _
                         Optional ByVal strtop As String = "", _
                         Optional ByVal strleft As String = "", _
                         Optional ByVal strheight As String = "", _
                         Optional ByVal strwidth As String = "") As Boolean

        oForm.BackColor = System.Drawing.ColorTranslator.FromOle(14737632)

        oForm.Show()

        If (strtop <> "") And (strleft <> "") And (strheight <> "") And (strwidth <> "") Then
            oForm.WindowState = FormWindowState.Normal
            oForm.Top = CInt(strtop)
            oForm.Left = CInt(strleft)
            oForm.Height = CInt(strheight)
            oForm.Width = CInt(strwidth)
        End If

        ' Passing Nothing as the change list takes UpdateView's full-rebuild path.
        UpdateView(Nothing)

        Return True
    End Function

    ' @Method: lCalcCornerData
    ' @Comment: Berechnet Daten zu den Ecken des Balkendiagramms
    Private Function lCalcCornerData(Optional ByRef oProductVariant As CD_ProductVariant = Nothing, _
                                     Optional ByRef bScaleMustBeChanged As Boolean = False) As Boolean
        ' Derives the chart scale for one variant and fills the column lookups. It returns False,
        ' touching nothing else, when the control is too low for bars plus table. Otherwise it
        ' raises m_MaxCapacityTime if this variant needs more, recomputes m_TwipsPerMinute from
        ' the running maximum, sets bScaleMustBeChanged to True and returns True. dictWP2SeqNr
        ' keeps counting across stations, so indexes run 0, 1, 2 and so on over the whole line.
        Dim lCount As Integer
        Dim lVisibleWP As Integer
        Dim lWP As Integer
        Dim dCapacityTime As Double
        Dim dX As Double
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace

        lCalcCornerData = True

        ' Space needed below the bars: a 60-twip gap, seven table rows and another 60. With
        ' m_RowHeight at 315 this is 60 + 2205 + 60 = 2325 twips.
        Dim iOffsetNeeded As Integer = 60 + m_RowHeight * 7 + 60
        Dim dTimeForBChart As Double

        ' Bar-area height in twips is the control height minus 280 twips and minus the table
        ' space. Example: a 600-pixel control at 15 twips per pixel is 9000 twips, leaving 9000 -
        ' 280 - 2325 = 6395 twips.
        dTimeForBChart = VB6.PixelsToTwipsY(m_AddFlow.Height) - 4 * 70 - iOffsetNeeded
        If dTimeForBChart <= 0 Then Return False

        ' The value is kept from the first successful call, so later resizing of the window does
        ' not change the bar-area height.
        If m_OffsetY = 0 Then m_OffsetY = dTimeForBChart

        Dim lCycleTimeMax As Integer = 0
        lVisibleWP = 0
        lWP = 0
        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace

                ' And binds tighter than Or, so this reads (PMS and not locked) or not PMS. With
                ' PMS, locked workplaces are skipped; without PMS, every workplace counts. Both
                ' operands are evaluated, so IsLockedSomehow is called even when PMS is off.
                If oFeature.IsPMS And Not oWorkplace.IsLockedSomehow() Or Not oFeature.IsPMS Then
                    lVisibleWP = lVisibleWP + 1
                    dictWP2SeqNr(oWorkplace.sOID()) = lWP
                    lWP = lWP + 1
                End If

                dCapacityTime = Math.Round(oStation.dCycleTime(oProductVariant), 5)
                If dCapacityTime > lCycleTimeMax Then
                    lCycleTimeMax = CInt(dCapacityTime)
                End If

                dCapacityTime = Math.Round(oWorkplace.GetGrossTime(""), 5)

            Next oWorkplace

            ' With PMS, each station's width follows its own visible count. Otherwise all stations
            ' share one width based on the first station's workplace count. lVisibleWP is then
            ' reset for the next station.
            If oFeature.IsPMS Then
                dictStation2Width(oStation.sOID()) = lCalcStationWidth(lVisibleWP)
            Else
                m_StationWidth = lCalcStationWidth()
            End If

            lVisibleWP = 0
        Next

        ' Top of the scale in minutes: the first station's cycle time times the max-cycle factor
        ' plus 0.2 of headroom. Example: a cycle time of 2.0 and a factor of 2 give 2.0 * 2.2 =
        ' 4.4 minutes.
        dX = Math.Round(oCDAta.oLine.collStations(1).dCycleTime(oProductVariant) * (lCalcMaxCycleFactor(oProductVariant) + 0.2), 5)

        'Die maximale Zeit wird über alle Produktvarianten berechnet
        If m_MaxCapacityTime < dX Then m_MaxCapacityTime = dX
        bScaleMustBeChanged = True

        ' This is recomputed on each call from the running maximum. After lUpdateAll's loop over
        ' visible variants, it therefore fits the variant that needs the most time.
        m_TwipsPerMinute = (m_OffsetY / m_MaxCapacityTime)

    End Function

    ' @Method: lCalcStationWidth
    ' @Comment: Berechnet die Breite einer Station aus der Breite eines Arbeitsplatzes
    ' @Returns: Integer: Breite einer Station (twips)
    Private Function lCalcStationWidth(Optional ByRef iNumberOfVisibleWP As Integer = 0) As Integer
        ' Zero visible variants counts as one, so the workplace width never collapses. Example: a
        ' default node height of 300 twips and two visible variants give a workplace width of 300
        ' * 3 = 900 twips. With three workplaces at the first station, a non-PMS station is then
        ' 2700 twips wide. With PMS, a station passing 0 visible workplaces gets width 0.
        Dim iNoV_PV As Integer = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
        If iNoV_PV = 0 Then
            iNoV_PV = 1
        End If
        m_lWorkplaceWidth = CInt(oGlobalSettings.dDefaultNodeHeight * (iNoV_PV + 1))
        m_WPperStation = oCDAta.oLine.collStations(1).collWorkPlace.Count
        If Not oFeature.IsPMS Then
            Return m_lWorkplaceWidth * m_WPperStation
        Else
            Return m_lWorkplaceWidth * iNumberOfVisibleWP
        End If
    End Function

    ' @Method: lCalcWPHeight
    ' @Comment: Höhe des Arbeitsplatzes inklusive Zuschlag für die maximale Taktzeit
    Private Function lCalcWPHeight() As Integer
        ' Works from the first workplace of the first station. It recalculates the station and
        ' workplace positions, scales the workplace's geometry length and multiplies it by the
        ' max-cycle factor plus 0.2, the same headroom used in lCalcCornerData.
        Dim lCapacity As Integer
        Dim oStation As CD_Station = oCDAta.oLine.collStations(1)
        Dim oWorkplace As CD_Workplace = oStation.collWorkPlace(1)

        oStation.CalcPosition(False, 0, False)
        oWorkplace.CalcPosition(1, False)

        lCapacity = lScaleViewLengthCoordinate(oWorkplace.pGeometry.Length, oWorkplace)
        Return CInt(lCapacity * (lCalcMaxCycleFactor() + 0.2))

    End Function

    ' @Method: lFormatTic
    ' @Comment: Formatiert einen Tic im Lineal.
    ' @Args: Referenz zu Lineal-Node
    Private Sub lFormatTic(ByRef oNode As Lassalle.Flow.Node)

        With oNode
            .FillColor = ColorTranslator.FromWin32(BLACK)
            .Selectable = False
            .XMoveable = False
            .YMoveable = False
            .DrawColor = ColorTranslator.FromWin32(BLACK)
            .Shape.Style = CType(1, ShapeStyle)
        End With

    End Sub

    '@Method: SetScrollZoom()
    '@Comment: stellt den Vergrösserungs- bzw. Verkleinerungsfaktor des Balkendiagramms ein
    '@Parameter: Short: iMode (definiert die Art der Anpassung)
    Public Sub SetScrollZoom(Optional ByRef iMode As Short = enumZoom.Z_ZoomIn)
        ' Does nothing while the form is hidden. The mode is stored before the control changes,
        ' because SetScrollBars at the end and later ScrollNode calls branch on it. Set-actual and
        ' fit-vertically both reset the zoom to 1:1; fit-vertically also refreshes and scrolls to
        ' X 1, Y 0. Zoom-in stretches only horizontally by 1.5 and scrolls to the origin. Other
        ' modes leave zoom and scroll alone.
        Dim iX, iY As Integer
        Dim ptOldScrollPosition As System.Drawing.Point
        Dim ptNewScrollPosition As System.Drawing.Point

        If Not Me.Visible Then Exit Sub

        m_iZoomMode = iMode

        Select Case iMode
            Case enumZoom.Z_SetActual
                oForm.AddFlow_BarGraph.Zoom.X = 1
                oForm.AddFlow_BarGraph.Zoom.Y = 1
            Case enumZoom.Z_FitVertically
                oForm.AddFlow_BarGraph.Zoom.X = 1
                oForm.AddFlow_BarGraph.Zoom.Y = 1
                oForm.AddFlow_BarGraph.Refresh()
                With oForm.AddFlow_BarGraph
                    ptOldScrollPosition = New System.Drawing.Point(.ScrollPosition.X, .ScrollPosition.Y)
                    ptOldScrollPosition.X = 1
                    ptOldScrollPosition.Y = 0
                    .ScrollPosition = ptOldScrollPosition
                End With
            Case enumZoom.Z_ZoomIn
                oForm.AddFlow_BarGraph.Zoom.X = 1.5
                oForm.AddFlow_BarGraph.Zoom.Y = 1
                With oForm.AddFlow_BarGraph
                    ptNewScrollPosition = New System.Drawing.Point(.ScrollPosition.X, .ScrollPosition.Y)
                    ptNewScrollPosition.X = 0
                    ptNewScrollPosition.Y = 0
                    .ScrollPosition = ptNewScrollPosition
                End With

        End Select

        ' The form keeps its own copy of the horizontal zoom.
        oForm.ZoomFaktor = oForm.AddFlow_BarGraph.Zoom.X
        m_AddFlow.Refresh()
        SetScrollBars()
    End Sub

    ' @Method: SetScrollBars
    ' @Comment: Blendet die lokalen Scrollbars ein
    Private Sub SetScrollBars()
        ' The two 1:1 modes share one scrollbar display setting and zoom-in uses another. A mode
        ' value not listed leaves the current setting as it is.
        Select Case m_iZoomMode
            Case enumZoom.Z_SetActual
                m_AddFlow.ScrollbarsDisplayMode = CType(0, Lassalle.Flow.ScrollbarsDisplayMode)
            Case enumZoom.Z_FitVertically
                m_AddFlow.ScrollbarsDisplayMode = CType(0, Lassalle.Flow.ScrollbarsDisplayMode)
            Case enumZoom.Z_ZoomIn
                m_AddFlow.ScrollbarsDisplayMode = CType(1, Lassalle.Flow.ScrollbarsDisplayMode)
        End Select
    End Sub


    ' @Method: dBalancing2DScaleFactor
    ' @Comment: Set/Get die Eigenschaft dBalancing2DScaleFactor,
    '           die den Skalierungfaktor verwaltet
    Public Property dBalancing2DScaleFactor() As Double
        Get
            dBalancing2DScaleFactor = m_d2DViewScaleFactor
        End Get
        Set(ByVal Value As Double)
            m_d2DViewScaleFactor = Value
        End Set
    End Property

    ' @Method: eBalancing2DScaleMode
    ' @Comment: Set/Get die Eigenschaft eBalancing2DScaleMode,
    '           die den Modus der Skalierung verwaltet,
    '           s.a. Enum enumBalancing2DScaleModes
    Public Property eBalancing2DScaleMode() As enumBalancing2DScaleModes
        Get
            eBalancing2DScaleMode = m_enumBalancing2DScaleMode
        End Get
        Set(ByVal Value As enumBalancing2DScaleModes)
            m_enumBalancing2DScaleMode = Value
        End Set
    End Property

    ' @Method:          lCalcMaxCycleFactor
    ' @Comment:         Berechnet das Verhältnis der maximalen Kapazitätszeit
    '                   aller Arbeitsplätze zur Taktzeit
    ' @Returns:         Faktor (aufgerundet)
    Private Function lCalcMaxCycleFactor(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Integer
        ' Scans every workplace, visible or not, for the largest of its gross capacity time for
        ' the variant and its gross time. It divides that by the first station's cycle time for
        ' the variant and passes the ratio through Cap. Example: a largest time of 3.6 and a cycle
        ' time of 2.0 give Cap(1.8).
        Dim iMaxCapacity As Double
        Dim dCapacityTime As Double
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace

        ' Takes the larger of each workplace's gross capacity time and gross time, keeping the
        ' fractional minutes.
        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                dCapacityTime = Math.Round(oWorkplace.GetCapacityTime(oProductVariant, enumTimeType.TT_GROSS), 5)
                If dCapacityTime > iMaxCapacity Then
                    iMaxCapacity = dCapacityTime
                End If

                dCapacityTime = Math.Round(oWorkplace.GetGrossTime(""), 5)

                If dCapacityTime > iMaxCapacity Then
                    iMaxCapacity = dCapacityTime
                End If
            Next
        Next

        ' A zero cycle time for the variant gives a factor of 1.
        If oCDAta.oLine.collStations(1).dCycleTime(oProductVariant) = 0 Then Return 1
        ' A line with no work at all still yields Cap(1 / cycle time) instead of Cap(0). For
        ' example, a cycle time of 2.0 gives Cap(0.5).
        If iMaxCapacity = 0 Then iMaxCapacity = 1

        Return Cap(iMaxCapacity / oCDAta.oLine.collStations(1).dCycleTime(oProductVariant))

    End Function

    ' @Method: lFormatCell
    ' @Comment: Formatiert eine Zelle.
    ' @Args: Referenz zu Zellen-Node
    Private Sub lFormatCell(ByRef oCellNode As Lassalle.Flow.Node)

        ' Table cells are fixed: they cannot be selected or moved. lCreateWorkplaceCells makes the
        ' first cell of each column selectable again afterwards.
        With oCellNode
            .Selectable = False
            .XMoveable = False
            .YMoveable = False
            .Font = New System.Drawing.Font(New FontFamily("Arial Narrow"), 8, FontStyle.Regular)
            .Shape.Style = CType(31, ShapeStyle)
            .Alignment = CType(7, Lassalle.Flow.Alignment)
        End With

    End Sub

    '@Method: SetSelectedNode
    '@Comment: Selektiert den zum Screen-Objekt gehörenden Node im Balkendiagramm
    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Lassalle.Flow.Node
        ' Maps a selection made in another view to the matching bar-chart node. The key is rebuilt
        ' from the same OID with the bar-graph view and H_NOTHING, the form used when the drawing
        ' methods registered their nodes. A hidden form, an object from this view, an OID with no
        ' node here, or an exception all return Nothing. Exceptions are reported, not thrown.
        Dim oBarGraphScreenObject As CV_ScreenObject

        Try
            If Not Visible Then Return Nothing

            If oScreenObject.eView <> enumView.V_BARGRAPH Then
                oBarGraphScreenObject = m_dictScreenObjects(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_BARGRAPH, enumHint.H_NOTHING))
                If IsSomething(oBarGraphScreenObject) Then
                    m_AddFlow.SelectedItem = oBarGraphScreenObject.oNode_NET
                    ScrollNode(oBarGraphScreenObject.oNode_NET)
                    Return CType(m_AddFlow.SelectedItem, Lassalle.Flow.Node)
                End If
            End If

            Return Nothing
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            Return Nothing
        End Try
    End Function

    '@Method: ScrollNode()
    '@Comment: Positioniert einen gewünschten Node im Zentrum des sichtbaren Bereichs des Balkendiagramms
    '@Parameter: Node: oKnoten (der zu positionierende Node)
    Public Sub ScrollNode(ByRef oKnoten As Lassalle.Flow.Node)
        ' Centres the node horizontally in the two 1:1 modes: the left edge is the node X minus
        ' half the free width. Example: a node at X 900 that is 40 wide, in a 600-wide control,
        ' gives 900 - 280 = 620. When the control is narrower than the node, the result would
        ' exceed the node's X, so the scroll goes to 0 instead. The vertical scroll is always set
        ' to 0, and zoom-in mode leaves the position unchanged.
        Dim dLeft As Single
        Dim dTop As Single
        Dim ptScrollbarPosition As System.Drawing.Point

        Select Case m_iZoomMode
            Case enumZoom.Z_SetActual, enumZoom.Z_FitVertically
                dLeft = oForm.AddFlow_BarGraph.ScrollPosition.X
                dTop = oForm.AddFlow_BarGraph.ScrollPosition.Y
                dLeft = CSng(oKnoten.Location.X - ((m_AddFlow.Width - oKnoten.Size.Width) / 2))
                If dLeft > oKnoten.Location.X Then dLeft = 0
                ptScrollbarPosition = New System.Drawing.Point(CInt(dLeft), CInt(dTop))
                ptScrollbarPosition.X = CInt(dLeft)
                ptScrollbarPosition.Y = 0
                oForm.AddFlow_BarGraph.ScrollPosition = ptScrollbarPosition
            Case enumZoom.Z_ZoomIn

        End Select

        SetScrollBars()
        Exit Sub

    End Sub

    ' @Method: UpdateView()
    ' @Comment: Ansicht wird aktualisiert
    ' @Parameter: Dictionary der geänderten Objekte; Nothing aktualisiert die gesamte Ansicht
    Friend Sub UpdateView(ByRef dictChanges As CV_DataObjectDict)
        ' Entry point for all redraws. Each pass over m_dictChanges acts on the first entry only
        ' and then leaves the For Each, since the handlers remove entries from the dictionary
        ' being enumerated. CheckRemaining starts a fresh pass while entries are left.
        Dim bScaleMustBeChanged As Boolean
        Dim iPass As Integer
        Dim kvp As CV_DataObjectDict.C_Element

        'Prüft ob die Ansicht sichtbar ist
        If Not Visible Then Exit Sub

        Try
            'Abbruchbedingung
            If oForm Is Nothing Then Exit Sub

            'Liste ausblenden
            oCV_BarGraph.HideControl()

            ' A chart left empty (too low at its last update) has no nodes to update: it is drawn whole.
            If IsSomething(dictChanges) And m_AddFlow.Nodes.Count > 0 Then
                m_dictChanges = dictChanges
            Else 'Abarbeitung der gesamten Liste
                m_dictChanges = New CV_DataObjectDict
                lUpdateAll()
                GoTo CheckRemaining
            End If

NextPass:
            For Each kvp In m_dictChanges
                ' The entry's rLevel picks the work. From 7 upward, and from 5 to below 6,
                ' everything is rebuilt. From 6 to below 7, station cells and workplaces are
                ' refreshed and the chart is rescaled. From 2 to below 5, the entry is dropped
                ' without drawing. From 1 to below 2, process entries are applied. Anything below
                ' 1 is logged and ends the update with the remaining entries still pending.
                If kvp.DataObject.rLevel >= 7 Then
                    lUpdateAll()
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 6 Then
                    'Station hat sich geändert
                    lUpdateCausedByStation()

                    'Eckdaten und Skalierungsfaktor werden aktualisiert. Die Skalierung kann geändert werden
                    If lCalcCornerData(oCDAta.GetActiveModel, bScaleMustBeChanged) Then
                        If bScaleMustBeChanged Then lUpdateAll()
                    Else
                        lRemoveAll()
                    End If
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 5 Then
                    lUpdateAll()
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 4 Then
                    m_dictChanges.RemoveObject(kvp.DataObject)
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 3 Then
                    m_dictChanges.RemoveObject(kvp.DataObject)
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 2 Then
                    m_dictChanges.RemoveObject(kvp.DataObject)
                    Exit For
                ElseIf kvp.DataObject.rLevel >= 1 Then
                    lUpdateCausedByProcess()
                    Exit For
                Else
                    oCApp.Log(CStr(kvp.DataObject.rLevel), "Update_Something")
                    GoTo ShowList
                End If
            Next

CheckRemaining:
            If m_dictChanges.Count > 0 Then
                iPass += 1
                ' After more than ten passes with entries still left, a full rebuild runs and the
                ' loop ends, even if that rebuild left entries behind.
                If iPass > 10 Then
                    gDebugMsgBox("Restliche zu aktualisierende Objekte: " & CStr(m_dictChanges.Count))
                    lUpdateAll()
                    GoTo ShowList
                End If
                GoTo NextPass
            End If

ShowList:
            'Liste einblenden
            oCV_BarGraph.ShowControl()

        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Full rebuild, where the order matters. lCalcCornerData fills dictWP2SeqNr, the widths and
    ''' the time scale, and lCreateRuler needs m_TwipsPerMinute. The cycle-time loop fills
    ''' dictPV2VisibleSeqNr, which lCreateProcess reads. lCreateStations must run before the
    ''' processes so the columns and table exist. Errors are reported, and the chart is left as far
    ''' as it got.
    ''' </summary>
    Private Sub lUpdateAll()
        Try
            Dim oProductVariant As CD_ProductVariant
            Dim sModellName As String
            Dim oDataObject As CV_DataObjectDict.C_Element

            'Aktives Modell
            oProductVariant = oCDAta.GetActiveModel

            ' The active model must exist; its name becomes the window title.
            sModellName = oProductVariant.sName

            oForm.Text = sModellName + " - " + TT("Bar Chart")

            'Scroll-Position und Zoom merken
            Dim iScrollPosition As Integer = oForm.AddFlow_BarGraph.ScrollPosition.X
            Dim dZoomFactor As Double = m_AddFlow.Zoom.X

            lRemoveAll()

            'Löschen der beiden internen Dictionaries vor dem Update
            dictStation2Width.Clear()
            dictWP2SeqNr.Clear()

            ' These are reset so the maximum and widths are taken afresh over the visible variants
            ' below.
            m_MaxCapacityTime = 0
            m_StationWidth = 0

            If oFeature.IsPMS Then
                m_MaxCapacityTime = 0
            End If

            'Eckdaten für alle sichtbaren Varianten berechnen
            For Each oProductVariant In oCDAta.colProductVariant
                ' AndAlso keeps hidden variants from being measured at all, so only visible ones
                ' affect the scale.
                If oProductVariant.bVisible AndAlso Not lCalcCornerData(oProductVariant, False) Then
                    ' Too low for bars and table: the chart stays empty, and the pending changes are done.
                    m_dictChanges = New CV_DataObjectDict
                    Return
                End If
            Next

            ' Skalierung je nach Takt und Kapazität
            lCreateRuler()

            lCreateRowHeaders()

            Dim iVisiblePVSeq As Integer = 1
            For Each oProductVariant In oCDAta.colProductVariant
                If oProductVariant.bVisible Then
                    lDrawCycleTimeLine(oProductVariant, iVisiblePVSeq)
                    dictPV2VisibleSeqNr(oProductVariant.sOID) = iVisiblePVSeq
                    iVisiblePVSeq += 1

                    ' With PMS, m_StationWidth goes back to 0 here because lCreateStations uses it
                    ' as a running left edge.
                    If oFeature.IsPMS Then m_StationWidth = 0
                End If
            Next

            'Stationen zeichnen
            lCreateStations()

            'Prozesse zeichnen
            lCreateProcesses()

            ' Drops whatever is still pending, since the rebuild has covered it. This lets
            ' UpdateView's pass loop end.
            For Each oDataObject In m_dictChanges
                m_dictChanges.RemoveObject(oDataObject.DataObject)
            Next
            Return
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            Return
        End Try
    End Sub

    Private Sub lClear()
        If Not Visible Then Exit Sub

        lRemoveAll()
    End Sub

    ''' <summary>
    ''' Empties the chart: the screen-object map, the ruler nodes, all diagram nodes and the form's
    ''' own bar-graph bookkeeping. ClearRuler runs before Nodes.Clear so that m_colRulerNodes is
    ''' emptied too and lAddRulerNode restarts its TIC keys at 1. The function always returns True.
    ''' </summary>
    Private Function lRemoveAll() As Boolean
        m_dictScreenObjects.Clear()
        ClearRuler()
        oForm.AddFlow_BarGraph.Nodes.Clear()

        oForm.ResetBarGraphManagement()
        lRemoveAll = True

    End Function

    ''' <summary>
    ''' Handles station entries only. An update rewrites the station cell, found under the station
    ''' OID registered by lCreateStationCell, drops the station from m_dictChanges and refreshes the
    ''' column and cells of each visible workplace. An insert or delete triggers a full rebuild and
    ''' stops the loop.
    ''' </summary>
    Private Sub lUpdateCausedByStation()
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oDataObject As CV_DataObjectDict.C_Element

        Try

            'Scroll-Position und Zoom merken
            Dim iScrollPosition As Integer = oForm.AddFlow_BarGraph.ScrollPosition.X
            Dim dZoomFactor As Double = oForm.AddFlow_BarGraph.Zoom.X

            For Each oDataObject In m_dictChanges

                If oDataObject.DataObject.eClass() = enumClassType.CT_STATION Then
                    oStation = oDataObject.DataObject
                    Select Case oDataObject.Hint
                        Case enumHint.H_UPDATE

                            Dim oNode As Lassalle.Flow.Node = m_dictScreenObjects.ItemByOID(oStation.sOID()).oNode_NET
                            lStationTitleFormat(oNode, oStation)

                            m_dictChanges.RemoveObject(oStation)

                            'alle Workplaces aktualisieren
                            For Each oWorkplace In oStation.collWorkPlace

                                If oFeature.IsPMS And Not oWorkplace.IsLockedSomehow Or Not oFeature.IsPMS Then
                                    lUpdateWorkplace(oWorkplace)
                                    lUpdateWorkplaceCells(oWorkplace)
                                End If

                            Next

                        Case enumHint.H_INSERT
                            lUpdateAll()
                            Exit For

                        Case enumHint.H_DELETE
                            lUpdateAll()
                            Exit For
                    End Select

                End If
            Next

            Return
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            Exit Sub
        End Try

    End Sub

    'Name: lUpdateCausedByProcess
    Private Sub lUpdateCausedByProcess()
        'Variable Deklaration
        Dim oProcess As CD_Process
        ' Applies each process entry by its hint. An update repositions and restyles the bar and
        ' rebuilds its outgoing links, an insert adds a bar, and a delete removes it. The handlers
        ' take the entry off m_dictChanges once they have dealt with it. Entries of other classes
        ' are left for later passes.
        Dim oDataObject As CV_DataObjectDict.C_Element

        Try
            For Each oDataObject In m_dictChanges

                If oDataObject.DataObject.eClass() = enumClassType.CT_PROCESS Then
                    oProcess = oDataObject.DataObject

                    If IsSomething(oProcess) Then
                        Select Case oDataObject.Hint
                            Case enumHint.H_UPDATE
                                lUpdateProcess(oProcess, True)

                            Case enumHint.H_INSERT
                                lCreateProcess(oProcess)

                            Case enumHint.H_DELETE
                                lProcessRemove(oProcess)
                        End Select
                    End If

                End If

            Next

            Return
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            Exit Sub
        End Try

    End Sub

    'Name: lProcessRemove
    Private Function lProcessRemove(ByRef oProcess As CD_Process) As Boolean
        'Variable Deklaration
        Dim oScreenObject As CV_ScreenObject

        ' Removes a process bar together with its links. When no screen object exists for the OID,
        ' the change entry stays in m_dictChanges, so UpdateView keeps seeing it until its pass
        ' limit forces a full rebuild. The function always returns True.
        oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)

        'Prüft ob das Objekt vorhanden ist und
        'löscht alle Verknüpfungen zu und von dem Knoten
        If oScreenObject IsNot Nothing Then
            With oScreenObject.oNode_NET
                .InLinks.Clear()
                .OutLinks.Clear()

                'Objekt wird aus der Liste entfernt
                m_AddFlow.Nodes.Remove(oScreenObject.oNode_NET)

                'Element wird aus dem Dictionary entfernt
                m_dictScreenObjects.RemoveByKey(oScreenObject.sKey)
                m_dictChanges.RemoveObject(oProcess)
            End With
        End If

        Return True
    End Function

    'Name: ClearRuler
    'Entfernt alle Knoten des Lineals aus der Zeichenfläche
    Private Sub ClearRuler()
        'Variable Deklaration
        Dim iIndex As Short
        ' Walks the 1-based Collection from the end, so removing by index never shifts an item not
        ' yet visited. A node is taken out of the diagram only while the diagram still has nodes,
        ' but the collection entry is removed either way.
        Dim oTIC As Lassalle.Flow.Node

        'Prüfen ob Knoten vorhanden sind
        If m_colRulerNodes.Count = 0 Then Exit Sub

        'Knoten löschen
        For iIndex = m_colRulerNodes.Count To 1 Step -1
            oTIC = m_colRulerNodes(iIndex)
            If m_AddFlow.Nodes.Count > 0 Then
                m_AddFlow.Nodes.Remove(oTIC)
            End If
            m_colRulerNodes.Remove(iIndex)
        Next
    End Sub

    'Name: lUpdateCausedByWorkplace
    Private Sub lUpdateCausedByWorkplace()
        ' Workplace entries with an update hint get their column repositioned and their processes
        ' refreshed through lUpdateWorkplace. Insert and delete hints only reach gDebugStop, and
        ' entries of other classes are ignored.
        Dim oWorkplace As CD_Workplace
        Dim oStation As CD_Station
        Dim oDataObject As CV_DataObjectDict.C_Element

        Try

            For Each oDataObject In m_dictChanges

                If oDataObject.DataObject.eClass() = enumClassType.CT_WORKPLACE Then
                    oWorkplace = oDataObject.DataObject
                    oStation = oWorkplace.oStation

                    Select Case oDataObject.Hint
                        Case enumHint.H_UPDATE
                            lUpdateWorkplace(oWorkplace)
                        Case enumHint.H_INSERT
                            gDebugStop("")
                        Case enumHint.H_DELETE
                            gDebugStop("")
                    End Select

                End If

            Next

            Return
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            Return
        End Try

    End Sub

    Private Sub lCalculateScaleFactor()
        ' Works out the 2D stretch factor from the first workplace of the first station. The space
        ' needed is two node widths plus the number of variants minus one half, times a node
        ' width. The space available is the project's station width minus both material areas,
        ' shared among the workplaces. Example: a node width of 600 and 3 variants need 1200 + 2.5
        ' * 600 = 2700. A width of 5000 with 500 per material area and 4 workplaces gives 1000, so
        ' the factor is 2.7.
        Dim oWorkplace As CD_Workplace
        Dim dAreaWidth As Double
        Dim lVisibleWP As Integer
        Dim lVisibleWPWidth As Integer

        oWorkplace = oCDAta.oLine.collStations(1).collWorkPlace(1)
        If Not oWorkplace Is Nothing Then
            dAreaWidth = oGlobalSettings.dDefaultNodeWidth
            lVisibleWPWidth = CInt((oCDAta.oCSettings.oProject.DefaultStationWidth - oCDAta.oCSettings.oProject.DefaultMatAreaWidth * 2) / oCDAta.oLine.collStations(1).collWorkPlace.Count)
            lVisibleWP = oCDAta.colProductVariant.Count
            dAreaWidth = dAreaWidth * 2 + ((lVisibleWP - 0.5) * dAreaWidth)

            If m_enumBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
                If dAreaWidth > lVisibleWPWidth Then m_d2DViewScaleFactor = dAreaWidth / lVisibleWPWidth Else m_d2DViewScaleFactor = 1
                ' Factors above 199 become 100, and any factor whose rounded value has three
                ' digits is divided by 10. So 150 becomes 15, and 250 becomes 100 and then 10. A
                ' factor of 99.6 rounds to 100 and becomes 9.96.
                If m_d2DViewScaleFactor > 199 Then m_d2DViewScaleFactor = 100
                If Len(CStr(Math.Round(m_d2DViewScaleFactor, 0))) = 3 Then
                    m_d2DViewScaleFactor = m_d2DViewScaleFactor / 10
                End If
            Else
                m_d2DViewScaleFactor = 1
            End If
        End If

    End Sub

    Private Sub ShowControl()
        CType(m_AddFlow, Control).Visible = True 'Liste einblenden
    End Sub

    Private Sub HideControl()
        CType(m_AddFlow, Control).Visible = False 'Liste ausblenden
    End Sub

    ' @Method: lCreateStations
    ' @Comment: Zeichnen aller Stationen mit ihren Arbeitsplätzen und Zellen
    Private Sub lCreateStations()
        ' Draws the stations in line order. With PMS, each station's width is added after it is
        ' drawn, so m_StationWidth holds the next station's left edge and ends as the total width
        ' of all columns.
        Dim oStation As CD_Station
        For Each oStation In oCDAta.oLine.collStations

            lStationCreate(oStation)
            If oFeature.IsPMS Then m_StationWidth = m_StationWidth + dictStation2Width(oStation.sOID())
        Next
    End Sub

    ' @Method: lStationCreate
    ' @Comment: Zeichnen der Stationszelle und der Arbeitsplätze der Station
    ' @Returns: Boolean
    Private Function lStationCreate(ByRef oStation As CD_Station) As Boolean
        ' Draws the station cell, then, for each visible workplace, the column node, its
        ' screen-object entry keyed by the workplace OID, and its six table cells. The column
        ' frame is set to black and width 1 after lWorkplaceFormat, replacing the work-area frame
        ' that it sets.
        Dim oNode As Lassalle.Flow.Node
        Dim oWorkplace As CD_Workplace
        Dim oScreenObject As CV_ScreenObject

        lCreateStationCell(oStation)

        For Each oWorkplace In oStation.collWorkPlace
            If oFeature.IsPMS And Not oWorkplace.IsLockedSomehow Or Not oFeature.IsPMS Then
                oNode = lWorkplaceCreate(oWorkplace)
                lWorkplaceFormat(oNode, oWorkplace)
                oNode.DrawColor = ColorTranslator.FromWin32(BLACK)
                oNode.DrawWidth = 1

                'Workplace zum Screen-Dictionary hinzufügen
                oScreenObject = New CV_ScreenObject
                oScreenObject.SetData_NET(oNode, -1, oWorkplace.sOID(), oWorkplace, enumView.V_BARGRAPH, enumHint.H_NOTHING)
                m_dictScreenObjects.Add(oScreenObject)

                m_dictChanges.RemoveObject(oWorkplace)

                lCreateWorkplaceCells(oWorkplace)
            End If
        Next

        If Err.Number <> 0 Then
            gReportError("CV_BarGraph.lStationCreate", Err.Number, Err.Description, False, 16, "")
        End If

    End Function

    ' @Method: lStationTitleFormat
    ' @Comment: Formatiert einen Stationstitel-Node.
    ' @Args: Referenz zum Node, Referenz Station
    Private Sub lStationTitleFormat(ByRef oNode As Lassalle.Flow.Node, ByRef oStation As CD_Station)
        With oNode
            .Shape.Style = CType(31, ShapeStyle)
            .Text = oStation.sName
        End With
    End Sub

    ' @Method: lWorkplaceFormat
    ' @Comment: Formatiert einen Workplace-Node.
    ' @Args: Referenz zum Node, Referenz Workplace
    Private Sub lWorkplaceFormat(ByRef oWorkplaceNode As Lassalle.Flow.Node, _
                                 ByRef oWorkplace As CD_Workplace, _
                                 Optional ByRef bAt100 As Boolean = False)
        ' The lock status first sets shape and fill. An overloaded workplace then gets shape style
        ' 35, the Case Else style, back. Overloaded means a multi-cycle limit, utilisation above
        ' 1, overclocking, or the max-car feature together with ValbAV100. It also gets the
        ' FARBE_STATION fill when its total max time exceeds its cycle time, unless its status is
        ' SS_LOCKED. A multi-cycle count above 1 adds image 14. The Or chain is not
        ' short-circuited, so every test runs.
        Dim bDragAndDropWP As Boolean = False

        With oWorkplaceNode

            .Alignment = CType(8, Lassalle.Flow.Alignment)

            Select Case oWorkplace.LockStatus
                Case enumLockStatus.SS_MULTICYCLE
                    .Shape.Style = CType(33, ShapeStyle)
                    .FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)

                Case enumLockStatus.SS_DRIFT, enumLockStatus.SS_MANUAL_DRIFT
                    .Shape.Style = CType(34, ShapeStyle)
                    .FillColor = ColorTranslator.FromWin32(GREY)

                Case enumLockStatus.SS_LOCKED
                    .Shape.Style = CType(34, ShapeStyle)
                    .FillColor = ColorTranslator.FromWin32(GREY)
                    bDragAndDropWP = True

                Case enumLockStatus.SS_MANUALLYLOCKED
                    .Shape.Style = CType(34, ShapeStyle)
                    .FillColor = ColorTranslator.FromWin32(FARBE_STATION_GESPERRT)

                Case Else
                    .Shape.Style = CType(35, ShapeStyle)
                    .FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)

            End Select

            If IsSomething(oWorkplace.GetActiveRelWPList) Then

                If oWorkplace.lMultiCycleLimit > 0 _
                Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False) > 1 _
                Or oWorkplace.IsOverclocked(False) _
                Or (oFeature.IsFeatureSet(enumFeature.F_SHOW_OVERCLOCKED_MAXCAR) And ValbAV100()) Then
                    .Shape.Style = CType(35, ShapeStyle)
                    If oWorkplace.TotalMaxTime(oCDAta.GetActiveModel.sOID) > oWorkplace.dCycleTime(oCDAta.GetActiveModel) Then
                        If Not bDragAndDropWP Then .FillColor = ColorTranslator.FromWin32(FARBE_STATION)
                    End If
                    If oWorkplace.lMultiCycleCount > 1 Then .ImageIndex = 14
                End If
            End If

            'Rahmendicke
            .DrawWidth = 5
            'Rahmenfarbe
            If oWorkplace.oWorkArea.lColor > 0 Then .DrawColor = ColorTranslator.FromWin32(oWorkplace.oWorkArea.lColor)
            'Schriftattribute
            .Font = New System.Drawing.Font(New FontFamily("Arial"), 8, FontStyle.Bold)

            .Hidden = False
            .XMoveable = False
            .YMoveable = False
            .Selectable = False
            .ZOrder = 1

        End With
        oCV_WPList.lUpdateInitHeader()
    End Sub


    Private Function lProcessCreate(ByRef oProcess As CD_Process) As Lassalle.Flow.Node

        ' Adds the bar at a placeholder spot with the default size; lProcessPosition sets its real
        ' place and size right afterwards.
        lProcessCreate = m_AddFlow.Nodes.Add( _
                        100, 100, _
                        CType(oGlobalSettings.dDefaultNodeWidth, Single), _
                        CType(oGlobalSettings.dDefaultNodeHeight, Single))

    End Function

    ''' <summary>
    ''' Repositions and restyles a bar that already has a screen object. Processes without a
    ''' workplace are skipped.
    ''' </summary>
    Private Sub lDrawProcess(ByRef oProcess As CD_Process, Optional ByRef oProductVariant As CD_ProductVariant = Nothing)
        Dim oNode As Lassalle.Flow.Node
        Dim oScreenObject As CV_ScreenObject

        If IsSomething(oProcess.oWorkplace) Then

            oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
            oNode = oScreenObject.oNode_NET

            lProcessPosition(oNode, oProcess, lGetPVvisibleSeqNr(oProcess.oProductVariant))

            lProcessFormat(oNode, oProcess)
        End If
    End Sub

    ''' <summary>
    ''' Creates bars for every process of every visible variant. lCreateProcess places each bar by
    ''' its number in dictPV2VisibleSeqNr, so that map must be filled first, as lUpdateAll does
    ''' before calling this.
    ''' </summary>
    Private Function lCreateProcesses() As Boolean
        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant
        Dim iVisiblePVSeq As Integer

        iVisiblePVSeq = 1

        For Each oProductVariant In oCDAta.colProductVariant
            If oProductVariant.bVisible Then
                For Each oProcess In oProductVariant.collProcessGraph
                    lCreateProcess(oProcess, iVisiblePVSeq)
                Next oProcess
                iVisiblePVSeq += 1
            End If
        Next oProductVariant
    End Function

    ''' <summary>
    ''' Builds one bar and registers it under the process OID so that later updates and removals can
    ''' find it. Processes without a workplace are skipped and keep their change entry.
    ''' lUpdateProcess also calls this for a process that has no bar yet.
    ''' </summary>
    Private Function lCreateProcess(ByRef oProcess As CD_Process, Optional iVisiblePVSeq As Integer = 0) As Boolean
        Dim oNode As Lassalle.Flow.Node
        Dim oScreenObject As CV_ScreenObject

        If IsSomething(oProcess) Then
            If IsSomething(oProcess.oWorkplace) Then
                ' Processes of hidden variants get no node; their change entry is dropped.
                If Not oProcess.oProductVariant.bVisible Then
                    m_dictChanges.RemoveObject(oProcess)
                    Return False
                End If
                oNode = lProcessCreate(oProcess)

                oScreenObject = New CV_ScreenObject
                oScreenObject.SetData_NET(oNode, -1, oProcess.sOID, oProcess, enumView.V_BARGRAPH, enumHint.H_NOTHING)
                m_dictScreenObjects.Add(oScreenObject)

                m_dictChanges.RemoveObject(oProcess)

                lProcessFormat(oNode, oProcess)

                lProcessPosition(oNode, oProcess, dictPV2VisibleSeqNr(oProcess.oProductVariant.sOID))
            End If
        End If
    End Function

    ''' <summary>
    ''' Hides a process when either test fails. Variant test: in show-active mode it passes only in
    ''' average mix mode, or for the active variant in separated mode; in other modes it always
    ''' passes. Time test: in max-time view only max-car processes pass, while any other view passes
    ''' all. Example: max-time view, separated mode and the active variant, but not max-car, returns
    ''' True.
    ''' </summary>
    Private Function bHideProcess(ByRef oProcess As CD_Process) As Boolean
        Dim bHide As Boolean = False

        Dim bZeitArtSichtAnzeigen As Boolean
        Dim bMultiProductSichtAnzeigen As Boolean

        'ggf. Prozess inaktiv im Multimodus setzen

        If eViewModeMult = modMain.enumViewMultMode.VMM_SHOWACTIVEMODE Then

            If (eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED And oProcess.oProductVariant.bActive) Or (eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE) Then
                bMultiProductSichtAnzeigen = True
            End If
        Else
            bMultiProductSichtAnzeigen = True
        End If
        If (eViewModeALBZeit = enumViewMode.VM_MAXTIME And oProcess.bIsMaxCarProcess()) Or (Not eViewModeALBZeit = enumViewMode.VM_MAXTIME) Then
            bZeitArtSichtAnzeigen = True
        End If

        ' ggf. nicht Anzeigen

        If Not bMultiProductSichtAnzeigen Or Not bZeitArtSichtAnzeigen Then
            bHide = True
        End If

        Return bHide


    End Function

    ''' <summary>
    ''' Places a bar in twips and then converts it to pixels through the lScaleView functions. X
    ''' picks the workplace column and the variant's slot within it. Y grows upward from the
    ''' baseline m_OffsetY, so a bar's top is the baseline minus the start offset minus its height.
    ''' Errors are reported and leave the node where it was.
    ''' </summary>
    Private Sub lProcessPosition(ByRef oNode As Lassalle.Flow.Node, ByRef oProcess As CD_Process, Optional iVisiblePVSeq As Integer = 0)

        Try

            Dim iWidth As Integer
            Dim iHeight As Integer
            Dim iX_Position As Integer
            Dim oPoint As typeLPoint
            Dim i_WP_spacing As Integer

            Dim oStation As CD_Station
            Dim oWorkplace As CD_Workplace

            oStation = oProcess.oWorkplace.oStation
            oWorkplace = oProcess.oWorkplace

            iWidth = CInt(oGlobalSettings.dDefaultNodeHeight)
            ' Spacing between workplace columns in the non-PMS layout: a station's width split
            ' evenly over the first station's workplace count.
            i_WP_spacing = CInt(m_StationWidth / m_WPperStation)

            iX_Position = CInt(m_OffsetX + 60)

            ' The per-variant delta is added and then subtracted again. For an unlocked PMS
            ' workplace, the net X is m_OffsetX + 60 + column index * workplace width + half a
            ' slot + (visible number - 1) * slot. Example: 2000 + 60 + 2 * 900 + 150 + 1 * 300 =
            ' 4310 twips for column 2 and variant 2 with 300-twip slots. Locked workplaces keep
            ' m_OffsetX + 60.
            If (oFeature.IsPMS And Not oWorkplace.IsLockedSomehow) Then
                Dim iNoV_PV As Integer = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
                Dim i_WP_spacing_inside_WP As Integer = CInt(m_lWorkplaceWidth / iNoV_PV)
                Dim i_VisibleSeq_wise_delta As Integer = i_WP_spacing_inside_WP * (iVisiblePVSeq - 1)

                iX_Position = iX_Position + i_VisibleSeq_wise_delta
                iX_Position = iX_Position + m_lWorkplaceWidth * dictWP2SeqNr(oWorkplace.sOID())
                iX_Position = iX_Position - i_VisibleSeq_wise_delta

                iX_Position = CInt(iX_Position + (iWidth / 2))
                iX_Position = iX_Position + (iVisiblePVSeq - 1) * iWidth
            End If


            Select Case eViewModeALBMixmode
                Case enumViewModeMixMode.VG_SEPERATED
                    ' Varianten getrennt anzeigen

                    If oFeature.IsPMS Then
                        oPoint.X = iX_Position
                    Else
                        ' x-Position der Station und des Arbeitsplatzes (WP) berechnen
                        oPoint.X = CInt(m_OffsetX + 60 + ((oStation.GetSequenceNumber - 1) * m_StationWidth) _
                                        + i_WP_spacing * (oWorkplace.GetSequenceNumber(Nothing) - 1) _
                                        + (iWidth / 2) + (iVisiblePVSeq - 1) * iWidth)
                    End If

                    Select Case eViewModeALBZeit
                        Case enumViewMode.VM_FIXEDLENGTH

                            iHeight = CInt(oGlobalSettings.dDefaultNodeWidth)
                            ' Fixed length: every bar is one default node width tall and is
                            ' stacked by its order among all processes on the workplace,
                            ' regardless of duration.
                            oPoint.Y = CInt(m_OffsetY - ((oWorkplace.GetSeqNumberOfAll(oProcess) - 1) * iHeight) - iHeight)

                        Case enumViewMode.VM_MAXTIME

                            ' Max-time view: only max-car processes get a height, weighted by the
                            ' variant's weight; other processes sit at their start with height 0.
                            iHeight = CInt(IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0) * m_TwipsPerMinute * oProcess.oProductVariant.dWeight)
                            oPoint.Y = CInt(m_OffsetY - (oWorkplace.GetMaxStartTime(oProcess) * m_TwipsPerMinute) - iHeight)

                        Case enumViewMode.VM_TIME

                            ' Time view example: 1000 twips per minute, 0.5 minutes and a weight
                            ' of 0.8 give a 400-twip bar. A start of 1.2 minutes puts its top at
                            ' 4400 - 1200 - 400 = 2800 with a baseline of 4400.
                            iHeight = CInt(oProcess.dTime * m_TwipsPerMinute * oProcess.oProductVariant.dWeight)
                            oPoint.Y = CInt(m_OffsetY - (oProcess.GetStartTime(False) * m_TwipsPerMinute) - iHeight)
                    End Select

                Case enumViewModeMixMode.VG_AVERAGE
                    'Varianten gemittelt anzeigen

                    If oFeature.IsPMS Then
                        oPoint.X = iX_Position
                    Else
                        ' Average mode takes the slot from GetSequence - 0.5 instead of the
                        ' visible number.
                        oPoint.X = CInt(m_OffsetX + 60 + ((oWorkplace.oStation.GetSequenceNumber - 1) * m_StationWidth) _
                                        + (oWorkplace.GetSequenceNumber(Nothing) - 1) * i_WP_spacing _
                                        + ((oProcess.oProductVariant.GetSequence - 0.5) * iWidth))
                    End If

                    ' In show-active mode, bars of other variants cannot be selected. Heights in
                    ' this mode are not multiplied by the variant weight, unlike in separated
                    ' mode.
                    If oCV_BarGraph.eViewModeMult = enumViewMultMode.VMM_SHOWACTIVEMODE Then
                        If oProcess.oProductVariant.sOID <> oCDAta.GetActiveModel.sOID Then
                            oNode.Selectable = False
                        End If
                    End If

                    Select Case eViewModeALBZeit
                        Case enumViewMode.VM_FIXEDLENGTH

                            iHeight = CInt(oGlobalSettings.dDefaultNodeWidth)
                            oPoint.Y = CInt(m_OffsetY - (((oProcess.oWorkplace.GetSequenceNumber(oProcess)) - 1) * iHeight) - iHeight)

                        Case enumViewMode.VM_MAXTIME

                            'Zeit-Balken berechnen (absolute Länge der Zeitdauer in twips)
                            iHeight = CInt(IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0.0) * m_TwipsPerMinute)
                            oPoint.Y = CInt(m_OffsetY - (oProcess.dGetMaxTimeStartTime * m_TwipsPerMinute) - iHeight)

                        Case enumViewMode.VM_TIME

                            iHeight = CInt(oProcess.dTime * m_TwipsPerMinute)
                            oPoint.Y = CInt(m_OffsetY - (oProcess.GetStartTime(False) * m_TwipsPerMinute) - iHeight)
                    End Select

            End Select

            ' Positions above or left of the drawing area are pinned to 0 before scaling.
            If oPoint.X < 0 Then oPoint.X = 0
            If oPoint.Y < 0 Then oPoint.Y = 0

            'Skalierte Position und Größe des Nodes setzen
            With oNode

                Dim oSize As New System.Drawing.SizeF(oNode.Size)
                Dim oLocation As New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)

                oLocation.X = lScaleViewXCoordinate(oPoint.X, oProcess)
                oLocation.Y = lScaleViewYCoordinate(oPoint.Y, oProcess)
                oSize.Height = lScaleViewLengthCoordinate(iHeight, oProcess)
                oSize.Width = lScaleViewWidthCoordinate(iWidth, oProcess)
                .Size = oSize
                .Location = oLocation
            End With

        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ' @Method: lProcessFormat
    ' @Comment: Formatiert einen Prozess-Node.
    ' @Args: Referenz zum Node, Referenz Process
    Private Sub lProcessFormat(ByRef oNode As Lassalle.Flow.Node, ByRef oProcess As CD_Process)
        oCAddFlowView.ProcessFormat_NET(oNode, oProcess, CType(10, enumView), True, False)
    End Sub

    ' @Method: lStationTitleCreate
    ' @Comment: Erzeugt einen Stationstitel-Node.
    ' @Returns: Node des Stationstitels
    Private Function lStationTitleCreate(ByRef oStation As CD_Station) As Lassalle.Flow.Node
        ' Station geometry is read rotated: its Length becomes the node width and its Width the
        ' height. The 500-twip-tall title node sits 10 below the scaled bottom of the station.
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iX_Position As Integer
        Dim iY_Position As Integer
        iX_Position = lScaleViewXCoordinate(oStation.pGeometry.X, oStation)
        iY_Position = lScaleViewYCoordinate(oStation.pGeometry.Y, oStation)
        iWidth = lScaleViewWidthCoordinate(oStation.pGeometry.Length, oStation)
        iHeight = lScaleViewLengthCoordinate(oStation.pGeometry.Width, oStation)
        lStationTitleCreate = m_AddFlow.Nodes.Add(CSng(iX_Position), CSng(iY_Position + iHeight + 10), CSng(iWidth), 500)

    End Function

    ' @Method: lStationTitlePosition
    ' @Comment: Positioniert einen Stationstitel-Node.
    ' @Args: Referenz zum Node, Referenz zur Station
    Private Sub lStationTitlePosition(ByRef oNode As Lassalle.Flow.Node, _
                                    ByRef oStation As CD_Station)
        ' Recomputes a title node's place and size from the station geometry, with the 10-twip gap
        ' and the 500-twip height applied before scaling.
        Dim oSize As New System.Drawing.SizeF(oNode.Size)
        Dim oLocation As New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)

        oLocation.X = lScaleViewXCoordinate(oStation.pGeometry.X, oStation)
        oLocation.Y = lScaleViewYCoordinate(oStation.pGeometry.Y + oStation.pGeometry.Width + 10, oStation)
        oSize.Width = lScaleViewWidthCoordinate(oStation.pGeometry.Length, oStation)
        oSize.Height = lScaleViewLengthCoordinate(500, oStation)
        oNode.Size = oSize
        oNode.Location = oLocation

    End Sub

    ' @Method: lWorkplaceCreate
    ' @Comment: Erzeugt einen Workplace-Node.
    ' @Returns: Node des Arbeitsplatzes
    Private Function lWorkplaceCreate(ByRef oWorkplace As CD_Workplace) As Lassalle.Flow.Node
        ' Creates the column node as a 1 by 1 placeholder, marks it with the workplace OID and the
        ' workplace class, and then sizes it through lWorkplacePosition.
        Dim oNode As Lassalle.Flow.Node

        oNode = m_AddFlow.Nodes.Add(0, 0, 1, 1)

        oNode.Properties("Key").Value = oWorkplace.sOID()
        oNode.Tag = oWorkplace.sOID()
        oNode.Properties("UserData").Value = enumClassType.CT_WORKPLACE
        lWorkplacePosition(oNode, oWorkplace)

        Return oNode
    End Function

    ' @Method: lWorkplacePosition
    ' @Comment: Positioniert einen Workplace-Node.
    ' @Args: Referenz zum Node, Referenz zum Arbeitsplatz
    Private Function lWorkplacePosition(ByRef oNode As Lassalle.Flow.Node, ByRef oWorkplace As CD_Workplace) As Lassalle.Flow.Node

        ' The column runs from Y 0 down to the baseline, so it is m_OffsetY tall and one workplace
        ' width wide. PMS uses the line-wide column index; otherwise it uses the station and
        ' in-station offsets as in lProcessPosition. Bars line up with their columns only while
        ' the two formulas agree.
        Dim oSize As New System.Drawing.SizeF(oNode.Size)
        Dim oLocation As New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)

        If oFeature.IsPMS Then
            oLocation.X = CSng(VB6.TwipsToPixelsX(m_OffsetX + 60 + m_lWorkplaceWidth * dictWP2SeqNr(oWorkplace.sOID())))
        Else
            oLocation.X = CSng(VB6.TwipsToPixelsX(m_OffsetX + 60 + ((oWorkplace.oStation.GetSequenceNumber - 1) * m_StationWidth) + ((m_StationWidth / m_WPperStation) * (oWorkplace.GetSequenceNumber(Nothing) - 1))))
        End If

        oLocation.Y = 0
        oSize.Width = CSng(VB6.TwipsToPixelsX(m_lWorkplaceWidth))
        oSize.Height = CSng(VB6.TwipsToPixelsX(m_OffsetY))
        oNode.Size = oSize
        oNode.Location = oLocation

    End Function

    ' @Method: lUpdateWorkplace
    ' @Comment: Aktualisiert den Arbeitsplatz mit Nachfolgern und alle Prozesse an diesem Arbeitsplatz
    ' @Args: Referenz zum Arbeitsplatz
    Private Sub lUpdateWorkplace(ByRef oWorkplace As CD_Workplace)

        'Aktualisiert den Workplace-Node
        Dim oNode As Lassalle.Flow.Node = m_dictScreenObjects.ItemByOID(oWorkplace.sOID()).oNode_NET
        ' Needs an existing screen object for the workplace. It repositions the column and drops
        ' the workplace from m_dictChanges.
        lWorkplacePosition(oNode, oWorkplace)

        m_dictChanges.RemoveObject(oWorkplace)

        'Falls der Workplace Multicycle ist, auch die Nachfolger zeichnen
        Dim oNextWorkplace As CD_Workplace

        ' A multi-cycle workplace also moves and restyles the chain of following workplaces, as
        ' long as each one is SS_LOCKED. Each next workplace comes from GetNextWorkplace or, when
        ' that is Nothing, from GetNextWorkplaceforDrift. The walk stops at the first workplace
        ' with another status or at the end of the chain.
        If oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Then
            If oWorkplace.GetNextWorkplace Is Nothing Then
                oNextWorkplace = oWorkplace.GetNextWorkplaceforDrift
            Else
                oNextWorkplace = oWorkplace.GetNextWorkplace
            End If

            Do While IsSomething(oNextWorkplace)
                If oNextWorkplace.LockStatus <> enumLockStatus.SS_LOCKED Then
                    Exit Do
                End If
                oNode = m_dictScreenObjects.ItemByOID(oNextWorkplace.sOID()).oNode_NET
                lWorkplacePosition(oNode, oNextWorkplace)
                lWorkplaceFormat(oNode, oNextWorkplace)
                If oNextWorkplace.GetNextWorkplace Is Nothing Then
                    oNextWorkplace = oNextWorkplace.GetNextWorkplaceforDrift
                Else
                    oNextWorkplace = oNextWorkplace.GetNextWorkplace
                End If

            Loop
        End If

        'Prozesse aktualisieren, die an diesem Arbeitsplatz laufen
        For Each relWPList As CD_RelPWList In oWorkplace.colRelRWList
            If relWPList.oProductVariant.bVisible Then
                For Each oProcessWokplace As CDR_ProcessWorkplace In relWPList.colProcessWorkplace
                    lUpdateProcess(oProcessWokplace.oProcess)
                Next
            End If
        Next
    End Sub


    ' @Method: lUpdateProcess
    ' @Comment: Aktualisiert einen Prozess-Node.
    ' @Args: Referenz zu Process, Links neu aufbauen - default = false
    Private Sub lUpdateProcess(ByRef oProcess As CD_Process, Optional ByRef bRebuildLinks As Boolean = False)
        ' Without a screen object the bar is created; otherwise it is moved and restyled for the
        ' variant's visible slot. In both cases the change entry is removed.
        Dim oProcessRelation As CDR_Process
        Dim oLink As Lassalle.Flow.Link
        Dim oNode As Lassalle.Flow.Node
        Dim iVisiblePVSeq As Integer

        Dim oScreenObject As CV_ScreenObject
        oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)


        If oScreenObject Is Nothing Then
            lCreateProcess(oProcess)
        Else
            oNode = oScreenObject.oNode_NET

            iVisiblePVSeq = lGetPVvisibleSeqNr(oProcess.oProductVariant)

            'Prozess-Symbol positionieren
            lProcessPosition(oNode, oProcess, iVisiblePVSeq)

            'Prozess formatieren
            lProcessFormat(oNode, oProcess)
        End If

        If IsSomething(m_dictChanges) Then m_dictChanges.RemoveObject(oProcess)


        ' Outgoing links are cleared and rebuilt only for relations whose out side is this
        ' process, so each link is drawn once, from its source. A newly created bar leaves oNode
        ' as Nothing here, so nothing is cleared, but its links are still created.
        If bRebuildLinks Then
            If IsSomething(oNode) Then oNode.OutLinks.Clear()

            'neu zeichnen
            For Each oProcessRelation In oProcess.collProcessRelations
                If IsSomething(oProcessRelation.oOut) Then
                    If oProcessRelation.oOut.sOID = oProcess.sOID Then
                        oLink = oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                        If IsSomething(oLink) Then
                        End If
                    End If
                End If
            Next
        End If

        'In der MaxTime-Ansicht die Links von Prozessen ohne MaxCar ausblenden
        If (eViewModeALBZeit = enumViewMode.VM_MAXTIME) And Not oProcess.bIsMaxCarProcess() Then
            oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
            ' A process of a hidden variant has no node.
            If IsSomething(oScreenObject) Then
                oNode = oScreenObject.oNode_NET

                For Each oHiddenLink As Lassalle.Flow.Link In oNode.Links
                    oHiddenLink.Hidden = True
                    oHiddenLink.Selectable = False
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' The ruler frame fills the top-left corner: m_OffsetX wide and as tall as the bar area, both
    ''' converted to pixels. It is added through lAddRulerNode so that ClearRuler removes it.
    ''' lCreateRulerDashes and lDrawCycleTimeLine measure against its height, so this must run after
    ''' the scale is known and before those two.
    ''' </summary>
    Private Sub lCreateRuler()
        Dim iLeft As Double
        Dim iTop As Double

        ' Linke Leiste (Lineal) zeichnen
        iLeft = VB6.TwipsToPixelsX(m_OffsetX)
        iTop = VB6.TwipsToPixelsY(m_OffsetY)

        m_Ruler = lAddRulerNode(0, 0, iLeft, iTop)

        'Rechteck für die linke Leiste (Lineal)
        With m_Ruler
            .FillColor = ColorTranslator.FromWin32(WHITE)
            .Selectable = False
            .XMoveable = False
            .YMoveable = False
            .DrawColor = ColorTranslator.FromWin32(BLACK)
            .Shape.Style = CType(35, ShapeStyle)
        End With

        lCreateRulerDashes()
    End Sub

    ''' <summary>
    ''' Draws a black bar 20 high and 5 below the baseline, spanning the ruler and all stations at
    ''' m_StationWidth each.
    ''' </summary>
    Private Sub lCreateGridTopLine()
        Dim oNode As Lassalle.Flow.Node

        ' Zeichnen des oberen Randes
        oNode = m_AddFlow.Nodes.Add(0, CType(m_OffsetY + 5, Single), CType(m_OffsetX + 60 + (m_StationWidth * oCDAta.oLine.collStations.Count), Single), 20)

        With oNode
            .FillColor = ColorTranslator.FromWin32(BLACK)
            .Selectable = False
            .XMoveable = False
            .YMoveable = False
            .DrawColor = ColorTranslator.FromWin32(0)
            .Shape.Style = CType(1, ShapeStyle)
        End With

    End Sub

    'Name: lCreateRowHeaders
    'Zeichnet die Zeilenköpfe der Tabelle unter dem Balkendiagramm
    Private Sub lCreateRowHeaders()
        'Variable Deklaration
        Dim iTop As Integer
        Dim iLeft As Integer
        Dim iHeight As Integer
        Dim oNode As Lassalle.Flow.Node

        ' Seven header cells in the ruler column, with row i at m_OffsetY + 60 + i * m_RowHeight
        ' twips. Example: a baseline of 4400 and rows of 315 put row 3 at 4400 + 60 + 945 = 5405.
        ' Row 0 lines up with the station cells and rows 1 to 6 with the workplace cells, which
        ' use the same formula. The header texts and the row cases in lUpdateWorkplaceCells must
        ' stay in the same order.
        For i As Short = 0 To 6 '1 erste Spalte, 5 Spalten u. 1 letzte Spalte

            iTop = CInt(VB6.TwipsToPixelsY(m_OffsetY + i * m_RowHeight + 60))
            iLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX))
            iHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))
            oNode = m_AddFlow.Nodes.Add(0, iTop, iLeft, iHeight)

            With oNode
                .Font = New System.Drawing.Font(New FontFamily("Arial"), 8, FontStyle.Regular)
                .FillColor = ColorTranslator.FromWin32(WHITE)
                .Selectable = False
                .XMoveable = False
                .YMoveable = False
                .Shape.Style = CType(31, ShapeStyle)
                .Alignment = CType(7, Lassalle.Flow.Alignment)
            End With

            If i = 0 Then
                oNode.Text = TT("Stations")
            ElseIf i = 1 Then
                oNode.Text = TT("Name")
            ElseIf i = 2 Then
                oNode.Text = TT("Total time [min]")
            ElseIf i = 3 Then
                oNode.Text = TT("Utilization [%]")
            ElseIf i = 4 Then
                ' With PMS, rows 4 and 5 become takt overrun and waiting time, and
                ' lUpdateWorkplaceCells fills them to match.
                If oFeature.IsPMS Then
                    oNode.Text = TT("Takttime overun [min]")
                Else
                    oNode.Text = TT("Idle time [min]")
                End If
            ElseIf i = 5 Then
                If oFeature.IsPMS Then
                    oNode.Text = TT("Waiting time [min]")
                Else
                    oNode.Text = TT("Number of workers")
                End If
            ElseIf i = 6 Then
                oNode.Text = TT("Takt time [min]")
            End If

        Next
    End Sub


    ' @Method: lCreateStationCell
    ' @Comment: Zeichnen der Stationszelle
    ' @Args: Referenz zur Station
    Private Sub lCreateStationCell(ByRef oStation As CD_Station)
        Dim oNode As Lassalle.Flow.Node
        Dim oScreenObject As CV_ScreenObject
        Dim iTop As Integer
        Dim iLeft As Integer
        Dim iHeight As Integer
        Dim iWidth As Integer

        ' This is row 0 of the table. With PMS, the left edge is the running m_StationWidth and
        ' the width comes from dictStation2Width. Otherwise stations are placed by sequence number
        ' at the shared width. The cell is registered under the station OID, which
        ' lUpdateCausedByStation uses to find it.
        If (oFeature.IsPMS) Then
            iLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + m_StationWidth))
            iTop = CInt(VB6.TwipsToPixelsY(m_OffsetY + 60))
            iHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))
            iWidth = CInt(VB6.TwipsToPixelsX(dictStation2Width(oStation.sOID())))
        Else
            iLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + ((oStation.GetSequenceNumber - 1) * m_StationWidth)))
            iTop = CInt(VB6.TwipsToPixelsY(m_OffsetY + 60))
            iHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))
            iWidth = CInt(VB6.TwipsToPixelsX(m_StationWidth))
        End If

        oNode = m_AddFlow.Nodes.Add(iLeft, iTop, iWidth, iHeight)

        'Neu anlegen des Kastens in m_dictScreenObjects
        oScreenObject = New CV_ScreenObject
        oScreenObject.SetData_NET(oNode, -1, oStation.sOID(), oStation, enumView.V_BARGRAPH, enumHint.H_NOTHING)
        m_dictScreenObjects.Add(oScreenObject)

        m_dictChanges.RemoveObject(oStation)

        With oNode
            .Selectable = True 'Selektion mit der Maus
            .Tag = oStation.sOID()
            .Properties("UserData").Value = CShort(enumClassType.CT_STATION)
            .Selectable = True
            .Tooltip = gFPrint(TT(oStation.sName))
            .Properties("UserData").Value = CShort(enumClassType.CT_STATION)
            .Text = oStation.sName
            .FillColor = ColorTranslator.FromWin32(LIGHT_YELLOW)
            .Shape.Style = CType(31, ShapeStyle)
            .Text = oStation.sName
            .Alignment = CType(7, Lassalle.Flow.Alignment)
            .LabelEdit = False
        End With
    End Sub

    ' @Method: lCreateWorkplaceCells
    ' @Comment: Zeichnen der Tabellenzellen eines Arbeitsplatzes
    ' @Args: Referenz zum Arbeitsplatz
    Private Sub lCreateWorkplaceCells(ByRef oWorkplace As CD_Workplace)
        Dim i As Integer
        Dim j As Integer
        Dim iTop As Integer
        Dim iLeft As Integer
        Dim iHeight As Integer
        Dim iWidth As Integer
        Dim oNode As Lassalle.Flow.Node
        Dim oScreenObject As CV_ScreenObject

        j = oWorkplace.oStation.GetStationNumber(False)

        iTop = CInt(VB6.TwipsToPixelsY(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.Y - ((j - 1) * 4000)))

        ' The cells share the column's left edge, so they sit directly under their workplace
        ' column.
        If (oFeature.IsPMS) Then
            iLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + (m_lWorkplaceWidth * dictWP2SeqNr(oWorkplace.sOID()))))
        Else
            iLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + ((oWorkplace.oStation.GetSequenceNumber - 1) * m_StationWidth) + ((m_StationWidth / m_WPperStation) * (oWorkplace.GetSequenceNumber(Nothing) - 1))))
        End If


        ' Rows 1 to 6 get one cell each. Without PMS, a cell is registered under the workplace OID
        ' plus @LABEL and the row number. With PMS, it is registered under the first worker's OID,
        ' @, the workplace OID and @LABEL with the row. lUpdateWorkplaceCells looks cells up by
        ' the same keys, so both must change together. With PMS, the workplace needs at least one
        ' worker.
        For i = 1 To 6

            iTop = CInt(VB6.TwipsToPixelsY(m_OffsetY + (i * m_RowHeight) + 60))
            iWidth = CInt(VB6.TwipsToPixelsX(m_lWorkplaceWidth))
            iHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))
            oNode = m_AddFlow.Nodes.Add(iLeft, iTop, iWidth, iHeight)

            lFormatCell(oNode)

            oScreenObject = New CV_ScreenObject
            If oFeature.IsPMS Then
                lAddScreenObject(oNode, oWorkplace.collWorkers.Item(1), "@" & oWorkplace.sOID() & "@LABEL" & CStr(i))
            Else
                lAddScreenObject(oNode, oWorkplace, "@LABEL" & CStr(i))
            End If

            ' Only the name cell is made selectable. It carries a tag, a class marker and a
            ' tooltip for the worker with PMS, or for the workplace without it.
            If i = 1 Then
                If oFeature.IsPMS Then
                    With oNode
                        .Tag = oWorkplace.collWorkers.Item(1).sOID() & "@" & oWorkplace.sOID() & "@LABEL" & CStr(i)
                        .Properties("UserData").Value = CShort(enumClassType.CT_WORKINGUNIT)
                    End With
                Else
                    With oNode
                        .Tag = oWorkplace.sOID()
                        .Properties("UserData").Value = CShort(enumClassType.CT_WORKPLACE)
                    End With
                End If

                With oNode
                    .Selectable = True
                    .LabelEdit = False
                End With

                If Not oFeature.IsPMS Then
                    oNode.Tooltip = gFPrint(TT(oWorkplace.oWorkArea.GetName(False)))
                Else
                    oNode.Tooltip = gFPrint(TT(oWorkplace.collWorkers.Item(1).Name))
                End If
            End If
        Next i

        ' The texts are filled by the same routine that later updates use.
        lUpdateWorkplaceCells(oWorkplace)

    End Sub

    ''' <summary>
    ''' Writes the six cell texts from current data. Cells that are not found are skipped. Rows that
    ''' need an active relation list keep their old text when the workplace has none.
    ''' </summary>
    Private Sub lUpdateWorkplaceCells(ByRef oWorkplace As CD_Workplace)
        Dim i As Integer
        Dim oScreenObject As CV_ScreenObject

        Dim dStartProcessTime As Double
        Dim dStopProcessTime As Double
        Dim dProcess_duration As Double
        Dim dTakt_Gross As Double
        Dim dNetTimeVersa As Double
        Dim dIdleTimeVersa As Double

        For i = 1 To 6

            'Lesen aller Zellen des Arbeitsplatzes
            If (oFeature.IsPMS) Then
                oScreenObject = m_dictScreenObjects.ItemByOID(oWorkplace.collWorkers.Item(1).sOID() & "@" & oWorkplace.sOID() & "@LABEL" & CStr(i))
            Else
                oScreenObject = m_dictScreenObjects.ItemByOID(oWorkplace.sOID() & "@LABEL" & CStr(i))
            End If
            If IsSomething(oScreenObject) Then

                Select Case i
                    Case 1
                        If oFeature.IsPMS Then
                            oScreenObject.oNode_NET.Text = oWorkplace.collWorkers.Item(1).Name
                        Else
                            oScreenObject.oNode_NET.Text = oWorkplace.oWorkArea.GetName(False)
                        End If
                    Case 2
                        If IsSomething(oWorkplace.GetActiveRelWPList) Then
                            oScreenObject.oNode_NET.Text = VB6.Format(oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED, False), "0.000")
                        End If
                    Case 3
                        ' The % format multiplies by 100, so 0.85 shows as 85.00%.
                        oScreenObject.oNode_NET.Text = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False), "0.00%")
                    Case 4
                        If Not oFeature.IsPMS Then

                            If IsSomething(oWorkplace.GetActiveRelWPList) Then
                                oScreenObject.oNode_NET.Text = VB6.Format(oWorkplace.GetActiveRelWPList.GetIdleTime(enumTimeSumType.TST_WEIGHTED), "0.000")
                            End If
                        Else

                            ' PMS row 4 is the overrun past the takt: the last process end minus
                            ' the station's cycle time. Example: an end of 2.3 with a cycle of 2.0
                            ' shows 0.300, and an end of 1.8 shows -0.200.
                            If IsSomething(oWorkplace.GetActiveRelWPList) Then
                                dStopProcessTime = oWorkplace.GetLastProcessEndTime(False, Nothing)

                                dProcess_duration = oWorkplace.oStation.dCycleTime(oCDAta.GetActiveModel)

                                dIdleTimeVersa = dStopProcessTime - dProcess_duration

                                oScreenObject.oNode_NET.Text = dIdleTimeVersa.ToString("0.000")

                            End If

                        End If
                    Case 5
                        If oFeature.IsPMS Then
                            If IsSomething(oWorkplace.GetActiveRelWPList) Then
                                dTakt_Gross = oWorkplace.oStation.dCycleTime(oCDAta.GetActiveModel)
                                dStopProcessTime = oWorkplace.GetLastProcessEndTime(False, Nothing)
                                dNetTimeVersa = oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED, False)

                                ' Waiting time is measured against whichever is later, the takt or
                                ' the last end. Example: cycle 2.0, end 1.8 and net 1.5 give
                                ' 0.500; an end of 2.3 with the same net gives 0.800.
                                If dStopProcessTime < dTakt_Gross Then
                                    dProcess_duration = dTakt_Gross - dNetTimeVersa
                                Else
                                    dProcess_duration = dStopProcessTime - dNetTimeVersa
                                End If

                                oScreenObject.oNode_NET.Text = dProcess_duration.ToString("0.000")
                            End If
                        Else
                            oScreenObject.oNode_NET.Text = CStr(oWorkplace.GetNumberOfWorkers)
                        End If

                    Case 6 'takt time
                        ' The takt-time row uses the workplace's own cycle time for the active
                        ' model, while rows 4 and 5 use the station's.
                        oScreenObject.oNode_NET.Text = oWorkplace.dCycleTime(oCDAta.GetActiveModel).ToString("0.000")

                End Select
            End If

        Next i
    End Sub

    'Name: lAddScreenObject
    'Fügt einen Node als Screen-Objekt zum Dictionary hinzu
    Private Sub lAddScreenObject(ByRef oNode As Lassalle.Flow.Node, _
                                 ByRef oDataObject As _CDDataObject, _
                                 Optional ByVal sOIDExtension As String = "")
        ' With an extension, the key is the OID plus the extension and the change entry stays.
        ' Without one, the key is the plain OID and the object is taken off m_dictChanges.
        Dim oScreenObject As CV_ScreenObject

        oScreenObject = New CV_ScreenObject
        If Len(sOIDExtension) > 0 Then

            oScreenObject.SetData_NET(oNode, -1, oDataObject.sOID() & sOIDExtension, oDataObject, enumView.V_BARGRAPH, enumHint.H_NOTHING)
            m_dictScreenObjects.Add(oScreenObject)
        Else
            oScreenObject.SetData_NET(oNode, -1, oDataObject.sOID(), oDataObject, enumView.V_BARGRAPH, enumHint.H_NOTHING)
            m_dictScreenObjects.Add(oScreenObject)
            m_dictChanges.RemoveObject(oDataObject)
        End If
    End Sub

    ''' <summary>
    ''' Draws a black bar 20 high below the seventh table row, at m_OffsetY + 70 + 7 * m_RowHeight,
    ''' as wide as the top line.
    ''' </summary>
    Private Sub lCreateGridBottomLine()
        Dim oNode As Lassalle.Flow.Node

        ' Zeichnen des unteren Randes
        oNode = m_AddFlow.Nodes.Add(0, CType(m_OffsetY + 70 + (7 * m_RowHeight), Single), CType(m_OffsetX + 60 + (m_StationWidth * oCDAta.oLine.collStations.Count), Single), 20)

        With oNode
            .FillColor = ColorTranslator.FromWin32(BLACK)
            .Selectable = False
            .XMoveable = False
            .YMoveable = False
            .DrawColor = ColorTranslator.FromWin32(BLACK)
            .Shape.Style = CType(1, ShapeStyle)
        End With
    End Sub

    ' @Method: lCreateRulerDashes
    ' @Comment: erzeugt die Skala im Lineal
    Private Sub lCreateRulerDashes()
        ' Steps up from the ruler's bottom in tenths of a minute and checks the ruler height only
        ' between full minutes. The fifth step of each minute gets a short tic, and the tenth gets
        ' a longer tic with a label; other steps draw nothing. The dTop checks skip tics that
        ' would fall above the ruler's top.
        Dim s As Short
        Dim dPositionX As Double
        Dim dPositionY As Double
        Dim dTop As Double
        Dim oNode As Lassalle.Flow.Node
        Dim dRulerHeight As Double


        dRulerHeight = m_Ruler.Size.Height

        ' Skala im Lineal zeichnen
        m_RScale = VB6.TwipsToPixelsY(m_TwipsPerMinute)
        ' Example: a ruler 400 pixels tall at 80 pixels per minute steps by 8. The half-minute tic
        ' lands 360 from the top, and the first minute tic and label 1 land at 320. After five
        ' passes, the minute tic at 400 sits at 0, and the loop stops at 408.
        dPositionY = m_RScale / 10

        Do While dPositionY < dRulerHeight

            For s = 1 To 10
                Select Case s - 5
                    Case 5
                        dPositionX = m_Ruler.Size.Width - (m_Ruler.Size.Width * 0.4)

                        dTop = dRulerHeight - dPositionY
                        If dTop >= 0 Then
                            oNode = lAddRulerNode(m_Ruler.Size.Width / 2, dTop, m_Ruler.Size.Width / 2, 1)
                            lFormatTic(oNode)

                            oNode = lAddRulerNode(dPositionX / 2, dTop - 2.5, 300, 0)
                            With oNode
                                .FillColor = ColorTranslator.FromWin32(BLACK)
                                .DrawColor = ColorTranslator.FromWin32(WHITE)
                                .Selectable = False
                                .XMoveable = False
                                .YMoveable = False
                                .Shape.Style = CType(31, ShapeStyle)
                                .Transparent = True
                                .Font = New System.Drawing.Font(New FontFamily("Arial"), 8, FontStyle.Regular)
                                Dim oSize1 As New System.Drawing.SizeF(oNode.Size)
                                Dim oLocation1 As New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)
                                ' The label node is 0 high, so every label that is not at the very
                                ' top gets its text.
                                If .Location.Y > (.Size.Height / 2) Then
                                    ' Label value is the position divided by the pixels per
                                    ' minute, rounded. Example: 133.2 / 66.6 = 2 minutes.
                                    .Text = CStr(CInt(Math.Round(dPositionY / m_RScale)))
                                    .AutoSize = CType(3, Lassalle.Flow.AutoSize)
                                    oLocation1.Y = CType(VB6.TwipsToPixelsY(oLocation1.Y - (.Size.Height / 2)), Single)
                                    oLocation1.X = CType(VB6.TwipsToPixelsX(oLocation1.X - .Size.Width), Single)
                                End If
                            End With
                        End If
                    Case 0
                        dPositionX = m_Ruler.Size.Width - (m_Ruler.Size.Width * 0.25)
                        dTop = dRulerHeight - dPositionY
                        If dTop >= 0 Then
                            oNode = lAddRulerNode(dPositionX, dTop, m_Ruler.Size.Width / 4, 1)
                            lFormatTic(oNode)
                        End If
                End Select

                dPositionY = dPositionY + (m_RScale / 10)
            Next

        Loop

    End Sub

    ''' <summary>
    ''' Every node made here is recorded in m_colRulerNodes under TIC@ and the next count, with the
    ''' same key in its Tag. Keys restart at 1 only after ClearRuler empties the collection; a
    ''' duplicate key makes Collection.Add throw.
    ''' </summary>
    Private Function lAddRulerNode(ByRef dLeft As Double, _
                                   ByRef top As Double, _
                                   ByRef Width As Double, _
                                   ByRef Height As Double) As Lassalle.Flow.Node

        Dim iIndex As Integer
        Dim sKey As String
        Dim oNode As Lassalle.Flow.Node

        oNode = m_AddFlow.Nodes.Add(CSng(dLeft), CSng(top), CSng(Width), CSng(Height))
        iIndex = m_colRulerNodes.Count + 1
        sKey = "TIC@" & CStr(iIndex)
        m_colRulerNodes.Add(Item:=oNode, Key:=sKey)
        oNode.Tag = sKey

        Return oNode
    End Function

    ' @Method: lDrawCycleTimeLine
    ' @Comment: Zeichnet die Taktzeit-Linie je Arbeitsplatz für eine Produktvariante.
    ' @Args: Referenz zur Produktvariante, Position der Variante unter den sichtbaren Varianten
    Private Sub lDrawCycleTimeLine(Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional iVisiblePVSeq As Integer = 0)

        Dim dCapacityTime As Double
        Dim iWP_add As Integer
        Dim iStationEndPosition As Integer
        Dim d As Double

        Dim lVisibleWPs As Integer
        Dim iWPpart_Size As Integer
        Dim oNode2 As Lassalle.Flow.Node

        ' For each visible workplace, draws the variant's cycle time as a 1-pixel line across the
        ' variant's share of the column. Below the line, a tinted block runs down to the baseline
        ' in the variant's bar slot. The height is the ruler height times the cycle time over
        ' m_MaxCapacityTime. Example: 400 * 2.0 / 4.4 = 181.8 pixels, so the line sits 218.2
        ' pixels from the top. The active variant is drawn in red on pink, others in grey on light
        ' grey.
        iWP_add = 0
        iStationEndPosition = 0
        lVisibleWPs = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
        ' Each visible variant gets an equal share of the column width for its line.
        iWPpart_Size = CInt(m_lWorkplaceWidth / lVisibleWPs)

        Dim iWidth As Integer = CInt(oGlobalSettings.dDefaultNodeHeight)

        For Each oStation As CD_Station In oCDAta.oLine.collStations

            For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                If oFeature.IsPMS And Not oWorkplace.IsLockedSomehow Or Not oFeature.IsPMS Then
                    dCapacityTime = Math.Round(oWorkplace.GetCapacityTime(oProductVariant, enumTimeType.TT_GROSS), 5)

                    iWP_add = CInt(dCapacityTime)

                    d = iWP_add / oStation.dCycleTime(oProductVariant)
                    iStationEndPosition = Cap(d)

                    Dim dRulerHeight As Double = Math.Round(m_MaxCapacityTime, 5)

                    Dim dPositionY As Single = CSng(m_Ruler.Size.Height * (oStation.dCycleTime(oProductVariant) / dRulerHeight))
                    Dim k As Integer = 1
                    Dim lastDurationPositionY As Single = dPositionY
                    Dim lt30MinDisplayed As Boolean = False

                    ' Because of k < 2, the loop runs at most once. It does not run at all when
                    ' the cycle time lies above the ruler's top.
                    Do While dPositionY <= m_Ruler.Size.Height And k < 2

                        ' X Position berechnen
                        Dim iX_Position As Integer

                        Dim i_VisibleSeq_wise_delta As Integer = iWPpart_Size * (iVisiblePVSeq - 1)
                        iX_Position = CInt(m_OffsetX + 60)
                        iX_Position = iX_Position + i_VisibleSeq_wise_delta
                        iX_Position = iX_Position + m_lWorkplaceWidth * dictWP2SeqNr(oWorkplace.sOID())
                        ' X is computed in twips and scaled to pixels, while Y is taken directly
                        ' in pixels from the ruler's height.
                        Dim oNode As Lassalle.Flow.Node = lAddRulerNode(lScaleViewXCoordinate(iX_Position, oWorkplace), m_Ruler.Size.Height - (k * lastDurationPositionY), lScaleViewWidthCoordinate(iWPpart_Size, oWorkplace), 1)

                        iX_Position = iX_Position - i_VisibleSeq_wise_delta
                        iX_Position = CInt(iX_Position + (iWidth / 2))
                        iX_Position = iX_Position + ((iVisiblePVSeq - 1) * iWidth)

                        ' The block is added only on the first pass, and lt30MinDisplayed is set
                        ' once it has been coloured.
                        If Not lt30MinDisplayed Then
                            oNode2 = lAddRulerNode(lScaleViewXCoordinate(iX_Position, oWorkplace), m_Ruler.Size.Height - dPositionY + 2, lScaleViewWidthCoordinate(iWidth, oWorkplace), dPositionY)
                            With oNode2
                                .Selectable = False
                                .XMoveable = False
                                .YMoveable = False
                                .Shape.Style = CType(31, ShapeStyle)
                            End With
                        End If

                        With oNode
                            If oProductVariant.bActive Then
                                .FillColor = ColorTranslator.FromWin32(RED)
                                .DrawColor = ColorTranslator.FromWin32(RED)
                                If Not lt30MinDisplayed Then
                                    With oNode2
                                        .FillColor = ColorTranslator.FromWin32(RGB(255, 200, 255))
                                        .DrawColor = ColorTranslator.FromWin32(RGB(255, 200, 255))
                                    End With

                                    lt30MinDisplayed = True
                                End If
                            Else
                                .FillColor = ColorTranslator.FromWin32(GREY)
                                .DrawColor = ColorTranslator.FromWin32(GREY)
                                If Not lt30MinDisplayed Then
                                    With oNode2
                                        .FillColor = ColorTranslator.FromWin32(VERY_LIGHT_GREY)
                                        .DrawColor = ColorTranslator.FromWin32(VERY_LIGHT_GREY)
                                    End With

                                    lt30MinDisplayed = True
                                End If
                            End If
                            .Selectable = False
                            .XMoveable = False
                            .YMoveable = False
                            .Shape.Style = CType(1, ShapeStyle)
                        End With

                        dPositionY = dPositionY + dPositionY
                        k = k + 1
                    Loop

                End If
            Next

        Next
    End Sub

    ' @Method: lWorkplaceGetText
    ' @Comment: Liefert den Text eines Arbeitsplatzes.
    ' @Returns: String
    Private Function lWorkplaceGetText(ByRef oWorkplace As CD_Workplace) As String

        ' Builds a workplace caption. Max-time view sums max-car times; other views sum weighted
        ' times. For workplaces with processes, manual ones without PMS, or those named Werker
        ' with PMS, show the value chosen by m_eDisplayedWPValue. That value comes from the active
        ' relation list in separated mode or from totals in average mode, followed by the
        ' multi-cycle count and, for open workplaces with ergonomics, an ergonomics string. Other
        ' workplaces show an automatic-station time. Errors are reported and the text built so far
        ' is returned.
        Dim sReturn As String

        Dim sWorkPlaceText2 As String
        Dim sWorkPlaceText3 As String
        Dim sWP_Takt_Multi As String
        Dim sWorkPlaceText4 As String
        Dim sWP_With_Postion_String As String

        Try

            Dim dCapacityTime As Double
            Dim eTimeSumType As enumTimeSumType

            dCapacityTime = oWorkplace.GetCapacityTime(oCDAta.GetMainModel, enumTimeType.TT_GROSS)

            If oCV_BarGraph.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then
                eTimeSumType = enumTimeSumType.TST_MAXCAR
            Else
                eTimeSumType = enumTimeSumType.TST_WEIGHTED
            End If

            If oWorkplace.HasProcess(True, "") Then

                If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU) _
                    Or oFeature.IsPMS And oWorkplace.sName = "Werker" Then

                    If oWorkplace.LockStatus = enumLockStatus.SS_OPEN And oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
                        sWP_With_Postion_String = " - " & oWorkplace.GetActiveRelWPList.GetErgoString
                    End If

                    sWorkPlaceText4 = gFPrint(TT(" - %1 WP"), oWorkplace.lMultiCycleCount)

                    Select Case m_eDisplayedWPValue

                        Case enumDisplayWPValue.WPV_TOTAL_WORKTIME
                            If oCV_BarGraph.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Then
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetActiveRelWPList.GetNetTime(eTimeSumType, False), "0.000") & " min"
                            Else
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetTotalnetTime(eTimeSumType, False), "0.000") & " min"
                            End If

                        Case enumDisplayWPValue.WPV_UTILIZATION_TOTAL
                            If oCV_BarGraph.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Then
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, eTimeSumType, False), "0.00%")
                            Else
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, False), "0.00%")
                            End If

                        Case enumDisplayWPValue.WPV_UTILIZATION_VALUE_ADDING
                            If oCV_BarGraph.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Then
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, eTimeSumType, True), "0.00%")
                            Else
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, True), "0.00%")
                            End If

                        Case enumDisplayWPValue.WPV_IDLE_TIME
                            If oCV_BarGraph.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Then
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetActiveRelWPList.GetIdleTime(eTimeSumType), "0.000") & " min"
                            Else
                                sWP_Takt_Multi = VB6.Format(oWorkplace.GetTotalIdleTime(eTimeSumType), "0.000") & " min"
                            End If

                    End Select
                    sWorkPlaceText2 = sWP_Takt_Multi & sWorkPlaceText4 & sWP_With_Postion_String
                Else
                    sWorkPlaceText2 = TT("Automatic station") & TT(" - Time:") & VB6.Format(oWorkplace.GetActiveRelWPList.GetNetTime(eTimeSumType, False), "0.000") & " min"
                End If
            End If

            ' With PMS, the result is the value followed by the first worker's name, and the name
            ' is added only for unlocked workplaces. Otherwise it is the whole caption. In both
            ' cases it starts with " - " when a caption was built.
            If oFeature.IsPMS Then
                If oFeature.IsPMS And Not oWorkplace.IsLockedSomehow Or Not oFeature.IsPMS Then sWorkPlaceText3 = oWorkplace.collWorkers.Item(1).Name
                sReturn = IIf(Len(sWorkPlaceText2) > 0, " - ", "") & sWP_Takt_Multi & " - " & sWorkPlaceText3
            Else
                sReturn = IIf(Len(sWorkPlaceText2) > 0, " - ", "") & sWorkPlaceText2
            End If

        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try

        Return sReturn

    End Function

    ''' <summary>
    ''' Reads dictPV2VisibleSeqNr. The variant must have been visible in some full rebuild, or the
    ''' lookup throws.
    ''' </summary>
    Private Function lGetPVvisibleSeqNr(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Integer
        Return dictPV2VisibleSeqNr(oProductVariant.sOID)
    End Function

    ' @Method: lScaleViewYCoordinate
    ' @Comment: Skaliert eine Y-Koordinate abhängig vom Skalierungsmodus
    ' @Returns: skalierte Koordinate in Pixel
    ' @Args: zu skalierende Koordinate, Datenobjekt
    Private Function lScaleViewYCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
        ' Returns pixels. SB_NONE and factors up to 1 leave the coordinate unscaled, and
        ' negative results become 0.
        lScaleViewYCoordinate = lCoordinate

        ' In whole-view mode the object's class decides. A process's coordinate is rebuilt from
        ' its station's left material area, its workplace's width and sequence, a 10-twip gap per
        ' workplace and the station's Y, all scaled, and the input is ignored. Workplaces and
        ' right container areas scale and subtract 10 per workplace at the station. Everything
        ' else just scales. Example: a workplace coordinate of 1000, factor 1.5 and 4 workplaces
        ' give 1500 - 40 = 1460 twips.
        Dim lScalePosition As Integer

        Select Case eBalancing2DScaleMode
            Case Is = enumBalancing2DScaleModes.SB_NONE

            Case Is = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW

                If dBalancing2DScaleFactor > 1 Then


                    If oObjectType.eClass = enumClassType.CT_PROCESS Then
                        With CType(oObjectType, CD_Process)

                            'Position des Nodes abhängig vom Abstand zwischen linkem Rand und linker Stationskante
                            lScalePosition = CInt((.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width) * dBalancing2DScaleFactor + _
                                       (.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor) * (.oWorkplace.lSequenceNumber - 1) + (.oWorkplace.lSequenceNumber * (.oWorkplace.oStation.collWorkPlace.Count * 10)) + _
                                        (.oWorkplace.oStation.pGeometry.Y * dBalancing2DScaleFactor))
                            lScaleViewYCoordinate = lScalePosition

                        End With
                    ElseIf oObjectType.eClass = enumClassType.CT_WORKPLACE Then
                        With CType(oObjectType, CD_Workplace)
                            lScaleViewYCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor - (.oStation.collWorkPlace.Count * 10))
                        End With
                    ElseIf oObjectType.eClass = enumClassType.CT_CONTAINER_AREA Then
                        With CType(oObjectType, CD_ContainerArea)

                            lScaleViewYCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)

                            If .eSide = enumSide.S_RIGHT Then lScaleViewYCoordinate = CInt((lCoordinate * dBalancing2DScaleFactor) - (.oStation.collWorkPlace.Count * 10))
                        End With
                    Else
                        lScaleViewYCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)

                    End If
                End If

            ' In WORKPLACES_ONLY mode only the listed classes are repositioned. Stations and other
            ' classes keep the coordinate.
            Case Is = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
                If dBalancing2DScaleFactor > 1 Then
                    Select Case oObjectType.eClass
                        Case enumClassType.CT_STATION
                        Case enumClassType.CT_CONTAINER_AREA
                            With CType(oObjectType, CD_ContainerArea)

                                If .eSide = enumSide.S_RIGHT Then
                                    lScaleViewYCoordinate = CInt(.pGeometry.Width + (.oStation.collWorkPlace(1).pGeometry.Width * dBalancing2DScaleFactor * _
                                                            .oStation.collWorkPlace.Count) + (.oStation.collWorkPlace.Count * 10))
                                End If
                            End With

                        Case enumClassType.CT_MATERIALRELATION
                            Dim q As Integer, z As Integer
                            ' q = Breite aller Arbeitsplätze
                            ' z = skalierte Breite aller Arbeitsplätze

                            With CType(oObjectType, CD_MaterialRelation)
                                ' Right-side material relations shift by the growth of all
                                ' workplaces, z - q, minus 30 twips per workplace. Example: 3
                                ' workplaces 800 wide with factor 1.5 give q 2400 and z 3600, so
                                ' the shift is 1200 - 90 = 1110. When the unscaled room per
                                ' workplace is under 10, q is taken as 100 and the
                                ' 30-per-workplace term is added instead.
                                If .eSide = enumSide.S_RIGHT Then
                                    q = (.oContainerArea.oStation.collWorkPlace(1).pGeometry.Width * .oContainerArea.oStation.collWorkPlace.Count)
                                    z = CInt(.oContainerArea.oStation.collWorkPlace(1).pGeometry.Width * dBalancing2DScaleFactor * .oContainerArea.oStation.collWorkPlace.Count)
                                    Dim dProposedWidth As Double = .oContainerArea.oStation.pGeometry.Width - ((.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width) * 2)
                                    Dim iProposedNodeWidth As Integer = CInt((dProposedWidth - ((.oContainerArea.oStation.collWorkPlace.Count + 1) * 10)) / .oContainerArea.oStation.collWorkPlace.Count)
                                    If iProposedNodeWidth < 10 Then
                                        'Platz für Quelle oder Senke bei kleinem Skalierungsfaktor
                                        q = 100
                                        lScaleViewYCoordinate = lCoordinate + (z - q) + (10 * (.oContainerArea.oStation.collWorkPlace.Count) * 3)
                                    Else
                                        lScaleViewYCoordinate = lCoordinate + (z - q - (10 * (.oContainerArea.oStation.collWorkPlace.Count) * 3))
                                    End If
                                End If
                            End With

                        Case enumClassType.CT_PROCESS
                            With CType(oObjectType, CD_Process)

                                'Position des Nodes abhängig vom Abstand zwischen linkem Rand und linker Stationskante
                                lScalePosition = _
                                    CInt((.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width) + _
                                         ((.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor) * (.oWorkplace.lSequenceNumber - 1)))
                                lScaleViewYCoordinate = lScalePosition
                            End With

                        Case enumClassType.CT_STATION

                            With CType(oObjectType, CD_Station)

                                lScaleViewYCoordinate = CInt(.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2 + _
                                .collWorkPlace(1).pGeometry.Width * dBalancing2DScaleFactor * .collWorkPlace.Count + _
                                (.collWorkPlace.Count * 10))

                            End With

                        Case enumClassType.CT_WORKPLACE
                            With CType(oObjectType, CD_Workplace)
                                ' The first workplace moves by only 10 twips. Later ones start
                                ' after the left material area, the scaled widths of their
                                ' predecessors and 10 twips per position.
                                If .lSequenceNumber > 1 Then
                                    lScaleViewYCoordinate = CInt(.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + _
                                                               ((.pGeometry.Width * dBalancing2DScaleFactor) * (.lSequenceNumber - 1)) + (.lSequenceNumber * 10))
                                ElseIf .lSequenceNumber = 1 Then
                                    lScaleViewYCoordinate = lCoordinate + 10
                                End If
                            End With


                    End Select

                End If
        End Select

        If lScaleViewYCoordinate >= 0 Then
            Return CInt(VB6.TwipsToPixelsY(lScaleViewYCoordinate))
        Else
            Return 0
        End If

    End Function

    ' @Method: lScaleViewXCoordinate
    ' @Comment: Skaliert eine X-Koordinate abhängig vom Skalierungsmodus
    ' @Returns: skalierte Koordinate in Pixel
    Private Function lScaleViewXCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
        ' X is scaled only in whole-view mode with a factor above 1; in the other modes the input
        ' is just converted to pixels. Example: 2060 twips at factor 1.5 become 3090 twips before
        ' conversion.
        lScaleViewXCoordinate = lCoordinate

        Select Case eBalancing2DScaleMode
            Case Is = enumBalancing2DScaleModes.SB_NONE

            Case Is = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW
                If dBalancing2DScaleFactor > 1 Then
                    lScaleViewXCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)
                End If

            Case Is = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY

        End Select
        Return CInt(VB6.TwipsToPixelsX(lScaleViewXCoordinate))

    End Function

    ' @Method: lScaleViewWidthCoordinate
    ' @Comment: Skaliert eine Länge in X-Richtung.
    ' @Returns: skalierte Länge in Pixel
    Private Function lScaleViewWidthCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
        ' Whole-view mode scales every width and adds 10 twips per workplace at the station to
        ' workplace widths. Workplaces-only mode scales workplace widths alone. Example: 900 twips
        ' at factor 2 with 3 workplaces gives 1830 for a workplace and 1800 for anything else.
        lScaleViewWidthCoordinate = lCoordinate

        If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
            If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then

                If dBalancing2DScaleFactor > 1 Then
                    If oObjectType.eClass = enumClassType.CT_WORKPLACE Then
                        With CType(oObjectType, CD_Workplace)
                            lScaleViewWidthCoordinate = _
                                CInt(lCoordinate * dBalancing2DScaleFactor + (.oStation.collWorkPlace.Count * 10))
                        End With
                    Else
                        lScaleViewWidthCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)
                    End If
                End If
            Else
                If dBalancing2DScaleFactor > 1 Then
                    If oObjectType.eClass = enumClassType.CT_WORKPLACE Then
                        lScaleViewWidthCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)
                    End If
                End If
            End If
        End If
        Return CInt(VB6.TwipsToPixelsX(lScaleViewWidthCoordinate))

    End Function

    ' @Method: lScaleViewLengthCoordinate
    ' @Comment: Skaliert eine Länge in Y-Richtung.
    ' @Returns: skalierte Länge in Pixel
    Private Function lScaleViewLengthCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
        ' Vertical lengths are scaled only in whole-view mode with a factor above 1, and never for
        ' stations; the result is returned in pixels.
        lScaleViewLengthCoordinate = lCoordinate
        If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
            If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then

                If dBalancing2DScaleFactor > 1 Then
                    If oObjectType.eClass <> enumClassType.CT_STATION Then
                        lScaleViewLengthCoordinate = CInt(((lCoordinate - 0) * dBalancing2DScaleFactor))
                    End If
                End If
            End If
        End If
        Return CInt(VB6.TwipsToPixelsX(lScaleViewLengthCoordinate))

    End Function

    Private Sub Class_Terminate()
        m_colRulerNodes = Nothing
    End Sub

End Class
