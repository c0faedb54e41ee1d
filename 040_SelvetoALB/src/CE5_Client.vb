Imports System.Threading
Imports System.Runtime.InteropServices
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib
Imports CSObjectCacheLib
Imports Selveto.ALB.modS_Language
Imports XSignatureBoxLib_NetW

''' <summary> Verbindung zum E5Manager </summary>
Friend Class CE5_Client : Inherits C_Client

    ''' <summary> Die COM-Verbindung zum E5Manager </summary>
    Public oIPDClient As EPIPDClient

    ''' <summary> die ID unter der der Client beim Servermodul sxe6iip.exe angemeldet ist </summary>
    Private m_lClientID As Integer

    ''' <summary> T_Sachnummernliste ist sharing enabled </summary>
    Private m_oQueryMachine As EPGenericQuery

    '''<summary> Traegt die Verbindung zum Server </summary>
    Private m_oConfigFactory As EPConfigFactory

    ''' <summary> das Projekt von e5 </summary>
    Private m_oBDO_Project As DOProjectRoot
    'private, NOT public!
    Private m_bdoServerSideBDO_Project As DOProjectRoot

    ''' <summary> die Prozesse von e5 </summary>
    Private m_oBDO_Proc As DOProjectRoot

    ''' <summary> Die Anlage von e5 </summary>
    Private m_oBDO_ManuConcept As DOProjectRoot

    ''' <summary> OID des Manufactoring Concepts</summary>
    Private m_sManuConceptOID As String

    ''' <summary> Das Werk von e5 </summary>
    Private m_oBDO_Plant As DOProjectRoot

    ''' <summary> Die Linie von e5 </summary>
    Private m_oBDO_Line As DOProjectRoot

    ''' <summary> der Prozessgraph von e5 </summary>
    Private m_oBDO_ProcGraph As DOProjectRoot

    ''' <summary> die Regalbibliothek von e5 </summary>
    Private m_oBDO_ShelfLibrary As DOProjectRoot

    ''' <summary> save for E5 mode </summary>
    Private m_oSave As CE5_Save

    ''' <summary> load for E5 mode </summary>
    Private m_oLoad As I_Load

    ''' <summary> if the control file become invalid this variable is set to true. automatically set false if control file becomes valid </summary>
    Private m_bSaveIsPossible As Boolean

    ''' <summary> if the control file become invalid this variable is set to true. automatically set false if control file becomes valid </summary>
    Private m_bSaveAsIsPossible As Boolean

    ''' <summary> the state of the connection to e5 </summary>
    Private m_eE5Status As enumE5ConnectionStatus

    ''' <summary> the thread that will create the process nodes </summary>
    Public m_loadStdProcessLibThread As New Thread(AddressOf LoadE5StandardProcessLibrary)

    ''' <summary> number of objects visited while filling the standard process library </summary>
    Private m_lStdProcCount As Int32

    ''' <summary> lock modes used for the e5 objects </summary>
    Private Const LM_READ As EPIPDCLIENTLib.EPLockMode = CType(1, EPIPDCLIENTLib.EPLockMode)
    ''' <summary>
    ''' UnlockAllObjects uses these per kind of object. LM_READ is for the process graph and
    ''' plan, and LM_CHANGE for processes, their workplaces and logical-parts-bin relations.
    ''' LM_WRITE covers the concept, containers and part bins; LM_WRITE_ALL covers the line,
    ''' stations, shelves and material areas.
    ''' </summary>
    Private Const LM_CHANGE As EPIPDCLIENTLib.EPLockMode = CType(4, EPIPDCLIENTLib.EPLockMode)
    Private Const LM_WRITE As EPIPDCLIENTLib.EPLockMode = CType(16, EPIPDCLIENTLib.EPLockMode)
    Private Const LM_WRITE_ALL As EPIPDCLIENTLib.EPLockMode = CType(18, EPIPDCLIENTLib.EPLockMode)

#Region "Initialize; cached values of configuration types"
#Region "Private Nested Classes"
    ''' <summary>
    ''' Each instance is shared between a PTfor property and the dictionary built in
    ''' DetectCreateResType. A name written through the dictionary therefore shows up in the
    ''' property.
    ''' </summary>
    Private Class StringHolder
        Private m_sPTName, m_sTraceName As String
        Public Sub New(ByRef sPTName As String, ByVal sTraceName As String)
            m_sPTName = sPTName : m_sTraceName = sTraceName
        End Sub
        Public Property sPTName() As String
            Get
                Return m_sPTName
            End Get
            Set(ByVal Value As String)
                m_sPTName = Value
            End Set
        End Property
        Public Property sTraceName() As String
            Get
                Return m_sTraceName
            End Get
            Set(ByVal Value As String)
                m_sTraceName = Value
            End Set
        End Property
    End Class
