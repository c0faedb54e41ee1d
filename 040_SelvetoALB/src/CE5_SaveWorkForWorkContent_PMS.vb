' Writes the process-to-workplace assignments of the current balancing to the server as relation
' objects, and saves each process's TSA along the way. SaveWorkForWorkContent either builds all
' relations from scratch (for a save-as or a new balancing) or compares the current data against
' the backup copy held by oCDataMan. Each assigned process gets two relations of the same reverse
' type, one from its station and one from its workplace's first worker. Both relations get
' identical attributes and a shared fresh GUID as pair id. The update path creates, deletes or
' rewrites relations depending on what changed since the backup, then removes relations and TSAs
' of processes no longer present. Each method pushes its name onto oCCallStack on entry and pops
' it before returning.
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib

Friend Class CE5_SaveWorkForWorkContent_PMS
    Inherits CE5_SaveWorkForWorkContent
    ''' <summary>
    ''' Passes all three collaborators straight to the base constructor, and the class declares no
    ''' state of its own.
    ''' </summary>
    Friend Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
        MyBase.New(client, save, tsaSave)
    End Sub
    ''' <summary>
    ''' A save-as or a new balancing goes through the create path. Only a regular save of an
    ''' existing balancing takes the update path, which compares against the backup. bSaveAs is
    ''' passed ByRef but only read.
    ''' </summary>
    Friend Overrides Function SaveWorkForWorkContent(ByRef bSaveAs As Boolean) As Boolean
        On Error GoTo ErrL1
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveWorkForWorkContent")
        Dim data As CD_Data
        If Not bSaveAs Then
            data = oCDataMan.GetDataBackup()
            If Not oCDAta.IsNewBalancing Then
                If (Not lSaveAPlatzBelegung_UpdateProcRels()) Then GoTo ErrL1
            Else
                If (Not lSaveAPlatzBelegung_CreateProcRels()) Then GoTo ErrL1
            End If
        Else
            If (Not lSaveAPlatzBelegung_CreateProcRels()) Then GoTo ErrL1
        End If
        SaveWorkForWorkContent = True
        oCCallStack.RemoveLast()
        Exit Function
' Reached both on a raised error and when a helper returns False. The report is made only when
' Err.Number is nonzero, and the result is False in either case.
ErrL1:
        If Err.Number Then
            Call gReportError("CE5_SaveWorkForWorkContent_FAL::SaveWorkForWorkContent", Err.Number, Err.Description, , vbCritical)
        End If
        SaveWorkForWorkContent = False
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Walks line, stations, workplaces, relation lists and process-workplace entries, creating the
    ''' station and worker relations for each entry's process and then saving its TSA. The first
    ''' failing create or save stops the walk, and the function returns False because it was never
    ''' set True.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_CreateProcRels() As Boolean
        On Error GoTo ErrL1
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateProcRels")
        Dim lStep As Short
        lStep = 20
        Dim cdStation As CD_Station
        Dim cdWorkplace As CD_Workplace
        Dim cdRelPWList As CD_RelPWList
        Dim cdProcessWorkplace As CDR_ProcessWorkplace
        Dim cdProcess As CD_Process

        With oCDAta.oLine
            For Each cdStation In .collStations
                For Each cdWorkplace In cdStation.collWorkPlace
                    For Each cdRelPWList In cdWorkplace.colRelRWList
                        For Each cdProcessWorkplace In cdRelPWList.colProcessWorkplace
                            cdProcess = cdProcessWorkplace.oProcess
                            If Not lSaveAPlatzBelegung_CreateRelation(cdProcess) Then GoTo ErrL1
                            ' Nothing as the second argument means there is no earlier TSA to
                            ' compare with, the same call the update path makes for processes
                            ' missing from the backup.
                            If Not TSASave.SaveTSA(cdProcess.oTSA, Nothing) Then GoTo ErrL1
                        Next
                    Next
                Next
            Next
        End With
        lSaveAPlatzBelegung_CreateProcRels = True
        lStep = 50
