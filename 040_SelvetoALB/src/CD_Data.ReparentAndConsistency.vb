' Keeps the line's layout data consistent after edits. It trims or drops locked areas that no
' longer fit the station length, re-parents containers dragged in the balancing view to the
' container area under their centre, detects overlaps between containers, and checks material data
' across product variants and identical processes. Re-parenting happens in two phases:
' ReparentMovedContainerInContainerArea corrects the geometry and queues each relation with its
' target area in m_dictMovedContainersToReparent, and MoveContainersToReparent later applies the
' queue and empties it. Both phases can call CollideWithOtherContainers and set bContainerIsInOC
' when the advanced material planning feature is on. Balancing changes are wrapped in CD_Action
' objects and handed to the view controller's Modify.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Friend Class CD_Data

#Region "Members"

#End Region

    ''' <summary>
    ''' Clips every locked area on both sides of each station to the project's default station
    ''' length and tells the view controller about each change. Example with a length of 800: an
    ''' area from 700 to 900 gets lEnd 800 and an H_UPDATE hint, while an area starting at 850 is
    ''' removed and submitted with H_DELETE.
    ''' </summary>
    Public Sub UpdateLockedAreasToNewStationLength()
        Dim lStationLength As Integer = modMain.oCDAta.oCSettings.oProject.DefaultStationLength

        For Each MyStation As CD_Station In mvaroLine.collStations
            Dim EndIndex As Integer = MyStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Count
            ' The collection is 1-based and is walked from the end, so removing the current item
            ' does not shift the indexes still to be visited.
            For X As Integer = EndIndex To 1 Step -1
                Dim MyCDLockedArea As CD_LockedArea = MyStation.oContainerArea(enumSide.S_LEFT).collLockedAreas.Item(X)
                'Both parts of locked areas
                If MyCDLockedArea.lStart >= lStationLength Then
                    'remove locked areas
                    MyStation.oContainerArea(enumSide.S_LEFT).RemoveLockedArea(MyCDLockedArea)
                    modMain.oCViewController.Submit(MyCDLockedArea, enumHint.H_DELETE)
                ElseIf MyCDLockedArea.lEnd > lStationLength Then
                    ' Only the end is moved. The start is already below the length here, so the
                    ' clipped area keeps a positive extent.
                    MyCDLockedArea.lEnd = lStationLength
                    modMain.oCViewController.Submit(MyCDLockedArea, enumHint.H_UPDATE)
                End If
            Next
            ' The right side is handled the same way, and its count is read afresh because it is a
            ' separate collection.
            EndIndex = MyStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Count
            For X As Integer = EndIndex To 1 Step -1
                Dim MyCDLockedArea As CD_LockedArea = MyStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas.Item(X)
                'Both parts of locked areas
                If MyCDLockedArea.lStart >= lStationLength Then
                    'remove locked areas
                    MyStation.oContainerArea(enumSide.S_RIGHT).RemoveLockedArea(MyCDLockedArea)
                    modMain.oCViewController.Submit(MyCDLockedArea, enumHint.H_DELETE)
                ElseIf MyCDLockedArea.lEnd > lStationLength Then
                    MyCDLockedArea.lEnd = lStationLength
                    modMain.oCViewController.Submit(MyCDLockedArea, enumHint.H_UPDATE)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns False as soon as any relation on any level of any shelf is shown in a container area
    ''' while its material has no container. It returns True otherwise, including when there are no
    ''' shelves at all.
    ''' </summary>
    Public Function CheckForMatRelationsInShelvesWithOutContainer() As Boolean
        Dim lLine As Integer
        Dim lLevels As Integer
        Dim MyShelf As CD_Shelf
        Dim MyMatRel As CD_MaterialRelation

        For lLine = 1 To m_collShelves.Count
            MyShelf = m_collShelves.Item(lLine)
            ' Levels are numbered from 1 to lShelfLevelsCount, and collMatRelation is indexed by
            ' that level number.
            For lLevels = 1 To MyShelf.lShelfLevelsCount
                For Each MyMatRel In MyShelf.collMatRelation(lLevels)
                    If MyMatRel.bIsVisibleInContainerArea And MyMatRel.oMaterial.oContainer Is Nothing Then
                        Return False
                    End If
                Next
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Prepares the instance-model part flags for every process of every product variant. The
    ''' per-process result is not checked, so a failure only shows up through the error report.
    ''' </summary>
    Public Sub InitMaterialForInstanceModelLoading()
        Dim oProcess As CD_Process
        Dim oPV As CD_ProductVariant
        For Each oPV In oCDAta.colProductVariant
            For Each oProcess In oPV.collProcessGraph
                lInitMaterialForInstanceModelLoading(oProcess)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Returns True on success. When per-instance-model part loading is on in the global settings,
    ''' the process flag is reinitialised only if IsLoadPartsByInstanceModelFlagIsUnique reports it
    ''' is not unique. When the setting is off, every material relation of the process is marked to
    ''' use its part for the instance model.
    ''' </summary>
    Private Function lInitMaterialForInstanceModelLoading(ByRef oProcess As CD_Process) As Boolean
        Dim oMaterialRelation As CD_MaterialRelation
        ' The entry is pushed here and popped just before the exit, so both the error path and the
        ' normal path leave the call stack balanced.
        oCCallStack.Add("CD_Data::lInitMaterialForInstanceModelLoading")

        On Error GoTo lError

        If oGlobalSettings.bLoadPartsPerInstanceModel = True Then
            If Not oProcess.IsLoadPartsByInstanceModelFlagIsUnique("") Then
                oProcess.InitLoadPartsByInstanceModelFlag()
            End If
        Else
            For Each oMaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                oMaterialRelation.bUsePartForInstanceModel = True
            Next
        End If


        lInitMaterialForInstanceModelLoading = True

' The label is also reached on success by falling through. Err.Number is then zero, nothing is
' reported, and the True set above stands.
lError:
        If Err.Number Then
            gReportError("CD_Data::lInitMaterialForInstanceModelLoading", Err.Number, Err.Description, False, 16, "")
            lInitMaterialForInstanceModelLoading = False
        End If

        oCCallStack.RemoveLast()
        Exit Function
    End Function
    ''' <summary>
    ''' Removes the relation by OID from the given container area. If it is not there, the next area
    ''' is tried and the search stops on success; only after that is the previous area tried. If no
    ''' area holds it, nothing changes.
    ''' </summary>
    Private Sub oMatRelFindAndRemove(ByRef oMaterialRelation As CD_MaterialRelation, ByRef oContainerArea As CD_ContainerArea)
        If oContainerArea.collMatRelation.IsItem(oMaterialRelation.sOID) Then
            oContainerArea.collMatRelation.Remove(oMaterialRelation.sOID)
        Else
            If oContainerArea.GetNextContainerArea Is Nothing = False Then
                If oContainerArea.GetNextContainerArea.collMatRelation.IsItem(oMaterialRelation.sOID) Then
                    oContainerArea.GetNextContainerArea.collMatRelation.Remove(oMaterialRelation.sOID)
                    Exit Sub
                End If
            End If
            If oContainerArea.GetPreviousContainerArea Is Nothing = False Then
                If oContainerArea.GetPreviousContainerArea.collMatRelation.IsItem(oMaterialRelation.sOID) Then
                    oContainerArea.GetPreviousContainerArea.collMatRelation.Remove(oMaterialRelation.sOID)
                Else

                End If
            Else

            End If

        End If

    End Sub

