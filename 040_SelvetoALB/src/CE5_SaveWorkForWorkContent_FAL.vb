' Writes the process-to-workplace assignments of a balancing to the server as relations with
' attributes, and saves each process's TSA through TSASave. SaveWorkForWorkContent chooses one of
' three paths: a comparison against the data manager's backup when one exists, a first-time
' creation of every relation when none exists, or a create-only pass for "save as". Every path
' goes through CreateRelation, UpdateRelation and DeleteRelation, and the first two write the
' relation attributes through lSaveAplatzBelegungAttributes. The methods push their name onto
' oCCallStack on entry and pop it when they finish, and the helpers with error handlers report
' failures through gReportError and return False instead of throwing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class CE5_SaveWorkForWorkContent_FAL
    Inherits CE5_SaveWorkForWorkContent

    Friend Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
        MyBase.New(client, save, tsaSave)
    End Sub

    'Speichern der Stationsbelegung
    '  bSaveAs - Bei "Speichern unter..." ist bSaveAs True, damit nur Rel. und Attribute
    '            angelegt werden, aber kein Löschen erfolgt.
    '  Der Rückgabewert ist True, wenn alles geklappt hat.
    Friend Overrides Function SaveWorkForWorkContent(ByRef bSaveAs As Boolean) As Boolean
        Dim oCDDataBackup As CD_Data

        On Error GoTo ErrorHandler
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveWorkForWorkContent")

        ' Outside save-as, the presence of a backup decides the path: with a backup the current
        ' data is compared against it, and without one every relation is created as on a first
        ' save.
        If Not bSaveAs Then
            oCDDataBackup = oCDataMan.GetDataBackup

            If IsSomething(oCDDataBackup) Then
                If Not lSaveAPlatzBelegung_UpdateProcRels() Then GoTo ErrorHandler
            Else
                If Not lSaveAPlatzBelegung_CreateProcRels() Then GoTo ErrorHandler
            End If
        Else
            If Not lSaveAPlatzBelegung_SaveAs() Then GoTo ErrorHandler
        End If

        SaveWorkForWorkContent = True

        oCCallStack.RemoveLast()
        Exit Function
