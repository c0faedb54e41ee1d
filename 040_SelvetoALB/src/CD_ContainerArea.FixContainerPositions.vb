Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.Office.Interop

Partial Friend Class CD_ContainerArea
    Implements _CDDataObject

#Region "Vars"
#End Region

#Region "Child Methods"
    '''<summary>Set advanced material planning flags</summary>
    '''<param name="oMatRelUpdated">Material relation object that was updated by the user.</param>
    ''' <remarks>The updated material relation is used to find all other material relations that will need updates according to 
    ''' the current logistics planning method</remarks>
    Private Sub SetEnhancedMatPlanningFlags(ByRef oMatRelUpdated As CD_MaterialRelation)

        Dim oMRel As CD_MaterialRelation
        Dim oCArea As CD_ContainerArea
        Dim oCAreaR As CD_ContainerArea

        Dim collMRels As ArrayList

        collMRels = New ArrayList

        ' For any other planning method nothing is updated.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION _
            Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oSt As CD_Station In oCDAta.oLine.collStations
                Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                    ' One ProcessMaterials call per station, covering the left and right areas
                    ' together.
                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                        oCArea = oSt.oContainerArea(enumSide.S_LEFT)
                        oCAreaR = oSt.oContainerArea(enumSide.S_RIGHT)
                        For Each oMRel In oCArea.collMatRelation
                            collMRels.Add(oMRel)
                        Next oMRel
                        For Each oMRel In oCAreaR.collMatRelation
                            collMRels.Add(oMRel)
                        Next oMRel
                        oCDAta.ProcessMaterials(collMRels, True, True)
                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                        ' Each side, S_LEFT and then S_RIGHT, is processed
                        ' separately. The list is cleared after each side so no entries carry
                        ' over.
                        For enSide As enumSide = enumSide.S_LEFT To enumSide.S_RIGHT
                            oCArea = oSt.oContainerArea(enSide)
                            For Each oMRel In oCArea.collMatRelation
                                collMRels.Add(oMRel)
                            Next oMRel
                            oCDAta.ProcessMaterials(collMRels, True, True)
                            If Not IsNothing(collMRels) Then
                                collMRels.Clear()
                            End If
                        Next
                End Select
                If Not IsNothing(collMRels) Then
                    collMRels.Clear()
                End If
            Next oSt
        End If
    End Sub

    Private Sub lUpdateFollowingContainerAreas()
    End Sub

    '''<summary>This method inserts a fix container to the correct position regarding to other fix containers an locked areas.</summary>
    '''<param name="oMatRelation">The material relation to insert.</param>
    '''<remarks>
    ''' NO VIEW CONTROL IS IMPLEMENTED HERE TO AVOID PROBLEMS AT MULTISELECT
    ''' Important:Insert Container only when new fix position for oMatRelation is next free space behind LA and other fix containers.
    ''' Note:Insert only at position > as any other fix container position from left to right.
    ''' </remarks>
    Public Sub InsertFixContainerPosition(ByRef oMatRelation As CD_MaterialRelation)

        Dim i As Integer
        Dim lLastFixEndPos As Integer
        Dim lDefaultStationLength As Integer
        Const bUpdateContainerPositions As Boolean = True
        Dim oPrevMatRel As CD_MaterialRelation
        Dim oPrevContainerArea As CD_ContainerArea
        Dim strContainerAreaToBeCalculated As String
        Dim targetReferenceStationOID As String

        lLastFixEndPos = Me.GetLastFixEndPosition
        lDefaultStationLength = oCDAta.oCSettings.oProject.DefaultStationLength

        '************************************************************************
        ' Set correct insert position behind locked area and movinguse
        '************************************************************************
        targetReferenceStationOID = oMatRelation.sStationOID
        ' Count 1 marks this area as the station the X coordinate refers to.
        Me.SetContainerInsertPositionBehindLockedAreas(oMatRelation, 1)
        '************************************************************************


        '************************************************************************
        ' check wether the material relation already was located in this container area, and remove it
        '************************************************************************
        If collMatRelation.IsItem(oMatRelation.sOID) Then
            Me.RemoveContainer(oMatRelation.sOID, True, True)
        End If
        '************************************************************************

        '************************************************************************
        ' Set free space at least where material relation was located
        '************************************************************************
        Me.lFreeSpaceForNewContainer(oMatRelation)

        ' Set reference to container area and add material relation
        oMatRelation.SetContainerArea(Me, False)
        '************************************************************************


        '************************************************************************
        ' Check wether material relations were inserted in front of the new fix 
        ' material rleation. If yes, delete all of them and re-insert AFTER the 
        ' new fix material relation. Do this in reverse sequence starting with the last
        ' material relation in the previous container area.
        '************************************************************************
        If oMatRelation.pGeometry.X < Me.m_lStartFixPosition Then
            oPrevContainerArea = Me.GetPreviousContainerArea

            If IsSomething(oPrevContainerArea) Then
                ' Walks backwards so the last container of the previous area is found first.
                For i = oPrevContainerArea.collMatRelation.Count To 1 Step -1
                    oPrevMatRel = oPrevContainerArea.collMatRelation(i)
                    If oPrevMatRel.bFixPos Then
                        oPrevContainerArea.RemoveContainer(oPrevMatRel.sOID, True, True)
                        oCViewController.Submit(oPrevContainerArea, enumHint.H_UPDATE)
                        Me.lStartFixPosition = 0
                        ' Places the previous area's fix container directly behind the new one.
                        ' Example: new X 200 with total length 150 gives X 350.
                        oPrevMatRel.pGeometry.X = CInt(System.Math.Round(CDec(oMatRelation.pGeometry.X), 0) + oMatRelation.GetTotalLength)
                        ' Only the last fix container of the previous area is moved per call (Exit
                        ' For). The recursive insert repeats this while the moved container still
                        ' starts before the fix start.
                        Me.InsertFixContainerPosition(oPrevMatRel)
                        Exit For
                    End If
                Next
            End If
        End If
        '************************************************************************

        'recalc all fix positions of container
        Me.CalcFixContainerPositions(-1)

        'recalc nonfix positions of container
        Me.CalcContainerPositions(False, Nothing)
    End Sub

    '''<summary>This method will set the material in the right container area respecting cocked areas and floating containers.</summary>
    '''<param name="oMatRelation"></param>
    ''' <param name="lNextStationCount">Format 1-3 - Another station as value (current = 1)</param>
    Public Sub SetContainerInsertPositionBehindLockedAreas(ByVal oMatRelation As CD_MaterialRelation, ByVal lNextStationCount As Integer)
        Dim lDefaultStationLength As Integer
        Dim lLockedAreaCount As Integer
        Dim recFirst As System.Drawing.Rectangle
        Dim recSecond As System.Drawing.Rectangle
        Dim lLockedAreaLoop As Integer
        Dim oLockedArea As CD_LockedArea
        Dim oNextContainerArea As CD_ContainerArea

        lDefaultStationLength = oCDAta.oCSettings.oProject.DefaultStationLength

        '************************************************************************
        ' Set correct insert position behind locked area and movingFuse
        '************************************************************************
        '/ find intersection locked areas/right position of material relation
        lLockedAreaCount = Me.collLockedAreas.Count
        For lLockedAreaLoop = 1 To lLockedAreaCount
            oLockedArea = collLockedAreas(lLockedAreaLoop)

            If oFeature.IsNewLockedArea Then
                ' Rectangle.IntersectsWith ignores touching edges. CInt rounds the container
                ' dimensions to whole units before the test.
                recFirst = New Rectangle(oLockedArea.lStartX, oLockedArea.lStartY, oLockedArea.lLength, oLockedArea.lWidth)
                recSecond = New Rectangle(oMatRelation.pGeometry.X, oMatRelation.pGeometry.Y, CInt(oMatRelation.GetTotalLength), CInt(oMatRelation.GetTotalWidth))
                If recFirst.IntersectsWith(recSecond) Then
                    oMatRelation.pGeometry.X = oLockedArea.lStartX + oLockedArea.lLength
                End If
            Else

                ' This station's locked area is shifted by (lNextStationCount - 1) station
                ' lengths, because X is still measured from the station where the search started.
                ' Example: length 1000, count 2, locked 100-300 becomes 1100-1300. A container at
                ' 1050 with length 100 moves to 1300. The comparisons are strict, so a container
                ' that only touches the area is not moved.
                If oLockedArea.lStart + (lNextStationCount - 1) * lDefaultStationLength < oMatRelation.pGeometry.X + oMatRelation.GetTotalLength _
                    And oLockedArea.lEnd + (lNextStationCount - 1) * lDefaultStationLength > oMatRelation.pGeometry.X Then
                    ' fix start position of material relation behind locaked area
                    oMatRelation.pGeometry.X = oLockedArea.lEnd + (lNextStationCount - 1) * lDefaultStationLength
                End If
            End If
        Next lLockedAreaLoop
        '************************************************************************

        ' if material relation is longer than the container area select next container area
        If oMatRelation.pGeometry.X + oMatRelation.GetTotalLength > lNextStationCount * lDefaultStationLength Then
            oNextContainerArea = Me.GetNextContainerArea
            If Not oNextContainerArea Is Nothing Then
                oNextContainerArea.SetContainerInsertPositionBehindLockedAreas(oMatRelation, lNextStationCount + 1)
            End If
        End If
    End Sub

    '''<summary>This method will set the at least the position where the material relation was located free.</summary>
    '''<param name="oMatRelation">The material relation to set the container free.</param>
    Private Sub lFreeSpaceForNewContainer(ByRef oMatRelation As CD_MaterialRelation)
        Dim i As Integer
        Dim oMatRel As CD_MaterialRelation

        '************************************************************************
        ' Set at least the position where material relation was located free.
        '************************************************************************
        For i = 1 To Me.m_collMatRelation.Count
            oMatRel = Me.m_collMatRelation(i)
            ' Only visible fix containers that are not in a shelf and not locked areas are
            ' considered, and the relation itself is excluded.
            If Not oMatRel.bIsLockedArea And Not oMatRel.bIsInShelf And oMatRel.bFixPos = True And oMatRelation.sOID <> oMatRel.sOID() And oMatRel.bIsVisibleInContainerArea Then
                ' The first container that starts before the new X and reaches over it is moved
                ' behind the new container. Example: existing 100 with length 200 and new 250 with
                ' length 80 give 330. Exit For leaves any further overlaps to
                ' CalcFixContainerPositions.
                If oMatRel.pGeometry.X < oMatRelation.pGeometry.X And oMatRel.pGeometry.X + oMatRel.GetTotalLength > oMatRelation.pGeometry.X Then
                    oMatRel.pGeometry.X = CInt(oMatRelation.pGeometry.X + oMatRelation.GetTotalLength)
                    Exit For
                End If
            End If
        Next i
        '************************************************************************
    End Sub

    ''' <summary>Returns true if a container with a new position collides with another container existing in container area.</summary>
    Private Function CollideWithOtherContainersPos(ByRef oMatRelation As CD_MaterialRelation, _
                                                   ByRef lNewXPosition As Integer, ByRef lNewYPosition As Integer, _
                                                   Optional ByRef lBorderSize As Integer = 0) As Boolean
        Dim oMatRel As CD_MaterialRelation
        Dim step1 As Boolean = False
        Dim step2 As Boolean = False
        Dim lStart, lEnd As Integer

        For Each oMatRel In Me.collMatRelation
            step1 = False
            step2 = False
            If oMatRelation.sOID <> oMatRel.sOID And Not oMatRel.bIsInShelf And oMatRel.bIsVisibleInContainerArea Then
                '1. check x-values
                lStart = oMatRel.pGeometry.X : lEnd = CInt(oMatRel.pGeometry.X + System.Math.Round(oMatRel.GetTotalLength, 0))      'container in container area
                ' An axis counts as overlapping only if the new edge lies strictly inside the
                ' other container and more than lBorderSize away from both of its edges. Example:
                ' other 100-300 with border 10 and new X 295 gives no x overlap.
                If (lNewXPosition > lStart And lNewXPosition < lEnd) Then
                    If (System.Math.Abs(lStart - lNewXPosition) > lBorderSize And _
                        System.Math.Abs(lEnd - lNewXPosition) > lBorderSize) Then step1 = True  'collide
                ElseIf (lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0) > lStart And _
                        lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0) < lEnd) Then
                    If (System.Math.Abs(lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0) - lStart) > lBorderSize And _
                        System.Math.Abs(lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0) - lEnd) > lBorderSize) Then step1 = True 'collide
                ElseIf (lNewXPosition < lStart And (lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0)) > lEnd) Then         'container is larger than old Container
                    If (System.Math.Abs(lNewXPosition - lStart) > lBorderSize And _
                        System.Math.Abs(lNewXPosition + System.Math.Round(oMatRelation.GetTotalLength, 0) - lEnd) > lBorderSize) Then step1 = True 'collide
                End If
                '2. check y-values
                lStart = oMatRel.pGeometry.Y : lEnd = CInt(oMatRel.pGeometry.Y + System.Math.Round(oMatRel.GetTotalWidth, 0))       'container in container area
                If (lNewYPosition > lStart And lNewYPosition < lEnd) Then
                    If (System.Math.Abs(lNewYPosition - lStart) > lBorderSize And _
                        System.Math.Abs(lNewYPosition - lEnd) > lBorderSize) Then step2 = True  'collide
                ElseIf (lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0) > lStart And _
                        lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0) < lEnd) Then
                    If (System.Math.Abs(lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0) - lStart) > lBorderSize And _
                        System.Math.Abs(lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0) - lEnd) > lBorderSize) Then step2 = True 'collide
                ElseIf (lNewYPosition < lStart And (lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0)) > lEnd) Then         'container is larger than old Container
                    If (System.Math.Abs(lNewYPosition - lStart) > lBorderSize And _
                        System.Math.Abs(lNewYPosition + System.Math.Round(oMatRelation.GetTotalWidth, 0) - lEnd) > lBorderSize) Then step2 = True 'collide
                End If
                ' A collision needs overlap on both axes.
                If step1 And step2 Then Return True
            End If
        Next
        Return False
    End Function

    '''<summary>This method gets the position of the next fix container in a container area.</summary>
    '''<param name="lStartPos">The left start position of the container.</param>
    '''<param name="oMatRelation">The material relation to use.</param>
    '''<returns>The new free position.</returns>
    Public Function GetNextFixContainerPos(ByRef lStartPos As Integer, ByRef oMatRelation As CD_MaterialRelation) As Integer
        Dim lContainingPos As Integer
        Dim lStartX As Integer      'Original-X-Position bewahren

        ' emulate calculation with given start position
        lStartX = oMatRelation.pGeometry.X
        ' The start position is applied only temporarily. The original X is restored below, so
        ' this call leaves the relation unchanged.
        oMatRelation.pGeometry.X = lStartPos

        ' find next position
        Me.SetContainerInsertPositionBehindLockedAreas(oMatRelation, 1)

        ' get next position after locked area and fix positions
        lContainingPos = oMatRelation.pGeometry.X
        oMatRelation.pGeometry.X = lStartX

        ' select the greater of both as the next ideal position
        If lStartPos < lContainingPos Then
            Return lContainingPos
        Else
            Return lStartPos
        End If
    End Function

    '''<summary>Calculate the new (minimal) positions for all decided containers</summary>
    '''<remarks></remarks>
    Public Sub CalcFixContainerPositions(Optional ByRef lLockedFromStationNumber As Integer = -1)

        Dim bContainerPosOK As Boolean
        Dim bPrevAreaShelfHasLockedArea As Boolean
        Dim bNextAreaShelfHasLockedArea As Boolean
        Dim bIsLastShelf As Boolean

        Dim lActLeft As Integer
        Dim lLeft As Integer

        Dim lDefaultStationLength As Integer
        Dim lShelfNumber As Integer
        Dim lLoop As Integer
        Dim lLevels As Integer
        Dim lForIndex As Integer

        Dim bOKHintReturn As Boolean
        Dim lNewFixPos As Integer

        Dim oMatRelation As CD_MaterialRelation     'Material-Relation
        Dim oNextContainerArea As CD_ContainerArea = Nothing  'Container-Area
        Dim oNextMatRelation As CD_MaterialRelation
        Dim oNextStation As CD_Station
        Dim oMatRelColl As CD_MaterialRelationColl
        Dim lLastFixEndPosition As Integer
        Dim oTempWF As CD_Station
        Dim bTempBool As Boolean
        Dim oTempContainerArea As CD_ContainerArea

        Dim bMoreThanOneContainerInStation As Boolean

        Dim lNumberOfAreaLengths As Integer
        Dim iMax As Integer
        Dim i As Int16
        Dim bTempBoolCalced As Boolean

        Dim oMatRelOptimized As CD_MaterialRelation
        Dim MatRelSortedList As Generic.SortedList(Of Double, CD_ContainerArea)
        Dim iLockedAreaStartPosition As Integer

        ' With advanced material planning this method does nothing.
        If oFeature.IsAdvMatPlan Then
        Else
            If oCBalancing.bIsRunning Then
                'Following lines are based on the assumption, that all BIW parts are occuppied by a fixed shelf. 
                'If not, the optimization will result in wrong positions!
                If oCBalancing.bFixedShelvesExisting = False Then Exit Sub
            End If
            ' The loop runs once and ends at Exit Do. Only Continue Do after a resort starts
            ' another pass.
            Do
                lForIndex = 1                                             'hier wird der Startwert gesetzt
                ' lLeft only grows inside the pass. A container lying further right raises it to
                ' that container's X.
                lLeft = Me.GetStartPosition                               'fixen startpunkt bewahren, um erste reihe beim fixen ausrichten nicht zu verunstalten
                lDefaultStationLength = oCDAta.oCSettings.oProject.DefaultStationLength

                '************************************************************************
                'End of handling fix container?
                If IsSomething(Me.GetPreviousContainerArea) Then
                    ' When the previous area's fix containers reach past its end and the passed
                    ' number equals this station's sequence number, this area takes over the
                    ' previous area's last fix container and starts its fix positions at 0.
                    If Me.GetPreviousContainerArea.GetLastFixEndPosition > lDefaultStationLength And lLockedFromStationNumber = Me.oStation.lRetrieveSeqNumber Then
                        Me.GetPreviousContainerArea.GetLastFixShelfOrContainer.oContainerArea = Me
                        Me.lStartFixPosition = 0
                    End If
                End If
                '************************************************************************

                '************************************************************************
                'Loop all container to calculate new positions
                While lForIndex <= Me.collMatRelation.Count And lForIndex > 0

                    bContainerPosOK = True

                    'Get next container in container area
                    oMatRelation = m_collMatRelation(lForIndex)

                    If Not oMatRelation.bIsInShelf And oMatRelation.bIsVisibleInContainerArea Then

                        'Find out, if this container has a locked area behind:
                        '   - as a last container in the container area?
                        '   - as a container with a locked area in the container area
                        bNextAreaShelfHasLockedArea = False

                        If oMatRelation.pGeometry.X > lLeft Then lLeft = oMatRelation.pGeometry.X

                        'Get the next container
                        If lForIndex < Me.collMatRelation.Count Then
                            oNextMatRelation = m_collMatRelation(lForIndex + 1)
                            If oNextMatRelation.bIsLockedArea Then
                                bNextAreaShelfHasLockedArea = True
                            End If
                        Else
                            If IsSomething(Me.GetNextContainerArea) Then
                                If Me.GetNextContainerArea.collMatRelation.Count > 0 Then
                                    oNextMatRelation = Me.GetNextContainerArea.collMatRelation(1)
                                    If oNextMatRelation.bIsLockedArea Then
                                        bNextAreaShelfHasLockedArea = True
                                    End If
                                Else
                                    oNextMatRelation = Nothing
                                End If
                            Else
                                oNextMatRelation = Nothing
                            End If
                        End If

                        If oMatRelation.bIsLockedArea Then 'It is the locked area so set left to end of lock area
                            ' A locked-area entry moves the running position to the end of the
                            ' locked area.
                            lLeft = oMatRelation.oLockedArea.lEnd
                        ElseIf oMatRelation.bFixPos And Not oMatRelation.bIsInShelf Then
                            lLeft = GetNextFixContainerPos(lLeft, oMatRelation)
                            ' Fix containers are only moved to the right. One already lying
                            ' further right keeps its X, and lLeft continues from its end.
                            If oMatRelation.pGeometry.X <= lLeft Then
                                oMatRelation.pGeometry.X = lLeft

                                ' Zero-length entries are never pushed on to the next station.
                                ' Rounding to 5 decimals treats a tiny float length as zero.
                                ' Without this, a zero-length container at or past the station end
                                ' would be moved again on every pass.
                                If lLeft >= lDefaultStationLength And System.Math.Round(oMatRelation.GetTotalLength, 5) > 0 Then
                                    'What happens if the container is to long and it can not be placed in the next container?
                                    'To avoid an infinite loop move this container to the next station.
                                    bContainerPosOK = False
                                    If oNextContainerArea Is Nothing Then
                                        'create a new container area
                                        If Not oStation.HasFollowingStation Then
                                            'if enhanced material planning: When inserting a station that's too short for the container (theoretically limitation of station length is meaningless here, 
                                            'practically it's the avoidance of a tight loop) -> go to next station
                                            If oFeature.IsPMS Then
                                                'PMS:: If enhanced material planning don't insert a new station, because that's not allowed here.
                                                oMatRelation.oContainerArea = Nothing
                                                oMatRelColl = New CD_MaterialRelationColl
                                                oMatRelColl.AddReference(oMatRelation, False, False)
                                                SkipMaterialPlanning(oMatRelColl)
                                                Exit Sub
                                            Else
                                                ' Appends a station so the overflowing container has
                                                ' a following area to go to.
                                                oTempWF = Me.oStation.oLine().InsertStation("", "", Nothing, -1, True, False, False)
                                                oCViewController.Submit(oTempWF, enumHint.H_INSERT)
                                            End If
                                        End If
                                        oNextContainerArea = Me.GetNextContainerArea
                                    End If
                                    Me.RemoveContainer(oMatRelation.sOID, False, False)
                                    ' Rebases the position into the next area. Example: station
                                    ' length 1000 and lLeft 1050 give a start search at 50, which
                                    ' is then pushed behind that area's locked areas.
                                    oMatRelation.pGeometry.X = oNextContainerArea.GetNextFixContainerPos(lLeft - lDefaultStationLength, oMatRelation)
                                    oMatRelation.sStationOID = oNextContainerArea.oStation.sOID
                                    oMatRelation.oContainerArea = oNextContainerArea

                                    ' A shelf takes all of its level entries along. The index is
                                    ' lowered by one for each entry removed from this collection.
                                    If oMatRelation.bIsShelf Then
                                        For lShelfNumber = 1 To (oMatRelation.oShelf.lNumberOfLevels)
                                            For Each oNextMatRelation In oMatRelation.oShelf(lShelfNumber)
                                                Me.collMatRelation.Remove(oNextMatRelation.sOID)
                                                oNextMatRelation.sStationOID = oNextContainerArea.oStation.sOID
                                                oNextMatRelation.oContainerArea = oNextContainerArea
                                                lForIndex = lForIndex - 1
                                            Next
                                        Next lShelfNumber
                                    End If

                                    oNextContainerArea.CalcFixContainerPositions(-1)
                                    oNextContainerArea.CalcContainerPositions(False, Nothing)
                                    oCViewController.Submit(oNextContainerArea, enumHint.H_UPDATE)
                                    bMoreThanOneContainerInStation = CBool(IIf(Me.GetLastFixEndPosition > lDefaultStationLength, False, True))
                                End If

                                If lForIndex < m_collMatRelation.Count And lForIndex > 0 Then
                                    oNextMatRelation = m_collMatRelation.Item(lForIndex + 1)
                                    ' If lLeft already passes the end of the following entry, the
                                    ' collection order no longer matches the positions. The
                                    ' collection is resorted and the whole pass restarts from the
                                    ' first entry.
                                    If lLeft >= oNextMatRelation.pGeometry.X + oNextMatRelation.GetTotalLength And _
                                    oNextMatRelation.GetTotalLength > 0 Then
                                        m_collMatRelation.Resort()
                                        Continue Do
                                    End If
                                End If
                                lLeft = CInt(lLeft + oMatRelation.GetTotalLength)
                            Else
                                lLeft = CInt(oMatRelation.pGeometry.X + oMatRelation.GetTotalLength)
                            End If
                        End If
                    End If

                    'Increment counter
                    If bContainerPosOK Then
                        lForIndex = lForIndex + 1
                    End If

                    'Contaienr position calced
                End While
                '************************************************************************

                'Multiple shelf or container in the container area

                oMatRelation = Me.GetLastFixShelfOrContainer

                'Get last end position of the last fix container
                lLastFixEndPosition = Me.GetLastFixEndPosition

                If lLastFixEndPosition > lDefaultStationLength Then
                    ' Number of following areas reached by the overflow. Example: station length
                    ' 1000 and last fix end 2300 give Ceiling(1.3) = 2. The rounding to 5 decimals
                    ' keeps an exact 2000 at 1.0, so it does not round up to 2.
                    iMax = CType(Math.Ceiling(Math.Round((lLastFixEndPosition - lDefaultStationLength) / lDefaultStationLength, 5)), Integer)
                    oTempContainerArea = Me.GetNextContainerArea
                    For i = 1 To iMax
                        If IsSomething(oTempContainerArea) Then
                            ' An area completely covered by the overflow gets its fix start at the
                            ' station length. The last reached area gets the remainder. Example:
                            ' end 2300 gives 1000 for the first following area and 300 for the
                            ' second.
                            If lLastFixEndPosition - (i + 1) * lDefaultStationLength > 0 Then
                                oTempContainerArea.lStartFixPosition = lDefaultStationLength
                                ' A floating start lying behind the new fix start is reset to 0.
                                If oTempContainerArea.lStartFixPosition < oTempContainerArea.lStartFloatingPosition Then 'containers float over start of the region 
                                    oTempContainerArea.lStartFloatingPosition = 0
                                End If
                                ' Passes this station's sequence number so the called area can
                                ' take over the last fix container, as checked at the start of
                                ' that call.
                                oTempContainerArea.CalcFixContainerPositions(Me.oStation.lRetrieveSeqNumber)
                                oTempContainerArea.CalcContainerPositions(False, Nothing)
                                oCViewController.Submit(oTempContainerArea, enumHint.H_UPDATE)
                                oTempContainerArea = oTempContainerArea.GetNextContainerArea
                            Else
                                oTempContainerArea.lStartFixPosition = lLastFixEndPosition - i * lDefaultStationLength
                                If oTempContainerArea.lStartFixPosition < oTempContainerArea.lStartFloatingPosition Then 'containers float over start of the region 
                                    oTempContainerArea.lStartFloatingPosition = 0
                                End If
                                oTempContainerArea.CalcFixContainerPositions(Me.oStation.lRetrieveSeqNumber)
                                oTempContainerArea.CalcContainerPositions(False, Nothing)
                                oCViewController.Submit(oTempContainerArea, enumHint.H_UPDATE)
                            End If
                        End If
                    Next i
                Else
                    If lLockedFromStationNumber > 0 Then
                        If Not Me.GetPreviousContainerArea Is Nothing AndAlso Me.GetPreviousContainerArea.GetLastFixEndPosition > lDefaultStationLength AndAlso lLockedFromStationNumber = Me.oStation.lRetrieveSeqNumber Then
                            Me.GetPreviousContainerArea.GetLastFixShelfOrContainer.oContainerArea = Me
                            Me.lStartFixPosition = 0
                        End If
                    Else
                        ' Without overflow, fix starts left over in following areas are cleared.
                        ' Fully covered areas (start >= station length) are cleared and the walk
                        ' goes on. The first partly covered area is cleared and ends the walk.
                        If Me.oStation.HasFollowingStation Then
                            oTempContainerArea = GetNextContainerArea()
                            Do While IsSomething(oTempContainerArea)
                                If oTempContainerArea.lStartFixPosition >= lDefaultStationLength Then
                                    oTempContainerArea.lStartFixPosition = 0
                                    oTempContainerArea.CalcContainerPositions(False, Nothing)
                                    oCViewController.Submit(oTempContainerArea, enumHint.H_UPDATE)
                                    oTempContainerArea = oTempContainerArea.GetNextContainerArea
                                ElseIf oTempContainerArea.lStartFixPosition > 0 Then
                                    oTempContainerArea.lStartFixPosition = 0
                                    oTempContainerArea.CalcContainerPositions(False, Nothing)
                                    oCViewController.Submit(oTempContainerArea, enumHint.H_UPDATE)
                                    oTempContainerArea = Nothing
                                Else
                                    oTempContainerArea = Nothing
                                End If
                            Loop
                        End If
                    End If
                End If

                '************************************************************************

                m_collMatRelation.Resort()
                Exit Do
            Loop
        End If
    End Sub
#End Region
End Class
