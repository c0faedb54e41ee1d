' Provides the display side of the 2D balancing view: label text for workplace and station nodes,
' node highlighting, redraws after data changes, status bar figures, and zoom and scroll of the
' AddFlowALB control. UpdateView recomputes m_d2DViewScaleFactor first and then sends each pass of
' m_dictChanges to one redraw routine, chosen by the first element's change level.
' SetNodeAppearance shares oHighlightedNode across calls so that a new highlight can restore the
' previous one. Station title nodes keep their station OID in Tag, which SetNodeAppearance reads
' back through m_dictScreenObjects.
Option Strict Off
Option Explicit On

Imports Lassalle.Flow
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CV_Balancing2D
    Inherits Selveto.ALB.CV_AbstractView

    ''' <summary>
    ''' Node last painted red by SetNodeAppearance; it is kept so the next highlight can reset it,
    ''' and it is not cleared when that node is set back to normal.
    ''' </summary>
    Private oHighlightedNode As Lassalle.Flow.Node


    '----------------------------------------------------------------------------

    Private Function lWorkplaceGetText(ByRef oWorkplace As CD_Workplace) As String
        Dim sText As String
        Dim sWPText As String
        Dim eTimeSumType As modMain.enumTimeSumType
        Dim sTemp As String
        Dim sAnzWork As String

        sText = ""
        sWPText = ""
        sAnzWork = ""

        On Error GoTo ErrHandler
        ' Max-time view mode sums with TST_MAXCAR; every other mode uses the weighted sum.
        If (modMain.oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME) Then
            eTimeSumType = enumTimeSumType.TST_MAXCAR
        Else
            eTimeSumType = enumTimeSumType.TST_WEIGHTED
        End If
        With oWorkplace
            If .HasProcess(True, "") Then
                ' And binds tighter than Or, so this reads (not PMS and manual) or PMS. Under PMS
                ' every workplace with a process takes this branch, whatever its process type.
                If Not modMain.oFeature.IsPMS And (oWorkplace.GetProcessType = modMain.enumStationType.ST_MANU) Or modMain.oFeature.IsPMS Then
                    ' The ergonomics string is added only for workplaces whose lock status is
                    ' SS_OPEN, and only when the ergonomics feature is on.
                    If oWorkplace.LockStatus = enumLockStatus.SS_OPEN And modMain.oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then sWPText = " - " & oWorkplace.GetActiveRelWPList.GetErgoString
                    sAnzWork = gFPrint(TT(" - %1 WP"), oWorkplace.lMultiCycleCount)
                    ' A display value outside these four cases leaves sText empty, so only the
                    ' worker count and ergonomics part remain.
                    Select Case m_eDisplayedWPValue
                        Case enumDisplayWPValue.WPV_TOTAL_WORKTIME
                            ' Separated mix mode reports only the active model's relevant
                            ' workplace list; other modes use the totals across models.
                            If modMain.oCV_Balancing.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED Then
                                sText = VB6.Format(.GetActiveRelWPList.GetNetTime(eTimeSumType, False), "0.000") & " min"
                            Else
                                sText = VB6.Format(oWorkplace.GetTotalnetTime(eTimeSumType, False), "0.000") & " min"
                            End If

                        Case enumDisplayWPValue.WPV_UTILIZATION_TOTAL
                            If modMain.oCV_Balancing.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED Then
                                ' The last argument selects total utilisation (False) or
                                ' value-adding utilisation (True). Format "0.00%" scales by 100,
                                ' so 0.8512 shows as "85.12%".
                                sText = VB6.Format(oWorkplace.GetUtilisation(modMain.oCDAta.GetActiveModel, eTimeSumType, False), "0.00%")
                            Else
                                sText = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, False), "0.00%")
                            End If

                        Case enumDisplayWPValue.WPV_UTILIZATION_VALUE_ADDING
                            If modMain.oCV_Balancing.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED Then
                                sText = VB6.Format(oWorkplace.GetUtilisation(modMain.oCDAta.GetActiveModel, eTimeSumType, True), "0.00%")
                            Else
                                sText = VB6.Format(oWorkplace.GetTotalUtilization(eTimeSumType, True), "0.00%")
                            End If

                        Case enumDisplayWPValue.WPV_IDLE_TIME
                            If modMain.oCV_Balancing.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED Then
                                sText = VB6.Format(oWorkplace.GetActiveRelWPList().GetIdleTime(eTimeSumType), "0.000") & " min"
                            Else
                                sText = VB6.Format(oWorkplace.GetTotalIdleTime(eTimeSumType), "0.000") & " min"
                            End If

                    End Select
                    ' Under PMS, a workplace named exactly "Maschine" always shows net time,
                    ' overriding the chosen display value.
                    If modMain.oFeature.IsPMS And (oWorkplace.sName = "Maschine") Then

                        If modMain.oCV_Balancing.eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_SEPERATED Then
                            sText = VB6.Format(.GetActiveRelWPList.GetNetTime(eTimeSumType, False), "0.000") & " min"
                        Else
                            sText = VB6.Format(oWorkplace.GetTotalnetTime(eTimeSumType, False), "0.000") & " min"
                        End If

                    End If

                    lWorkplaceGetText = sText & sAnzWork & sWPText
                Else
                    ' Workplaces that fail the manual/PMS test show a fixed automatic-station
                    ' caption with the net time of the active relevant list.
                    lWorkplaceGetText = TT("Automatic station") & TT(" - Time:") & VB6.Format(.GetActiveRelWPList.GetNetTime(eTimeSumType, False), "0.000") & " min"
                End If
            End If
        End With

        ' Stays Nothing when the workplace is locked; in a string concatenation Nothing counts as
        ' empty, so no worker name appears.
        Dim sTauschbeginner As String


        If modMain.oFeature.IsPMS Then
            If Not oWorkplace.IsLockedSomehow Then
                ' The worker collection is 1-based, so this is the first worker. An empty
                ' collection raises an error and jumps to ErrHandler.
                sTauschbeginner = oWorkplace.collWorkers.Item(1).Name
            End If

            ' The PMS text is rebuilt from sText alone, so the worker count and ergonomics parts
            ' drop out and are replaced by the worker name.
            If sText.Length > 0 Then
                sTemp = IIf(Len(lWorkplaceGetText) > 0, " - ", "") & sText & " - " & sTauschbeginner
            Else
                sTemp = IIf(Len(lWorkplaceGetText) > 0, " - ", "") & " - " & sTauschbeginner
            End If

        Else
            sTemp = IIf(Len(lWorkplaceGetText) > 0, " - ", "") & lWorkplaceGetText
        End If


