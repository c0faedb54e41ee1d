' Draws a 2D walkway diagram in AddFlow for one selected workplace. It shows a range of stations,
' each with a title, left and right container areas and a workplace node. It also shows the
' containers and shelves that the workplace's processes use, and, step by step, the walkway points
' with links and a moving body image. UpdateView resolves the current station and workplace,
' SetWorkplace derives the station range, and lUpdateAll clears everything and rebuilds through
' lCreateStations and then lCreateContainers, keeping scroll and zoom. Every created node is
' registered in m_dictScreenObjects under its data OID, and later lookups depend on that.
Option Explicit On

Imports Lassalle.Flow
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Holds the selection this view draws (station, workplace and the workplace's sequence number),
''' the station range around it, and the state used while walkway steps are shown. Several members
''' read the global oCV_Walkway2D instead of Me, so they see this object's state only when it is
''' that global instance.
''' </summary>
Friend Class CV_Walkway2D
    Inherits CV_AbstractView
#Region "constants"
    ''' <summary>
    ''' Names this view's kind. Every screen object registered in this class is tagged with the same
    ''' V_WALKWAY2D value that eView returns.
    ''' </summary>
    Private Const E_VIEW As enumView = enumView.V_WALKWAY2D
    Private Const CLASS_NAME As String = "CV_Walkway2D"
#End Region


    ''' <summary>
    ''' Backing field for oForm. Read it only through oForm, which replaces it once the form has
    ''' been disposed.
    ''' </summary>
    Private internForm As frmWalkway2D 'Holds the instance of the form to show the current content
    ''' <summary>
    ''' Creates the form lazily, and again after it has been closed and disposed. A node or form
    ''' reference held across a close therefore belongs to the old form, while the new form starts
    ''' with an empty AddFlow canvas.
    ''' </summary>
    Friend ReadOnly Property oForm() As frmWalkway2D
        Get
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmWalkway2D
            End If
            oForm = internForm
        End Get
    End Property
#Region "properties and methods implementing CV_BaseClass"
    ''' <summary>
    ''' Showing only forwards to the form. Hiding first restores every line station's position, then
    ''' clears all nodes and screen objects and raises the flag read through bCanceled. The form is
    ''' hidden last because lClear returns early once the form is no longer visible, so reversing
    ''' the order would leave the nodes in place.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Visible = Me.oForm.Visible
        End Get
        Set(ByVal bVisible As Boolean)
            Dim oStation As CD_Station

            'do calculations only if view is going to be invisible
            If Not bVisible Then
                ' Here CalcPosition gets False and 0, whereas lCreateStations calls it with True
                ' and a running sequence number for each walkway station it draws.
                For Each oStation In oCDAta.oLine.collStations
                    oStation.CalcPosition(False, 0, False)
                Next

                Call lClear()
                m_bCanceled = True
            End If

            ' Going through oForm may create a fresh form if the previous one was disposed, so
            ' hiding an already closed view still produces a new form object.
            Me.oForm.Visible = bVisible
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds the node for one container area at the station origin plus the area's offset, converted
    ''' from twips to pixels, with length and width scaled by oCV_Balancing. It registers the node
    ''' under the area's OID. Each locked area of the area then gets its own node, built with the
    ''' new or old layout depending on oFeature.IsNewLockedArea, and is formatted at once. The
    ''' returned area node is still unformatted; lStationCreate passes it to lContainerAreaFormat
    ''' afterwards.
    ''' </summary>
    Private Function lContainerAreaCreate(ByRef oContainerArea As CD_ContainerArea) As Node
        Dim lLength As Integer
        Dim lWidth As Integer
        Dim lX, lY As Integer
        Dim oLockedArea As CD_LockedArea
        Dim oNode As Node
        Dim orcScreenObject As CV_ScreenObject

        lLength = oCV_Balancing.lScaleViewLength(oContainerArea.pGeometry.Length, oContainerArea)
        lWidth = oCV_Balancing.lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)
        ' X is the unscaled sum of station X and area X in twips, e.g. 12000 + 300 = 12300 twips,
        ' which is 820 pixels at 96 dpi. Only length and width go through the view scaling here.
        lX = CInt(VB6.TwipsToPixelsX(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X))
        lY = CInt(VB6.TwipsToPixelsY(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y))
        oNode = Me.oForm.AddFlow.Nodes.Add(CSng(lX), CSng(lY), CSng(lLength), CSng(lWidth))
        ' Tag and Key both carry the OID. lLockedAreaFormat finds nodes by Tag, while the screen
        ' object dictionary finds them by OID.
        oNode.Tag = oContainerArea.sOID
        oNode.Properties.Item("Key").Value = oContainerArea.sOID

        orcScreenObject = New CV_ScreenObject
        ' Binds the node to its data object for this view. The -1 and H_NOTHING arguments are the
        ' same in every SetData_NET call of this class.
        orcScreenObject.SetData_NET(oNode, -1, oContainerArea.sOID, oContainerArea, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(orcScreenObject)

        ' Each locked area is created and then formatted. lLockedAreaFormat locates the node by
        ' scanning Tags, so it would find nothing if it ran before the node existed.
        For Each oLockedArea In oContainerArea.collLockedAreas
            If oFeature.IsNewLockedArea Then
                Call lLockedAreaCreateNew(oLockedArea)
            Else
                Call lLockedAreaCreate(oLockedArea)
            End If

            Call lLockedAreaFormat(oLockedArea)
        Next

        Return oNode
    End Function
    ''' <summary>
    ''' Draws the containers of the selected workplace only: of all walkway stations, only the one
    ''' holding m_oWorkplace is processed. A material relation is replaced by its planning master
    ''' when bUseMasterForMaterialPlanning is set, and a master already on screen is not drawn
    ''' again. A shelf member draws its shelf's father relation once, placed by lShelfPosition; any
    ''' other relation gets its own node placed by lContainerPosition. A relation with an outside
    ''' corner, or one not visible in the container area, gets no node.
    ''' </summary>
    Private Function lCreateContainers() As Boolean
        'creates all Containers

        Dim bCreateContainer As Boolean
        Dim oMR As CD_MaterialRelation
        Dim oMatRelForBalancing As CD_MaterialRelation
        Dim oNodeHelper As Node
        Dim oRelProcessWP As CDR_ProcessWorkplace
        Dim orcScreenObject As CV_ScreenObject
        Dim oStation As CD_Station
        Dim oStationCurrent As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim i As Integer

        Const C_SUBNAME = "CV_Walkway2D.lCreateContainers"
        oCCallStack.Add(C_SUBNAME)

        ' Runs over every material relation of the data set, not only those of the selected
        ' workplace. It calls addToContainerAreas for each one that has a container area, before
        ' anything is drawn.
        For Each oMR In oCDAta.colMaterialRelations
            If Not oMR.oContainerArea Is Nothing Then
                oMR.addToContainerAreas()
            End If
        Next

        ' The current station is matched by OID rather than by object reference.
        oStationCurrent = Me.m_oWorkplace.oStation

        For Each oStation In Me.m_collWalkwayStations
            If oStation.sOID = oStationCurrent.sOID Then
                oWorkplace = oStation.collWorkPlace.Item(Me.m_lSequenceNumber)
                ' A nonzero model selection uses only the workplace's active relation list. Index
                ' 0 walks every list in colRelRWList with the same drawing rules plus an early
                ' visibility check.
                If Not (oCApp.frmmain.cmbModel.SelectedIndex = 0) Then
                    For Each oRelProcessWP In oWorkplace.GetActiveRelWPList.colProcessWorkplace
                        For Each oMR In oRelProcessWP.oProcess.oContainerBunch.collMaterialRelation
                            If oMR Is Nothing Then GoTo nextMR
                            bCreateContainer = True
                            ' A relation that uses its master is drawn through that master. If the
                            ' master already has a screen object, creation is skipped, so several
                            ' relations sharing one master produce a single container node.
                            If oMR.bUseMasterForMaterialPlanning Then
                                oMatRelForBalancing = oMR.GetMaterialForMaterialPlanning(True)
                                orcScreenObject = m_dictScreenObjects.ItemByOID(oMatRelForBalancing.sOID)
                                If IsSomething(orcScreenObject) Then
                                    bCreateContainer = False
                                    oNodeHelper = orcScreenObject.oNode_NET
                                Else
                                    bCreateContainer = True
                                End If
                            Else
                                oMatRelForBalancing = oMR
                            End If

                            If (bCreateContainer) Then
                                ' For a shelf member, the node represents the shelf's father
                                ' relation. The ItemByOID check means that the second and later
                                ' members of the same shelf add nothing.
                                If (oMatRelForBalancing.bIsInShelf) Then 'material relation is a shelf
                                    If Not IsSomething(oMatRelForBalancing.oOutsideCorner) AndAlso oMatRelForBalancing.bIsVisibleInContainerArea Then
                                        If m_dictScreenObjects.ItemByOID(oMatRelForBalancing.oShelf.oFatherMatRel.sOID) Is Nothing Then
                                            oNodeHelper = lContainerCreate(oMatRelForBalancing.oShelf.oFatherMatRel)
                                            orcScreenObject = New CV_ScreenObject
                                            orcScreenObject.SetData_NET(oNodeHelper, -1, oMatRelForBalancing.oShelf.oFatherMatRel.sOID(), oMatRelForBalancing.oShelf.oFatherMatRel, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
                                            ' Registration, formatting and positioning happen only
                                            ' for a key not yet in m_dictScreenObjects.
                                            If Not m_dictScreenObjects.IsItem(orcScreenObject.sKey) Then
                                                m_dictScreenObjects.Add(orcScreenObject)
                                                lContainerFormat(oNodeHelper, oMatRelForBalancing.oShelf.oFatherMatRel)
                                                lShelfPosition(oNodeHelper, oMatRelForBalancing.oShelf.oFatherMatRel)
                                            End If

                                            ' The father relation is dropped from the pending
                                            ' changes whether or not it was newly registered.
                                            ' lUpdateAll removes any entries still left after all
                                            ' creation steps.
                                            m_dictChanges.RemoveObject(orcScreenObject.oDataObject)
                                        End If
                                    End If
                                Else
                                    If Not IsSomething(oMatRelForBalancing.oOutsideCorner) AndAlso oMatRelForBalancing.bIsVisibleInContainerArea Then
                                        oNodeHelper = lContainerCreate(oMatRelForBalancing)
                                        orcScreenObject = New CV_ScreenObject
                                        orcScreenObject.SetData_NET(oNodeHelper, -1, oMatRelForBalancing.sOID, oMatRelForBalancing, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
                                        If Not m_dictScreenObjects.IsItem(orcScreenObject.sKey) Then
                                            m_dictScreenObjects.Add(orcScreenObject)
                                            lContainerFormat(oNodeHelper, oMatRelForBalancing)
                                            lContainerPosition(oNodeHelper, oMatRelForBalancing)
                                        End If

                                        m_dictChanges.RemoveObject(orcScreenObject.oDataObject)
                                    End If
                                End If
                            End If
nextMR:
                        Next
                    Next
                Else
                    ' colRelRWList is walked by 1-based index, covering every relation list of the
                    ' workplace regardless of the active one.
                    For i = 1 To oWorkplace.colRelRWList.Count
                        For Each oRelProcessWP In oWorkplace.colRelRWList.Item(i).colProcessWorkplace
                            For Each oMR In oRelProcessWP.oProcess.oContainerBunch.collMaterialRelation
                                If oMR Is Nothing Then GoTo nextMR2
                                ' Unlike the other branch, a relation that is itself hidden in the
                                ' container area is skipped here before its master is looked up. A
                                ' visible master reached only through hidden relations is
                                ' therefore not drawn.
                                If Not oMR.bIsVisibleInContainerArea Then GoTo nextMR2
                                bCreateContainer = True

                                If oMR.bUseMasterForMaterialPlanning Then
                                    oMatRelForBalancing = oMR.GetMaterialForMaterialPlanning(True)
                                    orcScreenObject = m_dictScreenObjects.ItemByOID(oMatRelForBalancing.sOID)
                                    If IsSomething(orcScreenObject) Then
                                        bCreateContainer = False
                                        oNodeHelper = orcScreenObject.oNode_NET
                                    Else
                                        bCreateContainer = True
                                    End If
                                Else
                                    oMatRelForBalancing = oMR
                                End If

                                If bCreateContainer Then
                                    If oMatRelForBalancing.bIsInShelf Then 'material relation is a shelf
                                        If Not IsSomething(oMatRelForBalancing.oOutsideCorner) AndAlso oMatRelForBalancing.bIsVisibleInContainerArea Then
                                            If m_dictScreenObjects.ItemByOID(oMatRelForBalancing.oShelf.oFatherMatRel.sOID) Is Nothing Then
                                                oNodeHelper = lContainerCreate(oMatRelForBalancing.oShelf.oFatherMatRel)
                                                orcScreenObject = New CV_ScreenObject
                                                orcScreenObject.SetData_NET(oNodeHelper, -1, oMatRelForBalancing.oShelf.oFatherMatRel.sOID(), oMatRelForBalancing.oShelf.oFatherMatRel, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
                                                If Not m_dictScreenObjects.IsItem(orcScreenObject.sKey) Then
                                                    m_dictScreenObjects.Add(orcScreenObject)
                                                    lContainerFormat(oNodeHelper, oMatRelForBalancing.oShelf.oFatherMatRel)
                                                    lShelfPosition(oNodeHelper, oMatRelForBalancing.oShelf.oFatherMatRel)
                                                End If

                                                m_dictChanges.RemoveObject(orcScreenObject.oDataObject)
                                            End If
                                        End If
                                    Else 'material relation is no shelf
                                        If Not IsSomething(oMatRelForBalancing.oOutsideCorner) AndAlso oMatRelForBalancing.bIsVisibleInContainerArea Then
                                            oNodeHelper = lContainerCreate(oMatRelForBalancing)
                                            orcScreenObject = New CV_ScreenObject
                                            orcScreenObject.SetData_NET(oNodeHelper, -1, oMatRelForBalancing.sOID, oMatRelForBalancing, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
                                            If Not m_dictScreenObjects.IsItem(orcScreenObject.sKey) Then
                                                m_dictScreenObjects.Add(orcScreenObject)
                                                lContainerFormat(oNodeHelper, oMatRelForBalancing)
                                                lContainerPosition(oNodeHelper, oMatRelForBalancing)
                                            End If

                                            m_dictChanges.RemoveObject(orcScreenObject.oDataObject)
                                        End If
                                    End If
                                End If
nextMR2:
                            Next
                        Next
                    Next
                End If
            End If
        Next

        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Numbers the walkway stations in order and builds each one. The count starts at 1 when the
    ''' first walkway station is m_oStation and at 0 otherwise, and it is incremented before each
    ''' call. For example, range 1..3 with current station 1 gives 2, 3, 4, while range 3..5 around
    ''' station 4 gives 1, 2, 3. CalcPosition runs for a station before its nodes are built from its
    ''' geometry.
    ''' </summary>
    Private Sub lCreateStations()
        'creates all Stations
        Dim iSeqNumber As Short
        Dim oStation As CD_Station

        If m_collWalkwayStations.Item(1) Is Me.m_oStation Then
            iSeqNumber = 1
        End If

        For Each oStation In m_collWalkwayStations
            iSeqNumber += 1
            oStation.CalcPosition(True, iSeqNumber, True)
            lStationCreate(oStation)
        Next
    End Sub

#Region "Object Creation"
    'creates a container in the view and returns it
    Private Function lContainerCreate(ByRef oMatRelation As CD_MaterialRelation) As Node
        ' Adds a placeholder at 100, 100, sized by the relation's raw total length and width.
        ' lContainerPosition or lShelfPosition then replaces both location and size with scaled
        ' values.
        lContainerCreate = Me.oForm.AddFlow.Nodes.Add(100, 100, CSng(oMatRelation.GetTotalLength), CSng(oMatRelation.GetTotalWidth))
    End Function
    'creates in a "Balancing_Station" a process in act. variant
    Private Function lProcessCreate(ByRef oProcess As CD_Process) As Node
        ' Adds a process node at 50, 50 with the global default node size. lPositionNode moves and
        ' resizes it once the walkway point is known.
        lProcessCreate = Me.oForm.AddFlow.Nodes.Add(50, 50, CSng(oGlobalSettings.dDefaultNodeWidth), CSng(oGlobalSettings.dDefaultNodeHeight))
    End Function
    'creates a stationtitle in  view and returns its node
    Private Function lStationTitleCreate(ByRef oStation As CD_Station) As Node
        ' Adds the title node at the station's X, 10 twips below the station's bottom edge (Y plus
        ' its width), with height 500. lStationTitlePosition later rescales this into a 33.33
        ' pixel high bar.
        lStationTitleCreate = Me.oForm.AddFlow.Nodes.Add(CSng(oStation.pGeometry.X), CSng(oStation.pGeometry.Y + oStation.pGeometry.Width + 10), CSng(oStation.pGeometry.Length), 500)
    End Function
    'creates a workplace in a "Balancing_Station" in act. variant
    Private Function lWorkplaceCreate(ByRef oWorkplace As CD_Workplace) As Node
        ' Places the workplace at the station origin plus the workplace offset, converted to
        ' pixels, with scaled length and width. lStationCreate then re-applies the position
        ' through lWorkplacePosition, which also scales X.
        Dim lLength As Integer
        Dim lWidth As Integer
        Dim lXCoord As Integer
        Dim lYCoord As Integer

        lXCoord = CInt(VB6.TwipsToPixelsX(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.X))
        lYCoord = CInt(VB6.TwipsToPixelsY(oWorkplace.oStation.pGeometry.Y + oWorkplace.pGeometry.Y))
        lLength = oCV_Balancing.lScaleViewLength(oWorkplace.pGeometry.Length, oWorkplace)
        lWidth = oCV_Balancing.lScaleViewWidth(oWorkplace.pGeometry.Width, oWorkplace)
        lWorkplaceCreate = Me.oForm.AddFlow.Nodes.Add(CSng(lXCoord), CSng(lYCoord), CSng(lLength), CSng(lWidth))
    End Function
#End Region

    ''' <summary>
    ''' Returns the node last stored by SetPointedNode. m_oPointedNode is public, so other code can
    ''' also set it directly.
    ''' </summary>
    Public Function oPointedNode() As Node
        oPointedNode = m_oPointedNode
    End Function

    ''' <summary>
    ''' Re-resolves the selection against the current line, recomputes the station range and
    ''' rebuilds the drawing. A station whose OID disappeared is replaced by the station at its old
    ''' sequence number, or by the last station if that number is past the end; e.g. old number 7 on
    ''' a five-station line gives station 5. An existing OID is re-fetched so the line's current
    ''' object is used. The workplace is resolved the same way but without clamping. Errors are
    ''' reported, and the canvas is made visible in every case.
    ''' </summary>
    Friend Sub UpdateView(ByRef dictChanges As CV_DataObjectDict)
        On Error GoTo ERROR_HANDLER

        If Not oCDAta.oLine.collStations.IsItem(m_oStation.sOID) Then
            If m_oStation.lRetrieveSeqNumber > oCDAta.oLine.collStations.Count Then
                m_oStation = oCDAta.oLine.collStations.Item(oCDAta.oLine.collStations.Count)
            Else
                m_oStation = oCDAta.oLine.collStations.Item(m_oStation.lRetrieveSeqNumber)
            End If
        Else
            m_oStation = oCDAta.oLine.collStations.Item(m_oStation.sOID)
        End If

        ' The workplace is looked up in the station just resolved. A missing OID falls back to the
        ' workplace's sequence number within that station.
        If Not oCDAta.oLine.collStations.Item(m_oStation.sOID).collWorkPlace.IsItem(m_oWorkplace.sOID) Then
            m_oWorkplace = oCDAta.oLine.collStations.Item(m_oStation.sOID).collWorkPlace.Item(m_oWorkplace.lSequenceNumber)
        Else
            m_oWorkplace = oCDAta.oLine.collStations.Item(m_oStation.sOID).collWorkPlace.Item(m_oWorkplace.sOID)
        End If
        ' SetWorkplace recomputes m_oStation, the sequence number and the walkway station range
        ' from this workplace. Every later step here reads those values.
        Call SetWorkplace(m_oWorkplace, -1)

        Call UpdateWalkwaysMenu()

        'display time of one cycle
        Dim dCycleTime As Double = m_oWorkplace.GetActiveRelWPList().collWalkwayPoints.dWalkWaySum
        ' Shown here with two decimals. lUpdateAll sets the same label again with three decimals
        ' after the walkways have been recalculated below.
        oForm.lblGesamtzeit.Text = CStr(Math.Round(dCycleTime, 2))

        'show the starter steps
        If oFeature.IsFeatureSet(enumFeature.F_WALKWAY_VIEW) Then
            ' With the walkway feature, each workplace of the walkway stations is flagged current
            ' when its station name equals the current one, and CalcWalkway then recalculates it.
            ' Names, not OIDs, are compared, so stations sharing a name are all flagged. The loop
            ' reads the global oCV_Walkway2D's station range.
            Dim lWPCount As Short
            Dim oStationDummy As CD_Station
            Dim oWorkPlaceDummy As CD_Workplace
            lWPCount = 1
            For Each oStationDummy In oCV_Walkway2D.collWalkwayStations
                For Each oWorkPlaceDummy In oStationDummy.collWorkPlace
                    If oStationDummy.sName = m_oStation.sName Then
                        oWorkPlaceDummy.GetActiveRelWPList().bIsCurrentStation = True
                    Else
                        oWorkPlaceDummy.GetActiveRelWPList().bIsCurrentStation = False
                    End If
                    oWorkPlaceDummy.CalcWalkway("")
                Next
                lWPCount += 1
            Next
        End If

        ' A Nothing argument, as passed by Show, starts with an empty change set.
        If IsSomething(dictChanges) Then
            m_dictChanges = dictChanges
        Else
            m_dictChanges = New CV_DataObjectDict
        End If

        Call lUpdateAll()

ERROR_HANDLER:
        ' Reached both after an error and by falling through. Err.Number is nonzero only in the
        ' first case, and the canvas is made visible either way.
        If Err.Number Then Call gReportError("CV_WalkWayD::UpdateView", Err.Number, Err.Description, False, 16, "")

        Me.oForm.AddFlow.Visible = True
    End Sub

    ''' <summary>
    ''' Setting keeps the vertical position. Point is a structure, so the changed copy must be
    ''' assigned back to ScrollPosition to take effect.
    ''' </summary>
    Public Property XScroll() As Integer
        Get
            XScroll = Me.oForm.AddFlow.ScrollPosition.X
        End Get
        Set(ByVal Value As Integer)
            Dim point As Point
            point = New Point(Me.oForm.AddFlow.ScrollPosition.X, Me.oForm.AddFlow.ScrollPosition.Y)
            point.X = Value
            Me.oForm.AddFlow.ScrollPosition = point
        End Set
    End Property

    ''' <summary>
    ''' lCreateOneCarPosition clears this when the moving-car feature is off or the body image file
    ''' is missing. No car is drawn after that until it is set True again.
    ''' </summary>
    Public Property bShowMovingCar() As Boolean
        Get
            bShowMovingCar = m_bShowMovingCar
        End Get
        Set(ByVal Value As Boolean)
            m_bShowMovingCar = Value
        End Set
    End Property

    ''' <summary>
    ''' Raised when the view is hidden through Visible.
    ''' </summary>
    Public Property bCanceled() As Boolean
        Get
            bCanceled = m_bCanceled
        End Get
        Set(ByVal Value As Boolean)
            m_bCanceled = Value
        End Set
    End Property

    ''' <summary>
    ''' The stations drawn, rebuilt by SetWorkplace. Assigning a new collection replaces the object
    ''' that SetWorkplace later clears and refills.
    ''' </summary>
    Public Property collWalkwayStations() As CD_StationColl
        Get
            collWalkwayStations = m_collWalkwayStations
        End Get
        Set(ByVal Value As CD_StationColl)
            m_collWalkwayStations = Value
        End Set
    End Property

    ''' <summary>
    ''' Position of the selected workplace within its station. SetWorkplace overwrites it, and
    ''' station creation picks the workplace with this number from every walkway station.
    ''' </summary>
    Public Property lSequenceNumber() As Integer
        Get
            lSequenceNumber = m_lSequenceNumber
        End Get
        Set(ByVal Value As Integer)
            m_lSequenceNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' UpdateView re-resolves this station against the line, and SetWorkplace replaces it with the
    ''' selected workplace's station.
    ''' </summary>
    Public Property oStation() As CD_Station
        Get
            oStation = m_oStation
        End Get
        Set(ByVal Value As CD_Station)
            m_oStation = Value
        End Set
    End Property

    Public ReadOnly Property oWorkplace() As CD_Workplace
        Get
            oWorkplace = m_oWorkplace
        End Get
    End Property

    Public Overrides ReadOnly Property eView() As enumView
        Get
            eView = enumView.V_WALKWAY2D
        End Get
    End Property

    ''' <summary>
    ''' True only from the moment Show finds the form hidden until the end of Show. lUpdateAll
    ''' applies the zoom preset of the main window's zoom combo only while it is set.
    ''' </summary>
    Private m_bLoading As Boolean
    ''' <summary>
    ''' Pending data changes for the current draw. Creation steps remove what they draw, and
    ''' lUpdateAll removes whatever is left.
    ''' </summary>
    Private m_dictChanges As CV_DataObjectDict
#Region "older coding"
    ''' <summary>
    ''' Chooses how lPositionNode lays out process nodes and whether lOneProcessFormat hides their
    ''' links. The constructor sets VM_TIME.
    ''' </summary>
    Public eViewModeALBZeit As enumViewMode
    ''' <summary>
    ''' Set to PM_WORKAREA by the constructor. OneProcessFormat takes its fill mode from
    ''' oCV_Balancing.eProcessModeALBZeit instead.
    ''' </summary>
    Public eProcessModeALBZeit As enumProcessMode 'Umriß oder Volltonfläche
    ''' <summary>
    ''' Inverted on every SwitchWorkstationDisplay call.
    ''' </summary>
    Private m_bAuslastungInProzent As Boolean
    ''' <summary>
    ''' Selects which figure lWorkplaceGetText shows; it is set by SwitchWorkstationDisplay.
    ''' </summary>
    Private m_eDisplayedWPValue As enumDisplayWPValue
    Public m_oPointedNode As Node
    ''' <summary>
    ''' The selected workplace. SetWorkplace assigns it and UpdateView re-resolves it against the
    ''' line.
    ''' </summary>
    Private m_oWorkplace As CD_Workplace
    'added 23.08.2000
    Public m_collWorkPlace As CD_WorkplaceColl
    Private m_oStation As CD_Station
    ''' <summary>
    ''' Stations drawn, in line order from the lower to the upper bound computed in SetWorkplace.
    ''' </summary>
    Private m_collWalkwayStations As CD_StationColl
    Private m_lSequenceNumber As Integer
    Private m_bCanceled As Boolean
    Private m_bShowMovingCar As Boolean
    ''' <summary>
    ''' Running suffix that keeps process node keys distinct when the same process appears at
    ''' several walkway points. It starts at 0, and lDisplayOneProcess resets it to 1 when the walk
    ''' is finished.
    ''' </summary>
    Private m_lSBSKey As Integer
    ''' <summary>
    ''' Car node from the previous step. It is hidden when the next car is drawn, and lRemoveAll
    ''' forgets it.
    ''' </summary>
    Private m_oPreviousCarNode As Node
    ''' <summary>
    ''' 1-based list of node indices that SetProcessNodesOnTop sets to ZOrder 0. It is emptied when
    ''' the walk finishes.
    ''' </summary>
    Private m_collProcessToTop As New Collection

#End Region


    'gives High and Width back
    Public Function GetHeight() As Single
        ' Height and width of the canvas in twips, converted from its pixel size. lUpdateAll
        ' divides these by station extents to get fit-to-view zoom factors.
        GetHeight = VB6.PixelsToTwipsY(Me.oForm.AddFlow.Height)
    End Function
    Public Function GetWidth() As Single
        GetWidth = VB6.PixelsToTwipsX(Me.oForm.AddFlow.Width)
    End Function
    'sets scrol and zoom in view
    'iMode 1=  link oben;  2= zentriert;   3= rechts unten; 5=gesamte Station, horizont anpassen
    'iMode 4 gesamte Station, vertikal anpassen
    Public Sub SetScrollZoom(Optional ByRef dXScroll As Integer = -10000, Optional ByRef dYScroll As Integer = -10000, Optional ByRef dZoom As Double = -10000, Optional ByRef iMode As Short = 0)
        ' -10000 in any argument means that value is left unchanged. Nothing happens while the
        ' form is hidden. A given zoom applies to both axes; mode 5 then equalises them to the
        ' smaller one (e.g. X 0.8 and Y 0.5 both become 0.5), and other modes leave the zoom as
        ' set. The form's ZoomFaktor mirrors the resulting X zoom.
        Dim oPoint As System.Drawing.Point

        If Not Me.oForm.Visible Then Exit Sub

        If Not (dZoom = -10000) Then
            oForm.AddFlow.Zoom.X = CSng(dZoom)
            oForm.AddFlow.Zoom.Y = CSng(dZoom)
        End If

        Select Case iMode
            Case 5
                If oForm.AddFlow.Zoom.X > oForm.AddFlow.Zoom.Y Then
                    oForm.AddFlow.Zoom.X = oForm.AddFlow.Zoom.Y
                Else
                    oForm.AddFlow.Zoom.Y = oForm.AddFlow.Zoom.X
                End If
        End Select

        ' ScrollPosition is copied into a structure, changed per axis and assigned back as a
        ' whole.
        oPoint = New System.Drawing.Point(oForm.AddFlow.ScrollPosition.X, oForm.AddFlow.ScrollPosition.Y)

        If Not (dXScroll = -10000) Then oPoint.X = dXScroll
        If Not (dYScroll = -10000) Then oPoint.Y = dYScroll

        Me.oForm.AddFlow.ScrollPosition = oPoint

        Me.oForm.ZoomFaktor = oForm.AddFlow.Zoom.X

        Me.oForm.AddFlow.Refresh()
    End Sub

    'shows the View
    Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")
        ' The loading flag is raised only when the form is hidden and not already loading.
        ' lInitWorkplaceList then fills the combo and shows the form, so the form is visible by
        ' the time UpdateView and SetScrollZoom run.
        If Not Me.oForm.Visible And Not m_bLoading Then
            m_bLoading = True
        End If

        Call lInitWorkplaceList()
        Call lSetCMBSelection()

        'display first step
        If oCV_Walkway2D.oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList.collWalkwayPoints.Count > 0 Then
            Dim lProcessStepCount As Integer

            ' With walkway points present, the labels reset to step 0 of the process count and the
            ' form's starter to 0. This uses the global instance's station and sequence number as
            ' they stand before UpdateView re-resolves them.
            lProcessStepCount = oCV_Walkway2D.oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList.collWalkwayPoints.CountProcesses(0)

            Me.oForm.lblProcStepNum.Text = "0 / " & lProcessStepCount
            Me.oForm.ToolTip1.SetToolTip(Me.oForm.lblProcStepNum, gFPrint(TT("Step 0 of %1"), lProcessStepCount))
            Me.oForm.lblProcessName.Text = ""
            Me.oForm.lStarter = 0
        End If

        ' A Nothing change set makes UpdateView start from an empty one.
        Call Me.UpdateView(Nothing)

        ' Only the first show refreshes the main menu for this view and then ends loading, after
        ' lUpdateAll has used the flag for its zoom preset.
        If m_bLoading Then
            Call oCViewController.UpdateMenu("WW2D")
            m_bLoading = False
        End If

        ' Window geometry is restored only when all four strings are non-empty. CInt raises on a
        ' non-numeric value.
        If Not strtop = "" And Not strleft = "" And Not strheight = "" And Not strwidth = "" Then
            Me.oForm.WindowState = FormWindowState.Normal
            Me.oForm.Top = CInt(strtop)
            Me.oForm.Left = CInt(strleft)
            Me.oForm.Height = CInt(strheight)
            Me.oForm.Width = CInt(strwidth)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the form is hidden, which is why Visible clears before hiding.
    ''' </summary>
    Private Sub lClear()
        If Not Me.oForm.Visible Then Exit Sub

        oCCallStack.Add("Clear")
        Call lRemoveAll()

        oCCallStack.RemoveLast()
    End Sub
    'creates a dump containing all the nodes in the view
    Public Sub CreateNodesDump()
        ' Writes a diagnostic text file at a fixed path. It writes one line per canvas node with
        ' Tag, UserData and Text, then two blank lines and a header. After that it writes one line
        ' per process of each product variant with number, workplace OID and start time. WriteLine
        ' encloses strings in quotation marks, so every line appears quoted.
        Dim oNode As Node
        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant
        Dim sZeile As String
        Dim i1 As Integer

        i1 = FreeFile()
        FileOpen(i1, "c:\output.txt", OpenMode.Output)


        'write all nodes
        Dim e As IEnumerator
        e = Me.oForm.AddFlow.Nodes.GetEnumerator()
        While e.MoveNext()
            oNode = CType(e.Current, Node)
            ' Line breaks in node text are replaced with spaces so that each node takes exactly
            ' one line of the file.
            sZeile = gFPrint("Tag %5%4 UD %3%2 NODE %1", oNode.Text, vbTab, oNode.Properties.Item("UserData").Value, vbTab, oNode.Tag)
            WriteLine(i1, sZeile.Replace(vbCrLf, " "))
        End While
        'do a CR
        WriteLine(i1, "")
        WriteLine(i1, "")

        WriteLine(i1, gFPrint("AVO-Nr.%1APlatz%2AnfZeit", vbTab, vbTab))

        ' After two blank lines, each product variant's processes follow as number, workplace and
        ' start time.
        For Each oProductVariant In oCDAta.colProductVariant
            e = oProductVariant.collProcessGraph.GetEnumerator
            While e.MoveNext()
                oProcess = CType(e.Current, CD_Process)
                ' A process without a workplace writes an empty workplace column instead of
                ' failing on the OID.
                sZeile = gFPrint("%1%2%3%4%5", oProcess.sNR, vbTab, If(oProcess.oWorkplace Is Nothing, "", oProcess.oWorkplace.sOID), vbTab, oProcess.GetStartTime(False))
                WriteLine(i1, sZeile)
            End While
        Next

        ' FileClose takes a parameter array of file numbers, so the single number is wrapped in a
        ' one-element array.
        Dim arrFiles(0) As Integer

        arrFiles(0) = i1
        FileClose(arrFiles)

    End Sub

    ''' <summary>
    ''' Ignored while the form is hidden, so the stored node changes only while the view is shown.
    ''' </summary>
    Public Sub SetPointedNode(ByRef oNode As Node)
        If Not Me.oForm.Visible Then Exit Sub

        m_oPointedNode = oNode
    End Sub

    'switches the workstation display
    Public Sub SwitchWorkstationDisplay(ByVal eDisplayValue As enumDisplayWPValue)
        ' Stores the value for lWorkplaceGetText and toggles the percentage flag even when the
        ' form is hidden, so the choice applies at the next draw. While the form is visible, every
        ' line workplace with the same sequence number as the selected one is repositioned and
        ' reformatted if it has a screen object. Reformatting rebuilds its label with the new
        ' figure; workplaces without a node are skipped.
        Dim oContainerAreaNode As Node
        Dim orcScreenObject As CV_ScreenObject
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim ex As Exception

        Try
            m_bAuslastungInProzent = Not m_bAuslastungInProzent
            m_eDisplayedWPValue = eDisplayValue
            'created 08.06.2000
            'redraw from workplace od
            If Not Me.oForm.Visible Then Exit Sub
            For Each oStation In oCDAta.oLine.collStations
                For Each oWorkplace In oStation.collWorkPlace

                    ' added 24-10-2002 
                    If oWorkplace.lSequenceNumber = Me.m_oWorkplace.lSequenceNumber Then
                        orcScreenObject = Me.m_dictScreenObjects.ItemByOID(oWorkplace.sOID)
                        If Not orcScreenObject Is Nothing Then
                            oContainerAreaNode = orcScreenObject.oNode_NET
                            Call lWorkplacePosition(oContainerAreaNode, oWorkplace)
                            Call lWorkplaceFormat(oContainerAreaNode, oWorkplace)
                        End If
                    End If

                Next
            Next

        Catch ex
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ' functions following set view
    Private Sub lContainerAreaFormat(ByRef oUnlockedNode As Node, ByRef oContainerArea As CD_ContainerArea)
        ' Sets key, tag and class type and makes the node a green, non-movable, non-selectable
        ' rectangle. Its caption is aligned to the bottom on the left side and to the top on the
        ' right side. It then repositions each locked area of the area with the old or new layout.
        ' Locked area positioning finds nodes through m_dictScreenObjects, so it relies on
        ' lContainerAreaCreate having registered them.
        Dim oLockedArea As CD_LockedArea

        oCCallStack.Add("CV_Balancing2D.lContainerAreaFormat")


        With oUnlockedNode
            .Properties.Item("Key").Value = oContainerArea.sOID
            .Tag = oContainerArea.sOID
            .Properties.Item("UserData").Value = enumClassType.CT_CONTAINER_AREA
            .FillColor = ColorTranslator.FromWin32(GREEN)
            .Text = ""

            If oContainerArea.eSide = enumSide.S_LEFT Then
                .Alignment = Alignment.CenterBOTTOM
            Else
                .Alignment = Alignment.CenterTOP
            End If

            .Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
            .Shape.Style = ShapeStyle.Rectangle
            .XMoveable = False
            .YMoveable = False
            .Selectable = False
            .ZOrder = 0
        End With


        For Each oLockedArea In oContainerArea.collLockedAreas
            If oFeature.IsNewLockedArea Then
                Call lLockedAreaPositionNew(oLockedArea)
            Else
                Call lLockedAreaPosition(oLockedArea)
            End If
        Next

        oCCallStack.RemoveLast()
    End Sub
    ''' <summary>
    ''' Builds one station in a fixed order: title node, the station's screen object, left then
    ''' right container area, and the workplace at m_lSequenceNumber with its screen object. Last,
    ''' it positions the title, found again by station OID. Station and workplace are removed from
    ''' the pending changes as they are drawn. Any error jumps to the handler, which reports it, so
    ''' the later steps for this station are skipped; the call stack entry is popped on both paths.
    ''' </summary>
    Friend Function lStationCreate(ByRef oStation As CD_Station) As Boolean
        Dim oRCScreenObject As CV_ScreenObject
        Dim oNodeNew As Node
        Dim oWorkplaceNew As CD_Workplace

        oCCallStack.Add("CV_Walkway2D::lStationCreate")
        ' creating of the Station Title
        On Error GoTo ERROR_HANDLER
        oNodeNew = lStationTitleCreate(oStation)
        Call lStationTitleFormat(oNodeNew, oStation)

        'creating of to station related screenobject
        oRCScreenObject = New CV_ScreenObject

        oRCScreenObject.SetData_NET(oNodeNew, -1, oStation.sOID(), oStation, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(oRCScreenObject)

        Me.m_dictChanges.RemoveObject(oStation)

        ' creating the container area
        oNodeNew = lContainerAreaCreate(oStation.oContainerArea(enumSide.S_LEFT))
        'needs to format the containerArea
        Call lContainerAreaFormat(oNodeNew, oStation.oContainerArea(enumSide.S_LEFT))

        oNodeNew = lContainerAreaCreate(oStation.oContainerArea(enumSide.S_RIGHT))
        'needs to format the containerArea
        Call lContainerAreaFormat(oNodeNew, oStation.oContainerArea(enumSide.S_RIGHT))

        ' creating of workplace node
        oWorkplaceNew = oStation.collWorkPlace.Item(Me.m_lSequenceNumber)
        ' The workplace just taken at m_lSequenceNumber must exist in every walkway station. If
        ' that lookup raises, the handler skips the rest of this station.
        oNodeNew = lWorkplaceCreate(oWorkplaceNew)
        Call lWorkplaceFormat(oNodeNew, oWorkplaceNew)
        Call lWorkplacePosition(oNodeNew, oWorkplaceNew)

        'creating of station-workplace related screenObject
        oRCScreenObject = New CV_ScreenObject
        oRCScreenObject.SetData_NET(oNodeNew, -1, oWorkplaceNew.sOID(), oWorkplaceNew, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(oRCScreenObject)

        Me.m_dictChanges.RemoveObject(oWorkplaceNew)

        ' The title is positioned last through its screen object, which is found again by station
        ' OID, so the registration above must have succeeded.
        Call lStationTitlePosition(m_dictScreenObjects.ItemByOID(oStation.sOID).oNode_NET, oStation)
ERROR_HANDLER:
        If Err.Number Then Call gReportError("CV_Walkway2D::lStationCreate", Err.Number, Err.Description, False, 16, "")

        oCCallStack.RemoveLast()
    End Function
    'formats the stationtitle
    Private Sub lStationTitleFormat(ByRef oNode As Node, ByRef oStation As CD_Station)
        ' The title text is the sequence number and the name, padded with spaces. Str adds a
        ' leading space to non-negative numbers, so station 3 named S becomes four spaces, " 3",
        ' four spaces, then S. Unlike areas and workplaces, titles stay selectable.
        oCCallStack.Add("CV_Walkway2D::lFormatStationTitle")

        oNode.Properties.Item("Key").Value = oStation.sOID()
        oNode.Tag = oStation.sOID()
        oNode.Properties.Item("UserData").Value = enumClassType.CT_WORKSTATIONTITLE

        oNode.Alignment = Alignment.LeftJustifyMIDDLE
        oNode.DrawWidth = 1
        oNode.FillColor = ColorTranslator.FromWin32(LIGHT_YELLOW)
        oNode.Font = New Font(New FontFamily("Arial"), 12, FontStyle.Bold)
        oNode.Hidden = False
        oNode.XMoveable = False
        oNode.YMoveable = False
        oNode.Selectable = True
        oNode.Shape.Style = ShapeStyle.Rectangle3
        oNode.Shape.Orientation = ShapeOrientation.Orient3
        oNode.Text = "    " & Str(oStation.GetSequenceNumber) & "    " & oStation.sName
        oNode.LabelEdit = False
        oNode.ZOrder = 0

        oCCallStack.RemoveLast()
    End Sub

    'formats a container according to CV_Param
    'CV_Param has to be set to the current object's settings
    ' depends on its object type
    Private Sub lContainerFormat(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation)
        ' Relations that are locked areas are left untouched. Fill: light blue for shelves. For an
        ' active product variant, a width up to the project default gets pale yellow on the
        ' logistics tab or light blue otherwise, and a wider one gets orange; inactive variants
        ' get grey. Border: red width 3 for a fixed position, yellow width 3 for a fixed side,
        ' black width 1 otherwise. Text: the shelf name, the material number when parts names are
        ' shown, or else the container number if the relation has a container.
        Dim bOreint360 As Boolean = True
        Dim dLength As Double

        ' dLength holds the total width, which is the dimension compared with the default material
        ' area width below.
        dLength = oMatRelation.GetTotalWidth

        'materialrelation is a LockedArea
        If oMatRelation.bIsLockedArea Then Exit Sub

        With oNode
            .Alignment = Alignment.CenterMIDDLE
            .DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            .Hidden = False
            .Shape.Style = ShapeStyle.Rectangle
            .TextColor = ColorTranslator.FromWin32(BLACK)
            .Tooltip = oMatRelation.sToolTip

            'set fill color depending on shelf or long
            If oMatRelation.bIsShelf Then
                .FillColor = ColorTranslator.FromWin32(HELLBLAU)
            ElseIf oMatRelation.oContainerBunch.oProcess.oProductVariant.bActive Then
                ' For example, with a default width of 600 a relation 800 wide turns orange,
                ' matching the clamp in lContainerPosition and lShelfPosition.
                If dLength <= oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                    If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        .FillColor = ColorTranslator.FromWin32(HELLGELB)
                    Else
                        .FillColor = ColorTranslator.FromWin32(LIGHT_BLUE)
                    End If
                Else
                    .FillColor = ColorTranslator.FromWin32(ORANGE)
                End If
            Else
                .FillColor = ColorTranslator.FromWin32(HELLGRAU)
            End If

            If oMatRelation.bFixPos Then
                .DrawColor = ColorTranslator.FromWin32(RED)
                .DrawWidth = 3
            ElseIf oMatRelation.bFixSide Then
                .DrawColor = ColorTranslator.FromWin32(YELLOW)
                .DrawWidth = 3
            Else
                .DrawColor = ColorTranslator.FromWin32(BLACK)
                .DrawWidth = 1
            End If
            .Selectable = True

            ' Keeps the current font size and style but switches the family to C_Font.ArialNarrow.
            .Font = New Font(C_Font.ArialNarrow, .Font.Size, .Font.Style)
            .Hidden = False

            'set moveable
            If oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) And bOreint360 And Not oCDAta.bFixLayout Then
                .XMoveable = False
                .YMoveable = False
            Else
                .XMoveable = False
                .YMoveable = False
            End If

            If oMatRelation.bIsShelf Then
                .Text = oMatRelation.oShelf.sName
            Else
                If oGlobalSettings.bShowPartsName Then
                    .Text = If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sNumber, "")
                Else
                    If IsSomething(oMatRelation.oMaterial.oContainer) Then
                        .Text = IIf(oMatRelation.HasContainer = True, oMatRelation.oMaterial.oContainer.sNummer, "")
                    Else
                        .Text = ""
                    End If
                End If
            End If

            .LabelEdit = False
            .Properties.Item("Key").Value = oMatRelation.sOID
            .Tag = oMatRelation.sOID
            .Properties.Item("UserData").Value = enumClassType.CT_CONTAINER
        End With
    End Sub
    ''' <summary>
    ''' Images are set first because lUpdateWorkplaceBMP resets ImageIndex and AutoSize. The lock
    ''' status then picks shape, fill and a caption suffix. A multi-cycle limit above 0 or a
    ''' weighted utilisation above 1 overrides shape and fill afterwards; e.g. a blocked workplace
    ''' at 120% keeps " - blocked" in its text but is drawn as a plain rectangle in FARBE_STATION.
    ''' The border takes the work area's colour, and lWorkplaceGetText is appended last.
    ''' </summary>
    Private Sub lWorkplaceFormat(ByRef oWorkplaceNode As Node, ByRef oWorkplace As CD_Workplace)
        oCCallStack.Add("::lWorkplaceFormat")

        Call lUpdateWorkplaceBMP(oWorkplaceNode, oWorkplace)

        With oWorkplaceNode
            .Properties.Item("Key").Value = oWorkplace.sOID
            .Tag = oWorkplace.sOID
            .Properties.Item("UserData").Value = enumClassType.CT_WORKPLACE

            .Alignment = Alignment.CenterBOTTOM
            .Text = oWorkplace.oWorkArea.GetName(False)


            ' added 23.08.2000
            If oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Then 'multi-cycle
                .Shape.Style = ShapeStyle.RoundRectangle
                .FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)
                .Text = .Text & TT(" - Multi-Cycle")

            ElseIf oWorkplace.LockStatus = enumLockStatus.SS_DRIFT OrElse oWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT Then 'BF_LOCKED, BF_DRIFT
                .Shape.Style = ShapeStyle.RoundRectangle3
                .FillColor = ColorTranslator.FromWin32(GREY)
                .Text = .Text & TT(" - Drift area")
            ElseIf oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                .Shape.Style = ShapeStyle.RoundRectangle3
                .FillColor = ColorTranslator.FromWin32(GREY)
                .Text = .Text & TT(" - blocked")
            ElseIf oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                .Shape.Style = ShapeStyle.RoundRectangle3
                .FillColor = ColorTranslator.FromWin32(FARBE_STATION_GESPERRT)
                .Text = .Text & TT(" - manually locked")
            Else
                .Shape.Style = ShapeStyle.Rectangle
                .FillColor = ColorTranslator.FromWin32(BRIGHT_WHITE)
                .Text = .Text
            End If

            If oWorkplace.lMultiCycleLimit > 0 Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False) > 1.0# Then
                .Shape.Style = ShapeStyle.Rectangle
                .FillColor = ColorTranslator.FromWin32(FARBE_STATION)

                'added 23.08.2000 
                If oWorkplace.lMultiCycleCount > 1 Then
                    ' Within that override, a multi-cycle count above 1 replaces the image chosen
                    ' by lUpdateWorkplaceBMP.
                    .ImageIndex = 14
                End If
            End If

            .DrawWidth = 3
            .DrawColor = ColorTranslator.FromWin32(oWorkplace.oWorkArea.lColor)
            .Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
            .Selectable = False
            .Hidden = False
            .XMoveable = False
            .YMoveable = False
            .Selectable = False
            .ZOrder = 0

            .Text = .Text & lWorkplaceGetText(oWorkplace)
        End With

        oCCallStack.RemoveLast()
    End Sub
    ''' <summary>
    ''' Returns an empty string for a workplace without processes in its active list. Manual
    ''' workplaces outside PMS, and under PMS the workplace named "Werker", get three parts: the
    ''' figure chosen by m_eDisplayedWPValue, the workpiece count, and the ergonomics string for
    ''' open workplaces when the ergonomics feature is set. All others get an automatic-station text
    ''' with the net time. A non-empty result is prefixed with " - ". Errors are reported and yield
    ''' no text, and the call stack is popped once on either path.
    ''' </summary>
    Public Function lWorkplaceGetText(ByRef oWorkplace As CD_Workplace) As String
        Dim strText2 As String
        Dim strText3 As String
        Dim strText4 As String
        Dim dCapacity As Double
        Dim strInfoUtil As String


        oCCallStack.Add("CV_Walkway2D::lWorkplaceFormatText")

        On Error GoTo ERROR_HANDLER

        dCapacity = oWorkplace.GetCapacityTime(oCDAta.GetActiveModel, enumTimeType.TT_GROSS)

        'workplace has prcesses assigned
        'only the required string will be returned
        If Not oWorkplace.GetActiveRelWPList().colProcessWorkplace.Count <= 0 Then
            'check and show ergonomics Value
            If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU) _
                        Or (oFeature.IsPMS And oWorkplace.sName = "Werker") Then
                If oWorkplace.LockStatus = enumLockStatus.SS_OPEN And oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
                    strInfoUtil = " - " & oWorkplace.GetActiveRelWPList().GetErgoString()
                End If

                'added 23.08.2000 ****************
                Dim strWorkpiece As String = TT(" - %1 WP")
                strText4 = (gFPrint(strWorkpiece, oWorkplace.lMultiCycleCount))


                Select Case m_eDisplayedWPValue
                    Case enumDisplayWPValue.WPV_TOTAL_WORKTIME
                        ' Three decimals are shown; e.g. a net time of 1.2346 appears as 1.235
                        ' min.
                        strText3 = VB6.Format(oWorkplace.GetActiveRelWPList().GetNetTime(enumTimeSumType.TST_WEIGHTED, False), "0.000") & " min"
                    Case enumDisplayWPValue.WPV_UTILIZATION_TOTAL
                        ' The percent format multiplies by 100, so a utilisation of 0.8512 shows
                        ' as 85.12%. Both utilisation choices show the same weighted figure.
                        strText3 = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False), "0.00%")
                    Case enumDisplayWPValue.WPV_UTILIZATION_VALUE_ADDING
                        strText3 = VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False), "0.00%")
                    Case enumDisplayWPValue.WPV_IDLE_TIME
                        strText3 = VB6.Format(oWorkplace.GetActiveRelWPList.GetIdleTime(enumTimeSumType.TST_WEIGHTED), "0.000") & " min"
                End Select

                strText2 = strText3 & strText4 & strInfoUtil
            Else
                strText2 = TT("Automatic station") & TT(" - Time:") & VB6.Format(oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED, False), "0.000") & " min"
            End If
        End If

        ' Only a non-empty text gets the " - " separator, so a workplace without processes adds
        ' nothing to its caption.
        lWorkplaceGetText = IIf(Len(strText2) > 0, " - ", "") + strText2