' Success falls through here too, and with Err.Number zero the True result stands.
ErrL1:
        If Err.Number Then
            Call gReportError("CE5_SaveWorkForWorkContent::lSaveAPlatzBelegung_CreateProcRels", Err.Number, Err.Description, , vbCritical)
            lSaveAPlatzBelegung_CreateProcRels = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Builds the relation pair for one process: station to process and first worker to process. It
    ''' then stores both on the process's server-side relation object and locks it.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_CreateRelation(ByRef oCDProcess As CD_Process) As Boolean
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_CreateRelation")
        On Error GoTo ErrL0
        Dim lStep As Short
        lStep = 100
        Dim bdoRelStationProc As DOProjectRoot
        Dim bdoRelWokingunitProc As DOProjectRoot
        Dim sErrLog As String
        Dim sShortPTName As String
        Dim sSortindexPTName As String
        Dim sMaxCarRelevantPTName As String
        Dim sRunningon_PlantPTName As String
        Dim Relation As CE5_ProcessWorkplaceRelation_PMS
        Dim bdoProcess As DOProjectRoot
        Dim bdoStation As DOProjectRoot
        Dim bdoWorkunit As DOProjectRoot

        sShortPTName = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "nameshort", "nameshort")
        sSortindexPTName = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "sortindex", "sortindex")
        sMaxCarRelevantPTName = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "albismaxcarrelevant", "albismaxcarrelevant")
        sRunningon_PlantPTName = oConfig.GetPTType(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "proc_runningon_plant")
        ' Appending only when absent keeps the name correct whichever form the configuration
        ' returns. For example, proc_runningon_plant becomes proc_runningon_plant_reverse, while
        ' proc_runningon_plant_reverse stays as it is.
        If InStr(sRunningon_PlantPTName, "_reverse") = 0 Then
            sRunningon_PlantPTName = sRunningon_PlantPTName & "_reverse"
        End If

        bdoProcess = Me.Client.oQueryMachine.GetObjectById(oCDProcess.sOIDReal)
        bdoStation = Me.Client.oQueryMachine.GetObjectById(oCDProcess.oWorkplace.oStation.sOIDReal)
        ' Only the first worker of the workplace is related. Item(1) assumes the workplace has at
        ' least one worker.
        bdoWorkunit = Me.Client.oQueryMachine.GetObjectById(oCDProcess.oWorkplace.collWorkers.Item(1).sOIDReal)
        '-------------------
        If bdoProcess Is Nothing Then Err.Raise(999, , "bdoProcess is Nothing")
        bdoRelStationProc = CE5_Save.AddChild(bdoStation, bdoProcess, sRunningon_PlantPTName)
        bdoRelWokingunitProc = CE5_Save.AddChild(bdoWorkunit, bdoProcess, sRunningon_PlantPTName)
        Dim sPairId As String
        ' One GUID is shared by both relations so they can be matched as a pair; it becomes the
        ' last field of internalbalancingdata.
        sPairId = System.Guid.NewGuid.ToString()
        If Not lSaveAplatzBelegungAttributes(bdoRelStationProc, oCDProcess, True, sPairId) Then GoTo ErrL0
        If Not lSaveAplatzBelegungAttributes(bdoRelWokingunitProc, oCDProcess, True, sPairId) Then GoTo ErrL0
        ' The update path later reads these two relation objects back through bdoRelStationProc
        ' and bdoRelWokingunitProc instead of looking them up again.
        Relation = oCDProcess.oWorkplaceRelation.oServerRepresentation
        Relation.SetRelations(bdoRelStationProc, bdoRelWokingunitProc)
        Me.Save.lSetAttribute(bdoStation, "coderulestring", "")
        Me.Save.lSetAttribute(bdoWorkunit, "coderulestring", "")
        lSaveAPlatzBelegung_CreateRelation = True
        lStep = 1000
        ' Because the result is already True here, an error raised while locking still reaches the
        ' handler and turns the result back to False.
        Relation.LockRelation()  ' do this as last step of file saving
ErrL0:
        ' The reported step is 100 for any failure before success and 1000 for a failure during
        ' locking.
        If Err.Number Then
            If lStep = 300 Then
                sErrLog = vbCrLf & gFPrint("Problems creating relation of type '%1'", sRunningon_PlantPTName)
                Call gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateRelation Step %1", lStep), Err.Number, Err.Description & sErrLog, , vbCritical)
            Else
                Call gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateRelation Step %1", lStep), Err.Number, Err.Description, , vbCritical)
            End If
            lSaveAPlatzBelegung_CreateRelation = False
        End If
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Writes the attribute set shared by both relations of a pair. bWriteOwnerErgoItem is True
    ''' only from CreateRelation, so ownerergoitem is written once at creation and left alone by
    ''' updates.
    ''' </summary>
    Private Function lSaveAplatzBelegungAttributes(ByRef bdoRelation As DOProjectRoot, ByRef oCDProcess As CD_Process, ByRef bWriteOwnerErgoItem As Boolean, ByVal sPairId As String) As Boolean
        Dim sInternalBalancingdataValue As String = ""
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::lSaveAplatzBelegungAttributes")
        On Error GoTo ErrL0
        Dim lStep As Integer
        Dim sValue As String
        Dim sAttName As String

        lStep = 10

        ' nameshort holds the start time and duration, each multiplied by 60, joined with "|". For
        ' example, a start of 1.5 and a duration of 0.25 give 90 and 15 before formatting.
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", gCDblToE5Str(oCDProcess.GetStartTime(False) * 60))
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", gCDblToE5Str(oCDProcess.dTime * 60))
        lStep = 20
        Call Me.Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "nameshort", "nameshort"), sInternalBalancingdataValue)
        lStep = 30
        ' sortindex is the process's position in its workplace's sequence, stored as a number
        ' converted from the string.
        Call Me.Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "sortindex", "sortindex"), oCDProcess.oWorkplace.GetSequenceNumber(oCDProcess), enumDataType.TYPE_NUMBER_FROM_STRING)
        lStep = 40

        If bWriteOwnerErgoItem Then
            Call Me.Save.lSetAttribute(bdoRelation, "ownerergoitem", Me.Client.oBDO_ManuConcept)
        End If
        lStep = 50
        Call Me.Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "albismaxcarrelevant", "albismaxcarrelevant"), oCDProcess.bMaxCar)
        lStep = 60
        ' The buffer is reset so that internalbalancingdata does not continue the nameshort
        ' string.
        sInternalBalancingdataValue = ""
        ' internalbalancingdata packs five fields in fixed order: variant sequence number,
        ' use-master flag, is-master flag, standard-process flag, pair GUID. CShort turns True
        ' into -1 and False into 0.
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", CStr(oCDProcess.oProductVariant.lSequenceNumber))
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", CStr(CShort(oCDProcess.bUseMasterProcessForMaterialPlanning)))
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", CStr(CShort(oCDProcess.bIsMasterProcessForMaterialPlanning)))
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", CStr(CShort(oCDProcess.bIsStandardProcess)))
        sInternalBalancingdataValue = oCMPASupport.gAddStringItem(sInternalBalancingdataValue, "|", sPairId)
        lStep = 70
        Call Me.Save.lSetAttribute(bdoRelation, "internalbalancingdata", sInternalBalancingdataValue, enumDataType.TYPE_NUMBER_FROM_STRING)
        Dim oLabel As CD_Label
        Dim sLabelValue As String
        Dim sLabelKey As String
        sLabelKey = "alblabels"
        ' A label named after the product variant's identifier is written only when this user
        ' session setting is exactly "1".
        sLabelValue = oCDataMan.oCE5_Client.oSDMSession.GetDataVB(sLabelKey, "albcreatelabels", SESSIONDATATYPE.SESSIONDATATYPE_User)
        If IsSomething(sLabelValue) Then
            If sLabelValue = "1" Then
                oLabel = CD_Label.CreateLabel(oCDProcess.oProductVariant.sIdentifier)
                If IsSomething(bdoRelation) Then bdoRelation.SetAttribute("labels", oLabel.Name)
            End If
        End If
        lStep = 80
        lSaveAplatzBelegungAttributes = True