' Reached both on normal flow and on error; only a non-zero Err.Number triggers the report.
ErrHandler:
        If (Err.Number <> 0) Then
            gReportError("modALB::lWorkplaceGetText", Err.Number, Err.Description, False, 16, "")
        Else
        End If

        ' The function always returns sTemp, replacing the value assigned inside the With block.
        ' After an error this is whatever sTemp held, possibly empty.
        lWorkplaceGetText = sTemp


    End Function

    ''' <summary>
    ''' Styles a node as a fixed, non-editable station title. Tag always holds the station OID, but
    ''' the Key property is set only for a non-parallel station. With sequence 3, two parallel
    ''' stations and name "ST", the text is "     3    [2]   ST", because Str adds a leading space
    ''' for positive numbers.
    ''' </summary>
    Public Sub lStationTitleFormat(ByRef oNode As Node, ByRef oStation As CD_Station)

        With oNode
            If oStation.NumberOfParallelStations <= 1 Then
                .Properties.Item("Key").Value = oStation.sOID
            End If
            .Tag = oStation.sOID
            .Properties.Item("UserData").Value = enumClassType.CT_WORKSTATIONTITLE

            .Alignment = Lassalle.Flow.Alignment.CenterMIDDLE
            .DrawWidth = 1

            ' Parallel station groups are coloured orange; single stations are light yellow.
            If oStation.NumberOfParallelStations > 1 Then
                .FillColor = ColorTranslator.FromWin32(modColor.ORANGE)
            Else
                .FillColor = ColorTranslator.FromWin32(modColor.LIGHT_YELLOW)
            End If

            .Font = New System.Drawing.Font(New FontFamily("Arial"), 12, FontStyle.Bold)
            .Hidden = False
            .Properties.Item("Marked").Value = False
            .XMoveable = False
            .YMoveable = False
            .Selectable = True

            .Shape.Style = CType(43, ShapeStyle)
            .Shape.Orientation = ShapeOrientation.so_270
            If oStation.NumberOfParallelStations > 1 Then
                .Text = "    " & Str(oStation.GetSequenceNumber()) & "    " & "[" & CStr(oStation.NumberOfParallelStations) & "]   " & oStation.sName

            Else
                .Text = "    " & Str(oStation.GetSequenceNumber()) & "    " & oStation.sName
            End If

            .LabelEdit = False
        End With
    End Sub


    ''' <summary>
    ''' Returns the stored m_oPointedNode unchanged.
    ''' </summary>
    Public Function oPointedNode() As Lassalle.Flow.Node
        oPointedNode = m_oPointedNode
    End Function

    ''' <summary>
    ''' Maps a screen object from another view to its ALB counterpart, found by a key built from its
    ''' OID, V_ALB and H_NOTHING. It then selects that node in AddFlowALB and scrolls to it. Nothing
    ''' is returned when the form is hidden, when process selection is active, when the object is
    ''' already in the ALB view, or when no counterpart exists.
    ''' </summary>
    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Lassalle.Flow.Node
        ' Zeigt den Screenobjekt als selektierten Knoten an
        ' speichert das pointed Object ab und gibt es zurück
        Dim oRetNode As Lassalle.Flow.Node
        ' This local shadows the oPointedNode function inside this method.
        Dim oPointedNode As CV_ScreenObject
        Try
            oRetNode = Nothing
            If Not oForm.Visible Then
                oRetNode = Nothing
                ' Exiting here returns the function's default value, Nothing; the Return below is
                ' skipped.
                Exit Function
            End If

            If Not oForm.bIsProcessSelect Then
                If oScreenObject.eView <> enumView.V_ALB Then

                    oPointedNode = m_dictScreenObjects(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_ALB, enumHint.H_NOTHING))

                    If Not oPointedNode Is Nothing Then
                        oForm.AddFlowALB.SelectedItem = oPointedNode.oNode_NET
                        oRetNode = oPointedNode.oNode_NET
                        ' Element im Tree-Element sichtbar machen
                        ScrollNode(oPointedNode.oNode_NET)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Exceptions are reported but not rethrown; the caller gets the node found so far, or
            ' Nothing.
            gReportErrorEx(ex, False, 16)
        End Try

        Return oRetNode
    End Function

    ''' <summary>
    ''' A Nothing argument forces a full redraw with an empty change set. Otherwise each pass looks
    ''' only at the first element of m_dictChanges, since every branch leaves the loop. The highest
    ''' level reached, from external shape changes down to process, chooses one redraw routine.
    ''' </summary>
    Friend Sub UpdateView(ByRef dictChanges As CV_DataObjectDict)
        Dim iRunCounter As Integer
        ' dictChanges enthaelt die aktualisierten Objekte
        ' Objekte koennen aus dictChanges entfernt werden (altes dictChanges wird dabei zerstört)

        On Error GoTo ErrHandler
        ' The scale factor is refreshed before any redraw routine runs.
        lCalcualteScaleFactor()
        If dictChanges Is Nothing Then
            m_dictChanges = New CV_DataObjectDict()
            lUpdateAll()
        Else
            m_dictChanges = dictChanges

            Dim oChangedObject As CV_DataObjectDict.C_Element