ERROR_HANDLER:
        If Err.Number Then
            Call gReportError("modALB::lWorkplaceGetText", Err.Number, Err.Description, False, 16, "")
            Call oCCallStack.RemoveLast()
            Exit Function
        End If

        Call oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Places a container relative to its station's container area. Y depends on the side. On the
    ''' left, a relation narrower than the default area width sits at its own Y offset, and one at
    ''' least as wide sits at the top of the area. On the right, the relation's Y offset is always
    ''' used. X always starts from the left area's X offset plus the relation's X, scaled by
    ''' oCV_Balancing. Size is the scaled total length by total width; when the relation is wider
    ''' than the default, the height is clamped to the default width and the fill turns orange.
    ''' </summary>
    Private Function lContainerPosition(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation) As Boolean
        Dim oPoint1 As PointF
        Dim oSize2 As SizeF
        Dim oSize1 As SizeF
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace

        oWorkplace = oMatRelation.oContainerBunch.oProcess.oWorkplace
        ' The station comes from the relation's station OID, not from its workplace or its
        ' container area.
        oStation = oCDAta.GetObjFromOID(oMatRelation.sStationOID)

        oPoint1 = New PointF(oNode.Location.X, oNode.Location.Y)

        Select Case oMatRelation.eSide
            Case enumSide.S_LEFT
                ' This test uses strict < while the clamp below uses >. With a default of 600, a
                ' relation exactly 600 wide goes to the area top and keeps its full height.
                If oMatRelation.GetTotalWidth() < oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                    oPoint1.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oMatRelation.pGeometry.Y)
                Else
                    oPoint1.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y)
                End If
            Case enumSide.S_RIGHT
                oPoint1.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Y + oMatRelation.pGeometry.Y)
        End Select

        oPoint1.X = oCV_Balancing.lScaleViewXCoordinate(oStation.pGeometry.X + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.X + oMatRelation.pGeometry.X, oMatRelation)
        oNode.Location = oPoint1

        ' size correction
        oSize2 = New SizeF(oNode.Size)
        oSize1 = New SizeF(oNode.Size)

        'amended length
        oSize2.Width = oCV_Balancing.lScaleViewLength(oMatRelation.GetTotalLength, oMatRelation)
        'amented width
        oSize2.Height = oCV_Balancing.lScaleViewWidth(oMatRelation.GetTotalWidth, oMatRelation)

        ' amendment to width cause standart size
        If oMatRelation.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
            oSize2.Height = oCV_Balancing.lScaleViewWidth(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, oMatRelation)
            oNode.FillColor = ColorTranslator.FromWin32(ORANGE)
        End If

        oNode.Size = oSize2
        oSize1 = oSize2

        oNode.Hidden = False

        Return True
    End Function
    ''' <summary>
    ''' Follows the same placement rules as lContainerPosition, but the station comes from the
    ''' relation's container area. A relation without a container area is left where it is and False
    ''' is returned. The clamp compares widths rounded to five decimals, so 600.000001 against 600
    ''' counts as equal and is neither clamped nor coloured. The unrounded left-side test still
    ''' places that relation at the area top.
    ''' </summary>
    Private Function lShelfPosition(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation) As Boolean
        Dim oPointNode As PointF
        Dim oSizeNode As SizeF
        Dim oStation As CD_Station


        ' Abfrage auf ContainerArea
        If oMatRelation.oContainerArea Is Nothing Then
            Exit Function
        End If

        ' Relationen vorbereiten
        ' konkrete Objektreferenzen statt Kollektionsreferenzen

        oStation = oMatRelation.oContainerArea.oStation

        Dim dLengthMatRelation As Double
        dLengthMatRelation = oMatRelation.GetTotalWidth


        oPointNode = New PointF(oNode.Location.X, oNode.Location.Y)

        ' Founktions Teil ' Grenzen checken
        If oMatRelation.eSide = enumSide.S_LEFT Then
            If dLengthMatRelation < oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                oPointNode.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oMatRelation.pGeometry.Y)
            Else
                oPointNode.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y)
            End If
        ElseIf oMatRelation.eSide = enumSide.S_RIGHT Then
            oPointNode.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Y + oMatRelation.pGeometry.Y)
        End If

        oPointNode.X = oCV_Balancing.lScaleViewXCoordinate(oStation.pGeometry.X + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.X + oMatRelation.pGeometry.X, oMatRelation)
        oNode.Location = oPointNode

        ' Prüft auf Veränderung und zeigt diese an ' SizeNode = Node
        oSizeNode = New SizeF(oNode.Size)
        'amended length
        oSizeNode.Width = oCV_Balancing.lScaleViewLength(oMatRelation.GetTotalLength, oMatRelation)
        'changed width
        If System.Math.Round(oMatRelation.GetTotalWidth, 5) <= System.Math.Round(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, 5) Then
            oSizeNode.Height = oCV_Balancing.lScaleViewWidth(oMatRelation.GetTotalWidth, oMatRelation)
        Else
            oSizeNode.Height = oCV_Balancing.lScaleViewWidth(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, oMatRelation)
            oNode.FillColor = ColorTranslator.FromWin32(ORANGE)
        End If
        oNode.Size = oSizeNode

        oNode.Hidden = False

        Return True
    End Function
    ''' <summary>
    ''' Empties the screen object dictionary, the canvas nodes and the form's ALB state together, so
    ''' no screen object outlives its node. An error is reported and returns False. The previous car
    ''' reference is cleared after the Try in every case, so the next car never tries to hide a
    ''' removed node.
    ''' </summary>
    Public Function lRemoveAll() As Boolean
        Dim ex As Exception

        oCCallStack.Add("CV_Walkway2D::lRemoveAll")

        Try
            Me.m_dictScreenObjects.Clear()
            Me.oForm.AddFlow.Nodes.Clear()
            Me.oForm.ResetALBManagement()
            lRemoveAll = True
        Catch ex
            gReportErrorEx(ex, False, 16)
        Finally
        End Try
        m_oPreviousCarNode = Nothing
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Performs a full rebuild. It remembers the horizontal scroll and the zoom, clears everything,
    ''' builds stations before containers, restores the remembered view and removes all remaining
    ''' pending changes. During Show's first load, the main window's zoom choice sets a fitted zoom
    ''' instead. Finally it refreshes the cycle-time label and, if steps were already shown, replays
    ''' the walkway step by step on the new nodes.
    ''' </summary>
    Private Sub lUpdateAll()
        Dim dGesamtZeit As Double
        Dim dScaleFactor As Double
        Dim lMaxLength As Integer
        Dim lXScrollOld As Integer
        Dim lZoomOld As Double
        Dim oStation As CD_Station
        Dim oStationWork As CD_Station
        Dim oWSWork As CD_Workplace
        Dim oWaypointColl As CD_WalkwayPointColl
        Dim iSideBarPosY As Integer
        Dim i As Integer
        Dim j As Integer
        Dim strSubName As String = "CV_Walkway2D.lUpdateAll"

        oCCallStack.Add(strSubName)
        On Error GoTo ERROR_HANDLER

        Me.oForm.Text = gFPrint(TT("Walkways [%1]"), Trim(oCDAta.oCSettings.oProject.sResName))

        lXScrollOld = Me.oForm.AddFlow.ScrollPosition.X
        lZoomOld = Me.oForm.AddFlow.Zoom.X

        'removes all nodes and container areas from the view
        Call lRemoveAll()
        ' Pops this sub's own entry early. Each later stage pushes and pops its own entry, and the
        ' final RemoveLast pops the Step9 entry.
        oCCallStack.RemoveLast()

        oCCallStack.Add("UpdateView Step3")
        ' draw stuff
        Call lCreateStations()
        oCCallStack.RemoveLast()

        oCCallStack.Add("UpdateView Step3")
        Call lCreateContainers()
        oCCallStack.RemoveLast()

        ' The scroll and zoom remembered before the clear are re-applied through the global
        ' instance. The vertical scroll is passed as the -10000 sentinel, so it stays as the
        ' rebuild left it.
        oCCallStack.Add("UpdateView Step6")

        'sets scrol and zoom in view
        Call oCV_Walkway2D.SetScrollZoom(lXScrollOld, -10000, lZoomOld, 0)

        'reset view to changes
        Dim oDictItem As CV_DataObjectDict.C_Element
        Dim en As IEnumerator

        ' Every entry left in the change set is removed, so nothing pending survives a full
        ' redraw.
        en = m_dictChanges.GetEnumerator()
        While en.MoveNext
            oDictItem = CType(en.Current, CV_DataObjectDict.C_Element)
            m_dictChanges.RemoveObject(oDictItem.DataObject)
        End While

        'for initiation of scrol and zoom in view 
        oCCallStack.RemoveLast()

        oCCallStack.Add("UpdateView Step8")
        ' The presets measure the last station of the line. Index 0 sets zoom 1, and index 1 keeps
        ' the zoom and sets both scroll values to -1000. Index 2 fits the station's bottom plus
        ' the title (10 + 500 twips) plus 60; e.g. Y 2000 and width 3000 give 5570, and an
        ' 8000-twip canvas gives (8000 - 265) / 5570, about 1.39. Indexes 4 and 5 both fit the
        ' station's right end plus 60 into the canvas width.
        If m_bLoading Then  'event loading
            oStationWork = oCDAta.oLine.collStations.Item(oCDAta.oLine.collStations.Count)
            Select Case oCApp.frmmain.cmbzoom.SelectedIndex
                Case 0
                    'total Width
                    Call oCV_Walkway2D.SetScrollZoom(-10000, -10000, 1, 0)
                Case 1
                    'block the first two stations
                    Call oCV_Walkway2D.SetScrollZoom(-1000, -1000, oForm.AddFlow.Zoom.X, 0)
                Case 2   'total high
                    lMaxLength = oStationWork.pGeometry.Y + oStationWork.pGeometry.Width + 10 + 500 + 60
                    dScaleFactor = (oCV_Walkway2D.GetHeight() - 265) / lMaxLength
                    oCV_Walkway2D.SetScrollZoom(-10000, 0, dScaleFactor, 1)
                Case 3  'total high with left exit point
                    ' The vertical scroll goes to the last station's top with advanced material
                    ' planning, or to its first workplace's top otherwise.
                    If oFeature.IsAdvMatPlan Then
                        iSideBarPosY = oStationWork.pGeometry.Y
                    Else
                        iSideBarPosY = oStationWork.pGeometry.Y + oStationWork.collWorkPlace.Item(1).pGeometry.Y
                    End If
                    lMaxLength = oStationWork.oContainerArea(enumSide.S_RIGHT).pGeometry.Y - (oStationWork.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oStationWork.oContainerArea(enumSide.S_LEFT).pGeometry.Width)
                    ' Index 3 fits the gap between the bottom of the left area and the top of the
                    ' right area. A zero gap would divide by zero, so 1000 twips is used instead
                    ' and gDebugStop is called.
                    If lMaxLength = 0 Then
                        lMaxLength = 1000
                        gDebugStop("")
                    End If
                    dScaleFactor = (oCV_Walkway2D.GetHeight() - 265) / lMaxLength
                    oCV_Walkway2D.SetScrollZoom(-10000, iSideBarPosY, dScaleFactor, 2)
                Case 4  'per set zoom factor 0.15
                    lMaxLength = oStationWork.pGeometry.X + oStationWork.pGeometry.Length + 60
                    dScaleFactor = (oCV_Walkway2D.GetWidth() - 265) / lMaxLength
                    oCV_Walkway2D.SetScrollZoom(0, 0, dScaleFactor, 4)
                Case 5
                    lMaxLength = oStationWork.pGeometry.X + oStationWork.pGeometry.Length + 60
                    dScaleFactor = (oCV_Walkway2D.GetWidth() - 265) / lMaxLength
                    oCV_Walkway2D.SetScrollZoom(0, 0, dScaleFactor, 4)
            End Select
        End If

        oCCallStack.RemoveLast()

        oCCallStack.Add("UpdateView Step9")
        'display settings in the walkway status line
        dGesamtZeit = m_oWorkplace.GetActiveRelWPList().collWalkwayPoints.dWalkWaySum
        oForm.lblGesamtzeit.Text = CStr(Math.Round(dGesamtZeit, 3))

        ' Replays the steps after a rebuild. This runs when lStarter is above 1, or is 0 with a
        ' step counter above 0. lUpdateStarter is reset, and the form's UpdateWalkways runs as
        ' many times as CountProcesses returns for the current lStarter. The update path advances
        ' lUpdateStarter, and its final value becomes the new lStarter.
        If oForm.lStarter > 1 Or (oForm.lStarter = 0 And oForm.lStepCounter > 0) Then
            oForm.lUpdateStarter = 0
            oStation = oCV_Walkway2D.oStation
            oWSWork = oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber)
            oWaypointColl = oWSWork.GetActiveRelWPList().collWalkwayPoints
            j = oWaypointColl.CountProcesses(oForm.lStarter)
            For i = 1 To j
                oForm.UpdateWalkways()
            Next
            oForm.lStarter = oForm.lUpdateStarter
        End If