' Helpers report their own errors and return False, so they reach this label with Err.Number at 0
' and are not reported a second time. Only errors raised in this method itself, such as from
' GetDataBackup, are reported here, and the result is False either way.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CE5_SaveWorkForWorkContent_FAL::SaveWorkForWorkContent", Err.Number, Err.Description, False, 16, "")
        End If
        SaveWorkForWorkContent = False
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Compares the current data with the backup in two passes. The first pass walks every current
    ''' process, creates, updates or deletes its workplace relation, and saves its TSA. The second
    ''' pass is skipped for a new balancing and deletes the relations and TSAs of backup processes
    ''' that no longer exist.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_UpdateProcRels() As Boolean
        Dim oCDPVar As CD_ProductVariant
        Dim oCDProc As CD_Process
        Dim _oCDPVar As CD_ProductVariant
        Dim _oCDProc As CD_Process
        Dim oCDDataBackup As CD_Data
        Dim oCDPVarTemp As CD_ProductVariant
        Dim oCDProcTemp As CD_Process
        Dim bIsNew As Boolean
        Dim oCDPVarCurrent As CD_ProductVariant

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_UpdateProcRels")
        On Error GoTo ErrorHandler

        'Löschen bzw. Anlegen von ProzeßBeziehungen
        For Each oCDPVar In oCDAta.colProductVariant
            For Each oCDProc In oCDPVar.collProcessGraph
                ' Both are reset on every iteration so that a failed lookup does not leave the
                ' previous process's backup in place. The TSA save at the end of the loop relies
                ' on _oCDProc being Nothing when there is no backup.
                _oCDPVar = Nothing
                _oCDProc = Nothing

                ' The backup variant is looked up by the OID of the process's own variant, and the
                ' backup process by the same process OID inside that variant.
                _oCDPVar = oCDataMan.GetDataBackup().GetProductVariantFromsOID(oCDProc.oProductVariant.sOID)
                If IsSomething(_oCDPVar) Then
                    _oCDProc = _oCDPVar.collProcessGraph.Item(oCDProc.sOID)
                End If

                If IsSomething(_oCDProc) Then 'Backup vorhanden
                    If IsSomething(oCDProc.oWorkplace) Then 'Platz der Station zugewiesen
                        ' A new relation is needed when the backup had no workplace, when the
                        ' workplace OID differs, or when the current relation is missing on the
                        ' server. OrElse short-circuits, so sOID is never read from a missing
                        ' backup workplace.
                        If _oCDProc.oWorkplace Is Nothing OrElse oCDProc.oWorkplace.sOID() <> _oCDProc.oWorkplace.sOID() OrElse Not oCDProc.oWorkplaceRelation.oServerRepresentation.RelationExistsOnServer() Then
                            ' The old relation is deleted only if the backup process was balanced,
                            ' its relation exists on the server, and its station is not in
                            ' collDeletedStations. The result of DeleteRelation is not checked.
                            If _oCDProc.IsBalanced Then
                                If _oCDProc.oWorkplaceRelation.oServerRepresentation.RelationExistsOnServer Then
                                    If Not oCDAta.oLine.collDeletedStations.IsItem(_oCDProc.oWorkplace.oStation.sOID) Then
                                        Call lSaveAPlatzBelegung_DeleteRelation(_oCDProc)
                                    End If
                                End If
                            End If
                            If Not lSaveAPlatzBelegung_CreateRelation(oCDProc) Then GoTo ErrorHandler
                        Else
                            'Sind irgendwelche Attribute der Rel. geändert worden?
                            If oCDProc.GetStartTime(False) <> _oCDProc.GetStartTime(False) OrElse _
                                oCDProc.GetSeqInWP() <> _oCDProc.GetSeqInWP() OrElse _
                                oCDProc.bMaxCar <> _oCDProc.bMaxCar OrElse oCDAta.oCSettings.lVialeVersion < 210 OrElse _
                                oCDProc.bProcessTimeHasChanged OrElse _
                                oCDProc.bIsMasterProcessForMaterialPlanning <> _oCDProc.bIsMasterProcessForMaterialPlanning OrElse _
                                oCDProc.bUseMasterProcessForMaterialPlanning <> _oCDProc.bUseMasterProcessForMaterialPlanning OrElse _
                                oCDataMan.bNewPVSequenceNumber Then

                                If Not lSaveAPlatzBelegung_UpdateRelation(oCDProc) Then GoTo ErrorHandler
                            End If
                        End If

                    Else
                        'Kein Platz der Station zugewiesen
                        If IsSomething(_oCDProc.oWorkplace) Then
                            Call lSaveAPlatzBelegung_DeleteRelation(_oCDProc)
                        End If
                    End If
                Else
                    'Kein Backup vorhanden
                    If oCDProc.IsBalanced Then
                        If Not lSaveAPlatzBelegung_CreateRelation(oCDProc) Then GoTo ErrorHandler
                    End If
                End If

                ' Without a backup process the TSA is saved against Nothing; otherwise the backup
                ' TSA is passed along with the current one.
                If _oCDProc Is Nothing Then
                    If Not TSASave.SaveTSA(oCDProc.oTSA, Nothing) Then GoTo ErrorHandler
                Else
                    If Not TSASave.SaveTSA(oCDProc.oTSA, _oCDProc.oTSA) Then GoTo ErrorHandler
                End If
            Next
        Next

        ' In the second pass, bIsNew is set when a backup process is absent from the current data,
        ' either because its variant is gone or because the variant no longer holds that process
        ' OID. Such a process has its server relation deleted, and its TSA too unless that TSA has
        ' a temporary ID.
        If Not oCDAta.IsNewBalancing Then
            'Löschen bzw. Anlegen von ProzeßBeziehungen
            oCDDataBackup = oCDataMan.GetDataBackup()
            For Each oCDPVarTemp In oCDDataBackup.colProductVariant
                For Each oCDProcTemp In oCDPVarTemp.collProcessGraph
                    bIsNew = False

                    If oCDAta.colProductVariant.IsItem(oCDPVarTemp.sOID) Then
                        oCDPVarCurrent = oCDAta.colProductVariant.Item(oCDPVarTemp.sOID)
                        If Not oCDPVarCurrent.collProcessGraph.IsItem(oCDProcTemp.sOID) Then
                            bIsNew = True
                        End If
                    Else
                        bIsNew = True
                    End If

                    If bIsNew Then
                        If oCDProcTemp.IsBalanced AndAlso oCDProcTemp.oWorkplaceRelation.oServerRepresentation.RelationExistsOnServer() Then
                            Call lSaveAPlatzBelegung_DeleteRelation(oCDProcTemp)
                        End If
                        If Not oCDataMan.IsTempID(oCDProcTemp.oTSA.sOIDReal()) Then
                            Call TSASave.DeleteTSA(oCDProcTemp.oTSA, oCDProcTemp.oTSA)
                        End If
                    End If
                Next
            Next
        End If

        lSaveAPlatzBelegung_UpdateProcRels = True
        oCCallStack.RemoveLast()
        Exit Function
' Reaching this label through GoTo after a helper returned False leaves Err.Number at 0. Nothing
' is reported then, and the function returns its default False.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_UpdateProcRels", Err.Number, Err.Description, False, 16, "")
            oCCallStack.RemoveLast()
            Return False
        End If
        oCCallStack.RemoveLast()
    End Function

    'Legt erstmalig die Prozeßbeziehungen an
    Private Function lSaveAPlatzBelegung_CreateProcRels() As Boolean
        Dim oCDWP As CD_Workplace
        Dim lWPStation As Short
        On Error GoTo ErrorHandler
        Dim oCDStation As CD_Station
        Dim oRelPWList As CD_RelPWList
        Dim oProcWP As CDR_ProcessWorkplace

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateProcRels")
        Dim oCDProcess As CD_Process

        lWPStation = 20
        ' Walks the stations, their workplaces, each workplace's colRelRWList and its
        ' process-workplace entries, creating a relation and saving the TSA against Nothing for
        ' each process. A workplace with a temporary ID raises error 9999, which the handler
        ' reports and turns into False.
        For Each oCDStation In oCDAta.oLine.collStations
            For Each oCDWP In oCDStation.collWorkPlace
                If Not oCDataMan.IsTempID(oCDWP.sOIDReal()) Then
                    For Each oRelPWList In oCDWP.colRelRWList
                        For Each oProcWP In oRelPWList.colProcessWorkplace
                            oCDProcess = oProcWP.oProcess
                            If Not lSaveAPlatzBelegung_CreateRelation(oCDProcess) Then GoTo ErrorHandler
                            If Not TSASave.SaveTSA(oCDProcess.oTSA, Nothing) Then GoTo ErrorHandler
                        Next oProcWP
                    Next oRelPWList
                Else
                    Err.Raise(9999, "CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung", TT("TempOID found during saving"))
                End If
            Next oCDWP
        Next oCDStation

        lSaveAPlatzBelegung_CreateProcRels = True
        lWPStation = 50

' On success, execution falls through to this label with Err.Number at 0, so the True set above is
' kept.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CE5_SaveWorkForWorkContent::lSaveAPlatzBelegung_CreateProcRels", Err.Number, Err.Description, False, 16, "")
            lSaveAPlatzBelegung_CreateProcRels = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Performs the same walk as CreateProcRels, but the temporary-ID check sits inside the
    ''' colRelRWList loop. As a result, a temporary-ID workplace without any list entries raises
    ''' nothing.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_SaveAs() As Boolean
        Dim oCDWP As CD_Workplace
        On Error GoTo ErrorHandler
        Dim oCDStation As CD_Station
        Dim oRelPWList As CD_RelPWList
        Dim oProcWP As CDR_ProcessWorkplace

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_SaveAs")
        Dim oCDProcess As CD_Process

        For Each oCDStation In oCDAta.oLine.collStations
            For Each oCDWP In oCDStation.collWorkPlace
                For Each oRelPWList In oCDWP.colRelRWList
                    If Not oCDataMan.IsTempID(oCDWP.sOIDReal()) Then
                        For Each oProcWP In oRelPWList.colProcessWorkplace
                            oCDProcess = oProcWP.oProcess
                            If Not lSaveAPlatzBelegung_CreateRelation(oCDProcess) Then GoTo ErrorHandler
                            If Not TSASave.SaveTSA(oCDProcess.oTSA, Nothing) Then GoTo ErrorHandler
                        Next oProcWP
                    Else
                        Err.Raise(9999, "CE5_SaveWorkForWorkContentFAL::lSaveAPlatzBelegung", TT("TempOID found during saving"))
                    End If
                Next oRelPWList
            Next oCDWP
        Next oCDStation

        lSaveAPlatzBelegung_SaveAs = True

ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_SaveAs", Err.Number, Err.Description, False, 16, "")
            lSaveAPlatzBelegung_SaveAs = False
        End If
        oCCallStack.RemoveLast()
    End Function

    Private Function lSaveAPlatzBelegung_DeleteRelation(ByRef oCDProcess As CD_Process) As Boolean
        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_DeleteRelation")

        ' There is no error handler here, so an error from DeleteRelation propagates to the
        ' caller's On Error handler.
        oCDProcess.oWorkplaceRelation.oServerRepresentation.DeleteRelation()

        lSaveAPlatzBelegung_DeleteRelation = True
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Creates the server relation for the process's current workplace, writes its attributes
    ''' including ownerergoitem, stores it on the process's server representation, and write-locks
    ''' it. lCCheckPoint records the last step reached so that the error report names that step.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_CreateRelation(ByRef oCDProcess As CD_Process) As Boolean
        Dim bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim lCCheckPoint As Short
        Dim sRelType As String
        Dim oCE5Relation As CE5_ProcessWorkplaceRelation_FAL

        Dim sMsg As String
        Dim sAttNameShortName As String
        Dim sAttNameSort As String
        Dim sAttNameMaxCar As String

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_CreateRelation")
        On Error GoTo ErrorHandler

        lCCheckPoint = 100
        sAttNameShortName = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "nameshort", "nameshort")
        sAttNameSort = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "sortindex", "sortindex")
        sAttNameMaxCar = oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "albismaxcarrelevant", "albismaxcarrelevant")

        sRelType = oConfig.GetPTType(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "proc_runningon_plant")

        ' Forces the relation type into its reverse form: a configured type T becomes T_reverse,
        ' while a type that already contains "_reverse" is left unchanged.
        If InStr(sRelType, "_reverse") = 0 Then
            sRelType = sRelType & "_reverse"
        End If

        lCCheckPoint = 200
        'hole Prozeß / Platz       bdoProcess, bdoWorkplace
        bdoProcess = DirectCast(Client.oQueryMachine.GetObjectById(oCDProcess.sOIDReal), ERGOPLANDOIMPLLib.DOProjectRoot)
        bdoWorkplace = DirectCast(Client.oQueryMachine.GetObjectById(oCDProcess.oWorkplace.sOIDReal()), ERGOPLANDOIMPLLib.DOProjectRoot)

        lCCheckPoint = 250
        If bdoProcess Is Nothing Then
            Err.Raise(999, , "bdoProcess is Nothing")
        End If

        'lege Beziehung an
        lCCheckPoint = 300
        ' Step 300 is the only step whose error report also includes the relation type.
        bdoRelation = CE5_Save.AddChild(bdoWorkplace, bdoProcess, sRelType)

        lCCheckPoint = 400
        If Not lSaveAplatzBelegungAttributes(bdoRelation, oCDProcess, True) Then GoTo ErrorHandler

        'sichiere existenz Pointer Rel.
        lCCheckPoint = 700
        ' The DirectCast requires the server representation to be a
        ' CE5_ProcessWorkplaceRelation_FAL, and any other type raises an error reported as step
        ' 700. The stored bdoRelation is the object that UpdateRelation reads later.
        oCE5Relation = DirectCast(oCDProcess.oWorkplaceRelation.oServerRepresentation, CE5_ProcessWorkplaceRelation_FAL)
        oCE5Relation.bdoRelation = bdoRelation

        lCCheckPoint = 800
        Save.lSetAttribute(bdoWorkplace, "coderulestring", "", enumDataType.TYPE_ANY)

        lCCheckPoint = 900
        lSaveAPlatzBelegung_CreateRelation = True

        lCCheckPoint = 1000
        ' The lock result does not change the return value, which is already True at this point.
        If Client.LockObject(bdoRelation, EPIPDCLIENTLib.EPLockMode.EPLockModeWrite, True) Then
        End If

ErrorHandler:
        If Err.Number <> 0 Then
            If lCCheckPoint = 300 Then
                sMsg = vbCrLf & gFPrint("Problems creating relation of type '%1'", sRelType)
                gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateRelation Step %1", lCCheckPoint), Err.Number, Err.Description & sMsg, False, 16, "")
            Else
                gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_CreateRelation Step %1", lCCheckPoint), Err.Number, Err.Description, False, 16, "")
            End If
            lSaveAPlatzBelegung_CreateRelation = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Rewrites the attributes on the relation stored in the server representation's bdoRelation.
    ''' False is passed for bWriteOwnerErgoItem, so ownerergoitem is written only when a relation is
    ''' created.
    ''' </summary>
    Private Function lSaveAPlatzBelegung_UpdateRelation(ByVal oCDProcess As CD_Process) As Boolean
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim lCCheckPoint As Integer
        Dim oCE5Relation As CE5_ProcessWorkplaceRelation_FAL

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::SaveAPlatzBelegung_UpdateRelation")
        On Error GoTo ErrorHandler

        'hole Relation
        lCCheckPoint = 10
        oCE5Relation = DirectCast(oCDProcess.oWorkplaceRelation.oServerRepresentation, CE5_ProcessWorkplaceRelation_FAL)
        bdoRelation = oCE5Relation.bdoRelation

        lCCheckPoint = 20
        If Not lSaveAplatzBelegungAttributes(bdoRelation, oCDProcess, False) Then GoTo ErrorHandler

        'alles im griff
        lSaveAPlatzBelegung_UpdateRelation = True