NextRun:
            For Each oChangedObject In m_dictChanges
                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_EXTERNALSHAPECHANGES Then
                    lUpdateCausedByOutsideCorner()
                    Exit For
                    ' Exit für For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_MODEL Then
                    lUpdateAll()
                    Exit For
                    ' Exit für For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_STATION Then
                    lUpdateCausedByStation()
                    Exit For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_WORKPLACE Then
                    lUpdateCausedByWorkplace()
                    Exit For
                    ' Exit für For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_LOCKEDAREA Then
                    lUpdateCausedByLockedArea()
                    Exit For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_CONTAINER_AREA Then
                    lUpdateCausedByContainerArea()
                    Exit For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_CONTAINER_BUNCH Then
                    lUpdateCausedByContainerBunch()
                    Exit For
                End If

                If oChangedObject.DataObject.rLevel >= modMain.enumDataChangedLevel.DC_PROCESS Then
                    lUpdateCausedByProcess()
                    Exit For
                    ' Exit für For
                End If


                ' A level below DC_PROCESS is logged, and the code jumps to ErrHandler with
                ' Err.Number still zero. This ends the update without marking inconsistent
                ' material areas and without another pass.
                modMain.oCApp.Log(oChangedObject.DataObject.rLevel, "Update_Something")
                GoTo ErrHandler
            Next

        End If

        ' Redraw routines may remove elements from m_dictChanges; anything left triggers another
        ' pass from NextRun.
        oCDAta.MarkAllInconsistentMatArea()
        If m_dictChanges.Count > 0 Then
            ' iRunCounter is local and starts at zero, so the count covers only this call. After
            ' the eleventh extra pass, a debug message and a full redraw run before looping again.
            iRunCounter += 1
            If iRunCounter > 10 Then
                Dim sMsg As String
                sMsg = "Restliche zu aktualisierende Objekte: " & CStr(m_dictChanges.Count)
                gDebugMsgBox(sMsg)
                lUpdateAll()
            End If
            GoTo NextRun
        End If

