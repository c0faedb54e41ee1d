' Holds the balancing configuration's plan types and loads, maps, saves and resets the user
' settings of the balancing view. Init must run first: it records whether configuration defaults
' exist, fills m_collPlantypes with one entry per enumConfiguration value, then calls
' SettingsLoad, InitValueLists and CheckUdfAttributeTypes. SettingsLoad layers hard-coded values,
' the configuration defaults and the user's own values, pushing each layer into oGlobalSettings
' and the balancing settings through SettingsLoadMapData, so a later layer overwrites an earlier
' one. GetAttName and the GetPTValue, GetPTType and GetPTAtt lookups each wrap an Ex variant that
' does the search, reporting any exception and falling back to the caller's default. SettingsSave
' writes the user settings section, SettingsReset deletes it, and both commit.
Option Strict Off
Option Explicit On
Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib

Friend Class C_Configuration
    Inherits Object

    ''' <summary>
    ''' True when Init found no line Type in the primary session data. SettingsLoad then skips the
    ''' configuration-defaults pass and applies only hard-coded and user values.
    ''' </summary>
    Private m_bDefaultConfigEmpty As Boolean


#Region " SDM Configuration Settings "

    ''' <summary>
    ''' Returns the configured name of an attribute. Any exception from the search is reported
    ''' without stopping, and the caller's sDefault comes back instead.
    ''' </summary>
    Public Function GetAttName(ByRef eBalancingConfig As enumConfiguration, ByVal sAttrib As String, Optional ByRef sDefault As String = "") As String
        Try
            Return GetAttNameEx(eBalancingConfig, sAttrib, sDefault)
        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Takes the first plan type whose eConfiguration matches, then the first of its attributes
    ''' whose sIntern equals sAttrib ignoring case, and returns that attribute's sConfig. Example:
    ''' sAttrib "name" matches an sIntern of "NAME" and yields its sConfig. If no plan type or
    ''' attribute matches, or the matched sConfig is empty, sDefault is returned.
    ''' </summary>
    Public Function GetAttNameEx(ByRef eBalancingConfig As enumConfiguration, ByVal sAttrib As String, Optional ByRef sDefault As String = "") As String
        Dim iAttribAnz As Integer
        Dim iNum As Integer
        Dim iAttNr As Integer
        Dim iAttNumber As Integer
        Dim oAttConfig As C_AttributeConfig
        Dim oPTConfig As C_PlantypeConfig
        Dim bFound As Boolean
        Dim sGetAttName As String = ""

        iNum = m_collPlantypes.Count
        For iAttNr = 1 To iNum
            ' Reset for each plan type, so a matching plan type without the attribute lets the
            ' search go on through later entries.
            bFound = False
            If eBalancingConfig = m_collPlantypes.Item(iAttNr).eConfiguration Then
                iAttribAnz = m_collPlantypes.Item(iAttNr).collAttributes.Count
                For iAttNumber = 1 To iAttribAnz
                    ' UCase on both sides makes the match case-insensitive.
                    If UCase(m_collPlantypes.Item(iAttNr).collAttributes.Item(iAttNumber).sIntern) = UCase(sAttrib) Then
                        sGetAttName = m_collPlantypes.Item(iAttNr).collAttributes.Item(iAttNumber).sConfig
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound = True Then
                Exit For
            End If
        Next

        ' An empty result covers both cases: nothing matched, or the match had an empty configured
        ' name.
        If String.IsNullOrEmpty(sGetAttName) Then
            sGetAttName = sDefault
        End If

        Return sGetAttName
    End Function

    ''' <summary>
    ''' Same error-to-default wrapper as GetAttName, here around GetPTValueEx.
    ''' </summary>
    Public Function GetPTValue(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As String = "") As String
        Try
            Return GetPTValueEx(eConfiguration, sDefault)
        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Returns sConfigValue of the first plan type with this configuration. It returns sDefault
    ''' when none matches or the value is empty.
    ''' </summary>
    Public Function GetPTValueEx(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As String = "") As String
        Dim iAttNr As Integer
        Dim iNum As Integer

        GetPTValueEx = ""
        iNum = m_collPlantypes.Count
        For iAttNr = 1 To iNum
            If eConfiguration = m_collPlantypes.Item(iAttNr).eConfiguration Then
                GetPTValueEx = m_collPlantypes.Item(iAttNr).sConfigValue
                Exit For
            End If
        Next

        If String.IsNullOrEmpty(GetPTValueEx) Then
            GetPTValueEx = sDefault
        End If
    End Function

    ''' <summary>
    ''' Same error-to-default wrapper, here around GetPTTypeEx.
    ''' </summary>
    Public Function GetPTType(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As String = "") As String
        Try
            Return GetPTTypeEx(eConfiguration, sDefault)
        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Same search as GetPTValueEx but returns sConfigType. Here sDefault is an Object and goes
    ''' through CStr only when the result is empty.
    ''' </summary>
    Public Function GetPTTypeEx(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As Object = "") As String
        Dim iAttNr As Integer
        Dim iNum As Integer

        GetPTTypeEx = ""
        iNum = m_collPlantypes.Count
        For iAttNr = 1 To iNum
            If eConfiguration = m_collPlantypes.Item(iAttNr).eConfiguration Then
                GetPTTypeEx = m_collPlantypes.Item(iAttNr).sConfigType
                Exit For
            End If
        Next

        If String.IsNullOrEmpty(GetPTTypeEx) Then
            GetPTTypeEx = CStr(sDefault)
        End If
    End Function

    ''' <summary>
    ''' Same error-to-default wrapper, here around GetPTAttEx.
    ''' </summary>
    Public Function GetPTAtt(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As String = "") As String
        Try
            Return GetPTAttEx(eConfiguration, sDefault)
        Catch ex As Exception
            Call gReportErrorEx(ex, False, 16)
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Same search again, returning sConfigAttribute and falling back to sDefault on no match or an
    ''' empty value.
    ''' </summary>
    Public Function GetPTAttEx(ByRef eConfiguration As enumConfiguration, Optional ByRef sDefault As String = "") As String
        Dim iAttNr As Integer
        Dim iNum As Integer

        GetPTAttEx = ""
        iNum = m_collPlantypes.Count
        For iAttNr = 1 To iNum
            If eConfiguration = m_collPlantypes.Item(iAttNr).eConfiguration Then
                GetPTAttEx = m_collPlantypes.Item(iAttNr).sConfigAttribute
                Exit For
            End If
        Next

        If String.IsNullOrEmpty(GetPTAttEx) Then
            GetPTAttEx = sDefault
        End If
    End Function

    ''' <summary>
    ''' Returns the attribute collection of the first plan type with this configuration, or a new
    ''' empty collection when none matches, so both normal paths give callers something to loop
    ''' over. Only the error path returns Nothing, after reporting the error.
    ''' </summary>
    Public Function GetPTAttributes(ByRef eConfiguration As enumConfiguration) As C_AttributeConfigColl
        Dim oPTConfig As C_PlantypeConfig
        On Error GoTo ErrorHandler
        Dim iAttNr As Short
        Dim iNum As Short

        ' CShort limits the count to 32767. A larger count raises an overflow, which goes to
        ' ErrorHandler.
        iNum = CShort(m_collPlantypes.Count)
        For iAttNr = 1 To iNum
            If eConfiguration = m_collPlantypes.Item(iAttNr).eConfiguration Then
                oPTConfig = m_collPlantypes.Item(iAttNr)
                Exit For
            End If
        Next

        If Not oPTConfig Is Nothing Then
            Return oPTConfig.collAttributes
        End If
        ' no plan type configured (the XML source reads none): no attributes
        Return New C_AttributeConfigColl

