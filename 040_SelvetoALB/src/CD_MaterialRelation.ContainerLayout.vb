' Lays out a material relation's containers inside a material area. It works out how many
' containers fit side by side across the available width and how many positions they take along
' the line. It sets and checks the area's Y position against the aisle, a previous row or a locked
' area. It then places one graphic rectangle per container. The selected planning tab picks the
' counting rules in every method. RecalcMaterialAreaSize stores the per-row count in mvarlBehind
' and the along-line count in mvarlAlongLine, UpdateGraphicInfo sizes collGraphicRelationOIDs to
' GetNumberOfContainers, and lCreateLocalCoordinates reads those stored counts to place each
' rectangle before real coordinates are built; methods that push a name onto oCCallStack pop it on
' each exit path.
Partial Friend Class CD_MaterialRelation
    Implements _CDDataObject

#Region "matPlanVariables"

#End Region

#Region "matPlanFuncs"

    ''' <summary>
    ''' Returns how many container positions the area needs along the line for the current tab. For
    ''' an unlisted tab no Return is reached, so the function yields the Integer default 0.
    ''' </summary>
    Public Function CalcContainersAlongLine() As Integer

        Dim lResult As Integer
        Dim lDummy As Integer
        Dim lContainerPrinciple As Integer
        Dim lNumberOfRows As Integer
        Dim lNumberOfStaples As Integer

        ' The assembly and fixed-area branches use the same formula: one ceil(stack/rows) group of
        ' columns for each full stack, plus ceil(remainder/rows) columns for the leftover
        ' containers.
        Select Case m_eMatPlanSelectedTab
            Case enumMaterialPlaningTab.MPTAB_BRUTTO

                Return lAlongLine(-1, -1, -1)

            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW
                lNumberOfRows = CalcContainersPerRow()

                ' Forcing at least one row keeps the divisions and Mod below from dividing by
                ' zero.
                If lNumberOfRows = 0 Then lNumberOfRows = 1


                ' Ceiling division: columns needed for one full stack. For example, mvarlStaple =
                ' 5 and 2 rows give 5 \ 2 + 1 = 3.
                lContainerPrinciple = mvarlStaple \ lNumberOfRows + IIf(mvarlStaple Mod lNumberOfRows = 0, 0, 1)

                If mvarlBehind > 0 AndAlso mvarlStaple > 0 Then
                    ' Number of complete stacks in the delivered quantity. Continuing the example,
                    ' mvarlBeschickung = 12 gives 12 \ 5 = 2, so lResult = 3 * 2 = 6.
                    lDummy = mvarlBeschickung \ mvarlStaple
                    lResult = lContainerPrinciple * lDummy
                Else
                    lResult = 0
                End If

                If mvarlStaple > 0 Then
                    ' Containers left over after the full stacks: 12 Mod 5 = 2 in the example.
                    lNumberOfStaples = mvarlBeschickung Mod mvarlStaple
                Else
                    lNumberOfStaples = 0
                End If

                If lNumberOfRows > 0 Then
                    ' The leftover containers need their own ceiling of columns: 2 \ 2 + 0 = 1, so
                    ' the example returns 6 + 1 = 7 columns.
                    Return lResult + lNumberOfStaples \ lNumberOfRows + IIf(lNumberOfStaples Mod lNumberOfRows = 0, 0, 1)
                Else
                    Return 0
                End If

            Case enumMaterialPlaningTab.MPTAB_FIXEDAREA
                lNumberOfRows = CalcContainersPerRow()
                ' Unlike the assembly branch, a zero row count here ends the calculation with 0
                ' instead of being raised to 1.
                If lNumberOfRows < 1 Then
                    Return 0
                End If
                ' Same ceiling division as the assembly branch, with m_lContainerPrinciple as the
                ' stack size and m_lNumberOfContainerPerPart as the total.
                lContainerPrinciple = m_lContainerPrinciple \ lNumberOfRows + IIf(m_lContainerPrinciple Mod lNumberOfRows = 0, 0, 1)

                If m_lContainerPrinciple > 0 Then
                    lDummy = m_lNumberOfContainerPerPart \ m_lContainerPrinciple
                    lResult = lContainerPrinciple * lDummy
                Else
                    lResult = 0
                End If

                If m_lContainerPrinciple > 0 Then
                    lNumberOfStaples = m_lNumberOfContainerPerPart Mod m_lContainerPrinciple
                Else
                    lNumberOfStaples = 0
                End If

                If lNumberOfRows > 0 Then
                    Return lResult + lNumberOfStaples \ lNumberOfRows + IIf(lNumberOfStaples Mod lNumberOfRows = 0, 0, 1)
                Else
                    Return 0
                End If

            Case enumMaterialPlaningTab.MPTAB_TRANSFERBELT
                Return 0 'Is not needed to activate this, because lengths are calculated automatically so kst,bsh,ls

            Case Else
                Dim sMessage As String
                sMessage = "This case should not happen!!" & vbNewLine & "No defined MaterialPlanningOption"
                gDebugStop(sMessage)
        End Select
    End Function

    ''' <summary>
    ''' Returns how many containers fit side by side across the available width, clamped to the
    ''' stack size and to the total count of the tab.
    ''' </summary>
    Public Function CalcContainersPerRow() As Integer
        'returns the number of containers in interior material handle , can be 0 if too many containers in Z direction (:-)
        Dim lResult As Integer
        Dim lWidthAvailable As Double

        Select Case m_eMatPlanSelectedTab
            Case enumMaterialPlaningTab.MPTAB_BRUTTO
                ' The gross tab takes the stored value unchanged rather than computing it from
                ' widths.
                lResult = mvarlBehind

            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW

                ' A shelf offers its inner width; otherwise the project's default material area
                ' width is used.
                If m_bIsInShelf Then
                    lWidthAvailable = m_oShelf.pInnerGeometry.Width
                Else
                    lWidthAvailable = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
                End If

                If GetOverallLength(1, mvarbRotated) <> 0 Then
                    ' Integer division of the available width by one container's width. For
                    ' example, a width of 1200 and a container width of 400 give 3.
                    lResult = CInt(lWidthAvailable) \ GetOverallWidth(1, mvarbRotated)
                    ' A container wider than the available width still gets one row, so the area
                    ' overhangs rather than holding no containers.
                    If GetOverallWidth(1, mvarbRotated) > CInt(lWidthAvailable) And lResult = 0 Then
                        lResult = 1 'Then there is nearly not enought space!!!!!!
                    End If

                    ' More rows than containers in a stack or in the total would leave empty rows.
                    ' With a stack of 2, the 3 from the example is cut to 2.
                    If lResult > mvarlStaple Then lResult = mvarlStaple
                    If lResult > mvarlBeschickung Then lResult = mvarlBeschickung
                Else
                    ' A zero overall length skips the width division and falls back to a single
                    ' row.
                    lResult = 1
                End If

            Case enumMaterialPlaningTab.MPTAB_FIXEDAREA

                If m_bIsInShelf Then
                    lWidthAvailable = m_oShelf.pInnerGeometry.Width
                Else
                    lWidthAvailable = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
                End If

                If GetOverallLength(1, mvarbRotated) <> 0 Then
                    lResult = CInt(lWidthAvailable) \ GetOverallWidth(1, mvarbRotated)
                    ' Same width rule as the assembly tab, clamped by the fixed-area stack size
                    ' and container count instead.
                    If (GetOverallWidth(1, mvarbRotated) > CInt(lWidthAvailable) And lResult = 0) Then lResult = 1

                    If lResult > m_lContainerPrinciple Then lResult = m_lContainerPrinciple
                    If lResult > m_lNumberOfContainerPerPart Then lResult = m_lNumberOfContainerPerPart
                Else
                    lResult = 1
                End If

            Case enumMaterialPlaningTab.MPTAB_TRANSFERBELT
                lResult = 0

            Case Else
                Dim sMessage As String
                sMessage = "This case should not happen!!" & vbNewLine & "No defined MaterialPlanningOption"
                gDebugStop(sMessage)
                lResult = 0
        End Select

        Return lResult

    End Function

    ''' <summary>
    ''' Stores fresh row and along-line counts for the assembly and fixed-area tabs, then reports
    ''' whether the resulting total width fits. It returns False for an undefined tab or an
    ''' overflowing width, and True otherwise.
    ''' </summary>
    Public Function RecalcMaterialAreaSize() As Boolean
        oCCallStack.Add("RecalcMaterialAreaSize")
        Dim lWidthAvailable As Double
        Dim lOverallWidth As Double
        Dim sMessage As String

        RecalcMaterialAreaSize = True

        Select Case m_eMatPlanSelectedTab

            ' The gross tab keeps its stored counts but still goes through the width check below.
            Case enumMaterialPlaningTab.MPTAB_BRUTTO

            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW, enumMaterialPlaningTab.MPTAB_FIXEDAREA
                mvarlBehind = CalcContainersPerRow()
                ' mvarlBehind is kept at one or more even when no container fits across, so the
                ' stored count is never 0.
                If mvarlBehind = 0 Then
                    mvarlBehind = 1
                End If
                mvarlAlongLine = CalcContainersAlongLine()

            Case enumMaterialPlaningTab.MPTAB_TRANSFERBELT
                ' The transfer belt has no width check; the call-stack entry is popped before
                ' leaving so the stack stays balanced.
                oCCallStack.RemoveLast()
                Exit Function

            Case Else
                sMessage = "This case should not happen!!" & vbNewLine & "No defined MaterialPlanningOption"
                gDebugStop(sMessage)
                RecalcMaterialAreaSize = False
                oCCallStack.RemoveLast()
                Exit Function

        End Select

        If m_bIsInShelf Then
            lWidthAvailable = m_oShelf.pInnerGeometry.Width
        Else
            lWidthAvailable = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
        End If

        lOverallWidth = GetTotalWidth()

        ' A total width greater than the shelf or default width marks the area as not fitting; the
        ' stored counts are kept anyway.
        If lOverallWidth > lWidthAvailable Then
            RecalcMaterialAreaSize = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Returns how many container rectangles this relation needs. The gross tab multiplies columns
    ''' by rows by layers, for example 3 * 2 * 4 = 24.
    ''' </summary>
    Public Function GetNumberOfContainers() As Integer
        Select Case m_eMatPlanSelectedTab
            Case enumMaterialPlaningTab.MPTAB_BRUTTO 'Brutto
                Return mvarlAlongLine * mvarlBehind * mvarlStaple
            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW 'Montage
                Return mvarlBeschickung
            Case enumMaterialPlaningTab.MPTAB_FIXEDAREA
                Return m_lNumberOfContainerPerPart
            Case enumMaterialPlaningTab.MPTAB_TRANSFERBELT
                ' The transfer belt is always drawn as a single rectangle.
                Return 1
            Case Else
                Dim sMessage As String
                sMessage = "undefined case!"
                gDebugStop(sMessage)
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Sets the area's Y so it sits against the side it belongs to: flush with the far edge on the
    ''' left side or in a shelf, or at 0 otherwise.
    ''' </summary>
    Public Sub ResetYCoordinate(Optional ByRef eSide As enumSide = enumSide.S_NOTHING)
        Dim eMySide As enumSide


        ' The side is chosen in this order: the explicit argument, then the container area's side,
        ' then, with advanced material planning, the outside corner's container area side, which
        ' overrides both.
        eMySide = eSide
        If (eSide = enumSide.S_NOTHING) Then
            If (IsSomething(m_oContainerArea)) Then
                eMySide = m_oContainerArea.eSide
            End If
        End If
        If (oFeature.IsAdvMatPlan) Then
            If (IsSomething(m_oOutsideCorner)) Then eMySide = oOutsideCorner.oContainerArea.eSide
        End If
        If m_bIsInShelf And IsSomething(m_oShelf) Then
            ' In a shelf the area is pushed to the far edge: an inner width of 1500 and a total
            ' width of 400 give Y = 1100.
            pGeometry.Y = m_oShelf.pInnerGeometry.Width - GetTotalWidth()
        Else
            If eMySide = enumSide.S_LEFT Then
                pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - GetTotalWidth()
            Else
                pGeometry.Y = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Places the area's Y after a previous row and a row gap, moves it beside a locked area that
    ''' it cannot share the station length with, and returns whether the final position lies within
    ''' the default material area width.
    ''' </summary>
    Public Function ResetYCoordinateNew(ByVal nRowGap As Double, Optional ByRef eSide As enumSide = enumSide.S_NOTHING, Optional ByRef nPrevRowMaxContHeight As Integer = 0, Optional ByRef oCA As CD_ContainerArea = Nothing) As Boolean
        Dim eMySide As enumSide
        Dim RowGapInMM As Integer = CInt(nRowGap)

        '///M-A analyze if Y coordinate is different from automatic ResetToLeftCorner()

        eMySide = eSide
        ' Any nonzero gap is replaced by the balancing walkway value times 1000. nRowGap is ByVal,
        ' so the caller's value is untouched, and a gap of 0 stays 0.
        If nRowGap <> 0 Then nRowGap = oCDAta.oCSettings.oBalancing.m_WalkWy * 1000 '/// set the default mat. area distance to the aisle

        If (eSide = enumSide.S_NOTHING) Then
            If (IsSomething(m_oContainerArea)) Then
                eMySide = m_oContainerArea.eSide
            End If
        End If
        If m_bIsInShelf And IsSomething(m_oShelf) Then
            pGeometry.Y = m_oShelf.pInnerGeometry.Width - GetTotalWidth()
        Else
            If eMySide = enumSide.S_LEFT Then
                ' Left-side areas are stacked from the far edge inward. For example, a width of
                ' 1500, a previous row of 300, a gap of 100 and a total width of 400 give Y = 700.
                pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - nPrevRowMaxContHeight - nRowGap - GetTotalWidth()
            Else
                ' Right-side areas grow from 0 outward. The same numbers give Y = 400.
                pGeometry.Y = 0 + nPrevRowMaxContHeight + nRowGap
            End If
        End If

        If oFeature.IsNewLockedArea = True Then 'M-A SM2 analyze if fit (reason: locked area may be smaller in length than mat. area)
            If bIsInShelf = False Then 'for Work Cells (Quickstart)
                Dim oSavedLockedArea As CD_LockedArea

                ' IsLockedAreaAtThisLocation tests the footprint at the current pGeometry and
                ' returns the first overlapping locked area through oSavedLockedArea.
                If Me.IsLockedAreaAtThisLocation(pGeometry.X, pGeometry.Y, oSavedLockedArea, oCA) Then
                    If IsSomething(oSavedLockedArea) Then
                        ' The area is only moved sideways when its length does not fit in the
                        ' station length that remains beside the locked area.
                        If Me.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength - oSavedLockedArea.lLength Then
                            If eMySide = enumSide.S_LEFT Then
                                If IsSomething(oSavedLockedArea) Then
                                    ' On the left side the area is moved so its far edge meets the
                                    ' locked area's start Y.
                                    pGeometry.Y = CInt(oSavedLockedArea.lStartY - Me.GetTotalWidth)
                                End If
                            Else
                                If IsSomething(oSavedLockedArea) Then
                                    ' On the right side the area starts just past the locked
                                    ' area's far edge.
                                    pGeometry.Y = CInt(oSavedLockedArea.lWidth + oSavedLockedArea.lStartY)
                                End If
                            End If

                        End If
                    End If
                Else
                    'No problem
                End If
            End If
        End If

        '///M-A analyze if Y coordinate is out of bounds (Print Layout: the line in the Excel sheet which is used to calculate the MatRel.(Ycorr) should be parallel with X axis of the station coordinate system)

        If pGeometry.Y < 0 _
            Or pGeometry.Y > oCDAta.oCSettings.oProject.DefaultMatAreaWidth _
            Or oCDAta.oCSettings.oProject.DefaultMatAreaWidth < Me.GetTotalWidth _
            Or (pGeometry.Y + Me.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth) Then

            ' All four tests use DefaultMatAreaWidth, including when the area sits in a shelf.
            Return False 'M-A there is no place for this MaterialArea (reason: Y coordinate is out of bounds ((negative value, or outside the dimension of a work cell) or the material area width is larger than the work cell dimension ) )

        Else
            Return True 'M-A there is place for this MaterialArea

        End If
    End Function

    ''' <summary>
    ''' Returns True for the first locked area of oCA whose rectangle overlaps this relation's
    ''' current footprint, and passes that area back in oLA. oLA is not changed when nothing
    ''' overlaps or oCA is Nothing.
    ''' </summary>
    Private Function IsLockedAreaAtThisLocation(ByVal PosX As Integer, ByVal PosY As Integer, ByRef oLA As CD_LockedArea, ByRef oCA As CD_ContainerArea) As Boolean

        Dim bRC As Boolean = False
        Dim oLockedAreaRect As Rectangle
        ' The footprint comes from pGeometry and the total length and width, not from PosX and
        ' PosY.
        Dim oMaterialRelationRect As New Rectangle(pGeometry.X, pGeometry.Y, CInt(GetTotalLength), CInt(GetTotalWidth))
        Dim oLockedArea As CD_LockedArea

        If IsSomething(oCA) Then
            For Each oLockedArea In oCA.collLockedAreas

                If oFeature.IsNewLockedArea Then
                    ' With the new locked-area feature, the locked area's own start point and size
                    ' define its rectangle.
                    oLockedAreaRect = New Rectangle(oLockedArea.lStartX, oLockedArea.lStartY, oLockedArea.lLength, oLockedArea.lWidth)
                Else
                    ' Otherwise the locked area takes the footprint of the material relation that
                    ' owns it.
                    oLockedAreaRect = New Rectangle(oLockedArea.oFatherMatRel.pGeometry.X, oLockedArea.oFatherMatRel.pGeometry.Y, CInt(oLockedArea.oFatherMatRel.GetTotalLength), CInt(oLockedArea.oFatherMatRel.GetTotalWidth))
                End If

                ' Rectangle.IntersectsWith does not count shared edges, so an area moved flush
                ' against a locked area no longer counts as overlapping.
                If oLockedAreaRect.IntersectsWith(oMaterialRelationRect) Then
                    bRC = True
                    oLA = oLockedArea

                    Exit For
                End If

                oLockedAreaRect = Nothing

            Next
        End If

        Return bRC
    End Function

    ''' <summary>
    ''' Stores fresh row and along-line counts and returns True only when the relation sits in a
    ''' shelf and both the width of its rows and the length of its columns fit the shelf's inner
    ''' size.
    ''' </summary>
    Public Function RecalculateToFit() As Boolean
        Dim blRet As Boolean = False

        'exit if MatRel cannot be split in Col&Row 
        mvarlBehind = CalcContainersPerRow()
        ' Exit Function returns the implicit function value, which is False, while mvarlBehind
        ' already holds the new count.
        If (mvarlBehind < 1 And eSelectedTab <> enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then Exit Function

        'exit if MatRel cannot be split along the line
        mvarlAlongLine = CalcContainersAlongLine()
        If (mvarlAlongLine < 1 And eSelectedTab <> enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then Exit Function

        'check if the overall size of the shelf if sufficient
        If m_bIsInShelf Then
            ' For example, 2 rows of width 400 = 800 fit a shelf 1000 wide, and 3 columns of
            ' length 600 = 1800 must also be no more than the shelf length.
            If (GetOverallWidth(1, bRotated) * mvarlBehind <= m_oShelf.pInnerGeometry.Width And GetOverallLength(1, bRotated) * mvarlAlongLine <= m_oShelf.pInnerGeometry.Length) Then blRet = True
        End If

        'result
        Return blRet
    End Function

#End Region
    '###  End of Calculate Methods


#Region "GraphicInfo Create Methods"

    ''' <summary>
    ''' Brings the graphic entries into line with the current container count and places them. It
    ''' always returns True and does nothing for a relation that is hidden and has no outside
    ''' corner.
    ''' </summary>
    Public Function UpdateGraphicInfo() As Boolean
        'M-A create subobjects (container positions) which are displayed as rectangle
        oCCallStack.Add("CD_MaterialRelation::UpdateGraphicInfo")
        Dim i As Integer
        Dim m As Integer
        Dim n As Integer
        Dim j As Integer
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oGraphicInfo As CD_GraphicInfo
        Dim oMatRel As _CDDataObject
        Dim oObj As Object

        UpdateGraphicInfo = True

        If Me.bIsVisibleInContainerArea() Or Not Me.oOutsideCorner Is Nothing Then

            ' Only relations with a permanent ID have a backup copy to compare against.
            If Not oCDataMan.IsTempID(mvarsOIDReal) Then
                oObj = oCDataMan.GetDataBackup
                If IsSomething(oObj) Then
                    oMaterialRelation = oCDataMan.GetDataBackup.GetObjFromOID(mvarsOID)

                    oObj = oMaterialRelation
                    If IsSomething(oObj) Then
                        oMaterialRelation = oObj
                        ' When the saved fixed-area flag and the current tab disagree, the old
                        ' rectangles belong to another layout and are all discarded, to be rebuilt
                        ' below.
                        If (oMaterialRelation.bSavedAsFixedArea And Not Me.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) _
                          Or (Not oMaterialRelation.bSavedAsFixedArea And Me.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then
                            Me.collGraphicRelationOIDs.RemoveAll()
                        End If
                    Else
                        If Not oCDAta.IsNewBalancing Then
                        End If
                    End If
                End If

            End If

            m = GetNumberOfContainers()
            If m > collGraphicRelationOIDs.Count Then
                j = m - collGraphicRelationOIDs.Count

                ' Each missing rectangle gets a temporary ID and a back reference to this
                ' relation.
                For i = 1 To j
                    oGraphicInfo = New CD_GraphicInfo
                    oGraphicInfo.sOID = oCDataMan.GetTempOID()
                    oGraphicInfo.oMatRelation = Me
                    collGraphicRelationOIDs.AddReference(oGraphicInfo)
                Next
            ElseIf m < collGraphicRelationOIDs.Count Then
                j = collGraphicRelationOIDs.Count - lNumberOfContainer
                ' Extra rectangles are removed from the end, counting down, so the 1-based indexes
                ' still to be visited stay valid.
                For i = collGraphicRelationOIDs.Count To m + 1 Step -1
                    collGraphicRelationOIDs.Remove(i)
                Next
            End If

            ' Local positions must be set before CreateRealCoordinates, which is called with no
            ' parent object.
            lCreateLocalCoordinates()
            oMatRel = Nothing
            pGeometry.CreateRealCoordinates(oMatRel)
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Locked areas are drawn as one rectangle; one is created only when none exists, and existing
    ''' entries are repositioned, not trimmed.
    ''' </summary>
    Public Function UpdateGraphicInfoLockedArea() As Boolean 'M-A create or modify subobjects (locked areas) which are displayed as rectangle

        oCCallStack.Add("CD_MaterialRelation::UpdateGraphicInfoLockedArea")

        Dim oGraphicInfo As CD_GraphicInfo
        Dim oMatRel As _CDDataObject

        UpdateGraphicInfoLockedArea = True

        If Me.collGraphicRelationOIDs.Count = 0 Then
            oGraphicInfo = New CD_GraphicInfo
            oGraphicInfo.sOID = oCDataMan.GetTempOID()
            oGraphicInfo.oMatRelation = Me
            collGraphicRelationOIDs.AddReference(oGraphicInfo)
        End If

        lCreateLocalCoordinates()
        oMatRel = Nothing
        pGeometry.CreateRealCoordinates(oMatRel)

        oCCallStack.RemoveLast()

    End Function

    '#### Private Methods
    Private Function lCreateLocalCoordinates() As Boolean
        ' Writes local X, Y and Z positions into each graphic entry, using the stored column, row
        ' and layer counts from RecalcMaterialAreaSize.
        oCCallStack.Add("CD_MaterialRelation::lCreateLocalCoordinates")

        Dim lLocX As Double
        Dim lLocY As Double
        Dim lLocZ As Double
        Dim eRealSide As enumSide
        Dim lColumnCounter As Integer
        Dim lRowCounter As Integer
        Dim lLayerCounter As Integer
        Dim lCounter As Integer
        Dim lNumberofContainersProPlatte As Integer
        Dim lArtikelFrei As Integer
        Dim lMonteurFrei As Integer
        Dim lNumberOfRows As Integer
        Dim lNumberOfStaples As Integer
        Dim lNumberOfContainerLayer As Integer
        Dim lContainerPrinciple As Integer

        Dim bCondition As Boolean
        Dim oGraphicInfo As CD_GraphicInfo

        If m_bIsInShelf Then
            ' Shelf placement is always treated as the left side.
            eRealSide = enumSide.S_LEFT
        Else
            eRealSide = eSide
        End If

        lLocX = pGeometry.X       'Roboterkoordinate zwischen Regalreihe und innerem Rand der Kapsel




        ' On the left side the reference Y is the area's far edge, and rows are placed back toward
        ' pGeometry.Y; on the right, rows grow from pGeometry.Y.
        If eRealSide = enumSide.S_LEFT Then
            If m_bIsInShelf And IsSomething(m_oShelf) Then
                lLocY = pGeometry.Y + GetTotalWidth()
            Else
                lLocY = pGeometry.Y + GetTotalWidth()
            End If
        Else
            lLocY = pGeometry.Y
        End If

        If m_bIsInShelf Then
            ' In a shelf the base height is the floor height of the assigned shelf level.
            lLocZ = oShelf.GetShelfLevelByIndex((lShelfLevel)).dFloorHeight
        Else
            lLocZ = pGeometry.Z
        End If

        Select Case eSelectedTab
            Case enumMaterialPlaningTab.MPTAB_BRUTTO
                lNumberofContainersProPlatte = GetNumberOfContainers()

                lMonteurFrei = 1

                ' The running index advances for every grid cell, even cells beyond the container
                ' count, so surplus cells are skipped and the collection is filled in layer,
                ' column, row order.
                For lLayerCounter = 1 To mvarlStaple
                    For lColumnCounter = 1 To mvarlAlongLine
                        For lRowCounter = 1 To mvarlBehind
                            If lMonteurFrei <= lNumberofContainersProPlatte Then
                                oGraphicInfo = collGraphicRelationOIDs.Item(lMonteurFrei)
                                oGraphicInfo.pGeometry.X = CInt(lLocX + (lColumnCounter - 1) * GetOneContainerLength)
                                If eRealSide = enumSide.S_LEFT Then
                                    ' Row 1 on the left side spans from lLocY minus one container
                                    ' width up to lLocY.
                                    oGraphicInfo.pGeometry.Y = CInt(lLocY - lRowCounter * GetOneContainerWidth)
                                Else
                                    oGraphicInfo.pGeometry.Y = CInt(lLocY + (lRowCounter - 1) * GetOneContainerWidth)
                                End If

                                oGraphicInfo.pGeometry.Z = CInt(lLocZ + (lLayerCounter - 1) * GetOneContainerHeight)
                            Else
                                '...do nothing....

                            End If
                            lMonteurFrei += 1
                        Next
                    Next
                Next

            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW, enumMaterialPlaningTab.MPTAB_FIXEDAREA

                lNumberofContainersProPlatte = GetNumberOfContainers()


                If eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGENEW Then
                    lNumberOfContainerLayer = mvarlStaple
                Else
                    lNumberOfContainerLayer = m_lContainerPrinciple
                End If

                lNumberOfRows = mvarlBehind
                lNumberOfStaples = mvarlAlongLine

                ' Columns per stack and the size of the partial column. For example, 5 layers in 2
                ' rows give 2 + 1 = 3 columns per stack and lArtikelFrei = 1.
                lContainerPrinciple = lNumberOfContainerLayer \ lNumberOfRows
                lArtikelFrei = lNumberOfContainerLayer Mod lNumberOfRows

                If lArtikelFrei > 0 And lNumberOfContainerLayer > lNumberOfRows Then
                    lContainerPrinciple += 1
                End If
                lMonteurFrei = 1

                For lColumnCounter = 1 To lNumberOfStaples
                    For lRowCounter = 1 To lNumberOfRows
                        ' Every lContainerPrinciple-th column is the partial one, where only the
                        ' first lArtikelFrei rows are used. With 12 containers over 7 columns,
                        ' columns 3 and 6 hold 1 each and the rest hold 2, and the count cap stops
                        ' after 12.
                        If lColumnCounter Mod lContainerPrinciple = 0 Then
                            If (lRowCounter <= lArtikelFrei Or lArtikelFrei = 0) And lMonteurFrei <= GetNumberOfContainers() Then
                                bCondition = True
                            Else
                                bCondition = False
                            End If
                        Else
                            bCondition = True
                        End If

                        If bCondition And lMonteurFrei <= lNumberofContainersProPlatte Then
                            oGraphicInfo = collGraphicRelationOIDs.Item(lMonteurFrei)
                            oGraphicInfo.pGeometry.X = CInt(lLocX + (lColumnCounter - 1) * GetOneContainerLength)
                            If eRealSide = enumSide.S_LEFT Then
                                oGraphicInfo.pGeometry.Y = CInt(lLocY - lRowCounter * GetOneContainerWidth)
                            Else
                                oGraphicInfo.pGeometry.Y = CInt(lLocY + (lRowCounter - 1) * GetOneContainerWidth)
                            End If

                            ' lLayerCounter is only advanced in the gross loop, so in this branch
                            ' it is 0 and each container sits at lLocZ.
                            oGraphicInfo.pGeometry.Z = CInt(lLocZ + lLayerCounter * GetOneContainerHeight)
                            lMonteurFrei += 1
                        Else
                            '...do nothing....
                        End If
                    Next
                Next

            Case enumMaterialPlaningTab.MPTAB_TRANSFERBELT

                ' The transfer belt uses a single rectangle at the area's own Y, without the
                ' left-side offset.
                oGraphicInfo = collGraphicRelationOIDs.Item(1)

                oGraphicInfo.pGeometry.X = CInt(lLocX)
                If m_bIsInShelf And IsSomething(m_oShelf) Then
                    oGraphicInfo.pGeometry.Y = pGeometry.Y
                Else
                    oGraphicInfo.pGeometry.Y = pGeometry.Y
                End If
                oGraphicInfo.pGeometry.Z = CInt(lLocZ)

            Case Else
                Dim sMessage As String
                sMessage = "This case must not happen!!!"
                gDebugStop(sMessage)
        End Select
        oCCallStack.RemoveLast()
    End Function

#End Region


End Class
