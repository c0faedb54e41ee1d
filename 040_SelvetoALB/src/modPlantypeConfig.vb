' Builds configuration objects for the balancing module from the project's stored configuration
' and keeps them in collections. C_PlantypeConfig.SetData takes a configuration kind, gets the
' session and project objects from modMain, and hands them to one setter for that kind. Each
' setter fills the shared fields m_sConfigType, m_sConfigAttribute and m_sConfigValue, and may add
' entries to m_collAttributes. Values come from paths under Balancing/configuration/ALB, or are
' fixed when modMain.oConfig.bDefaultConfigEmpty is set. C_PlantypeConfigColl creates each entry
' and runs SetData before storing it. C_SettingBalancing holds balancing settings with defaults,
' copy and clone, plus two setters that push changes to every workplace of the line.
Option Strict Off
Option Explicit On

Partial Friend Class C_PlantypeConfig

    ''' <summary>
    ''' Attribute list for this configuration. The relation setters add fixed entries such as
    ''' "note", and lReadUdfAttributes appends user defined ones, all into this one collection owned
    ''' by the instance.
    ''' </summary>
    Private m_collAttributes As New C_AttributeConfigColl

    ''' <summary>
    ''' Relation between parts bin and shelf. With a stored configuration, the attribute name comes
    ''' from Attribute1 of the PartsbinToShelf relation and the type comes from its RelationName;
    ''' otherwise the fixed names below are used. The entry is added under the key "note" in both
    ''' branches.
    ''' </summary>
    Private Sub SetDataPartsbinToShelf(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        With m_collAttributes
            If Not modMain.oConfig.bDefaultConfigEmpty Then
                .Add("note", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Relations/PartsbinToShelf/Attributes/Attribute1", "Attribute", 1)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Relations/PartsbinToShelf", "RelationName", 1))
            Else
                .Add("note", "internalbalancingdata", "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                m_sConfigType = "albspec_partsbin_positioned_in_shelf"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Both branches set the type to "nodes". Only the value of the "internalbalancingdata" entry
    ''' differs: it is taken from the stored Attribute1, or fixed to the same text as its key.
    ''' </summary>
    Private Sub SetDataPartsbinToContainerArea(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        With m_collAttributes
            If Not modMain.oConfig.bDefaultConfigEmpty Then
                m_sConfigType = "nodes"
                .Add("internalbalancingdata", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Relations/PartsbinToContainerArea/Attributes/Attribute1", "Attribute", 1)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
            Else
                .Add("internalbalancingdata", "internalbalancingdata", "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                m_sConfigType = "nodes"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Library lookup triple: type, attribute and value are each read from the same configuration
    ''' node, or set to fixed defaults when no stored configuration exists. Unlike SetConfigType,
    ''' empty stored values are kept as read.
    ''' </summary>
    Private Sub SetDataStandardProcessLibrary(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        If Not modMain.oConfig.bDefaultConfigEmpty Then
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/StandardProcessLibrary", "Type", 1))
            m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/StandardProcessLibrary", "Attribute", 1))
            m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/StandardProcessLibrary", "Value", 1))
        Else
            m_sConfigAttribute = "name"
            m_sConfigValue = "Standard Process Library"
            m_sConfigType = "ergocompprocessdefault"
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the standard process library, reading the ShelfLibrary node instead.
    ''' </summary>
    Private Sub SetDataShelfLibrary(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        If Not modMain.oConfig.bDefaultConfigEmpty Then
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ShelfLibrary", "Type", 1))
            m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ShelfLibrary", "Attribute", 1))
            m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ShelfLibrary", "Value", 1))
        Else
            m_sConfigAttribute = "name"
            m_sConfigValue = "Shelf Library"
            m_sConfigType = "ergocompplantdefault"
        End If
    End Sub

    ''' <summary>
    ''' Reads the Type, Attribute and Value keys under scRegKey and falls back to the three defaults
    ''' as a set. If any one is empty, all three are replaced: a read of Type "a", Attribute "" and
    ''' Value "b" ends with all three defaults, so stored and default values are never mixed.
    ''' </summary>
    Private Sub SetConfigType(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal oBDOProject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef scRegKey As String, ByRef scConfigTypeDefault As String, ByRef scConfigAttributeDefault As String, ByRef scConfigValueDefault As String)
        m_sConfigType = CStr(oSessMan.GetObjectDataVB(oBDOProject, scRegKey, "Type", 1))
        m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(oBDOProject, scRegKey, "Attribute", 1))
        m_sConfigValue = CStr(oSessMan.GetObjectDataVB(oBDOProject, scRegKey, "Value", 1))
        If m_sConfigType = String.Empty Or m_sConfigAttribute = String.Empty Or m_sConfigValue = String.Empty Then
            m_sConfigType = scConfigTypeDefault
            m_sConfigAttribute = scConfigAttributeDefault
            m_sConfigValue = scConfigValueDefault
        End If
    End Sub

    ''' <summary>
    ''' Reads only the RelationName under scPathRelation into m_sConfigType and substitutes
    ''' scDefaultValue when it is empty. Attribute and value fields are left as they were.
    ''' </summary>
    Private Sub SetConfigRelation(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef scPathRelation As String, ByRef scDefaultValue As String)
        m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, scPathRelation, "RelationName", 1))
        If m_sConfigType = String.Empty Then m_sConfigType = scDefaultValue
    End Sub

    ''' <summary>
    ''' Stores the kind, then lets exactly one setter fill this instance. Returns True after the
    ''' dispatch. If the session is missing, it shows a message and returns False. On a runtime
    ''' error the handler reports it and the function returns False, because SetData is never
    ''' assigned True on that path. A kind not listed below sets only m_enumConfiguration and still
    ''' returns True.
    ''' </summary>
    Friend Function SetData(ByRef eConfiguration As enumConfiguration) As Boolean
        On Error GoTo L0
        m_enumConfiguration = eConfiguration
        Dim oBDOProject As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng = modMain.oCDataMan.oCE5_Client.oSDMSession
        oBDOProject = modMain.oCDataMan.oCE5_Client.bdoServerSideBDO_Project
        ' Only the session is checked; the project object is passed on as read.
        If oSessMan Is Nothing Then
            MsgBox(TT("Error in C_PlantypeConfig::SetData"))
            SetData = False
            Exit Function
        End If
        Select Case eConfiguration
            Case enumConfiguration.PT_PROCESSPLAN
                SetDataForProcessPlan(oSessMan, oBDOProject)
            Case enumConfiguration.PT_LINE
                SetDataForLine(oSessMan, oBDOProject)
            Case enumConfiguration.PT_STATION
                SetDataForStation(oSessMan, oBDOProject)
            Case enumConfiguration.PT_WORKPLACE
                SetDataForWorkplace(oSessMan, oBDOProject)
            Case enumConfiguration.PT_WORKER
                SetDataForWorker(oSessMan, oBDOProject)
            Case enumConfiguration.PT_MACHINE
                SetDataForMachine(oSessMan, oBDOProject)
            Case enumConfiguration.PT_BEHAVIOR
                SetDataForBehavior(oSessMan, oBDOProject)
            Case enumConfiguration.PT_CONTAINER_AREA
                SetDataForContainerArea(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROCESS
                SetDataForProcess(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TSA
                SetDataForTSA(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PART
                SetDataForPart(oSessMan, oBDOProject)
            Case enumConfiguration.PT_CONTAINER
                SetDataForContainer(oSessMan, oBDOProject)
            Case enumConfiguration.PT_LOGICAL_PARTSBIN
                SetDataForLogicalPartsBin(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TOOL
                SetDataResource(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_RUNNINGON_PLANT
                SetDataProcRunningonPlant(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROCESS_MUSTPRECEDE_PROCESS
                SetDataProcessMustprecedeProcess(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_FIRSTPROCESSES_PROD
                SetDataProcFirstprocessesProd(oSessMan, oBDOProject)
            ' Handled inline: reads the ToPartsbin relation attribute and name directly, without
            ' the bDefaultConfigEmpty check that SetDataPartsbinToShelf makes.
            Case enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD
                m_collAttributes.Add("note", CStr(oSessMan.GetObjectDataVB(oBDOProject, "Balancing/configuration/ALB/Process/Relations/ToPartsbin/Attributes/Attribute1", "Attribute", 1)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(oBDOProject, "Balancing/configuration/ALB/Process/Relations/ToPartsbin", "RelationName", 1))
            Case enumConfiguration.PT_PLANT_PROVIDES_PROD
                SetDataPlantProvidesProd(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_USES_PLANT
                SetDataProcUsesPlant(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_ALIKE_PROC
                SetDataProcAlikeProc(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_ISALTERNATIVE_PROC
                SetDataProcIsAlternativeProc(oSessMan, oBDOProject)
            ' This kind gets a fixed type only; no configuration is read and no attributes are
            ' added.
            Case enumConfiguration.PT_PROC_USES_PROD
                m_sConfigType = "proc_uses_prod"
            Case enumConfiguration.PT_PROC_IMPLEMENTS_PROC
                SetDataProcImplementsProc(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TSA_FIRSTPROCESSES_PROD
                SetDataTSAFirstProcessesProd(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TSA_RUNSBEFORE_TSA
                SetDataTSARunsBeforeTSA(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TSA_MUSTPRECEDE_TSA
                SetDataTSAMustPrecedeTSA(oSessMan, oBDOProject)
            Case enumConfiguration.PT_TSA_USES_WORKER
                SetDataTSAusesWorker(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROCPLAN_RUNNINGON_PLANT
                SetDataProcplanRunningOnPlant(oSessMan, oBDOProject)
            Case enumConfiguration.PT_SHELF
                SetDataShelf(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF
                SetDataPartsbinToShelf(oSessMan, oBDOProject)
            Case enumConfiguration.PT_RELATION_FROM_CONTAINERAREA_TO_PARTSBIN
                SetDataPartsbinToContainerArea(oSessMan, oBDOProject)
            Case enumConfiguration.PT_RELATION_WORKPLACE_TO_BEHAVIOR
                SetDataWorkplaceToBehavior(oSessMan, oBDOProject)
            Case enumConfiguration.PT_RELATION_BEHAVIOR_TO_BEHAVIOR
                SetDataBehaviorToBehavior(oSessMan, oBDOProject)
            Case enumConfiguration.PT_SHELF_LIBRARY
                SetDataShelfLibrary(oSessMan, oBDOProject)
            Case enumConfiguration.PT_STD_PROC_LIBRARY
                SetDataStandardProcessLibrary(oSessMan, oBDOProject)
            Case enumConfiguration.PT_RELATION_PROC_TO_CALCMODEL
                SetDataProcToCalcModel(oSessMan, oBDOProject)
            Case enumConfiguration.PT_RELATION_LINE_TO_CALCMODEL
                SetDataLineToCalcModel(oSessMan, oBDOProject)
            Case enumConfiguration.PT_CALCMODEL
                SetDataCalcModel(oSessMan, oBDOProject)
            Case enumConfiguration.PT_LOCKED_AREA
                SetDataForLockedArea(oSessMan, oBDOProject)
            Case enumConfiguration.PT_PROC_ASSEMBLY_PROC
                SetDataProcAssemblyProc(oSessMan, oBDOProject)
        End Select
        SetData = True
        Exit Function
L0:
        If Err.Number <> 0 Then
            gReportError("C_PlantypeConfig::SetData", Err.Number, Err.Description, False, 16, "")
        End If
    End Function

    ''' <summary>
    ''' Appends user defined attributes listed under scCfgPath. The count comes from
    ''' UserDefinedCount, and entry i is read from scCfgPath &amp; "UserDefined" &amp; i with no
    ''' separator inserted. With a count of 2, the nodes read are scCfgPath followed by UserDefined1
    ''' and UserDefined2. Nothing is read when the default configuration is empty.
    ''' </summary>
    Private Sub lReadUdfAttributes(ByRef scCfgPath As String)
        On Error GoTo L0
        If modMain.oConfig.bDefaultConfigEmpty Then
            Exit Sub
        End If
        Dim bSearchable, bShowInDialog As Boolean
        Dim iCount As Short
        Dim dOutputfactor As Double
        Dim eDataType As enumDataType
        Dim eShowOnPage As enumPageMode
        Dim iUdf, iDecimalPlaces, iRowInDialog As Short
        Dim sAlignment, sDatatype, sUdfPath, sAttribute, sOutputfactor, sNameInDialog As String
        Dim vCount As Object
        Dim sbMessage As System.Text.StringBuilder
        With modMain.oCDataMan.oCE5_Client
            vCount = .oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, scCfgPath, "UserDefinedCount", 1)
            ' A count of zero or less skips the loop. The value must fit a Short; otherwise CShort
            ' raises an error, which ends the routine through L0.
            iCount = CShort(vCount)
            For iUdf = 1 To iCount
                sUdfPath = scCfgPath & "UserDefined" & CStr(iUdf)
                sAttribute = CStr(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "Attribute", 1))
                ' An attribute name already in the collection, whether fixed or from an earlier
                ' entry, is reported to the user and skipped. The loop then continues with the
                ' next index.
                If m_collAttributes.IsItem(sAttribute) Then
                    sbMessage = New System.Text.StringBuilder
                    With sbMessage
                        .AppendLine(TT("Error in user defined process attributes!"))
                        .Append(gFPrint(TT("The attribute '%1' is already defined."), sAttribute))
                        MsgBox(.ToString())
                    End With
                Else
                    eShowOnPage = CType(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "ShowOnPage", 1), enumPageMode)
                    sNameInDialog = CStr(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "NameInDialog", 1))
                    sDatatype = CStr(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "Datatype", 1))
                    ' The data type text is mapped to the enum, and the output factor text is
                    ' converted by gE5StrToCDbl, before both are stored.
                    eDataType = mapDataType(sDatatype)
                    bSearchable = CBool(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "Serchable", 1))
                    bShowInDialog = CBool(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "ShowInDialog", 1))
                    iDecimalPlaces = CShort(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "DecimalPlaces", 1))
                    sOutputfactor = CStr(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "Outputfactor", 1))
                    dOutputfactor = gE5StrToCDbl(sOutputfactor)
                    iRowInDialog = CShort(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "RowInDialog", 1))
                    sAlignment = CStr(.oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sUdfPath, "AlignmentInDialog", 1))
                    ' The attribute name serves as key and is passed again in the two following
                    ' positions. The True flag is passed for every user defined entry, while the
                    ' fixed entries elsewhere in this class pass False there.
                    m_collAttributes.Add(sAttribute, sAttribute, sAttribute, sNameInDialog, True, bShowInDialog, bSearchable, eDataType, iDecimalPlaces, dOutputfactor, eShowOnPage, iRowInDialog, sAlignment)
                End If
            Next
        End With
' Normal completion also falls through here; Err.Number is then 0 and nothing is reported. An
' error inside the loop stops the remaining entries, and those already added stay in the
' collection.
L0:
        If Err.Number <> 0 Then
            gReportError("C_PlantypeConfig::lReadUdfAttributes", Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

    ''' <summary>
    ''' Small reader bound to one session and project. It builds the path of a numbered attribute
    ''' node and reads one key from it, passing 1 as the last argument as the other reads in this
    ''' class do.
    ''' </summary>
    Private Class SDMHelper

        Private m_SDM As EPIPDCLIENTLib.IEP_SessionDataMng
        Private m_bdoProject As ERGOPLANDOIMPLLib.DOProjectRoot

        Public Sub New(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
                                 ByVal oBDOProject As ERGOPLANDOIMPLLib.DOProjectRoot)
            m_SDM = oSessMan
            m_bdoProject = oBDOProject
        End Sub


        ''' <summary>
        ''' The three public getters differ only in the key read from the numbered node: Attribute,
        ''' Datatype or Outputfactor.
        ''' </summary>
        Public Function GetAttributeEntry(ByVal scPathToAttributes As String, ByRef iIndex As Integer) As Object

            Return GetEntry(GetAbsolutePath(scPathToAttributes, iIndex), "Attribute")

        End Function

        Public Function GetDatatypeEntry(ByVal scPathToAttributes As String, ByRef iIndex As Integer) As Object

            Return GetEntry(GetAbsolutePath(scPathToAttributes, iIndex), "Datatype")

        End Function

        Public Function GetOutputfactorEntry(ByVal scPathToAttributes As String, ByRef iIndex As Integer) As Object

            Return GetEntry(GetAbsolutePath(scPathToAttributes, iIndex), "Outputfactor")

        End Function

        Protected Function GetEntry(ByRef scPath As String, ByRef scKey As String) As Object

            Return m_SDM.GetObjectDataVB(m_bdoProject, scPath, scKey, 1)

        End Function

        Protected Function GetAbsolutePath(ByRef scPathToAttributes As String, ByRef iIndex As Integer) As String

            ' For a path "X/" and index 3 this gives "X/Attribute3". The path must already end
            ' with whatever separator the node names need.
            Return scPathToAttributes + "Attribute" + CStr(iIndex)

        End Function

    End Class