ErrHandler:
        If (Err.Number <> 0) Then gReportError("CV_Balancing2D::UpdateView", Err.Number, Err.Description, False, 16, "")

    End Sub

    ''' <summary>
    ''' Widens the 2D view when the variant rows do not fit in a workplace column. For example, node
    ''' height 20 gives 24; station width 300, material area width 50 and 2 visible workplaces give
    ''' (300-100)/2 = 100; 5 visible variants need 24*6.5 = 156 &gt; 100, so the factor is 1.56.
    ''' </summary>
    Private Sub lCalcualteScaleFactor()
        Dim lScaleFactor As Double
        Dim lNeedSpace As Double
        Dim lWPNodeWidth As Integer
        Dim lWPNodeHeight As Double
        Dim lAnzMA As Integer
        Dim oWorkplace As CD_Workplace

        ' With no stations, or no first workplace in the first station, the factor keeps its
        ' previous value.
        If modMain.oCDAta.oLine.collStations.Count > 0 Then
            oWorkplace = modMain.oCDAta.oLine.collStations.Item(1).collWorkPlace(1)
        End If
        If Not oWorkplace Is Nothing Then
            lWPNodeHeight = modMain.oGlobalSettings.dDefaultNodeHeight * 1.2
            ' The column width is stored as an Integer, so the quotient is rounded, e.g. 200/3
            ' becomes 67.
            lWPNodeWidth = (modMain.oCDAta.oCSettings.oProject.DefaultStationWidth - (modMain.oCDAta.oCSettings.oProject.DefaultMatAreaWidth * 2)) / modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs

            lAnzMA = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
            lNeedSpace = lWPNodeHeight * (lAnzMA + 1.5)

            If m_enumBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
                ' The width > 0 test keeps the division from running on a zero or negative column
                ' width.
                If lNeedSpace > lWPNodeWidth And lWPNodeWidth > 0 Then
                    m_d2DViewScaleFactor = lNeedSpace / lWPNodeWidth
                Else
                    m_d2DViewScaleFactor = 1.0#
                End If
            Else
                m_d2DViewScaleFactor = 1.0#
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reports the control size in twips, converted from pixels through the VB6 compatibility
    ''' layer.
    ''' </summary>
    Public Function GetHeight() As Single
        GetHeight = VB6.PixelsToTwipsY(oForm.AddFlowALB.Height)
    End Function

    Public Function GetWidth() As Single
        GetWidth = VB6.PixelsToTwipsX(oForm.AddFlowALB.Width)
    End Function

    ''' <summary>
    ''' Highlighting paints the node red with bright white text and, by default, first restores the
    ''' previously highlighted node. Normal appearance reformats container and process nodes from
    ''' their screen object's data object. Nodes whose Tag has no screen object are left as they
    ''' are.
    ''' </summary>
    Public Sub SetNodeAppearance(ByRef oNode As Lassalle.Flow.Node, ByRef eState As modMain.enumAppearance, Optional ByRef bDeletePreviousHighlightning As Boolean = True)
        Dim l_eClassType As enumClassType
        Dim msOID As String
        Dim oScreenObject As CV_ScreenObject
        Dim sError As String

        If oNode Is Nothing Then
            sError = "oNode not found in CV_Balancing2D::SetNodeAppearance"
            gDebugStop(sError)
            Exit Sub
        End If

        ' Node Shape markieren bzw. auf Normal zurücksetzen
        Select Case eState
            Case enumAppearance.APP_HIGHLIGHTED
                ' evtl. markierten Knoten zurüksetzen bzw. nicht löschen
                If bDeletePreviousHighlightning Then
                    If Not oHighlightedNode Is Nothing Then
                        ' Errors while restoring the old highlight are ignored, so a stale node
                        ' cannot stop the new highlight.
                        On Error Resume Next

                        SetNodeAppearance(oHighlightedNode, enumAppearance.APP_NORMAL)
                    End If
                End If
                With oNode
                    .FillColor = ColorTranslator.FromWin32(modColor.RED)
                    .TextColor = ColorTranslator.FromWin32(modColor.BRIGHT_WHITE)
                End With
                oHighlightedNode = oNode

            Case enumAppearance.APP_NORMAL
                On Error Resume Next
                ' A missing or non-numeric UserData value makes the class type 0, which falls to
                ' the Case Else branch.
                l_eClassType = CInt(oNode.Properties.Item("UserData").Value)
                If Err.Number <> 0 Then
                    Err.Clear()

                    l_eClassType = 0
                End If
                On Error GoTo 0
                msOID = CStr(oNode.Tag)
                ' Nodes whose Tag has no screen object keep their current colours. oHighlightedNode is not
                ' cleared here.
                oScreenObject = m_dictScreenObjects.ItemByOID(msOID)
                If Not IsNothing(oScreenObject) Then

                    ' Prozesseigenschaften und Farben setzen
                    Select Case l_eClassType
                        Case enumClassType.CT_CONTAINER
                            lContainerFormat(oNode, oScreenObject.oDataObject, True)
                        Case enumClassType.CT_PROCESS
                            oCAddFlowView.ProcessFormat_NET(oNode, oScreenObject.oDataObject, 1, True, False)
                        Case Else
                            sError = ""
                            gDebugStop(sError)
                    End Select

                Else
                    Exit Sub
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Fills the status bar labels with line totals. Work figures are multiplied by calculation
    ''' period / cycle time, and utilisation compares them with cycle time times workplace count.
    ''' With period 2, cycle 1, work 2.1 and 5 workplaces: 4.2/5 gives 84.00% and idle time 0.800.
    ''' </summary>
    Private Sub UpdateStatusbar()
        ' zeigt die Statusdaten in der StatusBar an
        Dim lAnzAP As Integer
        Dim dBasicTime As Double

        Dim dMatAreaScaleFactor As Double
        Dim lAnzSTA As Integer   ' Anzahl Stationen

        Dim lWork As Double
        Dim lVA As Double
        Dim lOFI As Double
        Dim lOBU As Double
        Dim lOBW As Double

        Dim sProcedureName As String = "CV_Balancing2D.UpdateStatusbar"
        On Error GoTo ErrHandler

        lAnzSTA = oCDAta.oLine.collStations.Count

        dMatAreaScaleFactor = oCDAta.oCSettings.oBalancing.dCalculationPeriod / oCDAta.GetActiveModel.dDefaultCylceTime

        Dim i As Integer
        ' In all-mode, the active model's method is called once for each active variant that has
        ' processes, with the same ByRef totals each time. A view mode outside both cases leaves
        ' all totals at zero.
        Select Case modMain.oCV_Balancing.eViewModeMult
            Case enumViewMultMode.VMM_SHOWACTIVEMODE
                oCDAta.GetDataForALBStatusBar(lAnzAP, dBasicTime, lWork, lVA, lOFI, lOBU, lOBW)

            Case enumViewMultMode.VMM_SHOWALLMODE
                With oCDAta.colProductVariant
                    For i = 1 To .Count

                        If .Item(i).bActive = True Then
                            If .Item(i).collProcessGraph.Count > 0 Then
                                oCDAta.GetActiveModel.GetDataForALBStatusBar(lAnzAP, dBasicTime, lWork, lVA, lOFI, lOBU, lOBW)
                            End If
                        End If
                    Next i ' loop through collection
                End With

        End Select


        With oForm
            .lblTaktzeit.Text = VB6.Format(oCDAta.GetActiveModel.dDefaultCylceTime, "0.000")
            .lblWegezeit.Text = VB6.Format(oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime, "0.000")
            .lblAnzSTA.Text = Str(lAnzSTA)
            .lblAnzAP.Text = Str(lAnzAP)
            .lblWork.Text = VB6.Format(lWork * dMatAreaScaleFactor, "0.000")
            .lblVA.Text = VB6.Format(lVA * dMatAreaScaleFactor, "0.000")
            .lblOFI.Text = VB6.Format(lOFI * dMatAreaScaleFactor, "0.000")
            .lblAuslastung.Text = VB6.Format((lWork * dMatAreaScaleFactor) / (oCDAta.GetActiveModel.dDefaultCylceTime * lAnzAP), "0.00%")
            .lblUtilization.Text = VB6.Format((lVA * dMatAreaScaleFactor) / (oCDAta.GetActiveModel.dDefaultCylceTime * lAnzAP), "0.00%")
            .lblIdleTime.Text = VB6.Format(oCDAta.GetActiveModel.dDefaultCylceTime * lAnzAP - (lWork * dMatAreaScaleFactor), "0.000")
            If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) Then
                .LblFahrzeugrichtung.Visible = True
                .imgCarbodyDirection.Visible = True

                ' Image indexes 0 to 3 match left, right, up and down; any other direction keeps
                ' the previous image.
                Select Case oCDAta.oLine.eBodyDirection
                    Case enumBodyDirection.BD_LEFT
                        .imgCarbodyDirection.Image = .ImageList1.Images.Item(0)
                    Case enumBodyDirection.BD_RIGHT
                        .imgCarbodyDirection.Image = .ImageList1.Images.Item(1)
                    Case enumBodyDirection.BD_UP
                        .imgCarbodyDirection.Image = .ImageList1.Images.Item(2)
                    Case enumBodyDirection.BD_DOWN
                        .imgCarbodyDirection.Image = .ImageList1.Images.Item(3)
                End Select
            End If
            ' Both labels are only ever made visible here, never hidden.
            If oFeature.IsFeatureSet(enumFeature.F_CALCULATION_PERIOD) Then
                .lblCalcPeriod.Visible = True
                .lblALBCalcPeriod.Visible = True
                .lblCalcPeriod.Text = VB6.Format(oCDAta.oCSettings.oBalancing.dCalculationPeriod, "0.000")
            End If
        End With

