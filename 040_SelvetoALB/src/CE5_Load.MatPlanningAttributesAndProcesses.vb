' Builds planning objects from stored project data. One part parses the material-planning
' attribute string on a relation object into a material relation. Another creates process objects
' and registers them in a product variant. The two-argument CreateProcess overload resolves the
' process object through "relationobject2" and hands off to the four-argument overload. That
' overload locks the object, reads its attributes, adds it to the variant's process graph, then
' loads material, tools and relation attributes in that order. Two helper subs ask the user
' whether to delete relations that loading cannot use.
Imports ERGOPLANDOIMPLLib

Partial Friend Class CE5_Load
    Implements I_Load

    'lokale Variablen

#Region "Process"

    ''' <summary>
    ''' Fills oMatRelation from a pipe-separated attribute string read from bdoRelation. It returns
    ''' True only when bLoadOnStartUp is set and the string is not empty. When bLoadOnStartUp is
    ''' False it returns False at once and leaves oMatRelation untouched. Fields are addressed by
    ''' position, numbered from 1. Later blocks read a field only when gGetStringItemNo reports
    ''' enough fields, so shorter strings still load and keep the defaults set here.
    ''' </summary>
    Friend Function LoadMatPlanungDataAttributes(ByRef bdoRelation As DOProjectRoot,
            ByRef oMatRelation As CD_MaterialRelation,
            ByRef bLoadOnStartUp As Boolean) As Boolean
        Dim Merkmale As String
        Dim fixedside As Boolean
        Dim fixedpos As Boolean
        Dim itemachse As Double
        Dim iTiefe As Double
        Dim partachse As Double

        Dim yIndex As Integer
        Dim shelfStartPos As Integer
        Dim sSide As String
        Dim ContainerPosLen As Integer
        Dim iSideNo As Integer
        Dim iShelfNo As Integer
        Dim iPosInS As Integer
        Dim bFix As Boolean
        Dim sContCount As String
        Dim sMasterIUUID As String
        Dim oMatRelationMasterColl As CD_MaterialRelationColl
        Dim oMatRelation2 As CD_MaterialRelation
        Dim sInternalUUID As String
        Dim bMaterialUsesComponent As Boolean
        Dim sUseComponentAvail As String
        Dim sUseComponent As String
        Dim sFlexValue As String
        Dim sPosOT As String
        Dim i As Integer
        Dim iCount As Integer

        Dim eConfigKex As enumConfiguration
        Dim sGroup As String

        LoadMatPlanungDataAttributes = False

        If Not bLoadOnStartUp Then
            Exit Function
        End If

        ' Shelves read their data from the "internalbalancingdata" attribute, but only when
        ' lVialeVersion is 200 or more. Every other relation reads the attribute name configured
        ' for PT_PROC_UESESCONTAINERFROM_PROD, with "note" as the fallback name.
        If oMatRelation.bIsShelf And oCDAta.oCSettings.lVialeVersion >= 200 Then
            sGroup = "internalbalancingdata"
        Else
            sGroup = oConfig.GetAttName(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD,
                                        "note", "note")
        End If

        Merkmale = CType(bdoRelation.GetAttribute(sGroup), String)

        Dim sOID As String = CType(bdoRelation.GetAttribute("OID"), String)

        Dim sTmpOID As String
        If oMatRelation.bIsShelf Then
            ' Shelves are stored under their original OID
            sTmpOID = sOID
        ElseIf oCDataMan.IsSameProcID(oMatRelation.oContainerBunch.oProcess.sOID) Then
            ' Generate a TempOID for same processes
            ' We do not want to confuse the storage of its material relation on
            ' a process collection object with its real OID, 
            ' as RM 10.0 may change the OID in extract & load
            sTmpOID = oCDataMan.GetSameProcTempOID(sOID)
        Else
            ' standard case
            sTmpOID = sOID
        End If

        If Len(Merkmale) > 0 Then
            ' Fields 1 to 11 are converted without any check on the field count, so every stored
            ' string is expected to hold at least these eleven values.
            yIndex = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 1))
            shelfStartPos = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 2))
            iShelfNo = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 3))
            iSideNo = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 4))
            fixedside = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 5)) <> 0
            ' Fields 6 to 8 go through GetAttribFromVar with 0 as the default and are then rounded
            ' to five decimals, so 12.3456789 becomes 12.34568.
            partachse = Math.Round(CDbl(GetAttribFromVar(oCMPASupport.gGetStringItem(Merkmale, "|", 6), 0, enumDataType.TYPE_NUMBER_FROM_STRING)), 5)
            itemachse = Math.Round(CDbl(GetAttribFromVar(oCMPASupport.gGetStringItem(Merkmale, "|", 7), 0, enumDataType.TYPE_NUMBER_FROM_STRING)), 5)
            iTiefe = Math.Round(CDbl(GetAttribFromVar(oCMPASupport.gGetStringItem(Merkmale, "|", 8), 0, enumDataType.TYPE_NUMBER_FROM_STRING)), 5)
            fixedpos = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 9)) <> 0
            bFix = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 10)) <> 0
            iPosInS = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 11))

            ' A plausibility trap for axis or depth values above 100000. It only calls gDebugStop
            ' and leaves the value unchanged.
            If itemachse > 100000 Then
                gDebugStop("")
            End If
            If iTiefe > 100000 Then
                gDebugStop("")
            End If

            ' This only ever sets bSavedAsFixedArea to True. A stored 0 leaves whatever value the
            ' relation already had.
            If fixedpos Then
                oMatRelation.bSavedAsFixedArea = True
            End If

            If oFeature.IsFeatureSet(enumFeature.F_SWITCH_CONTAINER_SIDE) Or
                    oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) Then
                ' Counts the "|" separators. More than 10 separators means at least 12 fields, so
                ' "1|2|…|12" with 11 separators passes. Only then are the side, sequence, geometry
                ' and fix flags in fields 12 to 17 read.
                For i = 1 To Len(Merkmale)
                    If Mid(Merkmale, i, 1) = "|" Then
                        iCount = iCount + 1
                    End If
                Next
                If iCount > 10 Then
                    sSide = oCMPASupport.gGetStringItem(Merkmale, "|", 12)
                    ' An empty side field leaves eSide unchanged, while the remaining fields are
                    ' converted directly.
                    If Len(sSide) > 0 Then
                        oMatRelation.eSide = CType(CShort(sSide), enumSide)
                    End If
                    oMatRelation.lStationSequenceNumber = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 13))
                    oMatRelation.pGeometry.X = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 14))
                    oMatRelation.pGeometry.Y = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 15))
                    oMatRelation.bFixPos = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 16)) <> 0
                    oMatRelation.bFixSide = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 17)) <> 0
                End If
            End If

            ' SetData receives both the temporary OID and the real OID, plus fields 1 to 11. The
            ' side and geometry values assigned above are set separately on the relation.
            oMatRelation.SetData(sTmpOID, sOID, "", yIndex, shelfStartPos, iShelfNo, iSideNo,
                                 fixedside, partachse, itemachse, iTiefe,
                                 fixedpos, bFix, iPosInS, Nothing, False, False)

            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 18 Then
                oMatRelation.sInternalUUID = oCMPASupport.gGetStringItem(Merkmale, "|", 18)
            End If

            ' Fields 19 to 22 are read only when at least 22 fields exist. A stored "-" stands for
            ' an empty colour code. In the other case, principle and count are marked -1, and the
            ' tab is chosen from the relation's bFix.
            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 22 Then
                oMatRelation.sColourCode = oCMPASupport.gGetStringItem(Merkmale, "|", 19)
                If (oMatRelation.sColourCode = "-") Then
                    oMatRelation.sColourCode = ""
                End If
                oMatRelation.lContainerPrinciple = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 20))
                oMatRelation.lNumberOfContainer = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 21))
                oMatRelation.eSelectedTab = CType(CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 22)), enumMaterialPlaningTab)
            Else
                oMatRelation.lContainerPrinciple = -1
                oMatRelation.lNumberOfContainer = -1
                If oMatRelation.bFix Then
                    oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                Else
                    oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGE
                End If
            End If

            ' Fields 23 and 24 pass through CInt before they are assigned, so fractional stored
            ' dimensions are rounded to whole numbers.
            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 25 Then
                oMatRelation.dStoredContainerLength = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 23))
                oMatRelation.dStoredContainerWidth = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 24))
                oMatRelation.lSelectedContainer = CInt(oCMPASupport.gGetStringItem(Merkmale, "|", 25))
            End If

            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 26 Then
                oMatRelation.bWalkToContainer = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 26)) <> 0
            End If

            ' m_bEnhancedMatPlanningAttributesLoaded is class-level state shared across calls. It
            ' becomes True once any relation has 28 or more fields, and nothing in this method
            ' sets it back to False.
            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 28 Then
                oMatRelation.bIsMasterForMaterialPlanning = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 27)) <> 0
                oMatRelation.bUseMasterForMaterialPlanning = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 28)) <> 0
                m_bEnhancedMatPlanningAttributesLoaded = True
            ElseIf m_bEnhancedMatPlanningAttributesLoaded = False Then
                m_bEnhancedMatPlanningAttributesLoaded = False
            End If

            ' Field 30 falls back to -1 through GetAttribFromVar when it is empty or not numeric.
            ' Strings with fewer than 29 fields get False and -1 explicitly.
            If oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 29 Then
                oMatRelation.bUsePartForInstanceModel = CShort(oCMPASupport.gGetStringItem(Merkmale, "|", 29)) <> 0
                oMatRelation.lStoredNumberOfPartsPerProcess = CInt(GetAttribFromVar(oCMPASupport.gGetStringItem(Merkmale, "|", 30), -1, enumDataType.TYPE_NUMBER_FROM_STRING))
            Else
                oMatRelation.bUsePartForInstanceModel = False
                oMatRelation.lStoredNumberOfPartsPerProcess = -1
            End If

            'Alternate bundles
            If (
                (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) _
                Or (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA) _
                ) And (oCMPASupport.gGetStringItemNo(Merkmale, "|") >= 31) Then

                ' Field 31 is only used when logistics planning shares a master per station or per
                ' material area. It holds the internal UUID of the master relation.
                sMasterIUUID = oCMPASupport.gGetStringItem(Merkmale, "|", 31)

                'look for other material relations under the same master uuid

                oMatRelationMasterColl = oCDAta.GetAllMaterialRelationsByInternalID(sMasterIUUID)

                ' When relations with that UUID already exist, the last one visible in the
                ' container area sets sMasterMatRelationOID. If none exist, only the UUID is kept
                ' on the relation.
                If IsSomething(oMatRelationMasterColl) AndAlso (oMatRelationMasterColl.Count > 0) Then
                    For Each oMatRelation2 In oMatRelationMasterColl
                        If oMatRelation2.bIsVisibleInContainerArea Then
                            oMatRelation.sMasterMatRelationOID = oMatRelation2.sOID
                        End If
                    Next oMatRelation2
                ElseIf oMatRelationMasterColl Is Nothing OrElse oMatRelationMasterColl.Count = 0 Then
                    oMatRelation.sMasterInternalUUID = sMasterIUUID
                End If
            End If

            ' The three OC values are taken from the end of the string rather than from fixed
            ' positions: a flag, a visibility value and a page sequence. With 35 fields, for
            ' example, the flag is field 33, visibility is field 34 and the page sequence is field
            ' 35. Shelves need at least 20 fields, other relations at least 33. Only a flag of
            ' exactly "1" sets anything.
            If oFeature.IsAdvMatPlan Then
                If oMatRelation.bIsShelf Then
                    Dim iArrayLen As Integer
                    iArrayLen = oCMPASupport.gGetStringItemNo(Merkmale, "|")
                    If iArrayLen >= 20 Then
                        sUseComponentAvail = oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen - 2)

                        If sUseComponentAvail = "1" Then
                            oMatRelation.bContainerIsInOC = True
                            oMatRelation.bContainerIsVisibleInOC =
                                CBool(oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen - 1))
                            oMatRelation.oStrOCPageSeq = oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen)
                        End If
                    End If
                Else
                    Dim iArrayLen As Integer
                    iArrayLen = oCMPASupport.gGetStringItemNo(Merkmale, "|")
                    If iArrayLen >= 33 Then
                        sUseComponentAvail = oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen - 2)

                        If sUseComponentAvail = "1" Then
                            oMatRelation.bContainerIsInOC = True
                            oMatRelation.bContainerIsVisibleInOC =
                                CBool(oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen - 1))
                            oMatRelation.oStrOCPageSeq = oCMPASupport.gGetStringItem(Merkmale, "|", iArrayLen)
                        End If
                    End If
                End If
            End If

            LoadMatPlanungDataAttributes = True
        Else
            ' With no stored attributes, only the temporary and real OIDs are assigned and the
            ' function returns False.
            gDebugStop("Keine Attribute an MaterialRelation gespeichert!!!")
            oMatRelation.SetOID(sTmpOID)
            oMatRelation.SetOIDReal(sOID)
        End If
    End Function

    ''' <summary>
    ''' Reads the process object from the item's "relationobject2" attribute and passes the item
    ''' itself on as the relation. Any exception thrown by the overload becomes a False result. The
    ''' GetAttribute call itself sits outside the Try block.
    ''' </summary>
    Private Function CreateProcess(ByRef oSubCompItem As DOProjectRoot, ByRef oProductVariant As CD_ProductVariant,
                ByRef bLoadOnStartUp As Boolean) As Boolean

        Dim bdoRelation As DOProjectRoot
        bdoRelation = CType(oSubCompItem.GetAttribute("relationobject2"), DOProjectRoot)
        Try
            Return CreateProcess(bdoRelation, oSubCompItem, oProductVariant, bLoadOnStartUp)
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True on success and also when a duplicate process is skipped. It returns False when
    ''' locking, attribute reading or tool loading fails, or when the error handler runs. lLockState
    ''' records how far the method got and is reported in the error text.
    ''' </summary>
    Private Function CreateProcess(ByVal bdoProcess As DOProjectRoot, ByVal bdoRelation As DOProjectRoot,
                ByRef oProductVariant As CD_ProductVariant,
                ByRef bLoadOnStartUp As Boolean) As Boolean

        Dim sAttName As String
        Dim sAttName1 As String
        Dim sAttName2 As String
        Dim sMessage As String
        Dim oOldProcess As CD_Process
        Dim oProcessColl As CD_ProcessColl
        Dim bIsSameProcessToTakeOver As Boolean
        Dim lLockState As Short
        Dim oProcess As CD_Process = Nothing

        On Error GoTo ErrorHandler

        CreateProcess = True
        bIsSameProcessToTakeOver = False

        sAttName = oConfig.GetAttName(enumConfiguration.PT_PROC_FIRSTPROCESSES_PROD, "nameshort", "nameshort")
        sAttName1 = oConfig.GetAttName(enumConfiguration.PT_PART, "name", "name")
        sAttName2 = oConfig.GetAttName(enumConfiguration.PT_PART, "nameshort", "nameshort")

        ' The lock mode depends on the global setting: an editing lock (EPLock) when process
        ' locking is on, otherwise a consult lock (EPConsult). If the lock cannot be obtained,
        ' nothing is created.
        If oGlobalSettings.bLockProcesses Then
            lLockState = 105
            If Not m_oParent.LockObject(bdoProcess, EPIPDCLIENTLib.EPLockMode.EPLock, True) Then
                Return False
            End If
        Else
            lLockState = 110
            If Not m_oParent.LockObject(bdoProcess, EPIPDCLIENTLib.EPLockMode.EPConsult, True) Then
                Return False
            End If
        End If

        lLockState = 300
        oProcess = New CD_Process
        If Not CreateProcessGetAttributes(oProcess, bdoProcess, enumProcessType.PT_PROCESS_TYPE) Then
            Return False
        End If

        ' Init receives the OID, real OID, name and number that CreateProcessGetAttributes has
        ' just filled into the same object.
        oProcess.Init(oProcess.sOID, oProcess.sOIDReal, oCDAta, oProcess.sName, oProcess.sNrMain, False, Nothing)

        ' Duplicates are detected by OID within the variant's process graph. The user is informed
        ' and True is returned, so loading carries on without adding the second copy.
        If oProductVariant.collProcessGraph.IsItem(oProcess.sOID) Then
            sMessage = gFPrint(TT("The process '%1 - %2' exists more than once in process plan '%3'!"),
                               oProcess.sNR, oProcess.sName, oProductVariant.sName) & vbCrLf &
                TT("This is not allowed for the automatic line balancing, for that it will be recognized only one time!") & vbCrLf &
                TT("To avoid inconsistent data you should delete the duplicate processes in the process plan.")
            MsgBox(sMessage, vbInformation)
            Return True
        End If

        ' A process already present in another product variant gets a temporary OID. The flag set
        ' here later links it to those other copies through relations.
        If oFeature.IsFeatureSet(enumFeature.F_SAME_PROC_IN_DIFFERENT_PG) Then
            If oCDAta.IsSameProcInOtherProductVariants(oProcess.sOID, oProductVariant) Then
                oProcess.sOID = oCDataMan.GetSameProcTempOID(oProcess.sOID)
                bIsSameProcessToTakeOver = True
            End If
        End If

        ' The process is registered in the graph and tied to its variant before its material and
        ' tools are loaded.
        oProductVariant.collProcessGraph.AddReference(oProcess, -1, False)
        oProcess.oProductVariant = oProductVariant

        lLockState = 400

        oLoadMaterial.LoadMaterial(oProcess, bdoProcess, oProductVariant, bLoadOnStartUp,
                                       bIsSameProcessToTakeOver, m_bLogistikDataHasChanged)

        lLockState = 5000
        If Not CreateProcess_LoadTools(oProcess, bdoProcess) Then
            Return False
        End If

        lLockState = 6000
        ' The original OID is recovered from the temporary one. Each earlier copy of the process
        ' then gets a REL_SameProcessInVariant relation to the new process, and every relation
        ' receives fresh temporary OIDs.
        If bIsSameProcessToTakeOver Then
            oProcessColl = oCDAta.GetSameProcesses(oCDataMan.GetOIDOfSameProcTempID(oProcess.sOID), oProductVariant)
            For Each oOldProcess In oProcessColl
                oCDAta.AddProcessRelation(oCDataMan.GetTempOID(), oCDataMan.GetTempOID(),
                                          oProcess, oOldProcess, enumRelation.REL_SameProcessInVariant, False)
            Next
        End If

        ' RelationsPV enthalten die Processkennzeichnung der Relation
        ' Processen,welche in mehrer PV referenziert sind
        lLockState = 6100
        m_LoadProductVariant.LoadRelPVProcAttributes(bdoRelation, oProcess)
        ' If the internal ID is still not numeric after the relation attributes are loaded, a
        ' temporary internal ID replaces it.
        If Not IsNumeric(oProcess.sInternalID) Then
            oProcess.sInternalID = oCDataMan.GetTempInternalID()
        End If

        Exit Function

ErrorHandler:
        ' The report includes the lLockState step reached. Number and name are added when the
        ' process object already exists. The function then returns False.
        If Err.Number <> 0 Then
            If oProcess Is Nothing Then
                gReportError(gFPrint("CE5_Load::CreateProcess, %1", lLockState), Err.Number, Err.Description, False, 16, "")
            Else
                gReportError(gFPrint("CE5_Load::CreateProcess, %1", lLockState), Err.Number, Err.Description & " | " &
                    oProcess.sNR & " | " & oProcess.sName, False, 16, "")
            End If
            CreateProcess = False
        End If
    End Function

    ''' <summary>
    ''' Handles a proc_alike_proc relation that links two processes in the same product variant. The
    ''' user is asked only when saving is possible and the project filter settings are unchanged.
    ''' Otherwise the relation stays in place. Errors are reported, not raised.
    ''' </summary>
    Private Sub lLoadProcessRelations_DeleteNeedlessRelation2(ByRef oProc1 As CD_Process, ByRef oProc2 As CD_Process,
            ByRef oRelation As DOProjectRoot)
        On Error GoTo ErrorHandler

        If oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
            Dim iAnswer As MsgBoxResult
            iAnswer = MsgBox(gFPrint(TT("There is a relation 'proc_alike_proc' between the processes '%1' and '%2' in the same product variant ('%3')."),
                                oProc1.sName, oProc2.sName, oProc1.oProductVariant.sName) & vbCrLf &
                                TT("This is not allowed!") & vbCrLf & vbCrLf &
                                TT("Delete the relation?") &
                                TT("(Otherwise it will be ignored)"),
                                MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo,
                                TT("Load Error"))

            If iAnswer = MsgBoxResult.Yes Then
                ' Answering Yes deletes the relation object from the project data. Answering No
                ' leaves it for the caller to skip.
                oRelation.Delete(EPDeleteOptions.EPDeleteObject)
            End If
        End If

        Exit Sub
