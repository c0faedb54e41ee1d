' Models one production line as an ordered collection of active stations, plus a second collection
' that keeps deleted stations so a deletion can later be made permanent. Inserting and deleting
' stations each pass through a re-entry flag and, when empty stations are not auto-deleted, a user
' confirmation if locked areas exist. They then hand the affected station's container start
' positions to its neighbour and recompute the position of that station and every station after
' it. Setting a new body direction recomputes workplace and container-bunch sides, may ask whether
' fixed or shelved parts bins move along, deletes shelves and re-places containers per side. The
' line is dirty if its own flag or any station's flag is set.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Imports VB = Microsoft.VisualBasic


Friend Class CD_Line
    Implements _CDDataObject
    ''' <summary>
    ''' Constant level reported for every line through _CDDataObject.rLevel.
    ''' </summary>
    Const m_rLevel As Single = 8
    ' get the database level of an object
    Private m_bJustDeleting As Boolean 'to prevent the single deletion of a workplace from recursivly calling DeleteStation... 3.4.02
    ''' <summary>
    ''' Set to True for the body of InsertStation; a nested InsertStation call while it is set
    ''' returns Nothing at once. It is reset before the max-stations error is raised and before the
    ''' early exit on an empty OID, so a failed insert does not block later ones.
    ''' </summary>
    Private m_bJustInserting As Boolean
    ''' <summary>
    ''' Returned by the _CDDataObject sOID member and copied unchanged by Clone; set only through
    ''' SetData.
    ''' </summary>
    Private mvarsOID As String 'local copy
    ''' <summary>
    ''' Set together with the OID by SetData or alone by SetOIDReal; GetWorkplaceFromRealOID
    ''' compares workplaces against values of this kind.
    ''' </summary>
    Private mvarsOIDReal As String
    Private mvarsName As String 'local copy
    ''' <summary>
    ''' Only the line's own flag; IsDirty also asks every station, so a clean flag here does not
    ''' mean the line is clean.
    ''' </summary>
    Private m_bDirty As Boolean
    Private mvardDefaultMaterialWidth As Double
    Private mvardDefaultStationWidth As Double
    Private mvardDefaultCycleTime As Double
    Private mvardDefaultStationLength As Double
    Private mvarm_collStations As CD_StationColl
    ''' <summary>
    ''' Stations removed by DeleteStation are kept here after Term() rather than discarded; a second
    ''' DeleteStation call with bPermanent drops them from here.
    ''' </summary>
    Private mvarm_collDeletedStations As CD_StationColl
    Private m_oCData As CD_Data
    ''' <summary>
    ''' Written only through the eBodyDirection setter, which runs its relayout only when the value
    ''' actually changes.
    ''' </summary>
    Private mvareBodyDirection As enumBodyDirection
    ''' <summary>
    ''' Geometry helper whose oObject points back at this line; the back reference is set in the
    ''' constructor.
    ''' </summary>
    Public pGeometry As C_GeometryEx

    Public Sub New()
        MyBase.New()
        ' Assigned through the properties; both station defaults start at 0, and the material
        ' width and cycle time keep their field defaults.
        dDefaultStationWidth = 0
        dDefaultStationLength = 0
        ' Both station collections exist from construction, so loops over them run over an empty
        ' list rather than Nothing until TearDown clears them.
        mvarm_collStations = New CD_StationColl
        mvarm_collDeletedStations = New CD_StationColl
        pGeometry = New C_GeometryEx
        pGeometry.oObject = Me
    End Sub

    ''' <summary>
    ''' Clone sets this to the new owning data object before anything else is copied.
    ''' </summary>
    Friend Property oCDataInLine() As CD_Data
        Get
            oCDataInLine = m_oCData
        End Get
        Set(ByVal Value As CD_Data)
            m_oCData = Value
        End Set
    End Property
    Friend Property sName() As String
        Get
            sName = mvarsName
        End Get
        Set(ByVal Value As String)
            mvarsName = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter replaces the whole active collection; the deleted-station collection has no
    ''' setter and can only be filled through its own members.
    ''' </summary>
    Public Property collStations() As CD_StationColl
        Get
            collStations = mvarm_collStations
        End Get
        Set(ByVal Value As CD_StationColl)
            mvarm_collStations = Value
        End Set
    End Property
    Public ReadOnly Property collDeletedStations() As CD_StationColl
        Get
            ' returns collection of Logical and Physical deleted Stations
            collDeletedStations = mvarm_collDeletedStations
        End Get
    End Property
    Public Property dDefaultStationLength() As Double
        Get
            dDefaultStationLength = mvardDefaultStationLength
        End Get
        Set(ByVal Value As Double)
            mvardDefaultStationLength = Value
        End Set
    End Property
    Public Property dDefaultStationWidth() As Double
        Get
            dDefaultStationWidth = mvardDefaultStationWidth
        End Get
        Set(ByVal Value As Double)
            mvardDefaultStationWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Swaps the settings' width and length when the body travels up or down. For example, with
    ''' body width 2000 and length 5000 and direction BD_UP the result is 5000; for any other
    ''' direction it is 2000.
    ''' </summary>
    Public ReadOnly Property lBodyWidthInDirection() As Integer
        Get
            lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
            If ((eBodyDirection = enumBodyDirection.BD_DOWN) Or (eBodyDirection = enumBodyDirection.BD_UP)) Then lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
        End Get
    End Property
    ''' <summary>
    ''' Mirror of lBodyWidthInDirection: it returns the settings' width instead of the length when
    ''' the direction is BD_UP or BD_DOWN.
    ''' </summary>
    Public ReadOnly Property lBodyLengthInDirection() As Integer
        Get
            lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
            If ((eBodyDirection = enumBodyDirection.BD_DOWN) Or (eBodyDirection = enumBodyDirection.BD_UP)) Then lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
        End Get
    End Property
    Public Property eBodyDirection() As enumBodyDirection
        Get
            eBodyDirection = mvareBodyDirection
        End Get
        Set(ByVal Value As enumBodyDirection)
            Dim oMatRel As CD_MaterialRelation
            Dim lContainerSide As enumSide
            Dim oCopyOfBaseforObstruction As typePoint
            Dim lObjects As Microsoft.VisualBasic.Collection
            Dim oCurrentStation As CD_Station
            Dim bMovedFixContainers As Boolean
            Dim lAnswer As MsgBoxResult
            Dim oWorkplace As CD_Workplace
            Dim bDeleteShelve As Boolean
            Dim o As Boolean
            Dim p As Boolean
            Dim collRemovedContainersLeft As New CD_MaterialRelationColl
            Dim collRemovedContainersRight As New CD_MaterialRelationColl
            Dim collRemovedContainersLeftOC As New CD_MaterialRelationColl
            Dim collRemovedContainersRightOC As New CD_MaterialRelationColl


            ' The new value is stored first, so the GetSide and CalcPosition calls below already
            ' work with the new direction.
            If mvareBodyDirection <> Value Then
                mvareBodyDirection = Value
                p = False
                o = False
                ' Both scans run before any prompt, so the user is only asked about cases that
                ' exist in the current layout.
                bMovedFixContainers = lFindFixPosContainer()
                bDeleteShelve = lFindFixPosContainerInShelf()

                ' p decides whether the fixed start positions are zeroed and whether loose
                ' containers get their position attributes reset in the second pass.
                If bMovedFixContainers Then
                    lAnswer = MsgBox(TT("One or more parts bins have a fixed position or a fixed side.") & vbCrLf & TT("Shall these parts bins be moved too?"), vbYesNo, TT("Change car body direction"))
                    Select Case lAnswer
                        Case vbYes
                            p = True
                        Case Else
                            p = False
                    End Select
                End If

                ' o decides whether lDeleteShelves removes the shelves and, outside the advanced
                ' material planning branch, whether restored containers follow their bunch side.
                ' With no shelved fixed bins but automatic shelf handling on, o becomes True
                ' without asking.
                If bDeleteShelve Then
                    lAnswer = MsgBox(TT("One or more parts bins are in a shelf.") & vbCrLf & TT("Shall these parts bins be moved too?"), vbYesNo, TT("Change car body direction"))
                    Select Case lAnswer
                        Case vbYes
                            o = True
                        Case Else
                            o = False
                    End Select
                ElseIf oGlobalSettings.bAutomaticShelfHandling Then
                    o = True
                End If
                ' First pass: recompute each station, then set every workplace's container side
                ' and copy it onto the container bunch of each related process.
                For Each oCurrentStation In collStations
                    oCurrentStation.CalcPosition(False, 0, False)
                    ' Workplaces that have a side are queued before those whose side is S_NOTHING.
                    ' When a process is related to several workplaces, the last assignment wins,
                    ' so this order decides the bunch side.
                    lObjects = New Microsoft.VisualBasic.Collection
                    For Each oWorkplace In oCurrentStation.collWorkPlace
                        If (oWorkplace.oWorkArea.GetSide(oCopyOfBaseforObstruction) <> enumSide.S_NOTHING) Then lObjects.Add(oWorkplace)
                    Next
                    For Each oWorkplace In oCurrentStation.collWorkPlace
                        If (oWorkplace.oWorkArea.GetSide(oCopyOfBaseforObstruction) = enumSide.S_NOTHING) Then lObjects.Add(oWorkplace)
                    Next
                    For Each oWorkplace In lObjects
                        oWorkplace.eContainerAreaSide = oWorkplace.oWorkArea.GetSide(oCopyOfBaseforObstruction)
                        lContainerSide = oWorkplace.eContainerAreaSide
                        For Each oCollRelRW As CD_RelPWList In oWorkplace.colRelRWList
                            For Each oRelated_RW As CDR_ProcessWorkplace In oCollRelRW.colProcessWorkplace
                                oRelated_RW.oProcess.oContainerBunch.eSide = lContainerSide
                            Next
                        Next
                    Next
                Next

                ' Second pass: when the layout is fixed, container handling is skipped, but the
                ' view is still told to update once per station.
                For Each oCurrentStation In collStations
                    If Not oCDAta.bFixLayout Then
                        ' Floating start positions always go back to 0; fixed ones only when the
                        ' user agreed to move fixed bins.
                        oCurrentStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = 0
                        oCurrentStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = 0
                        If p Then
                            oCurrentStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = 0
                            oCurrentStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = 0
                        End If
                        'moved to minimum position if not commanded by feature, 16.04.2008
                        lDeleteShelves(oCurrentStation, o)
                        'refill all fix material (not if commanded by features)

                        If p Then
                            ' Only free-standing containers, not those inside a shelf, have their
                            ' position attributes reset, on both sides and, with advanced material
                            ' planning, in both outside corners.
                            For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                                If (oMatRel.bIsContainer And Not oMatRel.bIsInShelf) Then
                                    oMatRel.ResetContainerPositionAttr(False)
                                End If
                            Next

                            For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                                If (oMatRel.bIsContainer And Not oMatRel.bIsInShelf) Then
                                    oMatRel.ResetContainerPositionAttr(False)
                                End If
                            Next
                            If oFeature.IsAdvMatPlan Then
                                For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                                    If (oMatRel.bIsContainer And Not oMatRel.bIsInShelf) Then
                                        oMatRel.ResetOCContainerPositionAttr(False)
                                    End If
                                Next
                                For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                                    If (oMatRel.bIsContainer And Not oMatRel.bIsInShelf) Then
                                        oMatRel.ResetOCContainerPositionAttr(False)
                                    End If
                                Next
                            End If
                        End If
                        ' With advanced material planning, every container in both areas and both
                        ' outside corners is removed and restored with the flag True, so each goes
                        ' to the side of its own bunch. Otherwise only floating containers are
                        ' removed and restored according to o.
                        If oFeature.IsAdvMatPlan Then '15.07.09, EL 1051
                            collRemovedContainersLeft = oCurrentStation.oContainerArea(enumSide.S_LEFT).RemoveContainers(enumContainerPosition.CP_ALL, True)
                            collRemovedContainersRight = oCurrentStation.oContainerArea(enumSide.S_RIGHT).RemoveContainers(enumContainerPosition.CP_ALL, True)
                            collRemovedContainersLeftOC = oCurrentStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.RemoveContainers(enumContainerPosition.CP_ALL, True)
                            collRemovedContainersRightOC = oCurrentStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.RemoveContainers(enumContainerPosition.CP_ALL, True)
                            lRestoreContainersSide(oCurrentStation, collRemovedContainersLeft, True, enumSide.S_LEFT)
                            lRestoreContainersSide(oCurrentStation, collRemovedContainersRight, True, enumSide.S_RIGHT)
                            lRestoreContainersSide(oCurrentStation, collRemovedContainersLeftOC, True, enumSide.S_LEFT)
                            lRestoreContainersSide(oCurrentStation, collRemovedContainersRightOC, True, enumSide.S_RIGHT)
                        Else
                            collRemovedContainersLeft = oCurrentStation.oContainerArea(enumSide.S_LEFT).RemoveContainers(enumContainerPosition.CP_FLOATING, True)

                            lRestoreContainersSide(oCurrentStation, collRemovedContainersLeft, o, enumSide.S_LEFT)

                            collRemovedContainersRight = oCurrentStation.oContainerArea(enumSide.S_RIGHT).RemoveContainers(enumContainerPosition.CP_FLOATING, True)

                            lRestoreContainersSide(oCurrentStation, collRemovedContainersRight, o, enumSide.S_RIGHT)
                        End If
                        ' add the the size of the corresponding outside corner (16.04.08)
                        oCurrentStation.CalcContainerPositions(True)

                    End If
                    ' The submit passes the data object rather than the station, and it runs once
                    ' for each station in the loop.
                    oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                Next

                ' With advanced material planning, containers are merged after the relayout
                ' according to the logistics planning mode. Area-level merges serve the
                ' same-material-area mode and a station-level merge serves the same-station mode;
                ' any other mode merges nothing, but outside-corner positions are still
                ' recalculated.
                If oFeature.IsAdvMatPlan Then
                    For Each oCurrentStation In collStations
                        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                            If oGlobalSettings.bAutomaticShelfHandling Then
                                oCurrentStation.oContainerArea(enumSide.S_LEFT).MergeContainers(True, True, False)
                                oCurrentStation.oContainerArea(enumSide.S_RIGHT).MergeContainers(True, True, False)
                            Else
                                oCurrentStation.oContainerArea(enumSide.S_LEFT).MergeContainers(True, False, False)
                                oCurrentStation.oContainerArea(enumSide.S_RIGHT).MergeContainers(True, False, False)
                            End If
                        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            If oGlobalSettings.bAutomaticShelfHandling Then
                                oCurrentStation.MergeContainers(False, True, False)
                            Else
                                oCurrentStation.MergeContainers(False, False, False)
                            End If
                        End If

                        oCurrentStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                        oCurrentStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)

                        ' is that necessary?
                    Next
                End If
            End If

        End Set
    End Property
    Public Property dDefaultMaterialWidth() As Double
        Get
            dDefaultMaterialWidth = mvardDefaultMaterialWidth
        End Get
        Set(ByVal Value As Double)
            mvardDefaultMaterialWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a deep copy bound to oNewFather: same OIDs, name and defaults, and clones of both
    ''' active and deleted stations, each cloned against the new line.
    ''' </summary>
    Friend Function Clone(ByRef oNewFather As CD_Data) As CD_Line
        Dim oNewLine As New CD_Line
        Dim oStation As CD_Station
        Dim oNewStation As CD_Station
        oNewLine.oCDataInLine = oNewFather
        oNewLine.SetData(mvarsOID, mvarsOIDReal, mvarsName)
        oNewLine.dDefaultMaterialWidth = mvardDefaultMaterialWidth
        oNewLine.dDefaultStationWidth = mvardDefaultStationWidth
        oNewLine.dDefaultStationLength = mvardDefaultStationLength
        ' The direction is set while the new line still has no stations, so the setter's scans and
        ' loops run over an empty list and only the value is stored; no prompt appears.
        oNewLine.eBodyDirection = eBodyDirection

        For Each oStation In mvarm_collStations
            oNewStation = oNewLine.collStations.AddReference(oStation.Clone(oNewLine, oNewFather, Nothing), -1)
        Next oStation
        For Each oStation In mvarm_collDeletedStations
            oNewLine.collDeletedStations.AddReference(oStation.Clone(oNewLine, oNewFather, Nothing), -1)
        Next oStation
        ' Copies the dirty flag. SetDirty(False) also clears the flags of the freshly cloned
        ' stations, while True sets only the line's own flag.
        oNewLine.SetDirty(m_bDirty)
        Clone = oNewLine
    End Function
    ''' <summary>
    ''' Returns True if at least one station was deleted, and returns False without looking at
    ''' stations when the global delete-empty-stations setting is off.
    ''' </summary>
    Public Function DeleteAllEmptyStations(Optional ByRef bDeleteLockedStations As Boolean = False) As Boolean
        Dim oStation As CD_Station
        Dim bAllWPsOpen As Boolean
        Dim bLockOK As Boolean
        Dim dummy As Boolean
        Dim oWP As CD_Workplace
        DeleteAllEmptyStations = False
        If Not oGlobalSettings.bDeleteEmptyStations Then
            Exit Function
        End If

        For Each oStation In collStations
            bLockOK = True
            ' Unless bDeleteLockedStations is passed, a station with locked container areas or
            ' locked workplaces is never deleted here.
            If Not bDeleteLockedStations Then
                If (oStation.HasLockedContainerAreas() Or oStation.HasLockedWPs) Then
                    bLockOK = False
                End If
            End If

            ' A station qualifies only with no processes, no containers and every workplace
            ' SS_OPEN; one workplace in any other lock state keeps it.
            If bLockOK And Not oStation.HasProcesses() And Not oStation.HasContainers Then
                bAllWPsOpen = True
                For Each oWP In oStation.collWorkPlace
                    If oWP.LockStatus <> enumLockStatus.SS_OPEN Then
                        bAllWPsOpen = False
                        Exit For
                    End If
                Next
                If bAllWPsOpen Then
                    ' The station type is cleared before deletion. The call goes through the
                    ' station's own line, and because the setting is on here, DeleteStation asks
                    ' no confirmation.
                    oStation.Processtype = enumStationType.ST_NOTHING
                    dummy = oStation.oLine.DeleteStation(oStation, False)
                    DeleteAllEmptyStations = True
                End If
            End If
        Next
    End Function
    Friend Sub SetData(ByVal sOID As String, ByVal sOIDReal As String, ByVal sName As String)
        mvarsOID = sOID
        mvarsOIDReal = sOIDReal
        mvarsName = sName
    End Sub
    Friend Sub SetOIDReal(ByVal sOIDReal As String)
        mvarsOIDReal = sOIDReal
    End Sub
    ''' <summary>
    ''' Looks the OID up as a key in each station's workplace collection, parallel stations
    ''' included. It returns Nothing for an empty OID or when no station holds it.
    ''' </summary>
    Public Function GetWorkplaceFromOID(ByVal sOID As String) As CD_Workplace
        Dim oStation As CD_Station
        If sOID.Length > 0 Then
            For Each oStation In collStations.IncludingParallelStations
                If oStation.collWorkPlace.IsItem(sOID) Then
                    GetWorkplaceFromOID = oStation.collWorkPlace.Item(sOID)
                    Exit Function
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Linear scan by real OID over the active stations only, without the parallel stations that
    ''' GetWorkplaceFromOID includes; Nothing when not found or the argument is empty.
    ''' </summary>
    Public Function GetWorkplaceFromRealOID(ByVal sOIDReal As String) As CD_Workplace
        Dim oStation As CD_Station
        Dim oWP As CD_Workplace = Nothing
        If sOIDReal.Length > 0 Then
            For Each oStation In collStations
                For Each oWP In oStation.collWorkPlace
                    If oWP.sOIDReal = sOIDReal Then
                        GetWorkplaceFromRealOID = oWP
                        Exit Function
                    End If
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Clearing propagates to every active station; setting marks only the line, which is enough
    ''' because IsDirty checks the line flag first.
    ''' </summary>
    Public Sub SetDirty(ByVal bSetValue As Boolean)
        Dim oStation As CD_Station
        m_bDirty = bSetValue
        If Not (bSetValue) Then
            For Each oStation In collStations
                oStation.SetDirty(False)
            Next
        End If
    End Sub
    ''' <summary>
    ''' True if the line's own flag is set or if any active station reports dirty; the scan stops at
    ''' the first dirty station.
    ''' </summary>
    Public Function IsDirty() As Boolean
        Dim oStation As CD_Station
        IsDirty = False
        If m_bDirty Then
            IsDirty = True
            Exit Function
        End If

        For Each oStation In collStations
            If oStation.IsDirty() Then
                IsDirty = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' After a station is inserted in front of others, shifts workplace locks one station upstream
    ''' and hands the next station's container start positions to the new station. Outside advanced
    ''' material planning, it also recalculates stations whose containers depend on the new one.
    ''' </summary>
    Private Sub InsertStation_UpdateFollowingStations(ByVal oNewStation As CD_Station)

        Dim bNextStationIsShelf As Boolean()
        Dim collUpdatedStations As New CD_StationColl
        Dim col As Microsoft.VisualBasic.Collection
        Dim oNextStation As CD_Station
        Dim oCurrentStation As CD_Station
        Dim oPreviousNextStation As CD_Station
        Dim bAllFollowingWPsLocked As Boolean
        Dim bUpdateStations As Boolean
        Dim i As Integer
        Dim oUS As CD_Station
        Dim sOIDNext As String
        Dim oStationNext As CD_Station

        ' One flag per workplace index, used from 1 to the new station's workplace count; a set
        ' flag means that column has met an unlocked workplace and is finished. Following stations
        ' must have at least that many workplaces.
        ReDim bNextStationIsShelf(oNewStation.collWorkPlace.Count)
        ' update succeeding stations: the new station sucked up the contents of the old encountered station...
        oPreviousNextStation = oNewStation
        ' Example: with workplace 2 locked in B and C, where N was inserted before B, the first
        ' pass locks N.2 and opens B.2, the second locks B.2 and opens C.2, and the third finds
        ' D.2 open and finishes the column.
        oNextStation = oNewStation.GetNextStation
        bAllFollowingWPsLocked = False
        ' The loop ends when a whole pass moves no lock or the end of the line is reached.
        Do While Not (bAllFollowingWPsLocked)
            bAllFollowingWPsLocked = True

            For i = 1 To oNewStation.collWorkPlace.Count
                If Not bNextStationIsShelf(i) Then
                    ' unlock while moving
                    ' associated relto is removed when unlocking RelToPWLists without Related Processworkplaces
                    If oNextStation.collWorkPlace(i).LockStatus = enumLockStatus.SS_LOCKED Then
                        bAllFollowingWPsLocked = False
                        oPreviousNextStation.collWorkPlace(i).LockStatus = enumLockStatus.SS_LOCKED
                        oNextStation.collWorkPlace(i).LockStatus = enumLockStatus.SS_OPEN
                    Else
                        bNextStationIsShelf(i) = True
                    End If
                End If
            Next i

            oPreviousNextStation = oNextStation
            oNextStation = oNextStation.GetNextStation
            If oNextStation Is Nothing Then bAllFollowingWPsLocked = True
        Loop

        ' The new station takes over the next station's floating and fixed start positions on both
        ' sides, and the next station's values go to 0. A recalculation is needed only if one of
        ' them was nonzero.
        If IsSomething(oNewStation.GetNextStation) Then
            If oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition <> 0 Then bUpdateStations = True
            If oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition <> 0 Then bUpdateStations = True
            oNewStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition
            oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = 0
            oNewStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition
            oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = 0

            ' Fixed Model, 25.06.08
            If oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition <> 0 Then bUpdateStations = True
            If oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition <> 0 Then bUpdateStations = True
            ' Add left fixed stuff to the new station
            oNewStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition
            oNewStation.GetNextStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = 0
            ' Do the same for the right area
            oNewStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition
            oNewStation.GetNextStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = 0

            ' now just set it for station with the new inserted station
            If bUpdateStations Then
                ' The recalculated station is recorded once; only the non-advanced branch below
                ' submits the recorded stations to the view.
                oNewStation.GetNextStation.CalcContainerPositions(True)
                If Not (collUpdatedStations.IsItem(oNewStation.GetNextStation.sOID)) Then
                    collUpdatedStations.AddReference(oNewStation.GetNextStation, -1)
                End If
            End If
        End If

        ' *********************** This shelf handling part will not be done if the new AMP is active ***************
        If Not oFeature.IsAdvMatPlan Then
            ' This runs only when the new station has a predecessor. Starting at the new station
            ' and walking downstream, it collects the OIDs of stations tied to containers in
            ' earlier stations and recalculates each one.
            oStationNext = oNewStation.GetPreviousStation
            If IsSomething(oStationNext) Then
                ' col is created once and shared by every iteration, so OIDs gathered earlier are
                ' recalculated again on later passes; collUpdatedStations keeps each view submit
                ' to one per station.
                col = New Microsoft.VisualBasic.Collection
                oCurrentStation = oNewStation
                Do While (IsSomething(oCurrentStation))
                    oCurrentStation.GetStationCollFromContainersInPreviousStations(oNewStation.GetPreviousStation, col)
                    ' update the position of the container area of the previous next station
                    If col.Count > 0 Then
                        For i = 1 To col.Count
                            sOIDNext = col.Item(i)
                            oUS = oCDAta.GetObjFromOID(sOIDNext)
                            If IsSomething(oUS) Then
                                oUS.CalcContainerPositions(True)
                                If Not (collUpdatedStations.IsItem(oUS.sOID)) Then collUpdatedStations.AddReference(oUS, -1)
                            End If
                        Next
                    End If
                    oCurrentStation = oCurrentStation.GetNextStation
                Loop
                ' update the  following stations
                For Each oCurrentStation In collUpdatedStations
                    oCViewController.Submit(oCurrentStation, enumHint.H_UPDATE)
                Next
            End If

            collUpdatedStations.RemoveAll()
            collUpdatedStations = Nothing
            col = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates a station, with default workplaces unless told otherwise, in front of oNextStation
    ''' or at lSequenceNumber, then repositions it and everything after it. It returns Nothing when
    ''' the insert is refused, is re-entered or gets no OID.
    ''' </summary>
    Public Function InsertStation(Optional ByRef sOID As String = "", Optional ByRef sName As String = "", Optional ByRef oNextStation As CD_Station = Nothing, Optional ByRef lSequenceNumber As Integer = -1, Optional ByRef bCreateDefaultWorkplaces As Boolean = True, Optional ByRef bSequenceNumberAbsolute As Boolean = False, Optional ByVal bLoading As Boolean = False) As CD_Station
        Dim lReturnValue As Boolean
        Dim oNewStation As CD_Station

        ' this case should at the moment not happen
        If Not (bLoading) And oFeature.IsPMS Then
        End If

        ' Confirmation is asked only when empty stations are not auto-deleted; it looks from
        ' oNextStation downstream, so an append with no next station is never questioned.
        If Not oGlobalSettings.bDeleteEmptyStations Then
            lReturnValue = lConfirmInsertDeleteOfStationIfLockedAreasExist(oNextStation)
            If Not lReturnValue Then
                Exit Function
            End If
        End If

        If m_bJustInserting Then
            InsertStation = Nothing
            Exit Function
        End If

        m_bJustInserting = True
        ' The check is strictly greater-than on the count before adding. For example, with
        ' lMaxStations 10, a line with 10 stations may still grow to 11, and the next insert
        ' raises error 9999.
        If mvarm_collStations.Count > oCDAta.oCSettings.oBalancing.lMaxStations Then
            m_bJustInserting = False
            Err.Raise(9999, "CD_Line.InsertStation", gFPrint(TT("More than %1 stations created. Please change the settings."), oCDAta.oCSettings.oBalancing.lMaxStations))
        End If
        ' sOID is ByRef, so a generated temporary OID is also written back to the caller's
        ' variable.
        If sOID = "" Then
            sOID = oCDataMan.GetTempOID
        End If
        If sOID = "" Then
            m_bJustInserting = False
            InsertStation = Nothing
            Exit Function
        End If
        ' oNextStation and the sequence number are passed to the collection, which decides where
        ' the station goes.
        oNewStation = mvarm_collStations.Add(sOID, sName, Me, oNextStation, lSequenceNumber, bSequenceNumberAbsolute)
        If bCreateDefaultWorkplaces Then
            ' Default workplaces are sorted right away, since
            ' InsertStation_UpdateFollowingStations matches workplaces between stations by index.
            oNewStation.AddDefaultWorkplaces()
            oNewStation.SortWorkplaces()
        End If
        ' During loading, positions are not recomputed here.
        If Not bLoading Then
            lUpdatePositionOfStationAndFollowingStations(oNewStation)
        End If


        ' BOC 19.07.2011, EL 2142 Add a station before a parallel station
        If bCreateDefaultWorkplaces And (IsSomething(oNextStation) Or lSequenceNumber <> -1) Then
            ' Lock shifting and the start-position handover apply only when the station went in
            ' front of an existing one or at an explicit sequence number, and only when default
            ' workplaces were created.
            Call InsertStation_UpdateFollowingStations(oNewStation)
        End If
        ' EOC 19.07.2011, EL 2142

        m_bJustInserting = False

        InsertStation = oNewStation

    End Function

    '01.09.09
    Public Function DeleteStation(ByRef oStation As CD_Station, Optional ByRef bPermanent As Boolean = False) As Boolean

        '14.04.2011
        ' EL 1089
        If oFeature.IsPMS Then
        End If

        ' The confirmation covers the station to delete and all stations after it; a No makes the
        ' function return False without deleting.
        If Not oGlobalSettings.bDeleteEmptyStations Then
            Dim lReturnValue As Boolean
            lReturnValue = lConfirmInsertDeleteOfStationIfLockedAreasExist(oStation, False)
            If Not lReturnValue Then
                Exit Function
            End If
        End If
        ' While a deletion is running, a nested call does nothing and returns False; this keeps
        ' workplace deletion from recursing into DeleteStation.
        If Not m_bJustDeleting Then
            Dim oNextStation As CD_Station
            Dim oCDAta As _CDDataObject
            Dim lResult As Object
            Dim oWP As CD_Workplace
            Dim oCollRel As CD_RelPWList

            Dim bUpdatPosOfNextStation As Boolean
            m_bJustDeleting = True
            'OD: occurs 11.04.02/OK
            'OD2: occurs 7.04.03/OK
            'OD3: occurs 2.8.07 if a station which has succeeding multiproduct stations (or a comment creates this problem)
            'OD4: occurs 30.07.08 if a station which has succeeding multiproduct stations (and only those stations!!!!)
            If Not oStation.iDeleted Then
                ' A station still holding process assignments cannot be deleted: error 9988 is
                ' raised after the guard flag is reset.
                oNextStation = oStation.GetNextStation
                For Each oWP In oStation.collWorkPlace
                    For Each oCollRel In oWP.colRelRWList
                        If (oCollRel.colProcessWorkplace.Count > 0) Then
                            m_bJustDeleting = False
                            Err.Raise(9988)
                        End If
                    Next
                Next
                ' The next station is held in an Object so IsSomething can test it.
                lResult = oNextStation
                If IsSomething(lResult) Then
                    ' The next station inherits the deleted station's floating and fixed start
                    ' positions, and its containers are recalculated only if one of them changed.
                    If oNextStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition <> oStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition Then
                        oNextStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition = oStation.oContainerArea(enumSide.S_LEFT).lStartFloatingPosition
                        bUpdatPosOfNextStation = True
                    End If
                    If oNextStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition <> oStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition Then
                        oNextStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition = oStation.oContainerArea(enumSide.S_RIGHT).lStartFloatingPosition
                        bUpdatPosOfNextStation = True
                    End If

                    If oNextStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition <> oStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition Then
                        oNextStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition = oStation.oContainerArea(enumSide.S_LEFT).lStartFixPosition
                        bUpdatPosOfNextStation = True
                    End If

                    If oNextStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition <> oStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition Then
                        oNextStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition = oStation.oContainerArea(enumSide.S_RIGHT).lStartFixPosition
                        bUpdatPosOfNextStation = True
                    End If

                    If bUpdatPosOfNextStation Then
                        oNextStation.CalcContainerPositions(True)
                    End If
                End If

                ' After Term() the station leaves the active collection but stays in the deleted
                ' collection, so it can later be removed for good with bPermanent.
                oStation.Term()
                mvarm_collStations.Remove(oStation.sOID)
                mvarm_collDeletedStations.AddReference(oStation, -1)

                lResult = oNextStation
                ' move all containers which were for oStation in the upstream stations to the right pos according to the given location
                If IsSomething(lResult) Then
                    lUpdatePositionOfStationAndFollowingStations(oNextStation)
                End If

                ' The local oCDAta declared in this block shadows the name used elsewhere in this
                ' class, and here it only carries the station into the view submit. Because
                ' oStation is ByRef, the caller's variable ends up Nothing.
                oCDAta = oStation
                oCViewController.Submit(oCDAta, enumHint.H_DELETE)
                oStation = oCDAta
                oStation = Nothing
            Else
                ' station should be permanently deleted (station already term() and deleted)
                If bPermanent Then
                    ' not longer reversible (created permanently the last time)
                    mvarm_collDeletedStations.Remove(oStation.sOID)
                Else
                    ' this case shouldn't happen
                    gDebugStop("this case should not happen!")
                End If
            End If
            ' The function returns True whenever the guard was passed, including the
            ' permanent-removal branch.
            m_bJustDeleting = False
            DeleteStation = True
        End If

    End Function

    ''' <summary>
    ''' With PMS, the result is the largest count of workplaces that are not locked in any way on a
    ''' single station; otherwise it is the workplace count of the first station, or 0 for an empty
    ''' line.
    ''' </summary>
    Public Function GetMaxNumberofVisibleWPs() As Integer
        Dim lNumberofVisibleWPs As Integer
        Dim oStation As CD_Station
        Dim oWP As CD_Workplace
        Dim lMax As Integer
        If oFeature.IsPMS Then
            lMax = 0
            For Each oStation In mvarm_collStations
                lNumberofVisibleWPs = 0
                For Each oWP In oStation.collWorkPlace
                    If Not oWP.IsLockedSomehow() Then
                        lNumberofVisibleWPs = lNumberofVisibleWPs + 1
                    End If
                Next
                If lMax < lNumberofVisibleWPs Then lMax = lNumberofVisibleWPs
            Next
            GetMaxNumberofVisibleWPs = lMax
        Else
            If mvarm_collStations.Count > 0 Then
                GetMaxNumberofVisibleWPs = mvarm_collStations.Item(1).collWorkPlace.Count
            Else
                GetMaxNumberofVisibleWPs = 0
            End If
        End If


    End Function
    ''' <summary>
    ''' True as soon as the line has at least one active station; deleted stations are not counted.
    ''' </summary>
    Friend Function HasValidStations() As Boolean
        If mvarm_collStations.Count > 0 Then HasValidStations = True Else HasValidStations = False
    End Function
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property
    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        sOIDReal = mvarsOIDReal
    End Function
    ''' <summary>
    ''' Generic entry for actions: insert puts a new station in front of oObject2, and delete
    ''' removes oObject2. Any other action shows a message box and returns RV_FALSE.
    ''' </summary>
    Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Dim rc As enumReturnValue
        Dim oStation As CD_Station
        rc = enumReturnValue.RV_FALSE
        Select Case oAction.eAction
            Case enumAction.A_INSERT
                ' The result is RV_TRUE only when a station was actually created.
                oStation = InsertStation(, , CType(oAction.oObject2, CD_Station))
                If IsSomething(oStation) Then
                    rc = enumReturnValue.RV_TRUE
                End If
            Case enumAction.A_DELETE
                rc = DeleteStation(CType(oAction.oObject2, CD_Station))
            Case Else
                MsgBox("Wrong Case in ::CDDatObject_Modify")
        End Select
        _CDDataObject_Modify = rc
    End Function
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        _CDDataObject_sName = mvarsName
    End Function
    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        _CDDataObject_sOID = mvarsOID
    End Function
    Private Function _CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
        _CDDataObject_eClass = enumClassType.CT_LINE
    End Function
    ''' <summary>
    ''' Tears down both station collections and drops them and the data reference; it always returns
    ''' True. Afterwards every member that walks collStations would run on Nothing, so nothing else
    ''' should be called on the line.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        TearDown = True
        If IsSomething(mvarm_collStations) Then
            mvarm_collStations.TearDown()
            mvarm_collStations = Nothing
        End If
        If IsSomething(mvarm_collDeletedStations) Then
            mvarm_collDeletedStations.TearDown()
            mvarm_collDeletedStations = Nothing
        End If
        m_oCData = Nothing
    End Function

    ''' <summary>
    ''' Walks the station list of oCDAta's line, matching by OID. Every station from the start
    ''' station to the end gets its position, station data, real coordinates, transformation matrix
    ''' and container-area coordinates recomputed. For example, with stations A, B, C, D and start
    ''' C, only C and D are updated; if no OID matches, nothing happens.
    ''' </summary>
    Private Sub lUpdatePositionOfStationAndFollowingStations(ByRef oStartStation As CD_Station)
        Dim oStation As CD_Station
        Dim bCallupstations As Boolean
        For Each oStation In oCDAta.oLine.collStations
            If oStation.sOID = oStartStation.sOID() Then
                bCallupstations = True
            End If
            If bCallupstations Then
                oStation.CalcPosition(False, 0, False)
                oStation.UpdateStation()
                oStation.pGeometry.CreateRealCoordinates(Nothing)
                oStation.pGeometry.InitTransformationMatrix()
                oStation.oContainerArea(enumSide.S_LEFT).pGeometry.CreateRealCoordinates(Nothing)
                oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.CreateRealCoordinates(Nothing)
            End If
        Next oStation
    End Sub
    ''' <summary>
    ''' True at the first container with a fixed position that is neither a shelf nor inside one, on
    ''' either side; outside corners are not searched.
    ''' </summary>
    Private Function lFindFixPosContainer() As Boolean
        lFindFixPosContainer = False

        Dim oStation As CD_Station
        Dim oMatRel As CD_MaterialRelation

        For Each oStation In collStations
            For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                If (oMatRel.bFixPos And Not oMatRel.bIsInShelf And Not oMatRel.bIsShelf) Then
                    lFindFixPosContainer = True
                    Exit For
                End If
            Next
            If lFindFixPosContainer Then
                Exit For
            End If
            For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                If (oMatRel.bFixPos And Not oMatRel.bIsInShelf And Not oMatRel.bIsShelf) Then
                    lFindFixPosContainer = True
                    Exit For
                End If
            Next
            If lFindFixPosContainer Then
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' True at the first fixed-position container inside a shelf on either side; outside corners
    ''' are not searched.
    ''' </summary>
    Private Function lFindFixPosContainerInShelf() As Boolean
        lFindFixPosContainerInShelf = False

        Dim oStation As CD_Station
        Dim oMatRel As CD_MaterialRelation

        For Each oStation In collStations
            For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                If (oMatRel.bFixPos And oMatRel.bIsInShelf) Then
                    lFindFixPosContainerInShelf = True
                    Exit For
                End If
            Next
            If lFindFixPosContainerInShelf Then
                Exit For
            End If
            For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                If (oMatRel.bFixPos And oMatRel.bIsInShelf) Then
                    lFindFixPosContainerInShelf = True
                    Exit For
                End If
            Next
            If lFindFixPosContainerInShelf Then
                Exit For
            End If
        Next
    End Function


    ''' <summary>
    ''' Puts each removed non-shelf container back on the side of its own container bunch. When
    ''' bMovedFixedContainersInShelf is False, the target area or outside corner is instead the one
    ''' given by eSide, and eSide is not used otherwise.
    ''' </summary>
    Private Sub lRestoreContainersSide(ByRef oStation As CD_Station, ByRef collRemovedContainers As CD_MaterialRelationColl, ByRef bMovedFixedContainersInShelf As Boolean, ByRef eSide As enumSide)
        Dim oMatRel As CD_MaterialRelation
        For Each oMatRel In collRemovedContainers
            If Not oMatRel.bIsShelf Then
                oMatRel.eSide = oMatRel.oContainerBunch.eSide
                ' With automatic shelf handling and advanced planning, the container is taken out
                ' of both its area and its outside corner and added to an outside corner. Without
                ' advanced planning, only containers with neither a fixed position nor a fixed
                ' side move between areas.
                If oGlobalSettings.bAutomaticShelfHandling Then
                    If oFeature.IsAdvMatPlan Then
                        If oMatRel.oContainerArea IsNot Nothing Then
                            oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID, True, False)
                        End If
                        If oMatRel.oOutsideCorner IsNot Nothing Then
                            oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID, True, False)
                        End If
                        If bMovedFixedContainersInShelf Then
                            oStation.oContainerArea(oMatRel.eSide).oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, True, True, True)
                            oMatRel.ResetYCoordinate(oMatRel.eSide)
                        Else
                            ' change the containerarea side where the oc belongs to
                            oStation.oContainerArea(eSide).oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, True, True, True)
                            oMatRel.ResetYCoordinate(oStation.oContainerArea(eSide).eSide)
                        End If
                    Else
                        '15.07.09, EL 1035, now mvareBodyDirection is set  after this oFunction is called
                        If Not oMatRel.bFixPos And Not oMatRel.bFixSide Then
                            oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID, False, False)
                            If bMovedFixedContainersInShelf Then
                                oStation.oContainerArea(oMatRel.eSide).AddMatRel(oMatRel, False, False, True, False, True, True, False)
                                oMatRel.ResetYCoordinate(oMatRel.eSide)
                            Else
                                oStation.oContainerArea(eSide).AddMatRel(oMatRel, False, False, True, False, True, True, False)
                                oMatRel.ResetYCoordinate(oStation.oContainerArea(eSide).eSide)
                            End If
                        End If
                    End If
                Else
                    ' Without automatic shelf handling and with advanced planning, the container
                    ' is removed and only its outside-corner reference is repointed to its bunch
                    ' side, with no AddMatRel. Without advanced planning, only the side value
                    ' changes.
                    If oFeature.IsAdvMatPlan Then
                        If oMatRel.oContainerArea IsNot Nothing Then
                            oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID, True, False)
                        End If
                        If oMatRel.oOutsideCorner IsNot Nothing Then
                            oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID, True, False)
                        End If
                        ' change the containerarea side where the oc belongs to
                        oMatRel.oOutsideCorner = oStation.oContainerArea(oMatRel.eSide).oOutsideCorner
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs when asked or when automatic shelf handling is on. Each shelf on either side, and in
    ''' the outside corners under advanced planning, is emptied, then dropped from its area and from
    ''' the data's shelf collection.
    ''' </summary>
    Private Sub lDeleteShelves(ByRef oStation As CD_Station, ByRef bRemoveFixPosContainersInShelf As Boolean)
        Dim oMatRel As CD_MaterialRelation

        If bRemoveFixPosContainersInShelf Or oGlobalSettings.bAutomaticShelfHandling Then
            For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                If oMatRel.bIsShelf Then
                    'Smart shelves with fixed contents are deleted too; their contents are unplanned.
                    oMatRel.oShelf.RemoveAll(True)
                    oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Remove(
                    oMatRel.sOID)
                    oCDAta.collShelves.Remove(oMatRel.oShelf.sOID)
                End If
            Next
            For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                If oMatRel.bIsShelf Then
                    'Smart shelves with fixed contents are deleted too; their contents are unplanned.
                    oMatRel.oShelf.RemoveAll(True)
                    oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Remove(oMatRel.sOID)
                    oCDAta.collShelves.Remove(oMatRel.oShelf.sOID)
                End If
            Next
            If oFeature.IsAdvMatPlan Then
                For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                    If oMatRel.bIsShelf Then
                        'Smart shelves with fixed contents are deleted too; their contents are unplanned.
                        oMatRel.oShelf.RemoveAll(True)
                        oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Remove(
                        oMatRel.sOID)
                        oCDAta.collShelves.Remove(oMatRel.oShelf.sOID)
                    End If
                Next
                For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                    If oMatRel.bIsShelf Then
                        'Smart shelves with fixed contents are deleted too; their contents are unplanned.
                        oMatRel.oShelf.RemoveAll(True)
                        oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Remove(oMatRel.sOID)
                        oCDAta.collShelves.Remove(oMatRel.oShelf.sOID)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks from oNextStation downstream to the first station with a locked area on either side
    ''' and asks once, with No as the default button. It returns False only on No, and True when no
    ''' such station exists or no station was given.
    ''' </summary>
    Private Function lConfirmInsertDeleteOfStationIfLockedAreasExist(Optional ByRef oNextStation As CD_Station = Nothing, Optional ByVal bInsert As Boolean = True) As Boolean
        Dim oStation As CD_Station
        Dim lAnswer As Integer
        Dim sText As String
        Dim sTitle As String
        lConfirmInsertDeleteOfStationIfLockedAreasExist = True
        oStation = oNextStation
        Do While (IsSomething(oStation))
            If oStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count > 0 Or oStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count > 0 Then
                If bInsert Then
                    sText = TT("There are locked areas in current or succeeding stations.") & vbNewLine & vbNewLine & TT("Do you really want to insert a station?")
                    sTitle = TT("Add Station")
                Else
                    sText = TT("There are locked areas in current or succeeding stations.") & vbNewLine & vbNewLine & TT("Do you really want to delete the station?")
                    sTitle = TT("Delete Station")
                End If

                lAnswer = MsgBox(sText, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, sTitle)
                Select Case lAnswer
                    Case vbNo
                        lConfirmInsertDeleteOfStationIfLockedAreasExist = False
                End Select
                Exit Function
            Else
                oStation = oStation.GetNextStation
            End If
        Loop
    End Function
End Class
