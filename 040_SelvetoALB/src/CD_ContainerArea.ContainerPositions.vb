Option Strict Off
Option Explicit On

Partial Friend Class CD_ContainerArea
    Implements _CDDataObject



    Public Function CalcContainerPositions(Optional ByRef bCalcOnly As Boolean = False, Optional ByRef listContainersAreasForRecalc As SortedList(Of Double, CD_ContainerArea) = Nothing) As Boolean
        ' Describes the position of the material over all operations.
        ' Descibes the best fit position of all material which are not fixed
        ' Lets the container area time line be correct

        Static m_lRecalc                As Integer
        Dim bFixFound                   As Boolean
        Dim pos                         As Integer
        Dim collFloatingContainers      As CD_MaterialRelationColl
        Dim bRemoveAll                  As Boolean
        Dim LastEndPos                  As Integer
        Dim MatRel                      As CD_MaterialRelation
        Dim MatRel1                     As CD_MaterialRelation
        Dim OverlappingCA               As CD_ContainerArea
        Dim NewCA                       As CD_ContainerArea
        Dim lNumNewCAs                  As Integer
        Dim lNewCALength                As Integer
        Dim pContainerAreaMatRelB       As CD_MaterialRelation
        Dim lCount                      As Integer
        Dim ModifiedCA                  As CD_ContainerArea
        Dim CASkipped                   As CD_MaterialRelation = Nothing
        Dim oCollContainersShelvedPrev  As CD_MaterialRelationColl
        Dim lLastFloatingEndPos         As Integer
        Dim lNr                         As Integer
        Dim s                           As Short

        oCollContainersShelvedPrev = New CD_MaterialRelationColl
        ' The result is never set to False below, so the early exits also return True.
        CalcContainerPositions = True

        ' With advanced material planning, positions are left untouched.
        If modMain.oFeature.IsAdvMatPlan() Then
            Exit Function
        End If
        If listContainersAreasForRecalc Is Nothing Then listContainersAreasForRecalc = New SortedList(Of Double, CD_ContainerArea)

        Dim bMaterialToPlan As Boolean = False
        Dim lDefaultStationLength As Integer
        lDefaultStationLength = modMain.oCDAta.oCSettings.oProject.DefaultStationLength

        ' Get start position of the container area
        pos = Me.GetStartPosition
        If Me.lStartFloatingPosition > 0 Then
            'a fix container is existing before the container area and the position has to be recalculated 
            For Each CASkipped In m_collMatRelation
                If CASkipped.bFixPos = True And CASkipped.bIsInShelf = False Then
                    bFixFound = True
                    Exit For
                End If
            Next
            If bFixFound = True Then

                ' A fixed container starts before the position where overflow from the previous
                ' area ends. Searching that area from its end, the first unshelved, unlocked,
                ' visible container is moved here, and the overflow offset is cleared.
                If CASkipped.pGeometry.X < Me.lStartFloatingPosition And Not bCalcOnly Then
                    'if the fixed part bin position is less than the start floating position 
                    'we check whether a part bin of the previous container area can be moved into this one

                    OverlappingCA = Me.GetPreviousContainerArea

                    If IsSomething(OverlappingCA) Then
                        For lCount = OverlappingCA.collMatRelation.Count To 1 Step -1
                            pContainerAreaMatRelB = OverlappingCA.collMatRelation(lCount)
                            If pContainerAreaMatRelB.bIsInShelf = False And pContainerAreaMatRelB.bIsLockedArea = False And pContainerAreaMatRelB.bIsVisibleInContainerArea = True Then
                                pContainerAreaMatRelB.oContainerArea = Me
                                Me.lStartFloatingPosition = 0
                                Exit For
                            End If
                        Next lCount
                    End If
                End If
            End If

        End If

        collFloatingContainers = GetSortedFloatingContainerCollection(True)

        ' Floating containers are detached from their current areas before being laid out again,
        ' while locked-area ones stay. With the last argument False, only non-shelved containers
        ' get their former area queued.
        Me.RemoveContainersFromCA(collFloatingContainers, Me, listContainersAreasForRecalc, False)

        LastEndPos = Me.GetStartPosition

        While collFloatingContainers.Count > 0
            'part bins which are not visible in this container area are skipped 

            MatRel1 = collFloatingContainers.Item(1)  ' Get the next part bin or shelf
            collFloatingContainers.Remove(1)

            ' Only under new balancing is the area size recomputed before its length is used.
            If modMain.oCDAta.IsNewBalancing() Then MatRel1.RecalcMaterialAreaSize()

            MatRel1.ResetYCoordinate(eSide)

            ' Containers not visible here are taken from the set without being placed and do not
            ' advance LastEndPos.
            If MatRel1.bIsVisibleInContainerArea = True Then ' material area space restraint

                MatRel1.pGeometry.X = LastEndPos

                ' This may move X behind a fixed container, so the station-length checks use the
                ' adjusted position.
                Me.SetContainerInsertPositionBehindFixContainer(MatRel1, 1)

                If MatRel1.pGeometry.X < lDefaultStationLength Then
                    MatRel1.oContainerArea = Me
                    ' check the container length 
                    ' a container longer than the remaining space has to continue in the next container areas
                    If MatRel1.pGeometry.X + MatRel1.GetTotalLength > lDefaultStationLength Then

                        'update the following container areas with the corresponding start floating position  

                        lNumNewCAs = (MatRel1.pGeometry.X + MatRel1.GetTotalLength) \ lDefaultStationLength

                        ' This is integer division. With a station length of 4000, X at 3000 and a
                        ' length of 2500, the end at 5500 gives 1 following area, whose start
                        ' floating position becomes 1500.
                        NewCA = Me.GetNextContainerArea

                        For lNewCALength = 1 To lNumNewCAs

                            ' When no following area exists, a new station is inserted, except in
                            ' PMS mode, where the material is given up instead.
                            If NewCA Is Nothing Then

                                If modMain.oFeature.IsPMS Then
                                    ' no new station is created in pms

                                    Me.RemoveContainer(MatRel1.sOID, False, False)
                                    ' The container goes back into the remaining set so that its
                                    ' process is also reported and removed from balancing. The
                                    ' function then returns True without the view update or the
                                    ' queued recalculations.
                                    collFloatingContainers.AddReference(MatRel1, False, False)
                                    SkipMaterialPlanning(collFloatingContainers)
                                    Exit Function

                                End If

                                Dim oStationTmp As CD_Station
                                oStationTmp = modMain.oCDAta.oLine.InsertStation("", "", Nothing, -1, True, False, False)
                                modMain.oCViewController.Submit(oStationTmp, modMain.enumHint.H_UPDATE)


                                NewCA = oStationTmp.oContainerArea(eSide)

                            End If

                            ' Every following area gets the same overflow value, which is capped
                            ' at the station length below.
                            NewCA.lStartFloatingPosition = CInt(MatRel1.pGeometry.X + MatRel1.GetTotalLength - lDefaultStationLength)

                            'If we remove a container at one CA to shift it to next then there s a chance that the 
                            'part binned raw material gets divided, so we check for rejoining the part binned raw material in that case
                            pContainerAreaMatRelB = MatRel1.oContainerArea.CanPartBinBeMerged(MatRel1)
                            If modS_HelperFunctions.IsSomething(pContainerAreaMatRelB) = True Then
                                Call MatRel1.MergePartBin(pContainerAreaMatRelB)
                            Else

                                If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                                    ' The key is the station sequence number plus side / 10
                                    ' (station 3, side 2 gives 3.2), so the queue is ordered along
                                    ' the line. SortedList.Add throws on a duplicate key, and
                                    ' ContainsValue only stops the same area from being queued
                                    ' twice.
                                    listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                                End If

                            End If

                            If NewCA.lStartFloatingPosition > lDefaultStationLength Then NewCA.lStartFloatingPosition = lDefaultStationLength

                            NewCA = NewCA.GetNextContainerArea

                        Next
                        bMaterialToPlan = True

                    End If
                Else
                    ' A container starting at or beyond the station length moves to the start of
                    ' the next area, and placement here stops. The containers still pending follow
                    ' it there below.
                    MatRel1.pGeometry.X = 0

                    NewCA = Me.GetNextContainerArea
                    If NewCA Is Nothing Then
                        If modMain.oFeature.IsPMS Then
                            ' no new station is created in pms

                            Me.RemoveContainer(MatRel1.sOID, False, False)
                            collFloatingContainers.AddReference(MatRel1, False, False)
                            SkipMaterialPlanning(collFloatingContainers)
                            Exit Function

                        End If

                        Dim oStationTmp As CD_Station
                        oStationTmp = oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
                        modMain.oCViewController.Submit(oStationTmp, modMain.enumHint.H_UPDATE)

                        ' The new area is read back through GetNextContainerArea, so the inserted
                        ' station must directly follow this one.
                        NewCA = Me.GetNextContainerArea

                    End If

                    MatRel1.oContainerArea = NewCA

                    'If we remove a container at one CA to shift it to next then there s a chance that the 
                    'part binned raw material gets divided, so we check for rejoining the part binned raw material in that case
                    pContainerAreaMatRelB = MatRel1.oContainerArea.CanPartBinBeMerged(MatRel1)
                    If modS_HelperFunctions.IsSomething(pContainerAreaMatRelB) = True Then
                        Call MatRel1.MergePartBin(pContainerAreaMatRelB)
                    Else
                        If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                            listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                        End If

                    End If

                    bMaterialToPlan = True
                    Exit While

                End If
                LastEndPos = MatRel1.pGeometry.X + MatRel1.GetTotalLength

            End If
        End While

        'insert new containers behind the last one 
        If collFloatingContainers.Count > 0 Then

            ' All remaining containers go to the next area without positions. Queueing that area
            ' lets its own recalculation place them.
            NewCA = Me.GetNextContainerArea

            If NewCA Is Nothing Then
                '
                If modMain.oFeature.IsPMS Then
                    'since there is no next station it is assumed that we are at the last one
                    SkipMaterialPlanning(collFloatingContainers)
                    Exit Function
                End If

                Dim oStationTmp As CD_Station
                oStationTmp = Me.oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
                modMain.oCViewController.Submit(oStationTmp, modMain.enumHint.H_UPDATE)


                NewCA = Me.GetNextContainerArea
                bMaterialToPlan = True
            End If

            While collFloatingContainers.Count > 0

                MatRel = collFloatingContainers.Item(1)
                collFloatingContainers.Remove(1)
                MatRel.oContainerArea = NewCA
                'If we remove a container at one CA to shift it to next then there s a chance that the 
                'part binned raw material gets divided, so we check for rejoining the part binned raw material in that case
                pContainerAreaMatRelB = MatRel.oContainerArea.CanPartBinBeMerged(MatRel)
                If modS_HelperFunctions.IsSomething(pContainerAreaMatRelB) = True Then
                    Call MatRel.MergePartBin(pContainerAreaMatRelB)
                Else
                    If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                        listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                    End If
                End If
            End While

        End If

        'Make view update
        modMain.oCViewController.Submit(Me, modMain.enumHint.H_UPDATE)


        'this is enabled when we are not only calculating the container area but also the shelf area 
        If bCalcOnly = False Then

            'generate the containers in the next container areas
            lLastFloatingEndPos = Me.GetLastFloatingEndPosition

            If lLastFloatingEndPos > lDefaultStationLength Then
                ' Rounding to 5 places before Ceiling keeps floating-point noise from adding an
                ' area. With a station length of 4000 and a floating end of 9000, (9000 - 4000) /
                ' 4000 = 1.25, so 2 following areas are set.
                lNr = CInt(System.Math.Ceiling(System.Math.Round(CDbl(lLastFloatingEndPos - lDefaultStationLength) / lDefaultStationLength, 5)))
                NewCA = Me.GetNextContainerArea
                For s = 1 To lNr
                    If IsSomething(NewCA) Then
                        ' In that example, s = 1 gives 9000 - 8000 > 0, so the next area is full
                        ' and starts at 4000. For s = 2, the area after it gets 9000 - 2 * 4000 =
                        ' 1000. Missing areas are not created here; those iterations do nothing.
                        If lLastFloatingEndPos - (s + 1) * lDefaultStationLength > 0 Then
                            NewCA.lStartFloatingPosition = lDefaultStationLength
                            If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                                listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                            End If

                            NewCA = NewCA.GetNextContainerArea

                        Else

                            NewCA.lStartFloatingPosition = lLastFloatingEndPos - s * lDefaultStationLength
                            If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                                listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                            End If

                        End If
                    End If
                Next
            Else
                lNr = 0

                ' When this area no longer overflows, the next area must not keep a stale overflow
                ' offset, so the offset is reset and the area is queued.
                If lLastFloatingEndPos <= lDefaultStationLength And Me.lStartFloatingPosition < lDefaultStationLength Then
                    NewCA = Me.GetNextContainerArea
                    If IsSomething(NewCA) Then
                        If NewCA.lStartFloatingPosition > 0 Then
                            NewCA.lStartFloatingPosition = 0
                            If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                                listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                            End If

                        ElseIf NewCA.GetContainerQuantity > 0 Then 'Only something to do if the container area contains a container

                            Dim iPos As Integer = 1
                            ' This skips leading entries that are shelved and visible. The test
                            ' stops at the last entry, so iPos never exceeds Count.
                            While iPos < NewCA.collMatRelation.Count And NewCA.collMatRelation(iPos).bIsInShelf And NewCA.collMatRelation(iPos).bIsVisibleInContainerArea
                                iPos += 1
                            End While

                            ' The area is queued only if this container is not already at 0, so it
                            ' can slide to the start.
                            If NewCA.collMatRelation(iPos).pGeometry.X > 0 Then 'Only if the first container in CA really has to move.
                                If Not listContainersAreasForRecalc.ContainsValue(NewCA) Then
                                    listContainersAreasForRecalc.Add(NewCA.oStation.GetSequenceNumber + NewCA.eSide / 10, NewCA)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Index 0 holds the lowest key, so areas are recalculated in line order. Each recursive
        ' call gets this same list and may queue more areas, so the loop runs until no area is
        ' pending.
        While (listContainersAreasForRecalc.Count) > 0
            ModifiedCA = listContainersAreasForRecalc.Values.Item(0)
            listContainersAreasForRecalc.RemoveAt(0)
            ModifiedCA.CalcContainerPositions(bCalcOnly, listContainersAreasForRecalc)
            modMain.oCViewController.Submit(ModifiedCA, modMain.enumHint.H_UPDATE)
        End While


        ' collection of the floating containers in the shelf area of the next container area 
        ' which have the same side,station and workplace as of this container area

        oCollContainersShelvedPrev = GetShelvedContainersInNextCA()

        'shelved parts which can be removed from the next container area are accomodated 
        'in this container area 
        For Each CASkipped In oCollContainersShelvedPrev


            ' The first call's result decides the move. The container is then removed from its
            ' current area and added here by a second call that differs only in the first
            ' argument.
            If AddMatRel(CASkipped, True, False, True, False, False, True, False) = True Then

                CASkipped.oContainerArea.RemoveContainer(CASkipped.sOID, False, False)
                AddMatRel(CASkipped, False, False, True, False, False, True, False)
                bRemoveAll = True

            End If

        Next
        If bRemoveAll = True Then

            ' A Static local in an instance method is kept per instance. The counter is reset only
            ' when it reaches 50, so it counts reruns over all calls on this area. The 50th rerun
            ' stops with gDebugStop instead of recursing.
            m_lRecalc = m_lRecalc + 1

            If m_lRecalc < 50 Then

                ' This reruns with defaults: not calc-only, and with a fresh recalculation list.
                Me.CalcContainerPositions()

            Else

                gDebugStop("")
                m_lRecalc = 0

            End If
        End If

    End Function

    ''' <summary>
    ''' This empties the given collection, collects each affected process once by sOID, logs it and
    ''' removes it from balancing. The message box is shown even when no process was collected.
    ''' </summary>
    Private Sub SkipMaterialPlanning(ByRef oCollMatRels As CD_MaterialRelationColl)
        Dim oCollProcessesCancelled As New CD_ProcessColl
        While oCollMatRels.Count > 0
            Dim oCurMatRel As CD_MaterialRelation = oCollMatRels.Item(1)
            oCollMatRels.Remove(1)

            If IsSomething(oCurMatRel) = True Then

                If IsSomething(oCurMatRel.oMaterial) = True Then

                    If IsSomething(oCurMatRel.oMaterial.oProcess) = True Then
                        If Not oCollProcessesCancelled.IsItem(oCurMatRel.oMaterial.oProcess.sOID) Then
                            ' if not, add process to List of processes wich were cancelled
                            ' later we will report it...
                            oCollProcessesCancelled.AddReference(oCurMatRel.oMaterial.oProcess, -1, False)

                        End If
                    End If
                End If
            End If

        End While

        ' now iterate List of cancelled processes and report process
        For Each iP As CD_Process In oCollProcessesCancelled

            ' Each sentence is translated on its own before the two are joined.
            ' gFPrint gets the process number, variant name and station name for %1 to %3.
            oCApp.Log(gFPrint(TT("Material for Process %1 of %2 cannot be planned in %3. ") & _
                                 TT("Process cannot be balanced."), _
                              iP.sNR, iP.oProductVariant.sName, _
                              Me.oStation.sName), _
                      "Material Area space constraint: ")
            iP.BalanceRemoveProcess(False, True)

        Next
        modMain.oCV_ProcList.UpdateView()
        modMain.oCV_ListBalancing.UpdateView()

        Dim sMsg As String
        sMsg = TT("Material for some processes cannot be plannned in material area.") & vbNewLine _
                & TT("Processes cannot be balanced.") & vbNewLine & TT("Please see logs for more details.")
        MessageBox.Show(sMsg, TT("Space Constraint"), MessageBoxButtons.OK)

    End Sub

    Private Sub RemoveContainersFromCA(ByVal oContainersColl As CD_MaterialRelationColl, _
                                       ByVal oContainerArea As CD_ContainerArea, _
                                       ByRef listContainerAreasForRecalc As SortedList(Of Double, CD_ContainerArea), _
                                       Optional ByRef bRemoveAll As Boolean = False)
        '
        modMain.oCCallStack.Add("CD_Data::RemoveContainersFromCA")
        ' An error skips the remaining containers. The handler reports it, and the call stack
        ' entry is removed on both paths.
        On Error GoTo ErrorHandler
        Dim pMatRel As CD_MaterialRelation
        For Each pMatRel In oContainersColl

            ' when containers are deleted do not change the state of material if discontinued

            If Not pMatRel.bIsLockedArea Then
                If bRemoveAll = True Then
                    If Not pMatRel.oContainerArea Is Nothing Then
                        If pMatRel.oContainerArea.collMatRelation.IsItem(pMatRel.sOID) = True Then

                            'if the container area is the current container area then the recalculation will take place automatically
                            'If this is not true then we would like to recalc containers of another container area as well.
                            If Not pMatRel.oContainerArea Is oContainerArea AndAlso _
                                    Not listContainerAreasForRecalc.ContainsValue(pMatRel.oContainerArea) Then
                                listContainerAreasForRecalc.Add(pMatRel.oContainerArea.oStation.GetSequenceNumber + pMatRel.oContainerArea.eSide / 10, pMatRel.oContainerArea)

                            End If
                            pMatRel.oContainerArea.RemoveContainer(pMatRel.sOID, False, False)
                        End If
                    End If
                Else
                    If Not pMatRel.oContainerArea Is Nothing Then
                        If pMatRel.oContainerArea.collMatRelation.IsItem(pMatRel.sOID) = True Then

                            'if the container area is the current container area then the recalculation will take place automatically
                            'If this is not true then we would like to recalc containers of another container area as well.
                            If pMatRel.bIsInShelf = False Then
                                If Not pMatRel.oContainerArea Is oContainerArea AndAlso _
                                       Not listContainerAreasForRecalc.ContainsValue(pMatRel.oContainerArea) Then
                                    listContainerAreasForRecalc.Add(pMatRel.oContainerArea.oStation.GetSequenceNumber + pMatRel.oContainerArea.eSide / 10, pMatRel.oContainerArea)

                                End If
                            End If
                            pMatRel.oContainerArea.RemoveContainer(pMatRel.sOID, False, False)
                        End If
                    End If
                End If
            End If
        Next

