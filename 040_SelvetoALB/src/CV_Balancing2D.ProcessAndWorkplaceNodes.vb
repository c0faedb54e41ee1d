' Lays out and refreshes the nodes of the 2D balancing diagram: process boxes, workplace
' rectangles with a small command node, and station titles. Model geometry is turned into view
' coordinates through the lScaleView* helpers. lUpdateWorkplace drives the flow: it repositions
' the workplace, walks following locked workplaces when the workplace is multi-cycle, updates all
' its processes in a first pass, then rebuilds relation links in a second pass. Process and
' workplace nodes are found by OID in m_dictScreenObjects. The command node is stored there under
' the workplace OID plus "@COMMAND", which its repositioning relies on. A helper also starts an
' external viewer and passes it an OID through the registry.
Imports Lassalle.Flow
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class CV_Balancing2D
    Inherits CV_AbstractView

#Region "Positionieren einzelner Prozesse - lProcessPosition"
    ''' <summary>
    ''' Computes the process rectangle in model units and then scales it. X is the station origin
    ''' plus an offset chosen by the time view mode. Y is the station and workplace origin, centred
    ''' in the workplace band, plus a per-mode offset held in oPosPROZuschl.Y.
    ''' </summary>
    Private Sub lProcessPosition(ByRef oNode As Node, ByRef oProcess As CD_Process)
        'Bestimmen der neuen Position (X/Y)
        Const sProcName As String = "CALBDarstellung.lPositionProcessNode"
        ' Any runtime error skips the rest of the layout and is reported, so the node keeps its
        ' previous size and location.
        On Error GoTo ErrorHandler
        Dim lNewX As Integer
        Dim lNewY As Integer
        Dim lLength As Integer
        Dim lWidth As Integer
        Dim lProcessHeight As Integer
        Dim oWorkplace As CD_Workplace = oProcess.oWorkplace  'Process Workplace
        Dim oStation As CD_Station = oWorkplace.oStation      'Process Station
        Dim oPosPRO As New typeLPoint
        Dim oPosPROZuschl As New typeLPoint
        Dim lNoPro As Integer
        Dim dScaleFactor As Single
        Dim lNoPV As Integer
        Dim dPosNY_PV As Double

        lProcessHeight = oGlobalSettings.dDefaultNodeHeight
        ' Converts time into drawing length as station length per cycle time. For example, a
        ' default length of 6000 and a cycle time of 60 give 100 units per time unit.
        dScaleFactor = oCDAta.oCSettings.oProject.DefaultStationLength / oStation.dCycleTime(oProcess.oProductVariant)

        lNoPV = oCDAta.colProductVariant.GetNumberOfVisibleProductVariants
        ' Negative offset that centres the stack of visible variant rows, each of height h with a
        ' 0.2h gap. With h=100 and 3 variants: 1*120 - 10 + 1*60 = 170, so the offset is -170. The
        ' rows then land at -120, 0 and 120. With 2 variants the offset is -110 and the rows land
        ' at -60 and 60.
        dPosNY_PV = -1 * ((lNoPV \ 2) * (0.2 * lProcessHeight + lProcessHeight) - 0.1 * lProcessHeight + (lNoPV Mod 2) * (0.5 * lProcessHeight + 0.1 * lProcessHeight))

        Select Case eViewModeALBMixmode

            ' Average mode draws all variants in one row. The process is moved up or down by half
            ' its height depending on gIsGerade of the station sequence number.
            Case enumViewModeMixMode.VG_AVERAGE

                'Setzen der Größe abhängig vom gewählten Modus
                Select Case eViewModeALBZeit

                    Case enumViewMode.VM_FIXEDLENGTH

                        'Länge: Fixe Breite
                        lLength = oGlobalSettings.dDefaultNodeWidth
                        ' Each process gets the default width and is placed by its 1-based
                        ' sequence among all processes of the workplace. With a width of 1000,
                        ' sequence 3 starts at station X + 2000.
                        oPosPRO.X = oStation.pGeometry.X + (oProcess.oWorkplace.GetSeqNumberOfAll(oProcess) - 1) * lLength

                        lNoPro = oStation.GetSequenceNumber()
                        oPosPROZuschl.Y = lProcessHeight * IIf(gIsGerade(lNoPro), 0.5, -0.5)

                    ' Only processes flagged bMaxCar get a length (their max time); all others get
                    ' length 0. In average mode the length is also multiplied by the variant
                    ' weight.
                    Case enumViewMode.VM_MAXTIME

                        'Länge: Maximaler Takt
                        lLength = IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0) * dScaleFactor * oProcess.oProductVariant.dWeight

                        oPosPRO.X = oStation.pGeometry.X + oProcess.oWorkplace.GetMaxStartTime(oProcess) * dScaleFactor
                        lNoPro = oStation.GetSequenceNumber()
                        oPosPROZuschl.Y = lProcessHeight * IIf(gIsGerade(lNoPro), 0.5, -0.5)

                    ' The length is the process time scaled and weighted by the variant. X comes
                    ' from the start time that the workplace computes for this process.
                    Case enumViewMode.VM_TIME

                        'Länge: Minimal-taktzeit (Kapselung)
                        lLength = oProcess.dTime * dScaleFactor * oProcess.oProductVariant.dWeight

                        oPosPRO.X = oStation.pGeometry.X + oProcess.oWorkplace.GetProcessStartTime(oProcess) * dScaleFactor
                        lNoPro = oStation.GetSequenceNumber()
                        oPosPROZuschl.Y = lProcessHeight * IIf(gIsGerade(lNoPro), 0.5, -0.5)

                End Select

            ' Separated mode gives each visible variant its own row. When only the active model is
            ' shown, nodes of other variants are made non-selectable.
            Case enumViewModeMixMode.VG_SEPERATED

                If oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWACTIVEMODE Then
                    If Not oProcess.oProductVariant.sOID = oCDAta.GetActiveModel.sOID Then
                        oNode.Selectable = False
                    End If
                End If
                'Setzen der Größe abhängig vom gewählten Modus 
                Select Case eViewModeALBZeit

                    Case enumViewMode.VM_FIXEDLENGTH

                        'Länge: Fixe Breite
                        lLength = oGlobalSettings.dDefaultNodeWidth
                        oPosPRO.X = oStation.pGeometry.X + (oProcess.oWorkplace.GetSequenceNumber(oProcess) - 1) * lLength

                        ' The row offset uses the centring value from above. For 3 variants with
                        ' h=100, visible sequence 1 gives -170 + 0 + 50 = -120.
                        oPosPROZuschl.Y = dPosNY_PV + (lProcessHeight * (oProcess.oProductVariant.GetVisibleSequence - 1) * 1.2) + 0.5 * lProcessHeight

                    ' Unlike average mode, the lengths in separated mode are not multiplied by the
                    ' variant weight.
                    Case enumViewMode.VM_MAXTIME

                        'Länge: Maximaler Takt
                        lLength = IIf(oProcess.bMaxCar, oProcess.dMaxTime, 0.0) * dScaleFactor

                        'Maxcycle aller vorgänger ermitteln
                        oPosPRO.X = oStation.pGeometry.X + oProcess.dGetMaxTimeStartTime * dScaleFactor
                        oPosPROZuschl.Y = dPosNY_PV + (lProcessHeight * (oProcess.oProductVariant.GetVisibleSequence - 1) * 1.2) + 0.5 * lProcessHeight

                    Case enumViewMode.VM_TIME

                        'Länge: Minimal-taktzeit (Kapselung)
                        lLength = oProcess.dTime * dScaleFactor

                        oPosPRO.X = oStation.pGeometry.X + oProcess.GetStartTime(False) * dScaleFactor
                        oPosPROZuschl.Y = dPosNY_PV + (lProcessHeight * (oProcess.oProductVariant.GetVisibleSequence - 1) * 1.2) + 0.5 * lProcessHeight

                End Select

        End Select

        'Ergänzung Y für die Position des Prozesses
        oPosPRO.Y = oStation.pGeometry.Y + oWorkplace.pGeometry.Y + ((oWorkplace.pGeometry.Width - lProcessHeight - 300) / 2) + oPosPROZuschl.Y

        ' Before this, Y centres the process height in the workplace width minus a 300 margin.
        ' With width 1500 and height 100 that is (1500-100-300)/2 = 550. Negative coordinates are
        ' then clamped to zero before scaling.
        If oPosPRO.X < 0 Then oPosPRO.X = 0
        If oPosPRO.Y < 0 Then oPosPRO.Y = 0

        'Skalieren und an Controls übergeben

        lNewX = lScaleViewXCoordinate(oPosPRO.X, oProcess)

        lNewY = lScaleViewYCoordinate(oPosPRO.Y, oProcess)

        ' When zoomed in (a scale mode is set and the factor is above 1), the node gets an extra
        ' downward shift. The shift is the row offset plus the height, minus the centring offset
        ' plus the height when more than one variant is visible, converted from twips to pixels.
        If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
            If dBalancing2DScaleFactor > 1 Then
                lNewY += VB6.TwipsToPixelsY((oPosPROZuschl.Y + lProcessHeight) - IIf(lNoPV > 1, dPosNY_PV + lProcessHeight, 0))
            End If
        End If

        ' Lengths are scaled separately from positions. The node height is taken from the default
        ' process height, not from the workplace.
        lLength = lScaleViewLength(lLength, oProcess)
        lWidth = lScaleViewWidth(lProcessHeight, oProcess)

        ' Copies the current size and location, overwrites both parts, then assigns them back.
        ' Size and Location are structures, so they must be reassigned as a whole.
        With oNode
            Dim oSize As SizeF = New SizeF(.Size)
            Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
            oPosition.X = lNewX
            oPosition.Y = lNewY
            oSize.Width = lLength
            oSize.Height = lWidth
            .Size = oSize
            .Location = oPosition
        End With
' Normal completion also falls through to this label, so the error number check keeps a successful
' run from being reported.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError(sProcName, Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Creates the title node at the origin with a placeholder size. It is placed by
    ''' lStationTitlePosition.
    ''' </summary>
    Private Function lStationTitleCreate(ByRef oStation As CD_Station) As Node

        lStationTitleCreate = oForm.AddFlowALB.Nodes.Add(0, 0, 500, 30)
    End Function

    ''' <summary>
    ''' Places the title below the station band with a gap of 10. With IsAdvMatPlan it goes below
    ''' the left container area as well, with a gap of 20. The height is a fixed 33.33 and is not
    ''' scaled.
    ''' </summary>
    Private Sub lStationTitlePosition(ByRef oNode As Node, ByRef oStation As CD_Station)

        With oNode

            Dim oSize As SizeF = New SizeF(.Size)
            Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
            oPosition.X = lScaleViewXCoordinate(oStation.pGeometry.X, oStation)
            If oFeature.IsAdvMatPlan Then
                oPosition.Y = lScaleViewYCoordinate(oStation.pGeometry.Y + oStation.pGeometry.Width + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + 20, oStation)
            Else
                oPosition.Y = lScaleViewYCoordinate(oStation.pGeometry.Y + oStation.pGeometry.Width + 10, oStation)
            End If
            oSize.Width = lScaleViewLength(oStation.pGeometry.Length, oStation)
            oSize.Height = 33.33
            .Size = oSize
            .Location = oPosition
        End With

    End Sub

    ''' <summary>
    ''' Creates the node if the process has no screen object yet; otherwise it repositions and
    ''' reformats the existing node. Either way the process is dropped from the pending changes, if
    ''' that collection exists.
    ''' </summary>
    Private Sub lUpdateProcess(ByRef oProcess As CD_Process)
        Dim oNode As Node
        Dim oScreenObject As CV_ScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
        If oScreenObject Is Nothing Then
            oNode = lCreateProcess(oProcess)
        Else
            oNode = oScreenObject.oNode_NET
            lProcessPosition(oNode, oProcess)
            lProcessFormat(oNode, oProcess)
        End If

        If Not (m_dictChanges Is Nothing) Then m_dictChanges.RemoveObject(oProcess)

    End Sub

    ''' <summary>
    ''' Rebuilds the outgoing links of the process node. Processes without a screen object or node
    ''' are skipped, which covers standard processes that were not drawn.
    ''' </summary>
    Private Sub lCreateRelationLinksForProcess(ByVal oProcess As CD_Process)

        Dim oScreenObject As CV_ScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
        If oScreenObject Is Nothing Then Exit Sub
        'relationship
        Dim oShape As Node = oScreenObject.oNode_NET
        If oShape Is Nothing Then Exit Sub

        'delete all outlinks
        oShape.OutLinks.Clear()

        ' Only relations whose oOut is this process create a link, so each relation gets a link
        ' from its source side only.
        For Each oProcessRelation As CDR_Process In oProcess.collProcessRelations
            If Not oProcessRelation.oOut Is Nothing Then
                If oProcessRelation.oOut.sOID = oProcess.sOID Then
                    Dim oLink As Link = oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                    If Not oLink Is Nothing Then lLinkFormat(oLink, True)
                End If
            End If
        Next

        ' In max-time mode, every link attached to a process that is not a max-car process is
        ' hidden and made non-selectable. This includes incoming links that other processes
        ' created.
        If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME And Not oProcess.bIsMaxCarProcess Then
            Dim oAddObject As CV_ScreenObject
            Dim oSS As Link
            oAddObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
            oShape = oAddObject.oNode_NET
            For Each oSS In oShape.Links
                oSS.Hidden = True
                oSS.Selectable = False
            Next
        End If

    End Sub
    ''' <summary>
    ''' Refreshes the workplace node and then everything that depends on it. The order is the
    ''' workplace, then following locked workplaces, then processes, then links.
    ''' </summary>
    Private Sub lUpdateWorkplace(ByRef oWorkplace As CD_Workplace)

        Dim oWorkplaceNext As CD_Workplace
        Dim oNode As Node
        Dim orelPWlist As CD_RelPWList
        Dim oProcessWorkpl As CDR_ProcessWorkplace
        Dim oScreenObject As CV_ScreenObject = m_dictScreenObjects.ItemByOID(oWorkplace.sOID)
        If IsSomething(oScreenObject) Then
            oNode = oScreenObject.oNode_NET
            lWorkplacePosition(oNode, oWorkplace)
            lWorkplaceFormat(oNode, oWorkplace, False)
        End If
        m_dictChanges.RemoveObject(oWorkplace)

        'Auswirkungen auf die nachfolgenden Arbeitsplätze
        If oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Then
            ' A multi-cycle workplace affects the workplaces after it. The next one is taken from
            ' GetNextWorkplace, or from GetNextWorkplaceforDrift when there is none. The walk
            ' stops at the end of the chain or at the first workplace that is not LOCKED.
            If oWorkplace.GetNextWorkplace Is Nothing Then
                oWorkplaceNext = oWorkplace.GetNextWorkplaceforDrift
            Else
                oWorkplaceNext = oWorkplace.GetNextWorkplace
            End If

            Do Until oWorkplaceNext Is Nothing
                If Not oWorkplaceNext.LockStatus = enumLockStatus.SS_LOCKED Then Exit Do

                oScreenObject = m_dictScreenObjects.ItemByOID(oWorkplaceNext.sOID)
                If IsSomething(oScreenObject) Then
                    oNode = oScreenObject.oNode_NET
                    lWorkplacePosition(oNode, oWorkplaceNext)
                    lWorkplaceFormat(oNode, oWorkplaceNext, False)
                End If
                If oWorkplaceNext.GetNextWorkplace Is Nothing Then
                    oWorkplaceNext = oWorkplaceNext.GetNextWorkplaceforDrift
                Else
                    oWorkplaceNext = oWorkplaceNext.GetNextWorkplace
                End If
            Loop
        End If

        'Die Prozesse werden in einem Durchgang aktualisiert
        For Each orelPWlist In oWorkplace.colRelRWList
            For Each oProcessWorkpl In orelPWlist.colProcessWorkplace
                ' Standard processes are only updated when the global setting shows them.
                If Not oProcessWorkpl.oProcess.bIsStandardProcess Then
                    lUpdateProcess(oProcessWorkpl.oProcess)
                Else
                    If oGlobalSettings.bShowStandardProcesses Then lUpdateProcess(oProcessWorkpl.oProcess)
                End If
            Next
        Next

        'und ebenfalls die Beziehungen in einem zweiten Durchgang, damit alle Prozesse vorhanden sind
        For Each orelPWlist In oWorkplace.colRelRWList
            ' Links need both end nodes, so they are created only after every process node of the
            ' workplace exists.
            For Each oProcessWorkpl In orelPWlist.colProcessWorkplace
                lCreateRelationLinksForProcess(oProcessWorkpl.oProcess)
            Next
        Next

    End Sub
    ''' <summary>
    ''' The rectangle is the workplace offset added to the station origin, scaled. The command node
    ''' is repositioned afterwards, so the command node's screen object must already be registered.
    ''' </summary>
    Private Sub lWorkplacePosition(ByRef oNode As Node, ByRef oWorkplace As CD_Workplace)

        With oNode

            Dim oSize As SizeF = New SizeF(.Size)
            Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
            oPosition.X = lScaleViewXCoordinate(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.X, oWorkplace)
            oPosition.Y = lScaleViewYCoordinate(oWorkplace.oStation.pGeometry.Y + oWorkplace.pGeometry.Y, oWorkplace)
            oSize.Width = lScaleViewLength(oWorkplace.pGeometry.Length, oWorkplace)
            oSize.Height = lScaleViewWidth(oWorkplace.pGeometry.Width, oWorkplace)
            .Size = oSize
            .Location = oPosition
        End With

        lWorkplaceCommandButtonPosition(oNode, oWorkplace)

    End Sub
    ''' <summary>
    ''' Creates the workplace node with a 1x1 placeholder and returns it. Only the command node is
    ''' registered in m_dictScreenObjects here.
    ''' </summary>
    Private Function lWorkplaceCreate(ByRef oWorkplace As CD_Workplace) As Node
        lWorkplaceCreate = oForm.AddFlowALB.Nodes.Add(0, 0, 1, 1)
        'Setzen der KeyWerte für den oNode Workplace
        Dim oWPnode As Node
        oWPnode = lWorkplaceCreate

        'Erzeuge den CommandButton in einer seperaten Methode
        Dim oCommandButton As Node
        oCommandButton = lCreateWorkplaceCommandButton(oWPnode, oWorkplace)

        Dim oWorkplaceObject As New CV_ScreenObject
        ' The screen object is keyed by the command node's Key, which is the workplace OID with
        ' "@COMMAND". lWorkplaceCommandButtonPosition looks the node up with that same value.
        oWorkplaceObject.SetData_NET(oCommandButton, -1, oCommandButton.Properties("Key").Value, Nothing, enumView.V_ALB, enumHint.H_NOTHING)

        m_dictScreenObjects.Add(oWorkplaceObject)

        'moved to the end because of the oFeature.IsAdvMatPlan check, which
        ' is not fully initialized to true on startup.
        lWorkplacePosition(lWorkplaceCreate, oWorkplace)

    End Function
    ''' <summary>
    ''' Puts the button 400 model units left of the workplace's far X edge and 200 units above its
    ''' far Y edge. The 400x200 size given here is later replaced by 25x12 in
    ''' lWorkplaceCommandButtonPosition.
    ''' </summary>
    Private Function lCreateWorkplaceCommandButton(ByRef oWPNode As Node, ByRef oWorkplace As CD_Workplace) As Node
        Dim lNewX As Integer
        Dim lNewY As Integer
        Dim oCommandButtonNode As Node
        'erstmal an den UpperLeft Corner
        lNewX = lScaleViewXCoordinate(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.X + oWorkplace.pGeometry.Length - 400, oWorkplace)
        lNewY = lScaleViewYCoordinate(oWorkplace.oStation.pGeometry.Y + oWorkplace.pGeometry.Y + oWorkplace.pGeometry.Width - 200, oWorkplace)
        'Zooming
        If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then
            If dBalancing2DScaleFactor > 1 Then
                ' For the whole view, the corner offset is added back, scaled, then subtracted, so
                ' the button stays at the scaled corner. With factor 2 and X 1000, the new X is
                ' (1400*2) - 400 = 2400.
                If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
                    lNewX += 400
                    lNewY += 200
                    lNewX = (lNewX * dBalancing2DScaleFactor) - 400
                    lNewY = (lNewY * dBalancing2DScaleFactor) - 200
                ElseIf eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY Then
                    If oFeature.IsAdvMatPlan Then
                        ' Workplaces-only zoom recomputes Y from the sequence number. With a
                        ' container width of 300, workplace width 500, factor 2 and sequence 2:
                        ' 300 + 2000 + 20 - 190 = 2130. With IsAdvMatPlan the container width
                        ' counts twice.
                        lNewY = (2 * oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * oWorkplace.lSequenceNumber + oWorkplace.lSequenceNumber * 10) - 190
                    Else
                        lNewY = (oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * oWorkplace.lSequenceNumber + oWorkplace.lSequenceNumber * 10) - 190
                    End If
                End If
            End If
        End If

        oCommandButtonNode = oForm.AddFlowALB.Nodes.Add(lNewX, lNewY, 400, 200)
        With oCommandButtonNode
            .Properties("Key").Value = oWorkplace.sOID & "@" & "COMMAND"
        End With

        lCreateWorkplaceCommandButton = oCommandButtonNode
    End Function
    Private Sub lWorkplaceCommandButtonPosition(ByRef oWPNode As Node, ByRef oWorkplace As CD_Workplace)

        Dim lNewX As Integer
        Dim lNewY As Integer
        Dim oNode As Node
        Dim oScreenObject As CV_ScreenObject = m_dictScreenObjects.ItemByOID(oWorkplace.sOID & "@" & "COMMAND")
        oNode = oScreenObject.oNode_NET

        With oNode
            'erstmal an den UpperLeft Corner
            lNewX = lScaleViewXCoordinate(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.X + oWorkplace.pGeometry.Length - 400, oWorkplace)
            lNewY = lScaleViewYCoordinate(oWorkplace.oStation.pGeometry.Y + oWorkplace.pGeometry.Y + oWorkplace.pGeometry.Width - 200, oWorkplace)
            ' The button keeps a fixed 25x12 size at every zoom level.
            .Size = New SizeF(25, 12)
            .Location = New PointF(lNewX, lNewY)
        End With
        If Not eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_NONE Then
            If dBalancing2DScaleFactor > 1 Then
                ' For the whole view, the button is nudged by 20 and 11 after the corner
                ' placement.
                If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
                    With oNode
                        Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
                        oPosition.X = .Location.X + 20
                        oPosition.Y = .Location.Y + 11
                        .Location = oPosition
                    End With
                ElseIf eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY Then
                    If oFeature.IsAdvMatPlan Then
                        With oNode
                            Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
                            ' Uses the same Y formula as at creation, but converts the result from
                            ' twips to pixels.
                            oPosition.Y = VB6.TwipsToPixelsX((2 * oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * oWorkplace.lSequenceNumber + oWorkplace.lSequenceNumber * 10) - 190)
                            .Location = oPosition
                        End With
                    Else

                        With oNode
                            Dim oPosition As PointF = New PointF(.Location.X, .Location.Y)
                            oPosition.Y = VB6.TwipsToPixelsX((oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * oWorkplace.lSequenceNumber + oWorkplace.lSequenceNumber * 10) - 190)
                            .Location = oPosition
                        End With
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the OID to the registry, then starts DPFFrame.exe from the application folder. Its
    ''' arguments are the user name and password from the command line, filled into the %1 and %2
    ''' placeholders. The shell result is not checked, so the function returns True in every case.
    ''' </summary>
    Private Function StartDPEShowGraphic(ByVal sOIDForDPE As String) As Boolean

        Dim lShellRetVal As Integer
        Dim sUserName As String
        Dim sPath As String
        Dim sCmd As String
        Dim bRetval As Boolean

        bRetval = True
        sCmd = "<USERNAME>%1</USERNAME> <E5_PWD>%2</E5_PWD>"
        sUserName = gFPrint(sCmd, oCApp.GetCmdLineParameter("username"), oCApp.GetCmdLineParameter("userpwd"))
        sCmd = "DPFFrame.exe"

        ' The OID goes to the viewer through a value under the application key in
        ' HKEY_CURRENT_USER. It is written before the launch so the viewer finds it
        ' at start.
        Call gSetKeyValue(oCApp.RegKey(), "OID_for_ShowGraphic", sOIDForDPE, REG_SZ, HKEY_CURRENT_USER)
        sPath = My.Application.Info.DirectoryPath

        On Error Resume Next ' Next line succeeds even if the viewer is unavailable.
        ' Show command 5 opens the viewer window in its normal state.
        lShellRetVal = ShellExecute(oCApp.frmmain.Handle.ToInt32, "open", sPath & "\" & sCmd, sUserName, "", 5)

        Err.Clear()
        On Error GoTo 0

        Return bRetval

    End Function
    ''' <summary>
    ''' Nodes are removed only while the form is visible; a hidden form keeps its nodes.
    ''' </summary>
    Private Sub lClear()
        If oForm.Visible = False Then Exit Sub
        Call lRemoveAll()
    End Sub

End Class