ERROR_HANDLER:
        If Err.Number Then Call gReportError(strSubName, Err.Number, Err.Description, False, 16, "")

        oCCallStack.RemoveLast()
    End Sub
    ''' <summary>
    ''' Chooses the workplace image. ImageIndex is reset to -1 first, so a workplace matching no
    ''' rule shows no image. The automatic workplace (chosen by process type, or under PMS the one
    ''' named "Maschine") gets 12 when manually locked, otherwise 11 outside PMS, and 13 with a
    ''' multi-cycle limit or a utilisation over 1. A multi-cycle overflow, meaning a count above
    ''' both the limit and 1, gives 5 for the automatic kind and 2 otherwise; e.g. count 3 with
    ''' limit 2 overflows, count 1 with limit 0 does not. SS_LOCKED is checked last and overrides
    ''' all of these.
    ''' </summary>
    Private Sub lUpdateWorkplaceBMP(ByRef oNode As Node, ByRef oWorkplace As CD_Workplace)
        Const C_SUBNAME = "::lUpdateWorkplaceBMP"

        ' update bmp functions
        ' adds the bmp to the station
        oNode.ImageIndex = -1
        oNode.AutoSize = AutoSize.FitToContents

        'added 25.08.2000
        If oFeature.IsPMS Then
            'added 23.08.2000 ***************

            If oWorkplace.sName = "Maschine" And Not (oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1) Then
                'still NOT multi cycle
                'check for manally locked
                If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                    oNode.ImageIndex = 12
                End If

                If oWorkplace.lMultiCycleLimit > 0 Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False) > 1.0# Then
                    oNode.ImageIndex = 13
                End If

                oNode.ImagePosition = ImagePosition.ImagePreceedingText
            End If
        Else

            If (oWorkplace.GetProcessType = enumStationType.ST_AUTO _
                    And Not (oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1)) Then 'added 23.08.2000


                'check for manally locked
                If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                    oNode.ImageIndex = 12
                Else
                    oNode.ImageIndex = 11
                End If

                If oWorkplace.lMultiCycleLimit > 0 Or oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED, False) > 1.0# Then
                    oNode.ImageIndex = 13
                End If
                oNode.ImagePosition = ImagePosition.ImagePreceedingText
            End If
        End If

        ' added 23.08.2000

        If oWorkplace.lMultiCycleCount > oWorkplace.lMultiCycleLimit And oWorkplace.lMultiCycleCount > 1 Then
            If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO) _
                        Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
                oNode.ImageIndex = 5
            Else
                oNode.ImageIndex = 2
            End If

            oNode.ImagePosition = ImagePosition.ImagePreceedingText
        End If


        ' set the icon for locked
        Dim oNewWorkplace As CD_Workplace
        Dim oPrevWP As CD_Workplace

        ' A locked workplace with a following workplace first walks backwards until it reaches one
        ' in SS_MULTICYCLE. It steps through GetPreviousWorkplaceforDrift whenever there is no
        ' direct predecessor. If a step returns Nothing, reading LockStatus raises, and with no
        ' handler here the error goes to the caller. Without a following workplace, the image is 4
        ' over the text.
        If oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
            ' is Tailback
            If IsSomething(oWorkplace.GetNextWorkplace) Then
                'Tailback
                oPrevWP = oWorkplace

                Do
                    If oPrevWP.GetPreviousWorkplace Is Nothing Then
                        oPrevWP = oPrevWP.GetPreviousWorkplaceforDrift
                    Else
                        oPrevWP = oPrevWP.GetPreviousWorkplace
                    End If

                Loop Until oPrevWP.LockStatus = enumLockStatus.SS_MULTICYCLE

                ' it is Drift

                If oWorkplace.GetNextWorkplace Is Nothing Then
                    oNewWorkplace = oWorkplace.GetNextWorkplaceforDrift
                Else
                    oNewWorkplace = oWorkplace.GetNextWorkplace
                End If

                ' A locked successor gives image 6 or 3 after the text, and an unlocked one gives
                ' 7 or 4 over the text. The first number of each pair is for the automatic kind.
                If oNewWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then

                    If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO) _
                                Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
                        oNode.ImageIndex = 6
                    Else
                        oNode.ImageIndex = 3
                    End If

                    oNode.ImagePosition = ImagePosition.ImageFollowingText
                Else
                    If (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_AUTO) _
                                Or (oFeature.IsPMS And oWorkplace.sName = "Maschine") Then
                        oNode.ImageIndex = 7
                    Else
                        oNode.ImageIndex = 4
                    End If

                    oNode.ImagePosition = ImagePosition.ImageOnText
                End If
            Else
                ' locked Workplace
                oNode.ImageIndex = 4
                oNode.ImagePosition = ImagePosition.ImageOnText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts with empty station and workplace collections, time-based layout and work-area
    ''' colouring, and adds the form's name to formCollection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_collWalkwayStations = New CD_StationColl
        m_collWorkPlace = New CD_WorkplaceColl

        eViewModeALBZeit = enumViewMode.VM_TIME
        eProcessModeALBZeit = enumProcessMode.PM_WORKAREA

        formCollection.Add("frmWalkway2D")
    End Sub

    'sets the Workplace
    Public Sub SetWorkplace(Optional ByRef oWorkplace As CD_Workplace = Nothing, Optional ByRef lIndex As Integer = -1)
        ' Selects the workplace by object, or else by index into the current station; with
        ' neither, the current m_oWorkplace is kept. It then computes the range of station numbers
        ' to draw. The range runs from the previous station (or 1) to the next station plus the
        ' multi-cycle count minus 1; e.g. station 4 of 10 with count 2 gives 3 to 6. The range
        ' widens to every station holding a container area of the workplace's materials. When
        ' processes end after the cycle time, it also widens to the stations that this duration
        ' spans.
        Dim lMaxCycleCount As Integer 'added 23.08.2000
        Dim lMultiCycleCount As Integer 'added 23.08.2000
        Dim lWalkwayHigh As Integer
        Dim lWalkwayLow As Integer
        Dim lStationNumber As Integer
        Dim oStationHelp As CD_Station
        Dim oRelProcessWP As CDR_ProcessWorkplace
        Dim oMR As CD_MaterialRelation
        Dim oMatRelForBalancing As CD_MaterialRelation
        Dim i As Integer

        If IsSomething(oWorkplace) Then
            m_oWorkplace = oWorkplace
        Else
            ' the LastWWPoint is eHiddenWP
            If lIndex > -1 Then
                m_oWorkplace = m_oStation.collWorkPlace.Item(lIndex)
            End If
        End If

        'added 23.08.2000
        m_oWorkplace.GetMultiCycleData(lMultiCycleCount, lMaxCycleCount)

        lStationNumber = m_oWorkplace.oStation.GetStationNumber(False)
        If (lStationNumber > 1) Then
            lWalkwayLow = m_oWorkplace.oStation.GetPreviousStation.GetStationNumber(False)
        Else
            lWalkwayLow = 1
        End If

        ' When the station number plus the count minus 1 reaches the line length, the range ends
        ' at the last station; e.g. station 10 of 10 with count 1 tests 10 < 10, which is false,
        ' so the upper bound is 10.
        If lStationNumber + lMultiCycleCount - 1 < oCDAta.oLine.collStations.Count Then
            lWalkwayHigh = m_oWorkplace.oStation.GetNextStation.GetStationNumber(False) + lMultiCycleCount - 1
        Else
            lWalkwayHigh = oCDAta.oLine.collStations.Count
        End If

        m_oStation = m_oWorkplace.oStation

        '' serach for max. Height of stations
        If Not (oCApp.frmmain.cmbModel.SelectedIndex = 0) Then

            ' As in lCreateContainers, a nonzero model selection reads only the active relation
            ' list, while index 0 reads every list in colRelRWList.
            For Each oRelProcessWP In m_oWorkplace.GetActiveRelWPList.colProcessWorkplace
                ' Processes whose container bunch has no length contribute no stations to the
                ' range.
                If oRelProcessWP.oProcess.oContainerBunch.GetLength() <= 0 Then
                    Continue For
                End If
                For Each oMR In oRelProcessWP.oProcess.oContainerBunch.collMaterialRelation
                    If oMR.bUseMasterForMaterialPlanning Then
                        oMatRelForBalancing = oMR.GetMaterialForMaterialPlanning(True)
                    Else
                        oMatRelForBalancing = oMR
                    End If

                    'added because deleted materials still exist as ojbects in database
                    ' just not visible
                    If oMatRelForBalancing.oContainerArea Is Nothing Then GoTo nextMR
                    ' A shelf member counts at the station of its shelf's father relation, since
                    ' that is where its container is drawn.
                    If oMatRelForBalancing.bIsInShelf Then
                        oStationHelp = oMatRelForBalancing.oShelf.oFatherMatRel.oContainerArea.oStation
                    Else
                        oStationHelp = oMatRelForBalancing.oContainerArea.oStation
                    End If

                    lStationNumber = oStationHelp.GetStationNumber(False) 'added 23.08.2000
                    If lStationNumber > lWalkwayHigh Then
                        lWalkwayHigh = lStationNumber
                    End If
                    If lStationNumber < lWalkwayLow Then
                        lWalkwayLow = lStationNumber
                    End If