#End Region
    ''' <summary>
    ''' Plantype names start empty and are filled by DetectCreateResType. The trace name is the
    ''' translated label used in that function's error text.
    ''' </summary>
    Private m_oPTForLine As New StringHolder("", TT("Line"))
    Private m_oPTforStation As New StringHolder("", TT("Station"))
    Private m_oPTforWorkplace As New StringHolder("", TT("Work place"))
    Private m_oPTforContainerArea As New StringHolder("", TT("material area"))
    Private m_oPTforLogicalPartBin As New StringHolder("", TT("Logical parts bin"))
    Private m_oPTforBehaviorProcess As New StringHolder("", TT("Behavior process"))
    Private m_oPTforWorker As New StringHolder("", TT("Worker"))
    Private m_oPTforMachine As New StringHolder("", TT("Machine"))
    Private m_oPTforTSA As New StringHolder("", TT("TSA"))
    Private m_oPTforLockedArea As New StringHolder("", TT("Locked Area"))

    ''' <summary> the session data manager </summary>
    Private m_oSDMSession As IEP_SessionDataMng

    ''' <summary> material relations moved in the layout </summary>
    Private m_collMovedMatRelsInLayout As CD_MaterialRelationColl

    ''' <summary> objects are locked as long as this is true </summary>
    Private m_bLockObjects As Boolean

    Public Sub New()
        MyBase.New()
        ' Save and Save As start enabled and locking starts on. LockObject_New and
        ' CheckForFunctionDataRights may turn them off.
        m_bSaveIsPossible = True
        m_bSaveAsIsPossible = True
        m_bLockObjects = True
        m_collMovedMatRelsInLayout = New CD_MaterialRelationColl
    End Sub

    Public Overrides WriteOnly Property oLoad() As I_Load
        Set(ByVal value As I_Load)
            m_oLoad = value
        End Set
    End Property

    Public Overrides WriteOnly Property oSave() As I_Save
        Set(ByVal value As I_Save)
            ' Only a CE5_Save is accepted; any other I_Save makes the cast throw.
            m_oSave = CType(value, CE5_Save)
        End Set
    End Property

    Public Property PTforLine() As String
        Get
            Return m_oPTForLine.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTForLine.sPTName = Value
        End Set
    End Property
    Public Property PTforStation() As String
        Get
            Return m_oPTforStation.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforStation.sPTName = Value
        End Set
    End Property
    Public Property PTforWorkplace() As String
        Get
            Return m_oPTforWorkplace.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforWorkplace.sPTName = Value
        End Set
    End Property
    Public Property PTforContainerArea() As String
        Get
            Return m_oPTforContainerArea.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforContainerArea.sPTName = Value
        End Set
    End Property
    Public Property PTforLogicalPartBin() As String
        Get
            Return m_oPTforLogicalPartBin.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforLogicalPartBin.sPTName = Value
        End Set
    End Property
    Public Property PTforBehaviorProcess() As String
        Get
            Return m_oPTforBehaviorProcess.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforBehaviorProcess.sPTName = Value
        End Set
    End Property
    Public Property PTforWorker() As String
        Get
            Return m_oPTforWorker.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforWorker.sPTName = Value
        End Set
    End Property
    Public Property PTforMachine() As String
        Get
            Return m_oPTforMachine.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforMachine.sPTName = Value
        End Set
    End Property
    Public Property PTforTSA() As String
        Get
            Return m_oPTforTSA.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforTSA.sPTName = Value
        End Set
    End Property
    Public Property PTforLockedArea() As String
        Get
            Return m_oPTforLockedArea.sPTName
        End Get
        Set(ByVal Value As String)
            m_oPTforLockedArea.sPTName = Value
        End Set
    End Property
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property oQueryMachine() As EPGenericQuery
        Get
            Return m_oQueryMachine
        End Get
    End Property

    Public Overrides ReadOnly Property oBDO_ManuConcept() As DOProjectRoot
        Get
            Return m_oBDO_ManuConcept
        End Get
    End Property

    Public Overrides ReadOnly Property sManuConceptOID() As String
        Get
            Return m_sManuConceptOID
        End Get
    End Property

    Public Overrides ReadOnly Property oBDO_Line() As DOProjectRoot
        Get
            Return m_oBDO_Line
        End Get
    End Property

    Public Overrides Property oBDO_Plant() As DOProjectRoot
        Get
            Return m_oBDO_Plant
        End Get
        Set(ByVal value As DOProjectRoot)
            m_oBDO_Plant = value
        End Set
    End Property

    Public Overrides ReadOnly Property oBDO_Proc() As DOProjectRoot
        Get
            Return m_oBDO_Proc
        End Get
    End Property

    Public Overrides ReadOnly Property oBDO_ProcGraph() As DOProjectRoot
        Get
            Return m_oBDO_ProcGraph
        End Get
    End Property

    Public Overrides Property oBDO_Project() As DOProjectRoot
        Get
            Return m_oBDO_Project
        End Get
        Set(ByVal value As DOProjectRoot)
            m_oBDO_Project = value
        End Set
    End Property

    Public Overrides ReadOnly Property bdoServerSideBDO_Project() As DOProjectRoot
        Get
            Return m_bdoServerSideBDO_Project
        End Get
    End Property

    Public Overrides Property oBDO_ShelfLibrary() As DOProjectRoot
        Get
            Return m_oBDO_ShelfLibrary
        End Get
        Set(ByVal value As DOProjectRoot)
            m_oBDO_ShelfLibrary = value
        End Set
    End Property

    Public Overrides ReadOnly Property oSDMSession() As IEP_SessionDataMng
        Get
            Return m_oSDMSession
        End Get
    End Property

    Public Overrides Property SaveIsPossible() As Boolean
        Get
            Return m_bSaveIsPossible
        End Get
        Set(ByVal value As Boolean)
            m_bSaveIsPossible = value
        End Set
    End Property

    Public Overrides Property SaveAsIsPossible() As Boolean
        Get
            Return m_bSaveAsIsPossible
        End Get
        Set(ByVal value As Boolean)
            m_bSaveAsIsPossible = value
        End Set
    End Property

    Public Overrides ReadOnly Property lClientID() As Integer
        Get
            Return m_lClientID
        End Get
    End Property

    Public Overrides Property eE5Status() As enumE5ConnectionStatus
        Get
            Return m_eE5Status
        End Get
        Set(ByVal value As enumE5ConnectionStatus)
            m_eE5Status = value
        End Set
    End Property

    Public Overrides ReadOnly Property collMovedMatRelsInLayout() As CD_MaterialRelationColl
        Get
            Return m_collMovedMatRelsInLayout
        End Get
    End Property
#End Region

    ''' <summary>
    ''' init this module with the matching  save and load 
    ''' </summary>
    Private Sub EquipMeWithLoadSaveModules(ByVal ePlanningMode As enumPlanningMode)

        Dim oProductVariant As CE5_ProductVariant

        ' The planning mode always comes from oGlobalSettings; the value passed in is
        ' replaced.
        ePlanningMode = oGlobalSettings.ePlanningMode

        ' Load and save share this one product-variant instance.
        oProductVariant = CE5_ProductVariant.CreateInstance(Me, ePlanningMode)

        oLoad = New CE5_Load(Me, oProductVariant)
        oSave = New CE5_Save(Me, oProductVariant)
    End Sub

    ''' <summary>
    ''' loads all objects
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadManuConcept()
        Dim oError As COMException

        Try
            ' The object ID comes from the id command-line parameter.
            m_oBDO_ManuConcept = oQueryMachine.GetObjectById(oCApp.GetCmdLineParameter("id"))
        Catch oError
            ' The message text is compared, so this matches only where the runtime words the
            ' message exactly like this. Other COM errors are rethrown unchanged.
            If oError.Message = "Ausnahme von HRESULT: 0x8004082D" Then
                Throw New ApplicationException("Oject not found. Check your startup parameters." & vbCrLf & vbCrLf, oError)
            Else
                Throw oError
            End If
        End Try
        If m_oBDO_ManuConcept Is Nothing Then
            Throw New ApplicationException(TT("The manufacturing concept was not found!"))
        End If

        ' the manufactoring concept
        m_sManuConceptOID = m_oBDO_ManuConcept.GetAttribute("OID")

        ' The concept is locked with LM_WRITE; UnlockAllObjects releases it with the same
        ' mode.
        If LockObject(m_oBDO_ManuConcept, LM_WRITE, True) = False Then
            Throw New CE_InitAppException(TT("Manufacturing concept could not be locked."))
        End If
    End Sub

    ''' <summary>
    ''' load the line (where the material can be places acc. to the standard)
    ''' </summary>
    ''' <param name="oBDOManuConcept"></param>
    ''' <remarks></remarks>
    Private Sub LoadLine(ByVal oBDOManuConcept As DOProjectRoot)
        ' the line (where the material can be places acc. to the standard)
        m_oBDO_Line = oBDOManuConcept.GetAttribute("DODefaultImpl")

        ' LM_WRITE_ALL matches the mode UnlockAllObjects uses for the line.
        If LockObject(m_oBDO_Line, LM_WRITE_ALL, True) = False Then
            Throw New CE_InitAppException(TT("Line could not be locked."))
        End If
    End Sub

    ''' <summary>
    ''' load the process graph of the manu concept
    ''' </summary>
    ''' <param name="oBDOManuConcept">manu concept</param>
    ''' <remarks></remarks>
    Private Sub LoadProcessGraph(ByVal oBDOManuConcept As DOProjectRoot)
        Dim oError As COMException
        Dim sMsg As String

        Try
            ' the container of the process model
            m_oBDO_ProcGraph = oBDOManuConcept.GetAttribute("ProcessGraph")

            ' A missing process graph is turned into an exception before any lock is tried.
            If m_oBDO_ProcGraph Is Nothing Then Throw New Exception("No Processgraph")
            ' The graph is locked with LM_READ only; UnlockAllObjects releases it with LM_READ
            ' unless saving as.
            If LockObject(m_oBDO_ProcGraph, LM_READ, True) = False Then
                Throw New CE_InitAppException(TT("Process graph could not be locked."))
            End If
        Catch oError
            ' Error 424 is the case shown to the user as a deleted process graph. Whatever the
            ' error, the exception is rethrown.
            If Err.Number Then
                If Err.Number = 424 Then
                    Err.Clear()
                    sMsg = TT("The process graph has been deleted. The balancing cannot be opened!")
                    MsgBox(sMsg, MsgBoxStyle.Critical)
                    oCApp.Log(sMsg, "CE5_Client.Connect")
                End If
            End If
            Throw oError
        End Try
    End Sub

    ''' <summary>
    ''' load the process plan
    ''' </summary>
    ''' <param name="oBDOProcGraph">process graph container</param>
    ''' <remarks></remarks>
    Private Sub LoadProcessPlan(ByVal oBDOProcGraph As DOProjectRoot)
        ' the process model
        m_oBDO_Proc = oBDOProcGraph.GetAttribute("DODefaultImpl")

        ' A graph from the ergoproject table means the wrong object was handed in. This only
        ' reaches gDebugStop; loading continues.
        If oBDOProcGraph.GetTableName = "ergoproject" Then
            gDebugStop("something is wrong here. we have the project instead of the process plan")
        End If
        If LockObject(m_oBDO_Proc, LM_READ, True) = False Then
            Throw New CE_InitAppException(TT("Process plan could not be locked"))
        End If
    End Sub

    ''' <summary>
    ''' initialize the base objects like project, plant ...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitBaseObjects()
        oCApp.ShowProgress(True, 0, TT("Initializing Module"), _
                           0, 100, TT("Get relevant objects..."), "", -10)

        ' Order matters here. The line and the process graph are read from the manufacturing
        ' concept, and the process plan from the graph, so each load needs the one before it.
        LoadManuConcept()
        LoadLine(m_oBDO_ManuConcept)
        LoadProcessGraph(m_oBDO_ManuConcept)
        LoadProcessPlan(m_oBDO_ProcGraph)

        ' this project (concerns now to user rights)
        m_oBDO_Project = m_oBDO_ManuConcept.GetAttribute("dodefaultimpl")
        ' dodefaultimpl may return an object from another table. In that case its ergoproject
        ' attribute is taken instead.
        If m_oBDO_Project.GetTableName <> "ergoproject" Then _
            m_oBDO_Project = m_oBDO_Project.GetAttribute("ergoproject")

        ' The server-side project is what GetSDMObjectDataVB reads from. If the project does
        ' not come through the object cache, the cast fails and the client object itself is
        ' used.
        Try
            Dim oCacheObject As ICSBaseDataObject
            oCacheObject = CType(m_oBDO_Project, ICSBaseDataObject)
            If Not oCacheObject Is Nothing Then
                m_bdoServerSideBDO_Project = oCacheObject.GetServerObject()
            End If
        Catch ex As Exception
            m_bdoServerSideBDO_Project = Me.m_oBDO_Project
        End Try

        ' GetParent skips the project among the line's users, so m_oBDO_Project must be set
        ' before this call.
        m_oBDO_Plant = GetParent(m_oBDO_Line)

        ' Runs before oConfig.Init. DetectCreateResType and other later code read these
        ' features.
        oFeature.InitVersion(Me)
        oFeature.InitFeatures()

        ' the session manager
        m_oSDMSession = oIPDClient.GetSessionDataMng

        ' Must run before the plantype check below, which reads the configured line type,
        ' attribute and value.
        oConfig.Init(Me)

        Dim oPlanType As DOProjectRoot
        oPlanType = m_oBDO_Line.GetAttribute("ergoplantype")

        ' A line that does not match the configured line type only produces a hint and a
        ' MISCONFIG log entry; loading continues.
        If Not (m_oBDO_Line.GetAttribute("tablename") = oConfig.GetPTType(enumConfiguration.PT_LINE, "") And _
                oPlanType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_LINE, "")) = _
                oConfig.GetPTValue(enumConfiguration.PT_LINE, "")) Then
            MsgBox(gFPrint(TT("Hint: Line '%1' doesn't match the balancing configuration!"), _
                m_oBDO_Line.GetAttribute("name")) & vbCrLf & _
                    TT("Please adapt the balancing configuration!"))

            ' The log entry reads as two lines: first the table name and the configured type,
            ' then the plantype attribute value and the configured value.
            oCApp.Log(gFPrint("%1 should be %2%3%4 should be %5", m_oBDO_Line.GetAttribute("tablename"), _
                        oConfig.GetPTType(enumConfiguration.PT_LINE, ""), vbCrLf, _
                        oPlanType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_LINE, "")), _
                         oConfig.GetPTValue(enumConfiguration.PT_LINE, "")), "MISCONFIG")
        End If
    End Sub

    Public Overrides Sub SetUpAndInitialize()
        ' Connect must succeed first. An exception from it skips EquipMeWithLoadSaveModules,
        ' so m_oLoad and m_oSave stay unset.
        Connect()
        EquipMeWithLoadSaveModules(oGlobalSettings.ePlanningMode)
    End Sub

    ''' <summary>
    ''' connect this client to the e5 manger
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Connect()
        Dim oClientAuthentication As XSignatureBoxLib_NetW.E5ClientAuthentication
        Dim signature As String
        Try
            ' initialization of the client as a transactive client by default
            m_lClientID = 0

            oCApp.ShowProgress(True, 0, TT("Initializing Module"), _
                          0, 100, TT("Create DPE-Client objects..."), "", -10)

            oIPDClient = New EPIPDClientClass

            ' Errors from the authentication query and from the signature step are only
            ' reported. The connection attempt carries on without a signature.
            Try
                oIPDClient.IsClientModuleAuthenticationEnabled()
            Catch ex1 As COMException
                Dim nResult As Integer
                nResult = ex1.ErrorCode
                gReportError(gFPrint(":CE5_Client:Connect %1", ex1.ToString), nResult, "Authentication Failed for Client", False, 16, "")
            End Try

            Try
                oClientAuthentication = New XSignatureBoxLib_NetW.E5ClientAuthentication
                signature = oClientAuthentication.GetSignature()

                ' The signature is passed on only when one was returned.
                If IsSomething(signature) Then
                    'set the signature obtained
                    oIPDClient.SetClientModuleAuthenticationId(signature)
                End If
            Catch ex1 As COMException
                Dim nResult As Integer
                nResult = ex1.ErrorCode
                gReportError(gFPrint(":CE5_Client:Connect %1", ex1.ToString), nResult, "Authentication Failed for Client", False, 16, "")
            End Try

            oIPDClient.SetCommunicationMode(1)
            oIPDClient.SetLoginInfo(oCApp.GetCmdLineParameter("username"), oCApp.GetCmdLineParameter("userpwd"))

            ' The language ID is optional. When given it must be an integer; otherwise CInt
            ' throws and the SystemException handler below reports it.
            If oCApp.GetCmdLineParameter("loginlanguageid") <> "" Then oIPDClient.SetLanguageID(CInt(oCApp.GetCmdLineParameter("loginlanguageid")))

            oCApp.ShowProgress(True, 0, TT("Initializing Module"), _
                0, 100, TT("Get EP_QueryMachine..."), "", -10)

            ' The client ID must exist before the query machine, which is created on the
            ' server for this ID.
            m_lClientID = oIPDClient.GetNewClientIdEx("ALB")

            ' the "global" query machine 
            m_oQueryMachine = oIPDClient.GetServerCOMObjectSlowByProgId(m_lClientID, "ErgoplanDOImpl.EPGenericQuery")

            'init base objects
            InitBaseObjects()

            'check if client has execute rights for the function data module
            'in case for /Id or "Open in Selveto Process is used" 
            'and open balancing on eMServer/Process Data Manager
            CheckForFunctionDataRights()

        Catch oERR As COMException
            ' This error code is reported as a wrong id parameter. Every COM error is rethrown
            ' after the report.
            If oERR.ErrorCode = -2147467259 Then
                gReportError(gFPrint(":CE5_Client:Connect %1", oERR.ToString), oERR.ErrorCode, "Wrong argument: id", False, 16, "")
            Else
                gReportError(gFPrint(":CE5_Client:Connect %1", oERR.ToString), oERR.ErrorCode, oERR.Message, False, 16, "")
            End If

            Throw oERR
        Catch ex As SystemException
            ' Err.Number serves as the error code here. The exception is rethrown, so the
            ' setup stops.
            gReportError(gFPrint(":CE5_Client:Connect %1", ex.ToString), Err.Number, ex.Message, False, 16, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' disconnect this client from the e5 manager
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Disconnect()
        Try
            Try
                ' Rollback runs first, while the client ID is still registered, so unsaved
                ' changes to the manufacturing concept are discarded.
                Rollback()
                oIPDClient.UnregisterClientId(m_lClientID)

            Catch oERR As COMException
                ' COM and system errors are only reported here, not rethrown.
                gReportError(gFPrint(":CE5_Client:Disonnect Error %1", oERR.ToString), oERR.ErrorCode, oERR.Message, False, 16, "")

            Catch ex As SystemException
                gReportError(gFPrint(":CE5_Client:Disonnect Error %1", ex.ToString), Err.Number, ex.Message, False, 16, "")
            End Try
        Finally
            ' The references are dropped even when rollback or unregistering failed.
            ' GetConfigFactory fetches a new factory after a later connect.
            m_oQueryMachine = Nothing
            oIPDClient = Nothing
            m_oConfigFactory = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' delete an object out of e5
    ''' </summary>
    ''' <param name="sOIDReal">OID of the object to be deleted</param>
    ''' <returns>true if succesfull, false if failed</returns>
    ''' <remarks>
    ''' UPD 07.05.2008
    ''' </remarks>
    Public Overrides Function DeleteBandDeep(ByVal sOIDReal As String) As Boolean
        ' Any error goes to ERR1, is reported and gives False. The label is also passed on
        ' success, where Err.Number is 0.
        On Error GoTo ERR1
        Dim bdoObject As DOProjectRoot

        bdoObject = oQueryMachine.GetObjectById(sOIDReal)
        bdoObject.Delete(CType(2, EPDeleteOptions))
        DeleteBandDeep = True
ERR1:
        If Err.Number <> 0 Then
            gReportError("CE5_Client::DeleteBandDeep" & Err.Source, Err.Number, Err.Description, False, 16, "")
            DeleteBandDeep = False
        End If
    End Function

    ''' <summary>
    ''' gets the parent of a given object
    ''' </summary>
    ''' <param name="oBDOObject">object</param>
    ''' <remarks></remarks>
    Private Function GetParent(ByRef oBDOObject As DOProjectRoot) As DOProjectRoot
        Dim pnLoop As Short
        Dim oObjectList As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oObject As DOProjectRoot

        ' set parent = nothing
        oObjectList = oBDOObject.FindUsage()
        ' Returns Nothing when nothing uses the object; otherwise the last user found that is
        ' not the project.
        GetParent = Nothing
        If oObjectList Is Nothing Then Exit Function
        oObject = CType(oObjectList.GetSingleNext(), DOProjectRoot)
        Do While Not oObject Is Nothing
            pnLoop = pnLoop + 1
            If pnLoop > 2 Then
                GetParent = Nothing
            End If

            ' Compared by reference with oBDO_Project, so m_oBDO_Project must be set before
            ' this runs.
            If Not oObject Is oBDO_Project Then
                ' get the parent
                GetParent = oObject
            End If
            oObject = CType(oObjectList.GetSingleNext(), DOProjectRoot)
        Loop
    End Function

