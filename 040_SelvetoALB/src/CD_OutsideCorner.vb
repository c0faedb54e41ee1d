Option Strict Off
Option Explicit On

Imports Lassalle.Flow

Friend Class CD_OutsideCorner
	Implements _CDDataObject
    '****************************************************************
    '*   CLASS:      CD_OutsideCorner
    '*   FILENAME:   CD_OutsideCorner.cls
    '*   CREATED:    08.08.01
    '*   REMARKS:
    '*   Part of ALB project implementation
    '****************************************************************


    Const m_rLevel As Single = 8
    Private m_sName As String 'local copy
    'local copy
    Public pGeometry As C_GeometryEx
    Private mvaroContainerArea As CD_ContainerArea 'local copy
    Private mvarsOID As String 'local copy
    'UPGRADE_NOTE: Upgrade wurde nicht ausgeführt. Klicken Sie hier, für weitere Informationen: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="FB4AC3EA-E471-4660-80B9-FA629D47F8AD"'
    Public mLeftArrow As Lassalle.Flow.Node
    'local copy
    'UPGRADE_NOTE: Upgrade wurde nicht ausgeführt. Klicken Sie hier, für weitere Informationen: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="FB4AC3EA-E471-4660-80B9-FA629D47F8AD"'
    Public mRightArrow As Lassalle.Flow.Node 'local copy
    Private m_collMatRelation As CD_MaterialRelationColl
    'dictionary to hold matreln per page, key as page number
    Private m_DictMatRelnInPageFormat As Generic.Dictionary(Of String, Generic.Dictionary(Of Integer, CD_MaterialRelation))
    'store current page index of displayed page alomg with page info bar control
    Private m_CurrentDisplayPage As Integer

    Private m_eSide As enumSide

    Private m_bDirty As Boolean

    ''' <summary>
    ''' Shared by every outside corner, so ticking "Do not show" suppresses the duplicate-sequence
    ''' message for all of them for the rest of the process.
    ''' </summary>
    Private Shared bCCDoNotShowSeqMessage As Boolean = False

    Public Sub New()
        pGeometry = New C_GeometryEx
        pGeometry.oObject = Me
        m_collMatRelation = New CD_MaterialRelationColl
        ' Pages are numbered from 1, matching the "n/m" label on the corner's node.
        m_CurrentDisplayPage = 1
        m_DictMatRelnInPageFormat = New Generic.Dictionary(Of String, Generic.Dictionary(Of Integer, CD_MaterialRelation))
    End Sub

    Public Function eClass() As enumClassType Implements _CDDataObject.eClass
        eClass = enumClassType.CT_OUTSIDECORNER
    End Function

    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
    End Function

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    Public Function sName() As String Implements _CDDataObject.sName
        ' Built from the container area's name rather than m_sName. Calling it without a container
        ' area raises NullReferenceException.
        sName = "outside corner of " & mvaroContainerArea.sName
    End Function

    ''' <summary>
    ''' The OID is derived from the container area and cached. For example, area "A12" gives
    ''' "A12_OTCORNER". Without an area, the last cached value or the one passed to SetData is
    ''' returned.
    ''' </summary>
    Public Function CDDataObject_sOID() As String
        If Not oContainerArea Is Nothing Then
            mvarsOID = oContainerArea.sOID & "_OTCORNER"
        End If
        CDDataObject_sOID = mvarsOID
    End Function

    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        _CDDataObject_sOID = CDDataObject_sOID()
    End Function

    ''' <summary>
    ''' Returns the cached value without recomputing it. After the container area changes, it
    ''' matches sOID only once sOID has been called.
    ''' </summary>
    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        sOIDReal = mvarsOID
    End Function


    ''' <summary>
    ''' Only the link to the container area is dropped. The bins, pages and arrows stay referenced.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        TearDown = True
        mvaroContainerArea = Nothing
    End Function

    ''' <summary>
    ''' Size follows the container area and X follows the station. Y depends on the side. On the
    ''' left, for example, a left area at Y 500, station width 1000 and area width 300 give 500 +
    ''' 1000 + 300 + 80 = 1880.
    ''' </summary>
    Public Function CalcPosition() As Boolean
        CalcPosition = True

        pGeometry.Width = mvaroContainerArea.pGeometry.Width
        pGeometry.Length = mvaroContainerArea.pGeometry.Length

        Select Case mvaroContainerArea.eSide
            Case enumSide.S_RIGHT
                pGeometry.X = mvaroContainerArea.oStation.pGeometry.X
                pGeometry.Y = 60
            Case enumSide.S_LEFT
                pGeometry.X = mvaroContainerArea.oStation.pGeometry.X
                pGeometry.Y = mvaroContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + mvaroContainerArea.oStation.pGeometry.Width + mvaroContainerArea.pGeometry.Width + 80
            Case Else
                ' The side is neither left nor right. Width and length have already been copied at
                ' this point and False is returned.
                MsgBox("error in calcposition of outside corner: object not initialised")
                CalcPosition = False
        End Select
    End Function

    Friend Sub SetData(ByRef oContainerAreaT As CD_ContainerArea, ByVal sName As String, ByVal sOID As String, Optional ByRef bCloning As Boolean = False)
        oContainerArea = oContainerAreaT
        mvarsOID = sOID
        m_sName = sName
        m_eSide = oContainerAreaT.eSide
    End Sub

    Public Property oContainerArea() As CD_ContainerArea
        Get
            oContainerArea = mvaroContainerArea
        End Get
        Set(ByVal Value As CD_ContainerArea)
            mvaroContainerArea = Value
        End Set
    End Property


    Public Property oLeftDirection() As Lassalle.Flow.Node
        Get
            oLeftDirection = mLeftArrow
        End Get
        Set(ByVal Value As Lassalle.Flow.Node)
            mLeftArrow = Value
        End Set
    End Property


    Public Property oRightDirection() As Lassalle.Flow.Node
        Get
            oRightDirection = mRightArrow
        End Get
        Set(ByVal Value As Lassalle.Flow.Node)
            mRightArrow = Value
        End Set
    End Property

    Public Function sOID() As String
        If Not oContainerArea Is Nothing Then
            mvarsOID = oContainerArea.sOID() & "_OTCORNER"
        End If
        sOID = mvarsOID
    End Function


    ''' <summary>
    ''' Moves a bin or shelf from its current area or corner into this corner and marks it as fixed.
    ''' Returns True on every path.
    ''' </summary>
    Public Function MoveContainer(ByRef oMatRelation As CD_MaterialRelation, ByRef oNewOutsideCorner As CD_OutsideCorner, Optional ByVal bViewIsVisible As Boolean = True) As Boolean
        '08.01.2007 bViewIsVisible parameter to check that the view is visible and Y offset to be considered only when its visible
        Dim nOldX As Integer = 0
        Dim nOldY As Integer = 0
        Dim nNewX As Integer = 0
        Dim nNewY As Integer = 0

        oMatRelation.bFixPos = True
        Dim sStationOID As String = oMatRelation.sStationOID
        Dim eSide As enumSide = oMatRelation.eSide
        Dim oOldContainerArea As CD_ContainerArea = oMatRelation.oContainerArea
        ' Captured before the removals below, because RemoveContainer sets oOutsideCorner on the
        ' relation to Nothing.
        Dim oOldOutsideCorner As CD_OutsideCorner = oMatRelation.oOutsideCorner

        'Only do this if the view is visible
        If bViewIsVisible Then
            Dim nd As Node
            nd = oCV_Balancing.ScreenObjects.ItemByOID(oMatRelation.sOID()).oNode_NET
            ' Pixels are converted to twips so that screen offsets are in the same unit as
            ' pGeometry. Without a visible view all four values stay 0.
            nOldX = CInt(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(nd.Rect.Left))
            nOldY = CInt(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(nd.Rect.Top))
            'hack_obsolete to change the balancing unit to selveto unit
            nd = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oNode_NET
            nNewX = CInt(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(nd.Rect.Left))
            nNewY = CInt(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(nd.Rect.Top))
        End If




        'JUL20 change try the bug of invisible cont
        If IsSomething(oMatRelation.oContainerArea) Then
            ' Both flags are True, so the removal keeps the side and X and leaves shelf membership
            ' alone.
            oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, True, True)
        End If
        If IsSomething(oMatRelation.oOutsideCorner) Then
            oMatRelation.oOutsideCorner.RemoveContainer(oMatRelation.sOID, True, True)
        End If

        If bViewIsVisible Then
            ' The new X is relative to this corner's node. For example, a bin node at 2400 twips
            ' and the corner at 900 give 1500 before snapping.
            oMatRelation.pGeometry.X = nOldX - nNewX
            oMatRelation.pGeometry.X = CheckContainerPosMatching(oMatRelation)
            ' The Y offset is kept only when the whole bin fits inside the corner width. Otherwise
            ' it is clamped to the edges. For example, with width 1200, bin width 400 and offset
            ' 1000, Y becomes 800.
            If nOldY - nNewY >= 0 And nOldY - nNewY + oMatRelation.GetTotalWidth <= Me.pGeometry.Width Then
                oMatRelation.pGeometry.Y = (nOldY - nNewY)
            Else
                If nOldY < nNewY Then oMatRelation.pGeometry.Y = 0
                If (nOldY - nNewY + oMatRelation.GetTotalWidth > Me.pGeometry.Width) Then oMatRelation.pGeometry.Y = Me.pGeometry.Width - oMatRelation.GetTotalWidth
            End If

        End If
        '''''end of change


        oMatRelation.oOutsideCorner = Me
        If bViewIsVisible Then
            oMatRelation.CheckAndRepairYCoordinate()
        End If
        ' Children on every shelf level follow their shelf into this corner and are detached from
        ' any container area.
        If oMatRelation.bIsShelf Then
            For i As Integer = 1 To oMatRelation.oShelf.lShelfLevelsCount
                For Each matrelation As CD_MaterialRelation In oMatRelation.oShelf(i)
                    matrelation.oOutsideCorner = Me
                    matrelation.oContainerArea = Nothing
                Next
            Next
        End If


        If IsSomething(oOldContainerArea) Then
            ' The bin came from a different container area. Containers are merged between that
            ' area and this corner's area, and the old area view is refreshed.
            If Not oOldContainerArea Is oMatRelation.oContainerArea Then
                oCDAta.MergeContainersInSourceAndTarget(oOldContainerArea, oContainerArea, True, False, False)
                oCViewController.Submit(oOldContainerArea, enumHint.H_UPDATE)
            End If
        End If
        If IsSomething(oOldOutsideCorner) Then
            ' The bin came from another outside corner. Its positions are recalculated so its
            ' pages close the gap.
            If Not oOldOutsideCorner Is oMatRelation.oOutsideCorner Then
                oCDAta.MergeContainersInSourceAndTarget(oOldOutsideCorner.oContainerArea, oContainerArea, False, False, False)
                oOldOutsideCorner.CalcContainerPositions(False, Nothing)
                oCViewController.Submit(oOldOutsideCorner, enumHint.H_UPDATE)
            End If
        End If

        ' This runs last so that the own layout includes the moved bin.
        Me.CalcContainerPositions(False, Nothing)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
        Return True
    End Function

    ''' <summary>
    ''' Snaps a dropped X to a nearby edge within 150 units. It compares against the other visible
    ''' bins that are not in a shelf, in collection order, and the first match wins, so that order
    ''' decides between several neighbours in range. For each neighbour it tests start to start,
    ''' then the neighbour's end, then the dropped bin's end against the neighbour's start.
    ''' </summary>
    Public Function CheckContainerPosMatching(ByRef oMatRelation As CD_MaterialRelation) As Integer

        Dim bVIPIsLeft As Boolean
        Dim nMatchingPosX As Integer
        Dim bFoundMatching As Boolean

        Dim VIPPos As Integer = oMatRelation.pGeometry.X
        ' First check for all containers already present(except those in shelves) if they fit
        For Each _MaterialRelation As CD_MaterialRelation In collMatRelation
            'the shelf check is included for shelf
            If oMatRelation.sOID() <> _MaterialRelation.sOID() And _
                        Not _MaterialRelation.bIsInShelf And _
                        _MaterialRelation.bIsVisibleInContainerArea Then
                Dim startPos As Integer = _MaterialRelation.pGeometry.X
                Dim endPos As Integer = startPos + CInt(Math.Round(_MaterialRelation.GetTotalLength(), 0))

                ' First check for matching start positions
                If Math.Abs(startPos - VIPPos) <= 150 Then
                    nMatchingPosX = startPos
                    bFoundMatching = True
                    Exit For
                End If

                ' Then check for matching end positions
                If Math.Abs(endPos - VIPPos) <= 150 Then
                    ' Example: a neighbour at X 1000 with length 500 and a drop at 1450 gives
                    ' 1500. It gives 1506 when both bins are fixed, which leaves a gap of 6.
                    nMatchingPosX = endPos + IIf(_MaterialRelation.bFixPos And oMatRelation.bFixPos, 6, 0)
                    bFoundMatching = True
                    Exit For
                End If

                ' Then check for an end position matching with the right door of the container to be inserted
                If Math.Abs(startPos - VIPPos - Math.Round(oMatRelation.GetTotalLength(), 0)) <= 150 Then
                    ' Example: a bin of length 300 dropped at 1600 next to a neighbour starting at
                    ' 2000. The difference is 2000 - 1600 - 300 = 100, so the bin snaps to 1700
                    ' and ends flush with the neighbour.
                    nMatchingPosX = _MaterialRelation.pGeometry.X - Math.Round(oMatRelation.GetTotalLength(), 0)
                    bFoundMatching = True
                    Exit For
                End If
            End If
        Next

        ' If No matching found check for matching to the start of the Line, end of the Line,
        ' left door of the container to be inserted with containers in this workplace
        ' otherwise no matching container due to other wp is fixed at this VIPPos  
        If Not bFoundMatching Then
            ' Check if near left door
            If Math.Abs(VIPPos) <= 150 Then
                nMatchingPosX = 0
                ' else check if near right door of container to be added but something already
                ' exists in between
            ElseIf Math.Abs(oCDAta.oCSettings.oProject.DefaultStationLength - VIPPos - Math.Round(oMatRelation.GetTotalLength(), 0)) <= 150 Then
                nMatchingPosX = oCDAta.oCSettings.oProject.DefaultStationLength - Math.Round(oMatRelation.GetTotalLength(), 0)
            Else
                nMatchingPosX = VIPPos
            End If
        End If

        Return nMatchingPosX
    End Function

    Friend ReadOnly Property collMatRelation() As CD_MaterialRelationColl
        Get
            collMatRelation = m_collMatRelation
        End Get
    End Property


    Public Sub InsertFixContainerPosition(ByRef oMatRelation As CD_MaterialRelation)
        CalcContainerPositions()
    End Sub


    ''' <summary>
    ''' Lays out all bins into pages and shows only the bins of the displayed page. Returns True on
    ''' every path. When no list is passed, a new one is created and handed back through the ByRef
    ''' argument.
    ''' </summary>
    Public Function CalcContainerPositions(Optional ByRef bCalcOnly As Boolean = False, Optional ByRef listContainersAreasForRecalc As Generic.SortedList(Of Double, CD_OutsideCorner) = Nothing) As Boolean
        Static nRecalcCount As Integer
        Dim bRecalcRequired As Boolean
        Dim oContainers As CD_MaterialRelationColl
        Dim oContainersSeq As CD_MaterialRelationColl
        Dim dicctionary_sameLvlContainers As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        Dim nCurrPos As Integer = 0
        Dim bSuccess As Boolean = True
        ' temp object for VIP
        Dim oMatRelationVIP As CD_MaterialRelation = Nothing
        oContainersSeq = New CD_MaterialRelationColl

        'RM_28-12
        'If listContainersAreasForRecalc is Nothing to initialize the list
        'Else the containers will be sorted based on its sequence and gets added to the list
        If listContainersAreasForRecalc Is Nothing Then listContainersAreasForRecalc = New Generic.SortedList(Of Double, CD_OutsideCorner)
        ' An empty corner paints its container area node green.
        If Me.collMatRelation.Count = 0 Then
            'Default color green
            Dim img As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(Me.oContainerArea.sOID)
            If IsSomething(img) Then
                Dim node As Node = oCV_Balancing.ScreenObjects.ItemByOID(Me.oContainerArea.sOID).oNode_NET
                If Not node Is Nothing Then
                    node.FillColor = System.Drawing.ColorTranslator.FromWin32(modColor.GREEN)
                End If
            End If
        Else
            'If there are matrelation
            oCDAta.MarkInconsistentMatArea(Me)
        End If

        Dim bContainerRevisitRequired As Boolean = False

        Dim nDefaultLength As Integer = oCDAta.oCSettings.oProject.DefaultStationLength
        '1. set pposition for all materail reln first
        Dim yOffSet As Integer = 0
        ' With automatic shelf handling, shelf relations whose shelf holds no bins (IsEmpty 0) are
        ' taken out of this corner, removed from the view and dropped from the shelf collection.
        If oGlobalSettings.bAutomaticShelfHandling Then
            For Each _MaterialRelation As CD_MaterialRelation In collMatRelation
                If _MaterialRelation.bIsShelf Then
                    If Not _MaterialRelation.oShelf Is Nothing Then
                        If _MaterialRelation.oShelf.IsEmpty = 0 Then
                            Call RemoveContainer(_MaterialRelation.sOID, False, False)
                            oCViewController.Submit(_MaterialRelation, enumHint.H_DELETE)
                            oCDAta.collShelves.Remove(_MaterialRelation.oShelf.sOID)
                        End If
                    Else
                        'Note:Need to check if there is an oShelf reference link
                        '     from the material relation to delete it
                    End If
                End If
            Next
        End If


        ' This must run before the page map is cleared below. GetSortedContainers reads the
        ' previous pages so that bins keep their earlier page order.
        oContainers = GetSortedContainers()

        'Loads another dictionary only to maintain the page data information
        'in page wise format for containers inserted per page
        'initially delete all data in this dicitonary
        m_DictMatRelnInPageFormat.Clear()

        Dim pos_x As Integer = 0
        Dim Y_Offset As Integer = 0

        ' Every path ends at SkipAdjustingContainerPosition, which removes the first item, so the
        ' loop runs once per bin.
        While oContainers.Count > 0
            Dim oContainer As CD_MaterialRelation = oContainers.Item(1)
            ' If the container is in a shelf then skip it and dont consider it
            ' for recalc of container positions since we cant perform a shift for
            ' containers in shelves
            If oContainer.bIsInShelf Then
                ' Shelf children are placed by their shelf and are never added to a page.
                GoTo SkipAdjustingContainerPosition
            End If

            oContainer.RecalcMaterialAreaSize()

            ' Bins in a corner are owned by the corner, so any container area link is cleared.
            oContainer.ResetYCoordinate(oContainerArea.eSide)
            oContainer.oOutsideCorner = Me
            oContainer.oContainerArea = Nothing

            If oContainer.bIsShelf Then
                For nShelfLevel As Integer = 1 To oContainer.oShelf.lNumberOfLevels
                    For Each _MaterialRelation As CD_MaterialRelation In oContainer.oShelf(nShelfLevel)
                        _MaterialRelation.oContainerArea = Nothing
                        _MaterialRelation.oOutsideCorner = Me
                    Next
                Next
            End If


            bContainerRevisitRequired = False


