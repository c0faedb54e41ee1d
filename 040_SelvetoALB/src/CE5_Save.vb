Imports ERGOPLANDOIMPLLib
Imports Selveto.ALB.modMain.enumSide

''' <summary>
''' Keeps no save data of its own beyond the helper references below. The data to write comes from
''' the globals oCDAta (the current balancing) and oCDataMan (the backup copy and the temp-ID
''' tests). Configured type and attribute names come from oConfig, and every server object is
''' reached through m_oParent.oQueryMachine. Whether an object is created, updated or deleted is
''' decided by comparing oCDAta with the backup and by whether its OID is a temporary one.
''' </summary>
Friend Class CE5_Save
    Implements I_Save

    'electronic reference to our parent class CE5_Client
    Private m_oParent As CE5_Client
    'Reference to the CE5_ProductVariant module
    Private m_SaveProductVariant As CE5_ProductVariant
    'Reference to the CE5_TSA module
    Private m_TSASave As C_TSASave = Nothing
    'Reference to class collecting all the work concerning the stations
    Private m_oSaveStations As CE5_SaveStations
    'Reference to class collecting all the work concerning the workforworkcontent
    Private m_oSaveWorkFWC As CE5_SaveWorkForWorkContent
    'Reference to class collecting all the work concerning the materialarea
    Private m_oSaveMatAreas As CE5_SaveMaterialArea
    'Workers used in the project
    Dim m_collBDOWorkers As New Collection

    ''' <summary>
    ''' Selects the branch of lSaveShelfRelationsForLayout. SR_CREATE is used for a shelf relation
    ''' that is new, SR_UPDATE for one that also exists on the backup shelf, and SR_DELETE for one
    ''' that only the backup shelf still has.
    ''' </summary>
    Friend Enum enumSaveRelationForLayoutOption
        SR_CREATE = 1
        SR_UPDATE = 2
        SR_DELETE = 3
    End Enum

    Public Property oParent() As CE5_Client
        Get
            oParent = m_oParent
        End Get
        Set(ByVal Value As CE5_Client)
            m_oParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the same material-area saver that lSaveShelfRelationsForLayout uses for the graphic
    ''' relations of parts placed on shelves.
    ''' </summary>
    Public ReadOnly Property SaveMatAreas() As CE5_SaveMaterialArea
        Get
            SaveMatAreas = m_oSaveMatAreas
        End Get
    End Property

    ''' <summary>
    ''' The TSA module is created before the two factories run, because both factories receive
    ''' m_TSASave; in the other order they would receive Nothing. The material-area saver is built
    ''' last and gets no TSA reference. ByRef on oParent has no effect here, since the parameter is
    ''' never reassigned.
    ''' </summary>
    Public Sub New(ByRef oParent As CE5_Client, ByVal oProductVariant As CE5_ProductVariant)
        m_SaveProductVariant = oProductVariant
        m_oParent = oParent
        EquipMeWithTSASaveModule(oParent)
        m_oSaveStations = CE5_SaveStationsFactory.CreateSaveStations(oParent, Me, m_TSASave)
        m_oSaveWorkFWC = CE5_SaveWorkForWorkContentFactory.CreateSaveWorkForWorkContent(oParent, Me, m_TSASave)
        m_oSaveMatAreas = New CE5_SaveMaterialArea(oParent, Me)
    End Sub

    ''' <summary>
    ''' Keeps the current module unless it is missing or its IsCorrectType reports False. Only then
    ''' does CE5_TSAPersistencyFactory build a new one for this parent and this saver. Calling it
    ''' twice in a row with an unchanged module of the correct type does nothing the second time.
    ''' </summary>
    Public Sub EquipMeWithTSASaveModule(ByVal oParent As CE5_Client)
        Dim bNeedToCreateNewObject As Boolean = False
        If m_TSASave Is Nothing Then
            bNeedToCreateNewObject = True
        Else
            If Not m_TSASave.IsCorrectType Then bNeedToCreateNewObject = True
        End If
        If bNeedToCreateNewObject Then
            m_TSASave = CE5_TSAPersistencyFactory.CreateTSASave(oParent, Me)
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the module check and hands the resulting reference, new or unchanged, to both helper
    ''' savers, so all three write through the same TSA module. PrepareForSave calls it as its last
    ''' step, after CheckForSavingTSAs may have changed oGlobalSettings.eTsaOption.
    ''' </summary>
    Private Function UpdateCurrentTSASaveModule() As Boolean
        EquipMeWithTSASaveModule(oParent)
        m_oSaveStations.UpdateCurrentTSASafeReference(m_TSASave)
        m_oSaveWorkFWC.UpdateCurrentTSASafeReference(m_TSASave)
    End Function

    ''' <summary>
    ''' True only while the parent's connection status is SS_SAVE_AS. Several methods declare a
    ''' parameter with the same name, which hides this function inside them; there the parameter
    ''' value counts, not the status.
    ''' </summary>
    Friend Function bSaveAs() As Boolean
        If m_oParent.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            bSaveAs = True
        Else
            bSaveAs = False
        End If
    End Function

    ''' <summary>
    ''' Non-throwing wrapper around lSetAttributeEx for callers that test a flag. Every exception is
    ''' shown to the user here and turns into False, so the caller only decides whether to go on. A
    ''' ProblemException goes to gReportProblem, the lock case gets a message box naming the object,
    ''' and anything else goes to gReportErrorEx.
    ''' </summary>
    Friend Function lSetAttribute(ByRef oObject As DOProjectRoot, ByVal sAttrib As String, ByVal vValue As Object, Optional ByRef eType As enumDataType = enumDataType.TYPE_ANY) As Boolean
        Try
            lSetAttributeEx(oObject, sAttrib, vValue, eType)
            Return True

        Catch pe As ProblemException
            gReportProblem(pe)
            Return False
        Catch ex As Exception
            ' Recognises the lock case by its text. It compares with the same TT(...) literal that
            ' lSetAttributeEx puts into its ApplicationException for the lock error number. The
            ' two literals must stay identical; otherwise a locked object falls through to
            ' gReportErrorEx.
            If ex.Message = TT("Could not write information to ALB Dummy partbins because the object is locked.") Then
                Dim sError As String = String.Format(TT("Could not write information to '{0}' because the object is locked."), oObject.GetAttribute("name"))
                MessageBox.Show(oCApp.frmmain, sError, TT("Error during save"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                gReportErrorEx(ex)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Throwing variant: it writes nothing when oObject is not set, otherwise it writes vValue and
    ''' converts any failure into a typed exception. Only TYPE_NUMBER_FROM_STRING changes the value
    ''' before writing. Every other eType, including the default TYPE_ANY, passes vValue through
    ''' unchanged.
    ''' </summary>
    Friend Sub lSetAttributeEx(ByRef oObject As DOProjectRoot, ByVal sAttrib As String, ByVal vValue As Object, Optional ByRef eType As enumDataType = enumDataType.TYPE_ANY)
        Try
            If IsSomething(oObject) Then
                Select Case eType
                    Case enumDataType.TYPE_NUMBER_FROM_STRING
                        ' Makes decimal text independent of the user's culture by replacing the
                        ' culture's decimal separator with a dot, everywhere in the string.
                        ' Example: under a culture whose separator is a comma, the value 12.5
                        ' becomes "12,5" through CStr and is written as "12.5". Under a culture
                        ' that already uses a dot, nothing changes.
                        Dim sNumberString As String = Replace(CStr(vValue), System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        oObject.SetAttribute(sAttrib, sNumberString)
                    Case Else
                        oObject.SetAttribute(sAttrib, vValue)
                End Select
            End If

        Catch ex As Exception
            ' A Catch block in Visual Basic also fills the Err object, so the COM error number of
            ' the failed SetAttribute is read from Err.Number. One number becomes a
            ' ConfigurationProblemException naming the object, its table and the attribute.
            ' Another becomes the lock ApplicationException that lSetAttribute recognises by its
            ' message. Any other number ends as a generic ApplicationException carrying
            ' Err.Description.
            If Err.Number = -2147220642 Then
                Dim sDescription As String = TT("Attribute was not configured. Please configure this attribute!")
                Dim sObjName As String = String.Format("CE5_Save::lSetAttribute({0} {1}::{2})", oObject.GetAttribute("name"), oObject.GetAttribute("tablename"), sAttrib)
                Throw New ConfigurationProblemException(sDescription, sObjName, Nothing)
            ElseIf Err.Number = -2147220400 Then
                Dim sDescription As String = String.Format(TT("Could not write information to ALB Dummy partbins because the object is locked."))
                Throw New ApplicationException(sDescription, ex)
            End If
            Dim sDesc As String = String.Format("CE5_Save::lSetAttribute({0}::{1}); Description: {2}", oObject.GetAttribute("name"), sAttrib, Err.Description)
            Throw New ApplicationException(sDesc, ex)
        End Try
    End Sub


    '------------------------------------------------------------------------------------------------------------------
    '- Summary      : Those things need to be done before the saving process starts; no connection to the E5 Server
    '- Parameters   : -
    '- Return       : TRUE - preparation successful
    '------------------------------------------------------------------------------------------------------------------
    Friend Function PrepareForSave() As Boolean
        ' Pushes this method onto the global call stack. Every way out, including the early exit
        ' and the error handler, passes through L_Exit, where the entry is removed again. On Error
        ' sends any failure to ErrorHandler, which reports it and returns False.
        Dim oCCS As C_CallStackColl = oCCallStack
        Dim sFuncName As String = "CE5_Save::PrepareForSave"
        oCCS.Add(sFuncName)
        On Error GoTo ErrorHandler

        Dim oMatRelation As CD_MaterialRelation 'material relation
        Dim oMatRelationMaster As CD_MaterialRelation
        Dim lStep As Short 'Current step in the procedure
        Dim bModified As Boolean

        ' Only its side effect is used here. It may set oGlobalSettings.eTsaOption, which
        ' SaveProjectData later turns into the stored viale_version. That option is settled before
        ' UpdateCurrentTSASaveModule runs at the end of this method.
        CheckForSavingTSAs()

        '-----------------------------------------------------------------------------------------------------
        ' The creation of the new balancing is a special case, as it involves the creation of a real graph
        ' whereas modifying involves reading a virtual graph and transforming it into a real one, AFTER all
        ' the deletions have been done.
        '-----------------------------------------------------------------------------------------------------
        If oCDAta.IsNewBalancing Then  'Save as or current balancing saved for the first time
            'The next lines assume a coordinate system in standard form, right -> up is the positive direction

            If oCDAta.oLine.pGeometry.CreateRealCoordinates() = False Then
                ' If the line's real coordinates cannot be built, the method returns False before
                ' touching stations or material relations. By then only the TSA decision above has
                ' taken effect.
                PrepareForSave = False
                GoTo L_Exit
            End If

            ' First create the list of workplaces to persist with all ergositemslot attributes that match.
            For Each oMatRelation In oCDAta.colMaterialRelations
                ' AndAlso keeps oContainerBunch from being read when it is Nothing. Only
                ' containers whose process is balanced refresh their graphic info here.
                If oMatRelation.bIsContainer AndAlso (Not oMatRelation.oContainerBunch Is Nothing) Then
                    If oMatRelation.oContainerBunch.oProcess.IsBalanced Then
                        oMatRelation.UpdateGraphicInfo()
                    End If
                End If

                ' The station sequence number of a relation takes the first match. That is its own
                ' container area's station, else the station of the area behind its outside
                ' corner, else, for a balanced process, the same lookup on its master relation.
                ' Example: an unplaced relation whose master sits in an area of the station with
                ' sequence 3 gets 3. If the master is missing or also unplaced, the old number
                ' stays.
                If IsSomething(oMatRelation.oContainerArea) Then
                    oMatRelation.lStationSequenceNumber = oMatRelation.oContainerArea.oStation.GetSequenceNumber
                ElseIf IsSomething(oMatRelation.oOutsideCorner) Then
                    oMatRelation.lStationSequenceNumber = oMatRelation.oOutsideCorner.oContainerArea.oStation.GetSequenceNumber
                Else
                    If oMatRelation.oMaterial.oProcess.IsBalanced Then
                        oMatRelationMaster = oCDAta.GetObjFromOID(oMatRelation.sMasterMatRelationOID)
                        If Not oMatRelationMaster Is Nothing Then
                            If Not oMatRelationMaster.oContainerArea Is Nothing Then
                                oMatRelation.lStationSequenceNumber = oMatRelationMaster.oContainerArea.oStation.GetSequenceNumber
                            ElseIf Not oMatRelationMaster.oOutsideCorner Is Nothing Then
                                oMatRelation.lStationSequenceNumber = oMatRelationMaster.oOutsideCorner.oContainerArea.oStation.GetSequenceNumber
                            End If
                        End If
                    End If
                End If
            Next


            ' Locked areas on the left and the right container area refresh their father
            ' relations' graphic info before the station's position and real coordinates are
            ' computed below.
            For Each oStation As CD_Station In oCDAta.oLine.collStations
                For Each oLockedArea As CD_LockedArea In oStation.oContainerArea(S_LEFT).collLockedAreas
                    oLockedArea.oFatherMatRel.UpdateGraphicInfoLockedArea()
                Next
                For Each oLockedArea As CD_LockedArea In oStation.oContainerArea(S_RIGHT).collLockedAreas
                    oLockedArea.oFatherMatRel.UpdateGraphicInfoLockedArea()
                Next

                ' For each station the order is: position, the station's real coordinates, its
                ' transformation matrix, then the real coordinates of both container areas.
                oStation.CalcPosition(False)
                'transform graphic coordinates into real coordinates
                oStation.pGeometry.CreateRealCoordinates()
                'dont forget to initiate the transformation matrix!
                oStation.pGeometry.InitTransformationMatrix()
                oStation.oContainerArea(S_LEFT).pGeometry.CreateRealCoordinates()
                oStation.oContainerArea(S_RIGHT).pGeometry.CreateRealCoordinates()
            Next

            ' Shelves refresh the graphic info of their father relation only after every station
            ' has real coordinates. collShelves is walked by a 1-based index.
            For lStep = 1 To oCDAta.collShelves.Count
                oCDAta.collShelves.Item(lStep).oFatherMatRel.UpdateGraphicInfo()
            Next

        End If

        ' Every save: the graphic of a bin of a fixed area stands where the bin stands (a move or a Re-Arrange
        ' moves the bin), and a bin in a material area or an outside corner names that area's station.
        For Each oMatRelation In oCDAta.colMaterialRelations
            ' The plain And evaluates both sides. Take a bin planned on the fixed-area tab that
            ' sits in an area or outside corner: every graphic info is moved to the relation's own
            ' X and Y, and then the relation's real coordinates are rebuilt. Example: a bin at
            ' X=400, Y=120 sets each of its graphic infos to 400, 120.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA And (IsSomething(oMatRelation.oContainerArea) Or IsSomething(oMatRelation.oOutsideCorner)) Then
                For Each oGraphicInfo As CD_GraphicInfo In oMatRelation.collGraphicRelationOIDs
                    oGraphicInfo.pGeometry.X = oMatRelation.pGeometry.X
                    oGraphicInfo.pGeometry.Y = oMatRelation.pGeometry.Y
                Next
                oMatRelation.pGeometry.CreateRealCoordinates(oMatRelation)
            End If
            ' Repeats the direct station lookup for existing balancings too. The fallback through
            ' the master relation above only runs for a new balancing.
            If IsSomething(oMatRelation.oContainerArea) Then
                oMatRelation.lStationSequenceNumber = oMatRelation.oContainerArea.oStation.GetSequenceNumber
            ElseIf IsSomething(oMatRelation.oOutsideCorner) Then
                oMatRelation.lStationSequenceNumber = oMatRelation.oOutsideCorner.oContainerArea.oStation.GetSequenceNumber
            End If
        Next

        'If you change something here make sure to look at the LoadData() method of CE5_Client
        'as there are loading/saving symmetric methods e.g fileversion.

L_CheckMaster:
        ' In the two master planning modes, each balanced container that uses a master copies the
        ' master's planning data. Whenever CopyMatPlanningData reports a change, the whole pass
        ' restarts at L_CheckMaster with bModified reset, because a copied value can make another
        ' relation differ from its master. The loop ends after a pass in which nothing changed.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
         oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            bModified = False
            For Each oMatRelation In oCDAta.colMaterialRelations
                If oMatRelation.bIsContainer Then
                    If oMatRelation.oContainerBunch.oProcess.IsBalanced() Then
                        If oMatRelation.bUseMasterForMaterialPlanning And Not oMatRelation.bIsMasterForMaterialPlanning Then
                            Dim oMasterRelation As CD_MaterialRelation = oMatRelation.GetMaterialForMaterialPlanning()
                            If IsSomething(oMasterRelation) Then
                                oCDAta.CopyMatPlanningData(oMasterRelation, oMatRelation, bModified)
                                'data was changed, so check all relations again
                                If bModified Then GoTo L_CheckMaster
                            Else
                                ' When no master is found, the relation keeps its data and only
                                ' gDebugStop is called. sFuncName is reused here as the message
                                ' text and is not read again afterwards.
                                sFuncName = "Kein MasterMaterial gefunden!!!"
                                gDebugStop(sFuncName)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        'TSA: Create the workers for all workplaces (existing or not)
        m_oSaveStations.CreateWorkersForAllWorkplaces()

        ' Numbers the process-workplace entries of each RelPW list from 1 upward and writes the
        ' same value into the TSA and the plain E5 sequence number. Example: a list with three
        ' entries gets 1, 2, 3, and the next list starts again at 1. Each entry also copies its
        ' workplace OID into its process's TSA object. This runs after
        ' CreateWorkersForAllWorkplaces.
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                For Each oRelPWList As CD_RelPWList In oWorkplace.colRelRWList
                    ' TSA: start the sequence at 1!
                    Dim lPVSequenceNumberTSA As Integer = 1
                    For Each oPW As CDR_ProcessWorkplace In oRelPWList.colProcessWorkplace
                        'Assign a sequence number
                        oPW.lE5SequenceNumberTSA = lPVSequenceNumberTSA
                        oPW.lE5SequenceNumber = lPVSequenceNumberTSA
                        'Increase sequence number
                        lPVSequenceNumberTSA = lPVSequenceNumberTSA + 1
                        ' update the oid of the workplace for tsa
                        oPW.oProcess.oTSA.sWorkplaceOID = oPW.oWorkplace.sOID
                    Next
                Next
            Next
        Next

        ' Last step before success, so the helper savers hold the module that matches the TSA
        ' option decided at the start.
        UpdateCurrentTSASaveModule()
        PrepareForSave = True
L_Exit:
        oCCallStack.RemoveLast()
        Exit Function
' Reports the error under this method's name and returns False. Resume L_Exit clears the error and
' pops the call stack entry.
ErrorHandler:
        gReportError("CE5_Save::PrepareForSave", Err.Number, Err.Description)
        PrepareForSave = False
        Resume L_Exit
    End Function

    '------------------------------------------------------------------------------------------------------------------
    '- Summary      : make the things which only should be done during a save as and not before the complete save
    '- Parameters   : sLineName:                the new line name
    '                 bCopyProcessGraph:         copy the processgraph or not
    '                 bSaveAsCanceled(Return):   true, if saveas process was aborted
    '- Return       : TRUE - save as preparation successful or not used
    '------------------------------------------------------------------------------------------------------------------
    Friend Function PrepareForSaveAs(ByVal sLineName As String, ByRef bCopyProcessGraph As Boolean, ByRef bSaveAsCanceled As Boolean) As Boolean
        ' Errors jump to ErrorHandler, which uses lStep to pick a message for the permission error
        ' number. lStep therefore has to be set before each server call whose failure it should
        ' describe.
        On Error GoTo ErrorHandler

        ' The original balancing stays as it was last saved: what the load wrote to it and did not
        ' commit (the deleted material relations of its unbalanced processes) is discarded, and the
        ' save that follows writes everything anew for the copy.
        m_oParent.Rollback()

        oCApp.SetHourglass(True)

        'give a start value for the progressbar at save
        oCApp.ShowProgress(True, 0, TT("Save progress"), 0, 100, TT("Saving Data"))

        'contains the value for the current step in the process
        Dim lStep As Integer = 1

        'copy the processgraph if the user wants this
        If bCopyProcessGraph Then
            ' SaveProcessData gives each process reached by an e-line an internal ID and saves its
            ' attributes. lUpdateProcessIDs later matches processes by sInternalID against an
            ' attribute of the relations. If SaveProcessData fails, the user gets a message and
            ' the method returns False without copying anything.
            If SaveProcessData() Then

                Dim oOldBDOProcPlan As DOProjectRoot
                Dim oBDOProcPlan As DOProjectRoot
                Dim oChildrenColl As IEPEnumBaseDataObject
                Dim bdoNewProjectContainer As DOProjectRoot
                Dim oPVToWork As CD_ProductVariant

                lStep = 1

                'Variant copies here
                For lIndex As Integer = 1 To oCDAta.colProductVariant.Count
                    oPVToWork = oCDAta.colProductVariant.Item(1)
                    oOldBDOProcPlan = Nothing

                    ' The variant's process plan is looked up by sOIDProcPlan. If it is missing,
                    ' Err.Raise 999 sends control to ErrorHandler and the save-as fails.
                    oOldBDOProcPlan = CType(m_oParent.oQueryMachine.GetObjectById(oPVToWork.sOIDProcPlan), DOProjectRoot)
                    If Not oOldBDOProcPlan Is Nothing Then
                        lStep = 100

                        ' Variant Copy 1: Copy general data
                        'adds a copy of the process plan bdo to the selected projectfolder(select dialogbox)
                        oChildrenColl = oOldBDOProcPlan.GetChildren("parentcomponents")
                        Dim oParentProjectFolder As DOProjectRoot = Nothing
                        ' With no parent components the user chooses. Yes continues without a
                        ' parent folder, so the copy below receives Nothing as its target. No or
                        ' Cancel marks the save-as as canceled and returns False.
                        If oChildrenColl Is Nothing Then
                            dlgMsgBox.ShowDialog_Renamed(TT("There are no parent components of the work plan.") & vbNewLine & TT("Work plan can not be copied.") & vbNewLine & TT("Save anyway?"), TT("Save process"), enumMsgBoxIcon.MBI_EXCLAMATION, "", TT("Yes"), TT("No"), TT("Cancel"), "", "")
                            Select Case dlgMsgBox.eMsgBoxResult
                                Case enumMsgBoxResult.MBR_BUTTON1
                                    bSaveAsCanceled = False
                                    oCApp.SetActualProgress(5, 5, 100, TT("Save progress"))
                                    oCApp.ShowProgress(True, 5, TT("Save progress"), 5, 100, TT("Saving Data"))
                                Case enumMsgBoxResult.MBR_BUTTON2, enumMsgBoxResult.MBR_BUTTON3
                                    bSaveAsCanceled = True
                                    Return False
                            End Select
                        Else
                            ' A single parent is taken directly. With several, the dialog is shown
                            ' again until it yields a parent object, and any close with a Tag
                            ' other than "OK" ends the save-as with False.
                            If oChildrenColl.GetCount = 1 Then
                                oParentProjectFolder = CType(oChildrenColl.GetSingleNext, DOProjectRoot)
                            Else
                                Dim dlgSelectParentOfLine As New dlgSelectParentOfLine
                                dlgSelectParentOfLine.InitDialog(oChildrenColl)
                                dlgSelectParentOfLine.SetText(oPVToWork)
                                Do While oParentProjectFolder Is Nothing
                                    'give a value if a folder (projectfolder) was selected
                                    gShowDialog(dlgSelectParentOfLine)
                                    If dlgSelectParentOfLine.Tag <> "OK" Then
                                        Return False
                                    End If
                                    oParentProjectFolder = dlgSelectParentOfLine.GetParentObject()
                                Loop
                                dlgSelectParentOfLine.Close()
                            End If
                        End If

                        lStep = 120

                        ' Copies the old plan under the chosen folder, follows ergocompbase from
                        ' the copy to its base object, and takes that object's processgraph child
                        ' as the new process plan. lStep is 120 here, so a permission error is
                        ' reported as a failed process plan copy.
                        bdoNewProjectContainer = CType(oOldBDOProcPlan.Copy(8, oParentProjectFolder), DOProjectRoot)
                        bdoNewProjectContainer = CType(bdoNewProjectContainer.GetAttribute("ergocompbase"), DOProjectRoot)
                        oChildrenColl = bdoNewProjectContainer.GetChildren("processgraph")


                        ' The variant is then renamed by putting TT("Copy of ") before its name,
                        ' and the same name is written to the copied container's name attribute.
                        oBDOProcPlan = CType(oChildrenColl.GetSingleNext, DOProjectRoot)


                        'here comes the new name for the process
                        oPVToWork.sName = TT("Copy of ") + oPVToWork.sName
                        oCDAta.oCSettings.oProject.sProcName = oPVToWork.sName

                        'changes the name of the process in the list that is open to "Copy of ..."
                        bdoNewProjectContainer.SetAttribute("name", oPVToWork.sName)

                        oCDAta.oCSettings.oProject.sProcName = oCDAta.colProductVariant.Item(1).sName

                        ' From here on the variant points at the copied container instead of the
                        ' original plan.
                        oPVToWork.sOIDProcPlan = CStr(bdoNewProjectContainer.GetAttribute("OID"))

                        ' lUpdateProcessIDs then sets each process's sOIDReal from the e-line
                        ' relations found for the variant, now that its sOIDProcPlan points at the
                        ' copy.
                        lStep = 130


                        ' VariantCopy 2: Update IDs
                        lUpdateProcessIDs(bdoNewProjectContainer, oPVToWork)
                        ' The variant collection is looked up by sOID. So the variant is removed
                        ' under its old key, given the new process plan's OID as both real and
                        ' local OID, and added again. Changing sOID while it stays in the
                        ' collection would leave it under a stale key.
                        lStep = 140

                        ' VariantCopy 3: Update Collections
                        oCDAta.colProductVariant.Remove(oPVToWork.sOID)

                        oPVToWork.sOIDReal = CStr(oBDOProcPlan.GetAttribute("OID"))
                        oPVToWork.sOID = oPVToWork.sOIDReal
                        lStep = 150

                        ' VariantCopy 4: add new variant
                        oCDAta.colProductVariant.AddReference(oPVToWork)
                    Else
                        Err.Raise(999, "CE5_Save::PrepareForSaveAs", TT("Work plan not found!"))
                    End If
                Next lIndex
            Else
                MsgBox(TT("The process graph could not be copied. May be some processes are locked by other users.") & vbNewLine & TT("Save as failed."), MsgBoxStyle.Critical, TT("Save As failed"))
                Return False
            End If
        End If

        Dim bTets As DOProjectRoot

        lStep = 200
        ' Copies the line under the plant and locks the copy. lStep 200 makes a permission error
        ' report a failed line copy.
        bTets = CType(m_oParent.oBDO_Line.Copy(0, m_oParent.oBDO_Plant), DOProjectRoot)
        lStep = 210
        m_oParent.LockObject(bTets, CType(18, EPIPDCLIENTLib.EPLockMode), True)
        Dim depth As Int32 = 0
        Dim relObj As DOProjectRoot
        Dim ergotype As DOProjectRoot
        lStep = 220
        ergotype = CType(m_oParent.oBDO_Line.GetAttribute("ergoplantype"), DOProjectRoot)
        ' The original line's plant type attribute must equal the configured line value. Otherwise
        ' the save-as stops with error 9999 before anything else is written to the copy.
        If CType(ergotype.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_LINE, "")), String) <> oConfig.GetPTValue(enumConfiguration.PT_LINE, "") Then
            Err.Raise(9999, "CE5_Save::PrepareForSaveAs", gFPrint(TT("Error when creating new line: Plantype (%1) does not match with balancing configuration!"), oConfig.GetPTValue(enumConfiguration.PT_LINE, "")))
        End If
        lStep = 230
        ' Follows relationobject2 from the copied line until the table name matches the configured
        ' line base type. The first step is taken before the first test, so the copy itself is
        ' never accepted. After ten steps without a match, error 9999 is raised. Example: a base
        ' two hops away ends the loop with depth 2.
        Do
            bTets = CType(bTets.GetAttribute("relationobject2"), DOProjectRoot)
            depth = depth + 1
            If depth > 10 Then
                Err.Raise(9999, "CE5_Save::PrepareForSaveAs", TT("Could not find ergocompbase"))
            End If
        Loop While (CType(bTets.GetTableName, String) <> oConfig.GetPTType(enumConfiguration.PT_LINE, "ergocompplantdefault"))
        lStep = 240
        ' Releases every lock the parent holds once the base object has been found.
        m_oParent.UnlockAllObjects(True)
        lStep = 250
        Dim bList As IEPEnumBaseDataObject
        ' The copy's manufacturingconcept child becomes the concept that SetData receives. If the
        ' copy has none, error 999 stops the save-as.
        bList = bTets.GetChildren("manufacturingconcept")
        If Not bList Is Nothing Then
            relObj = CType(bList.GetSingleNext, DOProjectRoot)
        Else
            Err.Raise(999, "CE5Client.SetData", TT("After Copying the manufacturing concept could not be found anymore!"))
        End If
        lStep = 260
        bTets.SetAttribute(oConfig.GetAttName(enumConfiguration.PT_LINE, "name", "name"), sLineName)
        lStep = 270
        ' Hands the copied base and its concept to the parent. It then stores the copy's OID as
        ' the line's real OID and commits the plant transaction.
        m_oParent.SetData(bTets, relObj)
        oCDAta.oLine.SetOIDReal(CStr(bTets.GetAttribute("OID")))
        lStep = 280
        m_oParent.oBDO_Plant.CommitTransaction()
        lStep = 290
        ' Gives every station, both container areas and every workplace a fresh temporary OID. It
        ' also marks each process-workplace link as not existing on the server. After this,
        ' everything below the copied line carries temporary OIDs, the marker the save methods of
        ' this class use for objects still to be created.
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            oStation.SetOIDReal(oCDataMan.GetTempOID())
            oStation.oContainerArea(S_LEFT).SetOIDReal(oCDataMan.GetTempOID())
            oStation.oContainerArea(S_RIGHT).SetOIDReal(oCDataMan.GetTempOID())
            For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                oWorkplace.SetOIDReal(oCDataMan.GetTempOID())
                For Each oRelPWList As CD_RelPWList In oWorkplace.colRelRWList
                    For Each oPW As CDR_ProcessWorkplace In oRelPWList.colProcessWorkplace
                        oPW.oServerRepresentation.SetAsNotExisting()
                    Next
                Next
            Next

        Next oStation
        ' the material relations of every process, balanced or not
        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
            ' Material relations of every process of every variant get temporary OIDs as well.
            ' lSaveMatPlanungDataOneRelation therefore creates new relation objects for them
            ' instead of changing the original's.
            For Each oProcess As CD_Process In oPV.collProcessGraph
                For Each oMatRelation As CD_MaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                    oMatRelation.SetOIDReal(oCDataMan.GetTempOID())
                Next
            Next
        Next
        lStep = 300
        ' Stations deleted in the session belong to the original line, which the save-as leaves as
        ' it was last saved, so this list is emptied.
        oCDAta.oLine.collDeletedStations.RemoveAll()

        PrepareForSaveAs = True
L_Exit:
        Exit Function
ErrorHandler:
        ' The permission error number gets a tailored message when lStep is 120 (process plan
        ' copy) or 200 (line copy). Any other error number is reported with its own description.
        ' In every case the method returns False.
        If Err.Number = -2147220733 Then
            'no permission to create the balancing with its progress graph in E5
            If lStep = 120 Then
                Dim sDescription As String
                sDescription = TT("You don't have the permission to copy the process plan!") & TT("Save was aborted.")
                gReportError("CE5_Save::PrepareForSaveAs", Err.Number, sDescription, False)
            ElseIf lStep = 200 Then
                Dim sDescription As String
                sDescription = TT("You don't have the permission to copy the line!") & TT("Save was aborted.")
                gReportError("CE5_Save::PrepareForSaveAs", Err.Number, sDescription, False)
            End If
        Else
            gReportError("CE5_Save::PrepareForSaveAs", Err.Number, Err.Description, False)
        End If
        PrepareForSaveAs = False
        Resume L_Exit
    End Function

    ''' <summary>
    ''' Delegates to the work-for-work-content saver. lSaveProject turns a False result into
    ''' CE_SilentException.
    ''' </summary>
    Friend Function SaveAPlatzBelegung(Optional ByRef bSaveAs As Boolean = False) As Boolean
        SaveAPlatzBelegung = m_oSaveWorkFWC.SaveWorkForWorkContent(bSaveAs)

    End Function

    ''' <summary>
    ''' Writes the balancing settings onto the manufacturing concept. Time values are stored
    ''' multiplied by 60: a default takt time of 1.5 is written as 90. Name and modification date go
    ''' straight to SetAttribute, the rest through lSetAttributeEx, so a failure throws to the
    ''' caller instead of returning a flag.
    ''' </summary>
    Friend Sub SaveManufacturingConcept()
        'Save only workingplan (old oBDOProcPlan = parent-project !)

        m_oParent.oBDO_ManuConcept.SetAttribute("name", oCDAta.oCSettings.oBalancing.sName)
        m_oParent.oBDO_ManuConcept.SetAttribute("modificationdate", Now)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "cycletime", oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime * 60)

        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "maxcapacity", oCDAta.oCSettings.oBalancing.lMultiCycleMaximum)

        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "waytime", oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime * 60)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "waytimereduced", oCDAta.oCSettings.oBalancing.oTimePremises.dWayTimeReduced * 60)


        ' The calculation period is written only when F_CALCULATION_PERIOD is set; otherwise this
        ' method leaves the attribute alone.
        If oFeature.IsFeatureSet(enumFeature.F_CALCULATION_PERIOD) Then
            lSetAttributeEx(m_oParent.oBDO_ManuConcept, "calculationperiod_alb", oCDAta.oCSettings.oBalancing.dCalculationPeriod * 60)
        End If
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "processselectionuserule", oCDAta.oCSettings.oBalancing.eProcSelection)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "stationselectionuserule", oCDAta.oCSettings.oBalancing.eWPSelection)

        ' The note attribute carries fourteen values joined with '|' in a fixed order. They are:
        ' number offset, rounded process checksum, logistics planning mode, walk speed, the three
        ' walkway lengths, free placement, row count, walkway, snap distance, snap, material-area
        ' marking and colour. Their order is the only thing that identifies each value.
        Dim sNote As String
        sNote = ""

        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.lNumberOffset))
        ' The process checksum is rounded to an integer before it becomes text.
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(Math.Round(oCDAta.GetActiveModel().CalcProcessCheckSum(), 0)))
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.eLogisticsPlanning))

        ' Decimal values are rounded to five places and get a dot as separator. Example: a walk
        ' speed of 1.234567 under a comma culture becomes "1,23457" and then "1.23457".
        Dim sWalkway As String = CStr(Math.Round(oCDAta.oCSettings.oWalkways.dWalkSpeed, 5))
        sWalkway = Replace(sWalkway, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        sNote = oCMPASupport.gAddStringItem(sNote, "|", sWalkway)
        'Kleine Laufwege in Station
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oWalkways.lBodyInStationLength))
        'Laufweg vor Station
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oWalkways.lBodyLength))
        'Laufweg neben Station
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oWalkways.lBodyWidth))

        'Freie Platzierung
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.m_chkFreePlacement))
        'Number of rows
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.m_NoOfRows))
        'Walkway
        Dim pWalkWy As String = CStr(Math.Round(oCDAta.oCSettings.oBalancing.m_WalkWy, 5))
        pWalkWy = Replace(pWalkWy, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        sNote = oCMPASupport.gAddStringItem(sNote, "|", pWalkWy)
        'SnapDist
        Dim sSnapDist As String = CStr(Math.Round(oCDAta.oCSettings.oBalancing.m_SnapDist, 5))
        sSnapDist = Replace(sSnapDist, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        sNote = oCMPASupport.gAddStringItem(sNote, "|", sSnapDist)
        'Snap
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.m_Snap))
        'MarkMatArea
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.m_MarkMatArea))
        'Color
        sNote = oCMPASupport.gAddStringItem(sNote, "|", CStr(oCDAta.oCSettings.oBalancing.m_color.ToArgb))

        ' Booleans enter the note as "True" or "False", and the colour as a signed ARGB integer;
        ' opaque red, for example, is -65536. Passing TYPE_NUMBER_FROM_STRING makes
        ' lSetAttributeEx replace the culture separator once more, across the whole joined note.
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "note", sNote, enumDataType.TYPE_NUMBER_FROM_STRING)

        ' Station length goes through the number conversion; width and material-area width are
        ' written unchanged.
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "stationlength", oCDAta.oCSettings.oProject.DefaultStationLength, enumDataType.TYPE_NUMBER_FROM_STRING)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "stationwidth", oCDAta.oCSettings.oProject.DefaultStationWidth)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "materialareawidth", oCDAta.oCSettings.oProject.DefaultMatAreaWidth)

        ' The main model's process graph is linked only when GetProcessGraph returns a server
        ' object.
        Dim oBDO_ProcPlan As DOProjectRoot = m_SaveProductVariant.GetProcessGraph(oCDAta.GetMainModel)
        If IsSomethingBDO(oBDO_ProcPlan) Then
            lSetAttributeEx(m_oParent.oBDO_ManuConcept, "ProcessGraph", oBDO_ProcPlan)
        End If

    End Sub

    ''' <summary>
    ''' Brings the line-to-variant relations in line with the current variants. Example for a normal
    ''' save with backup variants {A, B} and current variants {A, C}: B's relation is deleted, A's
    ''' is updated if its balances relation exists, and C's is created. If A still exists but lost
    ''' the relation it had in the backup, the first loop deletes A's relation and the second
    ''' creates it again. A save-as first unlocks the backup's objects and then creates a relation
    ''' for every current variant.
    ''' </summary>
    Friend Overridable Sub SaveProductVariants(ByRef bSaveAs As Boolean)
        'No difference between normal save and save as any more.
        Dim bDoCreate As Boolean
        Dim oCPV_New As CD_ProductVariant
        Dim oBDO_Rel As DOProjectRoot
        Dim oBDO_Proc As DOProjectRoot
        Dim oCDataBackUp As CD_Data = oCDataMan.GetDataBackup
        Dim oCPV_Old As CD_ProductVariant

        If Not bSaveAs Then
            If IsSomething(oCDataBackUp) Then


                For Each oCPV_Old In oCDataBackUp.colProductVariant
                    bDoCreate = False
                    'Prüfen, ob Produktvariante neu erzeugt werden muss:
                    If oCDAta.colProductVariant.IsItem(oCPV_Old.sOID) = False Then
                        'Produktvariante neu anhängen, da weder die Produktvariante noch die spezielle Relation in E5 oder vorhanden sind
                        bDoCreate = True
                    Else
                        oCPV_New = oCDAta.colProductVariant.Item(oCPV_Old.sOID)
                        If (oCPV_New.bRelationBalancesPGExists = False) And (oCPV_Old.bRelationBalancesPGExists = True) Then
                            'Produktvariante neu anhängen, da nur die spezielle Relation in E5 oder nicht vorhanden ist
                            bDoCreate = True
                        End If
                    End If

                    If bDoCreate Then
                        m_SaveProductVariant.DeleteRelLinePV(oCPV_Old, m_oParent.oBDO_Line)
                    End If
                Next oCPV_Old
            End If
        Else
            If IsSomething(oCDataBackUp) Then
                For Each oCPV_Old In oCDataBackUp.colProductVariant
                    ' Save-as: for each backup variant, the process object (sOIDReal) and the
                    ' process plan (sOIDProcPlan) are looked up and unlocked.
                    oBDO_Proc = m_oParent.oQueryMachine.GetObjectById(oCPV_Old.sOIDReal)
                    oBDO_Rel = m_oParent.oQueryMachine.GetObjectById(oCPV_Old.sOIDProcPlan)
                    m_oParent.UnlockObject(oBDO_Proc, CType(1, EPIPDCLIENTLib.EPLockMode))
                    m_oParent.UnlockObject(oBDO_Rel, CType(1, EPIPDCLIENTLib.EPLockMode))
                Next oCPV_Old
            End If
        End If

        If Not bSaveAs Then
            For Each oCPV_New In oCDAta.colProductVariant
                If IsSomething(oCDataBackUp) Then
                    If oCDataBackUp.colProductVariant.IsItem(oCPV_New.sOID) And oCPV_New.bRelationBalancesPGExists Then
                        m_SaveProductVariant.UpdateRelLinePV(oCPV_New, m_oParent.oBDO_Line)
                    Else
                        m_SaveProductVariant.CreateRelLinePV(oCPV_New, m_oParent.oBDO_Line)
                    End If
                Else
                    ' Without a backup every current variant is recreated. An existing relation
                    ' found by sOIDReal is deleted first, then CreateRelLinePV makes a new one.
                    oBDO_Rel = m_oParent.oQueryMachine.GetObjectById(oCPV_New.sOIDReal)
                    If IsSomethingBDO(oBDO_Rel) Then
                        m_SaveProductVariant.DeleteRelLinePV(oCPV_New, m_oParent.oBDO_Line)

                    End If

                    'Produktvariante neu anhängen
                    m_SaveProductVariant.CreateRelLinePV(oCPV_New, m_oParent.oBDO_Line)
                End If
            Next oCPV_New
        Else
            For Each oCPV_New In oCDAta.colProductVariant
                m_SaveProductVariant.CreateRelLinePV(oCPV_New, m_oParent.oBDO_Line)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Works in two passes. The first saves every material relation of every process of every
    ''' variant, plus the other relations that share its logistic data. The second deletes on the
    ''' server the container relations that the backup has but the current data no longer has.
    ''' </summary>
    Friend Sub SaveMatPlanungData()
        Dim bdoNodes As DOProjectRoot
        Dim lCount As Integer
        Dim oCDData As CD_Data
        Dim oPVCF_New As CD_ProductVariant
        Dim oPVBOM_New As CD_Process
        Dim oMatRelation As CD_MaterialRelation
        Dim oMatRelationCopy As CD_MaterialRelation
        Dim oMatRelationSecond As CD_MaterialRelation

        '---------------------------------------------------------------------------------
        'Alle Relationen speichern (darf jetzt nur doch \Beziehungen\Materialaustattung)
        '---------------------------------------------------------------------------------
        For Each oPVCF_New In oCDAta.colProductVariant
            For Each oPVBOM_New In oPVCF_New.collProcessGraph
                'Alle Nodes speichern
                For Each oMatRelation In oPVBOM_New.oContainerBunch.collMaterialRelation

                    ' Part and process name IDs are generated before the relation's attributes are
                    ' written.
                    oMatRelation.GeneratePartNameIdProcessNameId()

                    lSaveMatPlanungDataOneRelation(oMatRelation)


                    'save also all other material relations, which have the same logistic data as the current relation

                    If oMatRelation.bHasLogisticData And Not oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        ' Takes the entries of collAllMatRelsForMaterial from the second item on.
                        ' Each gets this relation's station OID (when it has a container area) and
                        ' its side, and is saved too. Relations planned on the logistics tab skip
                        ' this step.
                        For i As Integer = 2 To oMatRelation.collAllMatRelsForMaterial.Count
                            oMatRelationCopy = oMatRelation.collAllMatRelsForMaterial(i)
                            If IsSomething(oMatRelation.oContainerArea) Then
                                oMatRelationCopy.sStationOID = oMatRelation.oContainerArea.oStation.sOID
                            End If
                            oMatRelationCopy.eSide = oMatRelation.eSide
                            lSaveMatPlanungDataOneRelation(oMatRelationCopy)
                        Next
                    End If

                Next oMatRelation
            Next oPVBOM_New


        Next oPVCF_New




        oCDData = oCDataMan.GetDataBackup()
        If IsSomething(oCDData) Then
            ' Deletions run only on a plain save of the same line. A renamed line or a save-as
            ' leaves the server relations alone.
            If oCDData.oLine.sName = oCDAta.oLine.sName And oCDataMan.oCE5_Client.eE5Status <> enumE5ConnectionStatus.SS_SAVE_AS Then
                'Alle Aktuell gelöschten Relationen auch ebenfalls löschen:

                For Each oMatRelation In oCDData.colMaterialRelations
                    ' Only container relations are checked. A relation still found in the current
                    ' data by its OID is kept.
                    If oMatRelation.bIsContainer() Then
                        oMatRelationCopy = oCDAta.GetObjFromOID(oMatRelation.sOID)
                        If oMatRelationCopy Is Nothing Then
                            'Material relation existiert nicht mehr
                            Try
                                ' A failing lookup jumps to NEXT_OLDMATRELATION, so that relation
                                ' and its siblings are left untouched.
                                bdoNodes = m_oParent.oQueryMachine.GetObjectById(oMatRelation.sOIDReal)
                            Catch
                                GoTo NEXT_OLDMATRELATION
                            End Try

                            bdoNodes.Delete(1)

                            'delete also all other material relations, which have the same logistic data as the current relation
                            If IsSomething(oMatRelation.collAllMatRelsForMaterial) And Not oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                                ' Siblings sharing the logistic data are deleted too, but only if
                                ' they are gone from the current data, have a real rather than
                                ' temporary OID, and are not the relation just deleted.
                                For Each oMatRelationSecond In oMatRelation.collAllMatRelsForMaterial

                                    'Wird keine Aenderung an der Relation vorgenommen (neu angelegt werden)
                                    'wird der komplette Teil ignoriert (Suche Verhindern)
                                    oMatRelationCopy = oCDAta.GetObjFromOID(oMatRelationSecond.sOID)
                                    If oMatRelationCopy Is Nothing And Not oCDataMan.IsTempID(oMatRelationSecond.sOIDReal) And oMatRelationSecond.sOID <> oMatRelation.sOID Then
                                        bdoNodes = m_oParent.oQueryMachine.GetObjectById(oMatRelationSecond.sOIDReal)
                                        bdoNodes.Delete(1)
                                    End If
                                Next
                            End If
                        End If
                    End If
