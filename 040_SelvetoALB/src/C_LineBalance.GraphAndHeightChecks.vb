' Validation checks on multi-man relations in the process graph, plus helpers that automatic line
' balancing uses to pick, check and change station heights and to move material containers. The
' three Is* checks walk the process relations, report the first problem in a message box and
' return at once. Every method that pushes onto oCCallStack pops it again before each exit, so the
' push and pop calls stay balanced. lDetermineStationHeight proposes a height from the weighted
' work times of the processes, and lChangeStationHeight and lCheckProcessInStation_HeightLevel
' adjust and test station heights against processes.
#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports ERGOPLANDOIMPLLib

#End Region

Partial Friend Class C_LineBalance
    Implements _CDDataObject

#Region "Check Code Functions"

    ''' <summary>
    ''' Returns False when a multi-man relation has both of its processes overlapping exactly one
    ''' allowed work area each and those two areas match. Returns True when there are no multi-man
    ''' relations.
    ''' </summary>
    Public Function IsGraphOk() As Boolean
        oCCallStack.Add("C_LineBalance.IsGraphOk")

        Dim colWorkAreas_In As New CD_WorkAreaColl
        Dim colWorkAreas_Out As New CD_WorkAreaColl

        IsGraphOk = True

        With oCDAta.colProcessRelations
            For Each PRelation As CDR_Process In oCDAta.colProcessRelations
                If PRelation.eRelationType = enumRelation.REL_MehrMann Then
                    Dim oProcIN As CD_Process = PRelation.oIn
                    Dim oProcOut As CD_Process = PRelation.oOut

                    ' The collections are rebuilt for each relation, so counts from an earlier
                    ' relation never carry over into this test.
                    colWorkAreas_In = New CD_WorkAreaColl
                    colWorkAreas_Out = New CD_WorkAreaColl

                    For Each oWorkArea As CD_WorkArea In oCDAta.colAllowedWorkAreas
                        If oWorkArea.IsOverlapping(oProcIN.oWorkArea) Then colWorkAreas_In.AddReference(oWorkArea)
                        If oWorkArea.IsOverlapping(oProcOut.oWorkArea) Then colWorkAreas_Out.AddReference(oWorkArea)
                    Next oWorkArea

                    ' The test applies only when each side overlaps exactly one area. Zero areas,
                    ' or more than one on either side, leaves the relation accepted.
                    If colWorkAreas_In.Count = 1 And colWorkAreas_Out.Count = 1 Then
                        If colWorkAreas_In.Item(1).IsMatching(colWorkAreas_Out.Item(1)) Then
                            IsGraphOk = False
                            MsgBox(gFPrint(TT("The body points of two multiman-processes are dedicated to the same workplace (%1 / %2)."), _
                                           PRelation.oIn.sName, PRelation.oOut.sName), MsgBoxStyle.Exclamation)

                            ' The stack entry is popped before the early exit so the matching push
                            ' at entry is not left on the stack.
                            oCCallStack.RemoveLast()
                            Exit Function
                        End If
                    End If
                End If
            Next PRelation

        End With

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Treats a multi-man relation as a loop when the out process reports the in process through
    ''' IsMehrmannInOutlinks. The first such relation makes the result False; otherwise the result
    ''' is True, including when there are no relations.
    ''' </summary>
    Public Function IsMehrmannOk() As Boolean
        oCCallStack.Add("C_LineBalance.IsMehrmannOk")

        With oCDAta.colProcessRelations
            For Each PRelation As CDR_Process In oCDAta.colProcessRelations
                If PRelation.eRelationType = enumRelation.REL_MehrMann Then
                    Dim oIn As CD_Process = PRelation.oIn
                    Dim oOut As CD_Process = PRelation.oOut

                    If oOut.IsMehrmannInOutlinks(oIn) Then
                        MsgBox(TT("There is a loop in the process graph caused by a multi-man relation."))
                        IsMehrmannOk = False
                        oCCallStack.RemoveLast()
                        Exit Function
                    End If
                End If
            Next PRelation
        End With

        IsMehrmannOk = True

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Checks every process of every product variant, and returns True at the first process with
    ''' two or more multi-man relations.
    ''' </summary>
    Public Function IsDoubleMehrmann() As Boolean
        oCCallStack.Add("C_LineBalance.IsDoubleMehrmann")

        Dim DoubleMehrmann As Boolean
        DoubleMehrmann = False

        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProc As CD_Process In oPV.collProcessGraph
                Dim MehrmannProc As Boolean
                MehrmannProc = False

                For Each PRelation As CDR_Process In oProc.collProcessRelations
                    If PRelation.eRelationType = enumRelation.REL_MehrMann Then
                        ' The first multi-man relation only sets the flag. The second one on the
                        ' same process is the one that triggers the message.
                        If MehrmannProc Then
                            DoubleMehrmann = True
                            MsgBox(TT("There is a process with multiple Multi-man relations!"))
                            oCCallStack.RemoveLast()
                            Return DoubleMehrmann
                        End If
                        MehrmannProc = True
                    End If
                Next
            Next
        Next

        oCCallStack.RemoveLast()
        Return DoubleMehrmann

    End Function