SetFixedPos:
            Dim lPosCounter As Integer = 1
            'based on the processed offset for the container go
            'thro' all the pages present and get the target page
            'to which the container is placed into
            For lPosCounter = 1 To m_DictMatRelnInPageFormat.Count
                dicctionary_sameLvlContainers = m_DictMatRelnInPageFormat(CStr(lPosCounter))
                If dicctionary_sameLvlContainers.Count > 0 Then
                    ' sort the dictionary with page seq as key and get the last item
                    ' check if the item can hold this object else create a new page
                    Dim obj As CD_MaterialRelation = dicctionary_sameLvlContainers(dicctionary_sameLvlContainers.Count)
                    'get the start for the added container
                    If (obj.pGeometry.X + obj.GetTotalLength + oContainer.GetTotalLength) < nDefaultLength Then
                        oContainer.pGeometry.X = obj.pGeometry.X + obj.GetTotalLength
                        ' Keys stay 1..Count, so the lookup by Count above always finds the last
                        ' bin of the page.
                        dicctionary_sameLvlContainers.Add(dicctionary_sameLvlContainers.Count + 1, oContainer)
                        bContainerRevisitRequired = True
                        'show view if this page is current page
                        If lPosCounter = m_CurrentDisplayPage Then
                            'show container if hidden
                            If Not oContainer.bContainerIsVisible Or Not oContainer.bContainerIsVisibleInOC Then
                                oContainer.bContainerIsVisible = True
                                oContainer.bContainerIsVisibleInOC = True
                                oCViewController.Submit(oContainer, enumHint.H_INSERT)
                            End If
                        Else
                            oContainer.bContainerIsVisible = False
                            oContainer.bContainerIsVisibleInOC = False
                            oCViewController.Submit(oContainer, enumHint.H_DELETE)
                        End If
                        GoTo SkipAdjustingContainerPosition
                    End If
                End If
            Next

            'If it comes to this point then
            ' 1. if it is the first entry for the page sequence create a new dictionary 
            '    entry with label as 1 or next page sequence of the entry
            ' 2. If not page is already completed now just add the container at the start and
            '    make it as the first container for the next page and increment the index with
            '    next sequence number. Also add it as the container starting container for the 
            '    next page
            If Not bContainerRevisitRequired Then
                'create a new dictionary
                dicctionary_sameLvlContainers = New Generic.Dictionary(Of Integer, CD_MaterialRelation)
                ' A new page always starts at X = Y_Offset, which stays 0 here. The bin gets key
                ' 1, and the page number is Count + 1, which keeps page keys contiguous.
                oContainer.pGeometry.X = Y_Offset
                dicctionary_sameLvlContainers.Add(dicctionary_sameLvlContainers.Count + 1, oContainer)
                lPosCounter = m_DictMatRelnInPageFormat.Count + 1
                m_DictMatRelnInPageFormat.Add(CStr(lPosCounter), dicctionary_sameLvlContainers)
            End If
            'ensure that this new container is not visible if it is not displaying page
            'for it's page seq
            If lPosCounter <> Me.m_CurrentDisplayPage Then
                oContainer.bContainerIsVisible = False
                oContainer.bContainerIsVisibleInOC = False
                Call oCViewController.Submit(oContainer, enumHint.H_DELETE)
            Else
                If Not oContainer.bContainerIsVisible Or Not oContainer.bContainerIsVisibleInOC Then
                    oContainer.bContainerIsVisible = True
                    oContainer.bContainerIsVisibleInOC = True
                    Call oCViewController.Submit(oContainer, enumHint.H_INSERT)
                End If
            End If