#Region "Get Cached Configuration Types"
    ''' <summary>
    ''' handles the cached configuration type
    ''' </summary>
    ''' <param name="dic">the extremely temporary list</param>
    ''' <param name="oStueliEntry">to be processed object</param>
    ''' <param name="enumConfig">one of n steps</param>
    ''' <returns>true if this type is identified</returns>
    ''' <remarks></remarks>
    Private Function SetNameForPT(ByRef dic As Dictionary(Of Integer, StringHolder), ByVal oStueliEntry As DOProjectRoot, _
        ByVal enumConfig As Integer) As Boolean
        Dim oTemp As StringHolder
        Dim sValue As String
        Dim oAttValue As Object
        Dim bRtn As Boolean = False
        ' Only keys still in dic are checked, so a type already resolved by an earlier
        ' plantype is never overwritten by a later one.
        If dic.ContainsKey(enumConfig) Then
            oAttValue = oStueliEntry.GetAttribute(oConfig.GetPTAtt(enumConfig, ""))
            If oAttValue = oConfig.GetPTValue(enumConfig, "") Then
                sValue = oStueliEntry.GetAttribute("name")
                oTemp = dic.Item(enumConfig)
                ' oTemp is the same StringHolder instance as one of the m_oPTfor fields.
                ' Setting its name after it is taken out of dic still updates the matching
                ' PTfor property.
                dic.Remove(enumConfig)
                oTemp.sPTName = sValue
                bRtn = True
            End If
        End If

        Return bRtn
    End Function
    ''' <summary>
    ''' visits all plantypes of the enumeration and assigns the names of the matching configuration types
    ''' </summary>
    ''' <param name="oEnumObjListe">the parent enumeration</param>
    ''' <param name="enumTypes">the list with all possible configuration types in e5</param>
    ''' <remarks></remarks>
    Private Sub LoopToExtractPlantypes(ByVal oEnumObjListe As EPIPDCLIENTLib.IEnumBaseDataObject, _
        ByVal enumTypes As Dictionary(Of Integer, StringHolder))
        Dim oStueliEntry As DOProjectRoot
        Dim oCondensedEnum As Dictionary(Of Integer, StringHolder).Enumerator

        'it is necessary to visit all plantypes.  if m_dicPTNameNotSet contains something
        'after we have looked in all existing plantypes, operation as part of 
        'completeness check was not successful, and client can't work for this line. 

        'get the first plantype
        oStueliEntry = CType(oEnumObjListe.GetSingleNext(), DOProjectRoot)
        'while there is a plantype and we still miss types
        Do While Not ((oStueliEntry Is Nothing) Or (enumTypes.Count = 0))
            ' A plantype that matched is not advanced past: the same plantype is tried again
            ' against the types still missing. The next plantype is fetched only when none of
            ' the remaining types matches the current one. The loop ends when either the
            ' plantypes or the missing types run out.
            Dim bFound As Boolean = False

            ' SetNameForPT removes the matched key from enumTypes, which invalidates this
            ' enumerator. That is why a fresh enumerator is taken on every pass, and why the
            ' inner loop is left right after a match instead of calling MoveNext again.
            Try
                'get a new enumerator 
                oCondensedEnum = enumTypes.GetEnumerator()

                Do While (oCondensedEnum.MoveNext)
                    'process the entry oStueliEntry with the type 

                    bFound = SetNameForPT(enumTypes, oStueliEntry, oCondensedEnum.Current.Key)

                    'if this plantype is one of the plantypes we needed
                    If (bFound) Then Exit Do 'from Do While (oCondensedEnum.MoveNext)

                Loop
            Finally
                'you may call the Dispose method of an enumerator if it's available... See MSDN for "Enumerator.Dispose Method"            
                oCondensedEnum.Dispose()
            End Try

            'if no plantype was found, then get next object 
            If Not bFound Then oStueliEntry = CType(oEnumObjListe.GetSingleNext(), DOProjectRoot)

        Loop
    End Sub

#End Region
    ''' <summary>
    ''' extracts the plantype for all existing types
    ''' sets the error sMessage - OK if completeness check was passed
    ''' </summary>
    ''' <param name="sError">error message, unchanged if everything is OK</param>
    ''' <returns>true if the type is existing false if type is not existing</returns>
    Friend Overrides Function DetectCreateResType(ByRef sError As String) As Boolean
        ' Holds every plantype that is still unresolved. LoopToExtractPlantypes removes
        ' entries as it finds them, so whatever is left afterwards was not found.
        Dim data As New Dictionary(Of Integer, StringHolder)

        ' initialization of the dictionary with all mandatory plantypes 
        data.Add(enumConfiguration.PT_LINE, m_oPTForLine)
        data.Add(enumConfiguration.PT_STATION, m_oPTforStation)
        data.Add(enumConfiguration.PT_WORKPLACE, m_oPTforWorkplace)
        data.Add(enumConfiguration.PT_CONTAINER_AREA, m_oPTforContainerArea)
        data.Add(enumConfiguration.PT_LOGICAL_PARTSBIN, m_oPTforLogicalPartBin)
        data.Add(enumConfiguration.PT_PROCESS, m_oPTforBehaviorProcess)
        data.Add(enumConfiguration.PT_WORKER, m_oPTforWorker)
        ' The machine type and the locked-area type are required only when the matching
        ' feature is on.
        If oFeature.IsPMS Then data.Add(enumConfiguration.PT_MACHINE, m_oPTforMachine)
        data.Add(enumConfiguration.PT_TSA, m_oPTforTSA)
        If oFeature.IsNewLockedArea Then data.Add(enumConfiguration.PT_LOCKED_AREA, m_oPTforLockedArea)

        On Error GoTo ERR1
        DetectCreateResType = True

        ' reading of the plant type/attributes plantype/attvalue couple from data
        Dim oBDO_PlantTypeSet As DOProjectRoot
        Dim oEnumOBDCheck As EPIPDCLIENTLib.IEnumBaseDataObject
        oBDO_PlantTypeSet = CType(oBDO_Project.GetAttribute("ergoplantypeset"), DOProjectRoot)
        oEnumOBDCheck = CType(oBDO_PlantTypeSet.GetChildren("ergoplantype"), EPIPDCLIENTLib.IEnumBaseDataObject)

        ' When the plantype set has no children, nothing is checked and the result stays True.
        If Not oEnumOBDCheck Is Nothing Then
            ' loop to extract the plantypes and decide if they fit on the part list
            LoopToExtractPlantypes(oEnumOBDCheck, data)
            ' These four types are optional: missing ones are dropped silently. The exception
            ' is when the feature or Viale version tested in a branch makes the type
            ' mandatory; then sError is set and False returned.
            If data.Count > 0 Then
                'remove startconfig types for logical bins
                If data.ContainsKey(enumConfiguration.PT_LOGICAL_PARTSBIN) Then
                    data.Remove(enumConfiguration.PT_LOGICAL_PARTSBIN)
                    If oFeature.IsFeatureSet(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS) Then
                        sError = TT("Problems with logical parts bins:") & _
                            vbCrLf & TT("The type for logical parts bins is not configured correctly!")
                        Return False
                    End If
                End If
                'remove startconfig types for processes
                If data.ContainsKey(enumConfiguration.PT_PROCESS) Then
                    data.Remove(enumConfiguration.PT_PROCESS)
                    If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
                        sError = TT("Problems with behavior processes:") & _
                            vbCrLf & TT("The type for behavior processes is not configured correctly!")
                        Return False
                    End If
                End If
                'remove startconfig types for homebases
                If data.ContainsKey(enumConfiguration.PT_WORKER) Then
                    data.Remove(enumConfiguration.PT_WORKER)
                    If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
                        sError = TT("Problems with workers:") & _
                            vbCrLf & TT("The type for workers is not configured correctly!")
                        Return False
                    End If
                End If

                If oFeature.IsPMS Then
                    'remove startconfig for machine
                    If data.ContainsKey(enumConfiguration.PT_MACHINE) Then
                        data.Remove(enumConfiguration.PT_MACHINE)
                        If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
                            sError = TT("Problems with machine:") & _
                                vbCrLf & TT("The type for machine is not configured correctly!")
                            Return False
                        End If
                    End If
                End If
                ' Any type still left is mandatory. Only the first one is reported; a missing
                ' station type, for example, gives "Problems with Station:".
                Dim enumData As Dictionary(Of Integer, StringHolder).Enumerator
                enumData = data.GetEnumerator
                While enumData.MoveNext
                    sError = gFPrint(TT("Problems with %1:"), enumData.Current.Value.sTraceName) & vbCrLf & _
                        gFPrint(TT("The type for %1 is not configured correctly!"), enumData.Current.Value.sTraceName)
                    Return False
                End While
                enumData.Dispose()
            End If
        End If

        Exit Function