' Reached only through an error, since both normal paths return above.
ErrorHandler:
        GetPTAttributes = Nothing
        Call gReportError("C_Configuration::GetPTAttributes", Err.Number, Err.Description, False, 16, "")
    End Function

    ''' <summary>
    ''' Applies the user settings in three layers. First come the hard-coded values below, then the
    ''' configuration defaults read with 1 (skipped when m_bDefaultConfigEmpty is set), then the
    ''' user values read with 2. After each layer, SettingsLoadMapData pushes the current variables
    ''' out, so the last layer that supplies a value wins. Returns False only if an error reached
    ''' the handler.
    ''' </summary>
    Public Function SettingsLoad(ByRef oCE5_Client As CE5_Client) As Boolean
        ' Stays Nothing unless set just below or by a read. SettingsLoadMapData skips Nothing, so
        ' the global flag then keeps its current value.
        Dim vLoadPartsByInstanceModel As Object
        Dim bShowStandardProcesses As Boolean
        On Error GoTo ErrorHandler
        Dim vPartLoadOption As Object
        Dim vSaveTSAs As Object
        Dim lNodeHeight As Integer
        Dim lNodeWidth As Integer
        Dim sSection As String
        Dim b8BitColorMode As Boolean
        Dim bEnableUndo As Boolean
        Dim bHeightMan As Boolean
        Dim vLastSeaAttr As Object
        Dim bLockProcesses As Boolean
        Dim vLogisticsPlanning As Object
        Dim bManageShelves As Boolean
        Dim bMergeTools As Boolean
        Dim bMoveIdenticalProcess As Boolean
        Dim bRotateContainers As Boolean
        Dim bSAAttribut As Boolean = True
        Dim vScalingMode As Object
        Dim bShowAVOName As Boolean
        Dim bShowAVONummer As Boolean
        Dim bShowConCheck As Boolean
        Dim bShowPartName As Boolean
        Dim bShowResVioDlg As Boolean
        Dim bUnbelegte As Boolean = False

        ' Hard-coded values, used where no stored setting replaces them. vLastSeaAttr starts
        ' empty, and bShowStandardProcesses keeps the Boolean default False.
        bHeightMan = False
        bEnableUndo = True
        bShowAVONummer = True
        bShowAVOName = False
        lNodeWidth = 1200
        lNodeHeight = 500
        bManageShelves = True
        bLockProcesses = True
        b8BitColorMode = False
        vScalingMode = enumBalancing2DScaleModes.SB_NONE
        bShowPartName = False
        vLastSeaAttr = ""
        vLogisticsPlanning = enumLogisticsPlanning.LP_NONE
        bMoveIdenticalProcess = True
        vSaveTSAs = enumTSAOptions.TSA_AskForTSAs
        vPartLoadOption = 0
        bMergeTools = False
        bRotateContainers = False
        SettingsLoad = True
        bShowResVioDlg = True
        bShowConCheck = True
        sSection = "Balancing/configuration/ALB/UserSettings"

        If Not oGlobalSettings.bLoadPartsPerInstanceModel Then
            vLoadPartsByInstanceModel = False
        End If

        ' The first mapping applies the hard-coded layer before any session data is read.
        Call SettingsLoadMapData(bSAAttribut, bUnbelegte, bHeightMan, bEnableUndo, bShowAVONummer, bShowAVOName, lNodeWidth, lNodeHeight, bManageShelves, bLockProcesses, b8BitColorMode, vScalingMode, bShowPartName, vLastSeaAttr, vLogisticsPlanning, vLoadPartsByInstanceModel, bShowResVioDlg, bShowConCheck, vSaveTSAs, bMoveIdenticalProcess, bMergeTools, bRotateContainers, bShowStandardProcesses, vPartLoadOption)

        sSection = "Balancing/configuration/ALB/UserSettings"

        ' default settings of the balancing configuration
        If Not m_bDefaultConfigEmpty Then
            ' Each read takes its variable ByRef, so whatever the call leaves in it feeds the
            ' mapping at the end of this block.
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowOption", bSAAttribut)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "Manage", bUnbelegte)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "HeightManage", bHeightMan)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "Undo", bEnableUndo)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowProcNumber", bShowAVONummer)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowProcName", bShowAVOName)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "NodeWidth", lNodeWidth)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "NodeHeight", lNodeHeight)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ManageShelves", bManageShelves)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "LockProcesses", bLockProcesses)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "2DScalingMode", vScalingMode)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "8BitColorMode", b8BitColorMode)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowPartsName", bShowPartName)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowRestrictionDlg", bShowResVioDlg)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowConsistencyCheck", bShowConCheck)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "LogisticsPlanning", vLogisticsPlanning)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "LoadPartsByInstanceModel", vLoadPartsByInstanceModel)
            ' SaveTSAs and ShowStandardProcesses are read only in this configuration pass, never
            ' in the user pass below.
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "SaveTSAs", vSaveTSAs)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "MergeTools", bMergeTools)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "MoveIdenticalProcess", bMoveIdenticalProcess)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "RotateContainers", bRotateContainers)
            oCE5_Client.GetSDMObjectDataVB(1, sSection, "ShowStandardProcesses", bShowStandardProcesses)
            ' The part load option is read only when IsDC holds, just as SettingsLoadMapData
            ' applies it only then.
            If oFeature.IsDC Then
                oCE5_Client.GetSDMObjectDataVB(1, sSection, "LoadPart", vPartLoadOption)
            End If

            Call SettingsLoadMapData(bSAAttribut, bUnbelegte, bHeightMan, bEnableUndo, bShowAVONummer, bShowAVOName, lNodeWidth, lNodeHeight, bManageShelves, bLockProcesses, b8BitColorMode, vScalingMode, bShowPartName, vLastSeaAttr, vLogisticsPlanning, vLoadPartsByInstanceModel, bShowResVioDlg, bShowConCheck, vSaveTSAs, bMoveIdenticalProcess, bMergeTools, bRotateContainers, bShowStandardProcesses, vPartLoadOption)
        End If

        ' user specific settings
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowOption", bSAAttribut)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "Manage", bUnbelegte)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "HeightManage", bHeightMan)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "Undo", bEnableUndo)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowProcNumber", bShowAVONummer)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowProcName", bShowAVOName)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "NodeWidth", lNodeWidth)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "NodeHeight", lNodeHeight)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ManageShelves", bManageShelves)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "LockProcesses", bLockProcesses)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "2DScalingMode", vScalingMode)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "8BitColorMode", b8BitColorMode)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowPartsName", bShowPartName)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowRestrictionDlg", bShowResVioDlg)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "ShowConsistencyCheck", bShowConCheck)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "LogisticsPlanning", vLogisticsPlanning)
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "LoadPartsByInstanceModel", vLoadPartsByInstanceModel)
        ' LastSearchedAttribute is read only from the user values. Without such a value, the
        ' initial empty string is what gets mapped.
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "LastSearchedAttribute", vLastSeaAttr)
        If oFeature.IsDC Then
            oCE5_Client.GetSDMObjectDataVB(2, sSection, "LoadPart", vPartLoadOption)
        End If

        ' MergeTools, and RotateContainers below, are taken from the user values only when
        ' IsSomething holds for the line's nodes sorted by name. Otherwise the earlier layers'
        ' values stay.
        If IsSomething(oCE5_Client.oBDO_Line.GetChildrenSorted("nodes", "name", -1)) Then
            oCE5_Client.GetSDMObjectDataVB(2, sSection, "MergeTools", bMergeTools)
        End If
        oCE5_Client.GetSDMObjectDataVB(2, sSection, "MoveIdenticalProcess", bMoveIdenticalProcess)
        If IsSomething(oCE5_Client.oBDO_Line.GetChildrenSorted("nodes", "name", -1)) Then
            oCE5_Client.GetSDMObjectDataVB(2, sSection, "RotateContainers", bRotateContainers)
        End If

        ' The final mapping makes the user layer win over both earlier layers.
        Call SettingsLoadMapData(bSAAttribut, bUnbelegte, bHeightMan, bEnableUndo, bShowAVONummer, bShowAVOName, lNodeWidth, lNodeHeight, bManageShelves, bLockProcesses, b8BitColorMode, vScalingMode, bShowPartName, vLastSeaAttr, vLogisticsPlanning, vLoadPartsByInstanceModel, bShowResVioDlg, bShowConCheck, vSaveTSAs, bMoveIdenticalProcess, bMergeTools, bRotateContainers, bShowStandardProcesses, vPartLoadOption)

' Normal flow also falls through to this label. Only a non-zero Err.Number is reported, and only
' that turns the result to False.
ErrorHandler:
        If Err.Number <> 0 Then
            Call gReportError("C_Configuration::SettingsLoad", Err.Number, Err.Description, False, 16, "")
            SettingsLoad = False
        End If
    End Function

    ''' <summary>
    ''' Copies each non-Nothing value into oGlobalSettings, oCV_Balancing or the balancing settings
    ''' in oCDAta, converting flags with gCBool and the rest with CInt, CStr or CType. A Nothing
    ''' argument leaves its target untouched, which lets SettingsLoad call this once per layer
    ''' without undoing earlier layers.
    ''' </summary>
    Private Sub SettingsLoadMapData(ByRef vSAAttribut As Object, ByRef vUnbelegte As Object, ByRef vHeightMan As Object, ByRef vEnableUndo As Object, ByRef vShowAVONummer As Object, ByRef vShowAVOName As Object, ByRef vNodeWidth As Object, ByRef vNodeHeight As Object, ByRef vManageShelves As Object, ByRef vLockProcesses As Object, ByRef v8BitColorMode As Object, ByRef vScalingMode As Object, ByRef vShowPartName As Object, ByRef vLastSeaAttr As Object, ByRef vLogisticsPlanning As Object, ByRef vLoadPartsByInstanceModel As Object, ByRef vShowResVioDlg As Object, ByRef vShowConCheck As Object, ByVal eSaveTSAs As Object, ByRef vMoveIdenticalProcess As Object, ByRef vMergeToolsAutomatically As Object, ByRef vRotateContainers As Object, ByRef vShowStandardPrcocesses As Object, ByRef ePartLoadOptions As Object)
        Dim sMsg As String

        ' With IsPMS, deleting empty stations is always switched off and the Manage value is
        ' ignored; otherwise Manage sets it. Shelf handling follows ManageShelves in both
        ' branches.
        If oFeature.IsPMS Then
            oGlobalSettings.bDeleteEmptyStationsValue = False
            If Not IsNothing(vManageShelves) Then oGlobalSettings.bAutomaticShelfHandling = gCBool(vManageShelves)
        Else
            If Not IsNothing(vUnbelegte) Then oGlobalSettings.bDeleteEmptyStationsValue = gCBool(vUnbelegte)
            If Not IsNothing(vManageShelves) Then oGlobalSettings.bAutomaticShelfHandling = gCBool(vManageShelves)
        End If

        If Not IsNothing(vSAAttribut) Then oGlobalSettings.bIndicateSAAttribut = gCBool(vSAAttribut)
        If Not IsNothing(vHeightMan) Then oGlobalSettings.bAutomaticHeightHandling = gCBool(vHeightMan)
        If Not IsNothing(vEnableUndo) Then oGlobalSettings.bUndo = gCBool(vEnableUndo)
        If Not IsNothing(vShowAVONummer) Then oGlobalSettings.bShowAVONummer = gCBool(vShowAVONummer)
        If Not IsNothing(vShowAVOName) Then oGlobalSettings.bShowAVOName = gCBool(vShowAVOName)
        ' CInt rounds to the nearest integer with ties to even, so a width of 1200.5 becomes 1200
        ' and 1201.5 becomes 1202. SettingsSave writes these sizes as Doubles.
        If Not IsNothing(vNodeWidth) Then oGlobalSettings.lNodeWidthProcessGraph = CInt(vNodeWidth)
        If Not IsNothing(vNodeHeight) Then oGlobalSettings.lNodeHeightProcessGraph = CInt(vNodeHeight)
        If Not IsNothing(vLockProcesses) Then oGlobalSettings.bLockProcesses = gCBool(vLockProcesses)
        If Not IsNothing(vScalingMode) Then oCV_Balancing.eBalancing2DScaleMode = CType(vScalingMode, enumBalancing2DScaleModes)
        If Not IsNothing(v8BitColorMode) Then oGlobalSettings.b256ColorMode = gCBool(v8BitColorMode)
        If Not IsNothing(vShowPartName) Then oGlobalSettings.bShowPartsName = gCBool(vShowPartName)
        If Not IsNothing(vLastSeaAttr) Then oGlobalSettings.sLastSearchedAttr = CStr(vLastSeaAttr)
        If Not IsNothing(eSaveTSAs) Then oGlobalSettings.eTsaOption = CType(eSaveTSAs, enumTSAOptions)
        If Not IsNothing(vMoveIdenticalProcess) Then oGlobalSettings.bMoveIdenticalProcess = gCBool(vMoveIdenticalProcess)
        If Not IsNothing(vShowConCheck) Then oGlobalSettings.bShowConsistencyCheckDlg = gCBool(vShowConCheck)
        If Not IsNothing(vShowResVioDlg) Then oGlobalSettings.bShowRestrictionViolationDlg = gCBool(vShowResVioDlg)

        ' The part load option is applied only with IsDC, even when a value was passed in.
        If oFeature.IsDC Then
            If Not IsNothing(ePartLoadOptions) Then oGlobalSettings.ePartLoadOption = CType(ePartLoadOptions, enumPartLoadOptions)
        End If

        ' Only the four master options are kept; any other value sets logistics planning to
        ' LP_NONE. The result goes to oCDAta.oCSettings.oBalancing, not to oGlobalSettings.
        If Not IsNothing(vLogisticsPlanning) Then
            If vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Or vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Or vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                ' With F_DC_CONFIG set, LP_USE_MASTER_FOR_SAME_PARTS is refused: the user sees the
                ' hint, and the option becomes LP_USE_MASTER_FOR_SAME_PROCS. The other three
                ' master options pass through unchanged.
                If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) And vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Then
                    sMsg = TT("Hint: The option 'No duplicated parts bins for identical parts' is set as default value in the balancing configuration.") & vbCrLf & TT("This option is not supported in this version!") & vbCrLf & TT("The option will be switched to 'No duplicated parts bins for identical processes'")
                    MsgBox(sMsg, MsgBoxStyle.Exclamation, TT("Not supported option in balancing configuration"))
                    ' vLogisticsPlanning is ByRef, so the caller's variable also becomes
                    ' SAME_PROCS and the next layer starts from it. The hint appears again only if
                    ' a later read puts SAME_PARTS back.
                    vLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                    oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                Else
                    oCDAta.oCSettings.oBalancing.eLogisticsPlanning = CType(vLogisticsPlanning, enumLogisticsPlanning)
                End If
            Else
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE
            End If
        End If

        ' Applied only with F_R17 set. And evaluates both sides without short-circuit, but the
        ' flag is set only when both hold.
        If Not IsNothing(vLoadPartsByInstanceModel) And oFeature.IsFeatureSet(enumFeature.F_R17) Then oGlobalSettings.bLoadPartsPerInstanceModel = gCBool(vLoadPartsByInstanceModel)
        If Not IsNothing(vMergeToolsAutomatically) Then oGlobalSettings.bMergeToolsAutomatically = gCBool(vMergeToolsAutomatically)
        If Not IsNothing(vShowStandardPrcocesses) Then oGlobalSettings.bShowStandardProcesses = gCBool(vShowStandardPrcocesses)
        If Not IsNothing(vRotateContainers) Then oGlobalSettings.bRotateContainers = gCBool(vRotateContainers)
    End Sub


    ' ''*************************************************************************** !30.07.08!
    ' ''* 
    ' ''* Name : SettingsSave
    ' ''*
    ' ''* Beschreibung : Speichert die benutzerspezifischen Einstellungen in die Session-
    ' ''*                Data-Library
    ' ''*
    ' ''* Parameter : IN    -
    ' ''*              OUT   -
    ' ''*
    ' ''* Returnwert :
    ' ''*
    ' ''*************************************************************************************
    Public Function SettingsSave() As Boolean
        ' Writes the current settings into the user section of the project's secondary session
        ' data, with a single commit at the end. Node size and the process number and name flags
        ' come from the process graph's current state, not from oGlobalSettings. There is no error
        ' handler, so a failing write propagates to the caller; otherwise the function returns
        ' True.
        Dim sSection As String
        Dim bProcName, bProcNumber As Boolean
        Dim dNodeWidth, dNodeHeight As Double

        sSection = "Balancing/configuration/ALB/UserSettings"

        ' GetNodeSize fills the Doubles ByRef. They are stored as they are and rounded by CInt on
        ' the next load.
        Call oCV_ProcGraph.GetNodeSize(dNodeWidth, dNodeHeight)

        Call oCV_ProcGraph.GetNodeText(bProcNumber, bProcName)

        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowOption", gCBoolToString(oGlobalSettings.bIndicateSAAttribut), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "Manage", gCBoolToString(oGlobalSettings.bDeleteEmptyStationsValue), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "HeightManage", gCBoolToString(oGlobalSettings.bAutomaticHeightHandling), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ManageShelves", gCBoolToString(oGlobalSettings.bAutomaticShelfHandling), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "Undo", gCBoolToString(oGlobalSettings.bUndo), SESSIONDATATYPE.vbSecondary)

        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "LockProcesses", gCBoolToString(oGlobalSettings.bLockProcesses), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowProcNumber", gCBoolToString(bProcNumber), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowProcName", gCBoolToString(bProcName), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "NodeWidth", dNodeWidth, SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "NodeHeight", dNodeHeight, SESSIONDATATYPE.vbSecondary)

        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "2DScalingMode", oCV_Balancing.eBalancing2DScaleMode, SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "8BitColorMode", gCBoolToString(oGlobalSettings.b256ColorMode), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowPartsName", gCBoolToString(oGlobalSettings.bShowPartsName), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "LastSearchedAttribute", oGlobalSettings.sLastSearchedAttr, SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowRestrictionDlg", gCBoolToString(oGlobalSettings.bShowRestrictionViolationDlg), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "ShowConsistencyCheck", gCBoolToString(oGlobalSettings.bShowConsistencyCheckDlg), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "LoadPartsByInstanceModel", gCBoolToString(oGlobalSettings.bLoadPartsPerInstanceModel), SESSIONDATATYPE.vbSecondary)

        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "MoveIdenticalProcess", gCBoolToString(oGlobalSettings.bMoveIdenticalProcess), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "MergeTools", gCBoolToString(oGlobalSettings.bMergeToolsAutomatically), SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "RotateContainers", gCBoolToString(oGlobalSettings.bRotateContainers), SESSIONDATATYPE.vbSecondary)
        ' Written on every save as the enum's numeric text, even though the load side reads and
        ' applies it only with IsDC.
        oCDataMan.oCE5_Client.oSDMSession.WriteObjectData(oCDataMan.oCE5_Client.bdoServerSideBDO_Project, sSection, "LoadPart", CStr(oGlobalSettings.ePartLoadOption), SESSIONDATATYPE.vbSecondary)

        ' One commit covers all the writes above.
        oCDataMan.oCE5_Client.Commit()

        Return True
    End Function

    ''' <summary>
    ''' Restores defaults by deleting the user section from the secondary session data, committing,
    ''' and reloading with SettingsLoad. The process graph is then re-initialised from the reloaded
    ''' globals, and bSaveUserData is cleared. Whenever it completes it returns True, because bRet
    ''' is never changed.
    ''' </summary>
    Public Function SettingsReset() As Boolean
        Dim oProject As DOProjectRoot
        Dim bRet As Boolean
        Dim sSection As String = "Balancing/configuration/ALB/UserSettings"

        bRet = True
        oProject = oCDataMan.oCE5_Client.bdoServerSideBDO_Project
        oCDataMan.oCE5_Client.oSDMSession.DeleteObjectKey(oProject, sSection, SESSIONDATATYPE.vbSecondary)
        oCDataMan.oCE5_Client.Commit()

        ' Runs only after the delete and commit, so the reload reads the section as it is after
        ' the deletion.
        Call SettingsLoad(oCDataMan.oCE5_Client)

        ' SettingsLoad never touches the process graph, so this call pushes the reloaded node size
        ' and text flags into it.
        Call oCV_ProcGraph.Init(oGlobalSettings.lNodeHeightProcessGraph, oGlobalSettings.lNodeWidthProcessGraph, oGlobalSettings.bShowAVONummer, oGlobalSettings.bShowAVOName)
        oCDAta.oCSettings.oBalancing.bSaveUserData = False

        Return bRet
    End Function

#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Creates the empty plan type collection that Init fills, and turns every error-message flag
    ''' on through its property.
    ''' </summary>
    Public Sub New()
        m_collPlantypes = New C_PlantypeConfigColl

        bShowErrMsgCont = True
        bShowErrMsgPart = True
        bShowErrMsgProc = True
        bShowErrMsgStat = True
        bShowErrMsgTool = True
        bShowErrMsgWPlace = True
    End Sub

    ''' <summary>
    ''' Must run before any lookup. It sets m_bDefaultConfigEmpty and adds the plan types, then
    ''' loads settings and checks attributes, in that order. If any step raises an error, it returns
    ''' False and reports the error once before leaving through ExitPoint.
    ''' </summary>
    Public Function Init(ByRef oCE5_Client As CE5_Client) As Boolean
        On Error GoTo ErrorHandler
        Dim eConfig As enumConfiguration

        Init = True

        ' A missing line Type in the primary session data counts as having no configuration
        ' defaults. The user is told, and the configuration pass of SettingsLoad will be skipped.
        If oCE5_Client.oSDMSession.GetObjectDataVB(oCE5_Client.bdoServerSideBDO_Project, "Balancing/configuration/ALB/Line", "Type", SESSIONDATATYPE.vbPrimary) = "" Then
            MsgBox(gFPrint(TT("Problems while loading objects: no settings for the balancing configuration exists!") & vbCrLf & TT("The balancing will be loaded with the standard configuration!")), MsgBoxStyle.OkOnly)
            m_bDefaultConfigEmpty = True
        Else
            m_bDefaultConfigEmpty = False
        End If

        ' Adds one entry for each enumConfiguration value, each with an empty second argument. The
        ' lookups and the attribute steps below search these entries, including PT_PROCESS and
        ' PT_TSA.
        For Each eConfig In [Enum].GetValues(GetType(enumConfiguration))
            m_collPlantypes.Add(eConfig, "")
        Next

        ' Settings come first. The value lists and the data-type check follow, and both read the
        ' plan types' attribute collections.
        Call SettingsLoad(oCE5_Client)
        Call InitValueLists()
        Call CheckUdfAttributeTypes()

