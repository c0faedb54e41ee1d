' Groups material relations between this container area, its outside corner and the shelf. It also
' tests relations against locked areas and helps decide what to do when a rotated part bin no
' longer fits. GetContainerCollectionOfNonMainPV and AddDirectlyToOCAndUpdate move relations of
' non-main product variants straight to the outside corner. MergeContainers gathers relations from
' this area, the outside corner and the pending duplicate list, keeps one master per material and
' turns the rest into duplicates that point at their master. The two collision functions build
' rectangles from relation and locked-area geometry, switching layout on
' modMain.oFeature.IsNewLockedArea. Placement changes are shown only when the code sends H_INSERT,
' H_DELETE or H_UPDATE hints to the view controller.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Partial Friend Class CD_ContainerArea
    Implements _CDDataObject


    ''' <summary>
    ''' Works in two passes. The first walks every workplace of the station, its relation lists and
    ''' their process links. It collects each distinct process (keyed by sOID) that has material,
    ''' has at least one relation on this area's side that is visible in the container area, and
    ''' whose product variant is not the main variant. The second pass returns those processes'
    ''' relations on the same side that are visible, not in the shelf and not yet attached to an
    ''' outside corner.
    ''' </summary>
    Public Function GetContainerCollectionOfNonMainPV() As CD_MaterialRelationColl
        Dim collProcess As New CD_ProcessColl
        Dim collContMatRel As New CD_MaterialRelationColl
        Dim oMatRel As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oRelProcWorkplace As CDR_ProcessWorkplace

        For Each oWS As CD_Workplace In oStation.collWorkPlace
            For Each oRelRWLst As CD_RelPWList In oWS.colRelRWList
                For Each oRelProcWorkplace In oRelRWLst.colProcessWorkplace
                    If oRelProcWorkplace.oProcess.HasMaterial() Then
                        For Each oMatRel In oRelProcWorkplace.oProcess.oContainerBunch.collMaterialRelation
                            If oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea Then
                                ' The sOID check keeps a process from being added again when it
                                ' has several matching relations or appears at more than one
                                ' workplace.
                                If Not collProcess.IsItem(oRelProcWorkplace.oProcess.sOID) Then
                                    If Not oRelProcWorkplace.oProcess.oProductVariant.bMainVariant Then
                                        ' Add Process only if it is not main PV
                                        collProcess.AddReference(oRelProcWorkplace.oProcess, -1, True)
                                    End If
                                End If
                            End If
                        Next oMatRel
                    End If
                Next oRelProcWorkplace
            Next oRelRWLst
        Next oWS

        For Each oProcess In collProcess
            For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
                If oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea And Not _
                    oMatRel.bIsInShelf And Not IsSomething(oMatRel.oOutsideCorner) Then
                    collContMatRel.AddReferenceAtEnd(oMatRel, 1)
                End If
            Next oMatRel
        Next oProcess

        GetContainerCollectionOfNonMainPV = collContMatRel
    End Function

    ''' <summary>
    ''' Takes the non-main-variant relations from GetContainerCollectionOfNonMainPV and hands each
    ''' one to this area's outside corner, dropping its container area link.
    ''' </summary>
    Public Function AddDirectlyToOCAndUpdate() As Boolean
        Dim collMatRelns As CD_MaterialRelationColl
        collMatRelns = GetContainerCollectionOfNonMainPV()
        ' Drains the collection from the front until it is empty. Container positions are
        ' recalculated only once, after every relation has been moved.
        Do While collMatRelns.Count > 0
            Dim oMatToProc As CD_MaterialRelation
            oMatToProc = collMatRelns.Item(1)
            collMatRelns.Remove(1)
            With oMatToProc
                .oOutsideCorner = oOutsideCorner
                .oContainerArea = Nothing
            End With
        Loop
        ' Positions are recalculated before the update hint is sent, so the view draws the new
        ' layout.
        oOutsideCorner.CalcContainerPositions(False, Nothing)
        modMain.oCViewController.Submit(oOutsideCorner, modMain.enumHint.H_UPDATE)
    End Function

    ''' <summary>
    ''' Lays out this area's containers again with CalcContainerPositionsNew. When that succeeds, it
    ''' refreshes both this area and its outside corner in the view and returns RV_TRUE. Otherwise
    ''' it returns RV_FALSE.
    ''' </summary>
    Private Function lRearrangeMatArea() As Object
        If IsSomething(Me) Then
            If CalcContainerPositionsNew(False, Nothing, False, True, False, False) Then
                modMain.oCViewController.Submit(Me, modMain.enumHint.H_UPDATE)
                modMain.oCViewController.Submit(oOutsideCorner, modMain.enumHint.H_UPDATE)
                lRearrangeMatArea = modMain.enumReturnValue.RV_TRUE
            Else
                lRearrangeMatArea = modMain.enumReturnValue.RV_FALSE
            End If
        Else

        End If


    End Function

    ''' <summary>
    ''' Merges the containers of this area and its outside corner so each material keeps one master
    ''' relation and every other relation for that material becomes a duplicate. bAddToShelf
    ''' controls whether masters in the container area are moved into the shelf. bAddToShelf or
    ''' bAddToShelfOCrnrOnly controls this for masters that are unplaced or in the outside corner.
    ''' </summary>
    Public Function MergeContainers(Optional ByRef bCalcAndUpdateOC As Boolean = True, _
                Optional ByVal bAddToShelf As Boolean = True, _
                Optional ByVal bAddToShelfOCrnrOnly As Boolean = False)
        'This function has to merge the containers of this containe area and to remove all labels

        Dim bUpdate As Boolean = False
        Dim oCrnr As CD_OutsideCorner
        Dim oContArea As CD_ContainerArea
        Dim oRel As CD_MaterialRelation

        Dim collMatRelns As New CD_MaterialRelationColl
        Dim collMatRelnsOC As New CD_MaterialRelationColl
        Dim collMatRelShelf As New CD_MaterialRelationColl

        '-Step 1-
        'Collect all material relations from this container area and its outside corner
        For Each oRel In collMatRelation
            ' Relations inside locked areas stay out of the merge, so they are never made
            ' duplicates or moved to the shelf.
            If Not oRel.bIsLockedArea Then
                collMatRelnsOC.AddReferenceAtEnd(oRel, 1)
            End If
        Next oRel
        For Each oRel In oOutsideCorner.collMatRelation
            collMatRelnsOC.AddReferenceAtEnd(oRel, 1)
        Next oRel

        '-Step 2-
        'Collect all those material relations of non-main PV whose product variant
        'exists and whose process is balanced
        For Each oRel In m_collDupMatRelation
            ' The process is checked with AndAlso before its product variant is read. Only
            ' relations whose variant still exists in the project data and whose process is
            ' balanced are taken in.
            If Not oRel.oMaterial.oProcess Is Nothing AndAlso _
                ((modMain.oCDAta.colProductVariant.IsItem(oRel.oMaterial.oProcess.oProductVariant.sOID)) And _
                oRel.oMaterial.oProcess.IsBalanced) Then
                ' Only duplicate relations with no current placement are merged; ones already in
                ' an area or corner are already covered by the earlier loops.
                If oRel.oContainerArea Is Nothing And oRel.oOutsideCorner Is Nothing Then
                    collMatRelnsOC.AddReferenceAtEnd(oRel, 1)
                End If
            End If
        Next oRel
        ' after collecting all relns in collMatRelnsOC, m_collDupMatRelation is no longer required
        m_collDupMatRelation.RemoveAll()

        '-Step 3-
        'Replace all duplicates with master materials (and put into shelf if bAddToShelf)
        'After this step, collMatRelnsOC has all unique mat relns (inl. their respective masters);
        ' collMatRelShelf has all mat relns that GO INTO SHELF. (inl. their respective masters)

        For i As Integer = 1 To collMatRelnsOC.Count
            Dim oRelMaster As CD_MaterialRelation

            oRel = collMatRelnsOC.Item(i)

            ' Relations flagged bIsShelf are never made masters or duplicates here.
            If Not oRel.bIsShelf Then    ' Should not change this on any material in the shelf
                ' collMatRelShelf holds the masters found so far, so a match means this relation's
                ' material already has a master.
                oRelMaster = collMatRelShelf.GetSameMatRelation(oRel)
                If oRelMaster Is Nothing Then
                    collMatRelShelf.AddReferenceAtEnd(oRel, 1)
                Else
                    ' replace dup with master
                    collDupMatRelation.AddReference(oRel, False, False)
                    oRel.sMasterMatRelationOID = oRelMaster.sOID ' this is mainly used while post data commit
                End If
            End If
        Next i

        ' Takes each duplicate out of its current placement. sContAreaOID records the container
        ' area it came from; for a corner, that is the corner's own container area. Visible ones
        ' are deleted from the view. Afterwards the duplicate is hidden in both places and marked
        ' to use its master for material planning.
        For Each oRel In m_collDupMatRelation
            If Not oRel.oContainerArea Is Nothing Then
                oRel.sContAreaOID = oRel.oContainerArea.sOID
                oRel.oContainerArea.RemoveContainer(oRel.sOID, False, False)
                If oRel.bIsVisibleInContainerArea Then
                    modMain.oCViewController.Submit(oRel, modMain.enumHint.H_DELETE)
                    bUpdate = True
                End If
            End If

            If Not oRel.oOutsideCorner Is Nothing Then
                ' For a relation in an outside corner, the stored OID is the container area that
                ' owns the corner, not the corner itself.
                oRel.sContAreaOID = oRel.oOutsideCorner.oContainerArea.sOID
                oRel.oOutsideCorner.RemoveContainer(oRel.sOID, False, False)
                If oRel.bIsVisibleInContainerArea Then
                    modMain.oCViewController.Submit(oRel, modMain.enumHint.H_DELETE)
                    bUpdate = True
                End If
            End If
            oRel.bContainerIsVisible = False
            oRel.bContainerIsVisibleInOC = False
            oRel.bIsMasterForMaterialPlanning = False
            oRel.bUseMasterForMaterialPlanning = True
        Next oRel

        ' Resets every master: it plans for itself, has no master OID and no remembered source
        ' area, and is shown as a container. It is then placed according to where it currently is.
        For Each oRel In collMatRelShelf
            oRel.bIsMasterForMaterialPlanning = True
            oRel.bUseMasterForMaterialPlanning = False
            oRel.sMasterMatRelationOID = Nothing
            oRel.bContainerIsVisible = True
            oRel.sContAreaOID = Nothing

            'Add each material both in collDupMatRel and collMatRelShelf to shelf.
            If oRel.oOutsideCorner Is Nothing And oRel.oContainerArea Is Nothing Then
                If bAddToShelf Or bAddToShelfOCrnrOnly Then
                    oOutsideCorner.AddMatRel(oRel, False, False, True, False, False, True, True)
                Else
                    oRel.oOutsideCorner = oOutsideCorner
                End If
                bUpdate = True
            ElseIf Not oRel.oContainerArea Is Nothing And Not oRel.bIsInShelf Then
                ' A container-area master moves to the shelf only if CanBePutIntoShelf(0) allows
                ' it and bAddToShelf is set. bAddToShelfOCrnrOnly has no effect in this branch.
                If oRel.CanBePutIntoShelf(0) Then
                    oContArea = oRel.oContainerArea
                    If bAddToShelf Then
                        ' it has to move to the shelf
                        ' Remove the material relation from container area
                        oContArea.RemoveContainer(oRel.sOID, True, False)

                        ' Put the material relation into shelf.
                        oContArea.AddMatRel(oRel, False, False, True, False, False, True, True)
                    Else
                        ' Dont add it to shelf but allow to add containers
                    End If
                End If
            ElseIf Not oRel.oOutsideCorner Is Nothing And Not oRel.bIsInShelf Then
                If oRel.CanBePutIntoShelf(0) Then
                    oCrnr = oRel.oOutsideCorner
                    ' For outside-corner masters, either flag moves the relation into the corner's
                    ' shelf.
                    If bAddToShelf Or bAddToShelfOCrnrOnly Then
                        ' it has to move to the shelf
                        '  Remove the material relation from OutsideCorner
                        oCrnr.RemoveContainer(oRel.sOID, True, False)
                        oCrnr.AddMatRel(oRel, False, False, True, False, False, True, True)
                    End If
                    bUpdate = True
                End If
            End If

            ' A master that ends up neither visible in the container area nor in the shelf is
            ' inserted into the view, so it appears in the material area and outside corner.
            If Not oRel.bIsVisibleInContainerArea And Not oRel.bIsInShelf Then
                'Insert it
                'Add it to material area and to outside corner
                modMain.oCViewController.Submit(oRel, modMain.enumHint.H_INSERT)
            End If
        Next oRel


        ' When bCalcAndUpdateOC is False, the outside corner's positions and its view are left as
        ' they were after the moves above.
        If bCalcAndUpdateOC Then
            ' Update container positions.
            oOutsideCorner.CalcContainerPositions(False, Nothing)
            ' Update outside corner
            modMain.oCViewController.Submit(oOutsideCorner, modMain.enumHint.H_UPDATE)

        End If

        collMatRelns.RemoveAll()
        collMatRelns = Nothing

        collMatRelnsOC.RemoveAll()
        collMatRelnsOC = Nothing

        collMatRelShelf.RemoveAll()
        collMatRelShelf = Nothing
    End Function

    ''' <summary>
    ''' Returns True if the relation's rectangle overlaps a locked area. System.Drawing's
    ''' IntersectsWith treats rectangles that only share an edge as not overlapping. With
    ''' oLockedAreaToCheck given, only that area is tested and nStartPos is not changed. Otherwise
    ''' every locked area of this container area is tried in order, and the first hit ends the
    ''' search.
    ''' </summary>
    Public Function IsMatRelnCollidinWithLockedAreas(ByRef oMatRelToCheck As CD_MaterialRelation, Optional ByRef nStartPos As Integer = 0, Optional ByRef oLockedAreaToCheck As CD_LockedArea = Nothing) As Boolean
        Dim nMatRelEndPos As Integer
        Dim nMatRelStartPos As Integer

        Dim oMatRelRec As Rectangle
        Dim oLockedAreaRec As Rectangle

        Dim oLockedArea As CD_LockedArea

        nMatRelStartPos = oMatRelToCheck.pGeometry.X
        nMatRelEndPos = oMatRelToCheck.GetTotalLength

        ' The relation's rectangle is built from its X and Y position with GetTotalLength as width
        ' and GetTotalWidth as height.
        oMatRelRec = New Rectangle(oMatRelToCheck.pGeometry.X, oMatRelToCheck.pGeometry.Y, oMatRelToCheck.GetTotalLength, oMatRelToCheck.GetTotalWidth)
        If Not oLockedAreaToCheck Is Nothing Then

            ' With the feature flag on, the locked area has its own X, Y, length and width.
            ' Without it, lStart to lEnd spans the full width of this container area, from Y = 0.
            If modMain.oFeature.IsNewLockedArea Then
                oLockedAreaRec = New Rectangle(oLockedAreaToCheck.lStartX, oLockedAreaToCheck.lStartY, oLockedAreaToCheck.lLength, oLockedAreaToCheck.lWidth)
            Else
                oLockedAreaRec = New Rectangle(oLockedAreaToCheck.lStart, 0, oLockedAreaToCheck.lEnd - oLockedAreaToCheck.lStart, pGeometry.Width)
            End If
            If oLockedAreaRec.IntersectsWith(oMatRelRec) = True Then
                IsMatRelnCollidinWithLockedAreas = True
                oLockedAreaRec = Nothing
                Exit Function
            End If

            oLockedAreaRec = Nothing
        Else

            For Each oLockedArea In collLockedAreas

                If modMain.oFeature.IsNewLockedArea Then
                    oLockedAreaRec = New Rectangle(oLockedArea.lStartX, oLockedArea.lStartY, oLockedArea.lLength, oLockedArea.lWidth)
                Else
                    ' Without the feature flag, a locked area in the list takes the full rectangle
                    ' of its father material relation.
                    oLockedAreaRec = New Rectangle(oLockedArea.oFatherMatRel.pGeometry.X, _
                                oLockedArea.oFatherMatRel.pGeometry.Y, _
                                oLockedArea.oFatherMatRel.GetTotalLength, _
                                oLockedArea.oFatherMatRel.GetTotalWidth)
                End If
                If oLockedAreaRec.IntersectsWith(oMatRelRec) Then
                    IsMatRelnCollidinWithLockedAreas = True
                    ' On a hit, nStartPos is set to the end of the locked area's father relation
                    ' (its X plus total length). For example, X 400 with length 250 gives 650, a
                    ' position just past the blocking relation.
                    nStartPos = oLockedArea.oFatherMatRel.pGeometry.X + oLockedArea.oFatherMatRel.GetTotalLength
                    oLockedAreaRec = Nothing
                    Exit Function
                End If

                oLockedAreaRec = Nothing
            Next oLockedArea
        End If
    End Function

    ''' <summary>
    ''' Checks the part of a relation that runs past the end of this station against locked areas in
    ''' the following container areas. It returns True when there is no next area, when a fully
    ''' crossed area has any locked area, or when the overhang rectangle inside the first area it
    ''' fits in overlaps a locked area there.
    ''' </summary>
    Public Function IsMatRelnCollidinWithLockedAreasInOtherCA(ByRef oMatRelToCheck As CD_MaterialRelation, _
        Optional ByRef oLockedAreaToCheck As CD_LockedArea = Nothing) As Boolean
        Dim oNextContArea As CD_ContainerArea
        Dim oNextLockedArea As CD_LockedArea
        Dim oMatRelRec As Rectangle
        Dim oLockedAreaRec As Rectangle
        Dim nRemainLength As Integer

        ' Only relations whose end passes this station's end reach the following areas. Other
        ' ones fall through and return False.
        If oMatRelToCheck.pGeometry.X + oMatRelToCheck.GetTotalLength() > modMain.oCDAta.oCSettings.oProject.DefaultStationLength Then
            oNextContArea = GetNextContainerArea()
            ' The overhang is the length beyond the station end. With a station length of 1000, X
            ' 800 and length 500, the overhang is 500 - (1000 - 800) = 300.
            nRemainLength = oMatRelToCheck.GetTotalLength() - (modMain.oCDAta.oCSettings.oProject.DefaultStationLength - oMatRelToCheck.pGeometry.X)

            Do
                If oNextContArea Is Nothing Then
                    IsMatRelnCollidinWithLockedAreasInOtherCA = True
                    Exit Function
                End If

                ' If the overhang fits in the next area, it is tested as a rectangle starting at X
                ' = 0 there, and the result is final. In the example, if that area is longer than
                ' 300, a rectangle 300 long at the relation's Y is tested.
                If nRemainLength < oNextContArea.pGeometry.Length Then
                    oMatRelRec = New Rectangle(0, oMatRelToCheck.pGeometry.Y, nRemainLength, oMatRelToCheck.GetTotalWidth())
                    For Each oNextLockedArea In oNextContArea.collLockedAreas
                        If modMain.oFeature.IsNewLockedArea Then
                            oLockedAreaRec = New Rectangle(oNextLockedArea.lStartX, oNextLockedArea.lStartY, oNextLockedArea.lLength, oNextLockedArea.lWidth)
                        Else
                            oLockedAreaRec = New Rectangle(oNextLockedArea.oFatherMatRel.pGeometry.X, _
                                oNextLockedArea.oFatherMatRel.pGeometry.Y, _
                                oNextLockedArea.oFatherMatRel.GetTotalLength, _
                                oNextLockedArea.oFatherMatRel.GetTotalWidth)
                        End If
                        If oLockedAreaRec.IntersectsWith(oMatRelRec) Then
                            IsMatRelnCollidinWithLockedAreasInOtherCA = True
                            oLockedAreaRec = Nothing
                            oMatRelRec = Nothing
                            Exit Function
                        End If
                        oLockedAreaRec = Nothing
                    Next
                    IsMatRelnCollidinWithLockedAreasInOtherCA = False
                    oLockedAreaRec = Nothing
                    oMatRelRec = Nothing
                    Exit Function
                End If

                ' When the overhang covers this whole area, any locked area at all in it counts as
                ' a collision, with no geometry test.
                If oNextContArea.collLockedAreas.Count > 0 Then
                    IsMatRelnCollidinWithLockedAreasInOtherCA = True
                    Exit Do
                End If

                ' Decrement remaining length of mat rel
                nRemainLength = nRemainLength - modMain.oCDAta.oCSettings.oProject.DefaultStationLength

                ' Get next container area
                oNextContArea = oNextContArea.GetNextContainerArea()
                oMatRelRec = Nothing
            Loop Until nRemainLength = 0
        End If
    End Function

    ''' <summary>
    ''' Finds how far containers from other container areas reach into this area, measured in this
    ''' area's coordinates. Returns the largest such end position, or 0 if there is none.
    ''' </summary>
    Private Function GetStartPositionNew() As Integer
        Dim nMaxEndPos As Integer = 0
        Dim nEndPos As Integer = 0

        Dim colItems As ArrayList

        Dim oMatRel As CD_MaterialRelation
        Dim oRect As System.Drawing.Rectangle

        Dim oCANode As Lassalle.Flow.Node

        oCANode = modMain.oCV_Balancing.GetCAFromOID(sOID)
        If Not oCANode Is Nothing Then

            ' Asks the flow diagram for items inside a strip 2 units wide at the node's left edge,
            ' across the node's full height. Only containers crossing the area's start are found.
            colItems = modMain.oCV_Balancing.oForm.AddFlowALB.GetItemsInRectangle(New Rectangle(oCANode.Location.X, oCANode.Location.Y, 2, oCANode.Size.Height))

            For Each oNode As Lassalle.Flow.Node In colItems
                If oNode.Properties("UserData").Value = modMain.enumClassType.CT_CONTAINER Then

                    oMatRel = modMain.oCDAta.GetMatRelFromOID(oNode.Properties("Key").Value)
                    If Not oMatRel Is Nothing Then
                        If Not oMatRel.oContainerArea Is Nothing Then
                            If oMatRel.oContainerArea.sOID <> Me.sOID Then
                                ' Moves the other container's end into this station's coordinates
                                ' by subtracting one station length for each step in sequence
                                ' number. For example, an end at 900 + 300 = 1200 in station 3,
                                ' seen from station 4 with station length 1000, gives 200.
                                nEndPos = oMatRel.pGeometry.X + oMatRel.GetTotalLength - (Me.oStation.GetSequenceNumber - oMatRel.oContainerArea.oStation.GetSequenceNumber) * modMain.oCDAta.oCSettings.oProject.DefaultStationLength

                                If nMaxEndPos < nEndPos Then
                                    nMaxEndPos = nEndPos
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Return nMaxEndPos
    End Function

    ''' <summary>
    ''' Decides what happens to a part bin that exceeds the material area length after its rotation
    ''' was changed. oRotatePBinMA chooses whether the message talks about rotating or removing
    ''' rotation. The flags are passed by reference so the caller carries the user's choice across
    ''' calls. Always returns True.
    ''' </summary>
    Public Function ReportPBsExceedingLengthAfterRotate(ByRef oExceedMatRel As CD_MaterialRelation, ByRef bDoNotRepeatMessage As Boolean, ByRef bNoToAll As Boolean) As Boolean
        Dim sMessage As String

        Dim lResult As enumMsgBoxResult

        If IsSomething(oExceedMatRel) Then
            If IsSomething(oExceedMatRel.oMaterial) AndAlso _
                IsSomething(oExceedMatRel.oMaterial.oContainer) Then

                ' While bDoNotRepeatMessage is True, the dialog is shown. Choosing either "to all"
                ' button sets it to False, so later calls skip the dialog.
                If bDoNotRepeatMessage Then
                    If oRotatePBinMA Then
                        sMessage = gFPrint(modS_Language.TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf
                        sMessage = sMessage & modS_Language.TT("Continue the Rotation of Partbin?") & vbCrLf & vbCrLf & _
                        modS_Language.TT("Yes            : Rotate Partbin") & vbCrLf & _
                        modS_Language.TT("Yes to all     : Rotate all the Partbins") & vbCrLf & _
                        modS_Language.TT("No             : Retain Previous Rotation") & vbCrLf & _
                        modS_Language.TT("No to all      : Retain Previous Rotation for all the Partbins")
                    Else
                        sMessage = gFPrint(modS_Language.TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after removing rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf
                        sMessage = sMessage & modS_Language.TT("Continue Removing Rotation of Partbin?") & vbCrLf & vbCrLf & _
                        modS_Language.TT("Yes            : Remove Rotation of Partbin") & vbCrLf & _
                        modS_Language.TT("Yes to all     : Remove Rotation of all the Partbins") & vbCrLf & _
                        modS_Language.TT("No             : Retain Previous Rotation") & vbCrLf & _
                        modS_Language.TT("No to all      : Retain Previous Rotation for all the Partbins")
                    End If

                    lResult = dlgMsgBox.ShowDialog_Renamed(sMessage, "Rotation Violation", enumMsgBoxIcon.MBI_INFORMATION, "", _
                    modS_Language.TT("Yes"), modS_Language.TT("Yes to all"), modS_Language.TT("No"), modS_Language.TT("No to all"), "")

                    ' Buttons are tested as bits of the result. Yes keeps the changed rotation and
                    ' leaves the flags as they are.
                    If (lResult And enumMsgBoxResult.MBR_BUTTON1) <> 0 Then
                        ' do nothing for this particula mat rel
                    End If

                    ' Yes to all keeps the rotation and only stops the dialog. bNoToAll stays
                    ' False, so later calls change nothing.
                    If (lResult And enumMsgBoxResult.MBR_BUTTON2) <> 0 Then
                        ' do nothing for this particular mat rel but
                        ' turn off this message
                        bDoNotRepeatMessage = False
                    End If

                    ' No puts the relation back to the unrotated state, taking its fixed length
                    ' and width from the container's own geometry.
                    If (lResult And enumMsgBoxResult.MBR_BUTTON3) <> 0 Then
                        ' reset the rotation of this particular mat rel
                        oExceedMatRel.bRotated = False
                        oExceedMatRel.dFixLength = oExceedMatRel.oMaterial.oContainer.pGeometry.Length
                        oExceedMatRel.dFixWidth = oExceedMatRel.oMaterial.oContainer.pGeometry.Width
                    End If

                    ' No to all does the same as No and also sets bNoToAll, so every later call
                    ' without a dialog resets its relation as well.
                    If (lResult And enumMsgBoxResult.MBR_BUTTON4) <> 0 Then
                        ' reset the rotation of this particular mat rel and
                        ' turn off this message
                        oExceedMatRel.bRotated = False
                        oExceedMatRel.dFixLength = oExceedMatRel.oMaterial.oContainer.pGeometry.Length
                        oExceedMatRel.dFixWidth = oExceedMatRel.oMaterial.oContainer.pGeometry.Width
                        bDoNotRepeatMessage = False
                        bNoToAll = True
                    End If
                Else
                    ' repeat the previous action
                    If bNoToAll Then
                        oExceedMatRel.bRotated = False
                        oExceedMatRel.dFixLength = oExceedMatRel.oMaterial.oContainer.pGeometry.Length
                        oExceedMatRel.dFixWidth = oExceedMatRel.oMaterial.oContainer.pGeometry.Width
                    End If
                End If
            End If
        End If
        ReportPBsExceedingLengthAfterRotate = True
    End Function

End Class