End Class


''' <summary>
''' Keyed or unkeyed list of C_PlantypeConfig objects over a Visual Basic Collection. Positions are
''' therefore 1-based, and a key may appear only once.
''' </summary>
Friend Class C_PlantypeConfigColl
    Implements IEnumerable

	Private mCol As Collection

	''' <summary>
	''' Creates a new configuration, fills it through SetData, then stores it; the object is stored
	''' whatever SetData returns. An empty sKey adds without a key. A key already present makes
	''' mCol.Add raise an error, and the new object is not stored.
	''' </summary>
	Public Function Add(ByRef eConfiguration As enumConfiguration, Optional ByVal sKey As String = "") As C_PlantypeConfig

        Dim objNewMember As C_PlantypeConfig

        objNewMember = New C_PlantypeConfig

        objNewMember.SetData(eConfiguration)


		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If

		Add = objNewMember
		objNewMember = Nothing

	End Function


    ''' <summary>
    ''' Accepts either a 1-based position or a key string, as the underlying Collection does. An
    ''' unknown key or a position out of range raises an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As C_PlantypeConfig

        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property


	Public ReadOnly Property Count() As Integer

		Get
			Count = mCol.Count
		End Get
	End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

		GetEnumerator = mCol.GetEnumerator

	End Function

	''' <summary>
	''' Removes by position or key under the same rules as Item. Removing by position shifts later
	''' positions down by one.
	''' </summary>
	Public Sub Remove(ByRef vntIndexKey As Object)


		mCol.Remove(vntIndexKey)
	End Sub

    Private Sub Class_Initialize()


        'creates the collection when this class is created
        mCol = New Collection
    End Sub
    ''' <summary>
    ''' Creates the backing collection before any Add, so a new instance is empty but usable.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()

        'destroys collection when this class is terminated
        mCol = Nothing
    End Sub