NEXT_OLDMATRELATION:
                Next oMatRelation
            End If
        End If

    End Sub

    ''' <summary>
    ''' Decides between create and update. A temporary or same-process OID means the relation is
    ''' new: a proc_usescontainerfrom_prod child is added from the process object to the material
    ''' object, and its OID and objectUUID are stored on the relation. Otherwise the server object
    ''' is fetched only if DataHasChanged; an unchanged relation returns without writing.
    ''' </summary>
    Private Sub lSaveMatPlanungDataOneRelation(ByRef oMatRelation As CD_MaterialRelation)
        Dim bdoLeaf As DOProjectRoot = Nothing
        If oCDataMan.IsTempID(oMatRelation.sOIDReal) Or oCDataMan.IsSameProcID(oMatRelation.sOIDReal) Then
            Dim bdoNodes As DOProjectRoot
            Dim bdoChild As DOProjectRoot
            'Create relationobject
            bdoNodes = m_oParent.oQueryMachine.GetObjectById(oMatRelation.oContainerBunch.oProcess.sOIDReal)
            If IsSomething(oMatRelation.oMaterial) Then
                bdoChild = m_oParent.oQueryMachine.GetObjectById(oMatRelation.oMaterial.sOIDReal)
                bdoLeaf = AddChild(bdoNodes, bdoChild, "proc_usescontainerfrom_prod")
            End If
            Dim sObjectCreatedOID As String = CStr(bdoLeaf.GetAttribute("OID"))
            oMatRelation.SetOIDReal(sObjectCreatedOID)
            oMatRelation.sInternalUUID = CStr(bdoLeaf.GetAttribute("objectUUID"))
        Else

            If Not oMatRelation.DataHasChanged() Then Return
            Try
                bdoLeaf = m_oParent.oQueryMachine.GetObjectById(oMatRelation.sOIDReal)
            Catch ce As System.Runtime.InteropServices.COMException
                ' Only this COM error ends the method quietly; any other is rethrown to the
                ' caller.
                If ce.ErrorCode = -2147219411 Then Exit Sub ' Object is no longer on the server
                Throw
            End Try
        End If
        ' New and changed relations both end here. The note record is built from the client
        ' relation and written onto the server object.
        SaveMatPlanungDataSaveAttributes(bdoLeaf, oMatRelation)
    End Sub
    ' __________________________________________________________________________________________________________________
    '
    ' Summary:   Saves the material planning attributes of a material relation
    ' Parameters: bdoRelation : relation object on the server
    '             oMatRelation : material relation
    ' Returns: None
    ' __________________________________________________________________________________________________________________
    Private Sub SaveMatPlanungDataSaveAttributes(ByRef bdoRelation As DOProjectRoot, ByRef oMatRelation As CD_MaterialRelation)
        ' The note record is assembled in sMatAtt by adding fields in a fixed order, each through
        ' gAddStringItem with '|' as separator.
        Dim sNodeRelationAtt As String
        Dim sMatAtt As String = ""

        sMatAtt = ""
        ' lSetAttribute reports its own failure and returns a flag; the remaining attributes are
        ' still written.
        lSetAttribute(bdoRelation, "ownerergoitem", m_oParent.oBDO_ManuConcept)

        ' TSA: save the process internal balancing data
        If oFeature.IsFeatureSet(enumFeature.F_SAME_PROC_IN_DIFFERENT_PG) Then
            ' With F_SAME_PROC_IN_DIFFERENT_PG, the owning variant's sequence number is written
            ' through the number conversion of lSetAttributeEx.
            lSetAttribute(bdoRelation, "internalbalancingdata", oMatRelation.oContainerBunch.oProcess.oProductVariant.lSequenceNumber, enumDataType.TYPE_NUMBER_FROM_STRING)
        End If

        'grundwerte
        'Beholterzahl auf einer Hierarchie
        If oMatRelation.HasContainer Then
            ' Both branches make eleven calls, so every later field follows at the same place
            ' whether or not the relation has a container. Without a container, quantities,
            ' stacking, rotation and safety are written as 0. Fixed width and length and the fix
            ' and planned flags keep their values. Booleans go through CShort, so True is written
            ' as -1 and False as 0.
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lContainerQuantity))
            'Staplung
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lStaple))
            'Hinterherstellen
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lBehind))
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lAlongLine))
            'Rotation
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bRotated)))
            'Sicherheitsabstand
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.dSafety))
            'Feste Breite
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.dFixWidth))
            'Feste Länge
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.dFixLength))
            'Fest
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bFix)))
            'Geplant
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bPlanned)))


            'Anzahl wieviele werden beschickt wenn auf einer Hierarchie
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lBeschickung))
        Else
            'Beholterzahl auf einer Hierarchie
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Staplung
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Hinterherstellen
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Anzahl entlang eines Bandes
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Rotation
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Sicherheitsabstand
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            'Feste Breite
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.dFixWidth))
            'Feste Länge
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.dFixLength))
            'Fest
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bFix)))
            'Geplant
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bPlanned)))

            'Anzahl wieviele werden beschickt wenn auf einer Hierarchie
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        End If

        ' Side and station sequence number follow; the sequence number is the one PrepareForSave
        ' assigned.
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.eSide))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lStationSequenceNumber))

        ' Position: with advanced material planning, a relation in an outside corner writes 0 and
        ' 0. In every other case the relation's X and Y are written.
        If oFeature.IsAdvMatPlan Then
            If Not (oMatRelation.oOutsideCorner Is Nothing) Then
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            ElseIf Not (oMatRelation.oContainerArea Is Nothing) Then
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.X))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.Y))
            Else
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.X))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.Y))
            End If

        Else
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.X))
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.pGeometry.Y))
        End If

        ' Fixed-position and fixed-side flags follow, then the relation's internal UUID. That UUID
        ' is also what the shelf relation records store for this relation.
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bFixPos)))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bFixSide)))

        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oMatRelation.sInternalUUID)
        ' An empty colour code is replaced by "-" on the relation itself too, so this field is
        ' never empty.
        If oMatRelation.sColourCode = "" Then oMatRelation.sColourCode = "-"
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oMatRelation.sColourCode)

        'attributes for container principle
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lContainerPrinciple))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lNumberOfContainer))
        'attribute for selectedtab
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.eSelectedTab))

        ' Container length and width come from the material's container, or are 0 and 0 when there
        ' is none.
        If oMatRelation.HasContainer Then
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.oMaterial.oContainer.pGeometry.Length))
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.oMaterial.oContainer.pGeometry.Width))
        Else
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        End If

        ' data for material planning
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oMatRelation.lSelectedContainer))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bWalkToContainer)))
        ' Master flags: whether this relation is a master for material planning and whether it
        ' uses one.
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bIsMasterForMaterialPlanning)))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bUseMasterForMaterialPlanning)))

        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oMatRelation.bUsePartForInstanceModel)))

        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oMatRelation.oMaterial.LastViewModel())


        'save the uuid of the relation, which is the master information
        If (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION _
            Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA) _
            And Not String.IsNullOrEmpty(oMatRelation.sMasterMatRelationOID) Then

            ' The master's UUID is added only in the two master modes, when a master OID is set,
            ' the material's process is balanced and the master is found. Otherwise no field is
            ' added here, so any outside-corner fields move up by one place.
            If IsSomething(oMatRelation.oMaterial) AndAlso oMatRelation.oMaterial.oProcess.IsBalanced Then
                Dim oMasterRelation As CD_MaterialRelation = oCDAta.GetObjFromOID(oMatRelation.sMasterMatRelationOID)
                If IsSomething(oMasterRelation) Then
                    sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oMasterRelation.sInternalUUID)
                End If
            End If
        End If


        If oFeature.IsAdvMatPlan Then
            If Not (oMatRelation.oOutsideCorner Is Nothing) Then
                ' Outside-corner block under advanced material planning: a literal "1", the
                ' visibility flag through CInt (True gives -1), and the page count from the
                ' outside corner.
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "1")
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CInt(oMatRelation.bContainerIsVisibleInOC)))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oMatRelation.oOutsideCorner.GetPageCount(oMatRelation))
            End If
        End If

        ' The target attribute name is read from configuration, with "note" as default.
        sNodeRelationAtt = oConfig.GetAttNameEx(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, "note", "note")
        lSetAttributeEx(bdoRelation, sNodeRelationAtt, sMatAtt, 1)

        'update old selectedtab, because old selectedtab is used to check for changes
        If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            ' Reached only after the note was written without an exception, so a failed write
            ' leaves the previous value.
            oMatRelation.bSavedAsFixedArea = True
        Else
            oMatRelation.bSavedAsFixedArea = False
        End If

    End Sub

    ''' <summary>
    ''' With advanced material planning all the work goes to SaveShelvesNew; otherwise the shelves
    ''' are saved here. Both return False after a shown or reported problem, and True when every
    ''' shelf and every deletion went through.
    ''' </summary>
    Friend Function SaveShelves() As Boolean
        Dim oOldContainerAreaBDO As DOProjectRoot = Nothing
        Dim bdoShelf As DOProjectRoot = Nothing
        Dim iCount2 As Integer = 0
        If oFeature.IsAdvMatPlan Then
            SaveShelves = SaveShelvesNew()
            Exit Function
        End If

        Dim oBDO_SCI As DOProjectRoot
        Dim oCBDO_LockInfo As IEPLockObject
        Dim oBDO_LockInfo As EPLockInfo
        Dim oBDOMatRel As DOProjectRoot
        Dim bFound As Boolean
        Dim iCount As Integer
        Dim lStep As Integer
        Dim i As Integer
        Dim oCDataBackup As CD_Data
        Dim oCShelf_bak As CD_Shelf
        Dim oCShelf As CD_Shelf
        Dim sName As String
        Dim bRet As Boolean = False
        Dim oCCS As C_CallStackColl = oCCallStack
        Dim bdoShelfLayout As DOProjectRoot
        Dim sDescription As String
        Dim sTemp2 As String
        Dim sTemp As String
        Dim sShfNumber As String
        Dim sTableName As String
        Dim sDesc As String
        Dim sFuncName As String = "CE5_Save::SaveShelves"
        oCCS.Add(sFuncName)
        ' On Error routes every failure to ErrorHandler. lStep records progress so that the report
        ' names the step that failed.
        On Error GoTo ErrorHandler

        lStep = 0

        oCDataBackup = oCDataMan.GetDataBackup()

        lStep = 10
        ' sTemp is the configured shelf table type, the target of the table-name walks below.
        sTemp = oConfig.GetPTType(enumConfiguration.PT_SHELF, "ergocompplantdefault") '= subcompitem
        sTemp2 = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf") '= nodes
        lStep = 20
        For iCount = 1 To oCDAta.collShelves.Count
            bdoShelfLayout = Nothing
            bdoShelf = Nothing
            oCShelf = oCDAta.collShelves.Item(iCount)
            lStep = 30
            ' The shelf's container-area object on the server is taken from its father relation's
            ' container area.
            oBDO_SCI = m_oParent.oQueryMachine.GetObjectById(oCShelf.oFatherMatRel.oContainerArea.sOIDReal)
            lStep = 40
            bFound = False
            ' bFound tells whether the backup has a shelf with the same real OID. After Exit For,
            ' iCount2 keeps that backup index, which the branches below use to read the backup
            ' shelf.
            If IsSomething(oCDataBackup) Then
                For iCount2 = 1 To oCDataBackup.collShelves.Count
                    If oCShelf.sOIDReal = oCDataBackup.collShelves.Item(iCount2).sOIDReal Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            lStep = 50
            ' Existing shelf: found in the backup and carrying a real OID. With a temporary layout
            ' OID the shelf is fetched directly and no layout object is known. Otherwise the
            ' layout is fetched and the shelf is reached through its relationobject2.
            If bFound And Not oCDataMan.IsTempID(oCShelf.sOIDReal) Then
                If oCDataMan.IsTempID(oCShelf.sSCI_OID) Then
                    bdoShelf = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oCShelf.sOIDReal)
                Else
                    bdoShelfLayout = m_oParent.oQueryMachine.GetObjectById(oCShelf.sSCI_OID)
                    bdoShelf = bdoShelfLayout.GetAttribute("relationobject2")
                End If
                'New generation of shelves gets name and short name
                sName = oCShelf.sName
                sShfNumber = oCShelf.sShfNumber
                bdoShelf.SetAttribute("name", sName)
                bdoShelf.SetAttribute("nameshort", sShfNumber)

                ' Before VIALEVERSION200 and outside a save-as, the layout link is always rebuilt.
                ' The old layout is deleted when the backup shelf's station still exists on the
                ' server. A new subcompitem then links the shelf to the current container area,
                ' and its OID becomes sSCI_OID.
                If oCDAta.oCSettings.lVialeVersion < VIALEVERSION200 And Not bSaveAs() Then
                    If IsSomethingBDO(bdoShelfLayout) Then
                        oBDOMatRel = m_oParent.oQueryMachine.GetObjectById(oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oContainerArea.oStation.sOIDReal())

                        If IsSomethingBDO(oBDOMatRel) Then
                            bdoShelfLayout.Delete(1)
                        End If
                    End If
                    bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "subcompitem")
                    If IsSomethingBDO(bdoShelfLayout) Then
                        oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                    Else
                        Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                    End If
                Else
                    ' VIAL 3+ Version
                    oCShelf_bak = oCDataBackup.collShelves.Item(iCount2)
                    ' Same container area in backup and current data: the layout link stays, and
                    ' only the data, matrix and relations below are rewritten. A different area
                    ' rebuilds the link on a normal save; on a save-as the shelf is copied
                    ' instead.
                    If IsSomething(oCShelf_bak.oFatherMatRel.oContainerArea) AndAlso _
                       oCShelf_bak.oFatherMatRel.oContainerArea.sOIDReal() = oCShelf.oFatherMatRel.oContainerArea.sOIDReal() Then
                        'just move the shelfs if the station changed
                    Else
                        If Not bSaveAs() Then
                            If IsSomethingBDO(bdoShelfLayout) Then
                                'Delete the SubCompItem and recreate the relation
                                If IsSomething(oCShelf_bak.oFatherMatRel.oContainerArea) Then
                                    oOldContainerAreaBDO = m_oParent.oQueryMachine.GetObjectById( _
                                                oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oContainerArea.sOIDReal())
                                End If

                                If IsSomethingBDO(oOldContainerAreaBDO) Then
                                    bdoShelfLayout.Delete(1)
                                End If
                            End If
                            bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "subcompitem")
                            If IsSomethingBDO(bdoShelfLayout) Then
                                oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                            Else
                                Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                            End If
                        Else
                            lStep = 80
                            bdoShelf = m_oParent.oQueryMachine.GetObjectById(oCShelf.sOIDReal)
                            lStep = 100
                            ' Save-as: the shelf is copied into the current container area, and
                            ' DeleteNodesToPartbins removes the logical parts-bin children the
                            ' copy brought along.
                            bdoShelfLayout = bdoShelf.Copy(4, oBDO_SCI)
                            DeleteNodesToPartbins(bdoShelfLayout)
                            lStep = 110
                            If bdoShelfLayout Is Nothing Then
                                MsgBox(TT("A shelf could not be created! Please check the PTS"))
                                bRet = False
                                GoTo L_Exit
                            End If
                            lStep = 120
                            oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                            lStep = 125
                            ' From the layout copy, ergocompbase is followed until the configured
                            ' shelf type appears, for at most ten steps; a wrong type shows a
                            ' message and ends with False. The object found gives the shelf its
                            ' real OID and its name, and loses its old parts-bin relations before
                            ' lSaveShelfRelations writes them anew.
                            bdoShelf = bdoShelfLayout.GetAttribute("ergocompbase")
                            m_oParent.LockObject(bdoShelf, CType(18, EPIPDCLIENTLib.EPLockMode), True)
                            sTableName = bdoShelf.GetTableName()
                            i = 1
                            Do While (sTableName <> sTemp)
                                bdoShelf = bdoShelf.GetAttribute("ergocompbase")
                                sTableName = bdoShelf.GetTableName()
                                i = i + 1
                                If (i > 10) Then
                                    MsgBox(TT("The created shelf is of a wrong plantype! Please check your balancing configuration"), vbOKOnly)
                                    bRet = False
                                    GoTo L_Exit
                                End If
                            Loop

                            lStep = 130

                            oCShelf.sOIDReal = CStr(bdoShelf.GetAttribute("OID"))
                            'Name is also set
                            lSetAttribute(bdoShelf, "name", oCShelf.sName())
                            lStep = 131
                            lDeleteShelfRelations(bdoShelf)
                        End If
                    End If
                End If
            Else
                'The new shelf is copied from the original library
                lStep = 140
                ' Without a shelf library a new shelf is skipped entirely, neither created nor
                ' saved, and the loop moves on to the next shelf.
                If m_oParent.oBDO_ShelfLibrary Is Nothing Then Continue For
                ' New shelf: the template is looked up as a nodes child of the library by
                ' sTemplateOID. Then relationobject2 is followed to the shelf type, with the same
                ' ten-step limit.
                bdoShelf = m_oParent.oBDO_ShelfLibrary.GetChild("nodes", oCShelf.sTemplateOID)

                lStep = 150
                If bdoShelf Is Nothing Then
                    MsgBox(TT("The used shelf could not be copied from the shelf library.") & vbNewLine & _
                            TT("Maybe you don't have enough user rights."))
                    bRet = False
                    GoTo L_Exit
                End If

                sTableName = bdoShelf.GetTableName()
                i = 1
                Do While (sTableName <> sTemp)
                    bdoShelf = bdoShelf.GetAttribute("relationobject2")
                    sTableName = bdoShelf.GetTableName()
                    i = i + 1
                    If (i > 10) Then
                        MsgBox(TT("The created shelf has the wrong plan type! Please check the PTS"), vbOKOnly)
                        bRet = False
                        GoTo L_Exit
                    End If
                Loop

                'Name is also set
                sName = oCShelf.sName
                sShfNumber = oCShelf.sShfNumber
                bdoShelf.SetAttribute("name", sName)
                bdoShelf.SetAttribute("nameshort", sShfNumber)

                lStep = 160

                'check directly if an error has occured
                On Error Resume Next

                ' Under Resume Next a failed Copy leaves bdoShelf on the library shelf, so the
                ' lock info read below belongs to that library object. After the lock message Err
                ' is already cleared. Unless reading the lock info raised a new error,
                ' ErrorHandler then finds Err.Number 0 and leaves through L_Exit with bRet still
                ' False. Any other error is reported there.
                bdoShelf = bdoShelf.Copy(136, oBDO_SCI)
                If Err.Number <> 0 Then
                    If Err.Number = -2147220400 Then
                        Err.Clear()
                        oCBDO_LockInfo = bdoShelf
                        oBDO_LockInfo = oCBDO_LockInfo.IsObjectLocked

                        sDescription = gFPrint(TT("The shelf '%1' was locked by"), oCShelf.sName()) + vbNewLine + _
                                        gFPrint(TT("user '%1', computer: '%2'"), oBDO_LockInfo.bstrUserName, oBDO_LockInfo.bstrComputerName) + vbNewLine + _
                                        TT("in the shelf library.") + vbNewLine + _
                                        TT("The balancing cannot be saved until the locking of the shelf is not released.")
                        MsgBox(sDescription, MsgBoxStyle.Exclamation)
                    End If
                    GoTo ErrorHandler
                End If
                On Error GoTo ErrorHandler
                If bdoShelf Is Nothing Then
                    MsgBox(TT("A shelf could not be created! Please check the PTS") & vbNewLine & _
                           TT("Maybe the shelf plantype is not defined as a child of the station plantype."), MsgBoxStyle.OkOnly)
                    bRet = False
                    GoTo L_Exit
                End If
                lStep = 170
                ' The copied shelf is linked to the container area through a nodes relation, whose
                ' OID becomes sSCI_OID. The copy is then locked, walked to the shelf type and
                ' stripped of parts-bin relations before its OID is stored.
                bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "nodes")
                If IsSomethingBDO(bdoShelfLayout) Then
                    oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                Else
                    Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                End If
                lStep = 175

                m_oParent.LockObject(bdoShelf, CType(4, EPIPDCLIENTLib.EPLockMode), True)
                lStep = 180
                sTableName = bdoShelf.GetTableName()
                i = 1
                Do While (sTableName <> sTemp)
                    bdoShelf = bdoShelf.GetAttribute("relationobject2")
                    sTableName = bdoShelf.GetTableName()
                    i = i + 1
                    If (i > 10) Then
                        MsgBox(TT("The created shelf has the wrong plan type! Please check the PTS"), vbOKOnly)
                        bRet = False
                        GoTo L_Exit
                    End If
                Loop

                lDeleteShelfRelations(bdoShelf)
                lStep = 190
                oCShelf.sOIDReal = CStr(bdoShelf.GetAttribute("OID"))
            End If
            lStep = 200
            ' For each shelf there are three writes, in order. First the record on the layout
            ' object, only when the shelf data changed or on a save-as. Then the layout matrix,
            ' then the parts-bin relations. A False from any of them stops the whole shelf save
            ' with False.
            If oCShelf.DataHasChanged() Or m_oParent.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
                If Not lSaveShelfData(bdoShelfLayout, oCShelf) Then GoTo L_Exit
            End If
            lStep = 205
            If Not lSaveShelfLayoutData(bdoShelf, oCShelf) Then GoTo L_Exit
            lStep = 210
            If Not lSaveShelfRelations(oCShelf, bdoShelf, bSaveAs()) Then GoTo L_Exit
            lStep = 215
        Next
        lStep = 240
        ' Backup shelves missing from the current data, matched by real OID, are deleted on a
        ' normal save: unlocked, stripped of relations, then deleted. Shelves with a temporary OID
        ' never reached the server and are skipped.
        If IsSomething(oCDataBackup) Then
            If Not bSaveAs() Then
                For iCount = 1 To oCDataBackup.collShelves.Count
                    lStep = 250
                    bFound = False
                    For iCount2 = 1 To oCDAta.collShelves.Count
                        If oCDataBackup.collShelves.Item(iCount).sOIDReal = oCDAta.collShelves.Item(iCount2).sOIDReal Then
                            bFound = True
                            Exit For
                        End If
                    Next iCount2
                    If Not bFound Then
                        If Not oCDataMan.IsTempID(oCDataBackup.collShelves.Item(iCount).sOIDReal) Then
                            lStep = 260
                            With oCDataBackup.collShelves.Item(iCount)
                                'Container löschen
                                On Error Resume Next
                                ' Resume Next covers the lookup. If it fails, bdoShelf stays
                                ' Nothing and this shelf is skipped.
                                bdoShelf = Nothing
                                bdoShelf = m_oParent.oQueryMachine.GetObjectById(.sOIDReal)
                                On Error GoTo ErrorHandler
                                If IsSomethingBDO(bdoShelf) Then
                                    m_oParent.UnlockObject(bdoShelf, CType(18, EPIPDCLIENTLib.EPLockMode))
                                    lDeleteShelfRelations(bdoShelf)
                                    bdoShelf.Delete(1)
                                End If
                            End With
                            lStep = 270
                        End If
                    End If
                Next

            End If
        End If
        lStep = 280
        bRet = True

' Also reached by falling through after success; then Err.Number is 0 and control goes on to
' L_Exit. On an error, the lock number gets a message naming bdoShelf, and other numbers are
' reported with lStep. The method then returns False without stamping the modification date.
ErrorHandler:
        If Err.Number <> 0 Then
            If Err.Number = -2147220400 Then
                If Not (bdoShelf Is Nothing) Then
                    sDesc = String.Format(TT("The shelf '{0}' or one of its children could not be deleted because the shelf or one of its children is locked."), bdoShelf.GetAttribute("name"))
                Else
                    sDesc = TT("A shelf or one of its children could not be deleted because the shelf or one of its children is locked")
                End If
                MessageBox.Show(oCApp.frmmain, sDesc, TT("Error during save"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                gReportError(gFPrint("CE5_Save::SaveShelves Step %1", lStep), Err.Number, Err.Description)
            End If
            bRet = False
            oCCallStack.RemoveLast()
            SaveShelves = bRet
            Exit Function
        End If
L_Exit:

        ' Every exit without a pending error, successful or stopped through GoTo L_Exit, stamps
        ' the concept's modification date.
        m_oParent.oBDO_ManuConcept.SetAttribute("modificationdate", Now)
        oCCallStack.RemoveLast()
        SaveShelves = bRet
    End Function

    ''' <summary>
    ''' The same shelf save as SaveShelves, used with advanced material planning. A father relation
    ''' in an outside corner is resolved through the corner's container area, and old and new
    ''' placement are compared as container-area OID strings. Example: a shelf moved from an outside
    ''' corner of area A1 into A1 itself yields equal OIDs and keeps its layout link.
    ''' </summary>
    Friend Function SaveShelvesNew() As Boolean
        Dim oBDO_SCI As DOProjectRoot = Nothing
        Dim bdoShelf As DOProjectRoot = Nothing
        Dim oBDOMatRel As DOProjectRoot = Nothing
        Dim iCount2 As Integer = 0
        Dim sNewContainerArea As String = Nothing
        Dim sOldContainerArea As String = Nothing
        Dim oOldContainerAreaBDO As DOProjectRoot
        Dim oCBDO_LockInfo As IEPLockObject
        Dim oBDO_LockInfo As EPLockInfo
        Dim bFound As Boolean
        Dim iCount As Integer
        Dim lStep As Integer
        Dim i As Integer
        Dim oCDataBackup As CD_Data
        Dim oCShelf_bak As CD_Shelf
        Dim oCShelf As CD_Shelf
        Dim sName As String
        Dim bRet As Boolean = False
        Dim oCCS As C_CallStackColl = oCCallStack
        Dim bdoShelfLayout As DOProjectRoot
        Dim sDescription As String
        Dim sTemp2 As String
        Dim sTemp As String
        Dim sShfNumber As String
        Dim sTableName As String
        Dim sDesc As String
        Dim sFuncName As String = "CE5_Save::SaveShelvesNew"
        oCCS.Add(sFuncName)
        On Error GoTo ErrorHandler

        lStep = 0

        oCDataBackup = oCDataMan.GetDataBackup()

        lStep = 10
        sTemp = oConfig.GetPTType(enumConfiguration.PT_SHELF, "ergocompplantdefault") '= subcompitem
        sTemp2 = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf") '= nodes
        lStep = 20
        For iCount = 1 To oCDAta.collShelves.Count
            bdoShelfLayout = Nothing
            bdoShelf = Nothing
            oCShelf = oCDAta.collShelves.Item(iCount)
            lStep = 30
            ' oBDO_SCI is the container area holding the shelf: the father relation's own area, or
            ' the area behind its outside corner.
            If IsSomething(oCShelf.oFatherMatRel.oContainerArea) Then
                oBDO_SCI = m_oParent.oQueryMachine.GetObjectById(oCShelf.oFatherMatRel.oContainerArea.sOIDReal)
            ElseIf IsSomething(oCShelf.oFatherMatRel.oOutsideCorner) Then
                oBDO_SCI = m_oParent.oQueryMachine.GetObjectById(oCShelf.oFatherMatRel.oOutsideCorner.oContainerArea.sOIDReal)
            End If
            lStep = 40
            bFound = False
            If IsSomething(oCDataBackup) Then
                For iCount2 = 1 To oCDataBackup.collShelves.Count
                    If oCShelf.sOIDReal = oCDataBackup.collShelves.Item(iCount2).sOIDReal Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            lStep = 50
            If bFound And Not oCDataMan.IsTempID(oCShelf.sOIDReal) Then
                If oCDataMan.IsTempID(oCShelf.sSCI_OID) Then
                    bdoShelf = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oCShelf.sOIDReal)
                Else
                    bdoShelfLayout = m_oParent.oQueryMachine.GetObjectById(oCShelf.sSCI_OID)
                    bdoShelf = bdoShelfLayout.GetAttribute("relationobject2")
                End If
                'New generation of shelves gets name and short name
                sName = oCShelf.sName
                sShfNumber = oCShelf.sShfNumber
                bdoShelf.SetAttribute("name", sName)
                bdoShelf.SetAttribute("nameshort", sShfNumber)

                If oCDAta.oCSettings.lVialeVersion < VIALEVERSION200 And Not bSaveAs() Then
                    If IsSomethingBDO(bdoShelfLayout) Then
                        ' Before VIALEVERSION200, the backup shelf's station is found through its
                        ' area or through its outside corner's area. The old layout is deleted
                        ' only when that station still exists.
                        oCShelf_bak = oCDataBackup.collShelves.Item(iCount2)
                        If IsSomething(oCShelf_bak.oFatherMatRel.oContainerArea) Then
                            oBDOMatRel = m_oParent.oQueryMachine.GetObjectById(oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oContainerArea.oStation.sOIDReal())
                        ElseIf IsSomething(oCShelf_bak.oFatherMatRel.oOutsideCorner) Then
                            oBDOMatRel = m_oParent.oQueryMachine.GetObjectById(oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oOutsideCorner.oContainerArea.oStation.sOIDReal())
                        End If

                        If IsSomethingBDO(oBDOMatRel) Then
                            bdoShelfLayout.Delete(1)
                        End If
                    End If
                    bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "subcompitem")
                    If IsSomethingBDO(bdoShelfLayout) Then
                        oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                    Else
                        Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                    End If
                Else
                    ' VIAL 3+ Version
                    oCShelf_bak = oCDataBackup.collShelves.Item(iCount2)
                    ' sOldContainerArea and sNewContainerArea hold the OIDs of the backup area and
                    ' the current area. Each comes from the area itself or from its outside
                    ' corner's area.
                    If IsSomething(oCShelf_bak.oFatherMatRel.oContainerArea) Then
                        sOldContainerArea = oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oContainerArea.sOIDReal
                    ElseIf IsSomething(oCShelf_bak.oFatherMatRel.oOutsideCorner) Then
                        sOldContainerArea = oCDataBackup.collShelves.Item(iCount2).oFatherMatRel.oOutsideCorner.oContainerArea.sOIDReal
                    End If
                    If IsSomething(oCShelf.oFatherMatRel.oContainerArea) Then
                        sNewContainerArea = oCShelf.oFatherMatRel.oContainerArea.sOIDReal
                    ElseIf IsSomething(oCShelf.oFatherMatRel.oOutsideCorner) Then
                        sNewContainerArea = oCShelf.oFatherMatRel.oOutsideCorner.oContainerArea.sOIDReal
                    End If
                    ' Equal area OIDs keep the link. Otherwise a normal save deletes the old
                    ' layout (if the old area still exists) and links the shelf anew, and a
                    ' save-as copies the shelf.
                    If sOldContainerArea = sNewContainerArea Then
                        'just move the shelfs if the station changed
                    Else
                        If Not bSaveAs() Then
                            If IsSomethingBDO(bdoShelfLayout) Then
                                'Delete the SubCompItem and recreate the relation
                                oOldContainerAreaBDO = m_oParent.oQueryMachine.GetObjectById(sOldContainerArea)
                                If IsSomethingBDO(oOldContainerAreaBDO) Then
                                    bdoShelfLayout.Delete(1)
                                End If
                            End If
                            bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "subcompitem")
                            If IsSomethingBDO(bdoShelfLayout) Then
                                oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                            Else
                                Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                            End If
                        Else
                            lStep = 80
                            bdoShelf = m_oParent.oQueryMachine.GetObjectById(oCShelf.sOIDReal)
                            lStep = 100
                            ' The copy, the parts-bin cleanup and the ten-step ergocompbase walk
                            ' repeat the save-as branch of SaveShelves.
                            bdoShelfLayout = bdoShelf.Copy(4, oBDO_SCI)
                            DeleteNodesToPartbins(bdoShelfLayout)
                            lStep = 110
                            If bdoShelfLayout Is Nothing Then
                                MsgBox(TT("A shelf could not be created! Please check the PTS"))
                                bRet = False
                                GoTo L_Exit
                            End If
                            lStep = 120
                            oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                            lStep = 125
                            bdoShelf = bdoShelfLayout.GetAttribute("ergocompbase")
                            m_oParent.LockObject(bdoShelf, CType(18, EPIPDCLIENTLib.EPLockMode), True)
                            sTableName = bdoShelf.GetTableName()
                            i = 1
                            Do While (sTableName <> sTemp)
                                bdoShelf = bdoShelf.GetAttribute("ergocompbase")
                                sTableName = bdoShelf.GetTableName()
                                i = i + 1
                                If (i > 10) Then
                                    MsgBox(TT("The created shelf is of a wrong plantype! Please check your balancing configuration"), vbOKOnly)
                                    bRet = False
                                    GoTo L_Exit
                                End If
                            Loop

                            lStep = 130

                            oCShelf.sOIDReal = CStr(bdoShelf.GetAttribute("OID"))
                            'Name is also set
                            lSetAttribute(bdoShelf, "name", oCShelf.sName())
                            lStep = 131
                            lDeleteShelfRelations(bdoShelf)
                        End If
                    End If
                End If
            Else
                'The new shelf is copied from the original library
                lStep = 140
                ' A new shelf is skipped when no shelf library is available.
                If m_oParent.oBDO_ShelfLibrary Is Nothing Then Continue For
                bdoShelf = m_oParent.oBDO_ShelfLibrary.GetChild("nodes", oCShelf.sTemplateOID)

                lStep = 150
                If bdoShelf Is Nothing Then
                    MsgBox(TT("The used shelf could not be copied from the shelf library.") & vbNewLine & _
                            TT("Maybe you don't have enough user rights."))
                    bRet = False
                    GoTo L_Exit
                End If

                sTableName = bdoShelf.GetTableName()
                i = 1
                Do While (sTableName <> sTemp)
                    bdoShelf = bdoShelf.GetAttribute("relationobject2")
                    sTableName = bdoShelf.GetTableName()
                    i = i + 1
                    If (i > 10) Then
                        MsgBox(TT("The created shelf has the wrong plan type! Please check the PTS"), vbOKOnly)
                        bRet = False
                        GoTo L_Exit
                    End If
                Loop

                'Name is also set
                sName = oCShelf.sName
                sShfNumber = oCShelf.sShfNumber
                bdoShelf.SetAttribute("name", sName)
                bdoShelf.SetAttribute("nameshort", sShfNumber)

                lStep = 160

                'check directly if an error has occured
                On Error Resume Next

                ' Resume Next covers only the Copy. On a lock failure the lock info is read from
                ' the library shelf, which bdoShelf still refers to.
                bdoShelf = bdoShelf.Copy(136, oBDO_SCI)
                If Err.Number <> 0 Then
                    If Err.Number = -2147220400 Then
                        Err.Clear()
                        oCBDO_LockInfo = bdoShelf
                        oBDO_LockInfo = oCBDO_LockInfo.IsObjectLocked

                        sDescription = gFPrint(TT("The shelf '%1' was locked by"), oCShelf.sName()) + vbNewLine + _
                                        gFPrint(TT("user '%1', computer: '%2'"), oBDO_LockInfo.bstrUserName, oBDO_LockInfo.bstrComputerName) + vbNewLine + _
                                        TT("in the shelf library.") + vbNewLine + _
                                        TT("The balancing cannot be saved until the locking of the shelf is not released.")
                        MsgBox(sDescription, MsgBoxStyle.Exclamation)
                    End If
                    GoTo ErrorHandler
                End If
                On Error GoTo ErrorHandler
                If bdoShelf Is Nothing Then
                    MsgBox(TT("A shelf could not be created! Please check the PTS") & vbNewLine & _
                           TT("Maybe the shelf plantype is not defined as a child of the station plantype."), MsgBoxStyle.OkOnly)
                    bRet = False
                    GoTo L_Exit
                End If
                lStep = 170
                bdoShelfLayout = AddChild(oBDO_SCI, bdoShelf, "nodes")
                If IsSomethingBDO(bdoShelfLayout) Then
                    oCShelf.sSCI_OID = CStr(bdoShelfLayout.GetAttribute("OID"))
                Else
                    Err.Raise(999, "CE5_Save::SaveShelves", TT("The shelf could not be created!"))
                End If
                lStep = 175

                m_oParent.LockObject(bdoShelf, CType(4, EPIPDCLIENTLib.EPLockMode), True)
                lStep = 180
                sTableName = bdoShelf.GetTableName()
                i = 1
                Do While (sTableName <> sTemp)
                    bdoShelf = bdoShelf.GetAttribute("relationobject2")
                    sTableName = bdoShelf.GetTableName()
                    i = i + 1
                    If (i > 10) Then
                        MsgBox(TT("The created shelf has the wrong plan type! Please check the PTS"), vbOKOnly)
                        bRet = False
                        GoTo L_Exit
                    End If
                Loop

                lDeleteShelfRelations(bdoShelf)
                lStep = 190
                oCShelf.sOIDReal = CStr(bdoShelf.GetAttribute("OID"))
            End If
            lStep = 200
            ' Data record, layout matrix and relations are written in the same order, and with the
            ' same stop-on-False rule, as in SaveShelves.
            If oCShelf.DataHasChanged() Or m_oParent.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
                If Not lSaveShelfData(bdoShelfLayout, oCShelf) Then GoTo L_Exit
            End If
            lStep = 205
            If Not lSaveShelfLayoutData(bdoShelf, oCShelf) Then GoTo L_Exit
            lStep = 210
            If Not lSaveShelfRelations(oCShelf, bdoShelf, bSaveAs()) Then GoTo L_Exit
            lStep = 215
        Next
        lStep = 240
        ' Shelves that only the backup holds are deleted exactly as in SaveShelves.
        If IsSomething(oCDataBackup) Then
            If Not bSaveAs() Then
                For iCount = 1 To oCDataBackup.collShelves.Count
                    lStep = 250
                    bFound = False
                    For iCount2 = 1 To oCDAta.collShelves.Count
                        If oCDataBackup.collShelves.Item(iCount).sOIDReal = oCDAta.collShelves.Item(iCount2).sOIDReal Then
                            bFound = True
                            Exit For
                        End If
                    Next iCount2
                    If Not bFound Then
                        If Not oCDataMan.IsTempID(oCDataBackup.collShelves.Item(iCount).sOIDReal) Then
                            lStep = 260
                            With oCDataBackup.collShelves.Item(iCount)
                                'Container löschen
                                On Error Resume Next
                                bdoShelf = Nothing
                                bdoShelf = m_oParent.oQueryMachine.GetObjectById(.sOIDReal)
                                On Error GoTo ErrorHandler
                                If IsSomethingBDO(bdoShelf) Then
                                    m_oParent.UnlockObject(bdoShelf, CType(18, EPIPDCLIENTLib.EPLockMode))
                                    lDeleteShelfRelations(bdoShelf)
                                    bdoShelf.Delete(1)
                                End If
                            End With
                            lStep = 270
                        End If
                    End If
                Next

            End If
        End If
        lStep = 280
        bRet = True

' Fall-through and error exits behave as in SaveShelves; the report still names SaveShelves
' together with the step number.
ErrorHandler:
        If Err.Number <> 0 Then
            If Err.Number = -2147220400 Then
                If Not (bdoShelf Is Nothing) Then
                    sDesc = String.Format(TT("The shelf '{0}' or one of its children could not be deleted because the shelf or one of its children is locked."), bdoShelf.GetAttribute("name"))
                Else
                    sDesc = TT("A shelf or one of its children could not be deleted because the shelf or one of its children is locked")
                End If
                MessageBox.Show(oCApp.frmmain, sDesc, TT("Error during save"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                gReportError(gFPrint("CE5_Save::SaveShelves Step %1", lStep), Err.Number, Err.Description)
            End If
            bRet = False
            oCCallStack.RemoveLast()
            SaveShelvesNew = bRet
            Exit Function
        End If
L_Exit:

        ' The modification date is stamped on every exit without a pending error.
        m_oParent.oBDO_ManuConcept.SetAttribute("modificationdate", Now)
        oCCallStack.RemoveLast()
        SaveShelvesNew = bRet
    End Function

    ''' <summary>
    ''' Cleans a freshly copied shelf layout. From its ergocompbase it walks the nodes children and
    ''' deletes each child whose base is of the logical parts-bin type. Nothing is thrown: a missing
    ''' layout or missing children ends quietly, and any exception is only logged. The log names the
    ''' shelf OID, or TT("(unknown)") when the failure came before the OID was read.
    ''' </summary>
    Private Sub DeleteNodesToPartbins(ByVal sciShelf As DOProjectRoot)
        Dim sntShelf As String
        If sciShelf Is Nothing Then
            Exit Sub
        End If
        sntShelf = TT("(unknown)")
        Try
            Dim dftShelf As DOProjectRoot = Nothing
            dftShelf = sciShelf.GetAttribute("ergocompbase")
            sntShelf = CStr(dftShelf.GetAttribute("oid"))
            Dim mixPartsBinsColl As EPIPDCLIENTLib.IEnumBaseDataObject = Nothing
            mixPartsBinsColl = dftShelf.GetChildren("nodes")
            If mixPartsBinsColl Is Nothing Then
                Exit Sub
            End If
            Dim dftPartsBin As DOProjectRoot = Nothing
            dftPartsBin = mixPartsBinsColl.GetSingleNext()
            Dim dftTemp As DOProjectRoot
            Do While Not dftPartsBin Is Nothing
                dftTemp = Nothing
                dftTemp = dftPartsBin.GetAttribute("ergocompbase")
                If Not dftTemp Is Nothing Then
                    If gIsTypeOk(dftTemp, enumConfiguration.PT_LOGICAL_PARTSBIN, False) Then
                        dftPartsBin.Delete(1)
                    End If
                End If
                dftPartsBin = mixPartsBinsColl.GetSingleNext()
            Loop
        Catch exc As Exception
            Dim sDesc As String = String.Format(TT("When copying shelf {0}, one or more of its partsbin children could not be deleted"), sntShelf)
            Dim sCapt As String = TT("Exception in CE5_ClientSave.DeletePartbins")
            oCApp.Log(sDesc, sCapt)
        End Try

    End Sub

    ''' <summary>
    ''' Makes the shelf's parts-bin relations match its levels. A shelf also in the backup with a
    ''' real OID, outside a save-as, is compared by sShelfRelationOID: new or temporary relations
    ''' are created, matched ones updated, and unmatched backup ones removed. Otherwise every
    ''' relation is created. Example: current r1 on level 1 plus a temporary one on level 2, backup
    ''' r1 and r3: r1 updated, the temporary one created, r3 removed.
    ''' </summary>
    Private Function lSaveShelfRelations(ByRef oShelf As CD_Shelf, ByRef bdoShelf As DOProjectRoot, ByRef bSaveAs As Boolean) As Boolean
        Dim bdoBDO As DOProjectRoot
        Dim bdoBDO2 As DOProjectRoot
        Dim bdoOldShelf As DOProjectRoot
        Dim oCMR As CD_MaterialRelation
        Dim oCMR2 As CD_MaterialRelation
        Dim oCS As CD_Shelf
        lSaveShelfRelations = True
        Dim bCreateAllShelves As Boolean = True
        Dim sPartBinType As String = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf")

        Dim sPartBinRelAtt As String = oConfig.GetAttName(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "note", "internalbalancingdata")

        Dim bFound As Boolean

        Dim i1 As Integer
        Dim i2 As Integer

        ' The relation type gets a "_reverse" suffix unless it already contains one. For example,
        ' albspec_partsbin_positioned_in_shelf becomes
        ' albspec_partsbin_positioned_in_shelf_reverse.
        If InStr(sPartBinType, "_reverse") = 0 Then
            sPartBinType = sPartBinType + "_reverse"
        End If

        ' For a new balancing the backup is not consulted, so oCS stays Nothing and every relation
        ' is created below.
        If Not oCDAta.IsNewBalancing Then
            oCS = oCDataMan.GetDataBackup.GetObjFromOID(oShelf.sOID)
        End If

        If IsSomething(oCS) And Not bSaveAs Then
            If Not oCDataMan.IsTempID(oCS.sOIDReal) Then
                'Vergleichen der alten Shelf-Relation (oCS) mit der neuen (oShelf)
                bCreateAllShelves = False
                bdoOldShelf = m_oParent.oQueryMachine.GetObjectById(oCS.sOIDReal)
                For i1 = 1 To oShelf.lShelfLevelsCount
                    For Each oCMR In oShelf(i1)
                        ' In the two master modes, relations that are not set or not visible in
                        ' their container area are skipped, so only visible bins get a shelf
                        ' relation.
                        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
                          Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            If Not IsSomething(oCMR) Then Continue For
                            If Not oCMR.bIsVisibleInContainerArea Then Continue For
                        End If

                        bFound = False
                        For i2 = 1 To oCS.lShelfLevelsCount
                            For Each oCMR2 In oCS(i2)
                                If oCMR2 Is Nothing Then
                                Else
                                    If oCMR.sShelfRelationOID = oCMR2.sShelfRelationOID Then
                                        bFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If bFound Then Exit For
                        Next i2
                        'Relation noch nicht vorhanden
                        If Not bFound Or oCDataMan.IsTempID(oCMR.sShelfRelationOID) Then
                            ' A relation to be created needs a container. Without one, error 998
                            ' is raised and propagates to the caller's error handler.
                            If oCMR.HasContainer Then
                                bdoBDO2 = m_oParent.oQueryMachine.GetObjectById(oCMR.oMaterial.oContainer.sOID)
                                bdoBDO = AddChild(bdoShelf, bdoBDO2, sPartBinType)
                                oCMR.SetShelfRelationOID(CStr(bdoBDO.GetAttribute("OID")))
                            Else
                                Err.Raise(998, "CE5_Save::lSaveShelfRelations", gFPrint(TT("CE5_Save::lSaveShelfRelations: No parts bins found for %1."), oCMR.GetID))
                            End If
                            If Not lSaveShelfRelationsForLayout(bdoShelf, oCMR, CE5_Save.enumSaveRelationForLayoutOption.SR_CREATE) Then GoTo lError000
                        Else
                            'Relation updaten
                            bdoBDO = m_oParent.oQueryMachine.GetObjectById(oCMR.sShelfRelationOID)
                            If Not lSaveShelfRelationsForLayout(bdoShelf, oCMR, CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE) Then GoTo lError000
                        End If

                        ' Created or updated, the relation object gets the concept as owner and a
                        ' record of the relation's UUID followed by its shelf level. For example,
                        ' a relation on level 2 stores its UUID, then 2.
                        If IsSomethingBDO(bdoBDO) Then
                            bdoBDO.SetAttribute("ownerergoitem", m_oParent.oBDO_ManuConcept)
                            Dim sMatAtt As String = ""
                            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oCMR.sInternalUUID)
                            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oCMR.lShelfLevel))
                            lSetAttribute(bdoBDO, sPartBinRelAtt, sMatAtt, enumDataType.TYPE_STRING)
                        Else
                            Err.Raise(997, "CE5_Save::lSaveShelfRelations", gFPrint(TT("CE5_Save::lSaveShelfRelations: No DPE shelf was found for %1."), oCMR.sOID))
                        End If
                    Next oCMR
                Next i1
                'Nach ALT umkehren
                For i1 = 1 To oCS.lShelfLevelsCount
                    ' Reverse pass over the backup shelf: a backup relation counts as found if
                    ' some current relation has its OID, or if its own OID is empty.
                    For Each oCMR In oCS(i1)
                        bFound = False
                        For i2 = 1 To oShelf.lShelfLevelsCount
                            For Each oCMR2 In oShelf(i2)
                                If oCMR2 Is Nothing Then
                                Else
                                    If oCMR2.sShelfRelationOID = oCMR.sShelfRelationOID Or oCMR.sShelfRelationOID = "" Then
                                        bFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If bFound Then Exit For
                        Next i2

                        ' After the search oCMR2 still holds the matched current relation when
                        ' bFound is True. In the master modes, a match that is missing or not
                        ' visible in its container area is therefore treated as gone.
                        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
                           Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            If Not IsSomething(oCMR2) Then
                                bFound = False
                            Else
                                If Not oCMR2.bIsVisibleInContainerArea Then
                                    bFound = False
                                End If
                            End If
                        End If

                        ' Gone relations are removed as nodes children of the old shelf, and their
                        ' graphic relations are deleted through SR_DELETE.
                        If bFound = False Then
                            If IsSomethingBDO(bdoOldShelf) Then
                                bdoBDO = m_oParent.oQueryMachine.GetObjectById(oCMR.sShelfRelationOID)
                                If IsSomethingBDO(bdoOldShelf) And IsSomethingBDO(bdoBDO) Then
                                    bdoOldShelf.RemoveChild("nodes", bdoBDO)
                                End If
                            End If
                            If Not lSaveShelfRelationsForLayout(bdoOldShelf, oCMR, CE5_Save.enumSaveRelationForLayoutOption.SR_DELETE) Then GoTo lError000
                        End If
                    Next oCMR
                Next i1

            End If
        End If

        If bCreateAllShelves Then


            For i1 = 1 To oShelf.lShelfLevelsCount
                For Each oCMR In oShelf(i1)
                    ' Here relations without a container are skipped, whereas the comparing path
                    ' above raises error 998 for them.
                    If oCMR.HasContainer Then
                        bdoBDO2 = m_oParent.oQueryMachine.GetObjectById(oCMR.oMaterial.oContainer.sOID)
                        bdoBDO = AddChild(bdoShelf, bdoBDO2, sPartBinType)

                        oCMR.SetShelfRelationOID(CStr(bdoBDO.GetAttribute("OID")))

                        bdoBDO.SetAttribute("ownerergoitem", m_oParent.oBDO_ManuConcept)


                        Dim sMatAtt As String = ""

                        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oCMR.sInternalUUID)
                        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oCMR.lShelfLevel))
                        lSetAttribute(bdoBDO, sPartBinRelAtt, sMatAtt, enumDataType.TYPE_STRING)

                        If Not lSaveShelfRelationsForLayout(bdoShelf, oCMR, CE5_Save.enumSaveRelationForLayoutOption.SR_CREATE) Then GoTo lError000
                    End If
                Next oCMR
            Next i1
        End If

        lSaveShelfRelations = True
        GoTo lExitOK