ErrL0:
        ' Any nonzero error number is reported.
        If Err.Number Then
            Call gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::lSaveAplatzBelegungAttributes Step %1", lStep), Err.Number, Err.Description, , vbCritical)
            lSaveAplatzBelegungAttributes = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Looks up each current process's backup copy by product-variant OID and then process OID. A
    ''' process with no backup copy gets a relation if balanced. One newly assigned gets a relation,
    ''' and one whose station or first worker moved has its old relation deleted and a new one
    ''' created. One in the same place with changed values has its attributes rewritten, and one no
    ''' longer assigned has its relation deleted. A second pass then removes what disappeared.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_UpdateProcRels() As Boolean
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_UpdateProcRels")
        On Error GoTo ErrL12
        Dim cdProductVariant As CD_ProductVariant
        Dim cdProcess As CD_Process
        Dim cdPVBackup As CD_ProductVariant
        Dim cdProcBackup As CD_Process
        For Each cdProductVariant In oCDAta.colProductVariant
            For Each cdProcess In cdProductVariant.collProcessGraph
                cdPVBackup = Nothing
                cdProcBackup = Nothing
                ' wenn es schon eine Kopie dieser Prozessreferenz gibt, dann kann auch die Relation existieren
                cdPVBackup = oCDataMan.GetDataBackup().GetProductVariantFromsOID(cdProcess.oProductVariant.sOID)
                ' A variant missing from the backup leaves cdProcBackup as Nothing, so the process
                ' is handled as new.
                If IsSomething(cdPVBackup) Then
                    cdProcBackup = cdPVBackup.collProcessGraph.Item(cdProcess.sOID)
                End If
                If IsSomething(cdProcBackup) Then
                    If IsSomething(cdProcess.oWorkplace) Then
                        ' es gibt diese Relation
                        If cdProcBackup.oWorkplace Is Nothing Then
                            ' ... und es gibt sie nicht
                            Call lSaveAPlatzBelegung_CreateRelation(cdProcess)
                        Else
                            ' Only the first worker is compared, matching CreateRelation, which
                            ' relates only collWorkers.Item(1).
                            If (cdProcess.oWorkplace.oStation.sOID <> cdProcBackup.oWorkplace.oStation.sOID) Or _
                                cdProcess.oWorkplace.collWorkers.Item(1).sOID <> cdProcBackup.oWorkplace.collWorkers.Item(1).sOID Then
                                ' es gibt sie immernoch
                                Call lSaveAPlatzBelegung_DeleteRelation(cdProcBackup)
                                Call lSaveAPlatzBelegung_CreateRelation(cdProcess)
                            Else
                                ' auch Station und Arbeiten sind noch bei der Alten Relation,
                                ' nun verglechen, ob sich Wert der relation geändert hat
                                If cdProcess.GetStartTime <> cdProcBackup.GetStartTime OrElse _
                                      cdProcess.GetSeqInWP() <> cdProcBackup.GetSeqInWP OrElse _
                                      cdProcess.bMaxCar <> cdProcBackup.bMaxCar OrElse _
                                      oCDAta.oCSettings.lVialeVersion < 210 OrElse _
                                      cdProcess.bProcessTimeHasChanged OrElse _
                                      (cdProcess.bIsMasterProcessForMaterialPlanning <> cdProcBackup.bIsMasterProcessForMaterialPlanning) OrElse _
                                      (cdProcess.bUseMasterProcessForMaterialPlanning <> cdProcBackup.bUseMasterProcessForMaterialPlanning) OrElse _
                                      (oCDataMan.bNewPVSequenceNumber = True) Then
                                    ' ja, wert hat sich geändert, mit Server abgleichen
                                    With CType(cdProcess.oWorkplaceRelation.oServerRepresentation, CE5_ProcessWorkplaceRelation_PMS)
                                        ' Reached when any compared value differs. It is also
                                        ' reached unconditionally for settings versions below 210
                                        ' or when oCDataMan.bNewPVSequenceNumber is set, even if
                                        ' the process itself is unchanged.
                                        If .bdoRelStationProc Is Nothing Then
                                            'Try to restore relation. This may be a workaround, because there is no
                                            'proper backup of relations when savings fails because a server or client crashed.
                                            lSaveAPlatzBelegung_DeleteRelation(cdProcBackup)
                                            lSaveAPlatzBelegung_CreateRelation(cdProcess)
                                        End If
                                    End With
                                    ' A failed attribute rewrite jumps to the handler with no
                                    ' error set and ends the whole update with False.
                                    If Not lSaveAPlatzBelegung_UpdateRelation(cdProcess) Then GoTo ErrL12
                                End If
                            End If
                        End If
                    Else
                        ' es gibt keine Station oder keine Arbeiter = keine Relation
                        If IsSomething(cdProcBackup.oWorkplace) Then
                            ' obwohl es eine gibt, also löschen
                            Call lSaveAPlatzBelegung_DeleteRelation(cdProcBackup)
                        End If
                    End If
                Else
                    ' keine Kopie dieser Processreferenz gefunden, natürlich auch keine Relation
                    If cdProcess.IsBalanced Then
                        ' Es können Prozesse gelöscht werden, ihn TSAs dann übrigbleiben
                        ' deswegen diese TSAs hier nicht gleich anlegen.
                        Call lSaveAPlatzBelegung_CreateRelation(cdProcess)
                    End If
                End If
                ' The TSA is saved for every visited process whichever relation branch ran, using
                ' the backup TSA as the baseline when there is one.
                If cdProcBackup Is Nothing Then
                    ' hat keine Kopie dieses Prozesses gegeben
                    If Not TSASave.SaveTSA(cdProcess.oTSA, Nothing) Then GoTo ErrL12
                Else
                    ' hat schon Kopie gegeben (Update)
                    If Not TSASave.SaveTSA(cdProcess.oTSA, cdProcBackup.oTSA) Then GoTo ErrL12
                End If
            Next
        Next


        ' alle Prozesse die nicht mehr existieren (d.h. die stehen noch im Backup rahmen) löschen
        If oCDAta.IsNewBalancing = False Then
            ' The second pass runs over the backup, keyed by OID. A process counts as removed when
            ' its product variant, or the process within it, no longer appears in the current
            ' data.
            Dim cdDataBackup As CD_Data
            cdDataBackup = oCDataMan.GetDataBackup()
            Dim bDeleteThis As Boolean
            For Each cdPVBackup In cdDataBackup.colProductVariant
                For Each cdProcBackup In cdPVBackup.collProcessGraph
                    bDeleteThis = False
                    If (oCDAta.colProductVariant.IsItem(cdPVBackup.sOID)) Then
                        Dim cdPV As CD_ProductVariant
                        cdPV = oCDAta.colProductVariant.Item(cdPVBackup.sOID)
                        If (cdPV.collProcessGraph.IsItem(cdProcBackup.sOID)) Then
                            ' gibt es weiterhin
                        Else
                            ' Prozess wurde gelöscht
                            bDeleteThis = True
                        End If
                    Else
                        ' Produktvariante wurde gelöscht
                        bDeleteThis = True
                    End If
                    If bDeleteThis Then
                        ' A relation is deleted only for a process that was balanced and whose
                        ' relation exists on the server.
                        If cdProcBackup.IsBalanced AndAlso cdProcBackup.oWorkplaceRelation.oServerRepresentation.RelationExistsOnServer Then
                            Call lSaveAPlatzBelegung_DeleteRelation(cdProcBackup)
                        End If
                        ' A TSA whose real OID is still a temporary ID is skipped. The others are
                        ' deleted, with the backup TSA passed as both arguments.
                        If Not oCDataMan.IsTempID(cdProcBackup.oTSA.sOIDReal) Then
                            Call TSASave.DeleteTSA(cdProcBackup.oTSA, cdProcBackup.oTSA)
                        End If
                    End If
                Next
            Next
        End If

        ' Success pops the call stack and returns True here, so the lines below run only after a
        ' jump or an error.
        oCCallStack.RemoveLast()
        Return True
