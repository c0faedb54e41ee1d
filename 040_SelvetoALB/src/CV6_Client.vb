''' <summary>
''' Reads a planning project from an XML file whose path comes from an environment variable captured
''' in the constructor. SetUpAndInitialize deserializes that file through Connect and then equips
''' the client with a CV6_Load built over the result and a CV6_Save. Most loading members, including
''' the staged LoadProject sequence, pass through to m_oLoad, and SaveProject passes to m_oSave.
''' SetUpAndInitialize must therefore run before any of those members, or the module fields are
''' still Nothing. Members that need a server object, lock, transaction or session return Nothing,
''' empty strings, False or True without doing any work.
''' </summary>
Friend Class CV6_Client
    Inherits C_Client

    ''' <summary>
    ''' This holds the name of the environment variable, not a path. New reads the variable's value
    ''' into m_filename.
    ''' </summary>
    Private Shared Pathname As String = "Path_V5_ALB_XMLFILE"
    '
    ' Type of client
    Private m_lClientID As Integer

    ' The source Project from XML file handled as Business Data Object
    Private m_oBDO_Project As V6_XMLTypeModel_xp3.Project
    ''' <summary>
    ''' Nothing when the environment variable is undefined; that Nothing is then what Connect and
    ''' UpdateProject pass to the deserializer.
    ''' </summary>
    Private m_filename As String
    ''' <summary>
    ''' Set by SetUpAndInitialize and UpdateProject and cleared by ClearXMLIntermediateProject. The
    ''' same object is handed to CV6_Load when the modules are built.
    ''' </summary>
    Private m_XMLProject As V6_XMLTypeModel_xp3.Project

    'Other elements
    Private m_sManuConceptOID As String
    ''' <summary>
    ''' Declared as Object; this class assigns it nothing but Nothing, through the oBDO_Plant
    ''' setter.
    ''' </summary>
    Private m_oBDO_Plant As Object
    Private m_oBDO_ShelfLibrary As Object

    'Property functions
    Private m_oSave As I_Save
    Private m_oLoad As I_Load
    ''' <summary>
    ''' Both flags start True and change only through their property setters.
    ''' </summary>
    Private m_bSaveIsPossible As Boolean = True
    Private m_bSaveAsIsPossible As Boolean = True
    Private m_eE5Status As enumE5ConnectionStatus
    ''' <summary>
    ''' Created empty with the client and returned by reference from collMovedMatRelsInLayout. This
    ''' class adds nothing to it.
    ''' </summary>
    Private m_collMovedMatRelsInLayout As CD_MaterialRelationColl = New CD_MaterialRelationColl
    Private m_bLockObjects As Boolean = True

    ''' <summary>
    ''' Write-only: EquipMeWithLoadSaveModules assigns the modules, and the delegating members read
    ''' them through m_oSave and m_oLoad.
    ''' </summary>
    Public Overrides WriteOnly Property oSave() As I_Save
        Set(ByVal oValue As I_Save)
            m_oSave = oValue
        End Set
    End Property

    Public Overrides WriteOnly Property oLoad() As I_Load
        Set(ByVal oValue As I_Load)
            m_oLoad = oValue
        End Set
    End Property

    ''' <summary>
    ''' No query machine or server project roots exist for a file source. These getters return
    ''' Nothing, so callers must accept Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property oQueryMachine() As ERGOPLANDOIMPLLib.EPGenericQuery
        Get
            Return Nothing

        End Get

    End Property

    Public Overrides ReadOnly Property oBDO_ManuConcept() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property oBDO_Line() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter discards the passed value and stores Nothing, so after any set the getter also
    ''' returns Nothing.
    ''' </summary>
    Public Overrides Property oBDO_Plant() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return m_oBDO_Plant
        End Get
        Set(ByVal Value As ERGOPLANDOIMPLLib.DOProjectRoot)
            m_oBDO_Plant = Nothing
        End Set
    End Property

    Public Overrides ReadOnly Property oBDO_Proc() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property oBDO_ProcGraph() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing, and the setter ignores its value.
    ''' </summary>
    Public Overrides Property oBDO_Project() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
        Set(ByVal Value As ERGOPLANDOIMPLLib.DOProjectRoot)
        End Set
    End Property

    Public Overrides ReadOnly Property bdoServerSideBDO_Project() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Nothing without reading m_oBDO_ShelfLibrary; the setter only clears that
    ''' field.
    ''' </summary>
    Public Overrides Property oBDO_ShelfLibrary() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Nothing
        End Get
        Set(ByVal Value As ERGOPLANDOIMPLLib.DOProjectRoot)
            m_oBDO_ShelfLibrary = Nothing
        End Set
    End Property

    Public Overrides ReadOnly Property oSDMSession() As EPIPDCLIENTLib.IEP_SessionDataMng
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Only captures the path; no file is read until SetUpAndInitialize, which CV6_Factory calls
    ''' right after construction.
    ''' </summary>
    Public Sub New()
        ' Path_V5_ALB_XMLFILE = D:\AlbSingleData3_Prio.xml

        m_filename = Environment.GetEnvironmentVariable(CV6_Client.Pathname)

    End Sub
    ' *****************************************************************
    ' ******************** Model V6 Connection ************************
    ' *****************************************************************

    Public Overrides Function ProjectSaveAs() As enumReturnValue
        ' There is no save-as target, so nothing is written and the no-data-change value is
        ' returned.
        Return enumReturnValue.RV_TRUE_NO_DATA_CHANGE
    End Function

    ''' <summary>
    ''' Attribute lookups always return an empty string, whatever name or OID is passed.
    ''' </summary>
    Public Overrides Function GetProjectAttribute(ByVal sAttName As String) As String
        Return ""
    End Function
    Public Overrides Function GetAttributeByObjectID(ByVal sOID As String, ByVal sAttName As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' m_sManuConceptOID is never assigned in this class, so this returns Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property sManuConceptOID() As String
        Get
            Return m_sManuConceptOID
        End Get
    End Property
    Public Overrides Property SaveIsPossible() As Boolean
        Get
            Return m_bSaveIsPossible
        End Get
        Set(ByVal Value As Boolean)
            m_bSaveIsPossible = Value
        End Set
    End Property

    Public Overrides Property SaveAsIsPossible() As Boolean
        Get
            Return m_bSaveAsIsPossible
        End Get
        Set(ByVal Value As Boolean)
            m_bSaveAsIsPossible = Value
        End Set
    End Property

    ''' <summary>
    ''' m_lClientID is never assigned here, so this returns 0.
    ''' </summary>
    Public Overrides ReadOnly Property lClientID() As Integer
        Get
            Return m_lClientID
        End Get
    End Property
    Public Overrides Property eE5Status() As enumE5ConnectionStatus
        Get
            Return m_eE5Status
        End Get
        Set(ByVal eNewStatus As enumE5ConnectionStatus)
            m_eE5Status = eNewStatus
        End Set
    End Property

    Public Overrides ReadOnly Property collMovedMatRelsInLayout() As CD_MaterialRelationColl
        Get
            Return m_collMovedMatRelsInLayout
        End Get
    End Property
    ''' <summary>
    ''' Drops only this client's reference to the deserialized project; m_oLoad and m_oSave are left
    ''' as they are.
    ''' </summary>
    Public Sub ClearXMLIntermediateProject()
        m_XMLProject = Nothing
    End Sub
    ''' <summary>
    ''' Order matters: Connect must finish before the load module is built over its result. An
    ''' exception from Connect propagates and leaves m_oLoad and m_oSave unset.
    ''' </summary>
    Public Overrides Sub SetUpAndInitialize()
        Dim xmlStart As V6_XMLTypeModel_xp3.Project = Me.Connect()
        m_XMLProject = xmlStart
        Me.EquipMeWithLoadSaveModules(enumPlanningMode.PM_WORKPLANS, xmlStart)
    End Sub

    ''' <summary>
    ''' Initializes features before reading the file, then sets lVialeVersion to VIALEVERSION200
    ''' only after a successful read. Any exception goes back to the caller.
    ''' </summary>
    Private Function Connect() As V6_XMLTypeModel_xp3.Project
        Dim xmlProject As V6_XMLTypeModel_xp3.Project
        Try
            oFeature.InitFeatures()
            ' Connect to the XML file
            Dim xmlI As New V6_XMLSerialization.V6_XMLSerializer
            ' Deserializes the whole file at m_filename into the Project type in one call.
            xmlProject = xmlI.ReadType(Of V6_XMLTypeModel_xp3.Project)(Me.m_filename)
            oCDAta.oCSettings.lVialeVersion = VIALEVERSION200

        Catch oEx As Exception
            Throw oEx
        End Try
        Return xmlProject
    End Function

    '
    ' Create the interfaces LoadInstances and SaveInstances
    ' based on the selected planning mode 
    '
    Private Sub EquipMeWithLoadSaveModules(ByVal ePlanningMode As enumPlanningMode, ByRef oProject As V6_XMLTypeModel_xp3.Project)

        ' Depending on the planning mode
        Select Case ePlanningMode

            ' Workplans mode, the same as for V5
            Case enumPlanningMode.PM_WORKPLANS

                ' The loader receives this client and the project; the saver is built without
                ' arguments.
                oLoad = New Selveto.ALB.CV6_Load(Me, oProject)

                Me.oSave = New Selveto.ALB.CV6_Save

                ' GPA mode, not applicable to a V6 data provider
            Case enumPlanningMode.PM_GPLIB
                ' Leaves both modules Nothing, so later delegating calls such as LoadProjectData
                ' have no module to call.
                Me.oLoad = Nothing
                Me.oSave = Nothing

            Case Else
                ' Any other planning mode aborts setup with an exception.
                Throw New Exception("Unknown planning mode.")

        End Select

    End Sub

    ''' <summary>
    ''' A file source has nothing to disconnect; the Try block is empty.
    ''' </summary>
    Public Overrides Sub Disconnect()

        Try
        Catch oEx As Exception

        End Try
    End Sub

    ' ********************************************************************************
    ' ********************************************************************************
    Public Overrides Function DeleteBandDeep(ByVal sOIDReal As String) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Reports success without detecting or creating anything, and leaves sError unchanged.
    ''' </summary>
    Friend Overrides Function DetectCreateResType(ByRef sError As String) As Boolean
        Return True
    End Function

    Public Overrides Function LoadProjectData(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
        ' bOnlyTheFirst is not passed on here, unlike in LoadStations.
        Return Me.m_oLoad.LoadProjectData()

    End Function

    Public Overrides Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
        Return Me.m_oLoad.LoadStations(bOnlyTheFirst)

    End Function
    Public Overrides Function UpdateWPWithChangedProcTimes() As Boolean
        Return Me.m_oLoad.UpdateWPWithChangedProcTimes()
    End Function

    ''' <summary>
    ''' There are no locks or transactions for a file source. Unlocking, Commit and Rollback report
    ''' success without acting.
    ''' </summary>
    Public Overrides Function UnlockAllObjects(ByRef bSaveAs As Boolean) As Boolean
        Return True
    End Function

    Friend Overrides Function Commit() As Boolean

        Return True

    End Function

    Friend Overrides Function Rollback() As Boolean

        Return True

    End Function

    Public Overrides Function SetProjectFilters() As Boolean
        'Force to reset Filters() on next open.
        oCDAta.bFilterIsSet = False
        ' Sets the data manager's flag, not this client's m_bSaveIsPossible.
        oCDataMan.SaveIsPossible = True

        Return True
    End Function

    ' *****************************************************************
    ' ******************** Model V6 Interface *************************
    ' *****************************************************************

    Friend Overrides Function SaveProject(Optional ByRef sLineName As String = "", Optional ByRef bCopyProcessGraph As Boolean = False) As Boolean
        ' Both optional arguments are ignored, and the save module is called without parameters.
        Return Me.m_oSave.SaveProject()

    End Function

    ' *****************************************************************
    ' ******************** Model V6 Functions *************************
    ' *****************************************************************


    Public Overrides Function LoadProject() As Boolean
        ' Records the stage reached, so the report at L1 can name it. For example, a False from
        ' LoadProcesses is reported as step 5.
        Dim iStep As Integer
        Dim bReturnValue As Boolean = True

        ' Runtime errors also jump to L1, so thrown errors and steps that return False end in the
        ' same report.
        On Error GoTo L1
        iStep = 1

        ' Init the progress message 
        oCApp.ShowProgress(True, , ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
        ModS_Language.TT("Loading Project Data"))

        'remember the filter/sort info
        If Not Me.SetProjectFilters Then GoTo L1

        iStep = 3

        ' Init the progress message 
        oCApp.ShowProgress(True, 10, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading Balancing"))

        ' Load the manufacturing concept
        If Not (m_oLoad.LoadManufacturingConcept()) Then GoTo L1

        iStep = 4

        ' Only the progress message depends on F_MODELMIX; product variants are loaded either way.
        If oFeature.IsFeatureSet(enumFeature.F_MODELMIX) Then
            ' Init the progress message 
            oCApp.ShowProgress(True, 15, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                            ModS_Language.TT("Load product variants"))
        End If

        ' Load all product variants with their resultvalues
        If Not (m_oLoad.LoadProductVariants()) Then GoTo L1

        iStep = 5

        ' Init the progress message 
        oCApp.ShowProgress(True, 20, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading Processes"))

        ' Load all processes
        If Not (m_oLoad.LoadProcesses()) Then GoTo L1

        ' Processes are loaded before the process graph, and stations before workplace
        ' assignments.
        iStep = 6

        ' Init the progress message 
        oCApp.ShowProgress(True, 40, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading Process Graph"))

        ' Load all processgraph
        If Not (m_oLoad.LoadProcessGraph()) Then GoTo L1

        iStep = 7

        ' Init the progress message 
        oCApp.ShowProgress(True, 60, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading Stations"))

        ' Load all stations and zones
        If Not (m_oLoad.LoadStations()) Then GoTo L1

        iStep = 8

        ' Init the progress message 
        oCApp.ShowProgress(True, 70, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading Assignments"))

        'Load Workplace-Assignment- and Workplace Result Relations

        If Not (m_oLoad.LoadWorkplaceAssignment()) Then GoTo L1

        iStep = 9
        ' Shelves are loaded only when F_SHELVES is set, and the outcome of LoadShelves is not
        ' checked, so the load carries on past it.
        If oFeature.IsFeatureSet(enumFeature.F_SHELVES) Then
            ' Init the progress message 
            oCApp.ShowProgress(True, 90, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                        ModS_Language.TT("Loading shelves"))

            'Load shelves
            m_oLoad.LoadShelves()
        End If

        'Load TSA Relations
        iStep = 10
        ' Init the progress message 
        oCApp.ShowProgress(True, 95, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Loading Data"), _
                    ModS_Language.TT("Loading TSA relations"))
        ' TSA relations are the last load step that can stop the sequence before initialization.
        If Not (m_oLoad.LoadTSARelations) Then GoTo L1

        iStep = 100
        oCApp.ShowProgress(True, 95, ModS_Language.TT("Load progress"), , 100, ModS_Language.TT("Data are initialized"), _
                    ModS_Language.TT("Initialize Data"))

        ' InitAfterLoad, Store_oCData and InitAfterLoadAndBackupIsStored run in this order, so the
        ' last of them runs after Store_oCData has completed.
        iStep = 105
        'Init  after load
        Me.m_oLoad.InitAfterLoad()

        iStep = 107
        oCDataMan.Store_oCData()

        iStep = 108
        'Init the workplace attributes if the workplace is inside a processengineer process
        m_oLoad.InitAfterLoadAndBackupIsStored()
        iStep = 110
        ' UserAnfrage, obs mit neuer Prozesszeit neu ausgeplanned werden soll
        If oCDAta.colWPWithChangedProcessTimes.Count > 0 Then
            MsgBox(ModS_Language.TT("Some process times have been changed in Process Engineer.") & vbNewLine & ModS_Language.TT("The affected workplaces will be adopted automatically."))
            m_oLoad.UpdateWPWithChangedProcTimes()
        End If

        ' Walkways are calculated last, after any workplace updates.
        iStep = 120
        ' Calculate the walkways
        oCDAta.CalcWalkways()
        iStep = 130
        ' clear progress message
        oCApp.ShowProgress(False, 100, "", 0, 0, "", "", 100)

        ' bReturnValue is still True on this path.
        Return bReturnValue

L1:
        ' A step that returned False arrives here with Err.Number 0. Such a failure is
        ' reported with its step number, and the method returns False.
        If Err.Number <> 0 Then
            ' The report title carries iStep, for example step 7 when LoadStations fails, together
            ' with the error number and description.
            modS_HelperFunctions.gReportError(modS_HelperFunctions.gFPrint("CV6_Client::LoadProject Step %1", iStep), _
                                              Err.Number, Err.Description, False, 16, "")
            bReturnValue = False
        Else
            ' With no error code, the localized "Loading Data" text stands in as the description.
            modS_HelperFunctions.gReportError(modS_HelperFunctions.gFPrint("CV6_Client::LoadProject Step %1", iStep), _
                                              0, ModS_Language.TT("Loading Data"), False, 16, "")
            bReturnValue = False
        End If
        ' clear progress message
        oCApp.ShowProgress(False, 100, "", 0, 0, "", "", 100)
        ' Both branches report the error and clear the progress bar before returning False.
        Return False
    End Function

    ''' <summary>
    ''' Project > Reload processes: the file is read again as at the start (Connect, whose features
    ''' are already set up), its processes and relations fill the variants of oNewData, and those
    ''' the loaded variant does not hold go to collNewProcs.
    ''' </summary>
    Public Overrides Function UpdateProject(ByRef oNewData As CD_Data, ByRef collNewProcs As CD_ProcessColl) As Boolean
        ' Reads the file directly rather than through Connect, so lVialeVersion is not set again
        ' here.
        m_XMLProject = New V6_XMLSerialization.V6_XMLSerializer().ReadType(Of V6_XMLTypeModel_xp3.Project)(Me.m_filename)
        ' Replaces the load and save modules in use with new ones built over the freshly read
        ' project.
        Me.EquipMeWithLoadSaveModules(enumPlanningMode.PM_WORKPLANS, m_XMLProject)
        ' For each variant of oNewData, the loop fills its processes, collects the new ones, then
        ' loads relations. The first False returns at once, and variants handled earlier stay
        ' filled.
        For Each oPV As CD_ProductVariant In oNewData.colProductVariant
            If Not m_oLoad.GetAllProcesses(oNewData, oPV) Then Return False
            For Each oProc As CD_Process In oPV.collProcessGraph
                ' A process counts as new when its sOIDReal is not found in the same-OID variant
                ' of the current data. For example, a process added to the file since the last
                ' load goes into collNewProcs.
                If oCDAta.colProductVariant(oPV.sOID).GetProcessFromRealOID(oProc.sOIDReal) Is Nothing Then collNewProcs.AddReferenceWithoutKey(oProc)
            Next
            If Not m_oLoad.LoadProcessRelations(oNewData, oPV) Then Return False
        Next
        Return True

    End Function

    ''' <summary>
    ''' The file source has no list of lines, so exactly one line is returned, holding fixed ID and
    ''' name strings.
    ''' </summary>
    Public Overrides Function GetAllLines() As Collection
        ' a Line in V6 correlates with a KVP Workstation 
        ' with no Semantic in V6 as for E5
        Dim oListLine As Collection = New Collection
        Dim Line As New CD_Line
        Line.SetData("LineID", "LineID", "Linename")
        oListLine.Add(Line)

        Return oListLine

    End Function
    Public Overrides Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean
        ' Product variant creation and duplication are handled entirely by the load module.
        Return Me.m_oLoad.AddProductVariant(oProductVariant)

    End Function

    Public Overrides Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, ByRef oOldProductVariant As CD_ProductVariant) As Boolean
        Return Me.m_oLoad.AddDuplicateProductVariant(oNewProductVariant, oOldProductVariant)
    End Function

    Public Overrides Function LoadShelfLibrary() As Boolean
        Dim bReturnValue As Boolean = True
        Dim sError As String = ""

        ' The loader's error text becomes the message box body under a localized title. The body
        ' is empty if the loader set no text.
        If Not (Me.m_oLoad.LoadShelfLibrary(sError)) Then

            MsgBox(sError, MsgBoxStyle.Critical, ModS_Language.TT("Error on loading the shelf library"))
            bReturnValue = False
        End If

        Return bReturnValue

    End Function


    Public Overrides Function LoadAllShelves() As Boolean
        ' Reports success without loading any shelves.
        Return True
    End Function

    Public Overrides Function InitMaterialPlanningAttributesForSameProcsMode(ByRef oProcess As CD_Process) As Boolean
        Return Me.m_oLoad.InitMaterialPlanningAttributesForSameProcsMode(oProcess)
    End Function
    Public Overrides Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean
        Return Me.m_oLoad.InitMaterialPlanningAttributesForSamePartsMode()
    End Function
    Public Overrides Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean
        Return Me.m_oLoad.InitMaterialPlanningAttributesForSamePartsModeInStation()
    End Function
    Public Overrides Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean
        Return Me.m_oLoad.InitMaterialPlanningAttributesForSamePartsModeInMaterialArea()
    End Function


    ' *****************************************************************
    ' ******************** Model V6 Interface V5 ***********************
    ' *****************************************************************


    Public Overrides Function GetSDMObjectDataVB(ByVal iSessionDataType As Integer, ByVal sSDMPath As String, ByVal sKey As String, ByRef oValue As Object) As Boolean
        ' Always returns False and leaves oValue unchanged; assigning bReturn to itself has no
        ' effect.
        Dim bReturn As Boolean = False
        bReturn = bReturn
        Return bReturn
    End Function

    Public Overrides Function GetSDMDataVB(ByVal iSessionDataType As Integer, ByVal sKey As String, ByVal sValue As String, ByRef oValue As Object) As Boolean
        ' Same as GetSDMObjectDataVB: always False, and oValue is not touched.
        Dim bReturn As Boolean = False
        bReturn = bReturn
        Return bReturn
    End Function

    Public Overrides Function GetDirectoryPathForPictures() As String
        ' Returns the folder of the running executable, always ending in a backslash so a file
        ' name can be appended directly.
        Return System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\"
    End Function
    Public Overrides ReadOnly Property IsStdProcessLibLoaded() As Boolean
        Get
            ' A standard process library is never loaded for a file source.
            Return False
        End Get
    End Property

    Public Overrides Function GetAdditionalProductVariants() As System.Collections.Generic.List(Of CD_ProductVariant)
        Return Me.m_oLoad.GetAdditionalProductVariants()
    End Function

    Public Overrides Function GetVialeVersionFromDB() As String
        ' No database exists here, so the version string is always empty.
        Return ""
    End Function

    ''' <summary>
    ''' Both arguments are ignored.
    ''' </summary>
    Public Overrides Sub SetData(ByRef oBDO_Line As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oBDO_ManuConcept As ERGOPLANDOIMPLLib.DOProjectRoot)

    End Sub

    Friend Overrides Function UnlockObject(ByRef bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eLockMode As EPIPDCLIENTLib.EPLockMode) As Boolean
        ' Unlocking and locking always succeed without a lock being taken; LockObject never
        ' prompts, whatever bAskToContinue is.
        Return True

    End Function


    ' *****************************************************************
    ' *****************************************************************
    ' *****************************************************************
    Private Class StringHolder
        Private m_sPTName As String
        Private m_sTraceName As String

        ''' <summary>
        ''' sPTName is passed ByRef but only read, so the caller's variable is never changed.
        ''' </summary>
        Public Sub New(ByRef sPTName As String, ByVal sTraceName As String)
            m_sPTName = sPTName
            m_sTraceName = sTraceName
        End Sub

        Public Property sPTName() As String
            Get
                Return m_sPTName
            End Get
            Set(ByVal value As String)
                m_sPTName = value
            End Set
        End Property

        Public Property sTraceName() As String
            Get
                Return m_sTraceName
            End Get
            Set(ByVal value As String)
                m_sTraceName = value
            End Set
        End Property
    End Class

    Friend Overrides Function LockObject(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eLockMode As EPIPDCLIENTLib.EPLockMode, Optional ByRef bAskToContinue As Boolean = True) As Boolean
        Return True
    End Function

    Public Overrides Function GetConfigFactory() As ERGOPLANDOIMPLLib.EPConfigFactory
        ' No configuration factory exists for a file source; callers receive Nothing.
        Return Nothing
    End Function

End Class