ERR1:
        ' Any error raised on the way ends here. It is reported and False is returned; sError
        ' is left as it was.
        If Err.Number <> 0 Then
            gReportError(gFPrint("CE5_Client::DetectCreateResType") & Err.Source, Err.Number, Err.Description, False, 16, "")
            Return False
        End If
    End Function

    ''' <summary>
    ''' loads the data for current project
    ''' </summary>
    ''' <returns>true on success false if error occurs</returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadProjectData(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
        Return m_oLoad.LoadProjectData()
    End Function

    ''' <summary>
    ''' loads the list of stations
    ''' </summary>
    ''' <param name="bOnlyTheFirst">only the first station to save time!</param>
    ''' <returns>true on success false if error occurs</returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
        Return m_oLoad.LoadStations(bOnlyTheFirst)
    End Function

    ''' <summary>
    ''' Update the workplaces with changed process times
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateWPWithChangedProcTimes() As Boolean
        Return m_oLoad.UpdateWPWithChangedProcTimes()
    End Function

    ''' <summary>
    ''' Releases the locks taken while loading and editing. The result is False if any unlock
    ''' failed at the first try, even when the retry that follows succeeds. The final unlocks of
    ''' line, concept, graph and plan do not affect the result.
    ''' </summary>
    Public Overrides Function UnlockAllObjects(ByRef bSaveAs As Boolean) As Boolean

        Dim oContaArea As DOProjectRoot
        Dim oLinkObject As EPIPDCLIENTLib.IEnumBaseDataObject, oEnumOBDCheck As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oPartBinList As IEPEnumBaseDataObject
        Dim oCNX As DOProjectRoot
        Dim oChildCNX As DOProjectRoot
        Dim oPartBin As DOProjectRoot
        Dim oShelf As CD_Shelf
        Dim oModelNode As DOProjectRoot
        Dim eztEnumerator As IEPEnumBaseDataObject
        Dim oChildAtt As DOProjectRoot
        Dim oBdoParentNode As DOProjectRoot
        Dim oAttribute As DOProjectRoot
        Dim oBdoNewChildNode As DOProjectRoot
        Dim oTSANode As DOProjectRoot
        Dim oEzTollChildNode As DOProjectRoot
        Dim oEzLogRelNode As DOProjectRoot
        Dim bRtn As Boolean = True

        ' For a new balancing none of the loops below run. Only the line and the concept are
        ' unlocked, plus the graph and the plan unless saving as.
        If Not oCDAta.IsNewBalancing Then

            ' To prevent leaving objects locked upon cancel
            For Each oProdVariant As CD_ProductVariant In oCDataMan.GetDataBackup.colProductVariant
                ' Processes are taken from the backup made at load time. The nodes locked then
                ' are released even if the current data has changed since.
                For Each oProc As CD_Process In oProdVariant.collProcessGraph
                    ' With bSaveAs the process node, its first processes and their workplaces
                    ' are not unlocked here. Only the workplace relation and, for Viale
                    ' version 301, the TSA are handled.
                    If Not bSaveAs Then
                        ' oBdoParentNode is set only here and reused in the second Not bSaveAs
                        ' block below. Both blocks test the same condition.
                        oBdoParentNode = oQueryMachine.GetObjectById(oProc.sOIDReal)

                        oLinkObject = oBdoParentNode.GetChildren("proc_firstprocesses_prod")
                        If Not oLinkObject Is Nothing Then

                            Dim oChildProcess As DOProjectRoot = oLinkObject.GetSingleNext
                            Do While Not oChildProcess Is Nothing

                                oAttribute = oChildProcess.GetAttribute("relationobject2")
                                'get all workplaces -> reverse children
                                oEnumOBDCheck = oAttribute.GetChildren("plant_provides_prod_reverse")
                                If Not oEnumOBDCheck Is Nothing Then
                                    Dim oBdoWp As DOProjectRoot = oEnumOBDCheck.GetSingleNext
                                    Do While IsSomethingBDO(oBdoWp)
                                        ' A failed unlock is tried once more with the same
                                        ' mode. The first failure already makes the result
                                        ' False, whatever the retry does.
                                        If Not UnlockObject(oBdoWp, LM_CHANGE) Then
                                            UnlockObject(oBdoWp, LM_CHANGE)
                                            bRtn = False
                                        End If
                                        oBdoWp = oEnumOBDCheck.GetSingleNext
                                    Loop
                                End If

                                If Not UnlockObject(oChildProcess, LM_CHANGE) Then
                                    UnlockObject(oChildProcess, LM_CHANGE)
                                    bRtn = False
                                End If
                                oChildProcess = oLinkObject.GetSingleNext
                            Loop
                        End If
                    End If

                    ' Workplace relations are unlocked in both modes.
                    If Not oProc.oWorkplaceRelation Is Nothing Then
                        oProc.oWorkplaceRelation.oServerRepresentation.UnlockRelation()
                    End If

                    If Not bSaveAs Then
                        ' The process node is released with LM_CHANGE or LM_READ, following
                        ' bLockProcesses.
                        If oGlobalSettings.bLockProcesses Then
                            If Not UnlockObject(oBdoParentNode, LM_CHANGE) Then
                                UnlockObject(oBdoParentNode, LM_CHANGE)
                                bRtn = False
                            End If
                        Else
                            If Not UnlockObject(oBdoParentNode, LM_READ) Then
                                UnlockObject(oBdoParentNode, LM_READ)
                                bRtn = False
                            End If
                        End If
                    End If

                    ' TSA nodes are unlocked only for Viale version 301. That result is not
                    ' checked.
                    If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
                        If Not oCDataMan.IsTempID(oProc.oTSA.sOIDReal) Then
                            oTSANode = m_oQueryMachine.GetObjectById(oProc.oTSA.sOIDReal)
                            UnlockObject(oTSANode, LM_WRITE)
                        End If
                    End If
                Next
            Next
            ' Get the root of the Station and unlock it
            For Each oStation As CD_Station In oCDAta.oLine.collStations

                'unlock all stations which are not temporary
                If Not oCDataMan.IsTempID(oStation.sOIDReal()) Then

                    ' Stations and workplaces with a temporary ID are not looked up on the
                    ' server; only server OIDs are unlocked.
                    oBdoNewChildNode = oQueryMachine.GetObjectById(oStation.sOIDReal())
                    If Not UnlockObject(oBdoNewChildNode, LM_WRITE_ALL) Then
                        UnlockObject(oBdoNewChildNode, LM_WRITE_ALL)
                        bRtn = False
                    End If

                    'unlock all cached workplaces
                    For Each oWp As CD_Workplace In oStation.collWorkPlace
                        If Not oCDataMan.IsTempID(oStation.sOIDReal()) Then
                            If Not oCDataMan.IsTempID(oWp.sOIDReal()) Then
                                oBdoNewChildNode = oQueryMachine.GetObjectById(oWp.sOIDReal())
                                If Not UnlockObject(oBdoNewChildNode, LM_WRITE_ALL) Then
                                    UnlockObject(oBdoNewChildNode, LM_WRITE_ALL)
                                    bRtn = False
                                End If
                            End If
                        End If

                        ' Workers are unlocked only for Viale version 301. Their results are
                        ' not checked.
                        If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
                            For Each oBu As CD_WorkingUnit In oWp.collWorkers
                                If Not oCDataMan.IsTempID(oBu.sOIDReal()) Then
                                    oEzTollChildNode = m_oQueryMachine.GetObjectById(oBu.sOIDReal())
                                    UnlockObject(oEzTollChildNode, LM_WRITE_ALL)
                                End If
                            Next
                        End If
                    Next
                End If

                ' Both sides and their outside corners are walked the same way. Shelves are
                ' unlocked with LM_WRITE_ALL, visible containers and locked areas with
                ' LM_WRITE, and logical-parts-bin relations with LM_CHANGE.
                For Each oRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).collMatRelation

                    If oRel.bIsShelf Then
                        oShelf = oRel.oShelf

                        If Not oShelf Is Nothing Then
                            If Not oCDataMan.IsTempID(oShelf.sOIDReal) Then
                                oModelNode = oQueryMachine.GetObjectById(oShelf.sOIDReal)

                                ' unlock shelf
                                If IsSomethingBDO(oModelNode) Then
                                    If Not UnlockObject(oModelNode, LM_WRITE_ALL) Then
                                        UnlockObject(oModelNode, LM_WRITE_ALL)
                                        bRtn = False
                                    End If
                                End If

                            End If
                        End If

                    ElseIf oRel.bIsContainer() And oRel.bIsVisibleInContainerArea AndAlso Not (oRel.collGraphicRelationOIDs Is Nothing) Then
                        ' This check is required, when , adding contatiners in materia plaining, 
                        'when pv modul is turned on the xvlavoffset values are calucated ,which 
                        'are used to get the connection points,whereas when pv is turned off ,
                        'the connection points are correct so datamanagmeent is returnig 
                        'without updating values, //to fix this scenario,here this check is
                        'done

                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs

                            If Not oCDataMan.IsTempID(gi.sOID) Then
                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)
                                If Not oModelNode Is Nothing Then
                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If
                                End If

                                '-> new locking concept for logical parts bins in material area
                                If oRel.bHasLogisticData Or Not oRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then

                                    ' The relation to the logical parts bin is unlocked only
                                    ' when its OID is set. It must also have logistic data or
                                    ' not have been placed on the fixed-area tab.
                                    If IsSomething(gi.sOIDLogicalPBtoPB) Then
                                        'unlock relations
                                        oEzLogRelNode = oQueryMachine.GetObjectById(gi.sOIDLogicalPBtoPB)
                                        If Not oEzLogRelNode Is Nothing Then
                                            If Not UnlockObject(oEzLogRelNode, LM_CHANGE) Then
                                                UnlockObject(oEzLogRelNode, LM_CHANGE)
                                                bRtn = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    ElseIf oRel.bIsLockedArea Then
                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs
                            If Not oCDataMan.IsTempID(gi.sOID) Then
                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)
                                If Not oModelNode Is Nothing Then
                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If
                                End If
                            End If
                        Next
                    End If

                Next

                ''''''''''''Unlocking of outsidecorner -left
                For Each oRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation

                    If oRel.bIsShelf Then
                        oShelf = oRel.oShelf

                        If Not oShelf Is Nothing Then
                            If Not oCDataMan.IsTempID(oShelf.sOIDReal) Then
                                oModelNode = oQueryMachine.GetObjectById(oShelf.sOIDReal)

                                ' unlock shelf
                                If IsSomethingBDO(oModelNode) Then
                                    If Not UnlockObject(oModelNode, LM_WRITE_ALL) Then
                                        UnlockObject(oModelNode, LM_WRITE_ALL)
                                        bRtn = False
                                    End If
                                End If

                            End If

                        End If

                    ElseIf oRel.bIsContainer() And oRel.bIsVisibleInContainerArea AndAlso Not (oRel.collGraphicRelationOIDs Is Nothing) Then
                        ' This check is required, when , adding contatiners in materia plaining, when pv modul is turned on the xvlavoffset values are calucated ,
                        'which are used to get the connection points,whereas when pv is turned off ,the connection points are correct so datamanagmeent is returnig
                        'without updating values, //to fix this scenario,here this check is done
                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs

                            If Not oCDataMan.IsTempID(gi.sOID) Then
                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)
                                If Not oModelNode Is Nothing Then
                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If

                                End If

                                '-> new locking concept for logical parts bins in material area
                                If oRel.bHasLogisticData Or Not oRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then

                                    If IsSomething(gi.sOIDLogicalPBtoPB) Then
                                        'unlock relations
                                        oEzLogRelNode = oQueryMachine.GetObjectById(gi.sOIDLogicalPBtoPB)
                                        If Not oEzLogRelNode Is Nothing Then
                                            If Not UnlockObject(oEzLogRelNode, LM_CHANGE) Then
                                                UnlockObject(oEzLogRelNode, LM_CHANGE)
                                                bRtn = False
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        Next
                    End If
                Next

                ' Next come the area's own child nodes on the server. Containers and logical
                ' parts bins are unlocked with LM_WRITE. Shelves get LM_WRITE_ALL, and each
                ' part bin in them gets LM_WRITE.
                If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal()) Then
                    'container area lock mode
                    oContaArea = oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal())

                    eztEnumerator = CType(oContaArea.GetChildren("nodes"), IEPEnumBaseDataObject)

                    If Not eztEnumerator Is Nothing Then

                        oChildCNX = CType(eztEnumerator.GetSingleNext, DOProjectRoot)

                        Do While IsSomethingBDO(oChildCNX)
                            oChildAtt = CType(oChildCNX.GetAttribute("relationobject2"), DOProjectRoot)

                            If gIsTypeOk(oChildAtt, enumConfiguration.PT_CONTAINER, True) Or _
                                gIsTypeOk(oChildAtt, enumConfiguration.PT_LOGICAL_PARTSBIN, True) Then
                                If Not UnlockObject(oChildAtt, LM_WRITE) Then
                                    UnlockObject(oChildAtt, LM_WRITE)
                                    bRtn = False
                                End If
                            ElseIf gIsTypeOk(oChildAtt, enumConfiguration.PT_SHELF, True) Then
                                If Not UnlockObject(oChildAtt, LM_WRITE_ALL) Then
                                    UnlockObject(oChildAtt, LM_WRITE_ALL)
                                    bRtn = False
                                End If

                                oPartBinList = CType(oChildAtt.GetChildren("nodes"), IEPEnumBaseDataObject)

                                If Not oPartBinList Is Nothing Then

                                    oCNX = oPartBinList.GetSingleNext
                                    Do While IsSomethingBDO(oCNX)

                                        oPartBin = oCNX.GetAttribute("relationobject2")

                                        If Not UnlockObject(oPartBin, LM_WRITE) Then
                                            UnlockObject(oPartBin, LM_WRITE)
                                            bRtn = False
                                        End If
                                        oCNX = oPartBinList.GetSingleNext
                                    Loop
                                End If
                            End If
                            oChildCNX = eztEnumerator.GetSingleNext
                        Loop
                    End If
                End If
                ' The material area itself is unlocked last, after everything inside it.
                If IsSomething(oStation.oContainerArea(enumSide.S_LEFT)) Then
                    If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal()) Then
                        'container area lock mode
                        oContaArea = oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal())
                        If IsSomething(oContaArea) Then
                            If Not UnlockObject(oContaArea, LM_WRITE_ALL) Then
                                UnlockObject(oContaArea, LM_WRITE_ALL)
                                bRtn = False
                            End If
                        End If
                    End If
                End If

                'right side
                'unlock all contained material and material area (graphic only.)
                For Each oRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                    If oRel.bIsShelf Then
                        oShelf = oRel.oShelf
                        If Not oShelf Is Nothing Then
                            If Not oCDataMan.IsTempID(oShelf.sOIDReal) Then
                                oModelNode = oQueryMachine.GetObjectById(oShelf.sOIDReal)

                                ' unlock shelf
                                If IsSomethingBDO(oModelNode) Then
                                    If Not UnlockObject(oModelNode, LM_WRITE_ALL) Then
                                        UnlockObject(oModelNode, LM_WRITE_ALL)
                                        bRtn = False
                                    End If
                                End If
                            End If
                        End If

                    ElseIf oRel.bIsContainer() And oRel.bIsVisibleInContainerArea And Not (oRel.collGraphicRelationOIDs Is Nothing) Then
                        ' This check is required, when , adding contatiners in materia plaining, when pv modul is turned on the xvlavoffset values are calucated , which are used to get the connection points,whereas when pv is turned off ,the connection points are correct so datamanagmeent is returnig without updating values, //to fix this scenario,here this check is done

                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs

                            If Not oCDataMan.IsTempID(gi.sOID) Then

                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)

                                If Not oModelNode Is Nothing Then

                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If

                                End If

                                '-> new locking concept for logical parts bins in material area
                                If oRel.bHasLogisticData Or Not oRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then

                                    If IsSomething(gi.sOIDLogicalPBtoPB) Then
                                        'unlock relations
                                        oEzLogRelNode = oQueryMachine.GetObjectById(gi.sOIDLogicalPBtoPB)
                                        If Not oEzLogRelNode Is Nothing Then
                                            If Not UnlockObject(oEzLogRelNode, LM_CHANGE) Then
                                                UnlockObject(oEzLogRelNode, LM_CHANGE)
                                                bRtn = False
                                            End If
                                        End If

                                    End If
                                End If

                            End If
                        Next
                    ElseIf oRel.bIsLockedArea Then
                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs
                            If Not oCDataMan.IsTempID(gi.sOID) Then
                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)
                                If Not oModelNode Is Nothing Then
                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If
                                End If
                            End If
                        Next
                    End If

                Next

                ''''''''''''Unlocking of outsidecorner -right
                For Each oRel As CD_MaterialRelation In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                    If oRel.bIsShelf Then
                        oShelf = oRel.oShelf
                        If Not oShelf Is Nothing Then
                            If Not oCDataMan.IsTempID(oShelf.sOIDReal) Then
                                oModelNode = oQueryMachine.GetObjectById(oShelf.sOIDReal)

                                ' unlock shelf
                                If IsSomethingBDO(oModelNode) Then
                                    If Not UnlockObject(oModelNode, LM_WRITE_ALL) Then
                                        UnlockObject(oModelNode, LM_WRITE_ALL)
                                        bRtn = False
                                    End If
                                End If
                            End If
                        End If

                    ElseIf oRel.bIsContainer() And oRel.bIsVisibleInContainerArea And Not (oRel.collGraphicRelationOIDs Is Nothing) Then
                        ' This check is required, when , adding contatiners in materia plaining, when pv modul is turned on the xvlavoffset values are calucated , which are used to get the connection points,whereas when pv is turned off ,the connection points are correct so datamanagmeent is returnig without updating values, //to fix this scenario,here this check is done

                        For Each gi As CD_GraphicInfo In oRel.collGraphicRelationOIDs

                            If Not oCDataMan.IsTempID(gi.sOID) Then

                                oModelNode = oQueryMachine.GetObjectById(gi.sOID)

                                If Not oModelNode Is Nothing Then

                                    'UnLOCK MATERIAL
                                    If Not UnlockObject(oModelNode, LM_WRITE) Then
                                        UnlockObject(oModelNode, LM_WRITE)
                                        bRtn = False
                                    End If

                                End If
                                '-> new locking concept for logical parts bins in material area
                                If oRel.bHasLogisticData Or Not oRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then

                                    If IsSomething(gi.sOIDLogicalPBtoPB) Then
                                        'unlock relations
                                        oEzLogRelNode = oQueryMachine.GetObjectById(gi.sOIDLogicalPBtoPB)
                                        If Not oEzLogRelNode Is Nothing Then
                                            If Not UnlockObject(oEzLogRelNode, LM_CHANGE) Then
                                                UnlockObject(oEzLogRelNode, LM_CHANGE)
                                                bRtn = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next


                If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal()) Then
                    'container area lock mode
                    oContaArea = oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal())

                    eztEnumerator = CType(oContaArea.GetChildren("nodes"), IEPEnumBaseDataObject)

                    If Not eztEnumerator Is Nothing Then

                        oChildCNX = CType(eztEnumerator.GetSingleNext, DOProjectRoot)

                        Do While IsSomethingBDO(oChildCNX)
                            oChildAtt = CType(oChildCNX.GetAttribute("relationobject2"), DOProjectRoot)

                            If gIsTypeOk(oChildAtt, enumConfiguration.PT_CONTAINER, True) Or _
                                gIsTypeOk(oChildAtt, enumConfiguration.PT_LOGICAL_PARTSBIN, True) Then
                                If Not UnlockObject(oChildAtt, LM_WRITE) Then
                                    UnlockObject(oChildAtt, LM_WRITE)
                                    bRtn = False
                                End If
                            ElseIf gIsTypeOk(oChildAtt, enumConfiguration.PT_SHELF, True) Then
                                If Not UnlockObject(oChildAtt, LM_WRITE_ALL) Then
                                    UnlockObject(oChildAtt, LM_WRITE_ALL)
                                    bRtn = False
                                End If

                                oPartBinList = CType(oChildAtt.GetChildren("nodes"), IEPEnumBaseDataObject)

                                If Not oPartBinList Is Nothing Then

                                    oCNX = oPartBinList.GetSingleNext
                                    Do While IsSomethingBDO(oCNX)

                                        oPartBin = oCNX.GetAttribute("relationobject2")

                                        If Not UnlockObject(oPartBin, LM_WRITE) Then
                                            UnlockObject(oPartBin, LM_WRITE)
                                            bRtn = False
                                        End If
                                        oCNX = oPartBinList.GetSingleNext
                                    Loop
                                End If
                            End If
                            oChildCNX = eztEnumerator.GetSingleNext
                        Loop
                    End If
                End If
                If IsSomething(oStation.oContainerArea(enumSide.S_RIGHT)) Then
                    If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal()) Then
                        'container area lock mode
                        oContaArea = oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal())
                        If IsSomething(oContaArea) Then
                            If Not UnlockObject(oContaArea, LM_WRITE_ALL) Then
                                UnlockObject(oContaArea, LM_WRITE_ALL)
                                bRtn = False
                            End If
                        End If
                    End If
                End If
            Next

            ' Deleted stations and their workplaces are unlocked only when saving as.
            If bSaveAs Then
                For Each oStation As CD_Station In oCDAta.oLine.collDeletedStations
                    If Not oCDataMan.IsTempID(oStation.sOIDReal()) Then
                        oBdoNewChildNode = oQueryMachine.GetObjectById(oStation.sOIDReal())
                        ' Here a failed unlock of a deleted station is not retried, but it
                        ' still makes the result False.
                        If Not UnlockObject(oBdoNewChildNode, LM_WRITE_ALL) Then bRtn = False
                    End If

                    'unlock all cached workplaces
                    For Each oWp As CD_Workplace In oStation.collWorkPlace
                        If Not oCDataMan.IsTempID(oStation.sOIDReal()) AndAlso Not oCDataMan.IsTempID(oWp.sOIDReal()) Then
                            oBdoNewChildNode = oQueryMachine.GetObjectById(oWp.sOIDReal())
                            If Not UnlockObject(oBdoNewChildNode, LM_WRITE_ALL) Then
                                UnlockObject(oBdoNewChildNode, LM_WRITE_ALL)
                                bRtn = False
                            End If
                        End If
                    Next
                Next
            End If

        End If

        ' These results are not checked and do not change the return value.
        UnlockObject(m_oBDO_Line, LM_WRITE_ALL)
        UnlockObject(m_oBDO_ManuConcept, LM_WRITE)
        ' With bSaveAs the process graph and plan are not unlocked here.
        If Not bSaveAs Then
            UnlockObject(m_oBDO_ProcGraph, LM_READ)
            UnlockObject(m_oBDO_Proc, LM_READ)
        End If

        Return bRtn
    End Function

    ''' <summary>
    ''' Sets the property filters if filtered projects are used 
    ''' </summary>
    ''' <param name="sArg">Argument which should be checked for filters</param>
    ''' <param name="sAttrib">Attribute name which should be checked for filters</param>
    ''' <param name="bIsDate">true if a date should be saved as Filter</param>
    ''' <returns>true if filters set; false if no filters are set</returns>
    ''' <remarks></remarks>
    Private Function lSetProjectFiltersSub(ByVal sArg As String, ByVal sAttrib As String, _
                                    Optional ByRef bIsDate As Boolean = False, Optional ByRef bIsCalcModel As Boolean = False) As Boolean
        ' oCCallStack entries come in pairs: Add at the start, RemoveLast before leaving.
        oCCallStack.Add("CE5_Client::lSetProjectFiltersSub")
        Dim sRet As String
        lSetProjectFiltersSub = False

        ' The filter value comes from the command-line parameter named by sArg.
        sRet = oCApp.GetCmdLineParameter(sArg)

        ' if no filter are set and profile switch reset should take place
        m_oBDO_Project.SetAttribute(sAttrib, sRet)

        ' Returns True only when CheckFilterIsSet accepts the value.
        If oCDAta.CheckFilterIsSet(sRet) Then
            lSetProjectFiltersSub = True
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' function which unlocks an object in E5.
    ''' </summary>
    ''' <param name="bdoObject">the object to be unlocked</param>
    ''' <param name="eLockMode">the lockmode</param>
    ''' <returns>true if successfull false if error occured</returns>
    ''' <remarks></remarks>
    Friend Overrides Function UnlockObject(ByRef bdoObject As DOProjectRoot, ByRef eLockMode As EPIPDCLIENTLib.EPLockMode) As Boolean
        Dim oLockEntity As IEPLockObject

        ' Returns False on any error. The two server codes tested below only reach gDebugStop;
        ' every other error goes to gReportError. Unlocking an object that is not locked
        ' therefore also gives False.
        UnlockObject = True

        On Error GoTo 1
        ' The cast throws when the object does not implement IEPLockObject. That error also
        ' lands in the handler and gives False.
        oLockEntity = CType(bdoObject, IEPLockObject)
        oLockEntity.UnlockObject(eLockMode, 0)
        Exit Function
1:
        If Err.Number Then
            UnlockObject = False
            ' Code 2147220985 is Faultcode: The server has returned soap:Option when trying to unlock objects via SOAP.
            If Err.Number = -2147220985 Then
                gDebugStop("Unlock geht nicht!")
                ' Code 2147219449 is faultstring: Server-Sicherheit: Objekt ist nicht gesperrt
            ElseIf Err.Number = -2147219449 Then
                gDebugStop("Objekt ist nicht gesperrt, Unlock nicht moeglich")
            Else
                gReportError("CE5_Client::UnlockObject", Err.Number, Err.Description, False, 16, "")
            End If
        End If

    End Function

    ''' <summary>
    ''' sperrt ein e5 Objekt
    ''' </summary>
    ''' <param name="oBDOObject">the object to be locked</param>
    ''' <param name="eLockMode">the lockmode</param>
    ''' <param name="bAskToContinue">indicates if the user should be asked to retry the lock</param>
    ''' <returns>true on success false if error occurs</returns>
    ''' <remarks></remarks>
    Friend Overrides Function LockObject(ByRef oBDOObject As DOProjectRoot, ByRef eLockMode As EPIPDCLIENTLib.EPLockMode, _
                                         Optional ByRef bAskToContinue As Boolean = True) As Boolean
        ' Any exception from the lock attempt is reported here and becomes False, so callers
        ' only need to test the result.
        Try
            LockObject = LockObject_New(oBDOObject, eLockMode, bAskToContinue)
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
            LockObject = False
        End Try
    End Function


    Friend Function LockObject_New(ByRef oBDOObject As DOProjectRoot, _
             ByRef eLockMode As EPIPDCLIENTLib.EPLockMode, Optional ByRef bAskToContinue As Boolean = True) As Boolean
        ' This is a Static local in an instance method, so it is kept per client instance
        ' across calls. It is set only when the user answers Ignore, and from then on no lock
        ' conflict is shown again.
        Static bAlreadyAskedForContinue As Boolean

        ' Ignore also clears m_bLockObjects. From then on no lock is requested at all and
        ' every call reports success.
        If m_bLockObjects Then
            Dim oLock As IEPLockObject
            Dim eLockInfo As EPLockInfo
            Dim sMsg As String
            Dim nRetVal As Short

            oLock = CType(oBDOObject, IEPLockObject)
TryAgain:
            ' Retry jumps back here and asks the server again with the same mode.
            eLockInfo = oLock.LockObjectEx(eLockMode)

            ' If eLockInfo.lLockMode = 0 then, a lock is done successfully, otherwise the lockinfo will give you the user name and the machine name of the person who did lock the object
            If bAskToContinue And Not bAlreadyAskedForContinue Then
                If eLockInfo.lLockMode <> 0 Then
                    sMsg = gFPrint(TT("The object '%1' was already locked by another user."), _
                        oBDOObject.GetAttribute("name"))

                    sMsg = sMsg & vbCrLf & TT("User: ") & eLockInfo.bstrUserName & vbCrLf & _
                        TT("Computer name: ") & eLockInfo.bstrComputerName & vbCrLf & _
                            TT("Date: ") & eLockInfo.bstrLockDate

                    nRetVal = CShort(MsgBox(sMsg, MsgBoxStyle.AbortRetryIgnore _
                                Or MsgBoxStyle.Exclamation _
                                Or MsgBoxStyle.DefaultButton2))

                    ' Ignore opens the data without the lock. Success is returned, but Save
                    ' and Save As are disabled so the unlocked objects are not written.
                    If nRetVal = vbIgnore Then
                        bAlreadyAskedForContinue = True
                        LockObject_New = True
                        m_bSaveIsPossible = False
                        m_bSaveAsIsPossible = False
                        m_bLockObjects = False
                    ElseIf nRetVal = vbRetry Then
                        GoTo TryAgain
                    Else
                        ' Abort, or closing the box, disconnects the client held by oCDataMan
                        ' and returns False. The load routines turn that False into a
                        ' CE_InitAppException.
                        LockObject_New = False
                        oCDataMan.oCE5_Client.Disconnect()
                    End If
                Else
                    LockObject_New = True
                End If
            Else
                LockObject_New = True
            End If
        Else
            LockObject_New = True
        End If

    End Function

#Region "PutEDProcessDescription/SaveModel"

    ''' <summary>
    ''' report all the temporary OIDs
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub lReportTempOIDs()
        Dim oRelPW As CD_RelPWList
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oRelProcPW As CDR_ProcessWorkplace
        ' Shows an empty debug message for every station or workplace that still carries a
        ' temporary ID.
        For Each oStation In oCDAta.oLine.collStations
            If oCDataMan.IsTempID(oStation.sOIDReal()) Then
                gDebugMsgBox("")
            End If
            ' processes
            For Each oWorkplace In oStation.collWorkPlace
                If oCDataMan.IsTempID(oWorkplace.sOIDReal()) Then
                    gDebugMsgBox("")
                End If
                For Each oRelPW In oWorkplace.colRelRWList
                    For Each oRelProcPW In oRelPW.colProcessWorkplace
                        If oRelProcPW.oServerRepresentation.RelationExistsOnServer() Then
                        End If
                    Next oRelProcPW
                Next oRelPW
            Next oWorkplace
        Next oStation
    End Sub

    ''' <summary>
    ''' commits the transaction of the manu concept
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function Commit() As Boolean
        ' Commits everything written within the manufacturing concept's transaction.
        ' SaveProject calls this only after all save steps have passed.
        m_oBDO_ManuConcept.CommitTransaction()
        Return True
    End Function

    ''' <summary>
    ''' rollback the updated information of the manu concept
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function Rollback() As Boolean
        ' Discards the changes of that transaction. Called by Disconnect and by a failed save.
        m_oBDO_ManuConcept.RollbackTransaction()
    End Function
#End Region

    ''' <summary>
    ''' sets the data member manu concept
    ''' </summary>
    ''' <param name="oBDO_Line">reference to the data manager line</param>
    ''' <param name="oBDO_ManuConcept">reference to the data manager manu concept</param>
    ''' <remarks> do not modify except you know what you do! </remarks>
    Public Overrides Sub SetData(ByRef oBDO_Line As DOProjectRoot, ByRef oBDO_ManuConcept As DOProjectRoot)
        ' Replaces the objects that UnlockAllObjects, Commit and Rollback work on. The OID is
        ' read from the new concept, so the concept must not be Nothing.
        m_oBDO_Line = oBDO_Line
        m_oBDO_ManuConcept = oBDO_ManuConcept
        m_sManuConceptOID = oBDO_ManuConcept.GetAttribute("OID")
    End Sub

    ''' <summary>
    ''' Setzt beim Öffnen einer Linie den Projektfilter auf den Wert
    ''' der selektierten Linie
    ''' Sollte aufgerufen werden, NICHT im Konstruktor
    ''' </summary>
    ''' <returns>true if filters have been set false in case of an error</returns>
    ''' <remarks></remarks>
    Public Overrides Function SetProjectFilters() As Boolean

        ' The Do loop runs exactly once, and the function always returns True.
        Do
            oCCallStack.Add("CE5_Client::SetProjectFilters")

            oCDAta.bFilterIsSet = _
                lSetProjectFiltersSub("currentfiltersettings", "activefiltersettings", False, False)

            If oCDAta.bFilterIsSet Then
                MsgBox(TT("Hint: A filter is set. " & _
                    "The Data will be loaded filtered!"), _
                    MsgBoxStyle.Exclamation, TT("Load balancing"))
            End If

            ' that works, because lSetProjectFiltersSub will set name in Project (via Query-Machine)
            oCDAta.IsProjectFilterSettingsNotChanged(False)

            SetProjectFilters = True
            Exit Do
        Loop

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' A non-empty sLineName means Save As under that name. Returns True only after the commit.
    ''' On any failure the transaction is rolled back and oCDAta is replaced by the copy taken
    ''' before saving.
    ''' </summary>
    Friend Overrides Function SaveProject(Optional ByRef sLineName As String = "", Optional ByRef bCopyProcessGraph As Boolean = False) As Boolean
        Dim bIDChanged As Boolean
        Dim oNewData As CD_Data
        Dim msgRet As MsgBoxResult
        Dim ii As Short
        oCApp.SetHourglass(True)

        ' Checked before anything is written: a shelf part without an assigned parts bin
        ' blocks the save.
        If Not oCDAta.CheckForMatRelationsInShelvesWithOutContainer Then
            Dim oDlg As dlgShowConsistencyErrors
            MsgBox(TT("There is at least one part in a shelf that has no parts bin assigned.") & vbCrLf & _
                TT("Check the shelves in the consistency check!") & vbCrLf & TT("Save is not possible."), MsgBoxStyle.Exclamation)
            msgRet = MsgBox(TT("Show consistency check now?"), MsgBoxStyle.YesNo)
            If msgRet = MsgBoxResult.Yes Then

                oDlg = New dlgShowConsistencyErrors()
                oDlg.RefreshList()
                gShowDialog(oDlg)
                oDlg.Close()
            End If
            SaveProject = False
            GoTo End_Label
        End If

        'create a backup copy of all balancing data.
        On Error Resume Next
        ' The clone is the state restored when the save fails after this point.
        oNewData = oCDAta.Clone()
        If Err.Number Then
            gReportError("SaveProject" & ", " & "Clone", Err.Number, Err.Description, False, 16, "")
            oNewData.TearDown()
            oNewData = Nothing
            SaveProject = False
            GoTo End_Label
        End If


        ' From here on every error, and every step returning False, goes to action_canceled.
        On Error GoTo action_canceled
        If Len(sLineName) > 0 Then
            m_eE5Status = enumE5ConnectionStatus.SS_SAVE_AS
        Else
            m_eE5Status = enumE5ConnectionStatus.SS_SAVE
        End If

        ' PrepareForSave runs in both modes; PrepareForSaveAs runs additionally for Save As
        ' and reports back through bIDChanged.
        If m_oSave.PrepareForSave() = False Then
            SaveProject = False
            GoTo action_canceled
        End If

        If m_eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            If m_oSave.PrepareForSaveAs(sLineName, bCopyProcessGraph, bIDChanged) = False Then
                GoTo action_canceled
            End If
        End If

        'save the project
        If m_oSave.SaveProject() = False Then
            GoTo action_canceled
        End If

        ' reset the graphic coordinates....(padded to the right)
        Dim oNewStation As CD_Station
        ' Positions are recalculated after the save. Station and material-area coordinates
        ' start again from 0 and run from left to right.
        For Each oNewStation In oCDAta.oLine.collStations
            oNewStation.CalcPosition(False, 0, False)
            ' zusätzlich noch alle Materialbereichpositionen berechnen, welche absolut sind
            oNewStation.pGeometry.CreateRealCoordinates(Nothing)            'all coordinates are beckonning with 0
            oNewStation.pGeometry.InitTransformationMatrix()

            'material areas -> all real coord must be from left to right so add the width of
            'the station and the corner
            oNewStation.oContainerArea(enumSide.S_LEFT).pGeometry.CreateRealCoordinates(Nothing)
            oNewStation.oContainerArea(enumSide.S_RIGHT).pGeometry.CreateRealCoordinates(Nothing)
        Next

        ' ii marks the step reached and appears in the error report. For example, step 130
        ' means the commit ran but dropping the backup failed.
        ii = 120

        oCApp.ShowProgress(True, 95, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Finishing saving"), -10)


        ' The commit runs only after every save step has passed. The backup copy is dropped
        ' right after it.
        Commit() 'accept the changes

        ii = 130

        oNewData.TearDown()
        oNewData = Nothing

        ii = 140

        ' After Save As, the line, the project resource name and the balancing window title
        ' take the new name.
        If Len(sLineName) > 0 Then
            oCDAta.oLine.sName = sLineName
            oCDAta.oCSettings.oProject.sResName = sLineName
            For Each myForm As Form In oCApp.frmmain.MdiChildren
                If Not (IsNothing(oCV_Balancing)) AndAlso oCV_Balancing.oForm.Name = myForm.Name Then
                    myForm.Text = gFPrint(TT("Balancing [%1]"), Trim(sLineName))
                    Exit For
                End If
            Next myForm
        End If

        '(2)   BANDVERWALTUNG
        ii = 150

        ' Stored after the rename, so the stored data already carries the new name.
        oCDataMan.Store_oCData()

        ii = 160

        ' From here the balancing is no longer new. This changes what UnlockAllObjects
        ' unlocks.
        oCDAta.SetNewBalancing(False)

        ii = 170

        'Return True to indicate that we are saving
        SaveProject = True

        GoTo End_Label

action_canceled:

        ' Errors are reported with the step held in ii.
        If Err.Number Then
            gReportError(gFPrint("CE5_Client::SaveProject Step %1", ii), Err.Number, Err.Description, False, 16, "")
        Else
            If Not bIDChanged Then
                MsgBox(gFPrint(TT("Save could not be not executed!"), "" & vbCrLf))
            End If
        End If

        ii = 180
        ' Rollback discards the partial server changes. Then the current data is torn down and
        ' replaced by the clone, and the views are refreshed with it.
        Rollback()

        oCDAta.TearDown()
        oCDAta = Nothing
        oCDAta = oNewData
        oNewData = Nothing

        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        oCViewController.Update(True)

        ii = 190

        'Return False to indicate that we have not saved
        SaveProject = False
End_Label:

        ' Reached on every path, so the status set at the start is always reset here.
        oCApp.ShowProgress(False, 100, "", 0, 0, "", "", -10)

        m_eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION
    End Function

    Public Overrides Function GetProjectAttribute(ByVal sAttName As String) As String
        GetProjectAttribute = m_oBDO_Project.GetAttribute(sAttName)
    End Function

    Public Overrides Function GetAttributeByObjectID(ByVal sOID As String, ByVal sAttName As String) As String
        Dim oObject As DOProjectRoot

        ' Returns an empty string when the object is not found.
        GetAttributeByObjectID = ""
        oObject = oQueryMachine.GetObjectById(sOID)
        If Not IsNothing(oObject) Then
            GetAttributeByObjectID = oObject.GetAttribute(sAttName)
        End If
    End Function

    ''' <summary>
    ''' load the project
    ''' </summary>
    ''' <returns>true on success false if error occurs</returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadProject() As Boolean
        Dim ii As Integer
        ' Every load step that returns False jumps to ERR1. Errors are rethrown, so False
        ' comes only from a step that failed without raising an error.
        LoadProject = True
        On Error GoTo ERR1

        oCApp.ShowProgress(True, 0, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Project Data"), -10)
        ' If setting the filters fails, nothing is loaded; the function falls through to ERR1
        ' and returns False.
        If SetProjectFilters() = False Then

        Else
            oCApp.ShowProgress(True, 10, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Balancing"), -10)
            ' Order of the steps: concept, product variants (model mix only), processes,
            ' process graph, stations, assignments, shelves, TSA relations. The progress value
            ' shows which step runs.
            If m_oLoad.LoadManufacturingConcept() = False Then GoTo ERR1

            If oFeature.IsFeatureSet(enumFeature.F_MODELMIX) Then
                oCApp.ShowProgress(True, 15, TT("Load progress"), 0, 100, _
                            TT("Loading Data"), TT("Load product variants"), -10)
                If m_oLoad.LoadProductVariants() = False Then GoTo ERR1
            End If

            oCApp.ShowProgress(True, 20, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Processes"), -10)
            If m_oLoad.LoadProcesses() = False Then GoTo ERR1

            oCApp.ShowProgress(True, 40, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Process Graph"), -10)
            If m_oLoad.LoadProcessGraph(Nothing) = False Then GoTo ERR1

            oCApp.ShowProgress(True, 60, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Stations"), -10)
            If m_oLoad.LoadStations(False) = False Then GoTo ERR1

            oCApp.ShowProgress(True, 70, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading Assignments"), -10)
            If m_oLoad.LoadWorkplaceAssignment() = False Then GoTo ERR1
            If oFeature.IsFeatureSet(enumFeature.F_SHELVES) Then
                oCApp.ShowProgress(True, 80, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading shelves"), -10)
                ' The result of loading shelves is not checked.
                m_oLoad.LoadShelves()
            End If

            oCApp.ShowProgress(True, 90, TT("Load progress"), 0, 100, TT("Loading Data"), TT("Loading TSA relations"), -10)
            If m_oLoad.LoadTSARelations() = False Then GoTo ERR1

            ' The standard process library is filled on a background thread started just
            ' below. A Thread can be started only once, so this runs once per client instance.
            ' IsStdProcessLibLoaded reports when the thread has finished.
            ii = 100
            oCApp.ShowProgress(True, 95, TT("Load progress"), 0, 100, TT("Data are initialized"), TT("Initialize Data"), -10)

            ' new thread should cover this point
            m_loadStdProcessLibThread.Start()

            ii = 105

            m_oLoad.InitAfterLoad(Nothing)

            ' PMS lines may have stations with different workplace counts; for all other lines
            ' a mismatch stops the load.
            If Not oFeature.IsPMS Then
                CheckNumberOfWorkplacesIsConstant()
            End If

            ii = 107

            ' The backup is stored after InitAfterLoad, so it holds the initialized data.
            ' InitAfterLoadAndBackupIsStored runs only after that.
            oCDataMan.Store_oCData()

            m_oLoad.InitAfterLoadAndBackupIsStored()

            ii = 108

            ii = 110

            ' Update the workplaces with changed process times
            If oCDAta.colWPWithChangedProcessTimes.Count > 0 _
                Or (oCDAta.bProcessGraphHasChanged And Not oCDAta.IsNewBalancing) Then
                ' Changed process times, or a changed process graph in a balancing that is not
                ' new, trigger an update of the affected workplaces.
                MsgBox(TT("Some process times have been changed in Process Engineer.") & vbCrLf & _
                    TT("The affected workplaces will be adopted automatically."))
                m_oLoad.UpdateWPWithChangedProcTimes()
            End If

            ii = 120

            oCDAta.CalcWalkways()

            ii = 130

            oCApp.ShowProgress(False, 100, "", 0, 0, "", "", 100)

            Exit Function
        End If
ERR1:
        If Err.Number Then
            ' An ApplicationException is rethrown as it is, so its text reaches the user, for
            ' example the workplace count message. Any other error is wrapped together with
            ' the step in ii.
            If Err.GetException Is Nothing OrElse Not TypeOf (Err.GetException) Is ApplicationException Then
                Throw New Exception("Step in LoadProject(): " & ii.ToString, Err.GetException)
            Else
                Throw Err.GetException
            End If
        End If
        LoadProject = False
    End Function

#Region "Entry errors"

    ''' <summary>
    ''' Clients should not change the number of workplaces within their stations, if not restricted on client site, like in Viale
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckNumberOfWorkplacesIsConstant()
        Dim Wpcount As Integer = 0
        Dim oNewStation As CD_Station
        Dim sError As String

        If oCDAta.oLine.collStations.Count > 0 Then

            ' The first station sets the expected count; the collection index starts at 1. For
            ' example, stations with 2, 2 and 3 workplaces fail at the third station.
            oNewStation = oCDAta.oLine.collStations(1)
            Wpcount = oNewStation.collWorkPlace.Count

            For Each oNewStation In oCDAta.oLine.collStations

                If Not (Wpcount = oNewStation.collWorkPlace.Count()) Then
                    sError = TT("The number of workplaces in the stations of the line is not constant")
                    ' An ApplicationException, so LoadProject passes this message on without
                    ' wrapping it.
                    Throw New ApplicationException(sError)
                End If

            Next
        End If
    End Sub

#End Region


    ''' <summary>
    ''' update the project
    ''' </summary>
    ''' <param name="oNewData">the new data CL</param>
    ''' <param name="collNewProcs">collects the processes which are new in the updated data</param>
    ''' <returns>true on success false if a load step failed</returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateProject(ByRef oNewData As CD_Data, ByRef collNewProcs As CD_ProcessColl) As Boolean
        Dim nStep As Short
        Dim oOldProc As CD_Process
        Dim bFound As Boolean
        Dim collChangedProcs As Collection
        Dim collChangedOIDs As Collection
        Dim collSameProcs As Collection
        Dim oProc As CD_Process
        Dim oNewRel As CDR_Process
        Dim oNewVariant As CD_ProductVariant
        Dim oOldRel As CDR_Process
        Dim oOldVariant As CD_ProductVariant
        Dim oClonedProc As CD_Process

        Try
            oIPDClient.SetCSOCInvalid(m_lClientID)

            collChangedProcs = New Collection
            collChangedOIDs = New Collection
            collSameProcs = New Collection

            nStep = 1
            For Each oOldVariant In oNewData.colProductVariant
                ' Fills oNewData with the processes currently on the server. Any False aborts
                ' the update with False.
                If Not m_oLoad.GetAllProcesses(oNewData, oOldVariant) Then Return False
            Next

            ' take over the standard processes of the current data
            For Each oNewVariant In oNewData.colProductVariant
                ' Variants are matched by sOID, so every variant in oNewData must also exist
                ' in oCDAta.
                oOldVariant = oCDAta.colProductVariant(oNewVariant.sOID)
                For Each oOldProc In oOldVariant.collProcessGraph
                    ' Standard processes of the current data are cloned into oNewData.
                    If oOldProc.bIsStandardProcess Then
                        oClonedProc = oOldProc.Clone(oNewData, False)
                        oNewVariant.collProcessGraph.AddReference(oClonedProc, -1, False)
                    End If
                Next
            Next

            nStep = 2
            ' find new and changed processes
            For Each oNewVariant In oNewData.colProductVariant
                oOldVariant = oCDAta.colProductVariant(oNewVariant.sOID)
                For Each oProc In oNewVariant.collProcessGraph
                    bFound = False
                    For Each oOldProc In oOldVariant.collProcessGraph
                        ' Processes are matched on the real server OID, not on sOID.
                        If oProc.sOIDReal = oOldProc.sOIDReal Then
                            bFound = True
                            Exit For
                        End If
                    Next

                    ' After Exit For, oOldProc still holds the match, which the Else branch
                    ' relies on.
                    If Not bFound Then
                        collNewProcs.AddReferenceWithoutKey(oProc)
                        ' A new process whose real OID also occurs in another variant is
                        ' queued for a temporary OID in step 4.
                        If oNewData.IsProcsOIDInOtherProductVariantsExisting(oProc.sOIDReal, oNewVariant) Then collSameProcs.Add(oProc)
                    Else
                        ' A matched process takes back the old sOID when the two differ and
                        ' the old one is a same-process ID.
                        If oProc.sOID <> oOldProc.sOID And oCDataMan.IsSameProcID(oOldProc.sOID) Then
                            collChangedProcs.Add(oProc)
                            collChangedOIDs.Add(oOldProc.sOID)
                        End If
                    End If
                Next
            Next

            nStep = 3
            ' take over the OIDs of the existing processes
            Do While collChangedProcs.Count > 0
                ' The graph collection is keyed by sOID, so the process is removed, renamed
                ' and added again. Both queues start at index 1 and stay aligned because their
                ' first items are removed together.
                oProc = CType(collChangedProcs(1), CD_Process)
                oNewVariant = oProc.oProductVariant
                oNewVariant.collProcessGraph.Remove(oProc.sOID)
                oProc.sOID = collChangedOIDs(1)
                oNewVariant.collProcessGraph.AddReference(oProc, -1, False)
                collChangedProcs.Remove(1)
                collChangedOIDs.Remove(1)
            Loop

            nStep = 4
            ' processes existing in other product variants get a temporary OID
            Do While collSameProcs.Count > 0
                oProc = CType(collSameProcs(1), CD_Process)
                oNewVariant = oProc.oProductVariant
                oNewVariant.collProcessGraph.Remove(oProc.sOID)
                ' The new OID is derived by GetSameProcTempOID from the current one.
                oProc.sOID = oCDataMan.GetSameProcTempOID(oProc.sOID)
                oNewVariant.collProcessGraph.AddReference(oProc, -1, False)
                collSameProcs.Remove(1)
            Loop

            nStep = 5
            For Each oOldVariant In oNewData.colProductVariant
                If Not m_oLoad.LoadProcessRelations(oNewData, oOldVariant) Then Return False
            Next

            nStep = 6
            ' take over the OIDs of the existing process relations
            For Each oOldRel In oCDAta.colProcessRelations
                For Each oNewRel In oNewData.colProcessRelations
                    ' A relation matches when its type, both real process OIDs and the
                    ' sequence numbers of both variants agree.
                    If oNewRel.eRelationType = oOldRel.eRelationType And _
                        oNewRel.oIn.sOIDReal = oOldRel.oIn.sOIDReal And _
                        oNewRel.oOut.sOIDReal = oOldRel.oOut.sOIDReal And _
                        oNewRel.oIn.oProductVariant.lSequenceNumber = oOldRel.oIn.oProductVariant.lSequenceNumber And _
                        oNewRel.oOut.oProductVariant.lSequenceNumber = oOldRel.oOut.oProductVariant.lSequenceNumber Then
                        If oNewRel.sOID() <> oOldRel.sOID() Then
                            ' The old OID is taken over only if no relation in oNewData
                            ' already uses it. The key changes by remove, SetOID and add.
                            If Not oNewData.colProcessRelations.Contains(oOldRel.sOID()) Then
                                oNewData.colProcessRelations.Remove(oNewRel.sOID())
                                oNewRel.SetOID(oOldRel.sOID())
                                oNewData.colProcessRelations.Add(oNewRel, oNewRel.sOID())
                            End If
                            Exit For
                        End If
                    End If
                Next
            Next

            Return True
        Catch ex As Exception
            ' Any error is wrapped with the step number. For example, "Step: 3" means a
            ' failure while taking over process OIDs.
            Throw New Exception(gFPrint("UpdateProject() Step: %1" & vbCrLf, nStep), ex)
        End Try
    End Function

    ''' <summary>
    ''' return all Lines / Manufacturing Concepts from this model
    ''' </summary>
    ''' <returns>Collection of CD_Line objects</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetAllLines() As Collection
        Dim newColl As New Collection
        Dim line As DOProjectRoot 'may represent viale in E5, in Viale it is the manuConcept already
        Dim enumLines As IEPEnumBaseDataObject
        Dim manConcept As DOProjectRoot
        Dim line_ms_CT As Double

        ' Every child node of the plant is read as a line.
        enumLines = m_oBDO_Plant.GetChildren("nodes")

        line = enumLines.GetSingleNext()

        Do While Not line Is Nothing

            manConcept = line.GetAttribute("ergocompbase")
            ' get CT (I hope it is always the same for all existing lines in E5)
            Dim manCondeptEnumCT As IEPEnumBaseDataObject
            manCondeptEnumCT = manConcept.GetChildren("manufacturingconcept")
            If Not manCondeptEnumCT Is Nothing Then
                Dim manCond As DOProjectRoot
                manCond = manCondeptEnumCT.GetSingleNext
                If IsSomethingBDO(manCond) Then
                    line_ms_CT = CDbl(modS_HelperFunctions.GetAttrib(manCond, "cycletime", 2, modS_HelperFunctions.enumDataType.TYPE_NUMBER) / 60)
                Else
                    line_ms_CT = 0
                End If
            Else
                line_ms_CT = 0
            End If

            Dim newLine As New CD_Line
            ' The manufacturing concept's OID is used as both IDs of the line. The name
            ' attribute comes from the line configuration, "name" by default.
            newLine.SetData( _
                manConcept.GetAttribute("OID"), manConcept.GetAttribute("OID"), _
                manConcept.GetAttribute(oConfig.GetAttName(enumConfiguration.PT_LINE, "name", "name")))

            newColl.Add(newLine)
            line = enumLines.GetSingleNext()
        Loop
        Return newColl
    End Function

    ''' <summary>
    ''' add a productvariant
    ''' </summary>
    ''' <param name="oProductVariant">the product variant to be added</param>
    ''' <returns>true if success false in case of an error</returns>
    ''' <remarks></remarks>
    Public Overrides Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean
        Return m_oLoad.AddProductVariant(oProductVariant)
    End Function

    ''' <summary>
    ''' add a productvariant
    ''' </summary>
    ''' <param name="oNewProductVariant">the product variant to be added</param>
    ''' <param name="oOldProductVariant">the old product variant which is duplicated</param>
    ''' <returns>true if success false in case of an error</returns>
    ''' <remarks></remarks>
    Public Overrides Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, ByRef oOldProductVariant As CD_ProductVariant) As Boolean
        Return m_oLoad.AddDuplicateProductVariant(oNewProductVariant, oOldProductVariant)
    End Function

    ''' <summary>
    ''' Shelf library: Load the shelf- and handlingunit templates, the shelf levels and the handlingunits with positions
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadShelfLibrary() As Boolean
        LoadShelfLibrary = True
        Dim msg As String
        ' msg is filled by the load and shown only when it fails.
        If Not m_oLoad.LoadShelfLibrary(msg) Then
            MsgBox(msg, MsgBoxStyle.Critical, TT("Error on loading the shelf library"))
            LoadShelfLibrary = False
        End If
    End Function

    ''' <summary>
    ''' Shelf library: Load the shelf- and handlingunit templates, the shelf levels and the handlingunits with positions 
    ''' if the regarding icon is clickend after the shelflibrary is already loaded
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadAllShelves() As Boolean
        LoadAllShelves = True

        ' The library is loaded first only if it is not loaded yet.
        If m_oBDO_ShelfLibrary Is Nothing Then
            If Not LoadShelfLibrary() Then
                LoadAllShelves = False
                Exit Function
            End If
        End If

        If Not m_oLoad.LoadShelfTemplates(False) Then
            LoadAllShelves = False
        End If
    End Function

    '''<summary>
    ''' holds the connection to the object cache
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function GetConfigFactory() As EPConfigFactory
        ' Fetched once and kept; Disconnect clears it.
        If m_oConfigFactory Is Nothing Then
            m_oConfigFactory = oIPDClient.GetConfigFactoryCache()
        End If

        Return m_oConfigFactory
    End Function

#Region "ProcTimeInSameProcsMode"
    ''' <summary>
    ''' InitMaterialPlanningAttributesForSameProcsMode
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function InitMaterialPlanningAttributesForSameProcsMode(ByRef oProcess As CD_Process) As Boolean
        Return m_oLoad.InitMaterialPlanningAttributesForSameProcsMode(oProcess)
    End Function

    Public Overrides Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean
        Return m_oLoad.InitMaterialPlanningAttributesForSamePartsMode()
    End Function

    Public Overrides Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean
        Return m_oLoad.InitMaterialPlanningAttributesForSamePartsModeInStation()
    End Function

    Public Overrides Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean
        Return m_oLoad.InitMaterialPlanningAttributesForSamePartsModeInMaterialArea()
    End Function
#End Region

    ''' <summary>
    ''' SaveAs-Functionality for Balancing in E5-Mode
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ProjectSaveAs() As enumReturnValue
        Dim bCopyProjectgraph As Boolean
        Dim oDlg As dlgProjectOpen
        ' RV_UNDO is the result of every cancel or failure; only a successful save sets
        ' RV_FALSE.
        ProjectSaveAs = enumReturnValue.RV_UNDO

        'get the parent of the line
        If m_oBDO_Plant Is Nothing Then
            ' Save As needs the plant the line belongs to. When the line has several parents,
            ' the user picks one.
            Dim oList As IEPEnumBaseDataObject = m_oBDO_Line.GetChildren("parentcomponents")
            If Not oList Is Nothing Then
                If oList.GetCount > 1 Then
                    Dim oS As New dlgSelectParentOfLine
                    oS.InitDialog(oList)
                    gShowDialog(oS)
                    If oS.Tag = "OK" Then
                        m_oBDO_Plant = oQueryMachine.GetObjectById(oS.GetParentObject())
                        If m_oBDO_Plant Is Nothing Then
                            oS.Close()
                            ' Err.Raise throws here, so the caller gets the error instead of
                            ' RV_UNDO.
                            Err.Raise(999, "CE5_DataManager::ProjectSaveAS", TT("Parent object of the line could not be found."))
                            Exit Function
                        End If
                    Else
                        oS.Close()
                        Exit Function
                    End If
                Else
                    ' With exactly one parent, that parent is taken without asking.
                    m_oBDO_Plant = oList.GetSingleNext()
                End If
            Else
                Err.Raise(999, "CE5_DataManager::ProjectSaveAS", TT("Parent object of the line could not be found."))
                Exit Function
            End If
        End If

        oDlg = New dlgProjectOpen()
        oDlg.InitDialog(enumDlgProjectOpenAction.DLG_PO_SAVEAS, "")
        gShowDialog(oDlg)

        oCApp.SetHourglass(True)
        ' The dialog's Tag carries the new line name; an empty Tag means the dialog was
        ' cancelled.
        If Len(oDlg.Tag) > 0 Then
            bCopyProjectgraph = CBool(IIf(oDlg.chkCopyProcessgraph.CheckState = System.Windows.Forms.CheckState.Checked, True, False))
            If SaveProject(oDlg.Tag, bCopyProjectgraph) Then
                ' A successful save under a new name enables Save and Save As again, for
                ' example after an Ignore on a lock conflict had disabled them.
                SaveIsPossible = True
                SaveAsIsPossible = True
                ProjectSaveAs = enumReturnValue.RV_FALSE
            End If
        End If
        oDlg.Close()
        oCApp.SetHourglass(False)

        ' if version has not been updated save command has to be enabled
        If ProjectSaveAs = enumReturnValue.RV_FALSE Then
            ' Only after a successful save is the data marked clean and the menu switched.
            oCDAta.SetDirty(bSetValue:=False)
            oCViewController.UpdateMenu("NACH_SPEICHERN")
        End If

    End Function

    ''' <summary>
    ''' gets the value of the object's attribute
    ''' </summary>
    ''' <param name="iSessionDataType">Primary key of the table last_sdm_data; hint: #define C_COL_DATATYPE</param>
    ''' <param name="sSDMPath">pathname consisting for example of programname, installpath and company name</param>
    ''' <param name="sKey">key name</param>
    ''' <param name="oValue">return value true in success false in case of an error</param>
    ''' <remarks></remarks>
    Public Overrides Function GetSDMObjectDataVB(ByVal iSessionDataType As Integer, _
                                                 ByVal sSDMPath As String, ByVal sKey As String, _
                                                 ByRef oValue As Object) As Boolean
        Dim oTempValue As Object
        Dim bReturn As Boolean = False
        ' Reads from the server-side project set in InitBaseObjects. oValue is left unchanged
        ' when the session returns Nothing.
        oTempValue = oCDataMan.oCE5_Client.oSDMSession.GetObjectDataVB(m_bdoServerSideBDO_Project, sSDMPath, sKey, CType(iSessionDataType, SESSIONDATATYPE))

        ' check if something is returned from SDM
        If Not IsNothing(oTempValue) Then
            oValue = oTempValue
            bReturn = True
        End If

        GetSDMObjectDataVB = bReturn

    End Function

    ''' <summary>
    ''' gets the value of the data attribute
    ''' </summary>
    ''' <param name="iSessionDataType">Primary key of the table last_sdm_data; hint: #define C_COL_DATATYPE</param>
    ''' <param name="sKey">key string</param>
    ''' <param name="sValue">value string</param>
    ''' <param name="oValue">return value true in case of success false in case of an error</param>
    ''' <remarks></remarks>
    Public Overrides Function GetSDMDataVB(ByVal iSessionDataType As Integer, ByVal sKey As String, _
                                           ByVal sValue As String, ByRef oValue As Object) As Boolean
        Dim oTempValue As Object
        Dim bReturn As Boolean = False

        oTempValue = oCDataMan.oCE5_Client.oSDMSession.GetDataVB(sKey, sValue, CType(iSessionDataType, SESSIONDATATYPE))

        ' check if something is returned from SDM
        If Not IsNothing(oTempValue) Then
            oValue = oTempValue
            bReturn = True
        End If

        GetSDMDataVB = bReturn
    End Function

    Public Overrides Function GetDirectoryPathForPictures() As String

        ' The function's own return variable is passed as oValue, so it stays Nothing when no
        ' bitmaps entry is found.
        oCDataMan.oCE5_Client.GetSDMDataVB(0, "", "bitmaps", GetDirectoryPathForPictures)

    End Function

    ''' <summary>
    ''' This thread will created the process graphic in e5 and covers the first time
    ''' with the e5 standard process library
    ''' </summary>
    ''' <remarks>
    ''' due to side effects of this code with open oCDAta.collalltemplates, this thing can't be done in the foreground.
    ''' So, it is used as background thread
    ''' </remarks>
    Private Sub LoadE5StandardProcessLibrary()
        Dim sMsg As String
        Dim plantype As String
        Dim bdoObject As DOProjectRoot
        Dim bdoProcessTemplate As DOProjectRoot
        Dim ocEnum As IEPEnumBaseDataObject
        Dim bdoProcess As DOProjectRoot
        Dim ocMatch As IEPEnumBaseDataObject
        Dim myObject As DOProjectRoot
        Dim enumTemplate As IEPEnumBaseDataObject
        Dim stdProcLibPLantype As String
        Dim stdProcLibInitName As String
        Dim lCount As Int32

        ' Runs on m_loadStdProcessLibThread and does nothing unless standard processes are
        ' shown.
        If oGlobalSettings.bShowStandardProcesses Then

            'load the standardprocess lib
            'get the root of the model with all templates
            bdoProcessTemplate = oBDO_Project.GetAttribute("ergoplantypeset_master")

            If IsSomethingBDO(bdoProcessTemplate) Then
                ocEnum = bdoProcessTemplate.GetChildren("template")

                'if there are no child or the child (=template) has no children
                If Not ocEnum Is Nothing Then

                    ' now we have to find the "Standard Process Library"-Item and
                    ' get its children

                    If ocEnum.GetCount > 0 Then
                        ' OK, we will have a look for the proper plantype

                        ' get the attribut name which should have the value Standard Process Library
                        stdProcLibPLantype = oConfig.GetPTAtt(enumConfiguration.PT_STD_PROC_LIBRARY, "name")
                        ' The library's plantype is found by a configured attribute and value.
                        ' The second arguments are the defaults handed to oConfig.
                        stdProcLibInitName = oConfig.GetPTValue(enumConfiguration.PT_STD_PROC_LIBRARY, "Standard Process Library")

                        ' now we look at all plantypes and their attribut to find the correct one
                        enumTemplate = oCDataMan.oCE5_Client.oBDO_Project.GetChildren("ergoplantype")
                        myObject = enumTemplate.GetSingleNext
                        Do While IsSomethingBDO(myObject)
                            If myObject.GetAttribute(stdProcLibPLantype) = stdProcLibInitName Then
                                plantype = myObject.GetAttribute("name")
                                Exit Do
                            End If
                            myObject = enumTemplate.GetSingleNext
                        Loop

                        ' myObject is Nothing only when the loop ran out without finding a
                        ' match.
                        If myObject Is Nothing Then
                            MsgBox(TT("The plantype of the standard process library does not exist. " & _
                            "Maybe the standard process library is configured incorrect in the balancing configuration."), _
                            MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        ' now, after we found the correct plantype, we can browse through all childs
                        ' and fill the internal structure here -> the order of all processes
                        ' is given by this loop later on!
                        lCount = 0
                        m_lStdProcCount = 0
                        ' Cleared first, so filling the library again does not keep processes
                        ' from an earlier run.
                        oTemplateLibrary.RemoveAllStandardProcesses()

                        bdoObject = ocEnum.GetSingleNext()
                        Do While IsSomethingBDO(bdoObject)
                            ' In each template only the first child of the library plantype is
                            ' used as the root.
                            ocMatch = bdoObject.GetChildren(plantype)
                            If Not ocMatch Is Nothing Then

                                bdoProcess = ocMatch.GetSingleNext
                                If IsSomethingBDO(bdoProcess) Then LoadStandardProcessesInLibrary(bdoProcess, Nothing, lCount)

                            End If
                            bdoObject = ocEnum.GetSingleNext
                        Loop

                    End If
                Else
                    sMsg = TT("No templates found for standard process library!")
                End If
            Else
                sMsg = TT("No templates found for standard process library!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' fill the nodes datastruct of the cache
    ''' </summary>
    ''' <param name="bdoActObject"></param>
    ''' <remarks></remarks>
    Private Sub LoadStandardProcessesInLibrary(ByRef bdoActObject As DOProjectRoot, ByRef oParentNode As CD_StandardProcessNode, ByVal maxStandardProcesses As Int32)
        Dim ocChild As IEPEnumBaseDataObject
        Dim oNewNode As CD_StandardProcessNode
        Dim oType As CE5_Load
        Dim oNewProcess As CD_StandardProcess
        Dim processData As DOProjectRoot
        Dim pProcess As CD_ProcessData
        Dim bdoTemplate As DOProjectRoot
        ' A counter shared by all calls of one library load is raised on every call. Above
        ' 1000 the object is skipped; the message is shown once, for the first skipped object.
        m_lStdProcCount += 1
        If m_lStdProcCount > 1000 Then
            If m_lStdProcCount = 1001 Then MessageBox.Show("Number of standard processes exceeds 1000", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' first, get all childnodes 
        ocChild = CType(bdoActObject.GetChildren("nodes"), IEPEnumBaseDataObject)

        'we are a node if the children list is not empty
        If Not ocChild Is Nothing Then

            ' an appropriate node has to be created
            oNewNode = New CD_StandardProcessNode

            'First setup our data - in the cache
            oType = CType(m_oLoad, CE5_Load)
            ' Objects with "nodes" children become nodes; all others become processes. Both
            ' are added to oTemplateLibrary under their OID.
            If Not IsNothing(oType) Then
                oNewNode.sName = bdoActObject.GetAttribute("name")
                oNewNode.sOID = bdoActObject.GetAttribute("OID")
                oNewNode.bIsStandardProcess = True
                oTemplateLibrary.AddStandardProcess(oNewNode.sOID, oNewNode)

            End If

            ''load all childents insight this child
            bdoTemplate = CType(ocChild.GetSingleNext(), DOProjectRoot)
            Do While IsSomethingBDO(bdoTemplate)
                If Not bdoTemplate Is Nothing Then LoadStandardProcessesInLibrary(bdoTemplate, oNewNode, maxStandardProcesses)
                bdoTemplate = CType(ocChild.GetSingleNext(), DOProjectRoot)
            Loop

        Else
            'if it is no node, it should be a process
            ' an appropriate process has to be created
            oNewProcess = New CD_StandardProcess

            'First setup our data - in the cache
            oType = CType(m_oLoad, CE5_Load)
            If Not IsNothing(oType) Then

                ' A process is created only if its ergocompbase exists. Its name and OID then
                ' come from the template object, not from ergocompbase.
                processData = bdoActObject.GetAttribute("ergocompbase")
                If IsSomethingBDO(processData) Then
                    oType.CreateProcessGetAttributes(oNewProcess, processData, enumProcessType.PT_STANDARD_PROCESS_TYPE)
                    oNewProcess.bIsStandardProcess = True
                    'assign the names
                    pProcess = oNewProcess
                    pProcess.sName = bdoActObject.GetAttribute("name")
                    pProcess.sOID = bdoActObject.GetAttribute("OID")
                    oTemplateLibrary.AddStandardProcess(pProcess.sOID, pProcess)

                    ' now get the parent
                    oParentNode.AddChildProcess(pProcess.sOID, pProcess)
                End If

            End If
        End If

    End Sub

    Public Overrides Function GetVialeVersionFromDB() As String
        Dim valueString As String

        ' The attribute name comes from the line configuration, "viale_version" by default.
        valueString = oConfig.GetAttName(enumConfiguration.PT_LINE, _
                                         "viale_version", "viale_version")

        GetVialeVersionFromDB = m_oBDO_Line.GetAttribute(valueString)

    End Function

    Public Overrides ReadOnly Property IsStdProcessLibLoaded() As Boolean
        Get

            If m_loadStdProcessLibThread Is Nothing Then
                Return False
            End If

            ' check the state
            If m_loadStdProcessLibThread.ThreadState = System.Threading.ThreadState.Stopped Then
                Return True
            End If

            'not stopped
            Return False

        End Get
    End Property

    ''' <summary>
    ''' get all non connected product variants
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetAdditionalProductVariants() As System.Collections.Generic.List(Of CD_ProductVariant)
        Return m_oLoad.GetAdditionalProductVariants()
    End Function

    ''' <summary>
    ''' Enhanced industrialisation function: 
    ''' function data module contains a child object which specifies the access rights and the applied communication profile 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function CheckForFunctionDataRights() As Object
        Dim objectIconName As String = Nothing
        Dim mountPointName As String = Nothing
        Dim enumOBDCheck As ERGOPLANDOIMPLLib.IEnumBaseDataObject
        ' Rights are read from the line, so this must run after InitBaseObjects.
        Dim oObjectRights As IEPObjectRights = CType(oBDO_Line, IEPObjectRights)
        Dim eRights As enumEPObjectRights
        Dim eObjectRights As UInt32
        Dim oError As Exception
        Dim bAllowedToOpen As Boolean
        Dim bAllowedToSave As Boolean

        'EPRT_NOACCESS    = 0x000E0002
        '//! Execute access: show the object details
        'EPRT_EXECUTE     = 0x000E0006
        '//! Change access: show the object details and modify already existing children of the object
        'EPRT_CHANGE      = 0x000E0302
        '//! Write access: show the object details and modify object and children
        'EPRT_WRITE       = 0x000E0312
        '//! Full access: show the object details and modify object and children, in addition modify object rights
        'EPRT_FULLACCESS  = 0x000E03EE
        '//! Unspecified access: permission beyond full access. Can be requested or granted by functionality / customization
        'EPRT_UNSPECIFIED = 0x000E03FE
        ' only for data management - don't use for user rights in functional code !!!
        'EPRT_FULLCONTROL = 0x000F03FE //! Full control: show the object details, manage objects and children, in addition modify object rights, full control over related data in other tables

        Try
            ' If reading the rights fails, the exception is kept but not raised. eObjectRights
            ' stays 0 and maps to EPRT_NOACCESS.
            eObjectRights = oObjectRights.GetAllRights()

            'get access rights of data assigned to function data object and their owners
            enumOBDCheck = oObjectRights.GetRightSubjects()
        Catch ex As Exception
            oError = ex
        End Try

        ' Only the listed values map to a right; any other value is treated as no access.
        Select Case eObjectRights
            Case "6"
                eRights = enumEPObjectRights.EPRT_EXECUTE
            Case "782"
                eRights = enumEPObjectRights.EPRT_CHANGE
            Case "814"
                eRights = enumEPObjectRights.EPRT_WRITE
            Case "1006"
                eRights = enumEPObjectRights.EPRT_FULLACCESS
            Case "1022"
                eRights = enumEPObjectRights.EPRT_UNSPECIFIED
            Case Else
                eRights = enumEPObjectRights.EPRT_NOACCESS
        End Select

        If oCApp.GetCmdLineParameter("FunctionRights-ALB Open") <> "" Then
            objectIconName = oCApp.GetCmdLineParameter("FunctionRights-ALB Open")
        End If
        If oCApp.GetCmdLineParameter("FunctionRights-ALB Save") <> "" Then
            mountPointName = oCApp.GetCmdLineParameter("FunctionRights-ALB Save")
        End If

        ' Only the exact text "Yes" grants opening or saving; any other value denies it.
        If objectIconName = "Yes" Then
            bAllowedToOpen = True
        Else
            bAllowedToOpen = False
        End If

        If mountPointName = "Yes" Then
            bAllowedToSave = True
        Else
            bAllowedToSave = False
        End If

        'Check if client has execute rights for the function data module in case for /Id or "Open in Selveto Process is used" to open a balancing on the eMServer/Process Data Manager
        If oCApp.GetCmdLineParameter("FunctionRights-ALB Open") <> "" Then
            ' The open check applies only when the parameter is given. A denied user is
            ' disconnected and the application exits.
            If Not bAllowedToOpen Or eRights = enumEPObjectRights.EPRT_NOACCESS Then
                MsgBox(gFPrint(TT("User '%1' does not have enough rights to open the balancing."), oCApp.GetCmdLineParameter("username")), MsgBoxStyle.Information, TT("Access Denied"))
                oCDataMan.oCE5_Client.Disconnect()
                oCApp.ExitApp(True)
            End If
        End If

        'Client does not have write rights for Function Data Module to save the balancing
        If oCApp.GetCmdLineParameter("FunctionRights-ALB Save") <> "" Then
            ' Save and Save As are disabled when the parameter is not "Yes" or the rights are
            ' exactly EPRT_EXECUTE.
            If Not bAllowedToSave Or eRights = enumEPObjectRights.EPRT_EXECUTE Then
                MsgBox(gFPrint(TT("User '%1' has read only access rights and hence balancing can not be saved."), oCApp.GetCmdLineParameter("username")), MsgBoxStyle.Information, TT("Save Balancing Disabled"))
                m_bSaveIsPossible = False
                m_bSaveAsIsPossible = False
            End If
        End If
    End Function
End Class