End Class

''' <summary>
''' Settings of a balancing run with their defaults. Most values are plain public fields, while
''' dCalculationPeriod, lNumberOffset, lMultiCycleMaximum and dSchranke are properties over private
''' fields.
''' </summary>
Friend Class C_SettingBalancing


	Public sName As String
	Public vCreationDate As Object 'Document Property
	Public vModificationDate As Object 'Document Property
	Public bSaveUserData As Boolean


    Private m_dSchranke As Double
    Private m_lNumberOffset As Integer
    Private m_lMultiCycleMaximum As Integer

    Public oTimePremises As C_TimePremises
    Private m_dCalculationPeriod As Double
    Public eProcSelection As enumProcessSelection
    Public eWPSelection As enumWPSelection
    Public lMaxStations As Integer
    Public eLogisticsPlanning As enumLogisticsPlanning
    'custom obj layout
    Public m_chkFreePlacement As Integer 'is free placement chosen ?
    Public m_NoOfRows As Integer
    Public m_WalkWy As Double
    Public m_SnapDist As Double
    Public m_Snap As Integer
    Public m_MarkMatArea As Integer
    Public m_color As Color


    ''' <summary>
    ''' Sets defaults: at most 500 stations, a multi-cycle maximum of 2, dSchranke of 2 set through
    ''' its property so no workplace is updated, one row, and 0.1 for walkway and snap distance.
    ''' m_dCalculationPeriod stays 0, so dCalculationPeriod reports the default takt time of the new
    ''' time premises until a positive value is set.
    ''' </summary>
    Private Sub Class_Initialize()

        eProcSelection = enumProcessSelection.SR_WEIGHT_SUM
        eWPSelection = enumWPSelection.WPS_USE_MINLOAD
        m_lMultiCycleMaximum = 2
        lMaxStations = 500
        dSchranke = 2
        oTimePremises = New C_TimePremises
        vCreationDate = Now
        vModificationDate = Now
        m_NoOfRows = 1
        m_WalkWy = 0.1
        m_SnapDist = 0.1
        m_color = Control.DefaultBackColor
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    ''' <summary>
    ''' Copies each setting from oSettings field by field, including the raw calculation period, so
    ''' a stored zero stays zero and keeps falling back. oTimePremises is not copied here; this
    ''' instance keeps its own object, and Clone then replaces it.
    ''' </summary>
    Public Sub SetDataClone(ByRef oSettings As C_SettingBalancing)

        Me.sName = oSettings.sName
        Me.vCreationDate = oSettings.vCreationDate
        Me.vModificationDate = oSettings.vModificationDate
        Me.dSchranke = oSettings.dSchranke
        Me.bSaveUserData = oSettings.bSaveUserData
        Me.lNumberOffset = oSettings.lNumberOffset
        Me.eProcSelection = oSettings.eProcSelection
        Me.eWPSelection = oSettings.eWPSelection
        Me.lMultiCycleMaximum = oSettings.lMultiCycleMaximum
        Me.lMaxStations = oSettings.lMaxStations
        Me.eLogisticsPlanning = oSettings.eLogisticsPlanning
        Me.m_dCalculationPeriod = oSettings.m_dCalculationPeriod
        Me.m_chkFreePlacement = oSettings.m_chkFreePlacement


        Me.m_color = oSettings.m_color


        Me.m_NoOfRows = oSettings.m_NoOfRows
        Me.m_Snap = oSettings.m_Snap
        Me.m_SnapDist = oSettings.m_SnapDist
        Me.m_WalkWy = oSettings.m_WalkWy
        Me.m_MarkMatArea = oSettings.m_MarkMatArea
    End Sub

    Public Function GetDefaultTimePremises() As C_TimePremises
        Return oTimePremises.Clone
    End Function


    ''' <summary>
    ''' A positive stored period wins, while 0 or a negative value falls back to
    ''' oTimePremises.dDefaultTaktTime. After setting 45 the getter returns 45; after setting 0 it
    ''' returns the default takt time of the current time premises.
    ''' </summary>
    Public Property dCalculationPeriod() As Double
        Get
            If m_dCalculationPeriod > 0 Then
                dCalculationPeriod = m_dCalculationPeriod
            Else
                dCalculationPeriod = oTimePremises.dDefaultTaktTime
            End If
        End Get
        Set(ByVal Value As Double)
            m_dCalculationPeriod = Value
        End Set
    End Property

    Friend Property lNumberOffset() As Integer
        Get

            lNumberOffset = m_lNumberOffset
            Exit Property
        End Get
        Set(ByVal Value As Integer)

            If Value <> m_lNumberOffset Then
                m_lNumberOffset = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Plain accessor: setting the value here does not update workplaces; SetMultiCycleMaximum does
    ''' that as well.
    ''' </summary>
    Friend Property lMultiCycleMaximum() As Integer
        Get

            lMultiCycleMaximum = m_lMultiCycleMaximum
            Exit Property
        End Get
        Set(ByVal Value As Integer)
            m_lMultiCycleMaximum = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the new maximum, then calls UpdateAfterBalance(True, False) on every workplace of
    ''' every station in modMain.oCDAta.oLine. That line and its station collection must therefore
    ''' be set before calling.
    ''' </summary>
    Friend Sub SetMultiCycleMaximum(ByVal vData As Integer)
        m_lMultiCycleMaximum = vData
        For Each oStation As CD_Station In modMain.oCDAta.oLine.collStations
            For Each oWp As CD_Workplace In oStation.collWorkPlace
                oWp.UpdateAfterBalance(True, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Plain accessor like lMultiCycleMaximum; SetdSchranke is the variant that also refreshes
    ''' workplaces.
    ''' </summary>
    Friend Property dSchranke() As Double
        Get

            dSchranke = m_dSchranke
            Exit Property
        End Get
        Set(ByVal Value As Double)
            m_dSchranke = Value

        End Set
    End Property
    ''' <summary>
    ''' Same store-then-refresh pass over all stations and workplaces as SetMultiCycleMaximum,
    ''' applied to dSchranke.
    ''' </summary>
    Friend Function SetdSchranke(ByVal vData As Double) As Object
        m_dSchranke = vData
        For Each oStation As CD_Station In modMain.oCDAta.oLine.collStations
            For Each oWp As CD_Workplace In oStation.collWorkPlace
                oWp.UpdateAfterBalance(True, False)
            Next
        Next

    End Function
    ''' <summary>
    ''' Settings are copied by SetDataClone, and the copy's time premises field then receives the
    ''' result of this instance's oTimePremises.Clone rather than the same reference.
    ''' </summary>
    Public Function Clone() As C_SettingBalancing
        Dim osettings As New C_SettingBalancing
        osettings.SetDataClone(Me)
        osettings.oTimePremises = Me.oTimePremises.Clone
        Clone = osettings
    End Function


End Class
