' Lays out the material containers of one station side in rows inside the container area, and
' detects whether the area's data or placement differs from the backup copy held by the data
' manager. CalcContainerPositionsNew collects the floating materials, from
' GetSortedFloatingContainerCollectionNew or from this area plus its outside corner. It reorders
' them and places them one at a time. Each one lands in an earlier row, the current row, a new
' row, or the outside corner, and then the outside corner recalculates its own positions.
' DataHasChanged and LayoutHasChanged compare against the backup station with the same side and a
' tolerance of 0.00001. The dirty flag lets a save in progress report a change once.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Lassalle.Flow

Partial Friend Class CD_ContainerArea
    Implements _CDDataObject

    ''' <summary>
    ''' The geometry object gets a back reference to this area before anything else is built. Only
    ''' creating the outside corner is covered by the error handler, which reports the failure and
    ''' leaves m_oOutsideCorner unset.
    ''' </summary>
    Public Sub New()
        pGeometry = New C_GeometryEx
        pGeometry.oObject = Me
        m_collMatRelation = New CD_MaterialRelationColl
        m_collDupMatRelation = New CD_MaterialRelationColl
        On Error GoTo errHandler
        m_oOutsidecorner = New CD_OutsideCorner
        Exit Sub
errHandler:
        gReportError("CD_MAterialArea::Initialize", Err.Number, Err.Description)
    End Sub

    ''' <summary>
    ''' A call with no argument marks the area dirty, and passing False clears the flag, as
    ''' DataHasChanged does once it has reported a change during a save.
    ''' </summary>
    Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
        m_bDirty = bSetValue
    End Sub

    Public Function IsDirty() As Boolean
        IsDirty = m_bDirty
    End Function

    ''' <summary>
    ''' Copies the identifying data and the owning station into the fields without validating it;
    ''' mvarsOIDReal is the id that the change checks test against the data manager's temporary ids.
    ''' </summary>
    Friend Sub SetData(ByRef oStation As CD_Station, ByVal eSide As enumSide, ByVal sName As String, ByVal sNumber As String, ByVal sOID As String, ByVal sOIDReal As String, ByVal dLockLength As Double, Optional ByRef bCloning As Boolean = False)
        Me.m_oStation = oStation
        Me.mvarsOID = sOID
        mvarsOIDReal = sOIDReal
        Me.m_eSide = eSide
        Me.m_sName = sName
        m_sNummer = sNumber
        Me.m_dLockLength = dLockLength
    End Sub

    ''' <summary>
    ''' Returns True as soon as any difference is found, checking from the cheapest case to the most
    ''' expensive, and False only when the backup holds a matching area for the same station and
    ''' side.
    ''' </summary>
    Public Function DataHasChanged() As Boolean
        Dim oCA As CD_ContainerArea
        Dim oData As CD_Data
        Dim sStatOID As String

        ' An area that still has a temporary id has never been stored, so it counts as changed
        ' without a comparison.
        If oCDataMan.IsTempID(mvarsOIDReal) Then
            DataHasChanged = True
            Exit Function
        End If
        sStatOID = Me.oStation.sOID
        ' Without a backup there is nothing to compare with, so everything is reported as changed.
        oData = oCDataMan.GetDataBackup()
        If IsNothing(oData) Then
            DataHasChanged = True
            Exit Function
        End If
        ' During a save the dirty flag forces one True result and is then cleared, so a second
        ' call in the same save falls through to the field comparison.
        If IsDirty And (oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_SAVE) Then
            DataHasChanged = True
            SetDirty(False)
            Exit Function
        End If

        ' The backup is looked up by the station's OID and then by this area's side; a station
        ' missing from the backup means the area is new.
        If oData.oLine.collStations.IsItem(sStatOID) Then
            oCA = oData.oLine.collStations.Item(sStatOID).oContainerArea(m_eSide)
            ' Lengths, widths and the overall lock length are compared with a tolerance of
            ' 0.00001, so rounding noise such as 100.000001 against 100.0 is not reported as a
            ' change.
            If (oCA.sName <> Me.sName) Or (oCA.eSide <> m_eSide) Or System.Math.Abs(oCA.pGeometry.Length - Me.pGeometry.Length) > 0.00001 Or System.Math.Abs(oCA.pGeometry.Width - Me.pGeometry.Width) > 0.00001 _
                Or (System.Math.Abs(oCA.GetOverallLockLength - Me.GetOverallLockLength) > 0.00001) Then
                DataHasChanged = True
                Exit Function
            Else
                ' The locked-area stream is compared only when the locked-areas feature is on, so
                ' with the feature off, edits to locked areas alone do not count.
                If oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
                    If oCA.GetLockedAreasStream <> Me.GetLockedAreasStream Then
                        DataHasChanged = True
                        Exit Function
                    End If
                End If
            End If
        Else
            DataHasChanged = True
            Exit Function
        End If
        DataHasChanged = False
    End Function


    ''' <summary>
    ''' Uses the same backup lookup as DataHasChanged but checks only placement: the real X, Y and Z
    ''' coordinates and then the nine transformation matrix values, each within 0.00001.
    ''' </summary>
    Public Function LayoutHasChanged() As Boolean
        Dim oDatabakUp As CD_Data
        Dim oPositioBackUp As C_GeometryEx
        Dim oPosition As C_GeometryEx
        Dim i As Integer

        If oCDataMan.IsTempID(mvarsOIDReal) Then
            LayoutHasChanged = True
            Exit Function
        End If

        oDatabakUp = oCDataMan.GetDataBackup()

        If IsNothing(oDatabakUp) Then
            LayoutHasChanged = True
            Exit Function
        End If

        ' A station that is not in the backup, like a temporary id or a missing backup, counts as
        ' a layout change.
        If oDatabakUp.oLine.collStations.IsItem(m_oStation.sOID) Then

            oPositioBackUp = oDatabakUp.oLine.collStations.Item(m_oStation.sOID).oContainerArea(m_eSide).pGeometry
            oPosition = Me.pGeometry

            If (System.Math.Abs(oPositioBackUp.RealX - oPosition.RealX) > 0.00001) Or (System.Math.Abs(oPositioBackUp.RealY - oPosition.RealY) > 0.00001) Or (System.Math.Abs(oPositioBackUp.RealZ - oPosition.RealZ) > 0.00001) Then
                LayoutHasChanged = True
                Exit Function
            Else
                ' Indices 0 to 8 of GetTransformationMatrixValue are compared one by one, and the
                ' first value that differs ends the loop with True.
                For i = 0 To 8
                    If System.Math.Abs(oPositioBackUp.GetTransformationMatrixValue(i) - oPosition.GetTransformationMatrixValue(i)) > 0.00001 Then
                        LayoutHasChanged = True
                        Exit Function
                    End If
                Next
            End If
        Else
            LayoutHasChanged = True
            Exit Function
        End If
        LayoutHasChanged = False
    End Function

    ''' <summary>
    ''' The getter returns the stored point, while the setter copies only X and Y into the existing
    ''' field, so any other members of the stored point keep their old values.
    ''' </summary>
    Public Property NodeInitialPosition() As typeLPoint
        Get
            NodeInitialPosition = m_NodeInitialPosition
        End Get
        Set(ByVal Value As typeLPoint)
            m_NodeInitialPosition.X = Value.X
            m_NodeInitialPosition.Y = Value.Y
        End Set
    End Property

    ''' <summary>
    ''' The result is True whenever the method completes. Materials that cannot be placed are moved
    ''' to this area's outside corner rather than reported as failures. Positions are integers, and
    ''' the station length from the project settings is the X limit of every row.
    ''' </summary>
    Public Function CalcContainerPositionsNew(Optional ByRef bCalcOnly As Boolean = False, Optional ByRef listContainersAreasForRecalc As SortedList(Of Double, CD_ContainerArea) = Nothing, Optional ByVal bAddDirectlyToOC As Boolean = False, Optional ByVal bConsiderOCContainers2 As Boolean = False, Optional ByVal bKeepLOngContainers As Boolean = False, Optional ByVal bRecalcAllMatArea As Boolean = False) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim bRet As Boolean
        Dim oMatRelation As CD_MaterialRelation
        Dim lXStartPosition As Integer
        Dim lContainersInRow As New CD_MaterialRelationColl
        Dim lNextYPos As Integer
        Dim lYHandlingPos As Integer
        Dim lTotalWidthOfLongestMat As Integer
        Dim oMatContInRowOld As CD_MaterialRelation
        Dim oMatContInRowNew As CD_MaterialRelation = Nothing
        Dim lYNextContainerOffset As Integer
        Dim oShelfLevelColl As CD_MaterialRelationColl
        Dim oMatRelationShelf As CD_MaterialRelation
        Dim lRowIndex As Integer
        Dim lLevelIndex As Integer
        Dim lContLenTemp As Integer
        Dim dicContainerLength As New Dictionary(Of Integer, Integer)
        Dim colMatRelOfContainersInRows As New Dictionary(Of Integer, CD_MaterialRelation)
        Dim bDoListDepModif As Boolean
        Dim ocollMaterialRelationNewOfFloaters As CD_MaterialRelationColl
        Dim oMatRelationFloat As CD_MaterialRelation
        Dim lcount As Integer
        Dim lycord As Integer
        Dim oData As _CDDataObject
        Dim eHint As enumHint
        ' An empty list is created when none is passed, so the ByRef argument the caller gets back
        ' is never Nothing.
        If listContainersAreasForRecalc Is Nothing Then listContainersAreasForRecalc = New SortedList(Of Double, CD_ContainerArea)

        ' DefaultStationLength is the usable row length. Every fit test below compares a
        ' container's X plus its total length against it.
        lContLenTemp = oCDAta.oCSettings.oProject.DefaultStationLength

        ' In this mode the starting set is this area's own relations, with locked areas skipped
        ' and shelf entries replaced by their father relation from the global shelf collection.
        ' The outside corner's containers are added next.
        If bConsiderOCContainers2 Then
            ocollMaterialRelationNewOfFloaters = New CD_MaterialRelationColl
            For i = 1 To Me.collMatRelation.Count
                If Me.collMatRelation.Item(i).bIsLockedArea Then
                    'nothing to do
                ElseIf Me.collMatRelation.Item(i).bIsShelf Then
                    'don't try to move shelf contents
                    ocollMaterialRelationNewOfFloaters.AddReferenceAtEnd(oCDAta.collShelves.Item(collMatRelation(i).oShelf.sOID).oFatherMatRel)
                Else
                    'it's a normal material
                    ocollMaterialRelationNewOfFloaters.AddReferenceAtEnd(collMatRelation(i))

                End If
            Next
        Else
            ' Otherwise the set is built from the station's processes; bAddDirectlyToOC is passed
            ' as the main-variant-only flag of that method.
            ocollMaterialRelationNewOfFloaters = GetSortedFloatingContainerCollectionNew(bAddDirectlyToOC)
        End If


        ' Every relation taken over from the outside corner has its corner link cleared and is
        ' made visible, so the layout below can place it again from scratch.
        If bConsiderOCContainers2 Then
            'we should consider outside Container material for re-calculating the sequence
            oOutsideCorner.GetAllContainersSequentially(ocollMaterialRelationNewOfFloaters)
            'if user changed the order of the materials we reset all outside corners

            For Each oMatRelation In oOutsideCorner.collMatRelation
                ' For a shelf, the relation is swapped for the shelf's father relation, and the
                ' corner link of every container on every level is cleared as well.
                If oMatRelation.bIsShelf Then
                    'the shelf itself is not in the OC but the contents!
                    oMatRelation = oCDAta.collShelves.Item(oMatRelation.oShelf.sOID).oFatherMatRel

                    For j = 1 To oMatRelation.oShelf.lNumberOfLevels
                        For Each oMatRelationShelf In oMatRelation.oShelf.collMatRelation(j)
                            oMatRelationShelf.oOutsideCorner = Nothing
                        Next
                    Next
                End If

                ' This runs for shelf and normal relations alike, after a shelf has been swapped
                ' for its father relation.
                oMatRelation.oOutsideCorner = Nothing
                oMatRelation.bContainerIsVisible = True
            Next
        End If


        'reorder the containers according to their x - coordinate (ascending)
        ocollMaterialRelationNewOfFloaters = ArrangeContInProcSeq(ocollMaterialRelationNewOfFloaters)

        ' A full recalculation starts rows at X = 0. Otherwise rows start at GetStartPositionNew,
        ' which leaves room before the first container.
        If bRecalcAllMatArea Then
            lXStartPosition = 0
        Else
            lXStartPosition = GetStartPositionNew() ' To include the workpiece
        End If

        ' lcount is the index of the row being filled, and lNextYPos is the X cursor in that row
        ' despite its name. lycord keeps the cursor value from before the current container so
        ' that a rejected container can give the space back.
        lcount = 0
        lNextYPos = lXStartPosition
        lycord = lXStartPosition
        Do Until ocollMaterialRelationNewOfFloaters.Count <= 0

            'The condition in the do loop is set to exist only when no containers are left in the collection, so the first container is picked out everytime from the collection whether it is part of a row or not. When is a container part of a row?
            ' 1. It's the first item, moreover every first item of every new row.
            ' 2. If it's x or Y coordinated are smaller than the previous one. 
            oMatRelation = ocollMaterialRelationNewOfFloaters.Item(1)
            ' Removing item 1 on each pass makes the collection a queue, so every material is
            ' handled exactly once and the loop ends when the queue is empty.
            ocollMaterialRelationNewOfFloaters.Remove(1)

            ' The material's size is recalculated before any length or width is read, because
            ' every fit test below depends on GetTotalLength and GetTotalWidth.
            oMatRelation.RecalcMaterialAreaSize()


            If oMatRelation.bIsInShelf = True Then
                'NOP in shelf
            Else
                ' bDoListDepModif marks a container longer than the station that is kept because
                ' bKeepLOngContainers is set and it already belongs to a container area; it
                ' relaxes the end-of-row test below.
                bDoListDepModif = False
                If oMatRelation.GetTotalLength > lContLenTemp Then
                    ' A long container with bKeepLOngContainers set but no container area falls
                    ' through with the flag still False, so it is placed only if it passes the
                    ' normal length test.
                    If bKeepLOngContainers And Not oMatRelation.oContainerArea Is Nothing Then
                        'don't change the container
                        bDoListDepModif = True
                    ElseIf Not bKeepLOngContainers Then
                        'container is to long
                        oMatRelation.oOutsideCorner = Me.oOutsideCorner
                        oMatRelation.oContainerArea = Nothing
                        GoTo nextCont
                    End If
                End If

                ' Gap filling runs first: each finished row, that is each row index below lcount
                ' that has a recorded last container, is tried in order before the current row.
                bRet = False
                For lRowIndex = 0 To lcount

                    If colMatRelOfContainersInRows.ContainsKey(lRowIndex) And lRowIndex < lcount Then

                        oMatRelationFloat = colMatRelOfContainersInRows.Item(lRowIndex)

                        ' The container fits the row only if its length is strictly less than the
                        ' space left after that row's last container. For example, with a station
                        ' length of 1000 and a last container at X = 600 with length 200, the
                        ' space left is 200, so a length of 150 fits and a length of 200 does not.
                        If oMatRelation.GetTotalLength() < lContLenTemp - (oMatRelationFloat.pGeometry.X + oMatRelationFloat.GetTotalLength) Then

                            ' dicContainerLength holds the Y boundary recorded when the next row
                            ' was opened, so only containers narrower than that boundary can go
                            ' into the earlier row.
                            If oMatRelation.GetTotalWidth() < dicContainerLength.Item(lRowIndex) Then

                                ' Row 0 is anchored at Y offset 0, and any later row at the
                                ' boundary recorded for the row before it.
                                If lRowIndex = 0 Then
                                    bRet = oMatRelation.ResetYCoordinateNew(lRowIndex, eSide, 0, Me)
                                Else
                                    bRet = oMatRelation.ResetYCoordinateNew(lRowIndex, eSide, dicContainerLength.Item(lRowIndex - 1), Me)
                                End If

                                If bRet Then
                                    ' The container is placed directly after the row's last
                                    ' container. If it then hits a locked area, Continue For moves
                                    ' on to the next row and leaves this X value set.
                                    oMatRelation.pGeometry.X = oMatRelationFloat.pGeometry.X + oMatRelationFloat.GetTotalLength
                                    'if the container is overlapping the Lockedarea we'll try to add it in another row
                                    If IsMatRelnCollidinWithLockedAreas(oMatRelation, oMatRelation.pGeometry.X) Then
                                        Continue For
                                    ElseIf oMatRelation.GetTotalLength > lContLenTemp Then
                                        If IsMatRelnCollidinWithLockedAreasInOtherCA(oMatRelation) Then
                                            oMatRelation.oContainerArea = Nothing
                                            oMatRelation.oOutsideCorner = Me.oOutsideCorner
                                            GoTo nextcont2
                                        End If
                                    End If
                                    ' Once accepted, the relation belongs to this area and loses
                                    ' its outside corner link.
                                    oMatRelation.oContainerArea = Me
                                    oMatRelation.oOutsideCorner = Nothing
                                    ' A material that was hidden from the area is made visible,
                                    ' and if the balancing view has no screen object for it, an
                                    ' insert is submitted to the view controller; the relation
                                    ' reference is then read back from oData.
                                    If Not oMatRelation.bIsVisibleInContainerArea Then
                                        oMatRelation.bContainerIsVisible = True
                                        Dim oso1 As CV_ScreenObject
                                        oso1 = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID)
                                        If oso1 Is Nothing Then
                                            eHint = enumHint.H_INSERT
                                            oData = oMatRelation
                                            oCViewController.Submit(oData, eHint)
                                            oMatRelation = oData
                                        End If

                                    End If
                                    ' The accepted container becomes the row's new last container,
                                    ' so the next gap fill in this row starts after it.
                                    colMatRelOfContainersInRows.Item(lRowIndex) = oMatRelation
                                    GoTo nextCont
                                End If
                            End If
                        End If
                    End If
                Next
                ' Placing in the current row: the cursor is saved so that the exits to the outside
                ' corner can restore it and let the next material use the same space.
                lycord = lNextYPos
                Do
                    ' Each pass of this loop restarts at the current cursor value, so after a jump
                    ' to nextMovedlX the retry uses whatever value lNextYPos has after the
                    ' collision check.
                    oMatRelation.pGeometry.X = lNextYPos

                    ' Without the new locked-area handling, collisions are checked before the Y
                    ' coordinate is set. With it, they are checked further down, after
                    ' ResetYCoordinateNew.
                    If Not oFeature.IsNewLockedArea Then

                        If IsMatRelnCollidinWithLockedAreas(oMatRelation, lNextYPos) Then

                            GoTo nextMovedlX
                        ElseIf oMatRelation.GetTotalLength > lContLenTemp Then

                            If IsMatRelnCollidinWithLockedAreasInOtherCA(oMatRelation) Then
                                oMatRelation.oContainerArea = Nothing
                                oMatRelation.oOutsideCorner = Me.oOutsideCorner
                                GoTo nextCont
                            End If
                        End If
                    End If
                    ' If this is not a first row material container ... Find the possible X coord for the new container
                    'When the container is thought to be last continer of the same row then also go inside the loop
                    If (bDoListDepModif And oMatRelation.pGeometry.X < lContLenTemp) Or (oMatRelation.pGeometry.X < lContLenTemp And oMatRelation.pGeometry.X + oMatRelation.GetTotalLength <= lContLenTemp) Then

                        ' The old position
                        If oMatRelation.ResetYCoordinateNew(lcount, eSide, lYHandlingPos, Me) = False Then

                            oMatRelation.oOutsideCorner = Me.oOutsideCorner
                            oMatRelation.oContainerArea = Nothing
                            lNextYPos = lycord
                            GoTo nextCont

                        End If
                        ' With the new locked-area handling, the collision test runs only after
                        ' the Y position has been assigned by ResetYCoordinateNew.
                        If oFeature.IsNewLockedArea Then

                            If IsMatRelnCollidinWithLockedAreas(oMatRelation, lNextYPos) Then

                                GoTo nextMovedlX
                            ElseIf oMatRelation.GetTotalLength > lContLenTemp Then

                                If IsMatRelnCollidinWithLockedAreasInOtherCA(oMatRelation) Then
                                    oMatRelation.oContainerArea = Nothing
                                    oMatRelation.oOutsideCorner = Me.oOutsideCorner
                                    lNextYPos = lycord
                                    GoTo nextCont
                                End If
                            End If

                        End If
                        ' The current-row branch accepts the container and makes it visible in the
                        ' same way as the gap-filling path.
                        oMatRelation.oContainerArea = Me
                        oMatRelation.oOutsideCorner = Nothing

                        If Not oMatRelation.bIsVisibleInContainerArea Then
                            oMatRelation.bContainerIsVisible = True
                            Dim oSo As CV_ScreenObject
                            oSo = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID)
                            If oSo Is Nothing Then
                                eHint = enumHint.H_INSERT
                                oData = oMatRelation
                                oCViewController.Submit(oData, eHint)
                                oMatRelation = oData
                            End If

                        End If

                        ' The widest container in the row is tracked because it sets the Y offset
                        ' of the next row.
                        If lTotalWidthOfLongestMat < oMatRelation.GetTotalWidth Then
                            lTotalWidthOfLongestMat = oMatRelation.GetTotalWidth
                        End If
                        ' oMatContInRowNew is the last container placed in the current row; the
                        ' new-row offset is computed from it.
                        oMatContInRowNew = oMatRelation

                    ElseIf lcount < oCDAta.oCSettings.oBalancing.m_NoOfRows - 1 Then
                        ' When the current row has no room and more rows are allowed by the
                        ' balancing settings, a new row is opened at the Y offset from the
                        ' previous row's last container plus the widest width.
                        If eSide = modMain.enumSide.S_LEFT Then
                            If IsSomething(oMatContInRowNew) Then
                                ' On the left side Y is measured against the default material area
                                ' width. For example, with an area width of 800, a last container
                                ' at Y = 100 with width 150 and a widest width of 200, the offset
                                ' is 800 - 100 - 150 + 200 = 750.
                                lYNextContainerOffset = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - oMatContInRowNew.pGeometry.Y - oMatContInRowNew.GetTotalWidth + lTotalWidthOfLongestMat
                            End If
                        Else
                            If IsSomething(oMatContInRowNew) Then
                                ' On the right side the offset is the last container's Y plus the
                                ' widest width, for example 100 + 200 = 300.
                                lYNextContainerOffset = oMatContInRowNew.pGeometry.Y + lTotalWidthOfLongestMat
                            End If
                        End If

                        ' A failed Y reset sends the container to the outside corner and restores
                        ' the cursor, so the row count is not advanced for it.
                        If oMatRelation.ResetYCoordinateNew(lcount + 1, eSide, lYNextContainerOffset, Me) = False Then

                            oMatRelation.oOutsideCorner = Me.oOutsideCorner
                            oMatRelation.oContainerArea = Nothing
                            lNextYPos = lycord
                            GoTo nextCont
                        End If
                        ' Each new row starts again at the area's start position.
                        lNextYPos = lXStartPosition
nextYloop:
                        ' The label retries placement at the current cursor value whenever the
                        ' container hits a locked area.
                        oMatRelation.pGeometry.X = lNextYPos

                        If IsMatRelnCollidinWithLockedAreas(oMatRelation, lNextYPos) Then
                            GoTo nextYloop
                        End If
                        ' A container longer than the station that hits locked areas in another
                        ' area goes to the outside corner. The cursor is moved to the end of the
                        ' previous row's last container.
                        If oMatRelation.GetTotalLength > lContLenTemp Then

                            If IsMatRelnCollidinWithLockedAreasInOtherCA(oMatRelation) Then
                                oMatRelation.oContainerArea = Nothing
                                oMatRelation.oOutsideCorner = Me.oOutsideCorner
                                If IsSomething(oMatContInRowNew) Then
                                    If IsSomething(oMatContInRowNew) Then
                                        lNextYPos = oMatContInRowNew.pGeometry.X + oMatContInRowNew.GetTotalLength
                                    End If
                                End If
                                GoTo nextCont
                            End If
                        End If
                        'oMatContInRowNew points on the current container if the current container 
                        'is not in the same row. So updating yNextYposition
                        If eSide = modMain.enumSide.S_LEFT Then
                            If IsSomething(oMatContInRowNew) Then
                                lYHandlingPos = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - oMatContInRowNew.pGeometry.Y - oMatContInRowNew.GetTotalWidth + lTotalWidthOfLongestMat
                            End If
                        Else
                            If IsSomething(oMatContInRowNew) Then
                                lYHandlingPos = oMatContInRowNew.pGeometry.Y + lTotalWidthOfLongestMat
                            End If
                        End If

                        ' The row index is advanced only after the new row's Y boundary is known,
                        ' so that boundary can be filed under the finished row's index.
                        lcount = lcount + 1

                        ' This end-of-row test is strict (less than), while the current-row test
                        ' above allows a container to end exactly at the station length.
                        If oMatRelation.pGeometry.X < lContLenTemp And oMatRelation.pGeometry.X + oMatRelation.GetTotalLength < lContLenTemp Then

                            ' The widest width is reset to the first container's width, because it
                            ' starts the new row.
                            lTotalWidthOfLongestMat = oMatRelation.GetTotalWidth

                            ' The finished row's last container and its Y boundary are stored
                            ' under index lcount - 1; gap filling later reads them from the two
                            ' dictionaries.
                            If Not oMatContInRowNew Is Nothing Then
                                dicContainerLength.Add(lcount - 1, lYHandlingPos)
                                colMatRelOfContainersInRows.Add(lcount - 1, oMatContInRowNew)
                            End If

                            oMatRelation.oContainerArea = Me
                            oMatRelation.oOutsideCorner = Nothing

                            If Not oMatRelation.bIsVisibleInContainerArea Then
                                oMatRelation.bContainerIsVisible = True
                                Dim oSo As CV_ScreenObject
                                oSo = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID)
                                If oSo Is Nothing Then
                                    eHint = enumHint.H_INSERT
                                    oData = oMatRelation
                                    oCViewController.Submit(oData, eHint)
                                    oMatRelation = oData
                                End If
                            End If
                            oMatContInRowNew = oMatRelation
                        Else
                            ' If even the new row cannot hold the container, the Do loop runs
                            ' again with the row index already advanced.
                            GoTo nextMovedlX
                        End If

                        'For the cases when the container is bigger than the station length. LockedArea check is not required
                        'for them.
                    Else

                        ' When no row is left, the container goes to the outside corner.
                        oMatRelation.oContainerArea = Nothing
                        oMatRelation.oOutsideCorner = Me.oOutsideCorner
                        GoTo nextCont
                    End If
                    ' Reaching this line means the container was accepted, so the retry loop ends.
                    Exit Do
nextMovedlX:
                Loop
                'For the Shelf we have to set the whole Shelf (all containers) in one row
                If oMatRelation.bIsShelf Then
                    ' Every container on every shelf level is assigned to this area together with
                    ' its shelf and taken out of the outside corner.
                    For lLevelIndex = 1 To oMatRelation.oShelf.lNumberOfLevels
                        oShelfLevelColl = oMatRelation.oShelf.collMatRelation(lLevelIndex)
                        For Each oMatContInRowOld In oShelfLevelColl
                            oMatContInRowOld.oContainerArea = Me
                            oMatContInRowOld.oOutsideCorner = Nothing
                        Next
                    Next
                End If
                ' The cursor moves to the end of the placed container, so the next container in
                ' the same row starts right after it.
                lNextYPos = oMatRelation.pGeometry.X + oMatRelation.GetTotalLength
            End If

nextCont:

nextCont2:

        Loop


        ' After all materials are assigned, the outside corner lays out the containers it has
        ' received in this run.
        Call oOutsideCorner.CalcContainerPositions(False)


        CalcContainerPositionsNew = True

    End Function


    ''' <summary>
    ''' Builds the placement order in three groups: first this area's own visible relations that are
    ''' not in a shelf and do not come from the station's processes, then shelves from those
    ''' processes, then their containers. Process relations that are neither shelves nor containers
    ''' are left out.
    ''' </summary>
    Public Function GetSortedFloatingContainerCollectionNew(Optional ByRef bCalForMainVariantOnly As Boolean = False) As CD_MaterialRelationColl
        Dim oProcessColl As New CD_ProcessColl
        Dim oContainerColl As New CD_MaterialRelationColl
        Dim oContainerCollSorted As New CD_MaterialRelationColl
        Dim oMatRel As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oProcessWorkplace As CDR_ProcessWorkplace
        Dim oRelPWList As CD_RelPWList
        Dim oWorkplace As CD_Workplace
        ' Processes are found through the station's workplaces, their relation lists and their
        ' process-workplace links. Each process is taken at most once, because it is checked by
        ' OID.
        For Each oWorkplace In oStation.collWorkPlace
            For Each oRelPWList In oWorkplace.colRelRWList
                For Each oProcessWorkplace In oRelPWList.colProcessWorkplace
                    If oProcessWorkplace.oProcess.HasMaterial Then
                        ' With the main-variant flag set, processes of variants other than the
                        ' main one are skipped.
                        If bCalForMainVariantOnly And Not oProcessWorkplace.oProcess.oProductVariant.bMainVariant Then
                            'for the main variant only we check if we are calculating main variant
                            'only. As there is no Is main flag for the workobjects we do this way.
                        Else
                            For Each oMatRel In oProcessWorkplace.oProcess.oContainerBunch.collMaterialRelation
                                If oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea Then
                                    ' A process is kept only if it has at least one visible
                                    ' material on this area's side.
                                    If Not oProcessColl.IsItem(oProcessWorkplace.oProcess.sOID) Then
                                        oProcessColl.AddReference(oProcessWorkplace.oProcess)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next
        'per process
        For Each oProcess In oProcessColl
            ' Materials that sit in a shelf or already belong to an outside corner are not
            ' included, so the caller never moves them.
            For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
                If oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea And Not oMatRel.bIsInShelf And Not IsSomething(oMatRel.oOutsideCorner) Then
                    oContainerColl.AddReferenceAtEnd(oMatRel)
                End If
            Next
        Next

        ' The area's own relations come first and keep their stored order.
        For Each oMatRel In collMatRelation
            If oMatRel.bIsInShelf = False And oMatRel.bIsVisibleInContainerArea And Not oContainerColl.IsItem(oMatRel.sOID) Then
                oContainerCollSorted.AddReferenceAtEnd(oMatRel)
            End If
        Next
        'add shelves to the sorted reference collection
        For Each oMatRel In oContainerColl
            ' Shelves are added before plain containers, so a whole shelf is placed before the
            ' containers from the same processes.
            If oMatRel.bIsShelf Then
                oContainerCollSorted.AddReferenceAtEnd(oMatRel)
            End If
        Next
        ' The OID check keeps a container from being added a second time.
        For Each oMatRel In oContainerColl
            If oMatRel.bIsContainer Then
                If Not oContainerCollSorted.IsItem(oMatRel.sOID) Then
                    oContainerCollSorted.AddReferenceAtEnd(oMatRel)
                End If
            End If
        Next
        ' The returned collection holds references to existing relations, not copies.
        GetSortedFloatingContainerCollectionNew = oContainerCollSorted
    End Function
End Class
