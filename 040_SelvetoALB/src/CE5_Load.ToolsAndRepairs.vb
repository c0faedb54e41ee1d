' Loads the tools a process uses and runs several consistency checks and repairs on the loaded
' balancing data. CreateProcess_LoadTools follows a process's tool relations and keeps one shared
' CD_Tool per OID in oCDAta.collAllDistinctTools, linked both ways with every process that uses
' it. After loading, the TSA check compares processes with their TSA counterparts, reports
' differences in a dialog and marks the data dirty; the unused-tool check only sets the dirty
' flag. The repair routines delete corrupt shelf and container relations from the database, but
' only when saving is possible and the project filter settings are unchanged. They then reset or
' copy material planning and flag container areas so their positions are recalculated.
Partial Friend Class CE5_Load
    Implements I_Load

    ''' <summary>
    ''' Returns True unless Err.Number is nonzero at the end, in which case the error is reported
    ''' with the process number and name and the result is False.
    ''' </summary>
    Private Function CreateProcess_LoadTools(ByRef oProcess As CD_Process, ByRef bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot) As Boolean
        Dim bdoProcLevel4 As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProcLevel5 As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim collProcUsesToolEnum As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim sToolName As String
        Dim sToolNameShort As String
        Dim oAttributes As CE5_AttributeColl
        Dim oAttribute As Microsoft.VisualBasic.Collection
        Dim oTool As CD_Tool
        Dim lOIDPos As Short

        CreateProcess_LoadTools = True

        ' Attribute names come from the configuration, with the second argument as fallback, and
        ' serve both as the attributes to read and as keys into the returned attribute collection.
        sToolName = oConfig.GetAttName(enumConfiguration.PT_TOOL, "name", "name")
        sToolNameShort = oConfig.GetAttName(enumConfiguration.PT_TOOL, "nameshort", "nameshort")

        ' Defines which attributes gGetAttributes reads from each related object: the OID plus the
        ' configured tool name and short name.
        oAttributes = New CE5_AttributeColl
        oAttributes.Add("OID", enumDataType.TYPE_STRING, "")
        oAttributes.Add(sToolName, enumDataType.TYPE_STRING, "")
        oAttributes.Add(sToolNameShort, enumDataType.TYPE_STRING, "")

        ' Only children of the configured proc_uses_plant relation type are enumerated; a Nothing
        ' result means the process has no tool relations and the result stays True.
        collProcUsesToolEnum = bdoProcess.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_USES_PLANT, "proc_uses_plant"))
        If Not collProcUsesToolEnum Is Nothing Then
            bdoProcLevel4 = collProcUsesToolEnum.GetSingleNext
            While Not bdoProcLevel4 Is Nothing
                ' The relation object's second end is the candidate tool.
                bdoProcLevel5 = bdoProcLevel4.GetAttribute("relationobject2")
                ' Attributes are read before the type check, so they are also fetched for related
                ' objects that turn out not to be tools.
                oAttribute = oAttributes.gGetAttributes(bdoProcLevel5)
                If gIsTypeOk(bdoProcLevel5, enumConfiguration.PT_TOOL, False) Then
                    If Not oCDAta Is Nothing Then
                        ' Tools are deduplicated by OID across all processes, so a tool used by
                        ' several processes is one shared CD_Tool.
                        If Not oCDAta.collAllDistinctTools.ContainsKey(oAttribute("OID")) Then
                            oTool = New CD_Tool
                            ' A new tool starts with the literal 1 and the current process as its
                            ' first user.
                            oTool.SetData(oAttribute("OID"), oAttribute(sToolName), oAttribute(sToolNameShort), 1, oProcess)
                            oCDAta.collAllDistinctTools.Add(oAttribute("OID"), oTool)
                            oProcess.dictTools.Add(oAttribute("OID"), oTool)
                            ' Only the local reference is cleared; the tool stays reachable
                            ' through both dictionaries.
                            oTool = Nothing
                        Else
                            ' Adds this process to an existing tool's users only once, even if the
                            ' tool is found again.
                            If Not oCDAta.collAllDistinctTools.Item(oAttribute("OID")).dictProcesses.ContainsKey(oProcess.sOID) Then
                                oCDAta.collAllDistinctTools.Item(oAttribute("OID")).dictProcesses.Add(oProcess.sOID, oProcess)
                            End If
                            oProcess.dictTools.Add(oAttribute("OID"), oCDAta.collAllDistinctTools.Item(oAttribute("OID")))
                        End If
                    End If

                End If
                bdoProcLevel4 = collProcUsesToolEnum.GetSingleNext
            End While
        End If

        If Err.Number Then
            gReportError(gFPrint("CE5_Load::CreateProcess_LoadTools, %1", lOIDPos), Err.Number, Err.Description & " | " & oProcess.sNR & " | " & oProcess.sName, False, 16, "")
            CreateProcess_LoadTools = False
        End If
    End Function

    ''' <summary>
    ''' Does nothing when TSA is switched off. Otherwise every process of every product variant
    ''' falls into at most one of three lists (deleted TSA, changed data, or changed sequence), and
    ''' any non-empty list opens the dialog and marks the data dirty.
    ''' </summary>
    Private Sub lInitAfterLoadABIS_CheckTSAs()
        ' VB creates a separate new collection for each of the three variables.
        Dim collProcWithDeletedTSA, collProcWithChangedData, collProcWithChangedSequence As New CD_ProcessColl
        Dim oProdVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oTSA As CD_TSA
        Dim oDlg As dlgChangedProcesses

        If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then Return

        For Each oProdVariant In oCDAta.colProductVariant
            For Each oProcess In oProdVariant.collProcessGraph
                ' A temporary real OID on the TSA of a process that is not new counts as a deleted
                ' TSA; here the TSA's process, not the current one, is reported.
                If oCDataMan.IsTempID(oProcess.oTSA.sOIDReal) And oProcess.bIsNew = False Then
                    If oProcess.oTSA.oProcess.bIsStandardProcess = False Then collProcWithDeletedTSA.AddReference(oProcess.oTSA.oProcess, -1, False)
                Else
                    If Not oProcess.IsDataEqualTo(oProcess.oTSA) Then
                        If oProcess.bIsStandardProcess = False Then
                            ' Copying the process attributes into the TSA brings the two in line
                            ' again, and the process is reported; standard processes are neither
                            ' copied nor reported.
                            oProcess.CopyAttributesTo(oProcess.oTSA, True)
                            collProcWithChangedData.AddReference(oProcess, -1, False)
                        End If
                    End If

                    ' AndAlso keeps processes without a workplace relation from being
                    ' dereferenced; a differing TSA sequence number means the process moved in the
                    ' sequence.
                    If IsSomething(oProcess.oWorkplaceRelation) AndAlso _
                        oProcess.oWorkplaceRelation.lE5SequenceNumberTSA <> _
                        oProcess.oWorkplaceRelation.lE5SequenceNumber Then
                        If oProcess.bIsStandardProcess = False Then collProcWithChangedSequence.AddReference(oProcess, -1, False)
                    End If
                End If
            Next oProcess
        Next oProdVariant

        If collProcWithDeletedTSA.Count > 0 Or collProcWithChangedData.Count > 0 Or collProcWithChangedSequence.Count > 0 Then
            oDlg = New dlgChangedProcesses
            oDlg.InitDialog(collProcWithDeletedTSA, collProcWithChangedData, collProcWithChangedSequence)
            gShowDialog(oDlg)
            oDlg.Close()
            ' Marks the data dirty because TSA attributes may have been overwritten above.
            oCDAta.SetDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' Sets the dirty flag when any station holds a tool whose bUsed is False; no tool is removed
    ''' here, and the scan does not stop at the first hit.
    ''' </summary>
    Private Sub lInitAfterLoad_CheckForUnusedTools()
        Dim bChangedData As Boolean = False
        Dim oStation As CD_Station
        Dim oTool As CDR_ToolStation

        For Each oStation In oCDAta.oLine.collStations
            For Each oTool In oStation.colTools.Values
                If oTool.bUsed = False Then
                    bChangedData = True
                End If
            Next oTool
        Next oStation

        If bChangedData Then
            oCDAta.SetDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when collAllMatRelationInternalOIDinShelves exists, saving is possible and the
    ''' project filter settings are unchanged, because it deletes database objects.
    ''' </summary>
    Private Sub lRepairCorruptShelfRelations()
        ' Static keeps the "do not show again" choice across calls on the same instance.
        Static bShow As Boolean = True

        Dim collBDO As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoPartsbinToShelf As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim collAllMatRelation As CD_MaterialRelationColl
        Dim oGraphicInfo As CD_GraphicInfo
        Dim oItem As C_CollectionItem
        Dim oMatRelation As CD_MaterialRelation
        Dim oBaseGraphic As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oShelf As CD_Shelf
        Dim sShelfRel, sPartsbinPositionedInShelfInWP, sShelfRelFromDB, sShelfRelBIN As String
        Dim bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot

        If IsSomething(collAllMatRelationInternalOIDinShelves) And _
           oCDataMan.SaveIsPossible And _
           oCDAta.IsProjectFilterSettingsNotChanged(True) Then

            ' The attribute holding the shelf relation data depends on the version: below 200 the
            ' fallback name is "note", otherwise "internalbalancingdata".
            If oCDAta.oCSettings.lVialeVersion < 200 Then
                sShelfRel = oConfig.GetAttName(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "note", "note")
            Else
                sShelfRel = oConfig.GetAttName(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "note", "internalbalancingdata")
            End If
            sPartsbinPositionedInShelfInWP = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf")

            For Each oItem In collMatRelationWithCorruptInternalOIDs
                ' Each item key is an internal ID; all material relations sharing it are fetched
                ' and repaired.
                collAllMatRelation = oCDAta.GetAllMaterialRelationsByInternalID(oItem.sKey)

                For Each oMatRelation In collAllMatRelation
                    If oMatRelation.HasContainer() Then
                        ' Looks up the stored object of the material's container, which is the
                        ' source of the partsbin-in-shelf relations searched next.
                        bdoProcess = oParent.oQueryMachine.GetObjectById(oMatRelation.oMaterial.oContainer.sOID)
                        m_oParent.oQueryMachine.ResetSearch(0)
                        m_oParent.oQueryMachine.SetSearchTable("relationship")
                        ' The search is restricted to partsbin-in-shelf relations owned by the
                        ' manufacturing concept and starting at that container object.
                        m_oParent.oQueryMachine.SetSearchAttribute("relationname", 1, sPartsbinPositionedInShelfInWP, 1)
                        m_oParent.oQueryMachine.SetSearchAttribute("ownerergoitem", 1, m_oParent.oBDO_ManuConcept, 1)
                        m_oParent.oQueryMachine.SetSearchAttribute("relationobjectsource", 1, bdoProcess, 1)

                        collBDO = m_oParent.oQueryMachine.GetSearchResult

                        If Not collBDO Is Nothing Then
                            bdoPartsbinToShelf = collBDO.GetSingleNext
                            Do While IsSomethingBDO(bdoPartsbinToShelf)
                                sShelfRelFromDB = bdoPartsbinToShelf.GetAttribute(sShelfRel)
                                ' Item 1 of the "|"-separated stored value is compared with the
                                ' relation's internal UUID; only matching database relations are
                                ' deleted, so other bins' entries stay intact.
                                sShelfRelBIN = oCMPASupport.gGetStringItem(sShelfRelFromDB, "|", 1)

                                If sShelfRelBIN = oMatRelation.sInternalUUID Then
                                    bdoPartsbinToShelf.Delete(1)
                                End If
                                bdoPartsbinToShelf = collBDO.GetSingleNext
                            Loop
                        End If

                        ' The in-memory state is repaired as well: the relation leaves its shelf
                        ' and goes back to the container area of its station side, with position
                        ' and side no longer fixed.
                        If oMatRelation.bIsInShelf Then
                            If IsSomething(oMatRelation.oShelf) Then
                                oShelf = oMatRelation.oShelf
                                oShelf.Remove(oMatRelation)
                                If Not oMatRelation.oContainerBunch Is Nothing AndAlso Not oMatRelation.oContainerBunch.oProcess Is Nothing Then
                                    If Not oMatRelation.oContainerBunch.oProcess.oWorkplace Is Nothing Then
                                        oMatRelation.oContainerArea = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.eSide)
                                    End If
                                End If
                                oMatRelation.bFixPos = False
                                oMatRelation.bFixSide = False
                                If Not oMatRelation.oContainerArea Is Nothing Then
                                    ' Flags the area so bin positions are recalculated without the
                                    ' shelf.
                                    oMatRelation.oContainerArea.bNeedsRecalcOfPositions = True
                                End If

                                ' Entries are taken from the front one by one and their stored
                                ' graphic objects deleted until the collection is empty.
                                While oMatRelation.collGraphicRelationOIDs.Count > 0
                                    oGraphicInfo = oMatRelation.collGraphicRelationOIDs(1)
                                    oMatRelation.collGraphicRelationOIDs.Remove(1)
                                    oBaseGraphic = oParent.oQueryMachine.GetObjectById(oGraphicInfo.sOID)
                                    oBaseGraphic.Delete(1)
                                End While
                                oMatRelation.collGraphicRelationOIDs.RemoveAll()

                                ' The message is built only when the bin, process and station can
                                ' all be named.
                                If oMatRelation.HasContainer AndAlso Not oMatRelation.oContainerBunch Is Nothing AndAlso _
                                                                     Not oMatRelation.oContainerBunch.oProcess Is Nothing AndAlso _
                                                                     Not oShelf.oFatherMatRel.oContainerArea Is Nothing Then
                                    Dim sMsg As String = gFPrint(TT("Corrupt data encountered on loading!") & vbNewLine & _
                                                            gFPrint(TT("The parts bin '%1' of process '%2'"), oMatRelation.oMaterial.oContainer.sName, oMatRelation.oContainerBunch.oProcess.sNR) & vbNewLine & _
                                                            gFPrint(TT("has been removed from shelf '%1% in station '%2'"), oShelf.sName, oShelf.oFatherMatRel.oContainerArea.oStation.sName) & vbNewLine & _
                                                           (TT("It is recommended to check the balancing and save it afterwards.")))

                                    If bShow Then
                                        With dlgMsgBox
                                            .ShowDialog_Renamed(sMsg, TT("Corrupt data encountered on loading!"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), TT("Ok"), "", "", "", "")
                                            ' Bitwise test of the checkbox flag; ticking it
                                            ' suppresses the message for later relations and
                                            ' calls.
                                            If .eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then
                                                bShow = False
                                            End If
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                collAllMatRelation = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only processes without a workplace are handled. Their container-from-product relations whose
    ''' stored sequence number matches the product variant's sequence number are deleted (only if
    ''' saving is allowed), and then material planning is reset or copied.
    ''' </summary>
    Private Sub lCheckForMatRelationConsistencyOnLoad(ByRef oProcess As CD_Process)
        Dim collProcUsesContainerFromProdEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoProcLevel3 As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoProcUsesContainerFromProd As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim lSeqNumber As Integer
        Dim oProcess2 As CD_Process


        If oProcess.oWorkplace Is Nothing Then 'In Übersicht nicht
            bdoProcLevel3 = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)

            m_oParent.oQueryMachine.ResetSearch(0)
            m_oParent.oQueryMachine.SetSearchTable("relationship")
            m_oParent.oQueryMachine.SetSearchAttribute("relationname", 1, oConfig.GetPTType(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, "proc_usescontainerfrom_prod"), 1)
            m_oParent.oQueryMachine.SetSearchAttribute("ownerergoitem", 1, m_oParent.oBDO_ManuConcept, 1)
            m_oParent.oQueryMachine.SetSearchAttribute("relationobjectsource", 1, bdoProcLevel3, 1)
            collProcUsesContainerFromProdEnum = m_oParent.oQueryMachine.GetSearchResult
            If Not collProcUsesContainerFromProdEnum Is Nothing Then
                bdoProcUsesContainerFromProd = collProcUsesContainerFromProdEnum.GetSingleNext
                Do While IsSomethingBDO(bdoProcUsesContainerFromProd)
                    ' The sequence number is read as item 1 of internalbalancingdata and converted
                    ' from string to number.
                    lSeqNumber = GetAttrib(bdoProcUsesContainerFromProd, "internalbalancingdata", 1, enumDataType.TYPE_NUMBER_FROM_STRING)
                    If lSeqNumber = oProcess.oProductVariant.lSequenceNumber Then
                        If oCDataMan.SaveIsPossible And _
                           oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                            bdoProcUsesContainerFromProd.Delete(1)
                        End If
                    End If
                    bdoProcUsesContainerFromProd = collProcUsesContainerFromProdEnum.GetSingleNext
                Loop
            End If

            ' Only in master-for-same-processes mode can a master process take planning data from
            ' a balanced identical process; in every other case planning is reset.
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning <> enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
                lResetMatPlanning(oProcess)
            Else
                If oProcess.bIsMasterProcessForMaterialPlanning Then
                    oProcess2 = oProcess.GetBalancedIdenticalProcess(Nothing)
                    If IsSomething(oProcess2) Then
                        oProcess.CopyMaterialPlanningData(oProcess2, True)
                    Else
                        lResetMatPlanning(oProcess)
                    End If
                Else
                    lResetMatPlanning(oProcess)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats passes over the process's material relations, restarting at the first one whenever
    ''' InitMaterialPlanning reports a change, and stops after a full pass with no change. With an
    ''' empty collection bChanged stays False and the loop ends after one pass.
    ''' </summary>
    Private Sub lResetMatPlanning(ByRef oProcess As CD_Process)
        Dim bChanged As Boolean
        Dim oMatRel As CD_MaterialRelation

        Do
            For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
                oMatRel.InitMaterialPlanning(bChanged)
                If bChanged Then
                    Exit For
                End If
            Next
        Loop Until Not bChanged
    End Sub

    ''' <summary>
    ''' Always returns True. Flags every material relation marked bRepositionAfterLoad that has a
    ''' container area, together with that area, for position recalculation.
    ''' </summary>
    Private Function lMarkContainerAreasForRecalc() As Boolean
        Dim oMatRel As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oProdVariant As CD_ProductVariant
        Dim i As Integer

        For Each oProdVariant In oCDAta.colProductVariant
            For Each oProcess In oProdVariant.collProcessGraph
                If oProcess.HasMaterial() Then
                    ' The material relation collection is indexed from 1 to Count.
                    For i = 1 To oProcess.oContainerBunch.collMaterialRelation.Count()
                        oMatRel = oProcess.oContainerBunch.collMaterialRelation(i)
                        ' Because And does not short-circuit, both conditions are always
                        ' evaluated.
                        If oMatRel.bRepositionAfterLoad And IsSomething(oMatRel.oContainerArea) Then
                            oMatRel.bNeedsRecalcOfPosition = True
                            oMatRel.oContainerArea.bNeedsRecalcOfPositions = True

                        End If
                    Next i
                End If
            Next oProcess
        Next oProdVariant

        Return True
    End Function
End Class
