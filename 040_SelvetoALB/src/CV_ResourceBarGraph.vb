Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports Selveto.ALB.modMain

Partial Friend Class CV_ResourceBarGraph
    Inherits CV_AbstractView


  ''' <summary>
  ''' View value used when SetSelectedNode builds the lookup key for this view's own screen objects.
  ''' </summary>
  Private Const E_VIEW As modMain.enumView = modMain.enumView.V_RESOURCEBARGRAPH

  ''' <summary>
  ''' Last mode passed to SetScrollZoom; SetScrollBars reads it to choose the scrollbar display
  ''' mode, so it has to be stored before that call.
  ''' </summary>
  Private m_iZoomMode As Integer = 0
  ''' <summary>
  ''' Changes still to be handled by UpdateView. lAddScreenObject and lUpdateAll remove entries from
  ''' it, so it has to be assigned before any drawing method runs; UpdateView assigns it in both of
  ''' its branches.
  ''' </summary>
  Private m_dictChanges As CV_DataObjectDict
  Private m_eDisplayedWPValue As modMain.enumDisplayWPValue
  Public m_oPointedNode As Lassalle.Flow.Node
  Public eViewModeALBMixmode As modMain.enumViewModeMixMode
  Public eViewModeALBZeit As modMain.enumViewMode
  Public eViewModeMult As modMain.enumViewMultMode
  Public eProcessModeALBZeit As modMain.enumProcessMode
  ''' <summary>
  ''' Scale factor for the 2-D balancing modes. The lScaleView* functions apply it only when it is
  ''' greater than 1, so its default value of 0 leaves coordinates unscaled.
  ''' </summary>
  Private m_d2DViewScaleFactor As Double
  Private m_enumBalancing2DScaleMode As modMain.enumBalancing2DScaleModes
  Private m_Ruler As Lassalle.Flow.Node
  ''' <summary>
  ''' Top of the time axis in minutes. It is the largest value, over the visible product variants,
  ''' of the first station's cycle time times (max cycle factor + 0.2), and it is reset to 0 at the
  ''' start of each full redraw.
  ''' </summary>
  Private m_MaxCapacityTime As Double
  Private m_CycleTime As Double
  ''' <summary>
  ''' Vertical scale in twips per minute, computed as m_OffsetY / m_MaxCapacityTime. All bar lengths
  ''' and the ruler's pixels-per-minute value are derived from it.
  ''' </summary>
  Private m_TwipsPerMinute As Double
  ''' <summary>
  ''' Pixels per minute on the ruler. It is set from m_TwipsPerMinute when the dashes are drawn and
  ''' is also the step base for the tick loop.
  ''' </summary>
  Private m_RScale As Double
  ''' <summary>
  ''' Height in twips of the bar area. Bars grow upward from this baseline and the table rows start
  ''' below it. lCalcCornerData sets it only while it is still 0, so later redraws keep the first
  ''' computed value.
  ''' </summary>
  Private m_OffsetY As Double
  ''' <summary>
  ''' Width in twips of one working-unit column, set by lCalcWPHeight to the default node height
  ''' times (visible variants + 1).
  ''' </summary>
  Private m_WorkingUnitWidth As Integer
  Private m_PVperLine As Integer
  ''' <summary>
  ''' Width in twips of the ruler column. Every working-unit column starts at m_OffsetX + 60.
  ''' </summary>
  Private m_OffsetX As Double
  ''' <summary>
  ''' Height in twips of each of the seven table rows under the bars.
  ''' </summary>
  Private m_RowHeight As Integer
  ''' <summary>
  ''' Holds every node created through lAddRulerNode (the ruler, its ticks and labels, and the takt
  ''' marks), keyed "TIC@n", so that lClearRuler can remove them together.
  ''' </summary>
  Private m_colRulerNodes As Collection
  Private Const SCROLLBARWIDTH As Short = 265
  Private m_WPperStation As Integer


  ''' <summary>
  ''' Maps a product variant OID to its 1-based position among the visible variants, in
  ''' colProductVariant order. lUpdateAll fills it during the takt-mark pass, before processes are
  ''' drawn, because the separated layout in lProcessPosition reads it.
  ''' </summary>
  Private dictPV2VisibleSeqNr As New Generic.SortedDictionary(Of String, Integer)

  ''' <summary>
  ''' Backing field for oForm; oForm replaces it with a new form once it has been disposed.
  ''' </summary>
  Private internForm As frmResourceBarGraph

  ''' <summary>
  ''' Registers the form name in modMain.formCollection and sets the defaults: time view, separated
  ''' variants, work-area process mode and no balancing scale. The row height of 315 and the ruler
  ''' width of 2000 are in twips.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Call modMain.formCollection.Add("frmResourceBarGraph")
    eViewModeALBZeit = modMain.enumViewMode.VM_TIME
    eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED
    eProcessModeALBZeit = modMain.enumProcessMode.PM_WORKAREA
    eBalancing2DScaleMode = modMain.enumBalancing2DScaleModes.SB_NONE
    m_colRulerNodes = New Collection
    m_listWorkingUnits = New List(Of CD_WorkingUnit)
    m_RowHeight = 315
    m_OffsetX = 2000
  End Sub

  Public ReadOnly Property oForm() As frmResourceBarGraph
    Get
      ' Creates a new form when none exists or the previous one was disposed, so callers never
      ' receive a closed form.
      If (internForm Is Nothing) OrElse internForm.IsDisposed Then internForm = New frmResourceBarGraph()
      Return internForm
    End Get
  End Property


  Public Overrides ReadOnly Property eView() As modMain.enumView
    Get
      ' Returns the same value as E_VIEW.
      Return modMain.enumView.V_RESOURCEBARGRAPH
    End Get
  End Property

  ''' <summary>
  ''' Sets zoom and scroll position for the given mode and does nothing while the view is hidden.
  ''' Set-actual and fit-vertically both reset the zoom to 1:1; fit-vertically also refreshes the
  ''' control and scrolls to X=1, Y=0. Zoom-in stretches only horizontally, by 1.5, and scrolls back
  ''' to the origin. For any other mode value the zoom stays as it is, but the mode is still stored
  ''' and Zoom.X is still copied to the form's ZoomFaktor.
  ''' </summary>
  Public Sub SetScrollZoom(Optional ByRef iMode As Short = modMain.enumZoom.Z_ZoomIn)
    If Not Me.Visible Then Exit Sub
    m_iZoomMode = iMode

    Select Case iMode
      Case modMain.enumZoom.Z_SetActual
        oAddFlowBarGraph.Zoom.X = 1
        oAddFlowBarGraph.Zoom.Y = 1

      Case modMain.enumZoom.Z_FitVertically
        oAddFlowBarGraph.Zoom.X = 1
        oAddFlowBarGraph.Zoom.Y = 1

        oForm.AddFlow_BarGraph.Refresh()
        With oForm.AddFlow_BarGraph
          Dim pPointEinsX As New Point(.ScrollPosition.X, .ScrollPosition.Y)
          pPointEinsX.X = 1
          pPointEinsX.Y = 0
          .ScrollPosition = pPointEinsX
        End With

      Case modMain.enumZoom.Z_ZoomIn
        oAddFlowBarGraph.Zoom.X = 1.5
        oAddFlowBarGraph.Zoom.Y = 1

        With oForm.AddFlow_BarGraph
          Dim pPoint As New Point(.ScrollPosition.X, .ScrollPosition.Y)
          pPoint.X = 0
          pPoint.Y = 0
          .ScrollPosition = pPoint
        End With
    End Select
    oForm.ZoomFaktor = oAddFlowBarGraph.Zoom.X
    Call SetScrollBars()

  End Sub
  ''' <summary>
  ''' Maps the stored m_iZoomMode to the control's scrollbar mode: hidden for actual size and
  ''' fit-vertically, automatic for zoom-in. Any other value keeps the current setting.
  ''' </summary>
  Private Sub SetScrollBars()
    Select Case m_iZoomMode
      Case modMain.enumZoom.Z_SetActual
        oAddFlowBarGraph.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.None
      Case modMain.enumZoom.Z_FitVertically
        oAddFlowBarGraph.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.None
      Case modMain.enumZoom.Z_ZoomIn
        oAddFlowBarGraph.ScrollbarsDisplayMode = Lassalle.Flow.ScrollbarsDisplayMode.Auto
    End Select
  End Sub
  Private Property dBalancing2DScaleFactor() As Double
    Get
      Return m_d2DViewScaleFactor
    End Get
    Set(ByVal dValue As Double)
      m_d2DViewScaleFactor = dValue
    End Set
  End Property
  Private Property eBalancing2DScaleMode() As modMain.enumBalancing2DScaleModes
    Get
      Return m_enumBalancing2DScaleMode
    End Get
    Set(ByVal intValue As modMain.enumBalancing2DScaleModes)
      m_enumBalancing2DScaleMode = intValue
    End Set
  End Property
  ''' <summary>
  ''' Shortcut to the form's AddFlow control. Reading it goes through oForm, which creates the form
  ''' if needed.
  ''' </summary>
  Private ReadOnly Property oAddFlowBarGraph() As Lassalle.Flow.AddFlow
    Get
      oAddFlowBarGraph = Me.oForm.AddFlow_BarGraph
    End Get
  End Property
  ''' <summary>
  ''' Selects and scrolls to the node of the same data object when another view reports a selection.
  ''' It returns early while the form is hidden, and also when the event came from this view, so a
  ''' selection made here is not echoed back. The key is built with this view and H_NOTHING, which
  ''' is what lAddScreenObject registers every node with.
  ''' </summary>
  Public Sub SetSelectedNode(ByRef oScreenObject As CV_ScreenObject)

    If Not Me.oForm.Visible Then Exit Sub
    'Verlassen: Falls das auslösende Screen Object aus dieser Ansicht stammt
    If oScreenObject.eView = modMain.enumView.V_RESOURCEBARGRAPH Then Exit Sub

    'zu selektierenden Knoten suchen
    Dim oScrObj As CV_ScreenObject = m_dictScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oScreenObject.sOID, E_VIEW, modMain.enumHint.H_NOTHING))
    If modS_HelperFunctions.IsSomething(oScrObj) Then
      'wenn gefunden
      Me.oAddFlowBarGraph.SelectedItem = oScrObj.oNode_NET
      Call ScrollNode(oScrObj.oNode_NET)
    End If
  End Sub
  ''' <summary>
  ''' Scrolls the control so that the given node is in view. Positions are in pixels, and Zoom.Y
  ''' scales only the vertical test.
  ''' </summary>
  Private Sub ScrollNode(ByRef oKnoten As Lassalle.Flow.Node)
    Dim dScrollPositionX As Single
    Dim dScrollPositionY As Single
    Dim dZoomY As Single

    dScrollPositionX = Me.oForm.AddFlow_BarGraph.ScrollPosition.X
    dScrollPositionY = Me.oForm.AddFlow_BarGraph.ScrollPosition.Y
    dZoomY = Me.oAddFlowBarGraph.Zoom.Y

    ' Centres the node horizontally: node left minus half the free view width, in pixels. If the
    ' view is narrower than the node, the result exceeds the node's left and scrolling falls back
    ' to 0.
    dScrollPositionX = (oKnoten.Location.X - (Me.oAddFlowBarGraph.Width - oKnoten.Size.Width) / 2)
    If (dScrollPositionX > oKnoten.Location.X) Then
      dScrollPositionX = 0
    End If

    ' When the zoomed bottom of the node lies below the visible bottom less a twips margin, scroll
    ' to the zoomed top minus (view height − another twips margin + node height). Otherwise, if
    ' the node's top is above the current scroll position, scroll up to its top; in every other
    ' case the vertical position stays as it was.
    If (dZoomY * (oKnoten.Location.Y + oKnoten.Size.Height) > Me.oAddFlowBarGraph.Height - VB6.TwipsToPixelsY(1350) + Me.oAddFlowBarGraph.ScrollPosition.Y) Then
      dScrollPositionY = (dZoomY * oKnoten.Location.Y - (Me.oAddFlowBarGraph.Height - VB6.TwipsToPixelsY(1050) + oKnoten.Size.Height))
    Else
      If oKnoten.Location.Y < Me.oAddFlowBarGraph.ScrollPosition.Y Then
        dScrollPositionY = oKnoten.Location.Y
        If (dScrollPositionY > oKnoten.Location.Y) Then
          dScrollPositionY = 0
        End If
      End If
    End If

    ' Point takes integers; with Option Strict Off the Single values are rounded when they are
    ' converted.
    Dim pScrollPoint As New Point(dScrollPositionX, dScrollPositionY)
    pScrollPoint.X = dScrollPositionX
    pScrollPoint.Y = dScrollPositionY
    Me.oForm.AddFlow_BarGraph.ScrollPosition = pScrollPoint
  End Sub
  ''' <summary>
  ''' Shows the form and draws it. The form is shown before UpdateView is called because UpdateView
  ''' does nothing while the form is hidden. A saved position is applied afterwards, and only when
  ''' all four size strings are given.
  ''' </summary>
  Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")
    Dim oPV As CD_ProductVariant
    oPV = oCDAta.GetActiveModel()

    Me.oForm.Text = oPV.sName & " - " & modS_Language.TT("Ressource Bar Chart")
    Me.oAddFlowBarGraph.BackColor = System.Drawing.ColorTranslator.FromOle(14737632)

    'Show Form
    Me.oForm.Show()
    Call Me.UpdateView(Nothing)
    Call Me.lPositionForm(strstate, strtop, strleft, strheight, strwidth)
  End Sub
  ''' <summary>
  ''' Brings the chart in line with queued changes. With Nothing, everything is redrawn from the
  ''' data. Otherwise each pass looks at the first element's rLevel: 7 or more redraws; 6 or more
  ''' redraws and rescales; 5 or more redraws; 2 or more only drops the element; 1 or more goes to
  ''' lUpdateCausedByProcess; lower values are logged and processing stops. The control is hidden
  ''' during the work, and any exception is rethrown as CE_InitAppException.
  ''' </summary>
  Friend Sub UpdateView(ByRef dictChanges As CV_DataObjectDict)

    Dim colCornerData As Collection
    Dim iLoopCounter As Integer
    Dim bNewScaleMustBeCalculated As Boolean

    If Not Me.oForm.Visible Then Exit Sub

    Try
      ' Hidden while nodes are removed and added; lShowControl at Anzeige_Einblenden shows it
      ' again.
      lHideControl()
      If IsSomething(dictChanges) Then
        Me.m_dictChanges = dictChanges
Diese_Routine_Wenn_nötig_nochmals_durchlaufen:
        For Each pElement As CV_DataObjectDict.C_Element In m_dictChanges

          ' Every branch jumps out of the loop, so a pass handles only the first element. The
          ' check after Prozess_Abgeschlossen starts further passes while elements remain.
          Select Case pElement.DataObject.rLevel
            Case Is >= 7
              'oDataObject.Level == 7 => ResultAnalysis hat Läuten verursacht.
              Call Me.lUpdateAll()
              GoTo Prozess_Abgeschlossen

            Case Is >= 6
              Call Me.lUpdateAll()
              ' Rescale check for the active model. If its scale needs a larger maximum, the chart
              ' is drawn again. If lCalcCornerData returns False because there is no room for the
              ' bar area, every node is removed instead.
              If Me.lCalcCornerData(oCDAta.GetActiveModel(), bNewScaleMustBeCalculated) Then
                If bNewScaleMustBeCalculated Then Call Me.lUpdateAll()
              Else
                Call Me.lRemoveAll()
              End If
              GoTo Prozess_Abgeschlossen

            Case Is >= 5
              'bei diesem Objekt muss alles neu zeichnet werden, es wurden
              'Mengengerüste,Taktzeit,Parallelstation,... geändert
              'oDataObject.Level == 5 => Neue Szenarios geladen oder neue Grunddaten
              Call Me.lUpdateAll()
              GoTo Prozess_Abgeschlossen

            Case Is >= 4 'eClass = ct_Project
              ' Levels 2 to 4 only remove the element from the queue; the chart is not redrawn for
              ' them.
              Call m_dictChanges.RemoveObject(pElement.DataObject)
              GoTo Prozess_Abgeschlossen

            Case Is >= 3 'eClass=ProductvariantList
              Call m_dictChanges.RemoveObject(pElement.DataObject)
              GoTo Prozess_Abgeschlossen

            Case Is >= 2 'eClass = ct_ProductVariant
              Call m_dictChanges.RemoveObject(pElement.DataObject)
              GoTo Prozess_Abgeschlossen

            Case Is >= 1 'eClass = ct_Process + ct_Workplace + ct_Station + ct_WorkingUnit
              'typisch: Gap zugewiesen
              Call lUpdateCausedByProcess()
              GoTo Prozess_Abgeschlossen

            Case Else
              ' Values below 1 are only logged; the control is then shown again without running
              ' the repeat check.
              oCApp.Log(pElement.DataObject.rLevel, "Update_Something")
              GoTo Anzeige_Einblenden

          End Select
        Next


Prozess_Abgeschlossen:

      Else
        ' With no change list, a fresh empty dictionary is used so that lUpdateAll and
        ' lAddScreenObject have something to remove entries from.
        Me.m_dictChanges = New CV_DataObjectDict
        Call lUpdateAll()
      End If


      ' Elements that are left over start another pass. Once more than ten passes have run,
      ' lUpdateAll empties m_dictChanges, so the following check ends the loop. For example, an
      ' element that no pass removes is cleared by the full redraw on the eleventh repeat.
      If Me.m_dictChanges.Count > 0 Then
        iLoopCounter += 1
        If iLoopCounter > 10 Then

          'bleiben Objekt in der Maske zum Bearbeiten übrig,
          'wird alles neu gezeichnet:
          gDebugMsgBox("Restliche zu aktualisierende Objekte: " & m_dictChanges.Count)
          lUpdateAll()
        End If
        GoTo Diese_Routine_Wenn_nötig_nochmals_durchlaufen
      End If


Anzeige_Einblenden:
      lShowControl()

    Catch ex As Exception
      ' Any failure in the drawing helpers surfaces as this exception with a translated message.
      Throw New CE_InitAppException(modS_Language.TT("Resource Bar Graph View could not be displayed. No data lost."))
    Finally

    End Try


  End Sub
  Friend Property Visible() As Boolean
    Get
      ' UpdateView and SetScrollZoom check this visibility, and SetSelectedNode checks the same
      ' form property.
      Return Me.oForm.Visible
    End Get
    Set(ByVal state As Boolean)
      Me.oForm.Visible = state
    End Set
  End Property
  'Neue Daten werden geholt und alles wird neu gezeichnet
  Private Sub lUpdateAll()
    ' Full redraw, in an order the steps depend on. lRemoveAll clears the old nodes.
    ' lCalcCornerData, run per visible variant, fixes m_OffsetY, the column width,
    ' m_MaxCapacityTime and m_TwipsPerMinute. The ruler needs that scale. Columns must be in
    ' m_listWorkingUnits before takt marks and processes look up their index. dictPV2VisibleSeqNr
    ' is filled during the takt-mark pass, before lCreateProcesses reads it.
    Dim oDocument2 As Object
    Dim iHScroll As Integer
    iHScroll = oForm.AddFlow_BarGraph.ScrollPosition.X
    Dim rScale As Double
    rScale = 1

    Call lRemoveAll()
    ' Reset so that the per-variant calls below can raise it to the largest value among the
    ' visible variants.
    m_MaxCapacityTime = 0
    'für alle sichtbaren PV den Cycle Time bestimmen und den größten bestimmen
    'MaxCapacityTime bestimmen
    For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
      If oProductVariant.bVisible Then
        ' Each call may raise m_MaxCapacityTime and, when there is room, recomputes
        ' m_TwipsPerMinute. After the loop, the scale therefore matches the final maximum.
        Call Me.lCalcCornerData(oProductVariant)
      End If
    Next
    'Ruler zeichnen
    Call lCreateRuler()
    Call lCreateRowHeaders()
    Call lCreateWorkingUnits()
    'Cycle Time Line zeichnen
    Dim iSeq As Integer = 1
    For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
      If oProductVariant.bVisible Then
        Call lDrawCycleTimeLine(oProductVariant, iSeq)
        ' Counts only visible variants, so the first visible variant gets 1 even when hidden
        ' variants come before it in colProductVariant.
        dictPV2VisibleSeqNr(oProductVariant.sOID) = iSeq
        iSeq += 1
      End If
    Next
    Call lCreateProcesses()

    ' All objects have just been redrawn, so every pending change is dropped. This is what lets
    ' UpdateView's repeat check finish.
    For Each oElement As CV_DataObjectDict.C_Element In Me.m_dictChanges
      Me.m_dictChanges.RemoveObject(oElement.DataObject)
    Next

  End Sub

  'Ziel:
  '   1. Berechnet Zeitdinstanzen des Grids zu Beginn.
  '   2. Ernittlung des maximalen Values, um einen Scaling Faktor zu bekommen.
  '      Erkennung, ob neue Daten hinzugekommen sind, die einen neuen Maximalwert ergeben.
  '   3. Offset errechnen
  Private Function lCalcCornerData(Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByRef bScaleMustBeChanged As Boolean = False) As Boolean
    Dim iCycleTime As Integer
    Dim bRetVal As Boolean         'Return value
    Dim rTmp As Double
    Dim rCornerValue As Double     'next foundcorner value
    Dim rStartTime As Double

    bRetVal = True

    'Determine Offset
    Dim iSumOfLowerSpace As Integer = 20 * 3 + m_RowHeight * 7 + 60  'iFooterUpper + iGridLowerSpace + iFooterLower
    ' Free height in twips for the bars: the control height in twips minus 280 and minus the space
    ' under the baseline (seven rows plus 60 above and 60 below). Example: with 315-twip rows that
    ' space is 2325, so a 500-pixel control at 15 twips per pixel leaves 7500 − 280 − 2325 = 4895
    ' twips.
    Dim dYOffset As Double = VB6.PixelsToTwipsY(oAddFlowBarGraph.Height) - 280 - iSumOfLowerSpace
    'Abort if no space available
    If dYOffset <= 0 Then
      ' No room for the bars: the function returns False without touching the scale fields, and
      ' UpdateView's level-6 branch then removes all nodes.
      bRetVal = False
      Exit Function
    End If

    ' Set only once, so later calls keep the first computed height even when the control has been
    ' resized since.
    If (m_OffsetY = 0) Then
      m_OffsetY = dYOffset
    End If

    For Each oStation As CD_Station In oCDAta.oLine.collStations
      For Each oWorkplace As CD_Workplace In oStation.collWorkPlace

        rCornerValue = System.Math.Round(oStation.dCycleTime(oProductVariant), 5)
        If rCornerValue > iCycleTime Then
          iCycleTime = CInt(rCornerValue)
        End If

        rCornerValue = System.Math.Round(oWorkplace.GetGrossTime(""), 5)
      Next
      ' The column width depends only on the number of visible variants, so recomputing it for
      ' each station yields the same value.
      m_WorkingUnitWidth = lCalcWPHeight()
    Next

    ' Top of the time axis for this variant: the first station's cycle time times (max cycle
    ' factor + 0.2). Example: a 2-minute cycle time and a factor of 3 give 6.4 minutes. It
    ' replaces m_MaxCapacityTime only when it is larger, and then sets bScaleMustBeChanged.
    rCornerValue = System.Math.Round(oCDAta.oLine.collStations.Item(1).dCycleTime(oProductVariant) * (lCalcMaxCycleFactor(oProductVariant) + 0.2), 5)
    If m_MaxCapacityTime < rCornerValue Then
      m_MaxCapacityTime = rCornerValue
      bScaleMustBeChanged = True
    End If

    ' Example: an m_OffsetY of 4895 twips and a 6.4-minute maximum give about 764.8 twips per
    ' minute.
    m_TwipsPerMinute = m_OffsetY / m_MaxCapacityTime

    lCalcCornerData = bRetVal

  End Function


  ''' <summary>
  ''' Column width in twips: the default node height times (visible variants + 1), with a count of 0
  ''' treated as 1. For example, a node height of 300 and two visible variants give 900. The extra
  ''' node height leaves half a node height of margin on each side of the variant sub-columns in
  ''' lProcessPosition. The function also stores the first station's workplace count in
  ''' m_WPperStation.
  ''' </summary>
  Private Function lCalcWPHeight(Optional ByRef iNumberOfVisibleWP As Integer = 0) As Integer
    Dim i As Integer
    Dim iNumberOfLines As Integer
    Dim iPVCount As Integer
    Dim iDimArraySize As Integer

    iPVCount = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
    If (iPVCount = 0) Then
      iPVCount = 1
    End If

    m_WorkingUnitWidth = (oGlobalSettings.dDefaultNodeHeight * (iPVCount + 1))
    m_WPperStation = oCDAta.oLine.collStations.Item(1).collWorkPlace.Count

    lCalcWPHeight = m_WorkingUnitWidth
  End Function


  ''' <summary>
  ''' Styles a ruler tick as a black, fixed, unselectable rectangle.
  ''' </summary>
  Private Sub lFormatTic(ByRef oNode As Lassalle.Flow.Node)
    With oNode
      .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Selectable = False
      .XMoveable = False
      .YMoveable = False
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle
    End With
  End Sub
  ''' <summary>
  ''' Returns how many first-station cycle times the busiest workplace needs: the largest gross
  ''' capacity time or gross time over all workplaces, divided by the first station's cycle time for
  ''' the variant, passed through modS_HelperFunctions.Cap and then CInt. A zero cycle time returns
  ''' 1, and a zero maximum is treated as 1. Example: a maximum of 5 and a cycle time of 2 give the
  ''' ratio 2.5 before Cap.
  ''' </summary>
  Private Function lCalcMaxCycleFactor(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Integer
    Dim rCornerValue As Double
    Dim iMaxCycleFactor As Double

    ' Largest value of gross capacity time and gross time over all workplaces, keeping the
    ' fractional minutes.
    For Each oStation As CD_Station In oCDAta.oLine.collStations
      For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
        rCornerValue = System.Math.Round(oWorkplace.GetCapacityTime(oProductVariant, modMain.enumTimeType.TT_GROSS), 5)
        If rCornerValue > iMaxCycleFactor Then
          iMaxCycleFactor = rCornerValue
        End If
        'Calculate MinumumTime
        rCornerValue = System.Math.Round(oWorkplace.GetGrossTime(""), 5)
        If rCornerValue > iMaxCycleFactor Then
          iMaxCycleFactor = rCornerValue
        End If
      Next
    Next
    With oCDAta.oLine.collStations(1)
      ' A zero cycle time on the first station for the given variant returns factor 1 before the
      ' division below.
      If .dCycleTime(oProductVariant) = 0 Then
        lCalcMaxCycleFactor = 1
        Exit Function
      End If
    End With
    If iMaxCycleFactor = 0 Then
      iMaxCycleFactor = 1
    End If
    Dim rCycleTime As Double
    With oCDAta.oLine.collStations(1)
      rCycleTime = iMaxCycleFactor / (.dCycleTime(oProductVariant))
    End With
    lCalcMaxCycleFactor = CInt(modS_HelperFunctions.Cap(rCycleTime))

  End Function
  ''' <summary>
  ''' Style shared by the six value cells of each column: fixed, unselectable unless the caller
  ''' changes it, a 3-D rectangle with an 8-point narrow font, and the same alignment value that
  ''' lCreateWULabel uses for the name cell.
  ''' </summary>
  Private Sub lFormatCell(ByRef oCellNode As Lassalle.Flow.Node)
    With oCellNode
      .Selectable = False
      .XMoveable = False
      .YMoveable = False
      .Font = New Drawing.Font("Arial Narrow", 8, Drawing.FontStyle.Regular)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle3D
      .Alignment = CType(7, Lassalle.Flow.Alignment)
    End With
  End Sub


  ''' <summary>
  ''' Removes all nodes, but only while the form is visible.
  ''' </summary>
  Private Sub lClear()

    If Not Me.oForm.Visible Then Exit Sub
    'Zuerst loeschen, dann sichtbar machen
    Call Me.lRemoveAll()
  End Sub


  ''' <summary>
  ''' Handles station entries in m_dictChanges. An update only drops the station from the queue. An
  ''' insert or delete triggers a full redraw and leaves the loop, since lUpdateAll has just emptied
  ''' the queue. Runtime errors are passed to gReportError.
  ''' </summary>
  Private Sub lUpdateCausedByStation()
    On Error GoTo Err_Handler
    Dim oStation As CD_Station
    Dim oWorkplace As CD_Workplace

    For Each oElement As CV_DataObjectDict.C_Element In Me.m_dictChanges
      If oElement.DataObject.eClass = modMain.enumClassType.CT_STATION Then

        oStation = oElement.DataObject

        Select Case oElement.Hint
          Case modMain.enumHint.H_UPDATE
            Call m_dictChanges.RemoveObject(oStation)
            For Each oWorkplace In oStation.collWorkPlace
            Next
          Case modMain.enumHint.H_INSERT
            Call lUpdateAll()
            Exit For
          Case modMain.enumHint.H_DELETE
            Call lUpdateAll()
            Exit For

        End Select
      End If
    Next

    Exit Sub

Err_Handler:
    If Err.Number <> 0 Then
      Call gReportError("", Err.Number, Err.Description, False, 16, "")
    End If

  End Sub

  Private Sub lUpdateCausedByProcess()


  End Sub

  'Remove a process
  Private Function lProcessRemove(ByRef oProcess As CD_Process) As Boolean
    ' Removes a process's node. The node's links are cleared first, then the node itself, its
    ' screen object and any pending change for the process are removed. The function returns True
    ' whether or not a node was found.
    Dim oScreenObject As CV_ScreenObject

    oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
    If Not oScreenObject Is Nothing Then
      Dim oNode As Lassalle.Flow.Node
      oNode = oScreenObject.oNode_NET
      oNode.InLinks.Clear()
      oNode.OutLinks.Clear()

      Me.oAddFlowBarGraph.Nodes.Remove(oScreenObject.oNode_NET)
      m_dictScreenObjects.RemoveByKey(oScreenObject.sKey)
      m_dictChanges.RemoveObject(oProcess)
    End If

    Return True

  End Function

  Private Sub lClearRuler()
    Dim i As Short
    Dim oNode As Lassalle.Flow.Node
    ' Walks m_colRulerNodes from the end because VB Collection indices shift down after each
    ' Remove. Nodes are removed from the control only while it still has any, so after
    ' lRemoveAll's Nodes.Clear only the collection entries are dropped.
    If m_colRulerNodes.Count = 0 Then Exit Sub
    For i = m_colRulerNodes.Count To 1 Step -1
      oNode = m_colRulerNodes.Item(i)
      If Me.oAddFlowBarGraph.Nodes.Count > 0 Then
        Me.oAddFlowBarGraph.Nodes.Remove(oNode)
      End If
      m_colRulerNodes.Remove(i)
    Next
  End Sub
  Private Sub lUpdateCausedByWorkplace()

  End Sub
  ''' <summary>
  ''' Clears the screen objects and all nodes, empties the ruler collection, resets the form's
  ''' bar-graph state and starts a new working-unit list, so the next drawing pass numbers its
  ''' columns from scratch.
  ''' </summary>
  Private Function lRemoveAll() As Boolean

    'Alle Objekte am Screen entfernen
    Dim oScreenObject As CV_ScreenObject
    Me.m_dictScreenObjects.Clear()
    Me.oAddFlowBarGraph.Nodes.Clear()
    Call lClearRuler()
    Me.oForm.ResetBarGraphManagement()
    Me.m_listWorkingUnits = New List(Of CD_WorkingUnit)
    lRemoveAll = True

  End Function

  Private Sub lShowControl()
    Me.oAddFlowBarGraph.Visible = True
  End Sub
  Private Sub lHideControl()
    Me.oAddFlowBarGraph.Visible = False
  End Sub
  ''' <summary>
  ''' Builds one column per distinct working unit, following station order including parallel
  ''' stations. Each unlocked workplace contributes the first entry of its collWorkers. A unit
  ''' already in m_listWorkingUnits is skipped, so a unit shared by several workplaces gets a single
  ''' column. iSeq rises only for new units, which keeps it equal to the unit's list index + 1.
  ''' </summary>
  Private Sub lCreateWorkingUnits()
    'Leere Grafik: WorkingUnits ermitteln, WorkingUnitNummer festlegen, WorkingUnits zeichnen
    Dim oTmpListWorkingUnits As New List(Of CD_WorkingUnit)
    Dim iSeq As Integer = 0
    For Each oStation As CD_Station In oCDAta.oLine.collStations.IncludingParallelStations

      For Each oWP As CD_Workplace In oStation.collWorkPlace

        If Not (oWP.IsLockedSomehow()) Then
          Dim oWU As CD_WorkingUnit = oWP.collWorkers.Item(1)
          If Not (m_listWorkingUnits.Contains(oWU)) Then
            iSeq += 1
            lCreateWorkingUnit(oWU, iSeq)
          End If
        End If
      Next

    Next

  End Sub


  ''' <summary>
  ''' The column node and its six value cells are placed by sequence number. The unit is then added
  ''' to m_listWorkingUnits before lCreateWULabel runs, because lCreateWULabel finds its column
  ''' through IndexOf and would get −1 otherwise.
  ''' </summary>
  Private Sub lCreateWorkingUnit(ByVal oWU As CD_WorkingUnit, ByVal iSequenceNumber As Integer)
    Dim oNode As Lassalle.Flow.Node = Me.lWorkingUnitCreate(oWU, iSequenceNumber)
    m_listWorkingUnits.Add(oWU)
    Call Me.lAddScreenObject(oNode, oWU)
    Call Me.lCreateWULabel(oWU)
  End Sub

  Private Sub lAddScreenObject(ByRef oNode As Lassalle.Flow.Node, ByRef oDataObject As _CDDataObject, Optional ByVal sOIDExtension As String = "")
    Dim oScreenObject As New CV_ScreenObject
    If Len(sOIDExtension) > 0 Then
      Call oScreenObject.SetData_NET(oNode, -1, oDataObject.sOID & sOIDExtension, oDataObject, modMain.enumView.V_RESOURCEBARGRAPH, modMain.enumHint.H_NOTHING)
      Call m_dictScreenObjects.Add(oScreenObject)
    Else
      Call oScreenObject.SetData_NET(oNode, -1, oDataObject.sOID, oDataObject, modMain.enumView.V_RESOURCEBARGRAPH, modMain.enumHint.H_NOTHING)
      Call m_dictScreenObjects.Add(oScreenObject)
      Call m_dictChanges.RemoveObject(oDataObject)
    End If
  End Sub
  ''' <summary>
  ''' Styles a station title node, with Key and Tag holding the station OID. Str puts a leading
  ''' space before positive numbers, so station 3 named "Door" reads as four spaces, " 3", four
  ''' spaces, then "Door".
  ''' </summary>
  Private Sub lStationTitleFormat(ByRef oNode As Lassalle.Flow.Node, ByRef oStation As CD_Station)

    With oNode
      .Properties.Item("Key").Value = oStation.sOID
      .Tag = oStation.sOID
      .Properties.Item("UserData").Value = modMain.enumClassType.CT_WORKSTATIONTITLE
      .Alignment = CType(1, Lassalle.Flow.Alignment)
      .DrawWidth = 1

      .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.LIGHT_YELLOW)
      .Font = New Font("Arial", 8, Drawing.FontStyle.Bold)
      .Hidden = False
      .XMoveable = False
      .YMoveable = False
      .Selectable = True
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRoundCorners3D

      'Text einsetzen am linken Rand
      .Text = "    " & Str(oStation.GetSequenceNumber()) & "    " & oStation.sName
      .ZOrder = 0
    End With
  End Sub
  ''' <summary>
  ''' Restyles a working-unit column node: Key and Tag carry the unit OID, UserData marks it
  ''' CT_WORKPLACE, and it stays fixed and unselectable with a border width of 5 at z-order 1. It
  ''' then asks oCV_WPList to refresh its header.
  ''' </summary>
  Private Sub lWorkingUnitFormat(ByRef oWUNode As Lassalle.Flow.Node, ByRef oWorkingUnit As CD_WorkingUnit, Optional ByRef bAt100 As Boolean = False)
    Dim i As Boolean = False
    With oWUNode
      .Properties.Item("Key").Value = oWorkingUnit.sOID
      .Tag = oWorkingUnit.sOID
      .Properties.Item("UserData").Value = modMain.enumClassType.CT_WORKPLACE
      .Alignment = Lassalle.Flow.Alignment.aBottomRight
      .DrawWidth = 5
      .Font = New Font("Arial", 8, Drawing.FontStyle.Bold)
      .Hidden = False
      .XMoveable = False
      .YMoveable = False
      .Selectable = False

      .ZOrder = 1
    End With
    oCV_WPList.lUpdateInitHeader()
  End Sub

  Private Function lProcessCreate(ByRef oProcess As CD_Process) As Lassalle.Flow.Node

    ' Adds a node of default size at a placeholder position; lProcessPosition later sets its real
    ' size and location.
    lProcessCreate = oAddFlowBarGraph.Nodes.Add(100, 100, oGlobalSettings.dDefaultNodeWidth, oGlobalSettings.dDefaultNodeHeight)

  End Function

  ''' <summary>
  ''' Draws process bars for each variant and column. iNexSubY restarts at 0 for each variant and
  ''' column and is passed by reference. Each placed process lowers it by that bar's length, so the
  ''' next bar sits directly on top. Processes of hidden variants are skipped.
  ''' </summary>
  Private Function lCreateProcesses() As Boolean
    Dim oProcess As CD_Process
    Dim oProductVariant As CD_ProductVariant
    Dim iNextY As Integer

    'Datenmodell:
    'PV-1 APROCESS-
    'PV-2 -BPROCESS-

    For Each oProductVariant In oCDAta.colProductVariant

      For Each oWU As CD_WorkingUnit In m_listWorkingUnits

        Dim iNexSubY As Integer = 0
        For Each oWP As CD_Workplace In oWU.ListWorkplaces

          Dim oRWPList As CD_RelPWList = oWP.GetRWPListBysOID(oProductVariant.sOID)

          For Each oProcessWorkplace As CDR_ProcessWorkplace In oRWPList.colProcessWorkplace
            If oProcessWorkplace.oProcess.oProductVariant.bVisible Then
              Call lCreateProcess(oProcessWorkplace.oProcess, oWU, iNexSubY)
            End If
          Next

        Next

      Next

    Next

  End Function
  ''' <summary>
  ''' Creates, registers, styles and places one process. It returns without a node when the process
  ''' or its workplace is Nothing. lAddScreenObject also takes the process off m_dictChanges, and
  ''' lProcessPosition's return value becomes the stacking offset for the next process in the
  ''' column.
  ''' </summary>
  Private Sub lCreateProcess(ByRef oProcess As CD_Process, ByRef oWU As CD_WorkingUnit, ByRef iNextY As Integer)
    Dim oNode As Lassalle.Flow.Node

    'Generate Process
    With oProcess

      If (oProcess Is Nothing) Then
        Exit Sub
      End If


      If (oProcess.oWorkplace Is Nothing) Then
        Exit Sub
      End If


      oNode = lProcessCreate(oProcess)

      Call lAddScreenObject(oNode, oProcess)

      'Format  Process
      Call Me.lProcessFormat(oNode, oProcess)

      'Position Process
      iNextY = Me.lProcessPosition(oNode, oProcess, oWU, iNextY)

    End With
  End Sub
  ''' <summary>
  ''' Returns True when a process should be hidden. A process stays visible only if both checks
  ''' pass. The variant check passes outside VMM_SHOWACTIVEMODE; inside that mode it passes in
  ''' average mix mode, or for an active variant in separated mode. The time check passes unless the
  ''' view is VM_MAXTIME and the process is not a max-car process. Example: show-active mode,
  ''' separated, inactive variant → hidden.
  ''' </summary>
  Private Function bHideProcess(ByRef oProcess As CD_Process) As Boolean
    Dim bAverageCycle As Boolean
    Dim bFor100PercentCycle As Boolean
    Dim bRetval As Boolean

    bRetval = False

    'Get Average Cycle Factor: calculated value or 100%?
    If Me.eViewModeMult = modMain.enumViewMultMode.VMM_SHOWACTIVEMODE Then
      If (Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED And oProcess.oProductVariant.bActive) Or _
          Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_AVERAGE Then
        bAverageCycle = True
      End If
    Else
      bAverageCycle = True
    End If

    'Get Cycle Factor:
    If Me.eViewModeALBZeit = modMain.enumViewMode.VM_MAXTIME And oProcess.bIsMaxCarProcess Or _
        Not (Me.eViewModeALBZeit = modMain.enumViewMode.VM_MAXTIME) Then
      bFor100PercentCycle = True
    End If

    If Not (bAverageCycle) Or Not (bFor100PercentCycle) Then bRetval = True
    Return bRetval
  End Function

  ''' <summary>
  ''' The dictionary indexer throws KeyNotFoundException for a variant that lUpdateAll did not
  ''' enter, that is, one that was not visible at the last redraw. Passing Nothing fails on the sOID
  ''' access.
  ''' </summary>
  Private Function lGetPVvisibleSeqNr(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Integer
    Return dictPV2VisibleSeqNr.Item(oProductVariant.sOID)
  End Function

  ''' <summary>
  ''' Places one process bar and returns the stacking offset for the next bar. Values are in twips:
  ''' iHeight is the bar width, iWPOffset the bar length derived from time, and iNextY the running
  ''' sum of lengths (0 or negative). Example in average VM_TIME mode with m_OffsetY 4000, 625 twips
  ''' per minute, weight 1 and bars of 1.2 and 0.8 minutes: the tops are 3250 and 2750, and the
  ''' function returns −750, then −1250.
  ''' </summary>
  Private Function lProcessPosition(ByRef oNode As Lassalle.Flow.Node, ByRef oProcess As CD_Process, ByRef oWU As CD_WorkingUnit, ByVal iNextY As Integer) As Integer
    Dim iHeight As Integer
    Dim iWPindex As Integer 'Index of relevant working unit column
    Dim iPVindex As Integer 'Number of visible product variants
    Dim pLPoint As typeLPoint
    Dim iPVOffset As Integer
    Dim iWPOffset As Integer         'Workplace column offset
    Dim iVerticalOffset As Integer
    Dim pPointF As System.Drawing.PointF
    Dim pSizeF As System.Drawing.SizeF
    Dim sPlotMode As modMain.enumViewModeMixMode

    iHeight = oGlobalSettings.dDefaultNodeHeight

    'Bestimme Position in der Grafik
    iWPindex = m_listWorkingUnits.IndexOf(oWU)
    iPVindex = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants()

    'Y-Coordinate
    Select Case Me.eViewModeALBMixmode
      Case modMain.enumViewModeMixMode.VG_AVERAGE
        'If grid is plotted with Average cycle factor, process with cycle factor=100% is shown.
        'Default convention is, to display processes in descending order. The first seperated product variant
        'is shown in front of the others (eg high visible behind low). In Average mode, high must be drawn first,
        'because it is 100% cycle process.
        pLPoint.X = CInt(m_OffsetX + 60 + iWPindex * m_WorkingUnitWidth + m_WorkingUnitWidth / 2 - iHeight / 2)
        Select Case Me.eViewModeALBZeit
          Case modMain.enumViewMode.VM_FIXEDLENGTH
            iWPOffset = CInt((oGlobalSettings.dDefaultNodeWidth))
          Case modMain.enumViewMode.VM_MAXTIME
            ' Bar length: the max time for max-car processes (0 for others), times twips per
            ' minute and the variant's weight. VM_TIME uses the process time the same way.
            ' VM_FIXEDLENGTH uses the default node width regardless of time.
            iWPOffset = ((IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0) * m_TwipsPerMinute * oProcess.oProductVariant.dWeight))
          Case modMain.enumViewMode.VM_TIME
            iWPOffset = CInt(oProcess.dTime * m_TwipsPerMinute * oProcess.oProductVariant.dWeight)
        End Select
        pLPoint.Y = m_OffsetY + iNextY - iWPOffset

      Case modMain.enumViewModeMixMode.VG_SEPERATED
        Dim iPVSeqNr As Integer = lGetPVvisibleSeqNr(oProcess.oProductVariant)
        Dim iPVOffsetInWUSection As Integer

        ' Margin before the first sub-column. Because m_WorkingUnitWidth is node height × (visible
        ' variants + 1), it comes to half a node height. Example: height 300, two variants and
        ' width 900 give (900 − 600) / 2 = 150, so variant 2 in column 1 starts at 2060 + 900 +
        ' 150 + 300 = 3410.
        iPVOffsetInWUSection = ((m_WorkingUnitWidth - (iPVindex * iHeight)) / 2)
        'OffsetStation(1.Station) + PVCounter * Width of a process cell

        pLPoint.X = m_OffsetX + 60 + iWPindex * m_WorkingUnitWidth + iPVOffsetInWUSection + (iPVSeqNr - 1) * iHeight

        ' In show-active mode, only bars of the active model stay selectable.
        If (Me.eViewModeMult = modMain.enumViewMultMode.VMM_SHOWACTIVEMODE) Then
          If (oProcess.oProductVariant.sOID <> oCDAta.GetActiveModel.sOID) Then
            'Make processes of deactivated PV non selectable
            oNode.Selectable = False
          End If
        End If

        Select Case Me.eViewModeALBZeit
          Case modMain.enumViewMode.VM_FIXEDLENGTH
            iWPOffset = CInt((oGlobalSettings.dDefaultNodeWidth))
            pLPoint.Y = CInt(m_OffsetY - ((oProcess.oWorkplace.GetSequenceNumber(oProcess) - 1) * iWPOffset) - iWPOffset)
          Case modMain.enumViewMode.VM_MAXTIME
            iWPOffset = ((IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0.0)) * m_TwipsPerMinute)
            pLPoint.Y = CInt(m_OffsetY - (oProcess.dGetMaxTimeStartTime * m_TwipsPerMinute) - iWPOffset)

          Case modMain.enumViewMode.VM_TIME
            'Workplace Height of one
            iWPOffset = ((oProcess.dTime * m_TwipsPerMinute))
            pLPoint.Y = CInt(m_OffsetY - (oProcess.GetStartTime(False) * m_TwipsPerMinute) - iWPOffset)

        End Select

        ' Top in separated mode: the baseline plus the running offset, minus this bar's length and
        ' a further 30 twips, so the stack grows upward from just above the baseline.
        pLPoint.Y = CInt(m_OffsetY + iNextY - iWPOffset - 30)

    End Select


    ' Negative positions are clamped to 0 before scaling and conversion to pixels.
    If pLPoint.X < 0 Then pLPoint.X = 0
    If pLPoint.Y < 0 Then pLPoint.Y = 0
    With oNode
      pSizeF = New System.Drawing.SizeF(.Size)
      pPointF = New System.Drawing.PointF(.Location.X, .Location.Y)

      pPointF.X = Me.lScaleViewXCoordinate(pLPoint.X, oProcess)
      pPointF.Y = Me.lScaleViewYCoordinate(pLPoint.Y, oProcess)

      pSizeF.Height = Me.lScaleViewLengthCoordinate(iWPOffset, oProcess)
      pSizeF.Width = Me.lScaleViewWidthCoordinate(iHeight, oProcess)
      .Size = pSizeF
      .Location = pPointF
    End With
    ' The next bar's bottom is this bar's top.
    Return iNextY - iWPOffset
  End Function

  ''' <summary>
  ''' Applies the shared process style from oCAddFlowView for this view, switches processes linked
  ''' to a station to a 3-D hexagon, and sets the hidden flag from bHideProcess.
  ''' </summary>
  Private Sub lProcessFormat(ByRef oNode As Lassalle.Flow.Node, ByRef oProcess As CD_Process)
    Dim pSizeF As System.Drawing.SizeF
    oCAddFlowView.ProcessFormat_NET(oNode, oProcess, modMain.enumView.V_RESOURCEBARGRAPH, True, False)

    If oProcess.HasStationLinkeage Then oNode.Shape.Style = Lassalle.Flow.ShapeStyle.shapeHexagon3D

    If Me.bHideProcess(oProcess) Then
      oNode.Hidden = True
      pSizeF = New System.Drawing.SizeF(oNode.Size)
      pSizeF.Width = 0
      oNode.Size = pSizeF
    Else
      oNode.Hidden = False
    End If

  End Sub

  ''' <summary>
  ''' Creates a column node as a 1×1 placeholder at the origin and makes it fixed and unselectable.
  ''' It then sizes and places the node by sequence number and adds the column's six value cells
  ''' below it.
  ''' </summary>
  Private Function lWorkingUnitCreate(ByRef oWorkUnit As CD_WorkingUnit, ByVal iSequenceNumber As Integer) As Lassalle.Flow.Node
    lWorkingUnitCreate = oAddFlowBarGraph.Nodes.Add(0, 0, 1, 1)


    With lWorkingUnitCreate
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .DrawWidth = 1
      .Hidden = False
      .XMoveable = False
      .YMoveable = False
      .Selectable = False


      Call lWorkingUnitPosition(lWorkingUnitCreate, oWorkUnit, iSequenceNumber)
      Call lCreateWorkingUnitLabels(lWorkingUnitCreate, oWorkUnit, iSequenceNumber)

    End With

  End Function

  ''' <summary>
  ''' Column rectangle from the top of the chart down to the baseline m_OffsetY. The left edge is
  ''' m_OffsetX + 60 + (sequence − 1) × column width in twips. Example: sequence 2 with width 900
  ''' gives 2960 twips, about 197 pixels at 15 twips per pixel.
  ''' </summary>
  Private Sub lWorkingUnitPosition(ByRef oNode As Lassalle.Flow.Node, ByRef oWorkUnit As CD_WorkingUnit, ByVal iSequenceNumber As Integer)
    Dim pSize As New System.Drawing.SizeF(oNode.Size)
    Dim pPoint As New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)

    pPoint.X = VB6.TwipsToPixelsX(m_OffsetX + 60 + (iSequenceNumber - 1) * m_WorkingUnitWidth)
    pPoint.Y = 0
    pSize.Width = VB6.TwipsToPixelsX(m_WorkingUnitWidth)
    pSize.Height = VB6.TwipsToPixelsX(m_OffsetY)
    oNode.Size = pSize
    oNode.Location = pPoint
  End Sub

  'Leere Grafik: Grid und Ruler zeichnen
  Private Sub lCreateRuler()
    ' The ruler fills the left m_OffsetX by m_OffsetY area, in pixels, and is added through
    ' lAddRulerNode so it is removed along with its ticks. Its pixel height is the reference that
    ' lCreateRulerDashes and lDrawCycleTimeLine measure from.
    Dim dRuleLeft As Double
    Dim dRuleHeight As Double
    dRuleLeft = VB6.TwipsToPixelsX(m_OffsetX)
    dRuleHeight = VB6.TwipsToPixelsY(m_OffsetY)

    m_Ruler = lAddRulerNode(0, 0, dRuleLeft, dRuleHeight)

    With m_Ruler
      .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.WHITE)
      .Selectable = False
      .XMoveable = False
      .YMoveable = False
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle3DDoubleRaised
    End With
    Call lCreateRulerDashes()
  End Sub


  ''' <summary>
  ''' Draws ticks from the bottom of the ruler upward in steps of a tenth of a minute (m_RScale / 10
  ''' pixels). Every tenth step gets a half-width minute tick with a number label, and every fifth
  ''' step a quarter-width tick. The outer loop tests the height only after each group of ten steps,
  ''' so later steps of a group can pass the top; the dNodeTop &gt;= 0 checks skip those.
  ''' </summary>
  Private Sub lCreateRulerDashes()
    Dim i As Short
    Dim dMaxCycleRuler As Double
    Dim dLabelLeft As Double
    Dim dTicPosition As Double
    Dim dNodeTop As Double
    Dim oNode As Lassalle.Flow.Node
    Dim pNodePosition As System.Drawing.PointF
    Dim pNodeSize As System.Drawing.SizeF
    dMaxCycleRuler = m_Ruler.Size.Height
    m_RScale = VB6.TwipsToPixelsY(m_TwipsPerMinute)
    dTicPosition = m_RScale / 10
    Do While dTicPosition < dMaxCycleRuler
      For i = 1 To 10

        'On FixLine a TimeValue will be shown. Time will be shown as a Text
        Select Case i
          Case 10

            dLabelLeft = m_Ruler.Size.Width - m_Ruler.Size.Width * 0.4
            dNodeTop = dMaxCycleRuler - dTicPosition

            If dNodeTop >= 0 Then
              'Tick 1 Minute
              oNode = lAddRulerNode(m_Ruler.Size.Width / 2, dNodeTop, m_Ruler.Size.Width / 2, 1)

              Call lFormatTic(oNode)

              'Time label
              oNode = lAddRulerNode(dLabelLeft / 2, dNodeTop - 2.5, 300, 0)
              oNode.FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
              oNode.DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.WHITE)
              oNode.Selectable = False
              oNode.XMoveable = False
              oNode.YMoveable = False
              oNode.Shape.Style = CType(31, Lassalle.Flow.ShapeStyle)
              oNode.Transparent = True
              oNode.Font = New Font("Arial", 8, Drawing.FontStyle.Regular)
              pNodeSize = New System.Drawing.SizeF(oNode.Size)
              pNodePosition = New System.Drawing.PointF(oNode.Location.X, oNode.Location.Y)
              If oNode.Location.Y > oNode.Size.Height / 2 Then
                ' The label shows whole minutes: the truncated tick position divided by the
                ' truncated pixels per minute. Example: at 625 twips per minute and 15 twips per
                ' pixel, m_RScale is about 41.67. The first minute tick, at 41.67, gives Int(41 /
                ' 41) = 1, and the second, at 83.3, gives Int(83 / 41) = 2.
                oNode.Text = Int(Int(dTicPosition) / Fix(m_RScale))
                oNode.AutoSize = Lassalle.Flow.AutoSize.msoAutoSizeTextToFit
                pNodePosition.Y = VB6.TwipsToPixelsY(pNodePosition.Y - oNode.Size.Height / 2)
                pNodePosition.X = VB6.TwipsToPixelsX(pNodePosition.X - oNode.Size.Width)
              End If

            End If


          Case 5 'Fixdash in the middle of every unit
            dLabelLeft = m_Ruler.Size.Width - m_Ruler.Size.Width * 0.25
            dNodeTop = dMaxCycleRuler - dTicPosition

            If dNodeTop >= 0 Then
              oNode = lAddRulerNode(dLabelLeft, dNodeTop, m_Ruler.Size.Width / 4, 1)
              Call lFormatTic(oNode)
            End If

        End Select
        dTicPosition += m_RScale / 10
      Next
    Loop
  End Sub
  ''' <summary>
  ''' Black bar 20 high placed just under the baseline (m_OffsetY + 5). It spans the ruler plus the
  ''' given number of columns: m_OffsetX + 60 + column width × count.
  ''' </summary>
  Private Sub lCreateGridTopLine(ByVal iNumberOfWorkingUnits As Integer)
    Dim oNode As Lassalle.Flow.Node

    oNode = oAddFlowBarGraph.Nodes.Add(0, (m_OffsetY + 5), ((m_OffsetX + 60) + (m_WorkingUnitWidth * iNumberOfWorkingUnits)), 20)

    With oNode
      .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Selectable = False
      .XMoveable = False
      .YMoveable = False
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(0)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle
    End With
  End Sub
  'Legt die Texts der Row Header an
  Private Sub lCreateRowHeaders()
    ' Seven header cells to the left of the columns; row r starts at m_OffsetY + r × m_RowHeight +
    ' 60 twips, so row 2 with m_OffsetY 4000 starts at 4690. The rows match the "@LABELn" cells:
    ' row 0 is the name cell from lCreateWULabel, and rows 1–6 are the cells filled by
    ' lUpdateWorkingUnitLabels.
    Dim iRow As Short
    Dim lTmp As Integer
    Dim lLeft As Integer
    Dim lWidth As Integer
    Dim oNode As Lassalle.Flow.Node


    For iRow = 0 To 6
      lTmp = CInt(VB6.TwipsToPixelsY(m_OffsetY + (iRow * m_RowHeight) + 60))
      lLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX))
      lWidth = CInt(VB6.TwipsToPixelsX(m_RowHeight))

      oNode = oAddFlowBarGraph.Nodes.Add(0, lTmp, lLeft, lWidth)

      oNode.Font = New Font("Arial", 8, Drawing.FontStyle.Regular)
      oNode.FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.WHITE)
      oNode.Selectable = False
      oNode.XMoveable = False
      oNode.YMoveable = False

      If iRow = 0 Then
        oNode.Text = modS_Language.TT("Name")
      ElseIf iRow = 1 Then
        oNode.Text = modS_Language.TT("Stations")
      ElseIf iRow = 2 Then
        oNode.Text = modS_Language.TT("Total time [min]")
      ElseIf iRow = 3 Then
        oNode.Text = modS_Language.TT("Utilization [%]")
      ElseIf iRow = 4 Then
        oNode.Text = modS_Language.TT("Idle time [min]")
      ElseIf iRow = 5 Then
        oNode.Text = modS_Language.TT("Station numbers")
      ElseIf iRow = 6 Then
        oNode.Text = modS_Language.TT("Takt time [min]")
      End If


    Next iRow


  End Sub
  Private Sub lCreateWULabel(ByRef oWU As CD_WorkingUnit)
    Dim iLine As Integer
    Dim lIndex As Integer
    Dim lWPLeft As Integer
    Dim lWPTop As Integer
    Dim lWPWidth As Integer
    Dim lWPHeight As Integer
    Dim sWPName As String
    Dim oNode As Lassalle.Flow.Node

    iLine = m_listWorkingUnits.IndexOf(oWU)

    lIndex = iLine

    lWPLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + (lIndex * m_WorkingUnitWidth)))
    lWPTop = CInt(VB6.TwipsToPixelsY(m_OffsetY + 60))
    lWPWidth = CInt(VB6.TwipsToPixelsX(m_WorkingUnitWidth))
    lWPHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))

    'WU Name ausgeben
    sWPName = ""
    sWPName = sWPName & IIf(Len(sWPName) > 0, ", ", "") & oWU.Name()

    oNode = oAddFlowBarGraph.Nodes.Add(lWPLeft, lWPTop, lWPWidth, lWPHeight)
    Call lAddScreenObject(oNode, oWU, "@LABEL0")
    With oNode
      .Selectable = True
      .Tag = oWU.sOID
      .Tooltip = gFPrint(modS_Language.TT(oWU.Name))
      .Properties.Item("UserData").Value = CShort(modMain.enumClassType.CT_WORKINGUNIT)
      .Text = sWPName
      .Font = New Font("Arial Narrow", 8, Drawing.FontStyle.Regular)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle3D
      .Alignment = CType(7, Lassalle.Flow.Alignment)
      .LabelEdit = False

    End With

  End Sub
  Private Sub lCreateWorkingUnitLabels(ByRef oWUNode As Lassalle.Flow.Node, ByRef oWorkingUnit As CD_WorkingUnit, ByVal iSequenceNumber As Integer)
    Dim iRow As Integer
    Dim lIndex As Integer
    Dim lWPLeft As Integer
    Dim lWPTop As Integer
    Dim lWPWidth As Integer
    Dim lWPHeight As Integer
    Dim oNode As Lassalle.Flow.Node
    Dim oScreenObject As CV_ScreenObject

    For iRow = 1 To 6

      lWPLeft = CInt(VB6.TwipsToPixelsX(m_OffsetX + 60 + (m_WorkingUnitWidth * (iSequenceNumber - 1))))
      lWPTop = CInt(VB6.TwipsToPixelsY((m_OffsetY + iRow * m_RowHeight + 60)))
      lWPWidth = CInt(VB6.TwipsToPixelsX(m_WorkingUnitWidth))
      lWPHeight = CInt(VB6.TwipsToPixelsX(m_RowHeight))

      oNode = oAddFlowBarGraph.Nodes.Add(lWPLeft, lWPTop, lWPWidth, lWPHeight)
      Call lFormatCell(oNode)
      Call lAddScreenObject(oNode, oWorkingUnit, "@LABEL" & iRow)

      If iRow = 1 Then
        oNode.Selectable = True
        oNode.LabelEdit = False
        For Each oWorkplace As CD_Workplace In oWorkingUnit.ListWorkplaces
          oNode.Tag = oWorkingUnit.ListWorkplaces.Item(0).sOID()
          oNode.Properties.Item("UserData").Value = CShort(11)
        Next
      End If
    Next iRow
    Call lUpdateWorkingUnitLabels(oWorkingUnit)

  End Sub
  ''' <summary>
  ''' Black bar 20 high placed below the seven table rows (m_OffsetY + 70 + 7 × m_RowHeight). It is
  ''' as wide as the ruler plus all current columns.
  ''' </summary>
  Private Sub lCreateGridBottomLine()
    Dim oNode As Lassalle.Flow.Node

    oNode = oAddFlowBarGraph.Nodes.Add(0, m_OffsetY + 70 + (7 * m_RowHeight), (m_OffsetX + 60) + (m_WorkingUnitWidth * m_listWorkingUnits.Count), 20)

    With oNode
      .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Selectable = False
      .XMoveable = False
      .YMoveable = False
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle
    End With

  End Sub
  ''' <summary>
  ''' Repositions and restyles an existing column node, found by the unit's plain OID, using list
  ''' index + 1 as its sequence number. It then drops the unit from m_dictChanges.
  ''' </summary>
  Private Sub lUpdateWorkingUnit(ByRef oWorkingUnit As CD_WorkingUnit)
    Dim oNode As Lassalle.Flow.Node
    Dim oWP As CD_Workplace

    oNode = Me.m_dictScreenObjects.ItemByOID(oWorkingUnit.sOID).oNode_NET

    Call lWorkingUnitPosition(oNode, oWorkingUnit, m_listWorkingUnits.IndexOf(oWorkingUnit) + 1)
    Call Me.lWorkingUnitFormat(oNode, oWorkingUnit)
    With oNode
      .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.BLACK)
      .DrawWidth = 5
    End With


    m_dictChanges.RemoveObject(oWorkingUnit)


  End Sub
  Private Sub lUpdateProcess(ByRef oProcess As CD_Process, Optional ByRef bRebuildLinks As Boolean = False)


  End Sub
  ''' <summary>
  ''' Fills the value cells from the active model: weighted net time, minimum takt time, and their
  ''' difference as idle time. Example: takt 2.0 and net 1.55 put "0.450" in row 4. A utilization of
  ''' 0.775 shows as "77.50%" because the percent format multiplies by 100. Missing cells are
  ''' skipped, and row 0 has no case here.
  ''' </summary>
  Private Sub lUpdateWorkingUnitLabels(ByRef oWorkingUnit As CD_WorkingUnit)
    Dim sText As String                                'Nodetext
    Dim sSeqText As String
    Dim dNetTime As Double
    Dim dTaktTime As Double
    Dim dIdleTime As Double
    Dim iCount As Integer
    Dim oCVScreenObj As CV_ScreenObject
    Dim oWP As CD_Workplace
    Dim oPV As CD_ProductVariant
    oPV = oCDAta.GetActiveModel()

    dNetTime = oWorkingUnit.GetNetTime(oPV, modMain.enumTimeSumType.TST_WEIGHTED)

    dTaktTime = oWorkingUnit.GetMinTaktTime(oPV)
    dIdleTime = dTaktTime - dNetTime


    For iCount = 0 To 6
      oCVScreenObj = m_dictScreenObjects.ItemByOID(oWorkingUnit.sOID & "@LABEL" & iCount)
      If IsSomething(oCVScreenObj) Then
        Select Case iCount


          Case 1
            ' Station names are joined with ", ". Text and tooltip are rewritten on each
            ' iteration, so after the last one they hold the full list.
            For Each oWP In oWorkingUnit.ListWorkplaces
              sText = sText & IIf(Len(sText) > 0, ", ", "") & oWP.oStation.sName
              oCVScreenObj.oNode_NET.Text = sText
              oCVScreenObj.oNode_NET.Tooltip = gFPrint(modS_Language.TT(sText))
            Next
          Case 2
            oCVScreenObj.oNode_NET.Text = dNetTime.ToString("0.000")

          Case 3
            oCVScreenObj.oNode_NET.Text = oWorkingUnit.GetUtilization(oPV).ToString("0.00%")

          Case 4
            oCVScreenObj.oNode_NET.Text = dIdleTime.ToString("0.000")
          Case 5
            For Each oWP In oWorkingUnit.ListWorkplaces
              ' Station sequence and sub-number for each workplace, joined with ", ", for example
              ' "3.1, 4.2".
              sSeqText = sSeqText & IIf(Len(sSeqText) > 0, ", ", "") & oWP.oStation.GetSequenceNumber().ToString() & "." & oWP.oStation.GetSequenceSubNumber().ToString()
            Next
            oCVScreenObj.oNode_NET.Text = sSeqText


          Case 6
            oCVScreenObj.oNode_NET.Text = dTaktTime.ToString("0.000")
        End Select
      End If
    Next iCount
  End Sub

  ''' <summary>
  ''' Adds a node and files it in m_colRulerNodes under "TIC@" plus the new count, with the same key
  ''' stored in Tag. lClearRuler empties the collection completely, so numbering restarts at 1 and
  ''' keys do not repeat.
  ''' </summary>
  Private Function lAddRulerNode(ByRef dLeft As Double, ByRef dTop As Double, ByRef dWidth As Double, ByRef dHeight As Double) As Lassalle.Flow.Node
    Dim iCountRuler As Integer
    Dim sKey As String
    lAddRulerNode = oAddFlowBarGraph.Nodes.Add(dLeft, dTop, dWidth, dHeight)
    iCountRuler = m_colRulerNodes.Count + 1
    sKey = "TIC@" & iCountRuler
    m_colRulerNodes.Add(lAddRulerNode, sKey)
    lAddRulerNode.Tag = sKey

  End Function

  ''' <summary>
  ''' For one visible variant, draws in each column a 1-pixel takt line at the unit's minimum takt
  ''' time, plus a rectangle from that line down to the ruler bottom. Heights are ruler pixels ×
  ''' takt / m_MaxCapacityTime. Example: a 267-pixel ruler, takt 2 and a maximum of 6.4 give 83.4
  ''' pixels, so the line sits at 183.6. The active variant is drawn in red with a pink rectangle,
  ''' the others in grey.
  ''' </summary>
  Private Sub lDrawCycleTimeLine(Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByVal iVisiblePVSeq As Integer = 0)

    Dim oNode2 As Lassalle.Flow.Node
    Dim oNode As Lassalle.Flow.Node
    Dim rCycleTimeLine As Double          'Time in pixels where it should be inserted
    Dim lCycleTimeLinePV As Integer          'Offset for the cycleline used to separate PV from each other
    Dim lCycleTimeLineIndex As Integer
    Dim iPVovsWps As Integer
    Dim iWorkingUnitVCenterOffset As Integer                'iWorkplaceVerticalCenterOffset
    Dim iWPheight As Integer
    Dim rResultRuler As Single

    Dim oWU As CD_WorkingUnit


    lCycleTimeLinePV = 0 'Offset Cycletime to WU
    lCycleTimeLineIndex = 0 'PV offset

    iPVovsWps = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants()
    'Abmessung der ProcessCell
    iWorkingUnitVCenterOffset = CInt(m_WorkingUnitWidth / iPVovsWps)
    'Getting processheight
    iWPheight = CInt(oGlobalSettings.dDefaultNodeHeight)


    For Each oWU In m_listWorkingUnits
      'Get index of working unit column
      Dim lIndexWorkingUnit As Integer = m_listWorkingUnits.IndexOf(oWU)
      Dim dMinTaktTime As Double = oWU.GetMinTaktTime(oProductVariant)
      Dim rCornerValue As Double = System.Math.Round(m_MaxCapacityTime, 5)
      rResultRuler = CSng((m_Ruler.Size.Height) * (dMinTaktTime / rCornerValue))
      Dim lLoopCounterVertical As Integer = 1
      Dim rCycleTimeLineTmp As Single = rResultRuler
      Dim bRectangleDrawn As Boolean = False
      ' Runs at most once, since the counter starts at 1 and must stay below 2. It does not run at
      ' all when the takt line would lie above the ruler's top.
      Do While rResultRuler <= m_Ruler.Size.Height And lLoopCounterVertical < 2
        Dim lCycleTimeLineTmp As Integer

        'Offset in Working Unit Area for Column and PV
        lCycleTimeLinePV = iWorkingUnitVCenterOffset * (iVisiblePVSeq - 1)
        lCycleTimeLineTmp = CInt(m_OffsetX + 60)
        lCycleTimeLineTmp = lCycleTimeLineTmp + lCycleTimeLinePV
        lCycleTimeLineTmp = lCycleTimeLineTmp + (m_WorkingUnitWidth * lIndexWorkingUnit)

        oNode = lAddRulerNode(lScaleViewXCoordinate(lCycleTimeLineTmp, oWU), m_Ruler.Size.Height - (lLoopCounterVertical * rCycleTimeLineTmp), lScaleViewWidthCoordinate(iWorkingUnitVCenterOffset, oWU), 1)
        lCycleTimeLineTmp = lCycleTimeLineTmp - lCycleTimeLinePV
        ' Rectangle X: column left plus half a node height, plus one node height per earlier
        ' variant. This is the left edge lProcessPosition gives that variant's bars in separated
        ' mode, and the rectangle is one node height wide.
        lCycleTimeLineTmp = CInt(lCycleTimeLineTmp + iWPheight / 2)
        lCycleTimeLineTmp = lCycleTimeLineTmp + (iVisiblePVSeq - 1) * iWPheight

        'Build SmallRectangles
        If Not bRectangleDrawn Then
          oNode2 = lAddRulerNode(lScaleViewXCoordinate(lCycleTimeLineTmp, oWU), m_Ruler.Size.Height - rResultRuler + 2, lScaleViewWidthCoordinate(iWPheight, oWU), rResultRuler - 5)

          oNode2.Selectable = False
          oNode2.XMoveable = False
          oNode2.YMoveable = False
          oNode2.Shape.Style = CType(31, Lassalle.Flow.ShapeStyle)
        End If

        If oProductVariant.bActive Then
          'Higlight ALB Marks
          oNode.FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.RED)
          oNode.DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.RED)

          'Higlight TaktTimerectangle
          If Not bRectangleDrawn Then
            With oNode2
              .FillColor = System.Drawing.ColorTranslator.FromWin32(RGB(255, 200, 255))
              .DrawColor = System.Drawing.ColorTranslator.FromWin32(RGB(255, 200, 255))
            End With
            bRectangleDrawn = True
          End If

        Else
          oNode.FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.GREY)
          oNode.DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.GREY)

          'Higlight Rectangle
          If Not bRectangleDrawn Then
            With oNode2
              .FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.VERY_LIGHT_GREY)
              .DrawColor = System.Drawing.ColorTranslator.FromWin32(modColor.VERY_LIGHT_GREY)
            End With
            bRectangleDrawn = True
          End If
        End If

        oNode.Selectable = False
        oNode.XMoveable = False
        oNode.YMoveable = False
        oNode.Shape.Style = Lassalle.Flow.ShapeStyle.shapeRectangle
        rResultRuler += rResultRuler
        lLoopCounterVertical += 1
      Loop
    Next
  End Sub


  ''' <summary>
  ''' Builds the " - …" suffix for a workplace that has processes; otherwise the result is empty.
  ''' Manual workplaces (in PMS, those named "Werker") show the value selected by
  ''' m_eDisplayedWPValue, the lMultiCycleCount text and, when open with ergonomics enabled, an
  ''' ergonomics string. Other workplaces show the automatic-station net time. Separated mode reads
  ''' the active relation list or active model, average mode the totals. VM_MAXTIME sums by max car;
  ''' other modes use weighted sums.
  ''' </summary>
  Public Function lWorkplaceGetText(ByRef oWorkplace As CD_Workplace) As String
    Dim lAverageCycleFactor As Integer
    Dim lTotalCycleFactor As Double
    Dim sAverageWorkplaceTime As String
    Dim sTotalNodeTime As String
    Dim sMaxCycleFactor As String
    Dim sErgoText As String
    Dim sWorkplaceTime As String
    Dim sType As String
    On Error GoTo Err_Handler

    lTotalCycleFactor = oWorkplace.GetCapacityTime(oCDAta.GetMainModel, modMain.enumTimeType.TT_GROSS)

    Dim eTimeSumType As enumTimeSumType
    If Me.eViewModeALBZeit = modMain.enumViewMode.VM_MAXTIME Then
      eTimeSumType = modMain.enumTimeSumType.TST_MAXCAR
    Else
      eTimeSumType = modMain.enumTimeSumType.TST_WEIGHTED
    End If

    If oWorkplace.HasProcess(True, "") Then

      If (Not oFeature.IsPMS And oWorkplace.GetProcessType = modMain.enumStationType.ST_MANU) Or _
          (oFeature.IsPMS And oWorkplace.sName = "Werker") Then
        If oWorkplace.LockStatus = modMain.enumLockStatus.SS_OPEN And oFeature.IsFeatureSet(modMain.enumFeature.F_ERGONOMICS) Then
          sErgoText = " - " & oWorkplace.GetActiveRelWPList().GetErgoString()
        End If

        sMaxCycleFactor = gFPrint(modS_Language.TT(" - %1 WP"), oWorkplace.lMultiCycleCount)

        Select Case m_eDisplayedWPValue
          Case modMain.enumDisplayWPValue.WPV_TOTAL_WORKTIME
            If CBool(Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED) Then
              sTotalNodeTime = VB6.Format(oWorkplace.GetActiveRelWPList().GetNetTime(eTimeSumType, False), "0.000") & " min"
            Else
              sTotalNodeTime = VB6.Format(oWorkplace.GetTotalnetTime(eTimeSumType, False), "0.000") & " min"
            End If
          Case modMain.enumDisplayWPValue.WPV_UTILIZATION_TOTAL
            'If ALBMode is seperated, get Utilisation Factor for the active PV,
            'else get Utilisation Factor for the total
            If CBool(Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED) Then
              sTotalNodeTime = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, eTimeSumType, False), "0.00%")
            Else
              sTotalNodeTime = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, False), "0.00%")
            End If
          Case modMain.enumDisplayWPValue.WPV_UTILIZATION_VALUE_ADDING
            'If ALBMode is seperated, get totalUtilisation Factor for the active PV,
            'else get totalUtilisation Factor for the total
            If CBool(Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED) Then
              sTotalNodeTime = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, eTimeSumType, True), "0.00%")
            Else
              sTotalNodeTime = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, True), "0.00%")
            End If

          Case modMain.enumDisplayWPValue.WPV_IDLE_TIME
              If CBool(Me.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED) Then
                sTotalNodeTime = VB6.Format(oWorkplace.GetActiveRelWPList().GetIdleTime(eTimeSumType), "0.000") & " min"
              Else
                sTotalNodeTime = VB6.Format(oWorkplace.GetTotalIdleTime(eTimeSumType), "0.000") & " min"
              End If
        End Select
        sWorkplaceTime = sTotalNodeTime & sMaxCycleFactor & sErgoText
      Else
        sWorkplaceTime = modS_Language.TT("Automatic station") & modS_Language.TT(" - Time:") & VB6.Format(oWorkplace.GetActiveRelWPList().GetNetTime(eTimeSumType, False), "0.000") & " min"
      End If
    End If
    lWorkplaceGetText = IIf(Len(sWorkplaceTime) > 0, " - ", "") + sWorkplaceTime

' Also reached by falling through. With no error it exits with the result already set; otherwise
' the error goes to gReportError and the function returns whatever value was assigned before the
' error.
Err_Handler:
    If Err.Number <> 0 Then
      Call gReportError("modALB::lWorkplaceGetText", Err.Number, Err.Description, False, 16, "")
    Else
      Exit Function
    End If
  End Function

  ''' <summary>
  ''' Applies a saved position and size only when all four strings are non-empty, switching to
  ''' normal window state first. CInt throws InvalidCastException for text that is not numeric.
  ''' </summary>
  Private Sub lPositionForm(ByVal strstate As String, ByVal strtop As String, ByVal strleft As String, ByVal strheight As String, ByVal strwidth As String)
    If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
      Me.oForm.WindowState = FormWindowState.Normal
      Me.oForm.Top = CInt(strtop)
      Me.oForm.Left = CInt(strleft)
      Me.oForm.Height = CInt(strheight)
      Me.oForm.Width = CInt(strwidth)

    End If
  End Sub

  'Scalefaktor berücksichtigen und OffsetX und OffsetY berücksichtigen
  Private Function lScaleViewYCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
    ' Returns a Y value in pixels. With SB_NONE (the constructor's setting) or a factor of 1 or
    ' less, it only converts twips to pixels; for example, 3250 twips become 217 pixels at 15
    ' twips per pixel. The balancing modes recompute the value per object class, in some cases
    ' from geometry alone. Negative results are returned as 0.
    Dim rSpaceToSubtract As Double
    Dim iWorkplace As Integer
    Dim oWorkplace As CD_Workplace
    Dim iSpaceToSubtract As Integer

    Dim lResultCoordinate As Integer = lCoordinate


    Select Case eBalancing2DScaleMode
      Case modMain.enumBalancing2DScaleModes.SB_NONE
        'Keine ScalierFunktion
      Case modMain.enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW



        If dBalancing2DScaleFactor > 1 Then
          If oObjectType.eClass = modMain.enumClassType.CT_PROCESS Then
            Dim pProcess As CD_Process = oObjectType
            ' Whole-view process: the left container width, the widths of earlier workplaces and
            ' the station's Y, all scaled, plus sequence × (workplace count × 10). The input
            ' coordinate is not used here.
            iWorkplace = CInt(pProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * dBalancing2DScaleFactor + pProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (pProcess.oWorkplace.lSequenceNumber - 1) + pProcess.oWorkplace.lSequenceNumber * (pProcess.oWorkplace.oStation.collWorkPlace.Count * 10) + pProcess.oWorkplace.oStation.pGeometry.Y * dBalancing2DScaleFactor)
            lResultCoordinate = iWorkplace

          ElseIf oObjectType.eClass = modMain.enumClassType.CT_WORKPLACE Then
            oWorkplace = oObjectType
            ' Example: coordinate 1000, factor 1.5 and four workplaces give 1500 − 40 = 1460
            ' twips.
            lResultCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor - oWorkplace.oStation.collWorkPlace.Count * 10)
          ElseIf oObjectType.eClass = modMain.enumClassType.CT_CONTAINER_AREA Then
            Dim oContainerArea As CD_ContainerArea = oObjectType
            lResultCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)
            If oContainerArea.eSide = modMain.enumSide.S_RIGHT Then lResultCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor - oContainerArea.oStation.collWorkPlace.Count * 10)
          Else
            lResultCoordinate = CInt(lCoordinate * dBalancing2DScaleFactor)
          End If

        End If

      Case modMain.enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
        'This is the carriage return function, instead to write
        'cut down to Station with too many workplaces, it writes down a linecarriage at the level
        'of the first WorkplaceColumn of the next row
        'Therefore it stops the drawing of the workplace at the firsr column and continue with the second row
        'as a result the chart drawn is an L
        If dBalancing2DScaleFactor > 1 Then
          With oObjectType
            Select Case oObjectType.eClass()
              Case modMain.enumClassType.CT_BARGRAPH
              Case modMain.enumClassType.CT_CONTAINER_AREA
                Dim pContainerArea As CD_ContainerArea = oObjectType
                If pContainerArea.eSide = modMain.enumSide.S_RIGHT Then
                  lResultCoordinate = CInt(pContainerArea.pGeometry.Width + pContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * pContainerArea.oStation.collWorkPlace.Count + pContainerArea.oStation.collWorkPlace.Count * 10)
                End If
              Case modMain.enumClassType.CT_MATERIALRELATION
                Dim WorkplaceWidthOriginal As Integer
                Dim TotalWorkplaceWidthConsumeByBalancing As Integer
                Dim AllowedStationWidth As Double
                Dim WorkplaceWidthCorrected As Integer
                Dim oMatRel As CD_MaterialRelation = oObjectType
                If oMatRel.eSide = modMain.enumSide.S_RIGHT Then
                  ' Right-side material relations move by the extra width the scaled workplaces
                  ' take up. Example: three 200-wide workplaces at factor 1.5 give 600 and 900. A
                  ' 1000-wide station with a 100-wide left area allows 800, and the corrected
                  ' width is (800 − 40) / 3 = 253, so the shift is 900 − 600 − 90 = 210. Below 10,
                  ' the original width counts as 100 and the 90 is added instead.
                  WorkplaceWidthOriginal = oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oMatRel.oContainerArea.oStation.collWorkPlace.Count
                  TotalWorkplaceWidthConsumeByBalancing = CInt(oMatRel.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oMatRel.oContainerArea.oStation.collWorkPlace.Count)

                  AllowedStationWidth = oMatRel.oContainerArea.oStation.pGeometry.Width - (oMatRel.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2)
                  WorkplaceWidthCorrected = CInt((AllowedStationWidth - (oMatRel.oContainerArea.oStation.collWorkPlace.Count + 1) * 10) / oMatRel.oContainerArea.oStation.collWorkPlace.Count)

                  If WorkplaceWidthCorrected < 10 Then
                    WorkplaceWidthOriginal = 100
                    lResultCoordinate = lCoordinate + (TotalWorkplaceWidthConsumeByBalancing - WorkplaceWidthOriginal) + 10 * oMatRel.oContainerArea.oStation.collWorkPlace.Count * 3
                  Else
                    lResultCoordinate = lCoordinate + (TotalWorkplaceWidthConsumeByBalancing - WorkplaceWidthOriginal - 10 * oMatRel.oContainerArea.oStation.collWorkPlace.Count * 3)

                  End If
                End If
              Case modMain.enumClassType.CT_PROCESS
                Dim pProcess As CD_Process = oObjectType
                iWorkplace = CInt(pProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + pProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (pProcess.oWorkplace.lSequenceNumber - 1))

                lResultCoordinate = iWorkplace

              Case modMain.enumClassType.CT_STATION
                Dim oStation As CD_Station = oObjectType
                lResultCoordinate = CInt(oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2 + oStation.collWorkPlace(1).pGeometry.Width * dBalancing2DScaleFactor * oStation.collWorkPlace.Count + oStation.collWorkPlace.Count * 10)
              Case modMain.enumClassType.CT_WORKPLACE
                oWorkplace = oObjectType
                ' Workplaces after the first are placed at the left container width plus the
                ' scaled widths of earlier workplaces and 10 per sequence number. The first
                ' workplace only gets 10 added to the input.
                If oWorkplace.lSequenceNumber > 1 Then
                  lResultCoordinate = CInt(oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oWorkplace.lSequenceNumber - 1) + oWorkplace.lSequenceNumber * 10)

                ElseIf oWorkplace.lSequenceNumber = 1 Then
                  lResultCoordinate = lCoordinate + 10 'Rand oben
                End If
            End Select
          End With
        End If
    End Select

    If (lResultCoordinate >= 0) Then
      Return CInt(VB6.TwipsToPixelsY(lResultCoordinate))
    Else
      Return 0
    End If

  End Function

  'Scalefaktor berücksichtigen und OffsetX und OffsetY berücksichtigen
  Private Function lScaleViewXCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
    ' Only whole-view mode with a factor above 1 scales X; workplaces-only mode leaves it as it
    ' is. Example: 2960 twips × 1.5 = 4440 twips, which converts to 296 pixels at 15 twips per
    ' pixel.
    Dim lResultCoordinate As Integer

    lResultCoordinate = lCoordinate


    Select Case Me.eBalancing2DScaleMode
      Case modMain.enumBalancing2DScaleModes.SB_NONE
        'Keine ScalierFunktion
      Case modMain.enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW
        If Me.dBalancing2DScaleFactor > 1 Then
          lResultCoordinate = CInt(lCoordinate * Me.dBalancing2DScaleFactor)
        End If

      Case modMain.enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
        'This is the carriage return function, instead to write
        'cut down to Station with too many workplaces, it writes down a linecarriage at the level
        'of the first WorkplaceColumn of the next row
        'Therefore it stops the drawing of the workplace at the firsr column and continue with the second row
        'as a result the chart drawn is an L

    End Select
    Return CInt(VB6.TwipsToPixelsX(lResultCoordinate))
  End Function

  'Scalefaktor berücksichtigen und OffsetX und OffsetY berücksichtigen
  Function lScaleViewWidthCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
    Dim lResultCoordinate As Integer
    lResultCoordinate = lCoordinate


    If Me.eBalancing2DScaleMode <> modMain.enumBalancing2DScaleModes.SB_NONE Then

      If Me.eBalancing2DScaleMode = modMain.enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
        If Me.dBalancing2DScaleFactor > 1 Then
          If oObjectType.eClass = modMain.enumClassType.CT_WORKPLACE Then
            With oObjectType
              lResultCoordinate = CInt(lCoordinate * Me.dBalancing2DScaleFactor + CType(oObjectType, CD_Workplace).oStation.collWorkPlace.Count * 10)
            End With
          Else
            lResultCoordinate = CInt(lCoordinate * Me.dBalancing2DScaleFactor)
          End If
        End If
      Else
        If Me.dBalancing2DScaleFactor > 1 Then
          Select Case oObjectType.eClass
            Case modMain.enumClassType.CT_WORKPLACE
              lResultCoordinate = CInt(lCoordinate * Me.dBalancing2DScaleFactor)
          End Select
        End If
      End If
    End If

    Return CInt(VB6.TwipsToPixelsX(lResultCoordinate))

  End Function

  'Scalefaktor berücksichtigen und OffsetX und OffsetY berücksichtigen
  Private Function lScaleViewLengthCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer
    ' Bar length in pixels. Only whole-view mode with a factor above 1 scales it, and never for
    ' stations; otherwise the twips are only converted.
    Dim lResultCoordinate As Integer
    lResultCoordinate = lCoordinate

    If Me.eBalancing2DScaleMode <> modMain.enumBalancing2DScaleModes.SB_NONE Then

      If Me.eBalancing2DScaleMode = modMain.enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
        If Me.dBalancing2DScaleFactor > 1 Then
          If Not (oObjectType.eClass = modMain.enumClassType.CT_STATION) Then
            lResultCoordinate = CInt((lCoordinate - 0) * Me.dBalancing2DScaleFactor)
          End If
        End If

      End If
    End If

    Return CInt(VB6.TwipsToPixelsX(lResultCoordinate))
  End Function
End Class