' Any failed graphic-relation step leaves the function with False, and the caller then stops the
' shelf save.
lError000:
        lSaveShelfRelations = False
lExitOK:

    End Function
    ''' <summary>
    ''' Writes the shelf's father relation as a '|'-joined record under internalbalancingdata on the
    ''' layout object. It holds fixed zeros for the container counts, then fixed width and length,
    ''' the fix and planned flags, a zero, side and station sequence number. Position and
    ''' fixed-position flags follow and, with advanced material planning in an outside corner, the
    ''' same three-field corner block as for material relations.
    ''' </summary>
    Private Function lSaveShelfData(ByRef sciShelf As DOProjectRoot, ByRef oShelf As CD_Shelf) As Boolean
        Dim oCStat As CD_Station = Nothing
        Dim sShelfRelationAtt As String = "internalbalancingdata"

        oShelf.oFatherMatRel.GetStation(oCStat)

        Dim sMatAtt As String = Nothing
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Staplung
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Hinterherstellen
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Anzahl entlang eines Bandes
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Anzahl wieviel werden beschickt
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Rotation
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        'Feste Breite und Länge
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.dFixWidth))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.dFixLength))
        'Fest
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oShelf.oFatherMatRel.bFix)))
        'Geplant
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oShelf.oFatherMatRel.bPlanned)))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.eSide))

        ' The father relation's station sequence number is refreshed from the station that
        ' GetStation returns, before it is written.
        oShelf.oFatherMatRel.lStationSequenceNumber = oCStat.GetSequenceNumber()
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.lStationSequenceNumber))
        If oFeature.IsAdvMatPlan Then
            If Not (oShelf.oFatherMatRel.oOutsideCorner Is Nothing) Then
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "0")
            ElseIf Not (oShelf.oFatherMatRel.oContainerArea Is Nothing) Then
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.X))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.Y))
            Else
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.X))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.Y))
            End If
        Else
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.X))
            sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(oShelf.oFatherMatRel.pGeometry.Y))
        End If

        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oShelf.oFatherMatRel.bFixPos)))
        sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CShort(oShelf.oFatherMatRel.bFixSide)))

        If oFeature.IsAdvMatPlan Then
            If Not (oShelf.oFatherMatRel.oOutsideCorner Is Nothing) Then
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", "1")
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", CStr(CInt(oShelf.oFatherMatRel.bContainerIsVisibleInOC)))
                sMatAtt = oCMPASupport.gAddStringItem(sMatAtt, "|", oShelf.oFatherMatRel.oOutsideCorner.GetPageCount(oShelf.oFatherMatRel))
            End If

        End If


        ' The result of lSetAttribute, which has already reported any failure, becomes the return
        ' value.
        If lSetAttribute(sciShelf, sShelfRelationAtt, sMatAtt) Then
            lSaveShelfData = True
        Else
            lSaveShelfData = False
        End If
    End Function

    ''' <summary>
    ''' Writes the shelf's placement matrix onto its layout object. Outside a save-as it does
    ''' nothing when the whole layout is fixed or the shelf layout has not changed; on a save-as it
    ''' always writes. Errors are raised rather than returned, so the caller's error handler reports
    ''' them. Every path that does not raise returns True.
    ''' </summary>
    Private Function lSaveShelfLayoutData(ByRef bdoShelf As DOProjectRoot, ByRef oShelf As CD_Shelf) As Boolean
        Dim lStat As Integer = 0
        Dim aaEPGrpc As tagEPGraphicInformation = Nothing
        Dim oShelfLayout As DOProjectRoot
        Dim dAngle As Double
        Dim oIEPGrpc As IEPGraphicData
        If m_oParent.eE5Status <> enumE5ConnectionStatus.SS_SAVE_AS Then
            If oCDAta.bFixLayout Then GoTo L_Exit
            If Not oShelf.LayoutHasChanged() Then GoTo L_Exit
        End If


        ' By this point the layout object must have a real OID; a temporary one raises error 955.
        If (oCDataMan.IsTempID(oShelf.sSCI_OID)) Then
            Err.Raise(955, "CE5_Save::lSaveShelfLayoutData", gFPrint(TT("SubCompItem of shelf '%1' has an TempID!"), oShelf.sName()))
        End If

        oShelfLayout = m_oParent.oQueryMachine.GetObjectById(oShelf.sSCI_OID)

        ' The left side means no rotation; any other side means a half turn.
        If oShelf.oFatherMatRel.eSide = enumSide.S_LEFT Then
            dAngle = 0
        Else
            dAngle = Pi
        End If

        ' A rotation in the X-Y plane. Entries 0, 1, 4 and 5 hold the cosine and sine of the angle
        ' rounded to five places, entry 10 is 1, and entries 12 to 14 carry the father relation's
        ' real position. Example: for the right side cos(Pi) gives -1, and sin(Pi), about 1.2E-16,
        ' rounds to 0, so X and Y are both negated.
        InitEPGraphicInformationMatrix(aaEPGrpc)   ' call this after declarations
        aaEPGrpc.dblMatrix(0) = Math.Round(Math.Cos(dAngle), 5)
        aaEPGrpc.dblMatrix(1) = Math.Round(Math.Sin(dAngle), 5)
        aaEPGrpc.dblMatrix(2) = 0
        aaEPGrpc.dblMatrix(4) = Math.Round(-Math.Sin(dAngle), 5)
        aaEPGrpc.dblMatrix(5) = Math.Round(Math.Cos(dAngle), 5)
        aaEPGrpc.dblMatrix(6) = 0
        aaEPGrpc.dblMatrix(8) = 0
        aaEPGrpc.dblMatrix(9) = 0
        aaEPGrpc.dblMatrix(10) = 1
        aaEPGrpc.dblMatrix(12) = oShelf.oFatherMatRel.pGeometry.RealX
        aaEPGrpc.dblMatrix(13) = oShelf.oFatherMatRel.pGeometry.RealY
        aaEPGrpc.dblMatrix(14) = oShelf.oFatherMatRel.pGeometry.RealZ

        oIEPGrpc = oShelfLayout
        ' SetAllGraphicAttributes reports success through lStat; any value other than 1 raises
        ' error 972.
        Call oIEPGrpc.SetAllGraphicAttributes(1, lStat, aaEPGrpc)
        If Not lStat = 1 Then
            Err.Raise(972, "CE5_Save::lSaveShelfLayoutData", gFPrint(TT("Layout information of shelf '%1' could not be written"), oShelf.sName()))
        End If

L_Exit:
        Return True

    End Function

    ''' <summary>
    ''' Strips a shelf of its parts-bin links in two passes and always returns True. First every
    ''' relation of the reverse parts-bin type is deleted. Then the children reached through the
    ''' parts-bin relation type ("nodes" from VIALEVERSION300 on, a configured type before) are
    ''' checked. When their relationobject2 is a container or a logical parts bin, older versions
    ''' delete the relation and newer ones delete the target object itself.
    ''' </summary>
    Private Function lDeleteShelfRelations(ByRef bdoShelf As DOProjectRoot) As Boolean
        Dim sFunction As String = "CE5_Save::lDeleteShelfRelations"
        Dim oCCS As C_CallStackColl = oCCallStack
        oCCS.Add(sFunction)
        Dim sInLinieType As String = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf")
        Dim sRelationTypeToPartsBin As String

        If oCDAta.oCSettings.lVialeVersion >= VIALEVERSION300 Then
            sRelationTypeToPartsBin = "nodes"
        Else
            sRelationTypeToPartsBin = oConfig.GetPTType(enumConfiguration.PT_RELATION_FROM_CONTAINERAREA_TO_PARTSBIN, "balancing_resource_consistsof_resource")
        End If
        Dim bdoRelations As IEPEnumBaseDataObject
        Dim bdoRelation As DOProjectRoot
        ' The suffix "_reverse" is always appended here, unlike in lSaveShelfRelations, which
        ' first checks whether the configured type already contains it.
        bdoRelations = bdoShelf.GetAllChildren(sInLinieType & "_reverse")

        If Not bdoRelations Is Nothing Then
            bdoRelation = bdoRelations.GetSingleNext()
            Do While Not bdoRelation Is Nothing
                bdoRelation.Delete(1)
                bdoRelation = bdoRelations.GetSingleNext()
            Loop
        End If

        'Switched from GetAttributes to GetAllChildren
        bdoRelations = bdoShelf.GetAllChildren(sRelationTypeToPartsBin)
        Dim bdoType As DOProjectRoot
        If Not bdoRelations Is Nothing Then
            bdoRelation = bdoRelations.GetSingleNext()
            Do While (Not bdoRelation Is Nothing)
                Dim bDelete As Boolean = False
                If oCDAta.oCSettings.lVialeVersion < VIALEVERSION300 Then
                    bdoType = bdoRelation.GetAttribute("relationobject2")
                    If gIsTypeOk(bdoType, enumConfiguration.PT_CONTAINER, True) Or gIsTypeOk(bdoType, enumConfiguration.PT_LOGICAL_PARTSBIN, False) Then bDelete = True
                    If bDelete Then bdoRelation.Delete(1)
                Else
                    bdoType = bdoRelation.GetAttribute("relationobject2")
                    If gIsTypeOk(bdoType, enumConfiguration.PT_CONTAINER, True) Or gIsTypeOk(bdoType, enumConfiguration.PT_LOGICAL_PARTSBIN, False) Then bDelete = True
                    If bDelete Then bdoType.Delete(1)
                End If
                bdoRelation = bdoRelations.GetSingleNext()
            Loop
        End If

        lDeleteShelfRelations = True
        oCCallStack.RemoveLast()
    End Function

    Friend Sub SaveStations()
        m_oSaveStations.SaveStations()
    End Sub


    ''' <summary>
    ''' Shared helper used for every parent-child link in this class. A Nothing result is turned
    ''' into an exception, so every failure takes the same path. That path reads the plant types of
    ''' parent and child and the parent's type set, then throws a ConfigurationProblemException
    ''' naming the relation and both types, with the original exception inside.
    ''' </summary>
    Friend Shared Function AddChild(ByVal bdoParent As DOProjectRoot, ByVal bdoChild As DOProjectRoot, ByVal sRelationName As String) As DOProjectRoot
        Dim TReferenz As DOProjectRoot = Nothing
        Dim bError As Boolean = False
        Try
            TReferenz = bdoParent.AddChild(sRelationName, bdoChild)

            If IsNothing(TReferenz) Then
                Throw New System.NullReferenceException
            End If

            Return TReferenz
        Catch ex As Exception
            Dim bdoTypeParent As DOProjectRoot = bdoParent.GetAttribute("ergoplantype")
            Dim bdoTypeChild As DOProjectRoot = bdoChild.GetAttribute("ergocompbase")
            bdoTypeChild = bdoTypeChild.GetAttribute("ergoplantype")
            Dim bdoTypeSet As DOProjectRoot = bdoTypeParent.GetAttribute("ergoplantypeset")
            Dim sparent As String = CStr(bdoTypeParent.GetAttribute("name"))
            Dim schild As String = CStr(bdoTypeChild.GetAttribute("name"))
            Dim stypeSet As String = CStr(bdoTypeSet.GetAttribute("name"))
            Dim sMsg As String = String.Format(TT("Could not create parent-child relation between {0} and {1}."), sparent, schild)
            Dim sDetailedMsg As String = String.Format(TT("Relation {0} could not be created between {1} and {2}. Please check this PTS: {3}"), sRelationName, sparent, schild, stypeSet)
            Throw New ConfigurationProblemException(sMsg, sDetailedMsg, ex)
        End Try


    End Function

    ''' <summary>
    ''' Keeps the graphic relations of a shelf part, one per CD_GraphicInfo, in step with the
    ''' relation, through the material-area saver. SR_UPDATE compares with the backup relation by
    ''' graphic-info OID: backup entries with real OIDs that are missing now are deleted, current
    ''' entries also in the backup with a real OID are updated, and the rest are created. Example:
    ''' backup g1, g2 and current g1 plus a temporary g3 give g2 deleted, g1 updated, g3 created.
    ''' </summary>
    Private Function lSaveShelfRelationsForLayout(ByRef bdoShelf As DOProjectRoot, ByRef oMatRelation As CD_MaterialRelation, ByRef eSaveOption As enumSaveRelationForLayoutOption) As Boolean
        Select Case eSaveOption
            Case enumSaveRelationForLayoutOption.SR_CREATE
                'Create a DPE of E5-Server (ergositemslot) to represent a data area in the PCD.
                For Each oRel As CD_GraphicInfo In oMatRelation.collGraphicRelationOIDs
                    If Not m_oSaveMatAreas.lSaveContainerArea_CreateRelation(bdoShelf, oRel) Then
                        GoTo ERROR_FUNC
                    End If
                Next oRel
            Case enumSaveRelationForLayoutOption.SR_DELETE
                Dim oOldMatRel As CD_MaterialRelation
                'Take the material relation to know important properties
                For Each oRel As CD_GraphicInfo In oMatRelation.collGraphicRelationOIDs
                    oOldMatRel = oCDAta.colMaterialRelations.Item(oMatRelation.sOID)
                    If Not m_oSaveMatAreas.lSaveContainerArea_DeleteRelation(bdoShelf, oRel, oMatRelation) Then
                        GoTo ERROR_FUNC
                    End If
                Next oRel
            Case enumSaveRelationForLayoutOption.SR_UPDATE
                Dim oMatRelationBackup As CD_MaterialRelation = oCDataMan.GetDataBackup().GetObjFromOID(oMatRelation.sOID)
                'Delete all DPE of one type which are not longer used
                For Each oRel As CD_GraphicInfo In oMatRelationBackup.collGraphicRelationOIDs
                    If Not oCDataMan.IsTempID(oRel.sOID) Then
                        Dim bFound As Boolean = False
                        For Each oRel2 As CD_GraphicInfo In oMatRelation.collGraphicRelationOIDs
                            If oRel2.sOID = oRel.sOID Then
                                bFound = True
                                Exit For
                            End If
                        Next oRel2
                        If Not bFound Then
                            If Not m_oSaveMatAreas.lSaveContainerArea_DeleteRelation(bdoShelf, oRel, oMatRelation) Then
                                GoTo ERROR_FUNC
                            End If
                        End If
                    End If
                Next oRel
                'Save the other ones
                For Each oRel As CD_GraphicInfo In oMatRelation.collGraphicRelationOIDs
                    Dim bFound As Boolean = False
                    For Each oRel2 As CD_GraphicInfo In oMatRelationBackup.collGraphicRelationOIDs
                        If oRel.sOID = oRel2.sOID Then
                            bFound = True
                            Exit For
                        End If
                    Next oRel2
                    If bFound And Not oCDataMan.IsTempID(oRel.sOID) Then
                        If Not m_oSaveMatAreas.lSaveContainerArea_UpdateRelation(bdoShelf, oRel) Then GoTo ERROR_FUNC
                    Else
                        If Not m_oSaveMatAreas.lSaveContainerArea_CreateRelation(bdoShelf, oRel) Then
                            lSaveShelfRelationsForLayout = False

                            GoTo ERROR_FUNC
                        End If
                    End If
                Next oRel
            Case Else
                gDebugStop("This case must not happen!!")
                lSaveShelfRelationsForLayout = False
        End Select
        lSaveShelfRelationsForLayout = True
        Exit Function
' Reached only when a helper call failed. An error that is still set is reported, and the function
' returns False, because nothing sets it to True on this path.
ERROR_FUNC:
        If Err.Number <> 0 Then
            gReportError("CE5_Save:lSaveShelfRelationsForLayout", Err.Number, Err.Description, True)
            lSaveShelfRelationsForLayout = False
        End If

    End Function

    ''' <summary>
    ''' Decides oGlobalSettings.eTsaOption for this save. Data of VIALEVERSION301 always saves TSAs.
    ''' Otherwise only the ask option leads to a question, and the answer replaces that option, so
    ''' later saves do not ask again. The return value reports only a decision made in this call; an
    ''' option set earlier yields False.
    ''' </summary>
    Private Function CheckForSavingTSAs() As Boolean
        If oCDAta.oCSettings.lVialeVersion = VIALEVERSION301 Then
            oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs
            Return True
        Else
            If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_AskForTSAs Then
                Dim iResult As Integer = MsgBox(TT("Do you want to save TSAs?"), MsgBoxStyle.YesNo, TT("Save TSAs?"))
                If iResult = MsgBoxResult.Yes Then
                    oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs
                    Return True
                Else
                    oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the line-level settings. Setup times are multiplied by 60, like the concept times.
    ''' Body direction comes from the line when F_BODY_DIRECTION is set and is BD_RIGHT otherwise.
    ''' The stored viale_version is VIALEVERSION301 when TSAs are saved and VIALEVERSION300
    ''' otherwise, so the TSA decision made in PrepareForSave ends up on the line.
    ''' </summary>
    Friend Sub SaveProjectData()
        Dim sSetupTimeAtt As String = oConfig.GetAttNameEx(enumConfiguration.PT_LINE, "setuptime", "setuptime")
        Dim sSetupTimeRedAtt As String = oConfig.GetAttNameEx(enumConfiguration.PT_LINE, "setuptimereduced", "setuptimereduced")
        Dim sBodyDirectionAtt As String = oConfig.GetAttNameEx(enumConfiguration.PT_LINE, "bodydirection", "bodydirection")
        Dim sVialeVersionAtt As String = oConfig.GetAttNameEx(enumConfiguration.PT_LINE, "viale_version", "viale_version")
        Dim sFixLayout As String = oConfig.GetAttNameEx(enumConfiguration.PT_LINE, "alb_fix_layout", "alb_fix_layout")

        lSetAttributeEx(m_oParent.oBDO_Line, sSetupTimeAtt, oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTime * 60)
        lSetAttributeEx(m_oParent.oBDO_Line, sSetupTimeRedAtt, oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTimeReduced * 60)
        If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) Then
            lSetAttributeEx(m_oParent.oBDO_Line, sBodyDirectionAtt, oCDAta.oLine.eBodyDirection)
        Else
            lSetAttributeEx(m_oParent.oBDO_Line, sBodyDirectionAtt, enumBodyDirection.BD_RIGHT)
        End If

        If (oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs) Then
            lSetAttributeEx(m_oParent.oBDO_Line, "viale_version", VIALEVERSION301)
        Else
            lSetAttributeEx(m_oParent.oBDO_Line, "viale_version", VIALEVERSION300)
        End If

        lSetAttributeEx(m_oParent.oBDO_Line, sFixLayout, oCDAta.bFixLayout)


        ' The current filter is converted into its single-filter form, kept on oCDAta and written
        ' as text into the concept's nameshort.
        oCDAta.sLineBalancingFilter = oCDAta.ConvertCurrentFilter2SingleFilters(False)
        lSetAttributeEx(m_oParent.oBDO_ManuConcept, "nameshort", oCDAta.sLineBalancingFilter, enumDataType.TYPE_STRING)


    End Sub

    ''' <summary>
    ''' For each variant, maps every process OID reached by an e-line to its relation object. Two
    ''' e-lines to the same process return False at once, leaving later variants unsaved. Each
    ''' process of the graph with an e-line then has its relation object locked, gets an internal ID
    ''' and has its attributes saved; the unlock in Finally runs even when saving throws. A failed
    ''' lock returns False. Processes without an e-line are left as they are.
    ''' </summary>
    Public Function SaveProcessData() As Boolean
        SaveProcessData = True

        For Each pv As CD_ProductVariant In oCDAta.colProductVariant
            Dim bdoELines As List(Of CE5_Relation) = m_SaveProductVariant.GetRelationsToProcesses(pv)

            Dim dicELineModel As New Dictionary(Of String, DOProjectRoot)
            Dim bdoNewProcPlan As DOProjectRoot
            For Each bdoELine As CE5_Relation In bdoELines
                Dim sProcessOID As String = CStr(bdoELine.bdoTarget.GetAttribute("OID"))
                If dicELineModel.ContainsKey(sProcessOID) = False Then
                    dicELineModel.Add(sProcessOID, bdoELine.bdoRelation)
                Else
                    'multiply mapped virtual processes through e-lines => e-lines of second mapped process will not be saved
                    Return False
                End If
            Next
            'the dictionaries map e-lines to processes, so here for each process the e-line is found
            For Each oProcess As CD_Process In pv.collProcessGraph
                'all processes which have a relationship to an eLine
                If dicELineModel.TryGetValue(oProcess.sOIDReal(), bdoNewProcPlan) Then
                    If m_oParent.LockObject(bdoNewProcPlan, CType(16, EPIPDCLIENTLib.EPLockMode), True) Then
                        Try
                            oCDataMan.MakeInternalProcessID(oProcess)
                            m_SaveProductVariant.SaveRelPVProcAttributes(bdoNewProcPlan, oProcess)
                        Finally
                            m_oParent.UnlockObject(bdoNewProcPlan, CType(16, EPIPDCLIENTLib.EPLockMode))
                        End Try
                    Else
                        Return False
                    End If
                Else
                    '-> if project was changed in different instances, it could be that a process which was alive when the balancing started is offline, but it still has a process associated with it on the client (from old balancing data).

                End If
            Next oProcess
        Next pv
    End Function


    ''' <summary>
    ''' For each e-line of the variant, reads the internal ID stored on the relation. The first
    ''' process with the same sInternalID gets the relation target's OID as sOIDReal. Processes
    ''' without a match keep their OID.
    ''' </summary>
    Private Sub lUpdateProcessIDs(ByRef bdoNewProcPlan As DOProjectRoot, ByRef oPV As CD_ProductVariant)
        Dim bdoELines As List(Of CE5_Relation) = m_SaveProductVariant.GetRelationsToProcesses(oPV)

        For Each eLine As CE5_Relation In bdoELines
            Dim sInternalID As String = CStr(eLine.bdoRelation.GetAttribute(m_SaveProductVariant.sAttrIBD_RelPVProc))
            Dim sOIDTarget As String = CStr(eLine.bdoTarget.GetAttribute("OID"))

            For Each poProcess As CD_Process In oPV.collProcessGraph
                If poProcess.sInternalID = sInternalID Then
                    poProcess.sOIDReal = sOIDTarget
                    Exit For
                End If
            Next
        Next eLine

    End Sub

    ''' <summary>
    ''' Last step of a successful lSaveProject: the list of deleted stations is emptied once every
    ''' earlier step has run.
    ''' </summary>
    Public Function InitAfterSave() As Boolean
        oCDAta.oLine.collDeletedStations.RemoveAll()
        Return True
    End Function

    ''' <summary>
    ''' Runs the save steps in a fixed order, after the user has confirmed deleting unbalanced
    ''' standard processes. A helper that returns False causes a CE_SilentException, which ends the
    ''' save with False and no further message. COM errors with four known numbers become a
    ''' ConfigurationProblemException or InvalidOperationException with a user message. Other COM
    ''' errors and all other exceptions go up to SaveProject.
    ''' </summary>
    Private Function lSaveProject() As Boolean
        Dim iStep As Short = 10
        Dim bResult As Boolean
        Dim oStackTrace As New StackTrace(True)
        Try
            If Not AskForSaveUnbalancedStandardProcesses() Then
                Return False
            End If

            oCApp.ShowProgress(True, 1, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving project data"))
            ' Project data goes first, which stores the TSA decision on the line as viale_version.
            SaveProjectData()
            oCApp.ShowProgress(True, 80, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving standard processes"))
            ' Placed standard processes with temporary OIDs get a server copy here. This happens
            ' before the material relations are saved, because new ones are created from their
            ' process's real OID.
            SaveStandardProcesses(bSaveAs())
            oCApp.ShowProgress(True, 15, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving balancing"))
            SaveManufacturingConcept()
            If oFeature.IsFeatureSet(enumFeature.F_MODELMIX) Then
                oCApp.ShowProgress(True, 25, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving Product variants"))
            End If
            SaveProductVariants(bSaveAs())
            oCApp.ShowProgress(True, 35, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving stations"))
            ' Material relations are saved before the shelves, because the shelf relation records
            ' read each relation's internal UUID.
            SaveMatPlanungData()
            oCApp.ShowProgress(True, 50, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving Balance"))
            SaveStations()
            oCApp.ShowProgress(True, 84, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving material planning"))
            ' Work content is saved right after the stations; a False result aborts the save
            ' silently.
            If Not SaveAPlatzBelegung(bSaveAs()) Then Throw New CE_SilentException
            iStep = 20
            If oFeature.IsFeatureSet(enumFeature.F_SHELVES) Then
                oCApp.ShowProgress(True, 89, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving shelves"))
                If Not SaveShelves() Then Throw New CE_SilentException
            End If
            iStep = 30
            oCApp.ShowProgress(True, 93, TT("Save progress"), 0, 100, TT("Saving Data"), TT("Saving TSA precedence relations"))
            ' TSA relations are written through the shared module before the unbalanced standard
            ' processes are deleted on the server.
            If Not m_TSASave.SaveTSARelations() Then Throw New CE_SilentException
            DeleteUnbalancedStandardProcessesInE5()
            iStep = 40
            If Not InitAfterSave() Then Throw New CE_SilentException
            bResult = True
        Catch se As CE_SilentException
            bResult = False
        Catch ce As System.Runtime.InteropServices.COMException
            Dim sMsg As String
            If ce.ErrorCode = -2147220642 Then
                sMsg = TT("At least one attribute is missing.")
                Throw New ConfigurationProblemException(sMsg, "", ce)
            End If
            If ce.ErrorCode = -2147220480 Then
                sMsg = gFPrint(TT("The data could not be locked for saving.%1Please try at a later time!"), vbCrLf)
                Throw New InvalidOperationException(sMsg, ce)
            End If
            If ce.ErrorCode = -2147220977 Then
                sMsg = gFPrint(TT("The data is locked by another user. %1Please try at a later time!"), vbCrLf)
                Throw New InvalidOperationException(sMsg, ce)
            End If
            If ce.ErrorCode = -2147024809 Then
                sMsg = TT("Stations and workplaces cannot be created.")
                Throw New ConfigurationProblemException(sMsg, "", ce)
            End If
            Throw
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Interface entry point. Any exception left by lSaveProject is reported here, a
    ''' ProblemException through gReportProblem and anything else through gReportErrorEx, and the
    ''' result is False.
    ''' </summary>
    Public Function SaveProject() As Boolean Implements I_Save.SaveProject
        Try
            Return lSaveProject()
        Catch pe As ProblemException
            gReportProblem(pe)
            Return False
        Catch ex As Exception
            gReportErrorEx(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles standard processes that have no server object yet, marked by a temporary OID. One
    ''' not placed on a workplace is removed from its process graph and from the unbalanced list.
    ''' One that is placed gets a copy of its master standard process under the project root, and
    ''' the copy's OID becomes its real OID. If the master or the copy is not found, the temporary
    ''' OID stays.
    ''' </summary>
    Friend Sub SaveStandardProcesses(Optional ByRef bSaveAs As Boolean = False)
        'Copy process from C2C to ALB_ProcessManagement
        Dim openAsRoot As DOProjectRoot = oCDataMan.oCE5_Client.oBDO_Project

        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                If oProcess.bIsStandardProcess Then
                    If oCDataMan.IsTempID(oProcess.sOIDReal) Then
                        If oProcess.oWorkplace Is Nothing Then
                            oProductVariant.collProcessGraph.Remove(oProcess.sOID)
                            oCV_ProcList.DeleteStandardProcessFromUnbalancedList(oProcess.sOID)
                        Else
                            Dim bdoMasterProcess As DOProjectRoot = m_oParent.oQueryMachine.GetObjectById( _
                                                   CType(oProcess.oStandardProcess, CD_ProcessData).sOIDReal)
                            If Not (bdoMasterProcess Is Nothing) Then
                                Dim bdoProcessPW As DOProjectRoot = bdoMasterProcess.Copy(0, openAsRoot)
                                If Not bdoProcessPW Is Nothing Then
                                    oProcess.sOIDReal = CStr(bdoProcessPW.GetAttribute("OID"))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Asks only when an unbalanced standard process exists. Yes, or the absence of such a process,
    ''' returns True. No returns False, and lSaveProject then stops before writing anything.
    ''' </summary>
    Private Function AskForSaveUnbalancedStandardProcesses() As Boolean
        Dim dresult As Microsoft.VisualBasic.MsgBoxResult
        Dim dmsg As String
        Dim dstyle As MsgBoxStyle
        Dim dtitle As String
        dtitle = TT("SaveProject")
        dmsg = TT("There are unbalanced standard processes to be deleted. Do you really want to save?")
        dstyle = MsgBoxStyle.YesNo
        If CheckForUnbalancedStandardProcesses() Then
            dresult = MsgBox(dmsg, dstyle, dtitle)
            If dresult = MsgBoxResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' Looks at the active model's unbalanced processes and returns True at the first standard
    ''' process; an empty collection returns False.
    ''' </summary>
    Private Function CheckForUnbalancedStandardProcesses() As Boolean
        Dim oprocessColl As CD_ProcessColl
        oprocessColl = oCDAta.GetActiveModel.GetUnbalancedProcesses()
        Dim idx As Integer
        Dim oprocess As CD_Process
        idx = oprocessColl.Count
        If idx > 0 Then
            For Each oprocess In oprocessColl
                If oprocess.bIsStandardProcess = True Then
                    Return True
                End If
            Next oprocess
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counterpart of SaveStandardProcesses for processes that already exist on the server. A
    ''' standard process with a real OID and no workplace is deleted on the server and removed from
    ''' its graph. It leaves the unbalanced list even when no server object was found. The Object
    ''' result is never set.
    ''' </summary>
    Private Function DeleteUnbalancedStandardProcessesInE5() As Object
        'Delete the processes in E5, which were deleted in the processgraph
        Dim openAsRoot As DOProjectRoot = oCDataMan.oCE5_Client.oBDO_Project

        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                If oProcess.bIsStandardProcess Then
                    If Not oCDataMan.IsTempID(oProcess.sOIDReal) Then
                        If oProcess.oWorkplace Is Nothing Then
                            Dim bdoProcess As DOProjectRoot = m_oParent.oQueryMachine.GetObjectById( _
                                                   oProcess.sOIDReal)
                            If Not (bdoProcess Is Nothing) Then
                                bdoProcess.Delete(1)
                                oProductVariant.collProcessGraph.Remove(oProcess.sOID)

                            End If
                            oCV_ProcList.DeleteStandardProcessFromUnbalancedList(oProcess.sOID)
                        End If
                    End If
                End If
            Next
        Next

    End Function

End Class
