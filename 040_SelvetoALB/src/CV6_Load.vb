' Builds the client's in-memory line model from a deserialized XML project held in m_XMLProject,
' through the I_Load interface. The first line of the resource section supplies the line name and
' the stations, each with its workplaces and a container area. The process section supplies
' processes, which are created separately for each product variant already in oCDAta. The relation
' section supplies must-precede relations, which become CDR_Process objects. Most results go into
' the global oCDAta, so LoadProductVariants has to run before LoadProcesses, and InitAfterLoad
' afterwards builds a TSA for each process that has none.
Imports V6_XMLSerialization
Imports V6_XMLTypeModel_xp3

Friend Class CV6_Load
    Implements I_Load          'collecotion of all functions which should be provided by the loading interface

    'a reference to our containing object is held for easy access to other objects which are contained by the same parent
    Protected m_oParent As C_Client
    ''' <summary>
    ''' The source model read by GetAllProcesses, LoadProjectData, LoadStations, LoadProcesses and
    ''' the precedence loading; it is set only by the second constructor and must still be set when
    ''' those run.
    ''' </summary>
    Private m_XMLProject As V6_XMLTypeModel_xp3.Project
    ''' <summary>
    ''' LoadProductVariants rounds this to a whole number for the variant's lProcessGraphCheckSum;
    ''' this class assigns it nowhere else, so that value is 0.
    ''' </summary>
    Private m_lTempProcessCheckSum As Double
    Public collAllMatRelationInternalOIDinShelves As C_Collection
    Public collMatRelationWithCorruptInternalOIDs As C_Collection

    Public Sub New(ByRef oParent As C_Client)
        m_oParent = oParent
        ' Both constructors create these collections, so callers never find them as Nothing.
        collAllMatRelationInternalOIDinShelves = New C_Collection()
        collMatRelationWithCorruptInternalOIDs = New C_Collection()
    End Sub

    ''' <summary>
    ''' The only constructor that supplies the XML model; an object built with the first one cannot
    ''' run the XML-reading loaders.
    ''' </summary>
    Public Sub New(ByRef oParent As C_Client, ByRef oProject As V6_XMLTypeModel_xp3.Project)
        m_oParent = oParent
        m_XMLProject = oProject
        collAllMatRelationInternalOIDinShelves = New C_Collection()
        collMatRelationWithCorruptInternalOIDs = New C_Collection()
    End Sub

    Protected Overrides Sub Finalize()

        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Drops the XML model once loading is done; any later call that reads m_XMLProject would
    ''' dereference Nothing.
    ''' </summary>
    Public Sub ClearXMLIntermediateProject()
        m_XMLProject = Nothing
    End Sub

    ''' <summary>
    ''' Project > Reload processes: every XML process once more, in the variant of oNewData.
    ''' </summary>
    Public Function GetAllProcesses(ByRef oNewData As CD_Data, oPV As CD_ProductVariant) As Boolean Implements I_Load.GetAllProcesses
        ' Each XML process is created into oPV with bLoadOnStartUp False; oNewData takes no part,
        ' because CreateProcess initialises the process against oCDAta. The first failure returns
        ' False and leaves the processes already added in oPV.
        For Each xmlProcess As V6_XMLTypeModel_xp3.Process In m_XMLProject.processSection.CollectionOfProcesses
            If Not CreateProcess(xmlProcess, oPV, False) Then Return False
        Next
        Return True
    End Function

    Public Function LoadProjectData() As Boolean Implements I_Load.LoadProjectData
        Dim bOK As Boolean

        ' Those lines have no purpose here
        Dim SelectedProject As String = ""
        Dim SelectedLine As String = ""
        Dim SelectedProgram As String = ""
        Dim SelectedProcessModel As String = ""
        ' 60 is written as the default takt time of the balancing time premises.
        Dim dTempTaktTime As Double = 60
        Dim projectLine As V6_XMLTypeModel_xp3.Line
        Dim projectName As String = ""
        Dim lineName As String = ""

        ' Only the first line in the resource section is read, and its ID becomes both the line
        ' name and the project's resource name; a failure here comes before On Error is set and
        ' goes straight to the caller.
        projectLine = m_XMLProject.resourceSection.CollectionOfLines(0)
        lineName = projectLine.ID
        'default and actual Takttime
        oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime = dTempTaktTime

        'set Project Data for the Client
        'project name, project number etc.
        On Error GoTo errLabel

        ' The result starts as True, and only the error branch below changes it.
        LoadProjectData = True


        'create the balancing and initialize all values
        Call oCDAta.SetNewBalancing(False)
        oCDAta.oCSettings.oProject.sName = "Test Project"
        oCDAta.oCSettings.oProject.sResName = projectLine.ID

        'set Line Data
        Call oCDAta.oLine.SetData(projectName, lineName, oCDAta.oCSettings.oProject.sResName)