ErrL12:
        ' A jump from a failed TSA save or rewrite has no error set, so it falls to the last
        ' lines, which pop the stack and return the default False.
        If Err.Number Then
            Call gReportError("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_UpdateProcRels", Err.Number, Err.Description, , vbCritical)
            oCCallStack.RemoveLast()
            Return False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Delegates removal to the server-side relation object of the process passed in, normally the
    ''' backup copy, and reports True once that call returns.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_DeleteRelation(ByRef oCDProcess As CD_Process) As Boolean
        oCCallStack.Add("CE5_SaveWorkForWorkContent_PMS::lSaveAPlatzBelegung_DeleteRelation")
        Call oCDProcess.oWorkplaceRelation.oServerRepresentation.DeleteRelation()
        lSaveAPlatzBelegung_DeleteRelation = True
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Rewrites the attributes of an existing pair through the relation objects stored on the
    ''' server representation. Both get a fresh shared pair GUID, and ownerergoitem is left
    ''' untouched.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_UpdateRelation(ByVal oCDProcess As CD_Process) As Boolean
        oCCallStack.Add("CE5_SaveWorkForWorkContent_PMS::SaveAPlatzBelegung_UpdateRelation")
        On Error GoTo ErrL0
        Dim lStep As Integer
        Dim Relation As CE5_ProcessWorkplaceRelation_PMS
        Dim bdoRelStationProc As DOProjectRoot
        Dim bdoRelWokingunitProc As DOProjectRoot
        lStep = 10
        Relation = oCDProcess.oWorkplaceRelation.oServerRepresentation
        bdoRelStationProc = Relation.bdoRelStationProc
        bdoRelWokingunitProc = Relation.bdoRelWokingunitProc
        lStep = 20
        Dim sPairId As String
        sPairId = System.Guid.NewGuid.ToString()
        If Not lSaveAplatzBelegungAttributes(bdoRelStationProc, oCDProcess, False, sPairId) Then GoTo ErrL0
        If Not lSaveAplatzBelegungAttributes(bdoRelWokingunitProc, oCDProcess, False, sPairId) Then GoTo ErrL0
        lSaveAPlatzBelegung_UpdateRelation = True
' Only a nonzero Err.Number is reported. A jump after a helper returns False still leaves the
' result False.
ErrL0:
        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_SaveWorkForWorkContent_PMS::lSaveAPlatzBelegung_UpdateRelation Step %1", lStep), Err.Number, Err.Description, , vbCritical)
            lSaveAPlatzBelegung_UpdateRelation = False
        End If
        oCCallStack.RemoveLast()
    End Function
End Class
