' Specializes the station saver for one variant. New child stations take the client's station plan
' type, no cycle time is written, and the station short name is its sequence number. Workplaces
' are saved through lSaveStationWorkplaces, which creates or looks up each workplace's data object
' and writes its attributes through lSaveWorkplaceData when needed. When TSAs are saved, it also
' relinks each workplace to its previous workplace and saves TSA-related resources.
' CreateWorkersForAllWorkplaces is separate: it trims or extends each workplace's worker
' collection to the count the workplace reports, then refreshes every worker's TSA relations.
Option Strict Off
Option Explicit On

Friend Class CE5_SaveStations_FAL
    Inherits CE5_SaveStations

    Friend Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
        MyBase.New(client, save, tsaSave)
    End Sub

    Friend Overrides Function GetPlanTypeForNewChildStation(ByVal oStation As CD_Station) As String
        ' The plan type comes from the client alone; oStation does not influence the result.
        GetPlanTypeForNewChildStation = Client.PTforStation
    End Function

    '''<summary>
    '''adds or deletes workers per workplace so that the actual number of workers matches the number defined
    '''in the workplace
    '''</summary>
    ''' <remarks></remarks>
    Friend Overrides Sub CreateWorkersForAllWorkplaces()
        Dim iLoop3 As Short
        Dim oStation As CD_Station
        Dim lExistingWorkers As Integer
        Dim lNeededWorkers As Integer
        Dim oWorker As CD_WorkingUnit
        Dim oWorkplace As CD_Workplace
        For Each oStation In modMain.oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                'get the number of workers needed for this workplace
                lNeededWorkers = oWorkplace.GetNumberOfWorkers()
                'get the number of workers the model currently knows
                lExistingWorkers = oWorkplace.collWorkers.Count()
                ' Example: needed 3 and existing 1 makes iLoop3 run 1 to 2, creating two workers;
                ' needed 3 and existing 5 runs iLoop3 from 4 down to 3, removing Item(5) then
                ' Item(4).
                If lExistingWorkers < lNeededWorkers Then
                    'now loop over needed workers add the ones who don't exist
                    For iLoop3 = lExistingWorkers To lNeededWorkers - 1
                        oWorkplace.CreateNewWorker(False)
                    Next
                ElseIf lExistingWorkers > lNeededWorkers Then
                    'there are too many we'll delete the workers at the end of the collection
                    For iLoop3 = lExistingWorkers - 1 To lNeededWorkers Step -1
                        ' The collection is indexed from 1, hence iLoop3 + 1; walking downward
                        ' means positions still to visit lie before any removed ones.
                        oWorker = oWorkplace.collWorkers.Item(iLoop3 + 1)
                        oWorkplace.DeleteWorker(oWorker)
                    Next
                End If

                ' Relations are refreshed for every worker of every workplace, including when the
                ' count was already right.
                For Each oWorker In oWorkplace.collWorkers
                    oWorker.UpdateRelationsToTSAs()
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' All workplace saving for the station is handed to the private routine below.
    ''' </summary>
    Protected Overrides Sub SaveStationWorkplace(ByRef oStation As CD_Station, ByVal bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot)
        lSaveStationWorkplaces(oStation, bdoStation)
    End Sub

    ''' <summary>
    ''' Intentionally empty, so this variant writes no cycle time to the station object.
    ''' </summary>
    Protected Overrides Sub SaveStationCycleTime(ByVal bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal sCycletime As String, ByVal oStation As CD_Station)
    End Sub

    Protected Overrides Sub SaveStationAttributeNameshort(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oStation As CD_Station, ByVal sNameshort As String)
        ' The value written is the station's sequence number, converted from string to number, so
        ' the stored short name follows the station order.
        Save.lSetAttributeEx(bdoStation, sNameshort, oStation.GetSequenceNumber(), modS_HelperFunctions.enumDataType.TYPE_NUMBER_FROM_STRING)
    End Sub

    '''<summary>
    '''save workplace and related TSA relations. The user interface should have suggested the creation of new
    '''tsas relating to the newly created workplace
    '''</summary>
    Private Sub lSaveStationWorkplaces(ByRef oStation As CD_Station, ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot)
        Dim oRelatedBar As ERGOPLANDOIMPLLib.IEnumBaseDataObject
        Dim bdoPreviousWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oRelTSA As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oWorkplace As CD_Workplace

        Dim bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bDataHasChanged As Boolean
        Dim oCDWorkplace As CD_Workplace

        Dim bdoStationWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim lCount As Integer
        Dim bdoWorkplaceType As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sPPWType As String
        Dim sMsg As String
        Dim sError As String
        Try
            ' Both references start empty so the relinking checks below see Nothing until a
            ' previous workplace is actually found.
            oWorkplace = Nothing
            bdoPreviousWorkplace = Nothing

            For Each oCDWorkplace In oStation.collWorkPlace
                ' Cleared per workplace so an object from the previous iteration is never reused.
                bdoWorkplace = Nothing

                'save new
                If modMain.oCDataMan.IsTempID(oCDWorkplace.sOIDReal()) Or Client.eE5Status = modMain.enumE5ConnectionStatus.SS_SAVE_AS Then
                    ' A workplace is created new when its OID is still temporary or on save-as, so
                    ' save-as copies every workplace.
                    bdoWorkplace = bdoStation.NewChild("nodes", Client.PTforWorkplace)

                    If bdoWorkplace Is Nothing Then
                        sMsg = TT("A workplace could not be created!")
                        Throw New ConfigurationProblemException(sMsg)
                    End If
                    ' NewChild yields a relation node; relationobject2 steps to the object it
                    ' points at.
                    bdoWorkplace = bdoWorkplace.GetAttribute("relationobject2")

                    bdoWorkplaceType = bdoWorkplace.GetAttribute("ergoplantype")
                    sPPWType = bdoWorkplace.GetTableName()
                    'check if a bdo of the correct type is found (should not happen)
                    lCount = 1
                    ' VB evaluates And before Or, so the loop continues while (wrong table name
                    ' And wrong plan type value) Or the current object is still a relationship
                    ' node.
                    Do While sPPWType <> modMain.oConfig.GetPTType(modMain.enumConfiguration.PT_WORKPLACE) _
                    And bdoWorkplaceType.GetAttribute(modMain.oConfig.GetPTAtt(modMain.enumConfiguration.PT_WORKPLACE)) <> modMain.oConfig.GetPTValue(modMain.enumConfiguration.PT_WORKPLACE) _
                    Or sPPWType = "relationship_nodes"
                        bdoWorkplace = bdoWorkplace.GetAttribute("relationobject2")
                        sPPWType = bdoWorkplace.GetTableName()
                        bdoWorkplaceType = bdoWorkplace.GetAttribute("ergoplantype")
                        lCount = lCount + 1
                        If lCount > 10 Then
                            sError = TT("The created workplace is of a wrong plantype!")
                            Throw New ConfigurationProblemException(sError)
                        End If
                    Loop

                    ' The new object is locked exclusively before its real OID replaces the
                    ' temporary one in the model.
                    Client.LockObject_New(bdoWorkplace, EPIPDCLIENTLib.EPLockMode.EP_RM_EXCLUSIVE, True)
                    'remember the oid for the workplace object
                    oCDWorkplace.SetOIDReal(bdoWorkplace.GetAttribute("OID"))

                    ' A newly created object has no attributes yet, so it is always treated as
                    ' changed.
                    bDataHasChanged = True
                Else
                    ' Existing workplaces are fetched by their real OID and written only if the
                    ' model reports a change.
                    bdoWorkplace = Client.oQueryMachine.GetObjectById(oCDWorkplace.sOIDReal())
                    bDataHasChanged = oCDWorkplace.DataHasChanged()
                End If

                'workplaces can have different use and previous usage
                If bDataHasChanged Or Client.eE5Status = modMain.enumE5ConnectionStatus.SS_SAVE_AS Then
                    ' Save-as writes attributes even for unchanged workplaces, since the created
                    ' copies start empty.
                    lSaveWorkplaceData(bdoWorkplace, oCDWorkplace)
                End If

                'the workplace-plant relations are stored as relations always
                Try
                    ' Any error while relinking is passed on to the outer handler.
                    If modMain.oGlobalSettings.eTsaOption = modMain.enumTSAOptions.TSA_SaveTSAs Then
                        ' Relinking to the previous workplace happens only when TSAs are being
                        ' saved.
                        oWorkplace = oCDWorkplace.GetPreviousWorkplace()
                        If IsSomething(oWorkplace) Then
                            ' A previous workplace with a temporary OID has no stored object, so
                            ' there is nothing to link to.
                            If Not modMain.oCDataMan.IsTempID(oWorkplace.sOIDReal()) Then
                                'this is for the old ppw-plant connection
                                bdoPreviousWorkplace = modMain.oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oWorkplace.sOIDReal())
                                If IsSomething(bdoWorkplace) Then
                                    ' Existing links are removed first, trying the reverse
                                    ' relation; the forward relation is cleared only when the
                                    ' reverse enumerator is Nothing.
                                    oRelatedBar = bdoWorkplace.GetChildren("plant_connectedwith_plant_pw_reverse")
                                    If Not oRelatedBar Is Nothing Then
                                        oRelTSA = oRelatedBar.GetSingleNext()
                                        Do While Not oRelTSA Is Nothing
                                            oRelTSA.Delete(1)
                                            oRelTSA = oRelatedBar.GetSingleNext()
                                        Loop
                                    Else
                                        oRelatedBar = bdoWorkplace.GetChildren("plant_connectedwith_plant_pw")
                                        If Not oRelatedBar Is Nothing Then
                                            oRelTSA = oRelatedBar.GetSingleNext()
                                            Do While Not oRelTSA Is Nothing
                                                oRelTSA.Delete(1)
                                                oRelTSA = oRelatedBar.GetSingleNext()
                                            Loop
                                        End If
                                    End If
                                End If

                                ' After clearing, exactly one new link to the previous workplace
                                ' is added, so repeated saves do not pile up links.
                                If IsSomething(bdoPreviousWorkplace) And IsSomething(bdoWorkplace) Then
                                    bdoWorkplace.AddChild("plant_connectedwith_plant_pw", bdoPreviousWorkplace)
                                End If

                            End If
                        End If
                    End If
                Catch
                    ' Rethrown unchanged so the outer handler can map the error code.
                    Throw
                End Try

                'workers
                If modMain.oGlobalSettings.eTsaOption = modMain.enumTSAOptions.TSA_SaveTSAs Then
                    ' Resource objects linked to TSAs are saved for every workplace, changed or
                    ' not.
                    TSASave.SaveTSARelatedResourceObjects(bdoWorkplace, oCDWorkplace)
                End If
            Next
        Catch ex As Exception
            ' For this code only a message is shown and nothing is rethrown, so the remaining
            ' workplaces are skipped and the sub returns normally.
            If Err.HelpContext = "-23454" Then
                MsgBox(TT("Workplaces can be created. Please edit the planttypeset!"))
            ElseIf (Err.HelpContext = "-2147220732") Then
                '-2147220732    You have insufficient rights to complete the action you have chosen. Choose another action or contact your administrator.
                sMsg = TT("A removed station could not be deleted because you have no right to delete this station or its workplaces.")
                ' The rights error is wrapped with the original exception kept as the inner one.
                Throw New ConfigurationProblemException(sMsg, , ex)
            Else
                ' Any other error propagates unchanged to the caller.
                Throw
            End If
        End Try

    End Sub

    '''<summary>
    '''the data for a single workplace are saved (attributes).
    '''</summary>
    Private Sub lSaveWorkplaceData(ByRef oBDOWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oCDWorkplace As CD_Workplace)
        Dim sNameAtt As String
        Dim sNameshortAtt As String
        Dim sCarbodyAtt As String
        Dim sLockStatusAtt As String
        Dim sMultiCycleCountAtt As String
        Dim sMultiCycleLimitAtt As String
        Dim sContainerAreaSideAtt As String
        Dim sColorAtt As String
        Dim sWorkareanameAtt As String

        ' Attribute names are resolved through the configuration for the workplace plan type
        ' instead of being fixed in code.
        With modMain.oConfig
            sNameAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "name", "name")
            sNameshortAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "nameshort", "nameshort")
            sCarbodyAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "carbodyposition", "carbodyposition")
            sLockStatusAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "lockstatus", "lockstatus")
            sMultiCycleCountAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "multicyclecount", "multicyclecount")
            sMultiCycleLimitAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "multicyclelimit", "multicyclelimit")
            sContainerAreaSideAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "containerareaside", "containerareaside")
            sColorAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "workarea_color", "workarea_color")
            sWorkareanameAtt = .GetAttNameEx(modMain.enumConfiguration.PT_WORKPLACE, "workarea_name", "workarea_name")
        End With

        With oCDWorkplace
            Dim oAttList As CE5_AttributeColl
            oAttList = New CE5_AttributeColl

            ' The name fills %1 with the workplace's sequence number in its station and %2 with
            ' the translated work area name, e.g. 3 and Left give "Workplace 3, Left".
            oAttList.Add(sNameAtt, 2, gFPrint(TT("Workplace %1, %2"), oCDWorkplace.oStation.GetSequenceNumber(oCDWorkplace), TT(.oWorkArea.GetName())))
            oAttList.Add(sNameshortAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER_FROM_STRING, oCDWorkplace.oStation.GetSequenceNumber(oCDWorkplace))
            ' This attribute name is fixed, not resolved through the configuration, and is always
            ' set to 1.
            oAttList.Add("coderule_is_safe", modS_HelperFunctions.enumDataType.TYPE_BOOL, 1)
            ' The car body position is taken from the work area number, stored as a number
            ' converted from string.
            oAttList.Add(sCarbodyAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER_FROM_STRING, oCDWorkplace.oWorkArea.GetNumber())
            oAttList.Add(sLockStatusAtt, modS_HelperFunctions.enumDataType.TYPE_STRING, .LockStatus)
            oAttList.Add(sMultiCycleCountAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER, .lMultiCycleCount)
            oAttList.Add(sMultiCycleLimitAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER, .lMultiCycleLimit)
            oAttList.Add(sContainerAreaSideAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER, .GetContainerAreaSide())
            oAttList.Add(sColorAtt, modS_HelperFunctions.enumDataType.TYPE_NUMBER, .oWorkArea.lColor)
            ' The work area name is stored untranslated here, unlike the translated form used in
            ' the workplace name.
            oAttList.Add(sWorkareanameAtt, 2, .oWorkArea.GetName())
            'workplace is saved for any case, because the container area can change.
            oAttList.gSetAttributes_New(oBDOWorkplace)
        End With
    End Sub


End Class