' Reached by falling through on success, where Err.Number is 0 and the result stays True, or by a
' runtime error after On Error, which is reported and returns False.
errLabel:
        If Err.Number <> 0 Then
            Call gReportError("CV6_Load::LoadProjectData", Err.Number, Err.Description)
            LoadProjectData = False
        End If


    End Function

    ''' <summary>
    ''' No material or tools are read, so loading continues as a success.
    ''' </summary>
    Public Function LoadProcessMaterialAndTools(ByRef bLoadOnStartUp As Boolean) As Boolean Implements I_Load.LoadProcessMaterialAndTools
        Return True
    End Function

    Public Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean Implements I_Load.LoadStations
        Dim projectLine As V6_XMLTypeModel_xp3.Line
        projectLine = m_XMLProject.resourceSection.CollectionOfLines(0)

        Dim oStation As CD_Station = Nothing
        Dim lSequenceNumber As Long = 0
        Dim xmlStation As V6_XMLTypeModel_xp3.Station

        ' Stations are numbered 1, 2, 3… in XML order, and each number becomes the insert position
        ' in CreateStation; workplaces and the container area are built before moving on to the
        ' next station.
        For Each xmlStation In projectLine.CollectionOfStations
            lSequenceNumber = lSequenceNumber + 1
            oStation = CreateStation(oCDAta.oLine, lSequenceNumber, xmlStation)
            If Not LoadStationChildren(oStation, xmlStation) Then Return False

            ' With bOnlyTheFirst set, only the first station and its children are created.
            If bOnlyTheFirst Then
                Return True
            End If

        Next xmlStation


        Return True
    End Function

    ''' <summary>
    ''' Walks every workplace of every station without changing anything and always reports success.
    ''' </summary>
    Public Function LoadWorkplaceAssignment() As Boolean Implements I_Load.LoadWorkplaceAssignment
        'from the old ALB Project, not needed here
        Dim oStationCurr As CD_Station
        Dim oWorkPlaceCurr As CD_Workplace
        For Each oStationCurr In oCDAta.oLine.collStations
            For Each oWorkPlaceCurr In oStationCurr.collWorkPlace
            Next oWorkPlaceCurr
        Next oStationCurr
        Return True
    End Function

    ''' <summary>
    ''' Visits every process of every variant but builds no relations; it returns True both normally
    ''' and when an exception is caught, so callers never see a failure.
    ''' </summary>
    Public Function LoadTSARelations() As Boolean Implements I_Load.LoadTSARelations
        Try
            Dim lCounter As Integer = 1
            Dim oProcess As CD_Process
            For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
                For Each oProcess In oPV.collProcessGraph
                    If IsSomething(oProcess.oTSA) Then
                        If Not oCDataMan.IsTempID(oProcess.oTSA.sOIDReal) Then
                            ' don't analyse TSAs
                        End If
                    End If
                Next oProcess

            Next oPV


            LoadTSARelations = True
        Catch ex As Exception
            LoadTSARelations = True

        End Try
    End Function

    ''' <summary>
    ''' Turns one XML must-precede entry into a normal relation in oData. Both ends are found by
    ''' real OID, which equals the XML process ID set in CreateProcessGetAttributes. Build receives
    ''' the successor before the predecessor, matching the reload check below, where oIn is compared
    ''' with IDSucc and oOut with IDPred.
    ''' </summary>
    Private Sub LoadPrecedenceRelation(oRelation As Process_mustprecede_process, oData As CD_Data)
        Dim oTempPred As CD_Process
        Dim oTempSucc As CD_Process
        Dim oTempRel As CDR_Process
        Dim sOIDReal As String = oCDataMan.GetTempOID()
        ' Only the first product variant of oData is searched for the two processes.
        Dim oPV As CD_ProductVariant = oData.colProductVariant(1)

        oTempPred = oPV.GetProcessFromRealOID(oRelation.IDPred)
        oTempSucc = oPV.GetProcessFromRealOID(oRelation.IDSucc)
        ' On a reload a relation that the loaded data holds keeps its OID.
        If Not oData Is oCDAta Then
            ' When several old relations match, the last one's OID wins, and the temp OID
            ' requested above is then left unused.
            For Each oOldRel As CDR_Process In oCDAta.colProcessRelations
                If oOldRel.eRelationType = enumRelation.REL_Normalrelation And oOldRel.oIn.sOIDReal = oRelation.IDSucc And oOldRel.oOut.sOIDReal = oRelation.IDPred Then sOIDReal = oOldRel.sOID
            Next
        End If

        oTempRel = New CDR_Process
        Call oTempRel.Build(sOIDReal, "", oTempSucc, oTempPred, enumRelation.REL_Normalrelation)

        ' The key is a freshly requested temp OID (on a reload the kept one), not the XML IDs of the two processes.
        Call oData.colProcessRelations.Add(oTempRel, sOIDReal, Nothing, Nothing)
    End Sub

    Private Sub LoadPrecedenceRelations(oData As CD_Data)


        ' One relation is added per XML entry, in file order, into the given data object.
        For Each oRelation As Process_mustprecede_process In m_XMLProject.relationSection.CollectionOf_process_mustprecede_process
            Call LoadPrecedenceRelation(oRelation, oData)
        Next

    End Sub

    ''' <summary>
    ''' Without a variant argument, the project's process name is taken from the first variant when
    ''' one exists, and the first allowed body point is renamed. In both cases the precedence
    ''' relations are then loaded into oCDAta.
    ''' </summary>
    Public Function LoadProcessGraph(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Boolean Implements I_Load.LoadProcessGraph

        If oProductVariant Is Nothing Then
            If oCDAta.colProductVariant.Count > 0 Then
                oCDAta.oCSettings.oProject.sProcName = oCDAta.colProductVariant(1).sName
            End If

            ' Assumes colAllowedBodyPoints already holds at least one item; index 1 is the first,
            ' as with colProductVariant.
            oCDAta.colAllowedBodyPoints(1).sName = "PGName"

        End If
        LoadPrecedenceRelations(oCDAta)
        Return True

    End Function

    ''' <summary>
    ''' Relations go into oDataObject and its first variant; oPV does not choose where they go.
    ''' </summary>
    Public Function LoadProcessRelations(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant) As Boolean Implements I_Load.LoadProcessRelations
        LoadPrecedenceRelations(oDataObject)
        Return True
    End Function

    ''' <summary>
    ''' Only zero values are replaced, with a length of 8000, a station width of 7000 and a material
    ''' area width of 1500; values already set are kept. 8000 and 7000 match the size CreateStation
    ''' gives each station.
    ''' </summary>
    Public Function LoadManufacturingConcept() As Boolean Implements I_Load.LoadManufacturingConcept

        If oCDAta.oCSettings.oProject.DefaultStationLength = 0 Then
            oCDAta.oCSettings.oProject.DefaultStationLength = 8000
        End If
        If oCDAta.oCSettings.oProject.DefaultStationWidth = 0 Then
            oCDAta.oCSettings.oProject.DefaultStationWidth = 7000
        End If
        If oCDAta.oCSettings.oProject.DefaultMatAreaWidth = 0 Then
            oCDAta.oCSettings.oProject.DefaultMatAreaWidth = 1500
        End If

        Return True
    End Function

    Public Function LoadProcesses() As Boolean Implements I_Load.LoadProcesses

        Dim xmlProcess As V6_XMLTypeModel_xp3.Process

        ' Runs from the last variant to the first and creates every XML process in each, so each
        ' variant gets its own CD_Process objects. For example, 1 variant and 5 XML processes give
        ' 5 processes. With no variants, nothing is created and True is returned.
        For i As Integer = oCDAta.colProductVariant.Count To 1 Step -1
            Dim oProductVariant As CD_ProductVariant = oCDAta.colProductVariant(i)
            For Each xmlProcess In m_XMLProject.processSection.CollectionOfProcesses
                If Not CreateProcess(xmlProcess, oProductVariant, True) Then Return False
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Adds one active main variant with weight 1 and a fixed name and OID, takes its sequence
    ''' number from oCDAta, and then re-sorts the variants by weight.
    ''' </summary>
    Public Function LoadProductVariants() As Boolean Implements I_Load.LoadProductVariants

        'just load 1 product variant MainVariant to all processes
        Dim oProductVariant As New CD_ProductVariant
        oProductVariant.bActive = True
        oProductVariant.bMainVariant = True
        oProductVariant.dWeight = 1
        oProductVariant.sName = "MyOwnCreatedPV"
        oProductVariant.sOIDReal = "MyOwnCreatedPV"
        oProductVariant.sOID = oProductVariant.sOIDReal
        oProductVariant.bRelationBalancesPGExists = False
        oProductVariant.sNumber = 1
        oProductVariant.lSequenceNumber = oCDAta.GetNewProductVariantNumber
        oProductVariant.lProcessGraphCheckSum = Math.Round(m_lTempProcessCheckSum, 0)
        oCDAta.colProductVariant.AddReference(oProductVariant)

        oCDAta.colProductVariant.ReSortProductVarByWeight()

        Return True

    End Function

    ''' <summary>
    ''' No shelf library is read, and the result is always True.
    ''' </summary>
    Public Function LoadShelfLibrary(ByRef sError As String) As Boolean Implements I_Load.LoadShelfLibrary
        LoadShelfLibrary = True
    End Function

    Public Function LoadShelfTemplates(ByRef bOnlyStandardShelves As Boolean) As Boolean Implements I_Load.LoadShelfTemplates
        Return True
    End Function

    Public Function LoadShelves() As Boolean Implements I_Load.LoadShelves
        Return True
    End Function


    ''' <summary>
    ''' Goes through all variants even when oOnlyThisPV is passed. For each process without a TSA, a
    ''' new TSA is initialised from the process's workplace and receives a copy of the process
    ''' attributes.
    ''' </summary>
    Public Function InitAfterLoad(Optional ByRef oOnlyThisPV As CD_ProductVariant = Nothing) As Boolean Implements I_Load.InitAfterLoad

        'Init TSA
        Dim oTSA As CD_TSA

        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess As CD_Process In oPV.collProcessGraph
                ' Processes that already have a TSA are left unchanged.
                If oProcess.oTSA Is Nothing Then
                    oTSA = New CD_TSA
                    Call oTSA.Init(oProcess.oWorkplace, oProcess)
                    Call oProcess.CopyAttributesTo(oTSA, True)
                End If

            Next oProcess
        Next oPV

        ' Identical work areas (every workplace gets work area 1 in CreateWorkplace), as CE5_Load.InitAfterLoad finds
        oCDAta.FindIdenticalWorkAreas()

        Return True

    End Function

    ''' <summary>
    ''' Nothing is left to do after the backup, so this reports success.
    ''' </summary>
    Public Function InitAfterLoadAndBackupIsStored() As Boolean Implements I_Load.InitAfterLoadAndBackupIsStored
        Return True
    End Function

    Public Function InitMaterialPlanningAttributesForSameProcsMode(ByRef oProcess As CD_Process) As Boolean Implements I_Load.InitMaterialPlanningAttributesForSameProcsMode
        'no material planning
        Return True

    End Function


    ''' <summary>
    ''' Like the other material-planning initialisers here, this does nothing and returns True.
    ''' </summary>
    Public Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean Implements I_Load.InitMaterialPlanningAttributesForSamePartsMode
        Return True
    End Function

    Public Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean Implements I_Load.InitMaterialPlanningAttributesForSamePartsModeInStation

        Return True

    End Function
    Public Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean Implements I_Load.InitMaterialPlanningAttributesForSamePartsModeInMaterialArea
        Return True
    End Function

    Public Function UpdateWPWithChangedProcTimes() As Boolean Implements I_Load.UpdateWPWithChangedProcTimes
        'does not apply here

        Return True

    End Function

    ''' <summary>
    ''' The empty body returns Boolean's default, False.
    ''' </summary>
    Public Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean Implements I_Load.AddProductVariant

    End Function

    ''' <summary>
    ''' The empty body returns False.
    ''' </summary>
    Public Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, ByRef oOldProductVariant As CD_ProductVariant) As Boolean Implements I_Load.AddDuplicateProductVariant
    End Function

    ''' <summary>
    ''' No checksum is recalculated here.
    ''' </summary>
    Public Sub UpdateProcessGraphCheckSum() Implements I_Load.UpdateProcessGraphCheckSum

    End Sub

    ''' <summary>
    ''' Returns the client passed to the constructor.
    ''' </summary>
    Public ReadOnly Property oParent() As C_Client Implements I_Load.oParent
        Get
            oParent = m_oParent
        End Get
    End Property

    Public Function GetAdditionalProductVariants() As List(Of CD_ProductVariant) Implements I_Load.GetAdditionalProductVariants
        ' The file holds one product variant, and it is loaded.
        Return New List(Of CD_ProductVariant)
    End Function

#Region "Private Functions to Load Project Data"
    ''' <summary>
    ''' Builds a process from the XML attributes, initialises it against the global oCDAta and
    ''' appends it to the variant's process graph. The process then gets a back-reference to the
    ''' variant, plus a temporary internal ID when its current one is not numeric.
    ''' </summary>
    Private Function CreateProcess(ByVal xmlProc As V6_XMLTypeModel_xp3.Process, ByRef oProductVariant As CD_ProductVariant, ByRef bLoadOnStartUp As Boolean) As Boolean
        Dim oProc As CD_Process = Nothing

        oProc = New CD_Process
        If Not CreateProcessGetAttributes(oProc, xmlProc) Then GoTo errLabel
        Call oProc.Init(oProc.sOID, oProc.sOIDReal, oCDAta, oProc.sName, oProc.sNrMain, False, Nothing)
        Call oProductVariant.collProcessGraph.AddReference(oProc, -1, False)
        oProc.oProductVariant = oProductVariant

        ' For example, an empty sInternalID is not numeric and is replaced by a temp ID, while
        ' "12" is kept.
        If Not IsNumeric(oProc.sInternalID) Then oProc.sInternalID = oCDataMan.GetTempInternalID()

        CreateProcess = True
        Exit Function

