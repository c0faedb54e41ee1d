' Holds one working data set for a line: its product variants with their process graphs, the
' process relations keyed by OID, the material relations, the allowed body points and work areas,
' the shelf templates and shelves, the line itself, and flags for layout and balancing state.
' Clone builds a deep copy in a fixed order: scalar state and material relations first, then
' product variants, the line, working units, processes without a workplace, process relations,
' working-unit back-links and the remaining lists. Later steps look up objects already created in
' the clone by OID, so the order must be kept. AddProcessRelation and AddAssemblyProcessRelation
' return the stored relation for a known OID unless temporary relations are requested. The dialog
' methods read each dialog's Tag string as its result, and WPCCreateWorkAreaFromNumber turns a bit
' mask over the allowed body points into a new work area with a color.
Partial Friend Class CD_Data
    Implements _CDDataObject

    ''' <summary>
    ''' Fixed value handed out through rLevel for the _CDDataObject interface; nothing in this class
    ''' changes it.
    ''' </summary>
    Private Const m_rLevel As Single = 7

    Private m_bDirty As Boolean
    Private m_bNewBalancing As Boolean
    Private mvarsOID As String
    Private mvarsOIDReal As String
    'Add-18-03-2011-Line-Balacing
    Private m_bFilterIsSet As Boolean
    Private m_bMainModelChanged As Boolean
    ''' <summary>
    ''' Set to True only by FindIdenticalWorkAreas, or through its property, and passed to the clone
    ''' through SetData.
    ''' </summary>
    Private m_bIdenticalWorkAreasForWorkplaces As Boolean
    Private m_bProcessGraphHasChanged As Boolean
    Private m_bFixLayout As Boolean
    Private m_sPVModelModeOID As String
    Private m_lViewMode As Integer
    'Add-1-2-13
    Private mvarsName As String
    ''' <summary>
    ''' Copied to the clone as it is at the start of Clone.
    ''' </summary>
    Private m_sLineBalancingFilter As String ' These fields contains the line balancing filter
    ''' <summary>
    ''' Clone walks this collection twice: first to clone the variants, then to find processes
    ''' without a workplace; the clone's variants are later looked up by the same sOID.
    ''' </summary>
    Private m_colProductVariant As CD_ProductVariantColl
    Private mvaroLine As CD_Line
    Private m_colMaterialRelations As CD_MaterialRelationColl

    ''' <summary>
    ''' A VB Collection keyed by relation OID; the Add functions check Contains first because
    ''' Collection.Add throws when the key is already present.
    ''' </summary>
    Public colProcessRelations As Collection

    Public colAllowedBodyPoints As CD_BodyPointColl
    Public colAllowedWorkAreas As CD_WorkAreaColl

    ''' <summary>
    ''' Created on first read of collShelfTemplates, not in the constructor.
    ''' </summary>
    Private m_collShelfTemplates As CD_ShelfColl
    Private m_collShelves As CD_ShelfColl
    Private m_colContainerAreasToUpdateOnProcessMove As CD_ContainerAreaColl

    'Dictionary (old material relation<-->newly parented container material relation)
    'This is storing diverted container relations, when a process is moved, that was

    Public ReadOnly Property iCloneCount() As Integer
        Get
            ' A clone receives this value plus one through SetData, so a copy of an object at 0
            ' reports 1 and a copy of that copy reports 2.
            Return m_iCloneCount
        End Get
    End Property

    Public ReadOnly Property collShelfTemplates() As CD_ShelfColl
        Get
            ' On first access an empty collection is created and LoadAllShelves is called; its
            ' False result is ignored, so a failed load leaves the collection as it is, and later
            ' reads do not retry because the field is no longer Nothing.
            If m_collShelfTemplates Is Nothing Then
                m_collShelfTemplates = New CD_ShelfColl
                If Not oCDataMan.oCE5_Client.LoadAllShelves Then
                    'Don't show a message on logon.
                End If
            End If
            Return m_collShelfTemplates
        End Get
    End Property

    'Add-0-2-15
    'Here only Huge containers are pooled as those with smallest containers are considered in collision detection

    Public Property lHugeContAllowance() As Integer
        Set(ByVal value As Integer)
            m_lHugeContAllowance = value
        End Set
        Get
            Return m_lHugeContAllowance
        End Get
    End Property

    Public Property lCollisionDetectionllowance() As Integer
        Set(ByVal value As Integer)
            m_lCollisionDetectionAllowance = value
        End Set
        Get
            Return m_lCollisionDetectionAllowance
        End Get
    End Property

    Public Property collShelves() As CD_ShelfColl
        Set(ByVal Value As CD_ShelfColl)
            m_collShelves = Value
        End Set
        Get
            Return m_collShelves
        End Get
    End Property


    'Add-1-9-10
    Public Property bMainModelChanged() As Boolean
        Set(ByVal Value As Boolean)
            m_bMainModelChanged = Value
        End Set
        Get
            Return m_bMainModelChanged
        End Get
    End Property

    'Add-1-9-10
    Public Property bProcessGraphHasChanged() As Boolean
        Set(ByVal Value As Boolean)
            m_bProcessGraphHasChanged = Value
        End Set
        Get
            Return m_bProcessGraphHasChanged
        End Get
    End Property

    'Add-y-09-12
    Public Property bIdenticalWorkAreasForWorkplaces() As Boolean
        Set(ByVal Value As Boolean)
            m_bIdenticalWorkAreasForWorkplaces = Value
        End Set
        Get
            Return m_bIdenticalWorkAreasForWorkplaces
        End Get
    End Property

    ''' <summary>
    ''' After a load: are identical work areas used in the workplaces? Then two allowed work areas match, and
    ''' CD_WorkArea.IsMatching tells them apart by their names.
    ''' </summary>
    Friend Sub FindIdenticalWorkAreas()
        ' Compares every ordered pair of allowed work areas, skipping a work area paired with
        ' itself by reference, and stops at the first pair IsMatching accepts; for areas A, B, C
        ' where B and C match, the flag is set at pair (B, C). An empty or all-distinct collection
        ' leaves the flag as it was, because this method never sets it to False.
        For Each oWA1 As CD_WorkArea In colAllowedWorkAreas
            For Each oWA2 As CD_WorkArea In colAllowedWorkAreas
                If Not oWA1 Is oWA2 AndAlso oWA1.IsMatching(oWA2) Then
                    m_bIdenticalWorkAreasForWorkplaces = True
                    Return
                End If
            Next
        Next
    End Sub

    'Add-26-04-12: In this variable we store the property of whether the layout should be fixed or not 
    'This is NOT a state variable that can change during the execution of one command.
    Friend Property bFixLayout() As Boolean
        Set(ByVal Value As Boolean)
            m_bFixLayout = Value
        End Set
        Get
            Return m_bFixLayout
        End Get
    End Property

    'Add-18-03-2011
    Friend Property colProductVariant() As CD_ProductVariantColl
        Set(ByVal Value As CD_ProductVariantColl)
            m_colProductVariant = Value
        End Set
        Get
            Return m_colProductVariant
        End Get
    End Property


    'Add-18-03-2011
    Public Property bFilterIsSet() As Boolean
        Set(ByVal Value As Boolean)
            m_bFilterIsSet = Value
        End Set
        Get
            Return m_bFilterIsSet
        End Get
    End Property

    Friend Property colWPWithChangedProcessTimes() As Collection
        Set(ByVal Value As Collection)
            m_colWPWithChangedProcessTimes = Value
        End Set
        Get
            Return m_colWPWithChangedProcessTimes
        End Get
    End Property

    'No need for lock. We only do it for lists.
    Friend Property collAllDistinctTools() As Dictionary(Of String, CD_Tool)
        Set(ByVal value As Dictionary(Of String, CD_Tool))
            m_collAllDistinctTools = value
        End Set
        Get
            Return m_collAllDistinctTools
        End Get
    End Property
    'Add-18-03-2011
    Friend Property sLineBalancingFilter() As String
        Set(ByVal Value As String)
            m_sLineBalancingFilter = Value
        End Set
        Get
            Return m_sLineBalancingFilter
        End Get
    End Property

    Friend ReadOnly Property colMaterialRelations() As CD_MaterialRelationColl
        Get
            Return m_colMaterialRelations
        End Get
    End Property


    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            Return m_rLevel
        End Get
    End Property

    Friend Property oLine() As CD_Line
        Set(ByVal Value As CD_Line)
            mvaroLine = Value
            ' The line is linked back to this object, so a line assigned here, including the
            ' clone's line in Clone, refers to its owning data set; a value of Nothing fails on
            ' this statement after the field has already been set.
            mvaroLine.oCDataInLine = Me
        End Set
        Get
            Return mvaroLine
        End Get
    End Property


    Friend Property sPVModelModeOID() As String
        Set(ByVal Value As String)
            m_sPVModelModeOID = Value
        End Set
        Get
            Return m_sPVModelModeOID
        End Get
    End Property

    Friend Property lViewMode() As Integer
        Set(ByVal Value As Integer)
            m_lViewMode = Value
        End Set
        Get
            Return m_lViewMode
        End Get
    End Property

    Public Function getStandardShelf(ByRef lNumberOfLevels As Integer) As CD_Shelf
        Dim lIndex As Integer
        Dim oShelf As CD_Shelf
        oShelf = Nothing

        ' The loop bound reads the collShelfTemplates property, which creates and loads the
        ' templates if needed before the field is indexed directly; indexing is 1-based and the
        ' first template with the requested level count that is also a standard shelf wins.
        For lIndex = 1 To collShelfTemplates.Count
            If m_collShelfTemplates(lIndex).lNumberOfLevels = lNumberOfLevels And _
                    m_collShelfTemplates(lIndex).bIsStandardShelf Then
                oShelf = m_collShelfTemplates(lIndex)
                Exit For
            End If
        Next lIndex

        ' With no match, including when no templates were loaded, a debug stop is raised and
        ' Nothing is returned, so callers must handle Nothing.
        If oShelf Is Nothing Then
            gDebugStop("Could not find template for standard shelf of " & CStr(lNumberOfLevels) & " levels.")
        End If
        Return oShelf
    End Function

    Friend Function Clone() As CD_Data
        Dim oDataClone As New CD_Data
        Dim lIndex As Short
        Dim bDirty As Boolean
        Dim oProductVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oProcessClone As CD_Process
        Dim oAllowedBodyPoint As CD_BodyPoint
        Dim oAllowedWorkArea As CD_WorkArea
        Dim lWPListIndex As Integer
        Dim oTool As CD_Tool
        ' Identity, name, the identical-work-areas flag and an incremented clone count go into the
        ' clone first, before any child objects are added.
        oDataClone.SetData(mvarsOID, mvarsOIDReal, mvarsName, _
         m_iCloneCount + 1, m_bIdenticalWorkAreasForWorkplaces)
        'Add-4-2-13
        oDataClone.sLineBalancingFilter = m_sLineBalancingFilter
        ' The dirty state of oCDAta is read before the clone steps run and written back to this
        ' object at the end, so this object ends with the value seen at the start whatever the
        ' steps below do to it.
        bDirty = oCDAta.IsDirty
        oDataClone.SetDirty(oCDAta.IsDirty)
        oDataClone.SetNewBalancing(m_bNewBalancing)
        oDataClone.bFilterIsSet = bFilterIsSet
        oDataClone.bMainModelChanged = bMainModelChanged
        oDataClone.bFixLayout = m_bFixLayout
        oDataClone.m_sPVModelModeOID = m_sPVModelModeOID
        oDataClone.m_lViewMode = m_lViewMode
        CloneMaterialRelations(oDataClone)

        'Each and every children needs to be cloned
        For lIndex = 1 To m_colProductVariant.Count
            oDataClone.colProductVariant.AddReference( _
                m_colProductVariant.Item(lIndex).Clone)
        Next

        ' Product variants are already in the clone at this point; the clone's line is built
        ' against the clone, and the oLine setter links it back.
        oDataClone.oLine = oLine.Clone(oDataClone)

        'Clone WU
        CloneWUs(oDataClone)

        'Clone Process
        For Each oProductVariant In m_colProductVariant
            For Each oProcess In oProductVariant.collProcessGraph
                ' Only processes not assigned to a workplace are cloned and added here, to the
                ' clone's process list for the same product variant.
                If oProcess.oWorkplace Is Nothing Then
                    oProcessClone = oProcess.Clone(oDataClone, True)
                    oDataClone.GetProcessList(oProductVariant.sOID).AddReference( _
                        oProcessClone, -1, False)
                End If
            Next oProcess
        Next


        'Clone Process Graph Relation by iterating PV
        CloneProcessgraphRelationsWhenProcessesAreCloned(oDataClone)

        ' Runs after CloneWUs, because it needs the workers already attached to the cloned
        ' workplaces.
        Clone_UpdateWorkingUnits(oDataClone)

        'Here I assume that Process loop is over
        'So the Process graph has been cloned
        'Now Process Collection ready


        '--------------------------------------------------------
        For Each oAllowedBodyPoint In colAllowedBodyPoints
            ' Body points and work areas are cloned one by one, so the clone does not share these
            ' objects with this data set.
            oDataClone.colAllowedBodyPoints.AddReference(oAllowedBodyPoint.Clone)
        Next
        For Each oAllowedWorkArea In colAllowedWorkAreas
            oDataClone.colAllowedWorkAreas.AddReference(oAllowedWorkArea.Clone)
        Next

        'Added-21-02-13----------------------------------------------------
        For lWPListIndex = 1 To m_colWPWithChangedProcessTimes.Count
            oDataClone.colWPWithChangedProcessTimes.Add( _
                m_colWPWithChangedProcessTimes.Item(lWPListIndex))
        Next lWPListIndex
        ' The same CD_Tool objects are added to the clone, keyed by sOID; this step is skipped
        ' when this object has no tool dictionary.
        If IsSomething(m_collAllDistinctTools) Then
            For Each oTool In m_collAllDistinctTools.Values
                oDataClone.collAllDistinctTools.Add(oTool.sOID, oTool)
            Next
        End If
        'End Added

        oDataClone.oCSettings = oCDAta.oCSettings.Clone

        SetDirty(bDirty)

        ' Clears the hourglass cursor before returning the finished clone.
        oCApp.SetHourglass(False)
        Return oDataClone
    End Function

    ''' <summary>
    ''' Needs to be manually called after clone of processes
    ''' </summary>
    ''' <param name="oDataClone">The clone CD_Data object</param>
    Private Sub CloneProcessgraphRelationsWhenProcessesAreCloned(ByVal oDataClone As CD_Data)
        Dim oProcessRelation As CDR_Process
        Dim oProcessBegin As CD_Process
        Dim oProcessEnd As CD_Process
        Dim oProcessRelationClone As CDR_Process
        Dim oProdVarIn As CD_ProductVariant
        Dim oProdVarOut As CD_ProductVariant
        'Test if the relation exists
        'If yes
        '   - Set all the properties
        'else
        '   - Add it to the collection
        For Each oProcessRelation In colProcessRelations
            'Get the process from the clone
            If oDataClone.colProductVariant.IsItem(oProcessRelation.oIn.oProductVariant.sOID) Then
                oProdVarIn = oDataClone.colProductVariant.Item(oProcessRelation.oIn.oProductVariant.sOID)
            Else
                Continue For
            End If
            If oDataClone.colProductVariant.IsItem(oProcessRelation.oOut.oProductVariant.sOID) Then
                oProdVarOut = oDataClone.colProductVariant.Item(oProcessRelation.oOut.oProductVariant.sOID)
            Else
                Continue For
            End If


            'Use process collection to search the process
            oProcessBegin = oProdVarIn.collProcessGraph.Item(oProcessRelation.oIn.sOID)
            oProcessEnd = oProdVarOut.collProcessGraph.Item(oProcessRelation.oOut.sOID)

            If oProcessRelation.eRelationType = modMain.enumRelation.REL_AssemblyRelation Then
                oProcessRelationClone = oDataClone.AddAssemblyProcessRelation(oProcessRelation.sOID, oProcessRelation.sOIDRealForTSA, oProcessBegin, oProcessEnd, oProcessRelation.eRelationType, False)
            Else
                oProcessRelationClone = oDataClone.AddProcessRelation(oProcessRelation.sOID, oProcessRelation.sOIDRealForTSA, oProcessBegin, oProcessEnd, oProcessRelation.eRelationType, False)

            End If
        Next

    End Sub


    ''' <summary>
    ''' Walks the original line, including parallel stations, and attaches a worker to each matching
    ''' workplace in the clone, found by OID, so the line must already be cloned. With the PMS
    ''' feature, a worker already present in the clone is looked up by OID and reused, so a worker
    ''' shared by several workplaces gets one clone; otherwise, or when no clone is found, a new
    ''' clone is made for each occurrence.
    ''' </summary>
    Private Sub CloneWUs(ByVal oCDataClone As CD_Data)
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oWorkingUnit As CD_WorkingUnit 'WorkingUnit in the WPC 
        Dim oWorkingUnitClone As CD_WorkingUnit 'WorkingUnit in the WPC 
        Dim oClonedWorkplace As CD_Workplace


        For Each oStation In oLine.collStations.IncludingParallelStations

            For Each oWorkplace In oStation.collWorkPlace
                If (oFeature.IsPMS AndAlso oWorkplace.collWorkers.Count > 1) Then

                End If
                For Each oWorkingUnit In oWorkplace.collWorkers
                    oWorkingUnitClone = Nothing
                    If oFeature.IsPMS Then
                        oWorkingUnitClone = oCDataClone.GetObjFromOID(oWorkingUnit.sOID)
                    End If
                    If oWorkingUnitClone Is Nothing Then
                        oWorkingUnitClone = oWorkingUnit.Clone
                    End If

                    oClonedWorkplace = oCDataClone.GetObjFromOID(oWorkplace.sOID)
                    oClonedWorkplace.collWorkers.AddReference(oWorkingUnitClone)
                    If Not oFeature.IsPMS Then
                        If oClonedWorkplace.oWorkArea Is Nothing Then
                        End If
                    End If
                    If oClonedWorkplace.LockStatus = modMain.enumLockStatus.SS_NOTHING Then
                    End If
                Next oWorkingUnit
            Next oWorkplace
        Next oStation
    End Sub

    ''' <summary>
    ''' Each worker in the clone gets every cloned workplace that holds it added to its
    ''' ListWorkplaces once; the Contains check keeps a workplace from being listed twice, and a
    ''' worker shared under PMS ends up listing each of its workplaces.
    ''' </summary>
    Private Sub Clone_UpdateWorkingUnits(ByVal oDataClone As CD_Data)
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oWorkingUnit As CD_WorkingUnit
        For Each oStation In oDataClone.oLine.collStations.IncludingParallelStations
            For Each oWorkplace In oStation.collWorkPlace
                For Each oWorkingUnit In oWorkplace.collWorkers
                    If Not oWorkingUnit.ListWorkplaces.Contains(oWorkplace) Then
                        oWorkingUnit.ListWorkplaces.Add(oWorkplace)
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Clone of material relations with parent child relation
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CloneMaterialRelations(ByRef oDataClone As CD_Data) As Boolean
        Dim oMatrelOriginal As CD_MaterialRelation
        Dim oMatrelClone As CD_MaterialRelation
        Dim oMatrel As CD_MaterialRelation
        Dim oMatrelChild As CD_MaterialRelation

        For Each oMatrelOriginal In m_colMaterialRelations
            If oMatrelOriginal.bIsContainer Then
                oMatrelClone = New CD_MaterialRelation
                oMatrelOriginal.CopyAttributes(oMatrelClone, False)
                oDataClone.colMaterialRelations.AddReference(oMatrelClone, False, True)
            Else
                'Child material will be done below
            End If
        Next

        'Now all materials are their but no children
        'Create children and parent relations
        For Each oMatrelOriginal In m_colMaterialRelations
            ' Only containers that have a child collection are linked; the clone looked up here
            ' was created in the first pass.
            If oMatrelOriginal.collAllMatRelsForMaterial Is Nothing = False AndAlso oMatrelOriginal.bIsContainer Then
                oMatrelClone = oDataClone.colMaterialRelations.Item(oMatrelOriginal.sOID)

                If oMatrelClone.collAllMatRelsForMaterial Is Nothing Then
                    oMatrelClone.collAllMatRelsForMaterial = New Collection
                End If

                ' Before each Add, the presence check by sOID keeps the keyed Collection.Add from
                ' throwing on a duplicate key.
                For Each oMatrelChild In oMatrelOriginal.collAllMatRelsForMaterial
                    'First get the matrel from the clone, if there get it else create it
                    If oDataClone.colMaterialRelations.IsItem(oMatrelChild.sOID) Then
                        oMatrel = oDataClone.colMaterialRelations.Item(oMatrelChild.sOID)
                    Else
                        oMatrel = New CD_MaterialRelation
                        oMatrelChild.CopyAttributes(oMatrel, False)
                        oDataClone.colMaterialRelations.AddReference(oMatrel, False, True)
                    End If
                    If oMatrel.collAllMatRelsForMaterial Is Nothing Then
                        oMatrel.collAllMatRelsForMaterial = New Collection
                    End If

                    'Save relations for container 
                    If Not bIsMaterialRelationInCollection(oMatrel.collAllMatRelsForMaterial, oMatrelClone) Then
                        oMatrel.collAllMatRelsForMaterial.Add(oMatrelClone, oMatrelClone.sOID)
                    End If
                    'Save relations for child
                    If Not bIsMaterialRelationInCollection(oMatrelClone.collAllMatRelsForMaterial, oMatrel) Then
                        oMatrelClone.collAllMatRelsForMaterial.Add(oMatrel, oMatrel.sOID)
                    End If
                Next oMatrelChild

                'Make it work for children of children (needed with segment containering)
                For Each oMatrel In oMatrelClone.collAllMatRelsForMaterial
                    For Each oMatrelChild In oMatrelClone.collAllMatRelsForMaterial
                        If bIsMaterialRelationInCollection(oMatrel.collAllMatRelsForMaterial, oMatrelChild) = False Then
                            oMatrel.collAllMatRelsForMaterial.Add(oMatrelChild, oMatrelChild.sOID)
                        End If
                    Next
                Next

            End If
        Next oMatrelOriginal

        Return True
    End Function

    ''' <summary>
    ''' Compares by sOID, not by reference, so a different object with the same OID counts as
    ''' present; an empty collection returns False.
    ''' </summary>
    Private Function bIsMaterialRelationInCollection(ByRef collMatRelations As Collection, ByRef oMaterialRelation As CD_MaterialRelation) As Boolean
        Dim oMRel2 As CD_MaterialRelation
        For Each oMRel2 In collMatRelations
            If oMRel2.sOID = oMaterialRelation.sOID Then
                Return True
            End If
        Next

        Return False
    End Function


    ''' <summary>
    ''' When asked, first recalculates the material area size of every container relation that is
    ''' visible in the container area, then recalculates container positions for each station in
    ''' collStations; parallel stations are not walked here, unlike the clone helpers.
    ''' </summary>
    Private Sub lUpdateContainersPosition(Optional ByRef bRecalcMaterialAreaSize As Boolean = False)
        'Recalculate the containers ... Size of material area
        Dim oCMatRel As CD_MaterialRelation
        Dim oStation As CD_Station

        If bRecalcMaterialAreaSize Then
            For Each oCMatRel In m_colMaterialRelations
                If oCMatRel.bIsContainer And oCMatRel.bIsVisibleInContainerArea Then
                    oCMatRel.RecalcMaterialAreaSize()
                End If
            Next oCMatRel
        End If

        For Each oStation In oLine.collStations
            oStation.CalcContainerPositions(False)
        Next
    End Sub
    ''' <summary>
    ''' The dialog reports through its Tag: only "TRUE" gives RV_TRUE, and an empty or any other Tag
    ''' gives RV_FALSE. The body direction read before the dialog is compared with the one after it;
    ''' containers are repositioned only when the direction changed and the layout is not fixed.
    ''' </summary>
    Public Function ShowBodyDirectionDialog() As enumReturnValue
        Dim eIssueReturnValue As enumReturnValue
        Dim eDirectionOld As enumBodyDirection

        eDirectionOld = oLine.eBodyDirection
        eIssueReturnValue = enumReturnValue.RV_FALSE

        'Dialog with process name(s)
        Dim dlgBodyDirection As New dlgBodyDirection
        gShowDialog(dlgBodyDirection)

        If dlgBodyDirection.Tag <> "" Then
            If dlgBodyDirection.Tag = "TRUE" Then

                eIssueReturnValue = enumReturnValue.RV_TRUE

                If eDirectionOld <> oLine.eBodyDirection And bFixLayout = False Then
                    lUpdateContainersPosition()
                End If

            End If
        End If

        ' The dialog is closed on every path, after its Tag has been read.
        dlgBodyDirection.Close()

        ShowBodyDirectionDialog = eIssueReturnValue
    End Function

    ''' <summary>
    ''' Same Tag handling as ShowBodyDirectionDialog, with no further action when the user confirms.
    ''' </summary>
    Public Function ShowStationManagementDialog() As enumReturnValue
        Dim eIssueReturnValue As enumReturnValue

        eIssueReturnValue = enumReturnValue.RV_FALSE
        'Dialog with process name(s)
        Dim dlgManageStation As New dlgStationManagement
        gShowDialog(dlgManageStation)

        If dlgManageStation.Tag <> "" Then
            If dlgManageStation.Tag = "TRUE" Then

                eIssueReturnValue = enumReturnValue.RV_TRUE

            End If
        End If

        dlgManageStation.Close()

        ShowStationManagementDialog = eIssueReturnValue

    End Function

    ''' <summary>
    ''' The workers dialog is shown again for as long as its Tag is "NoCANCEL". On "TRUE", the
    ''' worker count is read from the combo text; if the first location option is checked, free
    ''' workplaces are filled directly, otherwise the customer work area dialog is opened with the
    ''' count and the allowed work areas. Any Tag other than "TRUE", or a customer dialog Tag other
    ''' than "OK", returns False.
    ''' </summary>
    Friend Function WPCShowWPCDialog() As Boolean
        Dim sTag As String
        Dim iNumberOfWorkers As Integer
        Dim bLocation As Boolean
        Dim dlgCustomerWorkareas As dlgCustomerWorkareas
        Dim bReturnValue As Boolean

        sTag = "TRUE"
        Dim dlgNumberOfWorkers As New dlgNumberOfWorkers

        Do
            gShowDialog(dlgNumberOfWorkers)
            sTag = CStr(dlgNumberOfWorkers.Tag)
        Loop While sTag = "NoCANCEL"

        If dlgNumberOfWorkers.Tag = "TRUE" Then

            ' CShort throws for text that is not a number or falls outside the Short range; the
            ' value is then widened to Integer.
            iNumberOfWorkers = CShort(dlgNumberOfWorkers.cmbWrkNr.Text)

            bLocation = dlgNumberOfWorkers.Option1(0).Checked

            If bLocation Then
                WPCFillAllowedWorkAreas(enumBalancingType.BT_FREE_WORKPLACES, iNumberOfWorkers)
                bReturnValue = True
            Else
                dlgCustomerWorkareas = New dlgCustomerWorkareas
                dlgCustomerWorkareas.Init(iNumberOfWorkers, colAllowedWorkAreas)
                'Allow the user to edit the number of interaction WPC - Workarea and
                '   the properties of the Workareas
                gShowDialog(dlgCustomerWorkareas)

                If dlgCustomerWorkareas.Tag = "CANCEL" Then
                    bReturnValue = False
                ElseIf dlgCustomerWorkareas.Tag = "OK" Then
                    bReturnValue = True
                End If

                dlgCustomerWorkareas.Close()
            End If
        Else
            bReturnValue = False
        End If

        dlgNumberOfWorkers.Close()
        WPCShowWPCDialog = bReturnValue
    End Function

    ''' <summary>
    ''' Looks the relation up by its Collection key and returns Nothing when the key is absent.
    ''' </summary>
    Public Function GetProcessRelationByID(ByVal sOID As String) As CDR_Process
        If colProcessRelations.Contains(sOID) Then
            GetProcessRelationByID = colProcessRelations.Item(sOID)
        Else
            GetProcessRelationByID = Nothing
        End If
    End Function

    ''' <summary>
    ''' If the OID is new, a relation is created, stored under that OID, then built as an assembly
    ''' relation. If the OID exists and temporary relations are requested, the key is replaced by
    ''' the result of GetSameProcTempOID and a new relation is always created under it. If the OID
    ''' exists and temporary relations are off, the stored relation is returned unchanged, ignoring
    ''' the passed ends and type.
    ''' </summary>
    Friend Function AddAssemblyProcessRelation(ByVal sOID As String, ByVal sOIDForTSA As String, ByRef oProcEnd As CD_Process, _
        ByRef oProcBegin As CD_Process, ByRef eRelation As enumRelation, Optional ByRef bCreateTempRelations As Boolean = False) As CDR_Process
        Dim bProcessRelationExists As Boolean
        Dim oProcessRelation As CDR_Process
        bProcessRelationExists = False

        bProcessRelationExists = colProcessRelations.Contains(sOID)
        If bProcessRelationExists And bCreateTempRelations Then
            'Take sOID which will give Hash key for projection graph.
            sOID = oCDataMan.GetSameProcTempOID(sOID)
            bProcessRelationExists = False
        End If
        If Not bProcessRelationExists Then
            oProcessRelation = New CDR_Process
            colProcessRelations.Add(oProcessRelation, sOID)
            oProcessRelation.BuildAssembly(sOID, sOIDForTSA, oProcEnd, oProcBegin, eRelation)
            AddAssemblyProcessRelation = oProcessRelation
            oProcessRelation = Nothing
        Else
            AddAssemblyProcessRelation = colProcessRelations.Item(sOID)
        End If
    End Function
    ''' <summary>
    ''' Same keying rules as AddAssemblyProcessRelation; only the builder differs, using Build
    ''' instead of BuildAssembly.
    ''' </summary>
    Friend Function AddProcessRelation(ByVal sOID As String, ByVal sOIDForTSA As String, ByRef oProcEnd As CD_Process, _
        ByRef oProcBegin As CD_Process, ByRef eRelation As enumRelation, Optional ByRef bCreateTempRelations As Boolean = False) As CDR_Process
        Dim bProcessRelationExists As Boolean
        Dim oProcessRelation As CDR_Process
        bProcessRelationExists = False

        bProcessRelationExists = colProcessRelations.Contains(sOID)
        If bProcessRelationExists And bCreateTempRelations Then
            'Take sOID which will give Hash key for projection graph.
            sOID = oCDataMan.GetSameProcTempOID(sOID)
            bProcessRelationExists = False
        End If
        If Not bProcessRelationExists Then
            oProcessRelation = New CDR_Process
            colProcessRelations.Add(oProcessRelation, sOID)
            oProcessRelation.Build(sOID, sOIDForTSA, oProcEnd, oProcBegin, eRelation)
            AddProcessRelation = oProcessRelation
            oProcessRelation = Nothing
        Else
            AddProcessRelation = colProcessRelations.Item(sOID)
        End If
    End Function

    ''' <summary>
    ''' lNumber is treated as a bit mask over the allowed body points: each body point whose lNumber
    ''' shares a bit with it is added, and a negative value is clamped to 0, so it selects none.
    ''' </summary>
    Friend Function WPCCreateWorkAreaFromNumber(ByVal lNumber As Integer) As CD_WorkArea
        Dim oNewWA As New CD_WorkArea
        Dim oBP As CD_BodyPoint, oWA As CD_WorkArea

        If lNumber < 0 Then lNumber = 0

        For Each oBP In colAllowedBodyPoints
            ' Bitwise And: with points numbered 1, 2 and 4, lNumber 5 adds points 1 and 4, because
            ' 5 And 2 is 0 and a zero result counts as False.
            If (lNumber And oBP.lNumber) Then
                oNewWA.AddBodyPoint(oBP)
            ElseIf (lNumber = 0) Then

            End If
        Next
        For Each oWA In colAllowedWorkAreas
            ' The loop does not stop at a match, so the last matching allowed work area decides
            ' the color.
            If oNewWA.IsMatching(oWA) Then
                oNewWA.lColor = oWA.lColor
            End If
        Next oWA

        ' A work area with no body points is always grey.
        If oNewWA.collBodyPoints.Count = 0 Then oNewWA.lColor = modColor.GREY

        'For the case the workspace has no match in the allowed workspace
        ' then create its color based on its position
        If oNewWA.lColor = ColorTranslator.ToWin32(Color.Transparent) Then
            Dim y As Short, x As Short
            ' Example: a center of gravity at (50, 50) gives y = CShort(127.5) = 128 and x = 15,
            ' so the color is RGB(143, 143, 142).
            y = CShort(oNewWA.GetCenterOfGravity.y / 100 * 195 + 30)
            x = CShort(oNewWA.GetCenterOfGravity.x / 100 * 30)
            oNewWA.lColor = RGB(y + x, y + x, 255 - y + x)
        End If

        Return oNewWA
    End Function


End Class