nextMR:         Next
            Next
        Else
            For i = 1 To m_oWorkplace.colRelRWList.Count
                For Each oRelProcessWP In m_oWorkplace.colRelRWList.Item(i).colProcessWorkplace
                    If oRelProcessWP.oProcess.oContainerBunch.GetLength() <= 0 Then
                        Continue For
                    End If
                    For Each oMR In oRelProcessWP.oProcess.oContainerBunch.collMaterialRelation
                        If oMR.bUseMasterForMaterialPlanning Then
                            oMatRelForBalancing = oMR.GetMaterialForMaterialPlanning(True)
                        Else
                            oMatRelForBalancing = oMR
                        End If

                        'added because deleted materials still exist as ojbects in database
                        ' just not visible
                        If oMatRelForBalancing.oContainerArea Is Nothing Then GoTo nextMR2
                        If oMatRelForBalancing.bIsInShelf Then
                            oStationHelp = oMatRelForBalancing.oShelf.oFatherMatRel.oContainerArea.oStation
                        Else
                            oStationHelp = oMatRelForBalancing.oContainerArea.oStation
                        End If

                        lStationNumber = oStationHelp.GetStationNumber(False) 'added 23.08.2000
                        If lStationNumber > lWalkwayHigh Then
                            lWalkwayHigh = lStationNumber
                        End If

                        If lStationNumber < lWalkwayLow Then
                            lWalkwayLow = lStationNumber
                        End If