ExitPoint:
        Exit Function

ErrorHandler:
        Init = False
        If Err.Number <> 0 Then
            Call gReportError("C_Configuration::Init", Err.Number, Err.Description, False, 16, "")
        End If
        ' Resume clears the error and leaves through ExitPoint, so the function returns with Init
        ' still False.
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Builds value lists only for process attributes that are user-defined or searchable. All
    ''' other attributes, and all other plan types, are left alone.
    ''' </summary>
    Private Sub InitValueLists()
        Dim oType As IEPType
        Dim collAttributes As C_AttributeConfigColl
        Dim iAttNr, iNum As Short
        Dim oAttConfig As C_AttributeConfig

        collAttributes = GetPTAttributes(enumConfiguration.PT_PROCESS)
        iNum = CShort(collAttributes.Count)
        ' Uses the same Short counter as GetPTAttributes, with the loop running from 1 to Count.
        For iAttNr = 1 To iNum
            oAttConfig = collAttributes.Item(iAttNr)
            If oAttConfig.bUserDefined Or oAttConfig.bCanBeSearched Then oAttConfig.BuildAttributeValueList(oType)
        Next
    End Sub

    ''' <summary>
    ''' Warns once for each user-defined process attribute whose sIntern also names a TSA attribute
    ''' of a different data type, because values cannot be copied between them. Process attributes
    ''' without a TSA counterpart are skipped.
    ''' </summary>
    Private Sub CheckUdfAttributeTypes()
        Dim collProcAttributes, collTSAAttributes As C_AttributeConfigColl
        Dim oProcAttConfig, oTSAAttConfig As C_AttributeConfig
        Dim sMsg As String

        collProcAttributes = GetPTAttributes(enumConfiguration.PT_PROCESS)
        collTSAAttributes = GetPTAttributes(enumConfiguration.PT_TSA)

        For Each oProcAttConfig In collProcAttributes
            If oProcAttConfig.bUserDefined Then
                ' The TSA collection is looked up with sIntern as the key, and IsItem guards the
                ' Item call.
                If collTSAAttributes.IsItem(oProcAttConfig.sIntern) Then
                    oTSAAttConfig = collTSAAttributes.Item(oProcAttConfig.sIntern)
                    If Not (oProcAttConfig.eDataType = oTSAAttConfig.eDataType) Then
                        sMsg = String.Format(TT("Data type of user-defined attribute '{0}' for processes is {1}.") & vbCrLf & TT("It differs from identical user-defined attribute for TSA, which data type is {2}.") & vbCrLf & TT("Values of this process attribute can not be copied in the according TSA attribute."), oProcAttConfig.sIntern, oProcAttConfig.eDataType.ToString(), oTSAAttConfig.eDataType.ToString())
                        MsgBox(sMsg, MsgBoxStyle.Exclamation, TT("Data types area different"))
                    End If
                End If
            End If
        Next
    End Sub

    Private m_collPCRelations As New Collection

    ' collection of plantypes when loading is done
    Private m_collPlantypes As C_PlantypeConfigColl


    ' raise errors when user can't add any more or has any contradictions on his system
    Private m_bShowErrMsgCont As Boolean
    Private m_bShowErrMsgPart As Boolean
    Private m_bShowErrMsgTool As Boolean
    Private m_bShowErrMsgProc As Boolean
    Private m_bShowErrMsgStat As Boolean
    Private m_bShowErrMsgWPlace As Boolean

    ''' <summary>
    ''' Setting this decides whether the next SettingsLoad runs the configuration-defaults pass.
    ''' </summary>
    Friend Property bDefaultConfigEmpty() As Boolean
        Get
            Return m_bDefaultConfigEmpty
        End Get
        Set(ByVal value As Boolean)
            m_bDefaultConfigEmpty = value
        End Set
    End Property

    ''' <summary>
    ''' Plain accessors over the flag fields above; New sets all six to True.
    ''' </summary>
    Friend Property bShowErrMsgCont() As Boolean
        Get
            Return m_bShowErrMsgCont
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgCont = value
        End Set
    End Property

    Friend Property bShowErrMsgPart() As Boolean
        Get
            Return m_bShowErrMsgPart
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgPart = value
        End Set
    End Property

    Friend Property bShowErrMsgTool() As Boolean
        Get
            Return m_bShowErrMsgTool
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgTool = value
        End Set
    End Property

    Friend Property bShowErrMsgWPlace() As Boolean
        Get
            Return m_bShowErrMsgWPlace
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgWPlace = value
        End Set
    End Property

    Friend Property bShowErrMsgStat() As Boolean
        Get
            Return m_bShowErrMsgStat
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgStat = value
        End Set
    End Property

    Friend Property bShowErrMsgProc() As Boolean
        Get
            Return m_bShowErrMsgProc
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrMsgProc = value
        End Set
    End Property

#End Region

End Class