errLabel:
        CreateProcess = False

    End Function

    ''' <summary>
    ''' Because lSubStationIdentifier is set to 1, the work area always comes from
    ''' WPCCreateWorkAreaFromNumber(1); the choice by sequence number applies only when the
    ''' identifier is 0.
    ''' </summary>
    Private Function CreateWorkplace(ByRef oStation As CD_Station, ByRef oXMLWorkplace As V6_XMLTypeModel_xp3.Workplace, lSequenceNumber As Integer) As CD_Workplace
        Dim dDefaultCycleTimeFactor As Double
        Dim oBodypoint As modS_HelperFunctions.typePoint
        Dim oTimePremises As New C_TimePremises
        Dim oWorkPlace As New CD_Workplace
        Dim sTempName As String
        Dim lSubStationIdentifier As Integer
        sTempName = oXMLWorkplace.ID
        lSubStationIdentifier = 1
        If lSubStationIdentifier = 0 Then
            If lSequenceNumber <= oCDAta.colAllowedWorkAreas.Count Then
                oWorkPlace.oWorkArea = oCDAta.colAllowedWorkAreas.Item(lSequenceNumber)
            Else
                If oCDAta.colAllowedWorkAreas.Count > 0 Then
                    oWorkPlace.oWorkArea = oCDAta.colAllowedWorkAreas.Item(1)
                Else
                    oWorkPlace.oWorkArea = Nothing
                End If
            End If
        Else
            'Multistation
            'check if there's already a workarea
            oWorkPlace.oWorkArea = oCDAta.WPCCreateWorkAreaFromNumber(lSubStationIdentifier)
        End If
        ' When a work area exists, it is coloured 64 and renamed to the XML workplace's name.
        If IsSomething(oWorkPlace.oWorkArea) Then
            oWorkPlace.oWorkArea.lColor = 64
            oWorkPlace.oWorkArea.SetName(oXMLWorkplace.Name)
        End If

        ' The XML workplace ID serves as both the OID and the real OID.
        Call oWorkPlace.Init(sTempName, sTempName, oStation, "", -1, -1, False)
        Call oWorkPlace.SetData("", Nothing, enumLockStatus.SS_NOTHING, -1, -1, -1, -1, -1, True)

        ' The workplace is added to the station at its sequence position.
        Call oStation.collWorkPlace.AddReference(oWorkPlace, lSequenceNumber, False)

        Return oWorkPlace

    End Function

    ''' <summary>
    ''' Workplaces are numbered from 1 within each station; the created objects stay reachable
    ''' through the station, so the return value of CreateWorkplace is not kept.
    ''' </summary>
    Private Function LoadStationWorkplaces(ByRef oStation As CD_Station, ByRef oXMLStation As V6_XMLTypeModel_xp3.Station) As Boolean
        Dim lSequenceNumber As Long = 0
        Dim oWorkplace As V6_XMLTypeModel_xp3.Workplace
        For Each oWorkplace In oXMLStation.CollectionOfWorkplaces
            lSequenceNumber = lSequenceNumber + 1
            CreateWorkplace(oStation, oWorkplace, lSequenceNumber)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Workplaces come first, then the container area; only a missing container area makes this
    ''' fail.
    ''' </summary>
    Private Function LoadStationChildren(ByRef oStation As CD_Station, ByRef oXMLStation As V6_XMLTypeModel_xp3.Station) As Boolean

        ' create the WP's
        LoadStationWorkplaces(oStation, oXMLStation)

        'create container area
        Dim oContainerArea As CD_ContainerArea = Nothing
        oContainerArea = CreateContainerArea(oStation)
        If Not IsSomething(oContainerArea) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Reuses the station's container area for both sides, or creates one, and binds it to the
    ''' station. Its length is the station's length and its width a third of the station's width, so
    ''' 8000 by 7000 gives 8000 by about 2333.33.
    ''' </summary>
    Private Function CreateContainerArea(ByRef oStation As CD_Station) As CD_ContainerArea
        Dim oContainerArea As CD_ContainerArea = Nothing
        Dim eSide As enumSide
        eSide = enumSide.S_BOTH
        oContainerArea = oStation.oContainerArea(eSide)
        If oContainerArea Is Nothing Then
            oContainerArea = New CD_ContainerArea
        End If
        Call oContainerArea.SetData(oStation, eSide, "sConfigName", "", "OID", "OIDReal", 0, False)

        ' Create the fixator as a container
        oContainerArea.pGeometry.Length = oStation.pGeometry.Length
        oContainerArea.pGeometry.Width = oStation.pGeometry.Width / 3

        Return oContainerArea

    End Function

    ''' <summary>
    ''' Inserts the station into oCDAta's line under its XML ID and name at lSequenceNumber, then
    ''' sizes it at 8000 by 7000. oLine is only used for SetData; LoadStations passes oCDAta.oLine,
    ''' so both refer to the same line.
    ''' </summary>
    Private Function CreateStation(ByRef oLine As CD_Line, ByRef lSequenceNumber As Integer, ByRef oXMLStation As V6_XMLTypeModel_xp3.Station) As CD_Station
        Dim oStation As CD_Station

        oStation = oCDAta.oLine.InsertStation(oXMLStation.ID, oXMLStation.Name, Nothing, lSequenceNumber, False, True, False)
        Call oStation.SetData("", oLine, 8000, 7000, enumStationType.ST_NOTHING, False)

        Return oStation

    End Function

    ''' <summary>
    ''' Sets all nine transformation matrix entries, indices 0 to 8, to 200 and places the station
    ''' at X 200, Y 200, Z 0.
    ''' </summary>
    Private Function lLoadStationLayoutData(ByRef oStation As CD_Station) As Boolean
        'Set default transformation matrix
        Call oStation.pGeometry.SetTransformationMatrixValue(0, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(1, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(2, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(3, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(4, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(5, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(6, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(7, 200)
        Call oStation.pGeometry.SetTransformationMatrixValue(8, 200)
        oStation.pGeometry.RealX = 200
        oStation.pGeometry.RealY = 200
        oStation.pGeometry.RealZ = 0
        Return True
    End Function

    ''' <summary>
    ''' Copies the XML ID into sOID, sOIDReal and sNrMain, and the XML time into the estimated
    ''' maximum time marked as the valid time. LoadPrecedenceRelation relies on the real OID being
    ''' the XML ID.
    ''' </summary>
    Private Function CreateProcessGetAttributes(ByVal oProcessData As CD_ProcessData, ByVal xmlProc As V6_XMLTypeModel_xp3.Process) As Boolean
        Dim lDefaultWorkAreaNumber As Long = 0
        With oProcessData
            .sOID = xmlProc.ID
            .sOIDReal = .sOID
            .sNrPrefix = ""
            .sNrMain = xmlProc.ID
            .sName = xmlProc.Name
            .dEstimatedMaxTime = xmlProc.Time
            .dCodeweight = 100
            .dValueAdding = 100
            .bAuto = False

            ' quick fix
            .oWorkArea = oCDAta.WPCCreateWorkAreaFromNumber(lDefaultWorkAreaNumber)

            .sCoderule = ";"

            .bMaxCar = True
            .eValidTime = enumValidTimeType.VTT_ESTIMATED

        End With
        ' This cast needs the passed object to be a CD_Process, which CreateProcess guarantees.
        Dim oProcess As CD_Process = oProcessData
        Call oProcess.DetermineColor()
        oProcess.oContainerBunch.eSide = enumSide.S_BOTH

        CreateProcessGetAttributes = True

    End Function

    Private Sub lLoadTSAPartRelations(ByVal oTSA As CD_TSA)


    End Sub

    Private Sub lLoadTSAProcessPrecedenceRelations(ByVal oTSA As CD_TSA)

    End Sub

#End Region

    ''' <summary>
    ''' No standard process is created from the given project root.
    ''' </summary>
    Friend Sub CreateStandardProcess(ByVal bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oProcess As CD_Process, ByVal lRelationPVNumber As Integer) Implements I_Load.CreateStandardProcess
    End Sub


End Class