nextMR2:            Next
                Next
            Next
        End If

        ' Set after the range loops and before the collection is refilled. lStationCreate and
        ' lCreateContainers use it to pick the workplace in each station.
        Me.m_lSequenceNumber = Me.m_oWorkplace.GetSequenceNumber(Nothing)

        ' Now the coll of WalkwayStationscollection is build
        Me.m_collWalkwayStations.RemoveAll()

        '' Add Dcu or machine is open 
        If m_oWorkplace.dCycleTime(oCDAta.GetActiveModel()) < m_oWorkplace.GetLastProcessEndTime(False, Nothing) _
                    Then
            ' Counts the stations needed to cover the last process end at one cycle per station;
            ' e.g. cycle 1.0 and end 2.5 give Int(2.5) + 1 = 3. The result is compared with the
            ' upper bound as a station number and, when higher, replaces it, capped at the line's
            ' station count.
            i = CInt(Int(m_oWorkplace.GetLastProcessEndTime(False, Nothing) / m_oWorkplace.dCycleTime(oCDAta.GetActiveModel)) + 1)

            If lWalkwayHigh < i Then
                If i > oCDAta.oLine.collStations.Count Then
                    lWalkwayHigh = oCDAta.oLine.collStations.Count
                Else
                    lWalkwayHigh = lWalkwayHigh + (i - lWalkwayHigh)
                End If
            End If
        End If

        ' Stations are added by reference in line order. Every number in the range must exist in
        ' the line's station collection.
        For i = lWalkwayLow To lWalkwayHigh
            oStationHelp = oCDAta.oLine.collStations.Item(i)
            Me.m_collWalkwayStations.AddReference(oStationHelp, -1)
        Next
    End Sub

    ''' <summary>
    ''' Builds the text of a combo entry: station sequence number, station name and work area name,
    ''' separated by spaces. Combo selection is matched by this text, so identical texts select the
    ''' first entry. Nothing yields no text.
    ''' </summary>
    Private Function GetWPString(ByRef oWorkplace As CD_Workplace) As String
        If IsSomething(oWorkplace) Then
            GetWPString = oWorkplace.oStation.lRetrieveSeqNumber & " " & oWorkplace.oStation.sName & " " & oWorkplace.oWorkArea.GetName(False)
        End If
    End Function
    ''' <summary>
    ''' Selects the first combo entry whose text matches the selected workplace. Without a match,
    ''' the selection stays unchanged.
    ''' </summary>
    Private Sub lSetCMBSelection()
        ' Sets the selection Index of the Workplace combo to the Workplace
        ' of the View
        Dim l As Integer
        Dim lCMBIndexMax As Integer
        Dim lCMBIndexMin As Integer

        With oForm
            lCMBIndexMin = 0
            lCMBIndexMax = .cmbWP.Items.Count - 1
            For l = lCMBIndexMin To lCMBIndexMax
                If VB6.GetItemString(.cmbWP, l) = GetWPString(m_oWorkplace) Then
                    .cmbWP.SelectedIndex = l
                    Exit For
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Refills the combo and m_collWorkPlace from the current station in the same order, with the
    ''' collection indexed from 0 like the combo; l starts at 0 as an uninitialised Integer. The
    ''' form is shown here, before Show calls UpdateView.
    ''' </summary>
    Private Sub lInitWorkplaceList()
        Dim l As Integer
        Dim oWorkplace As CD_Workplace
        Dim dCycleTime As Double

        With oForm
            .cmbWP.Items.Clear()
            .Show()
            m_collWorkPlace.RemoveAll()

            For Each oWorkplace In m_oStation.collWorkPlace
                .cmbWP.Items.Add(GetWPString(oWorkplace))
                m_collWorkPlace.AddReference(oWorkplace, l, False)
                l = l + 1
            Next
            dCycleTime = m_oWorkplace.GetActiveRelWPList().collWalkwayPoints.dWalkWaySum
            .lblGesamtzeit.Text = CStr(Math.Round(dCycleTime, 3))

            .picSTALeiste.Visible = True
        End With
    End Sub
    'increments the starter variable
    Private Sub lIncrementStarter(ByRef bUpdate As Boolean, Optional ByRef iStep As Short = 1)
        ' bUpdate picks the counter: True advances lUpdateStarter, which is used during replay,
        ' and False advances lStarter.
        If bUpdate Then
            oForm.lUpdateStarter = oForm.lUpdateStarter + iStep
        Else
            oForm.lStarter = oForm.lStarter + iStep
        End If
    End Sub

    'adds a node to the view
    Private Function lAddNode(ByVal oPoint As CD_WalkwayPoint) As Node
        ' Creates, registers, formats and positions one process node for a walkway point. The key
        ' is the process OID, an underscore and the running m_lSBSKey; e.g. OID abc with counter 4
        ' gives abc_4. OneProcessFormat stores the part before the first underscore as Tag, so the
        ' Tag stays the process OID while the keys stay distinct. The counter is advanced after
        ' use.
        Dim oNode As Node
        Dim strSbSkey As String
        Dim orcScreenObject As CV_ScreenObject

        oNode = Me.lProcessCreate(oPoint.oProcess)

        strSbSkey = oPoint.oProcess.sOID + "_"

        orcScreenObject = New CV_ScreenObject
        orcScreenObject.SetData_NET(oNode, -1, strSbSkey & m_lSBSKey, oPoint.oProcess, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(orcScreenObject)

        Me.lOneProcessFormat(oNode, oPoint.oProcess, strSbSkey & m_lSBSKey)
        m_lSBSKey = m_lSBSKey + 1

        Call lPositionNode(oNode, oPoint)

        Return oNode
    End Function
    'links two nodes with eachother
    Private Sub lLinkNodes(ByRef oNode1 As Node, ByRef oNode2 As Node)
        ' Adds an out-link from the first node to the second. Its tooltip is the distance between
        ' the two nodes' Location points, their top-left corners, divided by 1000 and formatted
        ' with the unit m. The destination arrow uses the default size.
        Dim oSize2 As SizeF
        Dim oDistance As Double
        Dim oLink As Link
        Dim oLocation1 As GeometryLibrary.Vector2D
        Dim oLocation2 As GeometryLibrary.Vector2D


        oLink = oNode1.OutLinks.Add(oNode2)

        oSize2 = New SizeF(oNode2.Size)

        oLocation1 = New GeometryLibrary.Vector2D(oNode1.Location.X, oNode1.Location.Y)
        oLocation2 = New GeometryLibrary.Vector2D(oNode2.Location.X, oNode2.Location.Y)
        oDistance = GeometryLibrary.Solver.calculateDistance(oLocation1, oLocation2)
        oLink.Tooltip = VB6.Format(CStr(oDistance / 1000), "###0.##0 m")

        oLink.ArrowDst.Size = ArrowSize.[Default]

    End Sub
    'processes collected waypoints until the next process starts...
    'adds them to a screenobject collection...
    Private Function processWaypoints(ByRef bUpdate As Boolean, ByRef lCurrItemIdx As Integer, ByVal collWalkway As CD_WalkwayPointColl) As Node
        ' Consumes points from lCurrItemIdx until a process start or the end of the list. It adds
        ' a node for each point and records the node's index for SetProcessNodesOnTop. Consecutive
        ' nodes are linked only while the Stop or Step button is enabled. getWaypoint advances the
        ' index through ByRef, and the starter counter rises once per point. For example, starting
        ' at 1 with two non-start points followed by a start at index 3 adds two nodes, leaves the
        ' index at 3 and adds 2 to the counter. Returns the last node, or Nothing if the first
        ' point is a start.
        Dim oPrevNode2 As Node
        oPrevNode2 = Nothing
        processWaypoints = Nothing

        Dim oPoint As CD_WalkwayPoint
        oPoint = getWaypoint(lCurrItemIdx, collWalkway)

        While Not oPoint Is Nothing
            processWaypoints = Me.lAddNode(oPoint)
            m_collProcessToTop.Add(processWaypoints.Index)

            If Not oPrevNode2 Is Nothing Then
                If Me.oForm.cmdStop.Enabled Or Me.oForm.cmdStep.Enabled Then
                    Call lLinkNodes(oPrevNode2, processWaypoints)
                End If
            End If

            oPrevNode2 = processWaypoints
            oPoint = getWaypoint(lCurrItemIdx, collWalkway)
            Call lIncrementStarter(bUpdate, 1)
        End While
    End Function
    'gets the next waypoint to handle
    Private Function getWaypoint(ByRef lCurrItemIdx As Integer, ByVal oWalkway As CD_WalkwayPointColl) As CD_WalkwayPoint
        ' Returns Nothing past the end or at a process start, and advances the index only when it
        ' returns a point. A start point is therefore left for lDisplayOneProcess to draw.
        getWaypoint = Nothing

        If lCurrItemIdx > oWalkway.Count Then
            Exit Function
        End If

        'process start
        If oWalkway.Item(lCurrItemIdx).eWalkwayPoint = enumWalkwayPoint.WWP_PROCESS_START Then
            Exit Function
        Else
            getWaypoint = oWalkway.Item(lCurrItemIdx)
            lCurrItemIdx += 1
        End If
    End Function
    'updates the lblProcessStepNum and lblProcessName labels
    Private Sub setLabelText(ByVal lCurrItemIdx As Integer, ByVal lStepCounter As Integer, ByVal lPointCount As Integer, ByVal oWalkway As CD_WalkwayPointColl)
        ' When the step counter equals the number of processes, the step is labelled as the walk
        ' back. Otherwise the label shows the process number and name of the point at the index.
        ' The counter label shows the step and the total, e.g. 3 / 7.
        Dim lProcessStepCount As Integer

        lProcessStepCount = oWalkway.CountProcesses(0)
        If lStepCounter = lProcessStepCount Then
            Me.oForm.lblProcessName.Text = TT("Walk back")
        Else
            Me.oForm.lblProcessName.Text = oWalkway.Item(lCurrItemIdx).oProcess.sNR & "_" & oWalkway.Item(lCurrItemIdx).oProcess.sName
            Me.oForm.ToolTip1.SetToolTip(Me.oForm.lblProcessName, Me.oForm.lblProcessName.Text)
        End If

        Me.oForm.lblProcStepNum.Text = lStepCounter & " / " & lProcessStepCount
        Me.oForm.ToolTip1.SetToolTip(Me.oForm.lblProcStepNum, gFPrint(TT("Step %1 of %2"), lStepCounter, lProcessStepCount))
    End Sub
    'displays a processstep...
    Private Function lDisplayOneProcess(ByRef bUpdate As Boolean, ByVal lCurrItemIdx As Integer, ByRef oStation As CD_Station, ByVal lStepCounter As Integer) As Boolean
        ' Draws one step: first the walk points up to the next process start, then the start
        ' point's process node, the car at that point and a link from the last walk node. The
        ' index arrives ByVal, so the caller's lStarter is not moved here; progress is counted in
        ' the form's starters through lIncrementStarter. At an index equal to or past the point
        ' count, no node is drawn. Instead the top list is emptied and the key suffix is reset to
        ' 1, which ends the walk. Errors are reported and return False.
        On Error GoTo ERROR_HANDLER

        If Not IsSomething(oStation) Then Exit Function

        Dim lPointCount As Integer
        Dim oPrevNode1, oPreviousCarNode As Node
        Dim oSize1, oSize2 As System.Drawing.SizeF
        Dim lCount As Integer
        Dim oPoint As CD_WalkwayPoint
        Dim oWorkplace As CD_Workplace
        Dim oWalkway As CD_WalkwayPointColl

        oWorkplace = Me.m_oWorkplace
        oWalkway = oWorkplace.GetActiveRelWPList().collWalkwayPoints
        lPointCount = oWalkway.Count
        ' No walkway points means nothing to draw and no label change.
        If lPointCount = 0 Then Exit Function
        oPrevNode1 = processWaypoints(bUpdate, lCurrItemIdx, oWalkway)
        If IsSomething(oPrevNode1) And Not Me.oForm.cmdStop.Enabled Then
            oSize1 = New SizeF(oPrevNode1.Size)
            If Not Me.oForm.cmdStep.Enabled Then
                oSize1.Width = CSng("0")
            End If
        End If

        ' The label is updated for the last point too. A node, car and link are created only while
        ' the index is below the point count.
        ' The walk back has taken the last points above, so its index is one past the list.
        If lCurrItemIdx <= lPointCount + 1 Then
            Call setLabelText(lCurrItemIdx, lStepCounter, lPointCount, oWalkway)
        End If

        If lCurrItemIdx < lPointCount Then
            ' Prozess Knoten punkt erstellen
            oPoint = oWalkway.Item(lCurrItemIdx)
            oPreviousCarNode = lAddNode(oPoint)

            If IsSomething(oPreviousCarNode) And Not oForm.cmdStop.Enabled Then
                oSize2 = New SizeF(oPreviousCarNode.Size)
                If Not (oForm.cmdStep.Enabled) Then
                    oSize2.Width = CSng("0")
                End If
            End If

            ' The process node drawn at the start point is also kept for SetProcessNodesOnTop.
            m_collProcessToTop.Add(oPreviousCarNode.Index)

            ' Work on the car image
            Call lCreateOneCarPosition(oWorkplace, lCurrItemIdx)

            If Not oPrevNode1 Is Nothing Then
                If Me.oForm.cmdStop.Enabled Or Me.oForm.cmdStep.Enabled Then
                    Call lLinkNodes(oPrevNode1, oPreviousCarNode)
                End If
            End If
        Else
            For lCount = m_collProcessToTop.Count To 1 Step -1
                m_collProcessToTop.Remove(lCount)
            Next

            m_lSBSKey = 1
        End If

        ' Runs after every step, including the final one, where the emptied list leaves every
        ' ZOrder unchanged.
        Call SetProcessNodesOnTop()

EXIT_FUNCTION:
        Exit Function

ERROR_HANDLER:
        lDisplayOneProcess = False
        If Err.Number Then
            Call gReportError("CV_Walkway2D::lDisplayOneProcess", Err.Number, Err.Description, False, 16, "")
        End If

        Resume EXIT_FUNCTION
    End Function

    Friend Function lCreateOneProcess(ByRef lStarter As Integer, ByRef oStation As CD_Station, ByVal lStepCounter As Integer) As Boolean
        ' With bUpdate False, the step counts into the form's lStarter.
        lCreateOneProcess = lDisplayOneProcess(False, lStarter, oStation, lStepCounter)
    End Function
    ''' <summary>
    ''' Applies the shared process formatting, then hides incoming and outgoing links except in
    ''' VM_FIXEDLENGTH and makes them unselectable. lAddNode calls this before lLinkNodes, so for a
    ''' new node the link loops find no links.
    ''' </summary>
    Private Sub lOneProcessFormat(ByRef oNode As Node, ByRef oProcess As CD_Process, ByVal sSBSKey As String)
        'process step number

        Call OneProcessFormat(oNode, oProcess, sSBSKey, enumView.V_WALKWAY2D, True, False)

        If oProcess.HasStationLinkeage() Then
            oNode.Shape.Style = ShapeStyle.ShapeStyleOval
        End If


        Dim inLink As Link
        For Each inLink In oNode.InLinks
            Select Case eViewModeALBZeit
                Case enumViewMode.VM_FIXEDLENGTH
                    inLink.Hidden = False
                Case enumViewMode.VM_TIME
                    inLink.Hidden = True
                Case enumViewMode.VM_MAXTIME
                    inLink.Hidden = True
            End Select
            inLink.Selected = False
            inLink.Selectable = False
        Next

        Dim outLink As Link
        For Each outLink In oNode.OutLinks
            Select Case eViewModeALBZeit
                Case enumViewMode.VM_FIXEDLENGTH
                    outLink.Hidden = False
                Case enumViewMode.VM_TIME
                    outLink.Hidden = True
                Case enumViewMode.VM_MAXTIME
                    outLink.Hidden = True
            End Select
            outLink.Selected = False
            outLink.Selectable = False
        Next
    End Sub
    ''' <summary>
    ''' Derives Tag from the key up to the first underscore; a key without one makes Left receive -1
    ''' and raise. Fill follows oCV_Balancing's process mode (height or work-area colour), and the
    ''' text colour is derived from that fill. Border: width 5 black for processes in the search
    ''' dialog, width 5 red for option-dependent ones when indication is on, otherwise width 1
    ''' black. Text is the process number, optionally followed by " / " and the name, e.g. 10 /
    ''' Weld, or just the name when the number is empty.
    ''' </summary>
    Private Sub OneProcessFormat(ByRef oNode As Node, ByRef oProc As CD_Process, ByVal sSBSKey As String, ByRef eViewType As enumView, ByRef bShowProcessNumber As Boolean, Optional ByRef bShowProcessName As Boolean = False)
        'process step number

        If oNode Is Nothing Then Exit Sub

        With oNode
            .Tag = Left(sSBSKey, InStr(1, sSBSKey, "_", CompareMethod.Text) - 1)
            .Properties.Item("Key").Value = sSBSKey
            .Properties.Item("UserData").Value = CShort(enumClassType.CT_PROCESS)
            .Alignment = Alignment.CenterMIDDLE
            .Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
            .Text = oProc.sNR
            .Tooltip = gFPrint(TT("%1 [time:%2min]"), Trim(oProc.sName), VB6.Format(oProc.dTime, "0.000"))

            Select Case oCV_Balancing.eProcessModeALBZeit
                Case enumProcessMode.PM_HEIGHT
                    .FillColor = ColorTranslator.FromWin32(oProc.GetHeightColor(eViewType))
                Case enumProcessMode.PM_WORKAREA
                    .FillColor = ColorTranslator.FromWin32(oProc.GetFillColor(eViewType))
            End Select

            .TextColor = ColorTranslator.FromWin32(oProc.GetForeColor(eViewType, ColorTranslator.ToWin32(.FillColor)))

            If oProc.bInSearchDialog Then
                .DrawWidth = 5
                .DrawColor = ColorTranslator.FromWin32(BLACK)
            ElseIf oGlobalSettings.bIndicateSAAttribut And oProc.IsOptionDependent Then
                .DrawWidth = 5
                .DrawColor = ColorTranslator.FromWin32(RED)
            Else
                .DrawWidth = 1
                .DrawColor = ColorTranslator.FromWin32(BLACK)
            End If

            ' Marks the node for the walkway view; other view types leave the Marked property
            ' alone.
            Select Case eViewType
                Case enumView.V_WALKWAY2D
                    .Properties.Item("Marked").Value = True
            End Select

            .Text = ""

            If bShowProcessNumber Then
                .Text = oProc.sNR
            End If

            If bShowProcessName Then
                .Text = .Text + IIf(Len(oNode.Text) = 0, "", " / ") + oProc.sName
            End If

            ' Station linkage takes precedence over automatic. Automatic processes use
            ' RoundRectangle4 only with the contrast feature; otherwise every process gets
            ' RoundRectangle3.
            If oProc.HasStationLinkeage() Then
                .Shape.Style = ShapeStyle.ShapeStyleOval
            ElseIf oProc.bAuto Then
                If oFeature.IsFeatureSet(enumFeature.F_USE_PROCESS_COLOR_CONTRAST) Then
                    .Shape.Style = ShapeStyle.RoundRectangle4
                Else
                    .Shape.Style = ShapeStyle.RoundRectangle3
                End If
            Else
                .Shape.Style = ShapeStyle.RoundRectangle3
            End If

            .XMoveable = False
            .YMoveable = False

            .LabelEdit = False
        End With
    End Sub
    'creates the position of the car
    Private Function lCreateOneCarPosition(ByRef oWorkplace As CD_Workplace, ByVal i As Integer) As Boolean
        ' Draws the moving body at walkway point i of the selected workplace. The image file
        ' depends on the line's body direction and is looked up in the client's picture directory.
        ' With the feature off or the file missing, bShowMovingCar is switched off on the global
        ' instance, and the static flag ce makes the missing-file message appear only once per
        ' run. The previous car is hidden, a car with negative X is not drawn, and each new car is
        ' registered with a temporary OID and no data object.
        Static ce As Boolean
        Dim oSize2 As SizeF
        Dim oPoint2 As PointF

        On Error GoTo ERROR_HANDLER

        Dim dSpeed As Double
        Dim lLength As Integer
        Dim lXCoord As Integer
        Dim lHeight As Integer = CInt(oGlobalSettings.dDefaultNodeHeight)
        Dim lYCoord As Integer
        Dim oCarNode As Node
        Dim orcScreenObject As CV_ScreenObject
        Dim strKey As String
        Dim strSBSKey As String
        Dim strFileName As String = "balancing_cart.gif"
        Dim oWalkwayPoint As CD_WalkwayPoint
        Dim lWidth As Integer
        Dim oSize1 As SizeF

        Select Case oCDAta.oLine.eBodyDirection
            Case enumBodyDirection.BD_RIGHT
                strFileName = "balancing_cart.gif"
            Case enumBodyDirection.BD_UP
                strFileName = "balancing_cart360.gif"
            Case enumBodyDirection.BD_LEFT
                strFileName = "balancing_cart180.gif"
            Case enumBodyDirection.BD_DOWN
                strFileName = "balancing_cart90.gif"
        End Select

        strKey = oCDataMan.oCE5_Client.GetDirectoryPathForPictures()

        strKey = strKey + strFileName
        If oFeature.IsFeatureSet(enumFeature.F_SHOW_MOVING_CAR) Then
            If Not System.IO.File.Exists(strKey) Then
                If Not ce Then
                    ce = True
                    MsgBox(gFPrint(TT("File '%1' to show the body doesn't exist!"), strKey), MsgBoxStyle.Critical)
                End If
                oCV_Walkway2D.bShowMovingCar = False
            End If
        Else
            oCV_Walkway2D.bShowMovingCar = False
        End If

        If oCV_Walkway2D.bShowMovingCar Then
            dSpeed = oWorkplace.oStation.dProductSpeed(oCDAta.GetActiveModel)
            lLength = oCDAta.oLine.lBodyLengthInDirection
            ' oStation here is this class's property, that is m_oStation. The point is taken from
            ' the workplace at the global instance's sequence number.
            oWalkwayPoint = oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList().collWalkwayPoints.Item(i)
            ' X in twips is the body-in-station length minus the body length, plus the station X,
            ' plus the start time times the speed; an end point also adds the process duration
            ' times the speed. E.g. 5000 - 4000 + 10000 + 0.5 * 2000 = 12000 twips, which is 800
            ' pixels at 96 dpi.
            lXCoord = CInt(VB6.TwipsToPixelsX(oCDAta.oCSettings.oWalkways.lBodyInStationLength - lLength + oStation.pGeometry.X + oWalkwayPoint.oProcess.GetStartTime(False) * dSpeed))
            If oWalkwayPoint.eWalkwayPoint = enumWalkwayPoint.WWP_PROCESS_END Then
                lXCoord = CInt(lXCoord + oWalkwayPoint.oProcess.dTime * dSpeed)
            End If

            'zeichnet das vorherige Overlap wieder zurück
            If (IsSomething(m_oPreviousCarNode)) Then
                ' Only the previous car is hidden. It stays in the canvas and in
                ' m_dictScreenObjects until lRemoveAll runs.
                oSize2 = New SizeF(m_oPreviousCarNode.Size)
                m_oPreviousCarNode.Hidden = True
            End If

            If Not m_oPreviousCarNode Is Nothing Then
                oSize2.Width = 0
            End If

            If lXCoord >= 0 Then
                lWidth = oCDAta.oLine.lBodyWidthInDirection
                ' Centred across the default station width: half of the station width minus the
                ' body width, plus 0.85 of half the default node height.
                lYCoord = CInt(VB6.TwipsToPixelsY((oCDAta.oCSettings.oProject.DefaultStationWidth - lWidth) / 2 + lHeight * 0.85 * 0.5))

                oCarNode = Me.oForm.AddFlow.Nodes.Add(CSng(lXCoord), CSng(lYCoord), CSng(lLength), CSng(lWidth))

                m_collProcessToTop.Add(oCarNode.Index)

                oCarNode.Selectable = False
                oCarNode.Transparent = True
                oCarNode.DrawColor = Color.Transparent
                oCarNode.ImageIndex = -1
                oCarNode.Shape.Style = ShapeStyle.NoShape
                oCarNode.AutoSize = AutoSize.FitToContents

                ' A new car takes the previous car's ZOrder when that is lower. Otherwise its
                ' ZOrder is the item count minus the number of processes in the active list.
                If IsSomething(m_oPreviousCarNode) AndAlso m_oPreviousCarNode.ZOrder < oCarNode.ZOrder Then
                    oCarNode.ZOrder = m_oPreviousCarNode.ZOrder
                Else
                    oCarNode.ZOrder = Me.oForm.AddFlow.Items.Count - oWorkplace.GetActiveRelWPList.colProcessWorkplace.Count
                End If

                ' sets size, location als picture settings
                oSize1 = New SizeF(oCarNode.Size)
                ' The node was added with twip values; here its size is converted to pixels.
                oSize1.Width = VB6.TwipsToPixelsX(lLength)
                oSize1.Height = VB6.TwipsToPixelsX(lWidth)
                oCarNode.Size = oSize1

                ' The body image is attached only while Stop or Step is enabled. Otherwise the
                ' node stays a transparent shape without an image.
                If Me.oForm.cmdStop.Enabled Then
                    oCarNode.ImageIndex = Me.oForm.AddFlow.Images.IndexOf(strKey)
                    oCarNode.ImagePosition = ImagePosition.CenteredOnText
                Else
                    If Me.oForm.cmdStep.Enabled Then
                        oCarNode.ImageIndex = Me.oForm.AddFlow.Images.IndexOf(strKey)
                        oCarNode.ImagePosition = ImagePosition.CenteredOnText
                    End If
                End If

                oPoint2.X = 804
                oPoint2.Y = 317
                oCarNode.ImageLocation = oPoint2
                m_oPreviousCarNode = oCarNode

                strSBSKey = oCDataMan.GetTempOID()

                oCarNode.Tag = strSBSKey

                orcScreenObject = New CV_ScreenObject
                orcScreenObject.SetData_NET(oCarNode, -1, strSBSKey, Nothing, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
                Me.m_dictScreenObjects.Add(orcScreenObject)
            Else
                '' car is negative so do nothing
            End If
        Else
            '' the Car should not be used
            GoTo EXIT_FUNCTION
        End If

EXIT_FUNCTION:
        Exit Function

ERROR_HANDLER:
        lCreateOneCarPosition = False
        If Err.Number Then Call gReportError("CV_Walkway2D::lCreateOneCarPosition", Err.Number, Err.Description, False, 16, "")

        Resume EXIT_FUNCTION

    End Function
    ''' <summary>
    ''' Places a process node for a walkway point. Width and X come from the view mode.
    ''' VM_FIXEDLENGTH uses the default node width and the process's position in its workplace.
    ''' VM_TIME uses the process's max time, scaled by the default station length over the station
    ''' cycle time. VM_MAXTIME uses the point's own X and shrinks non-start points to 1 by 1. Y is
    ''' then always taken from the point, offset by half the default node height except for start
    ''' points, so the Y values computed per mode are replaced.
    ''' </summary>
    Private Sub lPositionNode(ByRef oNode As Node, ByVal oWalkWayPoint As CD_WalkwayPoint)
        'posiotioning a node into the view
        Dim offSet As Integer
        Dim lWidth As Integer
        Dim oPoint As typeLPoint
        Dim bTimeVisibled As Boolean
        Dim dOffSet As Double
        Dim lHeight As Integer
        Dim lVariantCount As Integer
        Dim oProcess As CD_Process
        Dim oPosWSWP As CD_Station
        Dim oPosWP As CD_Workplace
        Dim dScaleFactor As Single  'source scale Factor
        Dim strSubName As String
        Dim lXCoord As Integer
        Dim lYCoord As Integer
        Dim oPoint1 As PointF
        Dim oSize1 As SizeF

        oProcess = oWalkWayPoint.oProcess

        lXCoord = CInt(oWalkWayPoint.X)
        lYCoord = CInt(oWalkWayPoint.Y)
        bTimeVisibled = (oWalkWayPoint.eWalkwayPoint <> enumWalkwayPoint.WWP_PROCESS_START)

        strSubName = "CV_Walkway2D.lProcessOnePosition"
        On Error GoTo ERROR_HANDLER

        oPosWSWP = oProcess.oWorkplace.oStation
        oPosWP = oProcess.oWorkplace
        lHeight = 300

        lVariantCount = oCDAta.colProductVariant.Count()
        dOffSet = -1 * ((lVariantCount \ 2) * (0.2 * lHeight + lHeight) - 0.1 * lHeight + (lVariantCount Mod 2) * (0.5 * lHeight + 0.1 * lHeight))

        ' Gives twips per time unit; e.g. a station length of 6000 over a cycle time of 1.5 gives
        ' 4000, so a 0.3 process is 1200 twips wide.
        dScaleFactor = CSng(oCDAta.oCSettings.oProject.DefaultStationLength / oProcess.oWorkplace.oStation.dCycleTime(oCDAta.GetActiveModel))

        Select Case eViewModeALBZeit
            Case enumViewMode.VM_FIXEDLENGTH
                lWidth = CInt(oGlobalSettings.dDefaultNodeWidth)
                oPoint.X = oPosWSWP.pGeometry.X + (oProcess.oWorkplace.GetSequenceNumber(oProcess) - 1) * lWidth
                oPoint.Y = CInt(dOffSet + lHeight * (oProcess.oProductVariant.GetSequence - 1) * 1.2 + 0.5 * lHeight)
            Case enumViewMode.VM_TIME
                lWidth = CInt(oProcess.dMaxTime * dScaleFactor)
                oPoint.X = CInt(oPosWSWP.pGeometry.X + oProcess.dGetMaxTimeStartTime * dScaleFactor)
                oPoint.Y = CInt(dOffSet + lHeight * (oProcess.oProductVariant.GetSequence - 1) * 1.2 + 0.5 * lHeight)
            Case enumViewMode.VM_MAXTIME
                If Not bTimeVisibled Then
                    lWidth = CInt(oProcess.dTime * dScaleFactor)
                    oPoint.X = oPosWSWP.pGeometry.X + lXCoord
                Else
                    lWidth = 1
                    lHeight = 1
                    oPoint.X = oPosWSWP.pGeometry.X + lXCoord 'turn off corner location calc
                End If
                oPoint.Y = CInt(dOffSet + lHeight * (oProcess.oProductVariant.GetSequence - 1) * 1.2 + 0.5 * lHeight)
        End Select

        If Not bTimeVisibled Then
            oPoint.Y = lYCoord
        Else
            oPoint.Y = CInt(lYCoord + oGlobalSettings.dDefaultNodeHeight / 2)
        End If

        ' A start point reaching left of 0 is moved to 0 and loses the hidden part of its width;
        ' e.g. X -200 with width 600 becomes width 400 at 0. If the hidden part is at least the
        ' width, the width becomes 0. Other points are only moved.
        If oPoint.X < 0 Then
            ' the X Coord is negative so calculate the visibled width
            ' of the node
            If Not bTimeVisibled Then
                offSet = Math.Abs(oPoint.X)
            End If
            oPoint.X = 0
        End If

        If oPoint.Y < 0 Then
            oPoint.Y = 0
        End If

        With oNode
            oSize1 = New SizeF(.Size)
            oPoint1 = New PointF(.Location.X, .Location.Y)

            oPoint1.X = VB6.TwipsToPixelsX(oPoint.X)
            oPoint1.Y = VB6.TwipsToPixelsY(oPoint.Y)

            ' amendment to length
            oSize1.Height = VB6.TwipsToPixelsX(lHeight)

            If Math.Abs(offSet) < Math.Abs(lWidth) Then
                oSize1.Width = VB6.TwipsToPixelsX(lWidth - offSet)
            Else
                oSize1.Width = 0
            End If

            .Hidden = False
            .Size = oSize1
            .Location = oPoint1
        End With
ERROR_HANDLER:
        If Err.Number Then Call gReportError(strSubName, Err.Number, Err.Description, False, 16, "")
    End Sub
    ''' <summary>
    ''' Sets ZOrder 0 on the node of every screen object whose node index is in m_collProcessToTop.
    ''' That list holds the process nodes and car nodes collected during the steps. Each screen
    ''' object is compared with the whole list.
    ''' </summary>
    Private Sub SetProcessNodesOnTop()
        Dim intIndex As Integer
        Dim orcScreenObject As CV_ScreenObject
        Dim en As IEnumerator


        en = m_dictScreenObjects.GetEnumerator()
        While en.MoveNext()
            orcScreenObject = CType(en.Current, CV_ScreenObject)
            For intIndex = m_collProcessToTop.Count To 1 Step -1
                If orcScreenObject.oNode_NET.Index = m_collProcessToTop.Item(intIndex) Then
                    If Not Me.oForm.AddFlow.Nodes.Item(orcScreenObject.oNode_NET.Index) Is Nothing Then
                        Me.oForm.AddFlow.Nodes.Item(orcScreenObject.oNode_NET.Index).ZOrder = 0
                    End If
                End If
            Next
        End While
    End Sub
    Friend Function lUpdateOneProcess(ByRef lStarter As Integer, ByRef oStation As CD_Station, ByVal lStepCounter As Integer) As Boolean
        ' With bUpdate True, the step counts into lUpdateStarter, the counter that lUpdateAll
        ' resets before a replay and copies back to lStarter.
        lUpdateOneProcess = lDisplayOneProcess(True, lStarter, oStation, lStepCounter)
    End Function
    Public Function lUpdateSequenceNumber() As Integer
        ' Recomputes the sequence number from the workplace without storing it in
        ' m_lSequenceNumber.
        lUpdateSequenceNumber = Me.m_oWorkplace.GetSequenceNumber(Nothing)
    End Function
    ''' <summary>
    ''' Rebuilds the workplace combo for the current station and selects the entry whose text
    ''' matches the selected workplace. The form's bDoNotCallUpdate is raised only for the duration
    ''' of that assignment. The step labels reset to step 0 of the process count, or to blank when
    ''' the selected workplace has no walkway points.
    ''' </summary>
    Private Sub UpdateWalkwaysMenu()
        Dim lCount As Integer
        Dim oWorkplace As CD_Workplace
        Dim lStepCount As Integer
        Dim oWPWork As CD_Workplace

        With oForm.cmbWP
            .Items.Clear()
            'Update WP combo box
            lCount = 1
            For Each oWorkplace In m_oStation.collWorkPlace
                .Items.Add(GetWPString(oWorkplace))

                If VB6.GetItemString(oForm.cmbWP, lCount - 1) = GetWPString(Me.m_oWorkplace) Then
                    oForm.bDoNotCallUpdate = True
                    .SelectedIndex = lCount - 1
                    oForm.bDoNotCallUpdate = False
                End If
                lCount = lCount + 1
            Next
            ' The workplace is read again through the global instance's station and sequence
            ' number, which SetWorkplace set just before.
            oWPWork = oCV_Walkway2D.oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber)
            If oWPWork.GetActiveRelWPList.collWalkwayPoints.Count > 0 Then
                lStepCount = oWPWork.GetActiveRelWPList.collWalkwayPoints.CountProcesses(0)
                oForm.lblProcStepNum.Text = "0 / " & lStepCount
                oForm.ToolTip1.SetToolTip(oForm.lblProcStepNum, gFPrint(TT("Step 0 of %1"), lStepCount))
                oForm.lblProcessName.Text = ""
            Else
                oForm.lblProcStepNum.Text = ""
                oForm.ToolTip1.SetToolTip(oForm.lblProcStepNum, "")
                oForm.lblProcessName.Text = ""
            End If
        End With
    End Sub
    ''' <summary>
    ''' Uses the station's scaled X and length, a Y 10 twips below the station's bottom edge, and a
    ''' fixed height of 33.33 pixels.
    ''' </summary>
    Private Sub lStationTitlePosition(ByRef oNode As Node, ByRef oStation As CD_Station)
        Dim oSize As SizeF

        Dim oPoint As PointF
        With oNode
            oSize = New SizeF(.Size)
            oPoint = New PointF(.Location.X, .Location.Y)

            oPoint.X = oCV_Balancing.lScaleViewXCoordinate(oStation.pGeometry.X, oStation)
            If oFeature.IsAdvMatPlan Then
                oPoint.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.pGeometry.Width + 10)
            Else
                oPoint.Y = VB6.TwipsToPixelsY(oStation.pGeometry.Y + oStation.pGeometry.Width + 10)
            End If


            oSize.Width = oCV_Balancing.lScaleViewLength(oStation.pGeometry.Length, oStation)
            oSize.Height = 33.33

            .Size = oSize
            .Location = oPoint
        End With
    End Sub
    ''' <summary>
    ''' X and length are scaled through oCV_Balancing, while Y and height are only converted from
    ''' twips, so only the horizontal axis follows the view scaling.
    ''' </summary>
    Private Sub lWorkplacePosition(ByRef oNode As Node, ByRef oWorkplace As CD_Workplace)
        Dim oPoint As PointF
        Dim oSize As SizeF

        With oNode
            oSize = New SizeF(.Size)
            oPoint = New PointF(.Location.X, .Location.Y)

            oPoint.X = oCV_Balancing.lScaleViewXCoordinate(oWorkplace.oStation.pGeometry.X + oWorkplace.pGeometry.X, oWorkplace)
            oPoint.Y = VB6.TwipsToPixelsY(oWorkplace.oStation.pGeometry.Y + oWorkplace.pGeometry.Y)

            oSize.Width = oCV_Balancing.lScaleViewLength(oWorkplace.pGeometry.Length, oWorkplace)
            oSize.Height = VB6.TwipsToPixelsX(oWorkplace.pGeometry.Width)

            .Size = oSize
            .Location = oPoint
        End With
    End Sub
    Private Sub lContainerAreaPosition(ByRef oUnlockedNode As Node, ByRef oContainerArea As CD_ContainerArea)
        Dim oPoint As PointF
        Dim oSize As SizeF
        Dim oLockedArea As CD_LockedArea

        oPoint = New PointF(oUnlockedNode.Location.X, oUnlockedNode.Location.Y)
        oPoint.X = oCV_Balancing.lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X, oContainerArea)
        oPoint.Y = VB6.TwipsToPixelsY(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y)
        oUnlockedNode.Location = oPoint

        oSize = New SizeF(oUnlockedNode.Size)
        oSize.Width = oCV_Balancing.lScaleViewLength(oContainerArea.pGeometry.Length, oContainerArea)
        oSize.Height = oCV_Balancing.lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)
        oUnlockedNode.Size = oSize

        For Each oLockedArea In oContainerArea.collLockedAreas
            If oFeature.IsNewLockedArea Then
                Call lLockedAreaPositionNew(oLockedArea)
            Else
                Call lLockedAreaPosition(oLockedArea)
            End If
        Next
    End Sub
    ''' <summary>
    ''' In the old layout the locked area spans the full width of its container area and runs from
    ''' lStart to lEnd along it. E.g. start 200 and end 800 give a node 600 long at area X plus 200,
    ''' both scaled. The node is registered under the locked area's OID.
    ''' </summary>
    Private Sub lLockedAreaCreate(ByRef oLockedArea As CD_LockedArea)
        Dim lLength As Integer
        Dim lWidth As Integer
        Dim lX, lY As Integer
        Dim oCA As CD_ContainerArea
        Dim oNode As Node
        Dim orcScreenObject As CV_ScreenObject

        oCA = oLockedArea.GetContainerArea
        lLength = oLockedArea.lEnd - oLockedArea.lStart
        lX = oLockedArea.lStart
        lX = oCV_Balancing.lScaleViewXCoordinate(oCA.oStation.pGeometry.X + oCA.pGeometry.X + lX, oCA)
        lY = CInt(VB6.TwipsToPixelsY(oCA.oStation.pGeometry.Y + oCA.pGeometry.Y))
        lLength = oCV_Balancing.lScaleViewLength(lLength, oCA)
        lWidth = oCV_Balancing.lScaleViewWidth(oCA.pGeometry.Width, oCA)
        oNode = Me.oForm.AddFlow.Nodes.Add(CSng(lX), CSng(lY), CSng(lLength), CSng(lWidth))
        oNode.Tag = oLockedArea.sOID
        oNode.Properties.Item("Key").Value = oLockedArea.sOID

        orcScreenObject = New CV_ScreenObject
        orcScreenObject.SetData_NET(oNode, -1, oLockedArea.sOID, oLockedArea, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(orcScreenObject)
    End Sub
    ''' <summary>
    ''' In the new layout the locked area has its own X and Y offsets, length and width inside the
    ''' container area. X is converted from twips without lScaleViewXCoordinate, unlike in the old
    ''' layout.
    ''' </summary>
    Private Sub lLockedAreaCreateNew(ByRef oLockedArea As CD_LockedArea)
        Dim lLength As Integer
        Dim lWidth As Integer
        Dim lX, lY As Integer
        Dim oCA As CD_ContainerArea
        Dim oNode As Node
        Dim orcScreenObject As CV_ScreenObject

        oCA = oLockedArea.GetContainerArea
        lX = oLockedArea.lStartX
        lX = CInt(VB6.TwipsToPixelsX(oCA.oStation.pGeometry.X + oCA.pGeometry.X + lX))
        lY = CInt(VB6.TwipsToPixelsY(oCA.oStation.pGeometry.Y + oCA.pGeometry.Y + oLockedArea.lStartY))

        lLength = oCV_Balancing.lScaleViewLength(oLockedArea.lLength, oCA)
        lWidth = oCV_Balancing.lScaleViewWidth(oLockedArea.lWidth, oCA)
        oNode = Me.oForm.AddFlow.Nodes.Add(CSng(lX), CSng(lY), CSng(lLength), CSng(lWidth))
        oNode.Tag = oLockedArea.sOID
        oNode.Properties.Item("Key").Value = oLockedArea.sOID

        orcScreenObject = New CV_ScreenObject
        orcScreenObject.SetData_NET(oNode, -1, oLockedArea.sOID, oLockedArea, enumView.V_WALKWAY2D, enumHint.H_NOTHING)
        Me.m_dictScreenObjects.Add(orcScreenObject)
    End Sub
    ''' <summary>
    ''' Finds the node through the locked area's OID, with errors suppressed only around that
    ''' lookup; without a node nothing changes. The node is placed at the father relation's X within
    ''' the area and sized to that relation's total length and the area's full width.
    ''' </summary>
    Private Sub lLockedAreaPosition(ByRef oLockedArea As CD_LockedArea)
        Dim oPoint1 As PointF
        Dim oSize1 As SizeF
        Dim oNode As Node
        Dim oCA As CD_ContainerArea
        Dim orcScreenObject As CV_ScreenObject


        On Error GoTo ERROR_HANDLER

        oCA = oLockedArea.GetContainerArea

        On Error Resume Next
        orcScreenObject = Me.m_dictScreenObjects.ItemByOID(oLockedArea.sOID)
        If Err.Number Then Err.Clear()
        On Error GoTo ERROR_HANDLER

        If Not orcScreenObject Is Nothing Then
            oNode = orcScreenObject.oNode_NET

            oPoint1 = New PointF(oNode.Location.X, oNode.Location.Y)
            oPoint1.X = oCV_Balancing.lScaleViewXCoordinate(oCA.oStation.pGeometry.X + oCA.pGeometry.X + oLockedArea.oFatherMatRel.pGeometry.X, oCA)
            oPoint1.Y = VB6.TwipsToPixelsY(oCA.oStation.pGeometry.Y + oCA.pGeometry.Y)
            oNode.Location = oPoint1

            oSize1 = New SizeF(oNode.Size)
            oSize1.Width = oCV_Balancing.lScaleViewLength(oLockedArea.oFatherMatRel.GetTotalLength, oCA)
            oSize1.Height = oCV_Balancing.lScaleViewWidth(oCA.pGeometry.Width, oCA)
            oNode.Size = oSize1
        End If

ERROR_HANDLER:
        If Err.Number Then
            Call gReportError("CV_Balancing2D::lLockedAreaPosition", Err.Number, Err.Description, False, 16, "")
        End If

        Exit Sub


    End Sub
    ''' <summary>
    ''' Works like lLockedAreaPosition, but Y also adds the father relation's Y offset, and the
    ''' height is the locked area's own width, both scaled against the father relation.
    ''' </summary>
    Private Sub lLockedAreaPositionNew(ByRef oLockedArea As CD_LockedArea)
        Dim oPoint1 As PointF
        Dim oSize1 As SizeF
        Dim oNode As Node
        Dim oCA As CD_ContainerArea
        Dim orcScreenObject As CV_ScreenObject


        On Error GoTo ERROR_HANDLER

        oCA = oLockedArea.GetContainerArea

        On Error Resume Next
        orcScreenObject = Me.m_dictScreenObjects.ItemByOID(oLockedArea.sOID)
        If Err.Number Then Err.Clear()
        On Error GoTo ERROR_HANDLER

        If Not orcScreenObject Is Nothing Then
            oNode = orcScreenObject.oNode_NET

            oPoint1 = New PointF(oNode.Location.X, oNode.Location.Y)
            oPoint1.X = oCV_Balancing.lScaleViewXCoordinate(oCA.oStation.pGeometry.X + oCA.pGeometry.X + oLockedArea.oFatherMatRel.pGeometry.X, oLockedArea.oFatherMatRel)
            oPoint1.Y = VB6.TwipsToPixelsY(oCA.oStation.pGeometry.Y + oCA.pGeometry.Y + oLockedArea.oFatherMatRel.pGeometry.Y)
            oNode.Location = oPoint1

            oSize1 = New SizeF(oNode.Size)
            oSize1.Width = oCV_Balancing.lScaleViewLength(oLockedArea.oFatherMatRel.GetTotalLength, oLockedArea.oFatherMatRel)
            oSize1.Height = oCV_Balancing.lScaleViewWidth(oLockedArea.lWidth, oLockedArea.oFatherMatRel)
            oNode.Size = oSize1
        End If

ERROR_HANDLER:
        If Err.Number Then
            Call gReportError("CV_Balancing2D::lLockedAreaPosition", Err.Number, Err.Description, False, 16, "")
        End If

        Exit Sub


    End Sub
    ''' <summary>
    ''' Scans every canvas node by Tag with errors ignored. The loop does not stop at a match, so
    ''' the last node with this OID is the one formatted. Under the new locked-area feature, the
    ''' node shows the locked area's name as text and tooltip and becomes selectable; otherwise it
    ''' is labelled Locked. Caption alignment follows the container area's side, as in
    ''' lContainerAreaFormat.
    ''' </summary>
    Private Sub lLockedAreaFormat(ByRef oLockedArea As CD_LockedArea)
        Dim oNode As Node
        Dim I As Integer
        Dim oContainerArea As CD_ContainerArea

        On Error GoTo ERROR_HANDLER

        oContainerArea = oLockedArea.GetContainerArea

        On Error Resume Next
        For I = 1 To Me.oForm.AddFlow.Nodes.Count
            ' Nodes.Item is read from 0 to Count - 1, hence I - 1 in this 1-based loop.
            If Me.oForm.AddFlow.Nodes.Item(I - 1).Tag = oLockedArea.sOID Then oNode = Me.oForm.AddFlow.Nodes.Item(I - 1)
        Next
        If Err.Number Then Err.Clear()
        On Error GoTo ERROR_HANDLER

        If Not oNode Is Nothing Then
            With oNode
                .Properties.Item("Key").Value = oLockedArea.sOID
                .Properties.Item("UserData").Value = enumClassType.CT_LOCKED_AREA
                .FillColor = ColorTranslator.FromWin32(FARBE_STATION_GESPERRT)
                If oFeature.IsNewLockedArea Then
                    .Text = oLockedArea.sName
                    .Tooltip = oLockedArea.sName.ToString
                    .Selectable = True
                Else
                    .Text = TT("Locked")
                End If
                If oContainerArea.eSide = enumSide.S_LEFT Then
                    .Alignment = Alignment.CenterBOTTOM
                Else
                    .Alignment = Alignment.CenterTOP
                End If

                .Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
                .Shape.Style = ShapeStyle.Rectangle
                .XMoveable = False
                .YMoveable = False
                .LabelEdit = False
                .ZOrder = 0
            End With
        End If

ERROR_HANDLER:
        If Err.Number Then
            Call gReportError("CV_Balancing2D::lLockedAreaFormat", Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

End Class