ErrorHandler:
        If Err.Number <> 0 Then
            gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::lSaveAPlatzBelegung_UpdateRelation Step %1", lCCheckPoint), Err.Number, Err.Description, False, 16, "")
            lSaveAPlatzBelegung_UpdateRelation = False
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Writes the relation's attributes, looking up the configured names for nameshort, sortindex
    ''' and albismaxcarrelevant under PT_PROC_RUNNINGON_PLANT.
    ''' </summary>
    Private Function lSaveAplatzBelegungAttributes(ByRef bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oCDProcess As CD_Process, ByRef bWriteOwnerErgoItem As Boolean) As Boolean

        Dim sAttNames As String
        Dim sAttVals As String = ""
        Dim lCCheckPoint As Integer
        Dim oLabel As CD_Label
        Dim sValDummy As String

        oCCallStack.Add("CE5_SaveWorkForWorkContent_FAL::lSaveAplatzBelegungAttributes")
        On Error GoTo ErrorHandler

        lCCheckPoint = 10
        'Attribute der Relation setzen
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", gCDblToE5Str(oCDProcess.GetStartTime(False) * 60))
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", gCDblToE5Str(oCDProcess.dTime * 60))

        lCCheckPoint = 20
        Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "nameshort", "nameshort"), sAttVals, enumDataType.TYPE_ANY)

        lCCheckPoint = 30
        ' The sort index is the workplace's sequence number for this process, so oWorkplace must
        ' be set by the time this runs.
        Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "sortindex", "sortindex"), oCDProcess.oWorkplace.GetSequenceNumber(oCDProcess), enumDataType.TYPE_NUMBER_FROM_STRING)

        lCCheckPoint = 40
        If bWriteOwnerErgoItem Then
            Save.lSetAttribute(bdoRelation, "ownerergoitem", Client.oBDO_ManuConcept, enumDataType.TYPE_ANY)
        End If

        lCCheckPoint = 50
        Save.lSetAttribute(bdoRelation, oConfig.GetAttName(enumConfiguration.PT_PROC_RUNNINGON_PLANT, "albismaxcarrelevant", "albismaxcarrelevant"), oCDProcess.bMaxCar, enumDataType.TYPE_ANY)

        lCCheckPoint = 60
        ' internalbalancingdata holds the variant sequence number followed by three flags. CShort
        ' turns True into -1 and False into 0, so a standard process that neither uses nor is a
        ' master process adds 0, 0 and -1.
        sAttVals = ""
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", oCDProcess.oProductVariant.lSequenceNumber)
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", CShort(oCDProcess.bUseMasterProcessForMaterialPlanning))
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", CShort(oCDProcess.bIsMasterProcessForMaterialPlanning))
        sAttVals = oCMPASupport.gAddStringItem(sAttVals, "|", CShort(oCDProcess.bIsStandardProcess))
        lCCheckPoint = 70
        Save.lSetAttribute(bdoRelation, "internalbalancingdata", sAttVals, enumDataType.TYPE_NUMBER_FROM_STRING)

        sAttNames = "alblabels"
        ' Labels are written only when the session data entry albcreatelabels under alblabels
        ' reads "1". The label is created from the variant's identifier, and its name is set as
        ' the labels attribute.
        sValDummy = CStr(oCDataMan.oCE5_Client.oSDMSession.GetDataVB(sAttNames, "albcreatelabels", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONDATATYPE_S))
        If IsSomething(sValDummy) Then
            If sValDummy = "1" Then
                oLabel = CD_Label.CreateLabel(oCDProcess.oProductVariant.sIdentifier)
                If IsSomething(bdoRelation) Then
                    Call bdoRelation.SetAttribute("labels", oLabel.Name)
                End If
            End If
        End If

        lCCheckPoint = 80
        lSaveAplatzBelegungAttributes = True

ErrorHandler:
        If Err.Number <> 0 Then
            gReportError(gFPrint("CE5_SaveWorkForWorkContent_FAL::lSaveAplatzBelegungAttributes Step %1", lCCheckPoint), Err.Number, Err.Description, False, 16, "")
            lSaveAplatzBelegungAttributes = False
        End If
        oCCallStack.RemoveLast()
    End Function
End Class
