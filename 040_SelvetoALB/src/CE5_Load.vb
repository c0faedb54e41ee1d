Imports ERGOPLANDOIMPLLib
Imports Selveto.ALB.CE5_OIDHelper
Partial Friend Class CE5_Load
    Implements I_Load
    ''' <summary>
    ''' Client whose line, project, manufacture concept and process graph objects supply the
    ''' attributes read below; it is also handed to every loader factory.
    ''' </summary>
    Private m_oParent As CE5_Client

    Private oLoadMaterial As CE5_LoadMaterial
    Private m_LoadProductVariant As CE5_ProductVariant

    ''' <summary>
    ''' Created by EquipMeWithTSALoadModule; the station and work-content loaders receive it at
    ''' construction, and LoadTSARelations delegates to it.
    ''' </summary>
    Private m_TSALoad As C_TSALoad

    Private m_oLoadStations As CE5_LoadStations
    Private m_oLoadWorkFWC As CE5_LoadWorkForWorkContent

    Private m_TempProcessCheckSum As Double
    Private m_bLogistikDataHasChanged As Boolean

    Private m_ShelfsToRearrange As CD_ShelfColl

    Private m_bEnhancedMatPlanningAttributesLoaded As Boolean

    Public collAllMatRelationInternalOIDinShelves As C_Collection
    Public collMatRelationWithCorruptInternalOIDs As C_Collection

    Private m_collTempTSAs As New CD_TSAColl
    Private m_collTempBDOs As New Hashtable

    ''' <summary>
    ''' Shared, so once set the flag holds for every CE5_Load instance in the process, not just this
    ''' one.
    ''' </summary>
    Private Shared bCCDoNotShowShelfCorruptMessage As Boolean = False ' vb6 boolean default is false
    Private Shared bCCDoNotShowPosMessage As Boolean = False  ' vb6 boolean default is false


    ''' <summary>
    ''' Order matters: m_TSALoad is cleared first so EquipMeWithTSALoadModule always builds one, and
    ''' only then are the station and work-content loaders created, because both factories take that
    ''' TSA loader as an argument.
    ''' </summary>
    Public Sub New(ByVal oParent As CE5_Client, ByVal oProductVariant As CE5_ProductVariant)
        m_oParent = oParent
        m_LoadProductVariant = oProductVariant


        m_TSALoad = Nothing
        EquipMeWithTSALoadModule(oParent)

        m_oLoadStations = CE5_LoadStationsFactory.CreateLoadStations(oParent, Me, m_TSALoad)
        m_oLoadWorkFWC = CE5_LoadWorkForWorkContentFactory.CreateLoadWorkForWorkContent(oParent, Me, m_TSALoad)

        oLoadMaterial = New CE5_LoadMaterial()
        oLoadMaterial.oParent = Me

        collAllMatRelationInternalOIDinShelves = New C_Collection
        collMatRelationWithCorruptInternalOIDs = New C_Collection

    End Sub

    ''' <summary>
    ''' Builds a new TSA loader when there is none or when the current one reports IsCorrectType as
    ''' false, and otherwise keeps it. LoadProjectData calls it again after viale_version may have
    ''' changed the global TSA option.
    ''' </summary>
    Public Sub EquipMeWithTSALoadModule(ByVal oParent As CE5_Client)
        Dim bMustChange As Boolean = False
        If m_TSALoad Is Nothing Then
            bMustChange = True
        Else
            If Not m_TSALoad.IsCorrectType Then
                bMustChange = True
            End If
        End If
        If bMustChange Then
            m_TSALoad = CE5_TSAPersistencyFactory.CreateTSALoad(oParent, Me)
        End If
    End Sub

    ''' <summary>
    ''' For each relation from the variant to a process, builds a CD_Process, reads its attributes,
    ''' initialises it against oNewData and adds it to the variant's process graph. It then links it
    ''' to matching processes of the other variants. The first failed attribute read returns False,
    ''' leaving processes added before it in the graph.
    ''' </summary>
    Public Function GetAllProcesses(ByRef oNewData As CD_Data, ByVal oPV As CD_ProductVariant) As Boolean Implements I_Load.GetAllProcesses
        Dim bOK As Boolean

        Dim oPVRelations As List(Of CE5_Relation)
        Dim oRel As CE5_Relation

        Dim oProcess As CD_Process


        oPVRelations = m_LoadProductVariant.GetRelationsToProcesses(oPV)


        For Each oRel In oPVRelations

            oProcess = New CD_Process
            With oProcess
                ' Fills sOID, sOIDReal, sName and sNrMain, which the Init call below passes back
                ' in.
                bOK = CreateProcessGetAttributes(oProcess, _
                             oRel.bdoTarget, modMain.enumProcessType.PT_PROCESS_TYPE)
                If Not bOK Then
                    Return False
                End If

                .Init(oProcess.sOID, oProcess.sOIDReal, oNewData, oProcess.sName, oProcess.sNrMain, False, oPV)
            End With
            ' A process whose OID is already in the graph is not added again, but the
            ' cross-variant relations below are still created for it.
            If Not (oPV.collProcessGraph.IsItem(oProcess.sOID)) Then
                oPV.collProcessGraph.AddReference(oProcess, -1, False)
            Else
                gDebugStop("This process is assigned more than once in the process graph")
            End If


            'create the SameProcessInVariant Relations

            Dim oPVasPOV As CD_ProductVariant
            Dim oPOV As CD_Process

            ' Every other variant is scanned, comparing its process sOID with this process's
            ' sOIDReal. Example: variant A holds a process with sOID "X", and a process loaded for
            ' B has sOIDReal "X". A REL_SameProcessInVariant relation is added between them with
            ' two fresh temporary OIDs.
            For Each oPVasPOV In oNewData.colProductVariant
                If Not oPVasPOV.sOID = oPV.sOID Then
                    For Each oPOV In oPVasPOV.collProcessGraph
                        If (oPOV.sOID = oProcess.sOIDReal) Then
                            oNewData.AddProcessRelation(oCDataMan.GetTempOID(), oCDataMan.GetTempOID(), oPOV, oProcess, enumRelation.REL_SameProcessInVariant, False)
                        Else
                            'not same
                        End If
                    Next
                End If
            Next
        Next
        ' Runs only after every process of the variant is in its graph.
        lLoadProcessGraphItems(oPV, oNewData)
        Return True
    End Function

    Public Function LoadProcessMaterialAndTools(ByRef bLoadOnStartUp As Boolean) As Boolean Implements I_Load.LoadProcessMaterialAndTools

    End Function

    Public Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean Implements I_Load.LoadStations
        LoadStations = m_oLoadStations.LoadStations(bOnlyTheFirst)
    End Function

    ''' <summary>
    ''' Copies project, line and manufacture-concept attributes into the global settings. It chooses
    ''' the TSA option from viale_version and normalises the line balancing filter. Any runtime
    ''' error jumps to errhand, which reports it and returns False.
    ''' </summary>
    Public Function LoadProjectData() As Boolean Implements I_Load.LoadProjectData

        Dim nPCount As Short

        Dim sResourceName As String
        Dim sSetupTime As String
        Dim sSetupTimeReduced As String
        Dim sBodyDirection As String
        Dim sFixLayout As String

        'freeze error
        On Error GoTo errhand

        'NOTE: project level attribute ERG_MIP_DISTRNRATION does not exist...


        sResourceName = oConfig.GetAttName(enumConfiguration.PT_LINE, "name", "name")
        sSetupTime = oConfig.GetAttName(enumConfiguration.PT_LINE, "setuptime", "setuptime")
        sSetupTimeReduced = oConfig.GetAttName(enumConfiguration.PT_LINE, "setuptimereduced", "setuptimereduced")
        sBodyDirection = oConfig.GetAttName(enumConfiguration.PT_LINE, "bodydirection", "bodydirection")
        sFixLayout = oConfig.GetAttName(enumConfiguration.PT_LINE, "alb_fix_layout", "alb_fix_layout")

        If oCDAta.IsNewBalancing Then
            If oFeature.IsFeatureSet(enumFeature.F_R13) Then
                Dim sTaktAttrib As String


                sTaktAttrib = oConfig.GetAttName(enumConfiguration.PT_LINE, "cycletime", "cycletime")
                ' The attribute value is divided by 60, the same scaling used below for setup
                ' times and the calculation period; for example, 120 becomes 2.
                oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime = m_oParent.oBDO_Line.GetAttribute(sTaktAttrib) / 60
            End If
        End If

        '... READ project settings

        'Get Projectname
        oCDAta.oCSettings.oProject.sName = m_oParent.oBDO_Project.GetAttribute("name")

        'Get Manufacture Concept Name
        oCDAta.oCSettings.oProject.sManuConcept = m_oParent.oBDO_ManuConcept.GetAttribute("name")

        oCDAta.oCSettings.oProject.sResName = m_oParent.oBDO_Line.GetAttribute(sResourceName)


        ' Assigned straight from the attribute, so the stored value is converted implicitly to the
        ' field's type.
        oCDAta.bFixLayout = m_oParent.oBDO_Line.GetAttribute(sFixLayout)

        oCDAta.oLine.SetData("", m_oParent.oBDO_Line.GetAttribute("OID"), oCDAta.oCSettings.oProject.sResName)

        'assign the line body direction
        If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) Then
            ' With the feature off, the else branch forces BD_RIGHT whatever the line object
            ' holds.
            oCDAta.oLine.eBodyDirection = m_oParent.oBDO_Line.GetAttribute(sBodyDirection)
        Else
            'XZLine downward compatible to default right direction
            oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_RIGHT
        End If

        'Get Process Graph Name
        oCDAta.oCSettings.oProject.sProcGraphName = m_oParent.oBDO_ProcGraph.GetAttribute("name")

        'Get the current user name from the command line
        oCDAta.oCSettings.oProject.sUser = oCApp.GetCmdLineParameter("username")

        'Get the setuptime
        With oCDAta.oCSettings.oBalancing.oTimePremises
            ' Default 0, so a missing attribute yields a setup time of 0.
            .dSetupTime = GetAttrib(m_oParent.oBDO_Line, sSetupTime, 0, enumDataType.TYPE_NUMBER) / 60
        End With
        With oCDAta.oCSettings.oBalancing.oTimePremises
            .dSetupTimeReduced = GetAttrib(m_oParent.oBDO_Line, sSetupTimeReduced, 0, enumDataType.TYPE_NUMBER) / 60
        End With
        'Get the viale_version
        oCDAta.oCSettings.lVialeVersion = GetAttrib(m_oParent.oBDO_Line, "viale_version", 0, enumDataType.TYPE_ANY)
        ' Keeps the version exactly as read, separate from lVialeVersion.
        oCDAta.oCSettings.lReadVialeVersion = oCDAta.oCSettings.lVialeVersion
        ' Only 300 and 301 change eTsaOption; any other version leaves the option as it was.
        Select Case oCDAta.oCSettings.lVialeVersion
            Case 300
                'TSA in ERGO
                oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA
            Case 301
                'TSA in CE5
                oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs
        End Select

        ' Re-checked here because eTsaOption may just have changed, so the TSA loader is replaced
        ' if its type no longer fits.
        EquipMeWithTSALoadModule(oParent)


        If oFeature.IsFeatureSet(enumFeature.F_CALCULATION_PERIOD) = True Then
            oCDAta.oCSettings.oBalancing.dCalculationPeriod = m_oParent.oBDO_ManuConcept.GetAttribute("calculationperiod_alb") / 60
        End If
        ' Falls back to the default takt time when the feature is off or the attribute is 0. That
        ' default is only read from the line when new balancing and F_R13 are both set.
        If oCDAta.oCSettings.oBalancing.dCalculationPeriod = 0 Then
            oCDAta.oCSettings.oBalancing.dCalculationPeriod = oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime
        End If

        oCDAta.sLineBalancingFilter = m_oParent.oBDO_ManuConcept.GetAttribute("nameshort")
        ' A name without "@" clears the filter entirely; otherwise the filter is padded with extra
        ' "@" delimiters.
        If InStr(oCDAta.sLineBalancingFilter, "@") = 0 Then
            oCDAta.sLineBalancingFilter = ""
        Else
            'Fill up the area range and complete the filter string to maximum ranges
            If oCDAta.oCSettings.lVialeVersion < 210 Then
                ' Versions below 210 get three extra delimiters before the count is taken.
                oCDAta.sLineBalancingFilter = oCDAta.sLineBalancingFilter & "@@@"
            End If
            nPCount = oCMPASupport.gGetStringItemNo(oCDAta.sLineBalancingFilter, "@")
            If nPCount < 16 Then
                ' The loop runs from the current count up to 16 and appends 17 minus nPCount
                ' characters. Example: a count of 5 appends twelve "@".
                For nPCount = nPCount To 16
                    oCDAta.sLineBalancingFilter = oCDAta.sLineBalancingFilter & "@"
                Next
            Else
                'Do nothing, there my be tricky delimiters in filter names...
            End If
        End If

        Return True

errhand:

        If Err.Number Then
            gReportError("CE5_Load::LoadProjectData", Err.Number, Err.Description, False, 16, "")
        End If
        Return False

    End Function


    ''' <summary>
    ''' Returns True whatever the work-content loader did.
    ''' </summary>
    Public Function LoadWorkplaceAssignment() As Boolean Implements I_Load.LoadWorkplaceAssignment

        m_oLoadWorkFWC.LoadWorkForWorkContent()

        Return True
    End Function

    Public Function LoadTSARelations() As Boolean Implements I_Load.LoadTSARelations

        Return m_TSALoad.LoadTSAPrecedenceAndPartRelations()

    End Function

    ''' <summary>
    ''' Without a variant, sets the project process name to the first variant's name (the collection
    ''' is 1-based). It also names the first allowed body point after the process graph, then loads
    ''' graph items for every variant. With a variant, only that one is loaded.
    ''' </summary>
    Public Function LoadProcessGraph(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Boolean Implements I_Load.LoadProcessGraph
        Dim nPVCount As Integer

        'freeze error
        On Error GoTo errhand
        If oProductVariant Is Nothing Then

            If oCDAta.colProductVariant.Count > 0 Then
                oCDAta.oCSettings.oProject.sProcName = oCDAta.colProductVariant.Item(1).sName
            End If
            oCDAta.colAllowedBodyPoints(1).sName = m_oParent.oBDO_ProcGraph.GetAttribute("name")

            Dim oPV As CD_ProductVariant
            For Each oPV In oCDAta.colProductVariant
                lLoadProcessGraphItems(oPV, oCDAta)
            Next

        Else
            lLoadProcessGraphItems(oProductVariant, oCDAta)

        End If
        Return True

errhand:

        If Err.Number Then
            gReportError("CE5_Client::LoadProcessGraph " & CStr(nPVCount), Err.Number, Err.Description, False, 16, "")
        End If
        Return False
    End Function

    ''' <summary>
    ''' For each process that is not a standard process, loads assembly, precedence, alike and, when
    ''' the feature is set, alternative relations. It stops at the first failure and returns False.
    ''' </summary>
    Public Function LoadProcessRelations(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant) As Boolean Implements I_Load.LoadProcessRelations

        Const bWithTSAPart As Boolean = False

        Dim lCheckSum As Short
        ' Static, so its value persists between calls and is shared by all instances; it is passed
        ' into every alternative-relation load.
        Static bNoAlterProcIsRadioGroup As Boolean = False

        Dim oObjectsList As EPIPDCLIENTLib.IEnumBaseDataObject

        Dim oProcess As CD_Process
        Dim bResult As Boolean

        bResult = False

        For Each oProcess In oPV.collProcessGraph

            'Only for normal processes
            If Not oProcess.bIsStandardProcess Then
                ' Its result is not checked, so the loop goes on whatever it returns.
                lLoadProcessRelations_ProcessAssemblyProcess(oDataObject, oPV, oProcess)

                ' A GoTo without a runtime error leaves Err.Number at 0, so errhand reports
                ' nothing and just returns False.
                If Not lLoadProcessRelations_PrecAndMehrmann(oDataObject, oPV, oProcess) Then GoTo errhand
                If Not lLoadProcessRelations_ProcAlikeProc(oDataObject, oPV, oProcess) Then GoTo errhand
                If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                    ' This failure returns False directly instead of going through errhand.
                    If Not lLoadProcessRelations_ProcIsAlternativeProc(oDataObject, oPV, oProcess, bNoAlterProcIsRadioGroup) Then
                        bResult = False
                        Return bResult
                    End If
                End If
            End If
        Next


        bResult = True
        Return bResult
errhand:

        If Err.Number Then
            gReportError("CE5_Load::LoadProcessRelations " & CStr(lCheckSum), Err.Number, Err.Description, False, 16, "")
        End If

        bResult = False

        Return bResult
    End Function
End Class
