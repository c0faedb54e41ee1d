' Holds the set of features enabled for this run and answers which ones are on. InitVersion reads
' attributes of the "balancing" type from the client's configuration factory to set the mode flags
' and some global settings. InitFeatures then fills the feature collection with a fixed list plus
' one group chosen by those flags, so InitVersion must run first for that final branch to see
' them. Features are stored keyed by the enum member's name: IsFeatureSet tests that key directly,
' while GetFeatureValues scans for the stored number and text.
Option Strict Off
Option Explicit On
Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib
Friend Class C_Feature
    ''' <summary>
    ''' Created in the constructor and keyed by feature name. Adding a feature that is already
    ''' present makes the underlying Collection throw, so each feature may be added only once across
    ''' InitVersion and InitFeatures.
    ''' </summary>
    Private m_FeatureList As C_FeatureColl

    Private _isAddPVAuto As Boolean = False
    Public ReadOnly Property IsAddPVAuto() As Boolean
        Get
            Return _isAddPVAuto
        End Get
    End Property

    Private _isDC As Boolean = False
    Public ReadOnly Property IsDC() As Boolean
        Get
            Return _isDC
        End Get
    End Property

    Private _isPMS As Boolean = False
    Public ReadOnly Property IsPMS() As Boolean
        Get
            Return _isPMS
        End Get
    End Property

    Private _IsAdvMatPlan As Boolean = False
    Public ReadOnly Property IsAdvMatPlan() As Boolean
        Get
            ' Advanced material planning only counts when the balancing settings have free
            ' placement switched on (value 1). Otherwise False is returned, even after
            ' InitFeatures has set the flag.
            If modMain.oCDAta.oCSettings.oBalancing.m_chkFreePlacement = 1 Then
                Return _IsAdvMatPlan
            Else
                Return False
            End If
        End Get
    End Property


    ''' <summary>
    ''' Starts True, and nothing in this class changes it.
    ''' </summary>
    Private _isMergeIndependent As Boolean = True
    Public ReadOnly Property IsMergeIndependent() As Boolean
        Get
            Return _isMergeIndependent
        End Get
    End Property

    Private _IsNewLockedArea As Boolean = False
    Public ReadOnly Property IsNewLockedArea() As Boolean
        Get
            ' The field is forced to True before the test, so this getter returns True whatever
            ' InitFeatures or the field initializer set.
            _IsNewLockedArea = True
            If _IsNewLockedArea Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sets each flag from whether an attribute is present, never from its value. Example: a
    ''' configuration carrying isdc but not ispms yields IsDC True and IsPMS False.
    ''' </summary>
    Public Sub InitVersion(ByRef oCE5_Client As CE5_Client)


        Dim oConfigFactory As EPConfigFactory
        Dim oEPType As IEPType
        Dim oEPAttr As IEPAttribute


        oConfigFactory = oCE5_Client.GetConfigFactory
        oEPType = oConfigFactory.GetType("balancing", "")


        oEPAttr = oEPType.GetAttribute("isdc")
        If oEPAttr Is Nothing Then
            _isDC = False
        Else
            _isDC = True
        End If

        oEPAttr = oEPType.GetAttribute("ispms")
        If oEPAttr Is Nothing Then
            _isPMS = False
        Else
            If _isDC Then
                ' InitFeatures checks IsDC before IsPMS, so the PMS group could never be reached
                ' with both set. Having both is rejected here instead, and _isPMS stays False when
                ' this throws.
                Throw New ApplicationException(modS_Language.TT("isDC combined with isPMS"))
            End If
            _isPMS = True
        End If

        oEPAttr = oEPType.GetAttribute("isaddpvauto")
        If Not oEPAttr Is Nothing Then
            _isAddPVAuto = True
        End If

        oEPAttr = oEPType.GetAttribute("isvm")
        If oEPAttr Is Nothing Then
            ' Besides the local flags, the planning mode and the part-loading choice are written
            ' straight into the global settings object.
            oGlobalSettings.ePlanningMode = enumPlanningMode.PM_WORKPLANS
        Else
            oGlobalSettings.ePlanningMode = enumPlanningMode.PM_VARIANT_MATRIX
        End If

        oEPAttr = oEPType.GetAttribute("use_part_instance_model")
        If oEPAttr Is Nothing Then
            oGlobalSettings.bLoadPartsPerInstanceModel = False
        Else
            oGlobalSettings.bLoadPartsPerInstanceModel = True
            ' This is the only feature added here, so InitFeatures must not add it again or the
            ' keyed Collection throws.
            Call m_FeatureList.Add(enumFeature.F_LOAD_PARTS_BY_INSTANCE_MODEL)
        End If
    End Sub


    ''' <summary>
    ''' Adds the features every run gets, then one group picked by the flags from InitVersion. Call
    ''' it once only: repeating it adds the same keys again and the Collection throws.
    ''' </summary>
    Public Sub InitFeatures()

        Call m_FeatureList.Add(enumFeature.F_WORKING_HEIGHT)
        Call m_FeatureList.Add(enumFeature.F_WORKPLACE_VIEW)
        Call m_FeatureList.Add(enumFeature.F_CONSISTENCY_CHECK)

        ' The only entry carrying text, which GetFeatureValues hands back as sFeatureString. Every
        ' other entry keeps the default value and string of Add.
        Call m_FeatureList.Add(enumFeature.F_APPLICATION_TITLE, , TT("Automatic Line Balancing"))

        Call m_FeatureList.Add(enumFeature.F_SWITCH_CONTAINER_SIDE)
        Call m_FeatureList.Add(enumFeature.F_WORKPLACE_CONFIGURATION)
        Call m_FeatureList.Add(enumFeature.F_WALKWAY_VIEW)
        Call m_FeatureList.Add(enumFeature.F_MOVE_CONTAINER)
        Call m_FeatureList.Add(enumFeature.F_SHOW_PART_GRAPHIC)
        Call m_FeatureList.Add(enumFeature.F_R12)
        Call m_FeatureList.Add(enumFeature.F_CALCULATION_PERIOD)
        Call m_FeatureList.Add(enumFeature.F_SHOW_EXTENDED_STATISTIC_VALUES)
        Call m_FeatureList.Add(enumFeature.F_MAXCAR)
        Call m_FeatureList.Add(enumFeature.F_MODELMIX)
        Call m_FeatureList.Add(enumFeature.F_ALTER_OPTION_PROC)
        Call m_FeatureList.Add(enumFeature.F_SHELVES)
        Call m_FeatureList.Add(enumFeature.F_MATERIAL_PLANING_LOGISTIK)
        Call m_FeatureList.Add(enumFeature.F_RENAME_WORKPLACE)
        Call m_FeatureList.Add(enumFeature.F_R13)
        Call m_FeatureList.Add(enumFeature.F_SAME_PROC_IN_DIFFERENT_PG)
        Call m_FeatureList.Add(enumFeature.F_USE_PROCESS_COLOR_CONTRAST)
        Call m_FeatureList.Add(enumFeature.F_50_WORKPLACES)
        Call m_FeatureList.Add(enumFeature.F_COPY_PROCESSGRAPH_ON_SAVEAS)
        Call m_FeatureList.Add(enumFeature.F_R14)
        Call m_FeatureList.Add(enumFeature.F_SHOW_MOVING_CAR)
        Call m_FeatureList.Add(enumFeature.F_R15)
        Call m_FeatureList.Add(enumFeature.F_UPDATE_PROCESSES_FROM_E5)
        Call m_FeatureList.Add(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS)

        Call m_FeatureList.Add(enumFeature.F_R16)

        Call m_FeatureList.Add(enumFeature.F_R17)
        Call m_FeatureList.Add(enumFeature.F_SHELFLEVEL_ATTRIBUTES)

        'R18 Locked Area in stations 
        Call m_FeatureList.Add(enumFeature.F_LOCKED_AREAS)
        Call m_FeatureList.Add(enumFeature.F_ENHANCED_LOGISTICS)
        Call m_FeatureList.Add(enumFeature.F_PRODUCTIONLINE)
        Call m_FeatureList.Add(enumFeature.F_R18)
        Call m_FeatureList.Add(enumFeature.F_SHOW_USER_DEFINED_PROC_ATTRIBUTES_IN_PROCESSLIST)

        ' Setting the backing field here is what lets IsAdvMatPlan return True once free placement
        ' is on.
        _IsAdvMatPlan = True
        Call m_FeatureList.Add(enumFeature.F_ADVANCED_MATERIAL_PLANNING)

        _IsNewLockedArea = True
        Call m_FeatureList.Add(enumFeature.F_INDEPENDENT_LOCKED_AREA)
        Call m_FeatureList.Add(enumFeature.F_INDEPENDENT_MERGE)
        
        ' The DC case adds seven features, the PMS case two and the remaining case four, with
        ' F_CHECK_STATIONHEIGHT in all three.
        If Me.IsDC Then
            Call m_FeatureList.Add(enumFeature.F_DC_CONFIG)
            Call m_FeatureList.Add(enumFeature.F_BODY_DIRECTION)
            Call m_FeatureList.Add(enumFeature.F_AUTO_INSERT_DRIFT)
            Call m_FeatureList.Add(enumFeature.F_CHECK_STATIONHEIGHT)
            Call m_FeatureList.Add(enumFeature.F_CREATE_TSAS)
            Call m_FeatureList.Add(enumFeature.F_SHOW_PROC_NR_AND_AP_NAME)
            Call m_FeatureList.Add(enumFeature.F_ADD_SIMILAR_VARIANT_MODE)
        Else
            If Me.IsPMS Then
                Call m_FeatureList.Add(enumFeature.F_PART_AND_MODULE_SUPPLIER)
                Call m_FeatureList.Add(enumFeature.F_CHECK_STATIONHEIGHT)
            Else
                Call m_FeatureList.Add(enumFeature.F_BODY_DIRECTION)
                Call m_FeatureList.Add(enumFeature.F_AUTO_INSERT_DRIFT)
                Call m_FeatureList.Add(enumFeature.F_CHECK_STATIONHEIGHT)
                Call m_FeatureList.Add(enumFeature.F_CREATE_TSAS)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up by key, which is the enum member's name as C_FeatureColl.Add stored it, so no scan
    ''' is needed.
    ''' </summary>
    Public Function IsFeatureSet(ByRef efFeature As enumFeature) As Boolean

        If m_FeatureList.m_Col.Contains(efFeature.ToString()) Then
            IsFeatureSet = True
        Else
            IsFeatureSet = False
        End If

    End Function


    ''' <summary>
    ''' Copies the matching entry's value and text into the ByRef arguments. When no entry matches,
    ''' it returns False and leaves both arguments as the caller passed them.
    ''' </summary>
    Public Function GetFeatureValues(ByVal efFeature As enumFeature, _
                                     ByRef dFeatureValue As Double, _
                                     ByRef sFeatureString As String) As Boolean
        Dim oFeatureValue As C_FeatureValue
		Dim bResult As Boolean = False

        ' For Each over the Collection yields the stored C_FeatureValue objects, so the loop
        ' compares feature numbers rather than the string keys.
        For Each oFeatureValue In m_FeatureList.m_Col
            If oFeatureValue.efFeatureNumber = efFeature Then
                bResult = True
                dFeatureValue = oFeatureValue.dFeatureValue
                sFeatureString = oFeatureValue.sFeatureString
                Exit For
            End If
        Next
		Return bResult
    End Function

    Public Sub New()
        ' The collection must exist before InitVersion or InitFeatures add to it.
        m_FeatureList = New C_FeatureColl
    End Sub
End Class