#Region "balancing view"
    ''' <summary>
    ''' First phase of re-parenting a container dragged in the balancing view; it is skipped
    ''' entirely when m_bNewBalancing is set or the relation has no container area. The container's
    ''' centre decides the target. If the centre lies outside the current area, the station under it
    ''' supplies a right or left area as the new parent, and the geometry is converted to that
    ''' area's coordinates. Out-of-range positions are then reset. Any change queues the relation
    ''' for MoveContainersToReparent; with no change, only the collision flag may be set.
    ''' </summary>
    Public Function ReparentMovedContainerInContainerArea(ByRef oMatRel As CD_MaterialRelation) As Boolean
        Dim bResult As Boolean = False
        If Not m_bNewBalancing Then
            If Not oMatRel.oContainerArea Is Nothing Then
                Dim MyNewContainerArea As CD_ContainerArea = Nothing
                Dim oStation As CD_Station = oMatRel.oContainerArea.oStation
                Dim stationRect As System.Drawing.Rectangle = oMatRel.oContainerArea.oStation.pGeometry.GetAbsolutePosition
                Dim MyCARect As System.Drawing.Rectangle = oMatRel.oContainerArea.pGeometry.GetAbsolutePosition
                Dim MyContainerRect As System.Drawing.Rectangle = oMatRel.pGeometry.GetAbsolutePosition
                ' With Option Strict Off, Width / 2 is a Double and the sum is rounded to Integer.
                ' So X = 10 and Width = 5 give 12.5, which rounds to the even value 12.
                Dim containerCenterPoint As New System.Drawing.Point(MyContainerRect.X + MyContainerRect.Width / 2, MyContainerRect.Y + MyContainerRect.Height / 2)
                If Not MyCARect.Contains(containerCenterPoint) Then
                    bResult = True
                    ' If the centre has left the whole station, the stations are scanned for one
                    ' whose span from RealX to RealX + Length holds the centre's X. Only X is
                    ' checked here; the side is decided afterwards by the area rectangles.
                    If Not stationRect.Contains(containerCenterPoint) Then
                        ' search for nearest station
                        For Each oStation In oCDAta.oLine.collStations
                            If containerCenterPoint.X < (oStation.pGeometry.RealX + oStation.pGeometry.Length) And containerCenterPoint.X > oStation.pGeometry.RealX Then
                                Exit For
                            End If
                        Next
                    End If
                    ' The right area is tried first. A centre that lies in neither area of the
                    ' station leaves the container where it is, and the function returns False.
                    If oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.GetAbsolutePosition.Contains(containerCenterPoint) Then
                        MyNewContainerArea = oStation.oContainerArea(enumSide.S_RIGHT)
                    ElseIf oStation.oContainerArea(enumSide.S_LEFT).pGeometry.GetAbsolutePosition.Contains(containerCenterPoint) Then
                        MyNewContainerArea = oStation.oContainerArea(enumSide.S_LEFT)
                    Else
                        'no parenting of other containers
                        Return False
                    End If
                    ' X becomes an offset from the new area's left edge. Y is counted from the
                    ' area's far edge down to the container's bottom: with area Y 100, Width 400
                    ' and a container at Y 250 with Height 50, Y = 100 + 400 - 300 = 200.
                    oMatRel.pGeometry.X = MyContainerRect.X - MyNewContainerArea.pGeometry.GetAbsolutePosition.X
                    oMatRel.pGeometry.Y = MyNewContainerArea.pGeometry.GetAbsolutePosition.Y + MyNewContainerArea.pGeometry.Width - (MyContainerRect.Y + MyContainerRect.Height)
                Else
                    ' The centre is still inside the current area, so the parent stays the same.
                    ' The function's own return value is set to True here, and that is what it
                    ' returns when it falls through to the end.
                    MyNewContainerArea = oMatRel.oContainerArea
                    ReparentMovedContainerInContainerArea = True
                End If
                ' A negative absolute X is pulled back to 0 and counts as a change, even when the
                ' parent area is kept.
                If MyContainerRect.X < 0 Then
                    oMatRel.pGeometry.X = 0
                    bResult = True
                End If
                ' Shelves are kept in bounds according to their side. On the left side, Y must lie
                ' between 0 and the area Width, with 0.0001 of slack. On the right side, Y is
                ' compared with the area's own Y, with the shelf's outer width taken off first.
                ' Any out-of-range value resets Y to 0.
                If oMatRel.bIsShelf Then
                    If MyNewContainerArea.eSide = enumSide.S_LEFT Then
                        If oMatRel.pGeometry.Y < 0 Then
                            oMatRel.pGeometry.Y = 0
                            bResult = True
                        ElseIf oMatRel.pGeometry.Y > MyNewContainerArea.pGeometry.Width + 0.0001 Then
                            oMatRel.pGeometry.Y = 0
                            bResult = True
                        End If
                    Else
                        If oMatRel.pGeometry.Y > MyNewContainerArea.pGeometry.Y Then
                            oMatRel.pGeometry.Y = 0
                            bResult = True
                        ElseIf oMatRel.pGeometry.Y - oMatRel.oShelf.pOuterGeometry.Width > MyNewContainerArea.pGeometry.Y + 0.0001 Then
                            oMatRel.pGeometry.Y = 0
                            bResult = True
                        End If
                    End If
                Else
                    ' Other containers are centred on Y, so half their width is compared with half
                    ' the area width. Example: with area Width 600, container width 100 and Y 400,
                    ' we get 400 - 50 = 350 > 300, so Y goes to 0. A container lying wholly below
                    ' -300 is moved to the area Height instead.
                    If oMatRel.pGeometry.Y - oMatRel.pGeometry.Width / 2 > MyNewContainerArea.pGeometry.Width / 2 Then
                        oMatRel.pGeometry.Y = 0
                        bResult = True
                    ElseIf oMatRel.pGeometry.Y + oMatRel.pGeometry.Width / 2 < MyNewContainerArea.pGeometry.Width / 2 * -1 Then
                        oMatRel.pGeometry.Y = MyNewContainerArea.pGeometry.Height
                        bResult = True
                    ElseIf oMatRel.pGeometry.Y < 0 And MyNewContainerArea.eSide = enumSide.S_LEFT Then
                        oMatRel.pGeometry.Y = 0
                        bResult = True
                    End If

                End If
                ' A relation is queued only once. If it is already queued, the first target area
                ' is kept.
                If bResult Then
                    If Not m_dictMovedContainersToReparent.ContainsKey(oMatRel) Then
                        m_dictMovedContainersToReparent.Add(oMatRel, MyNewContainerArea)
                        Return True
                    End If
                Else
                    ' check for collisions with other containers and locked areas
                    If oFeature.IsAdvMatPlan Then
                        ' With no correction made, the container is only checked for overlaps in
                        ' its current area and flagged in bContainerIsInOC if one is found. It is
                        ' not queued.
                        If oCDAta.CollideWithOtherContainers(oMatRel, oMatRel.oContainerArea) Then
                            oMatRel.bContainerIsInOC = True
                        End If
                    End If
                End If
            Else

            End If
        End If
    End Function
    ''' <summary>
    ''' Second phase, which applies every queued move. Each relation is removed from its old area by
    ''' OID and given the new area; for a shelf, every relation on each of its levels moves with it.
    ''' The queue is cleared only after the loop, because changing a dictionary while its keys are
    ''' being enumerated raises an error.
    ''' </summary>
    Public Sub MoveContainersToReparent()
        For Each oMatRel As CD_MaterialRelation In m_dictMovedContainersToReparent.Keys
            Dim oOldContainer As CD_ContainerArea = oMatRel.oContainerArea
            Dim oNewContainer As CD_ContainerArea = m_dictMovedContainersToReparent.Item(oMatRel)
            ' A relation may have no old area, in which case there is nothing to remove.
            If modS_HelperFunctions.IsSomething(oOldContainer) Then
                oOldContainer.RemoveContainer(oMatRel.sOID, True, True)
            End If
            oMatRel.oContainerArea = oNewContainer
            If oMatRel.bIsShelf Then
                Dim MyMatRel As CD_MaterialRelation
                For X As Integer = 1 To oMatRel.oShelf.lShelfLevelsCount
                    For Each MyMatRel In oMatRel.oShelf.collMatRelation(X)
                        MyMatRel.oContainerArea = oNewContainer
                    Next
                Next
            End If
            ' The collision check uses the new area, so the flag reflects where the container now
            ' sits.
            If oFeature.IsAdvMatPlan Then
                ' check for collisions with other containers and locked areas
                If Me.CollideWithOtherContainers(oMatRel, oNewContainer) Then
                    oMatRel.bContainerIsInOC = True
                End If
            End If
        Next
        Me.m_dictMovedContainersToReparent.Clear()
    End Sub

    ''' <summary>
    ''' Returns True when the container overlaps another container in oCA, or, if it reaches past
    ''' the station length, a container in the next area. Shelf members are skipped on both sides,
    ''' as are the container itself (matched by OID) and containers already flagged in
    ''' bContainerIsInOC. An overlap counts only when the smaller side of the intersection exceeds
    ''' lCollisionDetectionllowance. With an allowance of 10, an intersection of 30 by 5 is ignored,
    ''' but 30 by 12 is a collision.
    ''' </summary>
    Public Function CollideWithOtherContainers(ByRef oMatRel As CD_MaterialRelation, ByVal oCA As CD_ContainerArea) As Boolean
        Dim result As Boolean = False
        ' check for collision
        If oMatRel.bIsInShelf Then
            Return False
        End If
        Dim nextContainer As CD_ContainerArea
        ' The rectangle uses the relation's X and Y in area coordinates, with the total length and
        ' width rounded to Integer.
        Dim containerRec As New Rectangle(oMatRel.pGeometry.X, oMatRel.pGeometry.Y, CInt(oMatRel.GetTotalLength), CInt(oMatRel.GetTotalWidth))
        If Not oCA Is Nothing Then
            For Each oCompMatRel As CD_MaterialRelation In oCA.collMatRelation
                If Not oCompMatRel.bContainerIsInOC Then
                    If oCompMatRel.sOID <> oMatRel.sOID And Not oCompMatRel.bIsInShelf Then
                        Dim containerRec2 As New Rectangle(oCompMatRel.pGeometry.X, oCompMatRel.pGeometry.Y, CInt(oCompMatRel.GetTotalLength), CInt(oCompMatRel.GetTotalWidth))
                        If containerRec2.IntersectsWith(containerRec) Then
                            Dim containerRecIntersect As Rectangle = Rectangle.Intersect(containerRec, containerRec2)
                            If Not containerRecIntersect.IsEmpty Then
                                If containerRecIntersect.Width > containerRecIntersect.Height Then
                                    If containerRecIntersect.Height > oCDAta.lCollisionDetectionllowance Then
                                        ' Assigning Nothing and then oCA through the property
                                        ' leaves the relation in oCA. The result is returned at
                                        ' once, without checking the next area.
                                        oMatRel.oContainerArea = Nothing
                                        oMatRel.oContainerArea = oCA
                                        result = True
                                        Return result
                                    End If
                                Else
                                    If containerRecIntersect.Width < containerRecIntersect.Height Then
                                        If containerRecIntersect.Width > oCDAta.lCollisionDetectionllowance Then
                                            oMatRel.oContainerArea = Nothing
                                            oMatRel.oContainerArea = oCA
                                            result = True
                                            Return result
                                        End If
                                    ElseIf containerRecIntersect.Width = containerRecIntersect.Height Then
                                        'Equal height and width > move left
                                        If containerRecIntersect.Width > oCDAta.lCollisionDetectionllowance Then
                                            oMatRel.oContainerArea = Nothing
                                            oMatRel.oContainerArea = oCA
                                            result = True
                                            Return result
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Only the part beyond the station end is checked, placed at X = 0 of the next area. With
        ' a station length of 1000, X 900 and a total length of 250, the overhang is 250 - (1000 -
        ' 900) = 150 wide.
        If oMatRel.pGeometry.X + oMatRel.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength Then
            ' check colliosions in next container area
            containerRec = New Rectangle(0, oMatRel.pGeometry.Y, CInt(oMatRel.GetTotalLength - (oCDAta.oCSettings.oProject.DefaultStationLength - oMatRel.pGeometry.X)), CInt(oMatRel.GetTotalWidth))
            nextContainer = oCA.GetNextContainerArea
            If Not nextContainer Is Nothing Then
                For Each oCompMatRel As CD_MaterialRelation In nextContainer.collMatRelation
                    If Not oCompMatRel.bContainerIsInOC Then
                        If oCompMatRel.sOID <> oMatRel.sOID And Not oCompMatRel.bIsInShelf Then
                            Dim containerRec2 As New Rectangle(oCompMatRel.pGeometry.X, oCompMatRel.pGeometry.Y, CInt(oCompMatRel.GetTotalLength), CInt(oCompMatRel.GetTotalWidth))
                            If containerRec2.IntersectsWith(containerRec) Then
                                Dim containerRecIntersect As Rectangle = Rectangle.Intersect(containerRec, containerRec2)
                                If Not containerRecIntersect.IsEmpty Then
                                    If containerRecIntersect.Width > containerRecIntersect.Height Then
                                        If containerRecIntersect.Height > oCDAta.lCollisionDetectionllowance Then
                                            oMatRel.oContainerArea = Nothing
                                            oMatRel.oContainerArea = oCA
                                            result = True
                                            ' Exit For ends the scan of the next area, after which
                                            ' the result is returned.
                                            Exit For
                                        End If
                                    Else
                                        If containerRecIntersect.Width < containerRecIntersect.Height Then
                                            If containerRecIntersect.Width > oCDAta.lCollisionDetectionllowance Then
                                                oMatRel.oContainerArea = Nothing
                                                oMatRel.oContainerArea = oCA
                                                result = True
                                                Exit For
                                            End If
                                        ElseIf containerRecIntersect.Width = containerRecIntersect.Height Then
                                            'Equal height and width > move left
                                            If containerRecIntersect.Width > oCDAta.lCollisionDetectionllowance Then
                                                oMatRel.oContainerArea = Nothing
                                                oMatRel.oContainerArea = oCA
                                                result = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End If
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Collects every process that the active model reports as balanced and that still says
    ''' IsBalanced. Each one is replaced by the object the view controller returns for its OID, and
    ''' all are sent together as one A_REMOVE_PROCESSES action on the balancing object. Nothing is
    ''' sent when no process qualifies, and any exception is reported rather than thrown.
    ''' </summary>
    Public Sub UnbalanceAllProcesses()
        Dim pAction As New CD_Action
        Dim processes As New CD_ProcessColl, nCount As Integer = 0
        Try
            Dim balancedProcesses As CD_ProcessColl = oCDAta.GetActiveModel().GetBalancedProcesses
            For Each proc As CD_Process In balancedProcesses
                If proc.IsBalanced Then
                    processes.AddReference(CType(oCViewController.GetObjectFromOID(proc.sOID), CD_Process), -1, False)
                End If
            Next
            If processes.Count > 0 Then
                pAction.eAction = enumAction.A_REMOVE_PROCESSES
                pAction.oObject = oCBalancing
                pAction.oObject2 = processes
                oCViewController.Modify(pAction)
            End If
        Catch ex As Exception
            modS_HelperFunctions.gReportErrorEx(ex, False, 16)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one A_PROCESSESMOVE action for the given processes. A target process takes
    ''' precedence; the workplace is used only when no process is given.
    ''' </summary>
    Public Sub MoveProcessesTO(ByRef collProcesses As CD_ProcessColl, ByRef oProcess2 As CD_Process, ByRef oNewWorkplace As CD_Workplace)
        Dim pAction As New CD_Action

        If modS_HelperFunctions.IsSomething(oProcess2) Then
            pAction.SetData(oCBalancing, enumAction.A_PROCESSESMOVE, collProcesses, oProcess2, -1)
        ElseIf modS_HelperFunctions.IsSomething(oNewWorkplace) Then
            pAction.SetData(oCBalancing, enumAction.A_PROCESSESMOVE, collProcesses, oNewWorkplace, -1)
        End If
        oCViewController.Modify(pAction)
    End Sub