ErrorHandler:
        gReportError("CE5_Load::lLoadProcessRelations_DeleteNeedlessRelation2", Err.Number, Err.Description, False, 16, "")
    End Sub

    ''' <summary>
    ''' Handles a precedence relation from a process to itself. The same save and filter conditions
    ''' decide whether the user is asked. A Yes answer deletes the relation object. Errors are
    ''' reported, not raised.
    ''' </summary>
    Private Sub lLoadProcessRelations_DeleteNeedlessRelation(ByRef oProc1 As CD_Process, ByRef oRelation As DOProjectRoot)
        On Error GoTo ErrorHandler
        Dim sMessage As String
        Dim iAnswer As MsgBoxResult

        If oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
            sMessage = gFPrint(TT("The process '%1' - %2' has a precedence relation to itself."),
                               oProc1.sNR, oProc1.sName) & vbCrLf &
                       TT("Shall this relation be deleted?") & vbCrLf &
                       TT("(Otherwise it will be ignored)")

            iAnswer = MsgBox(sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo)
            If iAnswer = MsgBoxResult.Yes Then
                oRelation.Delete(EPDeleteOptions.EPDeleteObject)
            End If
        End If

        Exit Sub
ErrorHandler:
        gReportError("CE5_Load::lLoadProcessRelations_DeleteNeedlessRelation", Err.Number, Err.Description, False, 16, "")
    End Sub

#End Region

End Class
