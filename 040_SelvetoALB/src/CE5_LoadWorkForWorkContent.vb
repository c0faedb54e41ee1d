' Loads the processes assigned to workplaces from relation objects read from the server, and
' attaches each one to its workplace with the start time, sort index and material-planning flags
' stored on the relation. A derived class finds the relations and, for each one, calls
' lGetRelationAttributes and then lHandleRelation. lHandleRelation uses lGetProcess to resolve the
' process, then either fills it in and adds it to the workplace or deletes the stale relation. The
' relation type and attribute names are read once from configuration in the constructor and shared
' through read-only properties, so the keys used to read the returned collection match the ones
' requested.
Option Strict Off
Option Explicit On

Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend MustInherit Class CE5_LoadWorkForWorkContent

    ''' <summary>
    ''' Fallback names used when configuration gives none for the process-running-on-plant relation;
    ''' the configured names are the ones the queries and attribute reads actually use.
    ''' </summary>
    Private Const sDefaultNameRelPRP As String = "proc_runningon_plant"
    Private Const sDefaultAttrNameSortindex As String = "sortindex"
    Private Const sDefaultAttrNameInternalbalancingdata As String = "internalbalancingdata"
    Private Const sDefaultAttrNameNameshort As String = "nameshort"
    Private Const sDefaultAttrNameMaxcar As String = "albismaxcarrelevant"

    Private m_sNameRelPRP As String
    Private m_sAttrNameSortindex As String
    Private m_sAttrNameInternalbalancingdata As String
    Private m_sAttrNameNameshort As String
    Private m_sAttrNameMaxcar As String
    ''' <summary>
    ''' Fixed attribute and search names that are not taken from configuration.
    ''' </summary>
    Protected Const sAttrNameRelationobject1 As String = "relationobject1"
    Protected Const sAttrNameRelationobject2 As String = "relationobject2"
    Protected Const sAttrNameOID As String = "OID"

    Protected Const sSearchTableRel As String = "relationship"
    Protected Const sSearchAttrRelname As String = "relationname"
    Protected Const sSearchAttrOwnerergoitem As String = "ownerergoitem"
    Protected Const sSearchAttrRelTarget As String = "relationobjecttarget"

    Protected ReadOnly Property sNameRelPRP() As String
        Get
            sNameRelPRP = m_sNameRelPRP
        End Get
    End Property

    Protected ReadOnly Property sAttrNameSortindex() As String
        Get
            sAttrNameSortindex = m_sAttrNameSortindex
        End Get
    End Property

    Protected ReadOnly Property sAttrNameInternalbalancingdata() As String
        Get
            sAttrNameInternalbalancingdata = m_sAttrNameInternalbalancingdata
        End Get
    End Property

    Protected ReadOnly Property sAttrNameNameshort() As String
        Get
            sAttrNameNameshort = m_sAttrNameNameshort
        End Get
    End Property

    Protected ReadOnly Property sAttrNameMaxcar() As String
        Get
            sAttrNameMaxcar = m_sAttrNameMaxcar
        End Get
    End Property

    Private m_oClient As CE5_Client
    Protected ReadOnly Property Client() As CE5_Client
        Get
            Client = m_oClient
        End Get
    End Property
    Private m_oLoad As CE5_Load
    Protected ReadOnly Property Load() As CE5_Load
        Get
            Load = m_oLoad
        End Get
    End Property

    Private m_oTSALoad As C_TSALoad
    Protected ReadOnly Property TSALoad() As C_TSALoad
        Get
            TSALoad = m_oTSALoad
        End Get
    End Property

    ''' <summary>
    ''' Each derived class finds the relations for every workplace and passes them through
    ''' lGetRelationAttributes and lHandleRelation.
    ''' </summary>
    Friend MustOverride Sub LoadWorkForWorkContent()

    ''' <summary>
    ''' Rejects a null client, loader or TSA loader with ArgumentNullException before reading
    ''' configuration, so derived classes can rely on all three properties being set.
    ''' </summary>
    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        MyBase.New()
        If (client Is Nothing) Then Throw New ArgumentNullException("client")
        m_oClient = client

        If (load Is Nothing) Then Throw New ArgumentNullException("load")
        m_oLoad = load

        If (tsaLoad Is Nothing) Then Throw New ArgumentNullException("tsaLoad")
        m_oTSALoad = tsaLoad

        ' The relation name and all four attribute names come from configuration under the same
        ' relation type key, and each falls back to its default constant.
        m_sNameRelPRP = oConfig.GetPTType(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sDefaultNameRelPRP)
        m_sAttrNameSortindex = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sDefaultAttrNameSortindex, sDefaultAttrNameSortindex)
        m_sAttrNameInternalbalancingdata = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sDefaultAttrNameInternalbalancingdata, sDefaultAttrNameInternalbalancingdata)
        m_sAttrNameNameshort = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sDefaultAttrNameNameshort, sDefaultAttrNameNameshort)
        m_sAttrNameMaxcar = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sDefaultAttrNameMaxcar, sDefaultAttrNameMaxcar)
    End Sub

    ''' <summary>
    ''' Requests the relation's attribute values with a type and default for each attribute, and
    ''' returns them as a Collection keyed by attribute name; callers read values back by the same
    ''' configured names.
    ''' </summary>
    Protected Function lGetRelationAttributes(ByVal bdoRelation As DOProjectRoot) As Collection
        Dim oAttributeColl As New CE5_AttributeColl

        oAttributeColl.Add(sAttrNameInternalbalancingdata, enumDataType.TYPE_STRING, "")

        ' The maxcar attribute is requested only when the feature is on and the settings version
        ' is at least 210; lSetEnhancedLogisticsPlanningAttributes checks whether the key is
        ' present, so without it the process's maxcar value is left untouched.
        If (oFeature.IsFeatureSet(enumFeature.F_MAXCAR) And (oCDAta.oCSettings.lVialeVersion >= 210)) Then
            oAttributeColl.Add(sAttrNameMaxcar, enumDataType.TYPE_BOOL, True)
        End If

        oAttributeColl.Add(sAttrNameNameshort, enumDataType.TYPE_STRING, "")
        oAttributeColl.Add(sAttrNameOID, enumDataType.TYPE_STRING, "")
        oAttributeColl.Add(sAttrNameRelationobject1, enumDataType.TYPE_OBJECT, "")
        oAttributeColl.Add(sAttrNameSortindex, enumDataType.TYPE_NUMBER, 0)

        lGetRelationAttributes = oAttributeColl.gGetAttributes(bdoRelation)
    End Function

    ''' <summary>
    ''' Resolves the relation's process and either attaches it to the workplace or, when no process
    ''' is found, treats the relation as pointing to a deleted process.
    ''' </summary>
    Protected Sub lHandleRelation(ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation, ByVal colAttValues As Collection, ByVal oWorkplace As CD_Workplace)
        Dim oProcess As CD_Process = lGetProcess(colAttValues)

        ' A Static local in an instance method persists across calls for this loader object, so
        ' once the user ticks the checkbox the warning stays hidden for later relations.
        Static sbFlagProcessDeletedHasBeenDone As Boolean = True
        If Not (oProcess Is Nothing) Then
            lSetEnhancedLogisticsPlanningAttributes(colAttValues, oProcess)
            lAddProcessToWorkplace(oRelServerRepresentation, colAttValues, oProcess, oWorkplace)
        Else
            ' The relation is deleted only when saving is possible and the project filter settings
            ' are unchanged; otherwise it is left in place.
            If oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                oRelServerRepresentation.DeleteRelation()
            End If

            ' The station is marked as having changed process times whether or not the relation
            ' was deleted.
            oCDAta.AddStationToWPWithChangedPRocessTimes(oWorkplace.oStation)

            If oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                If sbFlagProcessDeletedHasBeenDone Then
                    My.Forms.dlgMsgBox.ShowDialog_Renamed(gFPrint(TT("Some Processes have been deleted in a process plan since the last saving of the balancing.") & vbNewLine & TT("It is recommended to save the balancing to adjust the relations from workplaces to the processes."), MsgBoxStyle.Exclamation) _
                        , TT("Process Deleted"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), TT("Ok"), "", "", "", "")
                    ' The dialog result is a bit set, so the checkbox bit is tested with And
                    ' rather than with equality.
                    If My.Forms.dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                        sbFlagProcessDeletedHasBeenDone = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the arrangement number and the membership flag from the pipe-separated internal
    ''' balancing data. Example: "2|0|1|1" gives arrangement 2 and a fourth field of 1, so a new
    ''' standard process is created for arrangement 2; with "2|0|1" there is no fourth field, and
    ''' the process is looked up by OID in product variant 2.
    ''' </summary>
    Private Function lGetProcess(ByVal colAttValues As Collection) As CD_Process
        Const iDefaultArrangement As Short = 1

        Dim sInternalBalancingData As String = colAttValues(sAttrNameInternalbalancingdata)

        Dim iArrangementNr As Integer = oCMPASupport.gGetStringItem(sInternalBalancingData, "|", 1)
        ' When product variant sequence numbers are new, the stored arrangement number is ignored
        ' and arrangement 1 is used.
        If (oCDataMan.bNewPVSequenceNumber = True) Then
            iArrangementNr = iDefaultArrangement
        End If

        Dim bIsInArrangement As Boolean
        Dim sIsInArrangement As String
        If (oCMPASupport.gGetStringItemNo(sInternalBalancingData, "|") < 4) Then
            bIsInArrangement = False
        Else
            sIsInArrangement = oCMPASupport.gGetStringItem(sInternalBalancingData, "|", 4)
            ' The fourth field is converted to a number and then to Boolean, so any nonzero value
            ' means the relation belongs to an arrangement.
            bIsInArrangement = CShort(sIsInArrangement)
        End If

        Dim bProcessFound As Boolean = False
        Dim oProcess As CD_Process = Nothing

        Dim oRelationship As DOProjectRoot = colAttValues(sAttrNameRelationobject1)
        If Not (oRelationship Is Nothing) Then
            If bIsInArrangement Then
                oProcess = New CD_Process
                Me.Load.CreateStandardProcess(oRelationship, oProcess, iArrangementNr)
            Else
                Dim sProcessRelOID As String
                sProcessRelOID = oRelationship.GetId()

                Dim oPV As CD_ProductVariant
                oPV = oCDAta.GetProductVariantByNumber(iArrangementNr)
                If Not (oPV Is Nothing) Then
                    ' For Each leaves oProcess on the last item when nothing matches, so
                    ' bProcessFound rather than oProcess decides what is returned.
                    For Each oProcess In oPV.collProcessGraph
                        If oProcess.sOIDReal = sProcessRelOID Then
                            bProcessFound = True
                            Exit For
                        End If
                    Next oProcess
                Else
                    ' If no product variant has the arrangement number, every product variant is
                    ' searched and the first process with a matching OID wins.
                    For Each oPV In oCDAta.colProductVariant
                        For Each oProcess In oPV.collProcessGraph
                            If oProcess.sOIDReal = sProcessRelOID Then
                                bProcessFound = True
                                Exit For
                            End If
                        Next oProcess
                        If (bProcessFound = True) Then Exit For
                    Next oPV
                End If
            End If
        Else
            bIsInArrangement = False
            bProcessFound = False
            oCApp.Log("ALB internal error: CE5_LoadWorkForWorkContent.lGetProcess.", "Invalid value in attribute collection for key: " & sAttrNameRelationobject1)
        End If

        ' Returns Nothing when the related object is missing or when no process with its OID was
        ' found; lHandleRelation treats that as a deleted process.
        If (bIsInArrangement Or bProcessFound) Then
            Return oProcess
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Fields 2 and 3 of the internal balancing data hold whether the process uses a master process
    ''' and whether it is one. Example: "1|0|1" gives uses false and is master true; "1|wahr|x"
    ''' gives uses true and is master false.
    ''' </summary>
    Private Sub lSetEnhancedLogisticsPlanningAttributes(ByVal colAttValues As Collection, ByVal oProcess As CD_Process)
        If colAttValues.Contains(sAttrNameMaxcar) = True Then
            oProcess.bMaxCar = colAttValues(sAttrNameMaxcar)
            oProcess.UpdateUserDefinedAttribute("maxcar", oProcess.bMaxCar)
        End If

        Dim sInternalBalancingData As String
        sInternalBalancingData = colAttValues(sAttrNameInternalbalancingdata)
        If (oCMPASupport.gGetStringItemNo(sInternalBalancingData, "|") > 1) Then
            Dim sSelected As String
            sSelected = oCMPASupport.gGetStringItem(sInternalBalancingData, "|", 2)
            ' Numeric text goes through CBool, so any nonzero number is True; otherwise only WAHR
            ' or TRUE, in any case, counts as True.
            If (IsNumeric(sSelected) = True) Then
                oProcess.bUseMasterProcessForMaterialPlanning = CBool(sSelected)
            ElseIf ((UCase(sSelected) = "WAHR") Or (UCase(sSelected) = "TRUE")) Then
                oProcess.bUseMasterProcessForMaterialPlanning = True
            Else
                oProcess.bUseMasterProcessForMaterialPlanning = False
            End If

            Dim sMasterProcess As String
            sMasterProcess = oCMPASupport.gGetStringItem(sInternalBalancingData, "|", 3)
            If (IsNumeric(sMasterProcess) = True) Then
                oProcess.bIsMasterProcessForMaterialPlanning = CBool(sMasterProcess)
            ElseIf ((UCase(sMasterProcess) = "WAHR") Or (UCase(sMasterProcess) = "TRUE")) Then
                oProcess.bIsMasterProcessForMaterialPlanning = True
            Else
                oProcess.bIsMasterProcessForMaterialPlanning = False
            End If
        Else
            ' When only the arrangement field is present, the process defaults to being its own
            ' master and not using another one.
            oProcess.bUseMasterProcessForMaterialPlanning = False
            oProcess.bIsMasterProcessForMaterialPlanning = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the process start time from the nameshort attribute, dividing it by 60 and rounding to
    ''' five decimals to get minutes, then adds the process to the workplace and locks the relation.
    ''' </summary>
    Private Sub lAddProcessToWorkplace(ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation, ByVal colAttValues As Collection, ByVal oProcess As CD_Process, ByVal oWorkplace As CD_Workplace)
        Dim dNodeTime As Double
        Dim iSortIndex As Integer

        Dim dNTCheck As Double
        Dim sNameShort As String = colAttValues(sAttrNameNameshort)
        ' With a pipe, field 2 is the process time saved with the relation. Example: "90|120"
        ' gives a start of 1.5 and a check value of 2.0 minutes; if the process time is now 2.5,
        ' the process and its station are marked as changed.
        If sNameShort.Contains("|") Then
            dNodeTime = System.Math.Round(CDbl(GetAttribFromVar(oCMPASupport.gGetStringItem(sNameShort, "|", 1), 0, enumDataType.TYPE_NUMBER_FROM_STRING)) / 60.0, 5)
            dNTCheck = System.Math.Round(CDbl(GetAttribFromVar(oCMPASupport.gGetStringItem(sNameShort, "|", 2), 0, enumDataType.TYPE_NUMBER_FROM_STRING)) / 60.0, 5)
            If Not System.Math.Round(dNTCheck, 5) = System.Math.Round(oProcess.dTime, 5) Then
                gDebugStop(gFPrint(TT("Process time of process '%1' was changed!"), oProcess.sNR))
                oProcess.bProcessTimeHasChanged = True
                oCDAta.AddStationToWPWithChangedPRocessTimes(oWorkplace.oStation)
            End If
        Else
            dNodeTime = System.Math.Round(CDbl(GetAttribFromVar(sNameShort, 0, enumDataType.TYPE_NUMBER_FROM_STRING)) / 60.0, 5)
        End If

        ' A start time beyond the workplace's gross maximum capacity is only logged; the process
        ' is still added.
        If (dNodeTime > oWorkplace.GetMaxCapacityTime(enumTimeType.TT_GROSS)) Then
            oCApp.Log(gFPrint(TT("Process start time (%1 min) is outside the time of the workplace!"), VB6.Format(dNodeTime, "#.00")), "Critical")
        End If

        iSortIndex = colAttValues(sAttrNameSortindex)
        ' A sort index of zero replaces the stored start time with the workplace's gross time for
        ' the process's product variant.
        If (iSortIndex = 0) Then
            dNodeTime = oWorkplace.GetGrossTime(oProcess.oProductVariant.sOID)
        End If

        oWorkplace.AddProcess(oProcess, iSortIndex, dNodeTime, False, True, oRelServerRepresentation, True)
        ' The container side follows the workplace, and the relation is locked only after the
        ' process has been added.
        oProcess.oContainerBunch.eSide = oWorkplace.GetContainerAreaSide()
        oRelServerRepresentation.LockRelation()
    End Sub

End Class