#Region "Copy Product Variant"

    ''' <summary>
    ''' Returns a clone of the variant with a fresh identity. It gets an OID from GetSameProcTempOID
    ''' for the source OID, a new temporary relation OID, an unused identifier and the next sequence
    ''' number, and it is neither active nor the main variant. The new variant is not added to
    ''' colProductVariant here.
    ''' </summary>
    Public Function CopyProductVariant(ByVal oProductVariant As CD_ProductVariant) As CD_ProductVariant
        Dim oNewProductVariant As CD_ProductVariant = oProductVariant.Clone
        oNewProductVariant.sOID = oCDataMan.GetSameProcTempOID(oProductVariant.sOID)
        oNewProductVariant.sOIDRelation = oCDataMan.GetTempOID
        oNewProductVariant.bRelationBalancesPGExists = False
        oNewProductVariant.sProcGraphName = oProductVariant.sProcGraphName
        oNewProductVariant.lProcessGraphCheckSum = oProductVariant.lProcessGraphCheckSum
        oNewProductVariant.bActive = False
        oNewProductVariant.bMainVariant = False
        oNewProductVariant.sIdentifier = oCDAta.GetNewProductVariantIdentifier(oProductVariant)
        oNewProductVariant.lSequenceNumber = oCDAta.GetNewProductVariantNumber
        Return oNewProductVariant

    End Function
    ''' <summary>
    ''' Appends _1, _2 and so on to the source identifier until no variant in colProductVariant
    ''' carries the result. Example: for "PV" with "PV_1" already taken, the first pass finds a
    ''' match and raises the count to 2, and the next pass returns "PV_2".
    ''' </summary>
    Private Function GetNewProductVariantIdentifier(ByVal oProductVariant As CD_ProductVariant) As String
        Dim nCount As Integer = 1
        Dim bIdentifierAlreadyExists As Boolean = True
        ' Every pass rescans the whole collection, so a candidate is returned only after a full
        ' pass finds no match.
        While bIdentifierAlreadyExists
            bIdentifierAlreadyExists = False
            GetNewProductVariantIdentifier = oProductVariant.sIdentifier & "_" & nCount.ToString
            For Each oPV As CD_ProductVariant In colProductVariant
                If oPV.sIdentifier = GetNewProductVariantIdentifier Then
                    bIdentifierAlreadyExists = True
                    nCount += 1
                End If
            Next
        End While
    End Function
#End Region
    ''' <summary>
    ''' Returns True at the first product variant with any unbalanced process. If there is none, the
    ''' function ends without a Return and yields the Boolean default, False.
    ''' </summary>
    Public Function IsAnyProccesUnBalanced() As Boolean
        Dim pPV As CD_ProductVariant
        For Each pPV In oCDAta.colProductVariant
            If pPV.GetNoOfUnbalancedProcs > 0 Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Compares each process that has material with every identical process returned by
    ''' GetAllSameProcs, skipping itself. The first mismatch shows a translated message box naming
    ''' both processes and their variants, and returns False. True means every pair matched.
    ''' </summary>
    Public Function CheckIdenticalProcessesPartConsistency() As Boolean
        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess As CD_Process In oPV.collProcessGraph
                If oProcess.HasMaterial Then
                    Dim oSameProcColl As New CD_ProcessColl
                    oSameProcColl = oProcess.GetAllSameProcs
                    If oSameProcColl.Count > 0 Then
                        For Each oSameProcess As CD_Process In oSameProcColl
                            If Not oProcess Is oSameProcess Then
                                If lCheckMaterialConsistencyForProcesses(oProcess, oSameProcess) = False Then
                                    Dim message As New StringBuilder
                                    message.Append(String.Format(modS_Language.TT("The process '{0}' of product variant '{1}' has different material than its identical process '{2}' in product variant '{3}'"), oProcess.sNR, oPV.sName, oSameProcess.sNR, oSameProcess.oProductVariant.sName))
                                    message.AppendLine("")
                                    message.AppendLine(modS_Language.TT("Please repair these data inconsistencies in ProcessEngineer."))
                                    System.Windows.Forms.MessageBox.Show(message.ToString, modS_Language.TT("Inconsistent data"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Return False
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Two processes match when their container bunches hold the same number of material relations
    ''' and each relation of the first has a counterpart in the second with the same material number
    ''' and colour code.
    ''' </summary>
    Private Function lCheckMaterialConsistencyForProcesses(ByVal oProcess As CD_Process, ByVal oSameProcess As CD_Process) As Boolean
        If oProcess.oContainerBunch.collMaterialRelation.Count <> oSameProcess.oContainerBunch.collMaterialRelation.Count Then
            ' mat rel. count not equal
            Return False
        End If
        For Each oMatRel As CD_MaterialRelation In oProcess.oContainerBunch.collMaterialRelation
            If oSameProcess.oContainerBunch.collMaterialRelation.GetItemByMaterialNumberAndColorCode(oMatRel.oMaterial.sNumber, oMatRel.sColourCode) Is Nothing Then
                ' no material relation with same material and color code in other process
                Return False
            End If
        Next
        Return True

    End Function

End Class