SkipAdjustingContainerPosition:
            oContainers.Remove(1)  'always take first
        End While


        ' delete subscreenobjekt
        Dim BubbleMustBeAlive As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID)
        If IsSomething(BubbleMustBeAlive) Then
            Dim nd As Node
            nd = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oNode_NET
            If Not nd Is Nothing Then
                ' No pages means the label shows "1/1" and page 1.
                If Me.m_DictMatRelnInPageFormat.Count = 0 Then
                    nd.Text = "1/1"
                    Me.m_CurrentDisplayPage = 1
                Else
                    While Me.m_CurrentDisplayPage > Me.m_DictMatRelnInPageFormat.Count
                        'step back to the last page
                        nd.Text = CStr(Me.m_DictMatRelnInPageFormat.Count + 1) & "/" & CStr(Me.m_DictMatRelnInPageFormat.Count)
                        Me.ShowContainersInNextPage(enumDirection.DT_LEFT)
                    End While
                    nd.Text = CStr(Me.m_CurrentDisplayPage) & "/" & CStr(Me.m_DictMatRelnInPageFormat.Count)
                End If
            End If
        End If

        'SEP13
        'set Left Right arrows if they are not already
        If Not (oLeftDirection Is Nothing) And Not (oRightDirection Is Nothing) Then
            ' Only when both arrows are still in the diagram. Setting ZOrder to the last index
            ' puts them at the top of the drawing order.
            If oCV_Balancing.oForm.AddFlowALB.Items.Contains(oLeftDirection) And oCV_Balancing.oForm.AddFlowALB.Items.Contains(oRightDirection) Then
                oLeftDirection.Selected = True
                oRightDirection.Selected = True
                oLeftDirection.Selected = False
                oRightDirection.Selected = False
                oLeftDirection.ZOrder = oCV_Balancing.oForm.AddFlowALB.Items.Count - 1
                oRightDirection.ZOrder = oCV_Balancing.oForm.AddFlowALB.Items.Count - 1
            End If
        End If



        'THIS IS ONE FOR DRAG & DROP
        If Not bCalcOnly Then
            Dim VIP_OffSet As Integer 'Number
            VIP_OffSet = GetLastFloatingEndPosition()
            If VIP_OffSet > nDefaultLength Then
            Else
                yOffSet = 0
            End If
        End If

        'AUG08
        If oGlobalSettings.bAutomaticShelfHandling Then
            ' Same shelf cleanup as above, applied to the container area's own collection.
            For Each _MaterialRelation As CD_MaterialRelation In oContainerArea.collMatRelation
                If _MaterialRelation.bIsShelf Then
                    If Not _MaterialRelation.oShelf Is Nothing Then
                        If _MaterialRelation.oShelf.IsEmpty = 0 Then
                            Call oContainerArea.RemoveContainer(_MaterialRelation.sOID, False, False)
                            oCViewController.Submit(_MaterialRelation, enumHint.H_DELETE)
                            oCDAta.collShelves.Remove(_MaterialRelation.oShelf.sOID)
                        End If
                    End If
                End If
            Next
        End If

        oContainers = Nothing
        'Polaris7.8
        'Container positions are rejusted to avoid filling the OC space twice and few automatic containers are not inserted successfully in to OC
        'The automatization procedure is reinvoked
        If bRecalcRequired Then
            nRecalcCount += 1
            If nRecalcCount < 50 Then
                Call CalcContainerPositions()
            Else
                gDebugStop("")
                nRecalcCount = 0
            End If

        End If
        Return bSuccess
    End Function


    Private Function GetSortedContainers() As CD_MaterialRelationColl

        Dim settings As C_Settings
        Dim nLastX As Integer
        Dim nLastXMatrelation As CD_MaterialRelation
        Dim oMatRelationVIP As CD_MaterialRelation
        Dim container As CD_MaterialRelation

        Dim bAllContainersNotSortedYet As Boolean
        Dim pageDictionary As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        Dim containersInCurrentPage As CD_MaterialRelationColl
        Dim resultParts As CD_MaterialRelationColl = New CD_MaterialRelationColl

        ' NEW CODE 
        ' Step1: Build a CD_MaterialRelationColl consisting all sorted containers
        ' Fill sorted containers from dictionary
        If Not m_DictMatRelnInPageFormat.Count = 0 Then

            For i As Integer = 1 To Me.m_DictMatRelnInPageFormat.Count
                ' There must always be a dictionary present for every page
                If m_DictMatRelnInPageFormat.ContainsKey(CStr(i)) Then

                    pageDictionary = m_DictMatRelnInPageFormat(CStr(i))
                    If IsSomething(pageDictionary) Then

                        ' Sort containers in each page by the Key()
                        ' gather containers
                        For j As Integer = 1 To pageDictionary.Count

                            If pageDictionary.ContainsKey(j) Then
                                ' Loop through dictionary and add items sorted based on key
                                container = pageDictionary(j)
                                If IsSomething(container) Then

                                    If collMatRelation.IsItem(container.sOID) AndAlso Not collMatRelation(container.sOID).bIsInShelf Then
                                        ' ok, it is in our collection
                                        ' add parent container
                                        If Not resultParts.IsItem(collMatRelation(container.sOID).sOID) Then
                                            resultParts.AddReferenceAtEnd(collMatRelation(container.sOID), 1)
                                        End If

                                        If container.bIsShelf Then

                                            For nlevelCount As Integer = 1 To container.oShelf.lNumberOfLevels
                                                'adding matrels in right sequence
                                                For Each MatRelation As CD_MaterialRelation In container.oShelf.collMatRelation(nlevelCount)

                                                    'Without sequence checking directly adding
                                                    If collMatRelation.IsItem(MatRelation.sOID) Then
                                                        'add container, that is in shelf in parts output if...
                                                        If Not resultParts.IsItem(collMatRelation(MatRelation.sOID).sOID) Then

                                                            resultParts.AddReferenceAtEnd(collMatRelation(MatRelation.sOID), 1)
                                                        End If
                                                    End If
                                                Next
                                            Next

                                        End If
                                    Else
                                        ' the item is now in page format and child(container=parent) is in shelf.
                                        ' add parent(shelf) container
                                        If collMatRelation.IsItem(container.sOID) AndAlso collMatRelation(container.sOID).bIsInShelf AndAlso collMatRelation.IsItem(container.oShelf.oFatherMatRel.sOID) Then
                                            If Not resultParts.IsItem(collMatRelation(container.oShelf.oFatherMatRel.sOID).sOID) Then
                                                resultParts.AddReferenceAtEnd(collMatRelation(container.oShelf.oFatherMatRel.sOID), 1)
                                            End If
                                            ' fetch the containers in shelf and insert them
                                            For nLevelCount As Integer = 1 To container.oShelf.lNumberOfLevels
                                                'adding matrels in right sequence
                                                For Each MatRelation As CD_MaterialRelation In container.oShelf.collMatRelation(nLevelCount)

                                                    'Without sequence checking directly adding
                                                    If collMatRelation.IsItem(MatRelation.sOID) Then
                                                        'add container, that is in shelf in parts output if...
                                                        If Not resultParts.IsItem(collMatRelation(MatRelation.sOID).sOID) Then

                                                            resultParts.AddReferenceAtEnd(collMatRelation(MatRelation.sOID), 1)
                                                        End If
                                                    End If

                                                Next
                                            Next
                                        ElseIf container.bIsShelf AndAlso Not collMatRelation.IsItem(container.sOID) Then
                                            ' dictionary seems to have an item thats been removed(manually removed from shelf).
                                            'we need to find its new parent to build the container from that container. most probably
                                            ' it will be somewhere in the collMatRelation. find it and build on top from there
                                            For Each MatRelation As CD_MaterialRelation In collMatRelation

                                                ' first check if the flag to check for manually removed from parent shelf is true.
                                                'can be set only when the item is manually removed from shelf.
                                                If Not String.IsNullOrEmpty(MatRelation.strWasInShelf) Then
                                                    If container.sOID() = MatRelation.strWasInShelf Then
                                                        ' so this we assume is the new container we are looking for
                                                        If collMatRelation.IsItem(MatRelation.sOID) Then
                                                            'add container, that is in shelf in parts output if...
                                                            If Not resultParts.IsItem(collMatRelation(MatRelation.sOID).sOID) Then
                                                                resultParts.AddReferenceAtEnd(collMatRelation(MatRelation.sOID), 1)
                                                            End If
                                                        End If

                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' Lastly add the manually conrainers which are not in shelves or are not in page format or been removed from the shelves
        ' Note-1:Those containers which were manually removed from shelves and not inserted in page should be added
        ' at the front of the new dictionary. Since the last page might not have space for these containers
        For j As Integer = 1 To collMatRelation.Count

            ' need to check if its removed manually from the shelf manually and its parent has moved 
            ' then dont add it immediately and at the same time we need to trace the parent to
            ' grow the page format. Since all the containers are located in page format we should
            ' come back to check the presence of its parent, if the parent is present then skip
            ' if the another parent is present, invoke insertfixposition of the page format with
            ' the parent and trace the parent. Trace means follow the parent to its page format

            'FetchContainer in page format to check and remove the 
            container = collMatRelation(j)

            ' A bin taken out of a shelf by hand is placed directly after its former shelf. It is
            ' placed only when that shelf is already in the result, and it is passed the index i +
            ' 1. strWasInShelf is cleared either way, so the next layout treats it as a plain bin.
            If Not String.IsNullOrEmpty(container.strWasInShelf) AndAlso _
                  container.bManuallyRemovedFromShelf Then

                'Find its parent if present in the page format
                ' since we are adding from the start, the firstsincetime rule is followed.
                ' Heirarchy will be maintained while getting outside the shelf
                For i As Integer = 1 To resultParts.Count
                    Dim parent As CD_MaterialRelation = resultParts.Item(i)
                    If container.strWasInShelf = parent.sOID Then
                        ' parent container found and add this container next to the parent
                        ' Now get the container and add it next to its parent
                        If collMatRelation.IsItem(container.sOID) Then
                            'add container, that is in shelf in parts output if...
                            If Not resultParts.IsItem(collMatRelation(container.sOID).sOID) Then
                                resultParts.AddReferenceAtBegining(collMatRelation(container.sOID), i + 1)
                            End If
                        End If
                    End If
                Next

                ' set the shelf flag to false
                'NOV4
                container.strWasInShelf = Nothing
            Else
                'AUG05
                If Not container.bIsInShelf And Not resultParts.IsItem(container.sOID) Then
                    'add container, that stands alone and was not already added to part output...
                    ' modified on oct 09 to consider the containers that are not in page format
                    ' but also not part of shelf format
                    resultParts.AddReferenceAtEnd(container, 1)
                End If

            End If

        Next

        Return resultParts

    End Function


    Private Function DistributeContainersInPages() As CD_MaterialRelationColl
        Dim numPages As Integer
        Dim containerPosInPage As Integer
        For Each container As CD_MaterialRelation In Me.collMatRelation
            numPages = CInt((container.oStrOCPageSeq.Substring(1, container.oStrOCPageSeq.IndexOf("."))))
            'design thought
            ' create n pages and fill with each container in orderly fashin
            container.oStrOCPageSeq.Remove(".", "")

        Next
    End Function

    ''' <summary>
    ''' Scans from the end and returns the end X of the last bin that is neither fixed nor in a
    ''' shelf, or 0 if there is none. For example, X 1200 with length 449.6 gives 1650.
    ''' </summary>
    Public Function GetLastFloatingEndPosition() As Integer
        Dim oTempCont As CD_MaterialRelation
        Dim lastEndPosFreeContainer As Integer = 0
        For lContIndex As Integer = Me.collMatRelation.Count To 1 Step -1
            oTempCont = Me.collMatRelation.Item(lContIndex)
            If Not oTempCont.bFixPos And Not oTempCont.bIsInShelf Then
                lastEndPosFreeContainer = CInt(oTempCont.pGeometry.X + Math.Round(oTempCont.GetTotalLength(), 0))
                Exit For
            End If
        Next lContIndex
        Return lastEndPosFreeContainer
    End Function

    'cause a flash mess!!!! during crash
    Public Sub RemoveContainer(ByRef sMatOID As String, Optional ByRef bDoNotDeleteSideFromContainer As Boolean = False, Optional ByRef bDoNotConsiderForShelves As Boolean = False)

        Dim matRelation As CD_MaterialRelation

        ' An OID not held by this corner is ignored.
        If Not m_collMatRelation.IsItem(sMatOID) Then Exit Sub
        matRelation = m_collMatRelation.Item(sMatOID)
        ' The relation leaves the collection before the shelf handling, so a nested call for the
        ' shelf father does not find it again.
        m_collMatRelation.Remove(sMatOID)

        If IsSomething(matRelation) Then
            ' With bDoNotConsiderForShelves the relation keeps its shelf.
            If matRelation.bIsInShelf And Not bDoNotConsiderForShelves Then
                ' If the matRelation is in Shelf then remove it too
                ' also remove the shelf as the father in the matrelation
                With matRelation
                    Dim oldShelf As CD_Shelf = matRelation.oShelf
                    matRelation.oShelf.collMatRelation(matRelation.lShelfLevel).Remove(matRelation.sOID)
                    matRelation.bIsInShelf = False
                    ' The shelf's father relation is removed through whichever holder it has,
                    ' checking the container area first. Its view and shelf record are then
                    ' removed too.
                    If oldShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling Then

                        With oldShelf
                            If IsSomething(.oFatherMatRel) Then

                                If Not (.oFatherMatRel.oContainerArea Is Nothing) Then
                                    .oFatherMatRel.oContainerArea.RemoveContainer(.oFatherMatRel.sOID, bDoNotDeleteSideFromContainer, bDoNotConsiderForShelves)
                                ElseIf Not (.oFatherMatRel.oOutsideCorner Is Nothing) Then
                                    .oFatherMatRel.oOutsideCorner.RemoveContainer(.oFatherMatRel.sOID, bDoNotDeleteSideFromContainer, bDoNotConsiderForShelves)
                                End If


                                oCViewController.Submit(.oFatherMatRel, enumHint.H_DELETE)
                                oCDAta.collShelves.Remove(.sOID)
                            End If
                        End With
                    End If
                End With
            End If
            ' The station link and the corner link are always cleared. Side and X are reset only
            ' when the caller does not ask to keep them.
            matRelation.sStationOID = ""
            If Not bDoNotDeleteSideFromContainer Then
                matRelation.eSide = enumSide.S_NOTHING
                matRelation.pGeometry.X = 0
            End If
            matRelation.oOutsideCorner = Nothing
        End If
    End Sub

    Private Sub RemoveContainersFromOC(ByVal oContainersColl As CD_MaterialRelationColl, ByVal oOutsideCorner As CD_OutsideCorner, ByRef listOutsideCornersForRecalc As Generic.SortedList(Of Double, CD_OutsideCorner), Optional ByRef bRemoveAll As Boolean = False)
        oCCallStack.Add("CD_Data::RemoveContainersFromCA")
        On Error GoTo errhandler
        Dim oMatRel As CD_MaterialRelation

        For Each oMatRel In oContainersColl
            ' Locked relations are never removed. bRemoveAll also takes fixed bins and shelf
            ' children, while otherwise shelf children are removed without queuing their corner.
            If Not oMatRel.bIsLockedArea Then
                If bRemoveAll Then
                    'remove also fixed containers
                    'remove the cont only when the cont is in oc
                    If Not oMatRel.oOutsideCorner Is Nothing AndAlso oMatRel.oOutsideCorner.collMatRelation.IsItem(oMatRel.sOID) Then
                        If oMatRel.oOutsideCorner IsNot oOutsideCorner AndAlso Not listOutsideCornersForRecalc.ContainsValue(oMatRel.oOutsideCorner) Then
                            ' The queue key is the station sequence plus side / 10. For example,
                            ' sequence 7 and side value 2 give 7.2. Each other corner is queued
                            ' once. Another corner with an equal key makes SortedList.Add raise,
                            ' which jumps to errhandler.
                            listOutsideCornersForRecalc.Add(oMatRel.oContainerArea.oStation.GetSequenceNumber + oMatRel.oContainerArea.eSide / 10, oMatRel.oOutsideCorner)
                        End If
                        oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)

                    End If
                Else
                    'only removes free floating containers
                    'remove the cont only when the cont is in oc
                    If Not oMatRel.oOutsideCorner Is Nothing AndAlso oMatRel.oOutsideCorner.collMatRelation.IsItem(oMatRel.sOID) Then
                        If Not oMatRel.bIsInShelf Then
                            If oMatRel.oOutsideCorner IsNot oOutsideCorner AndAlso Not listOutsideCornersForRecalc.ContainsValue(oMatRel.oOutsideCorner) Then
                                listOutsideCornersForRecalc.Add(oMatRel.oContainerArea.oStation.GetSequenceNumber + oMatRel.oContainerArea.eSide / 10, oMatRel.oOutsideCorner)
                            End If
                        End If
                        oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)
                    End If
                End If
            End If
        Next