ErrHandler:
        If (Err.Number <> 0) Then gReportError(sProcedureName, Err.Number, Err.Description, False, 16, "")
    End Sub

    ''' <summary>
    ''' The value -10000 means "keep the current value" for scroll and zoom. Zoom applies to both
    ''' axes, and mode 5 then sets both axes to the smaller one, e.g. X 1.5 and Y 1.2 become 1.2 and
    ''' 1.2.
    ''' </summary>
    Public Sub SetScrollZoom(Optional ByRef dXScroll As Integer = -10000, Optional ByRef dYScroll As Integer = -10000, Optional ByRef dZoom As Double = -10000, Optional ByRef iMode As Short = 0)
        Dim oNewSize As Size
        Dim oScrollSize As Size

        Dim pScrollPosition As System.Drawing.Point
        Dim oAddFlow As AddFlow
        Try


            If Not oForm.Visible Then
                Exit Sub
            End If

            If dZoom <> -10000 Then
                oForm.AddFlowALB.Zoom.X = dZoom
                oForm.AddFlowALB.Zoom.Y = dZoom
            End If

            Select Case iMode
                Case 5
                    If oForm.AddFlowALB.Zoom.X > oForm.AddFlowALB.Zoom.Y Then
                        oForm.AddFlowALB.Zoom.X = oForm.AddFlowALB.Zoom.Y
                    Else
                        oForm.AddFlowALB.Zoom.Y = oForm.AddFlowALB.Zoom.X
                    End If
            End Select

            ' Sprung des Screens verhindern
            oNewSize = New Size(oForm.AddFlowALB.ClientSize.Width, oForm.AddFlowALB.ClientSize.Height)
            ' The client area is made 100 pixels taller while the scroll position is set, then
            ' shrunk back to the saved size.
            oScrollSize = New Size(oForm.AddFlowALB.ClientSize.Width, oForm.AddFlowALB.ClientSize.Height)
            oScrollSize.Height = oScrollSize.Height + 100

            oForm.AddFlowALB.ClientSize = oScrollSize
            oForm.AddFlowALB.Refresh()

            oAddFlow = oForm.AddFlowALB

            pScrollPosition = New System.Drawing.Point(oAddFlow.ScrollPosition.X, oAddFlow.ScrollPosition.Y)

            If dXScroll <> -10000 Then
                pScrollPosition.X = dXScroll
            End If

            If dYScroll <> -10000 Then
                pScrollPosition.Y = dYScroll
            End If

            oAddFlow.ScrollPosition = pScrollPosition
            oAddFlow.ClientSize = oNewSize 'hide scrollbars
            oAddFlow = Nothing

            ' Scrollen voll verhindern, Sprung wird unterdrückt

            oForm.ZoomFaktor = oForm.AddFlowALB.Zoom.X
            oForm.AddFlowALB.Refresh()
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try

    End Sub

End Class