#End Region

#Region "Automatic Line Balance Functions"

    Dim p As Integer
    Private Function lCheckEmptyStation( _
            ByRef oActualStation As CD_Station, _
            ByRef colProcAvailable As CD_ProcessColl) As Boolean

        ' Returns True without looking at its arguments.
        lCheckEmptyStation = True

    End Function

    ''' <summary>
    ''' Returns SH_MEDIUM, SH_HIGH or SH_LOW from the balance of high and low weighted work times,
    ''' then bends it toward the height of the process that enters this station.
    ''' </summary>
    Private Function lDetermineStationHeight( _
            ByRef oPriStation As CD_Station, _
            ByRef oActualStation As CD_Station, _
            ByRef colProcesses As CD_ProcessColl) As enumStationHeight

        Dim lNumProcs As Double
        Dim dSumWorkTime As Double
        Dim oPV As CD_ProductVariant

        oCCallStack.Add("lStationHeight")

        ' The cycle time below is read for this variant: the first process's variant, or the
        ' active model when colProcesses is empty.
        If colProcesses.Count > 0 Then
            oPV = colProcesses.Item(1).oProductVariant
        Else
            oPV = oCDAta.GetActiveModel
        End If

        Dim dWorktimeLimit As Double
        dWorktimeLimit = 0
        Dim dWorktimeHigh As Double
        dWorktimeHigh = 0
        Dim dWorktimeLow As Double
        dWorktimeLow = 0

        'Set maximum worktime (2 * Outputtime of a 1 vpc line)
        dWorktimeLimit = 2 * oCDAta.oLine.GetMaxNumberofVisibleWPs * oActualStation.dCycleTime(oPV)

        'Set tolarence border
        Dim dTolerance As Double
        dTolerance = 1.3

        'Set minimum worktime (Percentage of maximal Worktime (600%) )
        Dim lPercent As Integer
        lPercent = 20

        'Set Heights
        Dim enHeight As enumStationHeight
        enHeight = enumStationHeight.SH_UNDEFINED
        Dim oStatHeight As New C_StationHeight

        'set allowed Stationheights depending on previous station heights
        If oPriStation Is Nothing Then
            oStatHeight.SetHeight(enumStationHeight.SH_UNDEFINED)
        Else
            oStatHeight.iAllHeights = oPriStation.oHeight.iAllHeights
        End If

        'Check possible process height
        Dim oHigherStatHeight As New C_StationHeight
        For Each oProcess As CD_Process In colProcesses
            dSumWorkTime = dSumWorkTime + oProcess.dTime

            ' Heights 1 and 2 count as low and heights 4 and 5 as high, with the outer levels 1
            ' and 5 weighted by 1.5. Any other height, such as 3, adds to neither sum.
            If 1 = oProcess.dWorkHeight Then
                dWorktimeLow = dWorktimeLow + 1.5 * oProcess.dWeighttime
            ElseIf 2 = oProcess.dWorkHeight Then
                dWorktimeLow = dWorktimeLow + oProcess.dWeighttime
            End If

            If 5 = oProcess.dWorkHeight Then
                dWorktimeHigh = dWorktimeHigh + 1.5 * oProcess.dWeighttime
            ElseIf 4 = oProcess.dWorkHeight Then
                dWorktimeHigh = dWorktimeHigh + oProcess.dWeighttime
            End If

            ' The process whose time reaches the limit has already been added, so it is still
            ' counted in both sums.
            If dSumWorkTime >= dWorktimeLimit Then
                Exit For
            End If

        Next

        'Modify worktimes, if there is a high or low station
        If oStatHeight.bIsHigh Then
            dWorktimeHigh = dWorktimeHigh * dTolerance
        ElseIf oStatHeight.bIsLow Then
            dWorktimeLow = dWorktimeLow * dTolerance
        End If

        'Assign Medium, High and Low-Load to LinePart
        Dim oLinePartLoad As enumStationHeight
        oLinePartLoad = enumStationHeight.SH_MEDIUM

        'For every 2% there is one percent of difference in the worktimes
        Dim dDifference As Double
        ' With a divisor of 20 the threshold is 5% of the combined time. Example: high 60 and low
        ' 40 give 100 / 20 = 5, and 60 - 40 = 20 > 5, so the result is SH_HIGH. If both sums are
        ' 0, neither difference exceeds 0 and the result stays SH_MEDIUM.
        dDifference = (dWorktimeHigh + dWorktimeLow) / lPercent

        'The lower Worktime is the High Part of the Object
        If dWorktimeHigh - dWorktimeLow > dDifference Then
            oLinePartLoad = enumStationHeight.SH_HIGH
        End If

        'The highter Worktime is the Low Part of the Object
        If dWorktimeLow - dWorktimeHigh > dDifference Then
            oLinePartLoad = enumStationHeight.SH_LOW
        End If

        'Set StatHeight of ActualStation
        For Each oProcess As CD_Process In colProcesses

            ' search for the process that is entering the station (IN)
            If oProcess.HasStationLinkeage Then
                ' Only the first process linked into this station's sequence number is used. If
                ' none is found, enHeight stays SH_UNDEFINED.
                If oProcess.lStatTo = oActualStation.GetSequenceNumber Then
                    enHeight = oProcess.dWorkHeight
                    Exit For
                End If
            End If
        Next oProcess

        ' check if station height is valid...
        oHigherStatHeight.SetHeight(enHeight)

        'So, it's allowed to have small station before it's bigger
        If Not oHigherStatHeight.Matches(oLinePartLoad) Then
            If oHigherStatHeight.Matches(enumStationHeight.SH_MEDIUM) Then
                oLinePartLoad = enumStationHeight.SH_MEDIUM
            ElseIf oHigherStatHeight.Matches(enumStationHeight.SH_LOW) Then
                oLinePartLoad = enumStationHeight.SH_LOW
            ElseIf oHigherStatHeight.Matches(enumStationHeight.SH_HIGH) Then
                oLinePartLoad = enumStationHeight.SH_HIGH
            End If
        End If

        lDetermineStationHeight = oLinePartLoad

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' When the F_CHECK_STATIONHEIGHT feature is off, every process passes; the station height is
    ''' compared only when that feature is set.
    ''' </summary>
    Private Function lCheckProcessInStation_HeightLevel( _
            ByRef oProc As CD_Process, _
            ByRef oStation As CD_Station) As Boolean

        lCheckProcessInStation_HeightLevel = True

        'If there is no CHECK_STATIONHEIGHT allowed, check is not needed
        If oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) Then

            lCheckProcessInStation_HeightLevel = _
                oStation.oHeight.Matches(oProc.dWorkHeight)
        End If

    End Function

    ''' <summary>
    ''' Stations that auto balancing may not modify are left unchanged. Otherwise the height moves
    ''' to the first of medium, low and high that it does not exactly equal.
    ''' </summary>
    Private Sub lChangeStationHeight(ByRef oStation As CD_Station)

        oCCallStack.Add("lChangeStationHeight")

        If oStation.oHeight.bCanBeModifiedByAutoBalancing Then

            ' For the first four changes (lNumChanged 0 to 3) the height is replaced with
            ' SetHeight. From the fifth change on, AddHeight is used instead.
            If oStation.oHeight.lNumChanged < 4 Then

                If Not oStation.oHeight.MatchesExact(enumStationHeight.SH_MEDIUM) Then
                    oStation.oHeight.SetHeight(enumStationHeight.SH_MEDIUM)

                ElseIf Not oStation.oHeight.MatchesExact(enumStationHeight.SH_LOW) Then
                    oStation.oHeight.SetHeight(enumStationHeight.SH_LOW)

                ElseIf Not oStation.oHeight.MatchesExact(enumStationHeight.SH_HIGH) Then
                    oStation.oHeight.SetHeight(enumStationHeight.SH_HIGH)

                End If

            Else

                If Not oStation.oHeight.MatchesExact(enumStationHeight.SH_MEDIUM) Then
                    oStation.oHeight.AddHeight(enumStationHeight.SH_MEDIUM)

                ElseIf Not oStation.oHeight.MatchesExact(enumStationHeight.SH_LOW) Then
                    oStation.oHeight.AddHeight(enumStationHeight.SH_LOW)

                ElseIf Not oStation.oHeight.MatchesExact(enumStationHeight.SH_HIGH) Then
                    oStation.oHeight.AddHeight(enumStationHeight.SH_HIGH)

                End If

            End If

            ' The counter goes up on every change in both branches, so it decides when the switch
            ' from SetHeight to AddHeight happens.
            oStation.oHeight.lNumChanged = oStation.oHeight.lNumChanged + 1

        End If

        oCCallStack.RemoveLast()

    End Sub

    ''' <summary>
    ''' Moves a container into a container area, using MoveContainerNew when advanced material
    ''' planning is on and MoveContainer otherwise. Returns RV_TRUE on success and RV_UNDO when the
    ''' move fails.
    ''' </summary>
    Private Function lMoveContainer( _
            ByRef oMatRelation As CD_MaterialRelation, _
            ByRef oReplacedMatRelation As CD_MaterialRelation, _
            ByRef oNewContainerArea As CD_ContainerArea) _
        As enumReturnValue

        If oFeature.IsAdvMatPlan Then
            If oNewContainerArea.MoveContainerNew(oMatRelation, oReplacedMatRelation, True) Then
                lMoveContainer = enumReturnValue.RV_TRUE

                ' delete empty stations
                With oCDAta.oLine
                    ' Empty stations are deleted only after a successful move. Views are told to
                    ' update only when at least one station was actually removed.
                    If .DeleteAllEmptyStations(False) Then
                        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                    End If
                End With

            Else
                ' A failed move performs no station cleanup and sends no view update.
                lMoveContainer = enumReturnValue.RV_UNDO
            End If

        Else
            If oNewContainerArea.MoveContainer(oMatRelation, oReplacedMatRelation, True) Then
                lMoveContainer = enumReturnValue.RV_TRUE

                ' delete empty stations
                With oCDAta.oLine
                    If .DeleteAllEmptyStations(False) Then
                        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                    End If
                End With

            Else
                lMoveContainer = enumReturnValue.RV_UNDO
            End If
        End If

    End Function

    ''' <summary>
    ''' This overload is the outside-corner version. On success it returns RV_TRUE and does the same
    ''' empty-station cleanup and view update as the container-area overload; on failure it returns
    ''' RV_UNDO.
    ''' </summary>
    Private Function lMoveContainer( _
            ByRef oMatRelation As CD_MaterialRelation, _
            ByRef oReplacedMatRelation As CD_MaterialRelation, _
            ByRef oNewOutsideCorner As CD_OutsideCorner) _
        As enumReturnValue

        If oNewOutsideCorner.MoveContainer(oMatRelation, oNewOutsideCorner, True) Then
            lMoveContainer = enumReturnValue.RV_TRUE

            ' delete empty stations
            With oCDAta.oLine
                If .DeleteAllEmptyStations(False) Then
                    oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                End If
            End With

        Else
            lMoveContainer = enumReturnValue.RV_UNDO
        End If

    End Function

#End Region

End Class