' Reached both after the loop and on error. The call stack entry is popped on both paths, and the
' report is written only when an error is set.
errhandler:
        If Err.Number <> 0 Then gReportError("CD_Data::RemoveContainersFromCA", Err.Number, Err.Description, False, 16, "")
        oCCallStack.RemoveLast()

    End Sub


    Public Function ShowContainersInNextPage(ByRef nDirection As enumDirection) As Boolean


        Dim _dictMatReln As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        Dim _pageSeq As Integer
        Dim _matRelation As CD_MaterialRelation
        Dim _shelf As CD_Shelf
        Dim index As Integer

        'get current display page, avoids any error at any later time due to timespan in execution
        Dim current_Displaypage As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(Me.sOID)
        If IsSomething(current_Displaypage) Then
            Dim node As Node = oCV_Balancing.ScreenObjects.ItemByOID(Me.sOID).oNode_NET
            If Not node Is Nothing Then
                Dim strOutsideCornerPageState As String = node.Text
                ' The label must hold "n/m". Text without "/" makes Substring raise.
                Me.m_CurrentDisplayPage = CInt(strOutsideCornerPageState.Substring(0, strOutsideCornerPageState.IndexOf("/")))
            End If
        End If

        Dim ncurrentDisplayPageInOC As Integer = m_CurrentDisplayPage
        If nDirection = enumDirection.DT_RIGHT Then
            Me.m_CurrentDisplayPage += 1
        ElseIf nDirection = enumDirection.DT_LEFT Then
            Me.m_CurrentDisplayPage -= 1
        End If
        ' A step off either end restores the page and returns False without touching any bin.
        If m_CurrentDisplayPage < 1 Or m_CurrentDisplayPage > m_DictMatRelnInPageFormat.Count Then
            'page displayed is invalid so return
            m_CurrentDisplayPage = ncurrentDisplayPageInOC
            Return False
        End If
        ' First make all the containers invisible for the current page
        If ncurrentDisplayPageInOC <= m_DictMatRelnInPageFormat.Count Then
            _dictMatReln = m_DictMatRelnInPageFormat(CStr(ncurrentDisplayPageInOC))
            If IsSomething(_dictMatReln) Then
                For j As Integer = 1 To _dictMatReln.Count
                    'check the values from collmatrel
                    _matRelation = oCDAta.colMaterialRelations.Item(_dictMatReln.Item(j).sOID)
                    If _matRelation Is Nothing Then
                        _shelf = oCDAta.collShelves.GetObjFromOID(_dictMatReln.Item(j).oShelf.sOID)
                        If Not _shelf Is Nothing Then
                            _matRelation = _shelf.oFatherMatRel
                        End If
                    End If
                    ' Hiding the old page only clears the flags. The view is updated for the new
                    ' page below.
                    If IsSomething(_matRelation) AndAlso Me.collMatRelation.IsItem(_matRelation.sOID) AndAlso Me.sOID = _matRelation.oOutsideCorner.sOID Then
                        collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisibleInOC = False
                        collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisible = False
                    End If

                Next
            End If
        End If

        'assign the mem var caller page Dic with the m_DictMatRelnInPage
        ' Based on the current page information make the containers visible in dictionary
        If IsSomething(m_DictMatRelnInPageFormat) Then
            'If there is no page available to show the containers then the dict will be empty
            If m_CurrentDisplayPage <= m_DictMatRelnInPageFormat.Count Then
                _dictMatReln = m_DictMatRelnInPageFormat(CStr(m_CurrentDisplayPage))
                If IsSomething(_dictMatReln) Then
                    For j As Integer = 1 To _dictMatReln.Count
                        'check the values from collmatrel
                        _matRelation = oCDAta.colMaterialRelations.Item(_dictMatReln.Item(j).sOID)
                        If _matRelation Is Nothing Then
                            _shelf = oCDAta.collShelves.GetObjFromOID(_dictMatReln.Item(j).oShelf.sOID)
                            If Not _shelf Is Nothing Then
                                _matRelation = _shelf.oFatherMatRel
                            End If
                        End If
                        ' Also check if the container belongs to this outsidecorner
                        If IsSomething(_matRelation) AndAlso Me.collMatRelation.IsItem(_matRelation.sOID) AndAlso Me.sOID = _matRelation.oOutsideCorner.sOID Then
                            If Not _matRelation.bContainerIsVisible Then
                                collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisibleInOC = True
                                collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisible = True
                                ' Only bins that are not shelf children are inserted into the
                                ' view, since shelf children are drawn with their shelf.
                                If Not (collMatRelation.GetObjFromOID(_matRelation.sOID).bIsInShelf) Then oCViewController.Submit(collMatRelation.GetObjFromOID(_matRelation.sOID), enumHint.H_INSERT)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        'part page info in the outside corner must be updated to current page in graphics page
        'the below will fire recalc and rebuild will have issue.
        'so make the screenobjects node is changed alone.

        Dim current_Displaypage1 As CV_ScreenObject = oCV_Balancing.ScreenObjects.ItemByOID(Me.sOID)
        If IsSomething(current_Displaypage1) Then
            Dim node As Node = oCV_Balancing.ScreenObjects.ItemByOID(Me.sOID).oNode_NET
            If Not node Is Nothing Then

                If Me.m_DictMatRelnInPageFormat.Count = 0 Then
                    ' No pages still shows "/1", the same form as GetPageInfoFormat.
                    node.Text = Me.m_CurrentDisplayPage.ToString & "/1"
                Else
                    node.Text = Me.m_CurrentDisplayPage.ToString & "/" & Me.m_DictMatRelnInPageFormat.Count.ToString
                End If

            End If
        End If

        Return True
    End Function

    Friend ReadOnly Property eSide() As enumSide
        Get
            ' Read live from the container area. It raises when no area is set.
            eSide = mvaroContainerArea.eSide
        End Get
    End Property


    ''' <summary>
    ''' Clones the template shelf onto a new father relation with a temporary OID. The Y value sits
    ''' the shelf against the far edge. For example, an area width of 1200 and a shelf width of 400
    ''' give 800.
    ''' </summary>
    Public Function AddShelf(ByRef oShelf As CD_Shelf) As CD_Shelf
        Dim oNewMatRel As New CD_MaterialRelation
        Dim oNewShelf As CD_Shelf = oShelf.Clone(oNewMatRel)

        oNewShelf.sOID = oCDataMan.GetTempOID()
        oNewShelf.sOIDReal = oNewShelf.sOID
        oNewMatRel.SetData("FatherMatRelOf" & oNewShelf.sOID, "FatherMatRelOf" & oNewShelf.sOIDReal, "", 1, 1, 1, 1, False, 0, 0, 0, False, False, 1, oNewShelf, False, True)
        Call AddMatRel(oNewMatRel, False, False, True, False, False, True, False)
        oNewMatRel.pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - oShelf.pOuterGeometry.Width
        ' collect shelf in collection and process object. Important: collect at very end!
        oCDAta.collShelves.AddReference(oNewShelf)
        Return oNewShelf
    End Function

    ''' <summary>
    ''' Tries existing shelves first. This happens when automatic placement is requested or the bin
    ''' is already in a shelf, and only if CanBePutIntoShelf(0) allows it.
    ''' </summary>
    Public Function AddMatRel(ByRef oMatRel As CD_MaterialRelation, Optional ByRef bCalcOnly As Boolean = False, Optional ByRef bAskResetManualRemoved As Boolean = False, Optional ByRef bResetManualRemoved As Boolean = True, Optional ByRef bAddContainerBunch As Boolean = False, Optional ByRef bShowShelfIsFullHint As Boolean = False, Optional ByRef bAutomaticallyPutIntoShelf As Boolean = True, Optional ByRef bDoNotCareForEnoughFreeSpace As Boolean = False) As Boolean
        ' The member oContainerArea of oMatRel is NOT set!
        Dim oMatRelContainerArea As CD_ContainerArea = oMatRel.oContainerArea


        ' First check if oMatRel can be put into a shelf (if so do it automatically)
        Dim ePutIntoShelfReturn As enumShelfReturnValue
        Dim bTriedPutIntoShelf As Boolean

        'AutomaticallyPut is done only for stand alone AddMatRels and not in CopyDataBetweenWPs
        If bAutomaticallyPutIntoShelf Then
            bTriedPutIntoShelf = True
        Else
            If oMatRel.bIsInShelf Then
                bTriedPutIntoShelf = True
            Else
                bTriedPutIntoShelf = False
            End If
        End If

        If bTriedPutIntoShelf And oMatRel.CanBePutIntoShelf(0) Then
            ' A bin removed by hand goes back into a shelf only after the user agrees, or, without
            ' asking, only when bResetManualRemoved is True.
            If oMatRel.bManuallyRemovedFromShelf Then
                'ask customer if he really wants to force this
                If bAskResetManualRemoved Then
                    Dim nResult As MsgBoxResult
                    nResult = MsgBox(gFPrint(TT("The container %1 was removed manually from a shelf.") & vbNewLine & TT("Would you like to put it in a shelf?"), oMatRel.GetID()), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                    If nResult = MsgBoxResult.No Then
                        GoTo PUT_FAILED
                    End If
                ElseIf Not bResetManualRemoved Then
                    GoTo PUT_FAILED
                End If
            End If
            ' try to put into all shelves with same definition and same free length
            For Each _MaterialRelation As CD_MaterialRelation In collMatRelation
                If _MaterialRelation.bIsShelf Then
                    ePutIntoShelfReturn = oMatRel.bPutIntoShelf(_MaterialRelation.oShelf, bCalcOnly)
                    Select Case ePutIntoShelfReturn
                        Case enumShelfReturnValue.SRV_OK
                            If Not bCalcOnly Then
                                oMatRel.sStationOID = oContainerArea.oStation.sOID()
                                oMatRel.oOutsideCorner = Me
                            End If
                            AddMatRel = True
                            Exit Function
                        Case enumShelfReturnValue.SRV_FULL
                            If Not bCalcOnly And _MaterialRelation.bIsInShelf Then
                                _MaterialRelation.oShelf.Remove(oMatRel)
                            End If
                    End Select

                End If
            Next
            ' if we reach here, the container cannot be part of any existing shelf
            If ePutIntoShelfReturn = enumShelfReturnValue.SRV_FULL Then
                ' The hint is shown only without automatic shelf handling, when the caller asks
                ' for it and the user has not suppressed it.
                If Not oGlobalSettings.bAutomaticShelfHandling And bShowShelfIsFullHint Then
                    If Not oGlobalSettings.bDoNotShowShelfIsFullHint Then
                        Dim sMsg2 As String
                        If oMatRel.HasContainer() Then
                            sMsg2 = gFPrint(TT("No matching shelf with enough free space was found, the parts bin %1 will be placed on the floor."), oMatRel.GetID())
                        Else
                            sMsg2 = gFPrint(TT("No matching shelf with enough free space was found, the parts bin for part %1 will be placed on the floor."), oMatRel.GetID())
                        End If
                        dlgMsgBox.ShowDialog_Renamed(sMsg2, TT("Automatic Line Balancing"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), TT("OK"), "", "", "", "")
                        If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                            oGlobalSettings.bDoNotShowShelfIsFullHint = True
                        End If
                    End If
                End If
            End If

            If oGlobalSettings.bAutomaticShelfHandling Then
                ' A standard shelf for the bin's default level is added to this corner. If the bin
                ' does not go in, that shelf is removed again.
                Dim oShelf As CD_Shelf = oCDAta.getStandardShelf(oMatRel.lDefaultShelfLevel)
                If IsSomething(oShelf) Then
                    If Not bCalcOnly Then
                        oShelf = AddShelf(oShelf)
                        oMatRel.oOutsideCorner = Me
                        If oMatRel.bPutIntoShelf(oShelf, False) <> enumShelfReturnValue.SRV_OK Then
                            Call RemoveContainer(oShelf.oFatherMatRel.sOID, False, False)
                            oCDAta.collShelves.Remove(oShelf.sOID)
                        Else
                            AddMatRel = True
                        End If
                    End If
                    If bDoNotCareForEnoughFreeSpace = False Then GoTo CONTAINER_WAS_PUT 'otherwise try old stuff
                End If
            End If
        End If
PUT_FAILED:

        ' The result is True when free space is ignored or the relation is itself a shelf, and
        ' False otherwise.
        If bDoNotCareForEnoughFreeSpace Then AddMatRel = True
        If Not AddMatRel And oMatRel.bIsShelf Then
            AddMatRel = True
        End If
        If AddMatRel And Not bCalcOnly Then
            oMatRel.oOutsideCorner = Me 'NOV6
        End If
CONTAINER_WAS_PUT:
    End Function

    Friend Function Clone(ByRef oParent As CD_ContainerArea) As CD_OutsideCorner
        Dim oOldMaterialRelation, oNewMaterialRelation As CD_MaterialRelation
        Dim collProcessWP As CD_RelPWListCol
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim collWorkplaces As CD_WorkplaceColl
        Dim collProcessesWP As CDR_ProcessWorkplaceCol


        ' The clone keeps this corner's OID and name but belongs to oParent. Relations are looked
        ' up by OID in the cloned line's data.
        Clone = New CD_OutsideCorner
        With Clone
            .SetData(oParent, m_sName, mvarsOID, True)
            .SetDirty(m_bDirty)
            .pGeometry = pGeometry.Clone(Clone)
        End With

        For Each oOldMaterialRelation In m_collMatRelation

            ' Only bins whose process has a workplace are re-pointed. A bin missing in the cloned
            ' line stops in the debugger.
            If oOldMaterialRelation.bIsContainer Then
                If Not oOldMaterialRelation.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                    oNewMaterialRelation = oParent.oStation.oLine.oCDataInLine.GetObjFromOID(oOldMaterialRelation.sOID)
                    If IsSomething(oNewMaterialRelation) Then
                        oNewMaterialRelation.SetOutsideCorner(Clone, True)
                    Else
                        Dim sMSG As String = "Ooops, Object not found!!"
                        gDebugStop(sMSG)
                    End If
                End If
            End If
        Next

        If Not oContainerArea Is Nothing Then
            'Now collect also all "incoming" containers and add them to the OC list (Problem 5366) 
            For Each oWorkplace In oContainerArea.oStation.collWorkPlace
                For Each oRelPWList As CD_RelPWList In oWorkplace.colRelRWList
                    For Each oProcessWorkplace As CDR_ProcessWorkplace In oRelPWList.colProcessWorkplace
                        ' only those processes which come from previous workplace
                        ' then check for all containers
                        For Each oMatRelat As CD_MaterialRelation In oProcessWorkplace.oProcess.oContainerBunch.collMaterialRelation
                            If Not oMatRelat.oContainerArea Is Nothing AndAlso _
                                   oMatRelat.oContainerArea.oStation.GetSequenceNumber < oContainerArea.oStation.GetSequenceNumber Then
                                'JUL19 Take the Incoming containers belong to same and just previous stations
                                oNewMaterialRelation = oParent.oStation.oLine.oCDataInLine.GetObjFromOID(oMatRelat.sOID)
                                If IsSomething(oNewMaterialRelation) Then
                                    If Not oNewMaterialRelation.oContainerArea Is Nothing AndAlso Not oNewMaterialRelation.oOutsideCorner Is Nothing Then
                                        Dim oStationCloned As CD_Station = oParent.oStation.oLine.collStations.GetObjFromOID(oMatRelat.oContainerArea.oStation.sOID)

                                        'WSINC_CLONING
                                        oNewMaterialRelation.SetOutsideCorner(oStationCloned.oContainerArea(oMatRelat.eSide).oOutsideCorner, True)
                                    End If
                                Else
                                    Dim sMSG As String = "Ooops, Object not found!!"
                                    gDebugStop(sMSG)
                                End If

                            End If
                        Next
                    Next
                Next
            Next
        End If


        For Each oOldMaterialRelation In m_collMatRelation
            ' Shelves are cloned after the bins have been re-pointed.
            If oOldMaterialRelation.bIsShelf Then
                oNewMaterialRelation = oOldMaterialRelation.CloneShelf(Clone)
            End If
        Next

        'Clone the matreln running in pages
        'Clone the page format containers also
        Dim nPageSeq As Integer
        Dim nContainerSeq As Integer
        Dim dicNewMatRel As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        ' Page entries are mapped to the relations of the cloned line by OID. Entries not found
        ' there are dropped and the remaining ones are renumbered 1..n. Page keys are copied
        ' unchanged.
        For Each dicpairs As Generic.KeyValuePair(Of String, Generic.Dictionary(Of Integer, CD_MaterialRelation)) In Me.m_DictMatRelnInPageFormat

            dicNewMatRel = New Generic.Dictionary(Of Integer, CD_MaterialRelation)
            For Each cont As CD_MaterialRelation In dicpairs.Value.Values
                If Not cont Is Nothing Then
                    oNewMaterialRelation = oParent.oStation.oLine.oCDataInLine.GetObjFromOID(cont.sOID)
                    If Not oNewMaterialRelation Is Nothing Then dicNewMatRel.Add(dicNewMatRel.Count + 1, oNewMaterialRelation)
                End If
            Next
            Clone.m_DictMatRelnInPageFormat.Add(dicpairs.Key, dicNewMatRel)
        Next

        Clone.m_CurrentDisplayPage = Me.m_CurrentDisplayPage


        ' The clone receives the same arrow nodes as this corner.
        Clone.oLeftDirection = oLeftDirection
        Clone.oRightDirection = oRightDirection
    End Function

    Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
        m_bDirty = bSetValue
    End Sub

    ''' <summary>
    ''' Returns "page.position". For example, the third slot on page 2 gives "2.3". An empty string
    ''' means the bin is on no page.
    ''' </summary>
    Public Function GetPageCount(ByRef omatrelation As CD_MaterialRelation) As String
        Dim dictPageCreated As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        ' loop through the dictionary page format and identify the container index
        Dim retStr As New System.Text.StringBuilder
        For j As Integer = 1 To Me.m_DictMatRelnInPageFormat.Count
            dictPageCreated = m_DictMatRelnInPageFormat(CStr(j))
            For k As Integer = 1 To dictPageCreated.Count
                If (dictPageCreated(k).sOID = omatrelation.sOID) Then
                    retStr.Append(j.ToString)
                    retStr.Append("." & k.ToString)
                    Return retStr.ToString
                End If
            Next
        Next
        'In case it is not found then just return empty string
        Return retStr.ToString
    End Function

    Public Function ArrangeAllContainersInPageSeq() As Boolean
        Dim visblsetting As Integer
        Dim dictPagesCreated As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        m_DictMatRelnInPageFormat.Clear()

        For Each _MaterialRelation As CD_MaterialRelation In collMatRelation

            ' Shelf children, temporary OIDs and bins without a stored sequence are left out of
            ' the page map.
            If _MaterialRelation.bIsInShelf Then Continue For

            If oCDataMan.IsTempID(_MaterialRelation.sOID) Then
                Continue For
            End If
            Dim pageseq As String = _MaterialRelation.oStrOCPageSeq
            If String.IsNullOrEmpty(pageseq) Then Continue For

            ' The sequence has the form "page.position". For example, "3.2" is page 3, position 2.
            ' A non-empty string without "." makes Substring raise.
            Dim page As Integer = CInt(pageseq.Substring(0, pageseq.IndexOf(".")))
            Dim containerIndexInPage As Integer = CInt(pageseq.Substring(pageseq.IndexOf(".") + 1))

            ' The page of the last bin flagged as visible becomes the page to show. If no bin is
            ' flagged, the current page stays.
            If _MaterialRelation.bContainerIsVisibleInOC Then
                visblsetting = page
            End If

            If m_DictMatRelnInPageFormat.ContainsKey(CStr(page)) Then
                dictPagesCreated = m_DictMatRelnInPageFormat(CStr(page))
                If IsSomething(dictPagesCreated) Then
                    If dictPagesCreated.Count > 0 Then
                        ' A dictionary exists for this page seq
                        ' check if the container with same containerindex exists
                        If dictPagesCreated.ContainsKey(containerIndexInPage) Then
                            'this is unlikely for a balanced line
                            'ASK customer if they would like to rearrange in LINE
                            'NB: Only with this particular order, the balancing will follow!
                            If Not bCCDoNotShowSeqMessage Then '2361
                                Dim sMsg As String = TT("Same sequence containers encountered for ") + IIf(eSide = enumSide.S_LEFT, TT("Left "), TT("Right ")) + TT("outside corner of ") + oContainerArea.oStation.sName + "." + vbNewLine + TT("Containers will not be arranged sequentially for this outside corner")
                                dlgMsgBox.ShowDialog_Renamed(sMsg, TT("Container Assignment for Outside Corner"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")
                                If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                                    bCCDoNotShowSeqMessage = True
                                End If
                            End If
                        Else
                            dictPagesCreated.Add(containerIndexInPage, _MaterialRelation)
                        End If
                    End If
                End If
            Else
                ' Create a new dictionary for new page
                dictPagesCreated = New Generic.Dictionary(Of Integer, CD_MaterialRelation)
                dictPagesCreated.Add(containerIndexInPage, _MaterialRelation)

                ' add the dictionary to the collection
                m_DictMatRelnInPageFormat.Add(CStr(page), dictPagesCreated)
            End If

        Next

        If visblsetting = 0 Then
            visblsetting = m_CurrentDisplayPage
        End If

        ' Page keys read from the stored sequences can have gaps. GetSortedContainers reads only
        ' keys 1..Count, and bins on other keys are appended after the paged ones by its second
        ' pass.
        Call CalcContainerPositions()

        'at this point, cont positions are set.

        ' Based on the current page information make the containers visible in dictionary
        Dim _matRelation As CD_MaterialRelation
        Dim _shelf As CD_Shelf
        If m_DictMatRelnInPageFormat.ContainsKey(CStr(m_CurrentDisplayPage)) Then
            dictPagesCreated = m_DictMatRelnInPageFormat(CStr(m_CurrentDisplayPage))
            If IsSomething(dictPagesCreated) Then
                For j As Integer = 1 To dictPagesCreated.Count
                    'check the values from collmatrel
                    _matRelation = oCDAta.colMaterialRelations.Item(dictPagesCreated.Item(j).sOID)
                    If _matRelation Is Nothing Then
                        _shelf = oCDAta.collShelves.GetObjFromOID(dictPagesCreated.Item(j).oShelf.sOID)
                        If Not _shelf Is Nothing Then
                            _matRelation = _shelf.oFatherMatRel
                        End If
                    End If
                    ' Also check if the container belongs to this outsidecorner
                    If IsSomething(_matRelation) AndAlso Me.sOID = _matRelation.oOutsideCorner.sOID Then
                        collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisibleInOC = False
                        collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisible = False
                    End If
                Next
            End If
        End If

        ' Based on the current page information make the containers visible in dictionary


        'CAUTION: 
        '        'we should view the page to which the container is inserted
        'BUT, viewing the page at the end after arrange may not be a good as the user 
        'might have closed the required page and would open another page to work on it.
        'Any action, which is not supposed to expected especially closing any page and auto open of
        ' another page can be considered as issue

        'SOLUTION: Check the new page set for the container after the sequence is arranged
        'if it is found then check if the newly found page is different than the page for this containere
        ' earlier. Also check if the new page is already previously displaed page. if not close the current
        'page and open the new page else keep as such.           


        ''the below code is to show container in new page after seq sort
        ''which would be good to show the user and would satisfy the comments                                        

        Dim pageindex As Integer = visblsetting

        If m_DictMatRelnInPageFormat.ContainsKey(CStr(pageindex)) Then
            dictPagesCreated = m_DictMatRelnInPageFormat(CStr(pageindex))
            If IsSomething(dictPagesCreated) Then
                For j As Integer = 1 To dictPagesCreated.Count
                    'check the values from collmatrel
                    _matRelation = oCDAta.colMaterialRelations.Item(dictPagesCreated.Item(j).sOID)
                    If _matRelation Is Nothing Then
                        _shelf = oCDAta.collShelves.GetObjFromOID(dictPagesCreated.Item(j).oShelf.sOID)
                        If Not _shelf Is Nothing Then
                            _matRelation = _shelf.oFatherMatRel
                        End If
                    End If
                    ' Also check if the container belongs to this outsidecorner
                    If IsSomething(_matRelation) AndAlso Me.sOID = _matRelation.oOutsideCorner.sOID Then
                        If Not _matRelation.bContainerIsVisible Then
                            collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisibleInOC = True
                            collMatRelation.GetObjFromOID(_matRelation.sOID).bContainerIsVisible = True
                        End If
                    End If
                Next
                m_CurrentDisplayPage = CInt(CStr(pageindex))
            End If
        End If

        'at this stage, we are having a dictionary of values where
        ' key is page sequence and value is a dictionary holding containers for that page
        ' for each page get a dictionary, it will be in any state either a placeholder
        ' or filled with values and in any sequence

        Return True

    End Function


    ''' <summary>
    ''' The "n/m" label text. It is "n/1" when no pages exist.
    ''' </summary>
    Public Function GetPageInfoFormat() As String
        If m_DictMatRelnInPageFormat.Count = 0 Then
            Return m_CurrentDisplayPage.ToString & "/1"
        Else
            Return m_CurrentDisplayPage.ToString & "/" & m_DictMatRelnInPageFormat.Count.ToString
        End If
    End Function

    ''' <summary>
    ''' Appends to the caller's collection: paged bins first in page order, with shelves replaced by
    ''' their father relation, then every relation not yet listed.
    ''' </summary>
    Public Sub GetAllContainersSequentially(ByRef collFloatingPositions As CD_MaterialRelationColl)
        Dim dictAllPagesCreated As Generic.Dictionary(Of Integer, CD_MaterialRelation)
        Dim _MaterialRelation As CD_MaterialRelation
        Dim _shelf As CD_Shelf
        ' Fill sorted containers from dictionary
        If Not m_DictMatRelnInPageFormat.Count = 0 Then
            For i As Integer = 1 To m_DictMatRelnInPageFormat.Count
                dictAllPagesCreated = m_DictMatRelnInPageFormat(CStr(i))
                If IsSomething(dictAllPagesCreated) Then
                    For j As Integer = 1 To dictAllPagesCreated.Count
                        _MaterialRelation = dictAllPagesCreated(j)
                        If IsSomething(_MaterialRelation) And collMatRelation.IsItem(_MaterialRelation.sOID) And Not _MaterialRelation.bIsInShelf Then
                            If _MaterialRelation.bIsShelf Then
                                _shelf = oCDAta.collShelves(_MaterialRelation.oShelf.sOID)
                                collFloatingPositions.AddReferenceAtEnd(_shelf.oFatherMatRel, 1)
                            Else
                                collFloatingPositions.AddReferenceAtEnd(oCDAta.colMaterialRelations.Item(_MaterialRelation.sOID), 1)
                            End If
                        End If
                    Next
                End If

            Next
        End If


        ' Fill remaining manually added containers into collection
        For l As Integer = 1 To collMatRelation.Count
            _MaterialRelation = collMatRelation.Item(l)
            If Not collFloatingPositions.IsItem(_MaterialRelation.sOID) Then
                If _MaterialRelation.bIsShelf Then
                    Dim _shelf1 As CD_Shelf = oCDAta.collShelves(_MaterialRelation.oShelf.sOID)
                    collFloatingPositions.AddReferenceAtEnd(_shelf1.oFatherMatRel, 1)
                Else
                    collFloatingPositions.AddReferenceAtEnd(oCDAta.colMaterialRelations.Item(_MaterialRelation.sOID), 1)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Merge scope follows the logistics planning setting, either this area or the whole station.
    ''' Any other setting merges nothing.
    ''' </summary>
    Public Sub MergeContainers()
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            Me.oContainerArea.MergeContainers(True, True, False)
        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            Me.oContainerArea.oStation.MergeContainers(False, True, False)
        End If
    End Sub

    Public Function RemoveContainers(ByRef eContainerPosition As enumContainerPosition, Optional ByRef bChangingBodyDirection As Boolean = False) As CD_MaterialRelationColl
        Dim collRemoved As New CD_MaterialRelationColl
        ' Runs backwards so removals do not shift indexes still to be visited. Locked bins stay.
        For lContIndex As Integer = collMatRelation.Count To 1 Step -1
            Dim oContainer As CD_MaterialRelation = collMatRelation(lContIndex)
            If Not oContainer.bIsLockedArea Then
                collMatRelation.Remove(oContainer.sOID)
                collRemoved.AddReference(oContainer, False, False)
            End If
        Next lContIndex
        Return collRemoved
    End Function

End Class