' Normal flow also reaches this label; Err.Number is 0 then, and nothing is reported.
ErrorHandler:
        If Err.Number Then
            gReportError("CD_Data::RemoveContainersFromCA", Err.Number, Err.Description, False, 16, "")
        End If
        oCCallStack.RemoveLast()
    End Sub


    ''' <summary>
    ''' This snaps X to a neighbour within 150 units: first to another container's start, then to
    ''' its end, then so that this container ends at its start. The first match in collection order
    ''' wins. With no match, X snaps to 0 or to the station end, or else stays as it is.
    ''' </summary>
    Public Function CheckContainerPosMatching(ByRef oMatRelation As CD_MaterialRelation) As Integer
        ' Check for container matching.
        '
        Dim bfound      As Boolean
        Dim X           As Integer
        Dim Xr          As Integer
        Dim Xq          As Integer
        Dim pMatRel     As CD_MaterialRelation

        X = oMatRelation.pGeometry.X
        '
        bfound = False
        '
        For Each pMatRel In Me.collMatRelation
            ' check for fixed position.
            'If oMatRelation is the same as pMatRel then don't calculate the position for oMatRelation
            If oMatRelation.sOID <> pMatRel.sOID And pMatRel.bIsInShelf = False And pMatRel.bIsVisibleInContainerArea Then
                Xr = pMatRel.pGeometry.X
                Xq = pMatRel.pGeometry.X + CDbl(CInt(pMatRel.GetTotalLength))

                ' With X at 1130 and another container starting at 1000, the difference of 130 is
                ' within 150, so 1000 is returned.
                If System.Math.Abs(Xr - X) <= 150 Then
                    '
                    CheckContainerPosMatching = Xr
                    Exit Function
                Else
                    If System.Math.Abs(Xq - X) <= 150 Then
                        ' A gap of 6 is added only when both containers are fixed.
                        CheckContainerPosMatching = Xq + IIf(pMatRel.bFixPos And oMatRelation.bFixPos, 6, 0)
                        Exit Function
                    Else
                        If System.Math.Abs(Xr - X - CDbl(CInt(oMatRelation.GetTotalLength))) <= 150 Then
                            CheckContainerPosMatching = pMatRel.pGeometry.X - CInt(oMatRelation.GetTotalLength)
                            Exit Function
                        End If
                    End If
                End If
                '
            End If
        Next pMatRel
        '
        If bfound = False Then
            If System.Math.Abs(X) <= 150 Then
                CheckContainerPosMatching = 0
            ElseIf System.Math.Abs(oCDAta.oCSettings.oProject.DefaultStationLength - X - CDbl(CInt(oMatRelation.GetTotalLength))) <= 150 Then
                CheckContainerPosMatching = oCDAta.oCSettings.oProject.DefaultStationLength - CInt(oMatRelation.GetTotalLength)

            Else
                CheckContainerPosMatching = X

            End If
        End If
        '

    End Function

    ''' <summary>
    ''' This uses the same side of the next station and returns Nothing at the last station.
    ''' </summary>
    Public Function GetNextContainerArea() As CD_ContainerArea
        ' get the next container.
        Dim Station As CD_Station

        Station = m_oStation.GetNextStation
        If IsSomething(Station) Then
            GetNextContainerArea = Station.oContainerArea(eSide)
        Else
            GetNextContainerArea = Nothing
        End If

    End Function

    Public Function GetPreviousContainerArea() As CD_ContainerArea

        Dim Station As CD_Station
        Station = m_oStation.GetPreviousStation

        If IsSomething(Station) Then
            GetPreviousContainerArea = m_oStation.GetPreviousStation.oContainerArea(Me.eSide)
        Else
            GetPreviousContainerArea = Nothing
        End If

    End Function

    ''' <summary>
    ''' The result comes from the last qualifying entry in collection order, not the largest end,
    ''' and is 0 when none qualifies. Lengths are rounded to whole units.
    ''' </summary>
    Public Function GetLastFloatingEndPosition() As Integer
        ' Searches the end of the last container not fixed.

        Dim pos         As Integer
        Dim pMatRel     As CD_MaterialRelation
        Dim lPos        As Integer
        '
        pos = 0
        For lPos = Me.collMatRelation.Count To 1 Step -1
            ' search from right to left.
            pMatRel = Me.collMatRelation.Item(lPos)
            If pMatRel.bFixPos = False And pMatRel.bIsInShelf = False And pMatRel.bIsVisibleInContainerArea Then
                pos = CInt(pMatRel.pGeometry.X + CDbl(CInt(pMatRel.GetTotalLength)))
                Exit For
            End If
        Next
        '
        GetLastFloatingEndPosition = pos

    End Function


    Public Function GetLastFixShelfOrContainer() As CD_MaterialRelation
        ' Searches the last fix material relation which is a container or shelf

        Dim MatRel As CD_MaterialRelation
        Dim i As Integer

        For i = Me.collMatRelation.Count To 1 Step -1
            ' search from right to left.
            MatRel = Me.collMatRelation.Item(i)
            ' And binds tighter than Or, so any shelf qualifies. The fixed and not-in-shelf tests
            ' apply only to containers.
            If MatRel.bIsShelf = True Or MatRel.bIsContainer = True And MatRel.bIsInShelf = False And MatRel.bFixPos Then

                Return MatRel

            End If
        Next

        Return Nothing

    End Function

    Public Function GetLastShelfEndPosition() As Integer
        ' Searches the end of the last shelf

        Dim MatRel As CD_MaterialRelation
        Dim pos As Integer
        Dim i As Integer

        pos = 0
        For i = Me.collMatRelation.Count To 1 Step -1
            ' search from right to left.
            MatRel = Me.collMatRelation.Item(i)
            If MatRel.bIsShelf Then
                ' This uses the shelf's outer length and returns 0 when the area has no shelf.
                pos = MatRel.pGeometry.X + MatRel.oShelf.pOuterGeometry.Length
                Exit For
            End If
        Next

        Return pos

    End Function

    Public Function GetLastFixEndPosition() As Integer
        ' Searches the end of the last fixed container.

        Dim pos As Integer
        Dim MatRel As CD_MaterialRelation
        Dim i As Integer
        '
        pos = 0
        For i = Me.collMatRelation.Count To 1 Step -1
            ' search from right to left.
            MatRel = Me.collMatRelation.Item(i)
            ' Locked-area containers are ignored; the result is 0 when none qualifies.
            If MatRel.bFixPos = True And MatRel.bIsInShelf = False And MatRel.bIsLockedArea = False And MatRel.bIsVisibleInContainerArea Then
                pos = CInt(MatRel.pGeometry.X + CDbl(CInt(MatRel.GetTotalLength)))
                Exit For
            End If
        Next
        '
        GetLastFixEndPosition = pos

    End Function

    Private Function GetShelvedContainersInNextCA() As CD_MaterialRelationColl
        Dim oContainersShelved As New CD_MaterialRelationColl
        Dim oContainer As CD_MaterialRelation
        Dim oPw As CD_Workplace
        For Each oPw In Me.oStation.collWorkPlace
            Dim oRel As CD_RelPWList
            For Each oRel In oPw.colRelRWList
                Dim oCDP As CDR_ProcessWorkplace
                For Each oCDP In oRel.colProcessWorkplace
                    If oCDP.oProcess.HasMaterial Then
                        For Each oContainer In oCDP.oProcess.oContainerBunch.collMaterialRelation
                            If Not oContainer.bFixPos Then
                                If oContainer.eSide = Me.eSide And Not oContainer.sStationOID = Me.oStation.sOID Then
                                    If oContainer.bIsInShelf Then
                                        oContainersShelved.AddReference(oContainer, False, False)
                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            Next
        Next

        Return oContainersShelved
    End Function

End Class
