' Keeps the active filter settings and the material planning state of the line data consistent.
' ConvertCurrentFilter2SingleFilters reads the project's active filter attribute lazily and caches
' it, then flattens it into a 16-field "@"-separated string that CheckFilterIsSet inspects. The
' material planning methods decide, per logistics planning mode, which process or container
' relation acts as master. They copy planning attributes between material relations through
' CopyMatPlanningData and CopyMatPlanningAttributes, and afterwards recompute container positions
' and walkways before one view update is submitted. The filter cache fields are shared by the
' filter methods and are rebuilt when bRefresh is True.
Option Strict Off
Option Explicit On

Partial Friend Class CD_Data
    Implements _CDDataObject


    ''New Processobject Relationships

    Private sCurrentFilterString As String
    ''' <summary>
    ''' Set once the 16-field string has been built; together with sFilterISOValuesString it caches
    ''' the conversion so later calls skip the lGetFilterValue lookups.
    ''' </summary>
    Private bISOFilterStringAlreadyConverted As Boolean
    Private sFilterISOValuesString As String
    Private bFilterStringAlreadyInitialized As Boolean

    ''' <summary>
    ''' Flattens condition items into "count§itemsPerCondition§len1§len2§…§concatenatedValues".
    ''' DBNull items are skipped. The first Short or Integer item (VarType 2 or 3) fixes the count
    ''' as half the items seen before it. Example: {"x","yy",3,"z"} gives 1 condition and 4 items,
    ''' so the result is "1§4§1§2§1§1§xyy3z". If the count stays below 1, the function returns
    ''' Nothing.
    ''' </summary>
    Private Function lAttributeCondFilter2String(ByRef vVal As Object) As String
        Dim vValSplit As Object
        Dim sValueItem As String
        Dim sVal As String
        Dim iValType As Short
        Dim iNumberOfConditions As Short
        Dim iLenOfConditions As Short
        Dim sRange As String

        For Each vValSplit In vVal

            If Not IsDBNull(vValSplit) Then
                iValType = VarType(vValSplit)

                ' Only the first qualifying number matters. A number reached after zero or one
                ' earlier item yields 0, because CShort rounds 0.5 to even, so a later number gets
                ' another chance.
                If (iValType = 2 Or iValType = 3) And iNumberOfConditions < 1 Then
                    iNumberOfConditions = CShort(iLenOfConditions / 2)
                End If

                iLenOfConditions = iLenOfConditions + 1

                sValueItem = CStr(vValSplit)

                sVal = sVal + sValueItem

                ' Each value's length is stored so the concatenated sVal can be cut back into its
                ' items.
                sRange = sRange + CStr(Len(sValueItem)) + "§"

            End If
        Next

        ''if there are no or,and,< or > conditions, nothing is returned
        If iNumberOfConditions < 1 Then
        Else
            ' Turns total items into items per condition. CShort rounds the quotient to even, so 5
            ' items over 2 conditions gives 2.
            iLenOfConditions = CShort(iLenOfConditions / iNumberOfConditions)

            lAttributeCondFilter2String = CStr(iNumberOfConditions) + "§" + CStr(iLenOfConditions) + "§" + sRange + sVal
        End If

    End Function

    ''' <summary>
    ''' Reads the raw filter attribute only on the first call or when bRefresh is set. It converts
    ''' only while no conversion exists and the raw string is non-empty, or when bRefresh forces it.
    ''' Any error jumps to Err_ and is reported, and the cached string, possibly empty or stale, is
    ''' still returned.
    ''' </summary>
    Public Function ConvertCurrentFilter2SingleFilters(Optional ByRef bRefresh As Boolean = False) As String

        On Error GoTo Err_
        If Not bFilterStringAlreadyInitialized Or bRefresh Then
            sCurrentFilterString = oCDataMan.oCE5_Client.GetProjectAttribute("activefiltersettings")
            bFilterStringAlreadyInitialized = True
        End If

        ' And binds tighter than Or, so bRefresh rebuilds the fields even when the raw attribute
        ' is empty.
        If Not bISOFilterStringAlreadyConverted And Len(sCurrentFilterString) > 0 Or bRefresh Then
            Dim sFilter_EffBeg As String
            Dim sFilter_EffEnd As String
            Dim sEffectivity As String
            Dim sProcess As String
            Dim sLabel As String
            Dim sResource As String
            Dim sProduct As String
            Dim sTailNumber As String
            Dim sAttributeFilterCond As String
            Dim sEffectivityValues As String
            Dim sProcessValues As String
            Dim sProductValues As String
            Dim sResourceValues As String
            Dim sPSForSelectingCurUsersVersions As String
            Dim sPSForSelectingOthUsersVersions As String
            Dim sDummyValue As String

            Dim sEffectivityFilters As String = ""
            ' Calls with False pass sDummyValue as the second argument and keep only the return
            ' value. Calls with True pass a variable that is later stored as its own field.
            sFilter_EffBeg = lGetFilterValue("effectivityfilter_begindate", sDummyValue, False)
            sFilter_EffEnd = lGetFilterValue("effectivityfilter_enddate", sDummyValue, False)
            sEffectivity = lGetFilterValue("filter_exteffectivity", sEffectivityValues, True)
            sProcess = lGetFilterValue("filter_process", sProcessValues, True)
            sProduct = lGetFilterValue("filter_product", sProductValues, True)
            sResource = lGetFilterValue("filter_resource", sResourceValues, True)
            sTailNumber = lGetFilterValue("tailnumber", sDummyValue, False)
            sLabel = lGetFilterValue("label", sDummyValue, False)

            sAttributeFilterCond = lGetFilterValue("attributefilterconditions", sDummyValue, False)

            ' Here only the second-argument variables are kept, as fields 15 and 16; the return
            ' values go into sDummyValue and are dropped.
            sDummyValue = lGetFilterValue("psforselectingcurrentusersversions", sPSForSelectingCurUsersVersions, True)
            sDummyValue = lGetFilterValue("psforselectingotherusersversions", sPSForSelectingOthUsersVersions, True)

            bISOFilterStringAlreadyConverted = True

            ' Field order: 1 begin date, 2 end date, 3 effectivity, 4 always empty here, 5
            ' process, 6 product, 7 resource, 8 tail number, 9 label, 10 process values, 11
            ' resource values, 12 product values, 13 effectivity values, 14 attribute conditions,
            ' 15 and 16 version selection. The value fields follow a different order than the
            ' filters, so readers must index by position.
            sFilterISOValuesString = sFilter_EffBeg & "@" & sFilter_EffEnd & "@" & sEffectivity & "@" & sEffectivityFilters & "@" & sProcess & "@" & sProduct & "@" & sResource & "@" & sTailNumber & "@" & sLabel & "@" & sProcessValues & "@" & sResourceValues & "@" & sProductValues & "@" & sEffectivityValues & "@" & sAttributeFilterCond & "@" & sPSForSelectingCurUsersVersions & "@" & sPSForSelectingOthUsersVersions
        End If

' Also reached on success; Err.Number is then 0 and nothing is reported.
Err_:
        If Err.Number > 0 Then Call gReportError("ConvertCurrentFilter2SingleFilters (" & sCurrentFilterString & ") " & vbCrLf, Err.Number, Err.Description, False, 16, "")
        ConvertCurrentFilter2SingleFilters = sFilterISOValuesString
    End Function

    ''' <summary>
    ''' Returns True as soon as one of the 16 cached filter fields is non-empty. It uses the cached
    ''' conversion and never forces a refresh.
    ''' </summary>
    Public Function CheckFilterIsSet(ByVal sCurrentFilter As String) As Boolean
        Dim i As Integer
        Dim sValueItem As String
        Dim sFilterValues As String

        sFilterValues = ConvertCurrentFilter2SingleFilters()
        ' Without active filter settings the string is empty: no fields to read, no filter set.
        If oCMPASupport.gGetStringItemNo(sFilterValues, "@") < 16 Then Exit Function

        For i = 1 To 16
            sValueItem = oCMPASupport.gGetStringItem(sFilterValues, "@", i)
            If Len(sValueItem) > 0 Then
                CheckFilterIsSet = True
                Exit For
            End If
        Next i

    End Function

    ''' <summary>
    ''' True only if every product variant has a non-zero process graph checksum. It stops at the
    ''' first zero, and an empty collection yields True.
    ''' </summary>
    Public Function AllProcessGraphCheckSumExist() As Boolean
        Dim CD_ProductVariant As CD_ProductVariant

        AllProcessGraphCheckSumExist = True
        For Each CD_ProductVariant In m_colProductVariant
            If CD_ProductVariant.lProcessGraphCheckSum = 0 Then
                AllProcessGraphCheckSumExist = False
                Exit Function
            End If
        Next CD_ProductVariant

    End Function


    ''' <summary>
    ''' True as soon as one shelf's father material relation has a fixed position; with no shelves
    ''' it stays False.
    ''' </summary>
    Public Function AreFixedShelvesExisting() As Boolean

        Dim i As Integer
        Dim oShelf As CD_Shelf

        For i = 1 To m_collShelves.Count
            oShelf = m_collShelves.Item(i)
            If oShelf.oFatherMatRel.bFixPos = True Then
                AreFixedShelvesExisting = True
                Exit Function
            End If
        Next i

    End Function

    ''' <summary>
    ''' Only pushes a call stack entry and returns True. The Err_ label runs on both the normal and
    ''' the error path, so the RemoveLast always matches the Add.
    ''' </summary>
    Public Function CreateGlobalCoordinates(ByRef bOnlyForContainers As Boolean) As Boolean

        oCCallStack.Add("CD_Data::CreateGlobalCoordinates")

        On Error GoTo Err_

        CreateGlobalCoordinates = True

Err_:
        If Err.Number Then Call gReportError("CD_Data::CreateGlobalCoordinates", Err.Number, Err.Description, False, 16, "")
        oCCallStack.RemoveLast()

    End Function

    Public Sub CalcWalkways()

        Dim oCurrentStation As CD_Station
        Dim oCurrentWorkplace As CD_Workplace
        ' With the walkway view feature off, no workplace walkway is touched.
        If oFeature.IsFeatureSet(modMain.enumFeature.F_WALKWAY_VIEW) Then
            For Each oCurrentStation In mvaroLine.collStations
                For Each oCurrentWorkplace In oCurrentStation.collWorkPlace
                    oCurrentWorkplace.CalcWalkway("")
                Next oCurrentWorkplace
            Next oCurrentStation
        End If
    End Sub

    ''' <summary>
    ''' Removes the first process relation whose OID matches. It returns True whether or not a match
    ''' was found and even when the collection is Nothing.
    ''' </summary>
    Public Function RemoveProcessRelation(ByRef sOID As String) As Boolean

        Dim i As Short
        Dim oPR_Process As CDR_Process

        RemoveProcessRelation = False
        If Not colProcessRelations Is Nothing Then
            For i = 1 To colProcessRelations.Count
                oPR_Process = colProcessRelations.Item(i)
                If oPR_Process.sOID() = sOID Then
                    ' Exit For right after Remove is required because the loop bound was fixed at
                    ' the start and later indices shift down after removal.
                    colProcessRelations.Remove(i)
                    Exit For
                End If
            Next i
        End If
        RemoveProcessRelation = True

    End Function

    ''' <summary>
    ''' Same search and removal on colProcessRelations as RemoveProcessRelation, with the same
    ''' unconditional True result.
    ''' </summary>
    Public Function RemoveAssemblyProcessRelation(ByRef sOID As String) As Boolean

        Dim i As Short
        Dim oPR_Process As CDR_Process

        RemoveAssemblyProcessRelation = False

        If Not colProcessRelations Is Nothing Then
            For i = 1 To colProcessRelations.Count
                oPR_Process = colProcessRelations.Item(i)

                If oPR_Process.sOID() = sOID Then
                    colProcessRelations.Remove(i)
                    Exit For
                End If
            Next i
        End If

        RemoveAssemblyProcessRelation = True

    End Function

    ''' <summary>
    ''' Copies the source relation's attributes into the target. If the source is on the logistics
    ''' tab and the target is not, it also pairs each relation of the source's material with the
    ''' target's relation for the same container OID and copies those too. Always returns True.
    ''' </summary>
    Public Function CopyMatPlanningAttributes(ByRef oMatRelationFrom As CD_MaterialRelation, ByRef oMatRelationTo As CD_MaterialRelation, Optional ByRef bOnlyMatPlanningData As Boolean = False) As Boolean

        Dim o As CD_MaterialRelation

        Dim oCurrentMatRel As CD_MaterialRelation
        Dim bFound As Boolean

        oMatRelationFrom.CopyAttributes(oMatRelationTo, True)

        If (oMatRelationFrom.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK) And (oMatRelationTo.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK) Then
            For Each o In oMatRelationFrom.collAllMatRelsForMaterial
                bFound = False
                For Each oCurrentMatRel In oMatRelationTo.collAllMatRelsForMaterial
                    If (o.oMaterial.oContainer.sOID = oCurrentMatRel.oMaterial.oContainer.sOID) Then
                        bFound = True
                        Exit For
                    End If
                Next
                ' After a For Each that ran to its end, oCurrentMatRel still holds the last
                ' element or a value from an earlier pass. bFound, not the variable, tells whether
                ' a container match exists.
                If bFound And (oCurrentMatRel Is Nothing = False) Then
                    o.CopyAttributes(oCurrentMatRel, True)
                End If
            Next
        End If

        CopyMatPlanningAttributes = True

    End Function

    ''' <summary>
    ''' Picks the copy strategy from both relations' tabs and whether the source has logistic data.
    ''' Whenever logistics are activated or deactivated on the target, it sets
    ''' bMaterialCollectionHasChanged. Callers enumerating the material relations must then restart.
    ''' </summary>
    Public Function CopyMatPlanningData(ByRef oMatRelationFrom As CD_MaterialRelation, ByRef oMatRelationTo As CD_MaterialRelation, ByRef bMaterialCollectionHasChanged As Boolean) As Boolean

        Dim k As Integer
        Dim oMatRelation As CD_MaterialRelation

        ' Without logistic data on the source only the attributes are copied, whatever the tabs.
        If oMatRelationFrom.bHasLogisticData() Then
            If oMatRelationFrom.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA And oMatRelationTo.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)

            ElseIf oMatRelationFrom.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK And CBool(oMatRelationTo.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK) Then
                oMatRelationTo.ActivateLogistics(1)
                bMaterialCollectionHasChanged = True
                CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)
            Else
                ' Finds the source's position in the target's relation list so logistics can be
                ' deactivated at that index.
                If oMatRelationFrom.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK And oMatRelationTo.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                    For k = 1 To oMatRelationTo.collAllMatRelsForMaterial.Count
                        oMatRelation = oMatRelationTo.collAllMatRelsForMaterial.Item(k)
                        If oMatRelation.sOID() = oMatRelationFrom.sOID() Then
                            Exit For
                        End If
                    Next
                    oMatRelationTo.DeactivateLogistics(k, True)
                    bMaterialCollectionHasChanged = True
                    CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)

                Else
                    ' When both relations are on LOGISTIK neither branch runs, so nothing is
                    ' copied in that case.
                    If oMatRelationFrom.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK And oMatRelationTo.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        If Not oMatRelationTo.bIsFirstLogisticPart Then  ''Merge MatRel From material(m) and make To the new active

                            For k = 1 To oMatRelationTo.collAllMatRelsForMaterial.Count
                                oMatRelation = oMatRelationTo.collAllMatRelsForMaterial.Item(k)
                                If oMatRelation.sOID() = oMatRelationFrom.sOID() Then
                                    Exit For
                                End If
                            Next
                            ' Activates the target's logistics at the source's position and only
                            ' then deactivates the first part, merging the source's relation into
                            ' the target.
                            oMatRelationTo.ActivateLogistics(k)
                            oMatRelationTo.DeactivateLogistics(1, True)
                            bMaterialCollectionHasChanged = True
                            CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)
                        Else
                            CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)
                        End If
                    End If
                End If
            End If
        Else
            CopyMatPlanningAttributes(oMatRelationFrom, oMatRelationTo)
        End If

    End Function

    ''' <summary>
    ''' Does work only in LP_USE_MASTER_FOR_NEW_MODE. It moves the master role from each adapted
    ''' process of the old main model to the process with the same real OID in the new main model.
    ''' The other two listed modes exit returning False; all remaining modes return True unchanged.
    ''' </summary>
    Public Function MakeMaterialActive(ByRef oNewMainModel As CD_ProductVariant, ByRef oOldMainModel As CD_ProductVariant) As Boolean

        Dim oCurrentProcess As CD_Process
        Dim oCurrentProcess2 As CD_Process

        Dim oCurrentMatRel As CD_MaterialRelation

        Dim oCurrentMatRel2 As CD_MaterialRelation

        Dim bIsReturnCommand As Boolean
        Dim bMaterialCollectionHasChanged As Boolean

        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                Exit Function

            Case enumLogisticsPlanning.LP_NONE
                Exit Function

            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_NEW_MODE
                ' Container screen objects are removed before relations are reshuffled; the
                ' H_UPDATE submitted at the end redraws the view.
                oCViewController.RemoveAllContainerScreenObjects()
                For Each oCurrentProcess In oOldMainModel.collProcessGraph
                    If oCurrentProcess.HasIdenticalProcess(Nothing) Then
                        ''we found a adapted process
                        oCurrentProcess2 = oNewMainModel.GetProcessFromRealOID(oCurrentProcess.sOIDReal)
                        If Not oCurrentProcess2 Is Nothing Then
                            ' CopyMatPlanningData may change the relation collection being
                            ' enumerated. The For Each breaks out, and the Do restarts it until
                            ' one full pass changes nothing, so earlier relations are visited
                            ' again.
                            Do
                                bMaterialCollectionHasChanged = False

                                For Each oCurrentMatRel In oCurrentProcess.oContainerBunch.collMaterialRelation
                                    oCurrentMatRel2 = oCurrentProcess2.GetMatRelationByMaterialOIDAndNumber(oCurrentMatRel.oMaterial.sOID, oCurrentMatRel.oMaterial.sNumber, oCurrentMatRel.sColourCode, bIsReturnCommand)
                                    CopyMatPlanningData(oCurrentMatRel, oCurrentMatRel2, bMaterialCollectionHasChanged)
                                    If bMaterialCollectionHasChanged Then
                                        Exit For
                                    End If

                                    ' The old relation now points at its counterpart in the new
                                    ' model as master, and the counterpart's own master reference
                                    ' is cleared.
                                    oCurrentMatRel.sMasterMatRelationOID = oCurrentMatRel2.sOID
                                    ''clear the old master matrel oid
                                    oCurrentMatRel2.sMasterMatRelationOID = ""

                                Next oCurrentMatRel
                            Loop While bMaterialCollectionHasChanged
                            ' Master flags are swapped only after all relations of this process
                            ' pair have been copied.
                            oCurrentProcess.bIsMasterProcessForMaterialPlanning = False
                            oCurrentProcess2.bIsMasterProcessForMaterialPlanning = True
                            oCurrentProcess.bUseMasterProcessForMaterialPlanning = True
                            oCurrentProcess2.bUseMasterProcessForMaterialPlanning = False
                        End If
                    End If
                Next oCurrentProcess

                ' Flags are set first, then container areas and walkways are recomputed, so the
                ' single update shows the final state.
                oCDAta.SetMatPlanningFlagsInMatRelations()
                oCDAta.RecalcAllContainerAreas()
                oCDAta.CalcWalkways()

                ''Now update
                oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        End Select

        MakeMaterialActive = True

    End Function

    ''' <summary>
    ''' Recalculates container positions station by station across the whole line.
    ''' </summary>
    Public Function RecalcAllContainerAreas() As Boolean

        Dim oCurrentStation As CD_Station
        For Each oCurrentStation In mvaroLine.collStations
            oCurrentStation.CalcContainerPositions(True)
        Next oCurrentStation
    End Function

    ''' <summary>
    ''' Returns False at once under advanced material planning. Otherwise, for every process with a
    ''' workplace in every variant, it sets activation and master flags per logistics planning mode.
    ''' It then runs the first merge, recalculates positions, refines the merge and recalculates
    ''' walkways before the optional view update.
    ''' </summary>
    Public Function InitMaterialPlanningAttributesForAllProcs(ByRef bUpdateViews As Boolean, Optional ByRef bModeChange As Boolean = False) As Boolean

        If oFeature.IsAdvMatPlan Then
            Exit Function
        End If

        Dim oCurrentProcess As CD_Process
        Dim oCurrentContainerArea As CD_ContainerArea

        Dim oCurrentContainerArea2 As CD_ContainerArea
        Dim oCurrentProcess3 As CD_Process
        Dim oCurrentContainer As CD_MaterialRelation
        Dim oCurrentContainer2 As CD_MaterialRelation

        Dim oCurrentProductVariant As CD_ProductVariant
        Dim oCurrentStation As CD_Station
        Dim sMasterProcessOID As String
        Dim oProcess As CD_Process

        ' Lives across all variants and processes. In LP_USE_MASTER_FOR_SAME_PROCS the first
        ' container relation met for a material number becomes master, so the variant and process
        ' iteration order decides which one.
        Dim oContainerColl As New CD_MaterialColl
        ' One multimap is shared by every InitMaPlanAttributesForNewMergeModes call in this run.
        Dim oContainerMultiMap As CD_MaterialRelationMultiMap = New CD_MaterialRelationMultiMap()

        For Each oCurrentProductVariant In oCDAta.colProductVariant
            For Each oCurrentProcess In oCurrentProductVariant.collProcessGraph
                ' Processes without a workplace are skipped in every mode.
                If Not oCurrentProcess.oWorkplace Is Nothing Then
                    Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                        Case enumLogisticsPlanning.LP_NONE
                            oCurrentProcess.ActivateMaterial(bUpdateViews)
                            oCurrentProcess.bIsMasterProcessForMaterialPlanning = True
                            oCurrentProcess.bUseMasterProcessForMaterialPlanning = False

                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_NEW_MODE
                            'INIT
                            If oCurrentProcess.HasIdenticalProcess(Nothing) Then
                                If oCurrentProcess.oProductVariant.bMainVariant Then
                                    oCurrentProcess.ActivateMaterial(bUpdateViews)
                                    oCurrentProcess.bIsMasterProcessForMaterialPlanning = True
                                    oCurrentProcess.bUseMasterProcessForMaterialPlanning = False
                                Else
                                    'If the product variant is not the mainvariant then, if there is a main variant process change use this one.
                                    oProcess = oCurrentProcess.GetMainProcessFromSameProcs()
                                    ' A non-main variant's process defers to the main variant's
                                    ' identical process when one exists; otherwise it stays its
                                    ' own master.
                                    If IsSomething(oProcess) Then
                                        oCurrentProcess.DeactivateMaterial(bUpdateViews)
                                        oCurrentProcess.bIsMasterProcessForMaterialPlanning = False
                                        oCurrentProcess.bUseMasterProcessForMaterialPlanning = True
                                    Else
                                        oCurrentProcess.ActivateMaterial(bUpdateViews)
                                        oCurrentProcess.bIsMasterProcessForMaterialPlanning = True
                                        oCurrentProcess.bUseMasterProcessForMaterialPlanning = False
                                    End If
                                End If
                            Else
                                oCurrentProcess.ActivateMaterial(bUpdateViews)
                                oCurrentProcess.bIsMasterProcessForMaterialPlanning = True
                                oCurrentProcess.bUseMasterProcessForMaterialPlanning = False
                            End If




                        Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS

                            For Each oCurrentContainer In oCurrentProcess.oContainerBunch.collMaterialRelation
                                If oCurrentContainer.bIsContainer Then
                                    ' Example: processes P1 and then P2 both hold a container with
                                    ' material number N. P1's relation is registered and placed in
                                    ' its station's container area. P2's relation is taken off its
                                    ' shelf and out of the area, deleted from the view, and
                                    ' pointed at the OID the collection holds for N.
                                    If oContainerColl.IsItemByMaterialNumber(oCurrentContainer.oMaterial.sNumber) Then
                                        If oCurrentContainer.bIsInShelf Then
                                            oCurrentContainer.oShelf.Remove(oCurrentContainer)
                                        End If
                                        If oCurrentContainer.bIsVisibleInContainerArea Then
                                            oCurrentContainer.oContainerArea = Nothing
                                            If bUpdateViews Then
                                                oCViewController.Submit(oCurrentContainer, enumHint.H_DELETE)
                                            End If

                                        End If

                                        oCurrentContainer.bIsMasterForMaterialPlanning = False
                                        oCurrentContainer.bUseMasterForMaterialPlanning = True
                                        oCurrentContainer.sMasterMatRelationOID = oContainerColl.Item(oCurrentContainer.oMaterial.sNumber).oMaterialRelation.sOID
                                        oCurrentContainer.bFixPos = False
                                        oCurrentContainer.bFixSide = False

                                    Else
                                        oContainerColl.AddReference(oCurrentContainer.oMaterial)
                                        If Not oCurrentContainer.bIsVisibleInContainerArea Then
                                            If Not oCurrentContainer.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                                                ' The container area is chosen by the station of the
                                                ' process's workplace and the side of the container
                                                ' bunch.
                                                oCurrentContainer.oContainerArea = oCurrentContainer.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oCurrentContainer.oContainerBunch.eSide)
                                            End If
                                            oCurrentContainer.bFixPos = False
                                            oCurrentContainer.bFixSide = False
                                            If bUpdateViews Then
                                                oCViewController.Submit(oCurrentContainer, enumHint.H_INSERT)
                                            End If

                                        End If

                                        oCurrentContainer.bIsMasterForMaterialPlanning = True
                                        oCurrentContainer.bUseMasterForMaterialPlanning = False
                                        oCurrentContainer.sMasterMatRelationOID = ""

                                    End If
                                End If
                            Next

                        Case enumLogisticsPlanning.LP_AS_ASSEMBLY
                            ' Both assembly and advanced modes use the same routine and share the
                            ' multimap.
                            InitMaPlanAttributesForNewMergeModes(oCurrentProcess, oContainerMultiMap, bUpdateViews, bModeChange)
                        Case enumLogisticsPlanning.LP_ADVANCED
                            InitMaPlanAttributesForNewMergeModes(oCurrentProcess, oContainerMultiMap, bUpdateViews, bModeChange)
                    End Select
                End If
            Next oCurrentProcess
        Next oCurrentProductVariant


        ' The other modes are expected to have their flags handled by the merge steps below.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
            oCDAta.SetMatPlanningFlagsInMatRelations()
        End If


        ' The first merge runs before container positions are recalculated, and the refinement
        ' after, so it sees current positions.
        oCDAta.CarryOutFirstMergeForNewModes(bModeChange)

        ''calc all containers since process.activatematerial/deactivatematerial does not do so
        For Each oCurrentStation In oCDAta.oLine.collStations
            oCurrentStation.CalcContainerPositions(True)
        Next oCurrentStation

        oCDAta.RefineMergeForNewModes(bModeChange)
        ''recalc walkways
        oCDAta.CalcWalkways()

        ''Now update
        If bUpdateViews Then
            oCViewController.Submit(Me, enumHint.H_UPDATE)
        End If

        ' The collection is emptied and released once master assignment is complete.
        If Not oContainerColl Is Nothing Then
            oContainerColl.RemoveAll()
            oContainerColl = Nothing
        End If

        InitMaterialPlanningAttributesForAllProcs = True
    End Function
End Class
