' Sets the material-planning flags that let containers on a line share a master in same-parts
' mode, and rebuilds shelf contents from stored data objects while loading. When new balancing is
' off, the init routines walk every station's left and right container areas. Hidden containers
' are detached from their area and marked to use a master. Visible containers with a temporary
' real OID are linked to a master that has the same material number and the same unique part
' container ID. The station variant searches both sides together, while the material-area variant
' searches one side at a time and also lists hidden containers in the area's duplicate collection.
' The shelf loader matches each stored shelf child to a material relation by internal UUID, places
' it in the shelf, and then loads the container area relations; duplicate internal OIDs are
' tracked in class-level collections that persist across calls.
Option Strict Off
Option Explicit On

Partial Friend Class CE5_Load
    Implements I_Load

#Region "Init Material Planning Attributes for Same Parts Mode"
    ''' <summary>
    ''' This is the new method for initialization of the Material planning attributes for same parts mode
    ''' </summary>
    ''' <returns>
    ''' True
    ''' It doesn´t make sense to define a return value since this method works on the internal data structures.
    ''' </returns>
    ''' <remarks>
    ''' Note: This concerns only the attributes to mark materials from different station sides with the same container(s).
    ''' </remarks>
    Public Function InitMaterialPlanningAttributesForSamePartsModeInStationNew() As Boolean
        Dim collMatRelations As CD_MaterialRelationColl
        Dim collTempContainers As CD_MaterialRelationColl
        Dim oLeftContainerArea As CD_ContainerArea
        Dim oRightContainerArea As CD_ContainerArea
        Dim oMatRelation As CD_MaterialRelation
        Dim oStation As CD_Station
        Dim lIndex As Integer

        ' With new balancing the whole job goes to oCDAta for all processes, and none of the
        ' per-station work below runs.
        If oCDAta.IsNewBalancing Then
            oCDAta.InitMaterialPlanningAttributesForAllProcsNew(True)
            Return True
        Else
            ' Both collections hold only references, so emptying them never touches the relations
            ' themselves. They are reused for every station.
            collMatRelations = New CD_MaterialRelationColl
            collTempContainers = New CD_MaterialRelationColl

            For Each oStation In oCDAta.oLine.collStations
                oLeftContainerArea = oStation.oContainerArea(enumSide.S_LEFT)
                oRightContainerArea = oStation.oContainerArea(enumSide.S_RIGHT)

                ' The left and right sides are pooled, so the master lookup below can pair a
                ' temporary container on one side with a container on the other side.
                For Each oMatRelation In oLeftContainerArea.collMatRelation
                    collMatRelations.AddReference(oMatRelation, False, False)
                Next

                For Each oMatRelation In oRightContainerArea.collMatRelation
                    collMatRelations.AddReference(oMatRelation, False, False)
                Next

                For Each oMatRelation In collMatRelations
                    ' Relations that are hidden and are containers become pure users of a master.
                    ' Their area and outside-corner links are cleared so they no longer occupy
                    ' space.
                    If Not oMatRelation.bIsVisibleInContainerArea Then
                        If oMatRelation.bIsContainer Then
                            oMatRelation.bIsMasterForMaterialPlanning = False
                            oMatRelation.bUseMasterForMaterialPlanning = True
                            oMatRelation.oContainerArea = Nothing
                            oMatRelation.oOutsideCorner = Nothing
                        End If
                    Else
                        ' Only visible containers whose real OID is still a temporary ID are
                        ' master candidates. Visible non-containers and containers with a
                        ' persisted OID are left unchanged.
                        If oCDataMan.IsTempID(oMatRelation.sOIDReal) Then
                            If oMatRelation.bIsContainer Then
                                collTempContainers.AddReference(oMatRelation, False, False)
                            End If
                        End If
                    End If
                Next

                If IsSomething(collTempContainers) Then
                    oMatRelation = Nothing
                    For lIndex = collTempContainers.Count To 1 Step -1
                        ' The lookup spans both sides of the station. When the container found
                        ' shares the unique part container ID, the temporary container is marked
                        ' as using a master, with the master OID set to the found container's OID.
                        oMatRelation = collMatRelations.GetItemByMaterialNumber(collTempContainers(lIndex).oMaterial.sNumber)
                        If IsSomething(oMatRelation) Then
                            ' A material-number match alone is not enough: the unique part
                            ' container IDs must also be equal before the temporary container is
                            ' tied to this master.
                            If oMatRelation.GetUniquePartContainerID() = collTempContainers(lIndex).GetUniquePartContainerID() Then
                                collTempContainers(lIndex).bIsMasterForMaterialPlanning = False
                                collTempContainers(lIndex).bUseMasterForMaterialPlanning = True
                                collTempContainers(lIndex).sMasterMatRelationOID = oMatRelation.sOID()
                            End If
                        End If
                    Next
                End If

                ' Emptying both lists at the end of each station keeps the next station's lookups
                ' from matching relations of earlier stations.
                If IsSomething(collTempContainers) Then collTempContainers.RemoveAll()
                If IsSomething(collMatRelations) Then collMatRelations.RemoveAll()
            Next

            ' Final release after the last station. Because the lists were already emptied per
            ' station, RemoveAll here only matters if the loop never ran.
            If IsSomething(collMatRelations) Then
                collMatRelations.RemoveAll()
                collMatRelations = Nothing
            End If

            If IsSomething(collTempContainers) Then
                collTempContainers.RemoveAll()
                collTempContainers = Nothing
            End If

            ' Both branches return True, so a caller cannot tell from the result whether any flag
            ' was changed.
            Return True
        End If
    End Function

    Public Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean _
        Implements I_Load.InitMaterialPlanningAttributesForSamePartsModeInMaterialArea

        ' The advanced material-planning feature takes precedence over the new-balancing check,
        ' and the result of the New routine is discarded.
        If oFeature.IsAdvMatPlan Then
            InitMaterialPlanningAttributesForSamePartsModeInMaterialAreaNew()
            Return True
        Else
            ' With neither the feature nor new balancing active, nothing is initialised, but True
            ' is still returned.
            If oCDAta.IsNewBalancing Then
                oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
            End If
            Return True
        End If
    End Function

    Public Function InitMaterialPlanningAttributesForSamePartsModeInMaterialAreaNew() As Boolean
        Dim collTempContainers As CD_MaterialRelationColl
        Dim oContainerArea As CD_ContainerArea
        Dim oMatRelation As CD_MaterialRelation
        Dim eSide As enumSide
        Dim oStation As CD_Station
        Dim lIndex As Integer

        If oCDAta.IsNewBalancing Then
            oCDAta.InitMaterialPlanningAttributesForAllProcsNew(True)
            Return True
        Else
            collTempContainers = New CD_MaterialRelationColl

            For Each oStation In oCDAta.oLine.collStations
                ' Visits every enumSide value from S_LEFT through S_RIGHT, so each side is handled
                ' as its own material area.
                For eSide = enumSide.S_LEFT To enumSide.S_RIGHT
                    oContainerArea = oStation.oContainerArea(eSide)

                    For Each oMatRelation In oContainerArea.collMatRelation
                        ' Containers placed in an outside corner are kept out of the hidden branch
                        ' even when they are not visible, and they fall through to the
                        ' temporary-ID check instead.
                        If Not oMatRelation.bIsVisibleInContainerArea And Not oMatRelation.bContainerIsInOC Then
                            If oMatRelation.bIsContainer Then
                                oMatRelation.bIsMasterForMaterialPlanning = False
                                oMatRelation.bUseMasterForMaterialPlanning = True
                                oMatRelation.oContainerArea = Nothing
                                oMatRelation.oOutsideCorner = Nothing
                                ' The container area is still held in oContainerArea, so the
                                ' detached relation is recorded in that area's duplicate list.
                                oContainerArea.collDupMatRelation.AddReference(oMatRelation, False, False)
                            End If
                        Else
                            If oCDataMan.IsTempID(oMatRelation.sOIDReal) Then
                                If oMatRelation.bIsContainer Then
                                    collTempContainers.AddReference(oMatRelation, False, False)
                                End If
                            End If
                        End If
                    Next

                    If IsSomething(collTempContainers) Then
                        oMatRelation = Nothing
                        For lIndex = collTempContainers.Count To 1 Step -1
                            ' Unlike the station variant, the master lookup searches only this
                            ' side's relations, so a container on the opposite side is never
                            ' chosen as master.
                            oMatRelation = oContainerArea.collMatRelation.GetItemByMaterialNumber(collTempContainers(lIndex).oMaterial.sNumber)
                            If IsSomething(oMatRelation) Then
                                If oMatRelation.GetUniquePartContainerID() = collTempContainers(lIndex).GetUniquePartContainerID() Then
                                    collTempContainers(lIndex).bIsMasterForMaterialPlanning = False
                                    collTempContainers(lIndex).bUseMasterForMaterialPlanning = True
                                    collTempContainers(lIndex).sMasterMatRelationOID = oMatRelation.sOID()
                                End If
                            End If
                        Next
                    End If

                    ' Cleared per side, because the candidates of one side must not be matched
                    ' against the next side's relations.
                    If IsSomething(collTempContainers) Then collTempContainers.RemoveAll()
                Next
            Next

            If IsSomething(collTempContainers) Then
                collTempContainers.RemoveAll()
                collTempContainers = Nothing
            End If

            Return True
        End If
    End Function
#End Region

    ''' <summary>
    ''' Returns True unless a runtime error occurs. Each child of the shelf data object under the
    ''' relation sPartInShelfRel is applied to oShelf, and afterwards the relations of
    ''' oContainerArea are loaded from the same shelf object.
    ''' </summary>
    Private Function lCreateShelfLoadChildren(ByRef bdoShelf As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oShelf As CD_Shelf, ByVal sPartInShelfRel As String, ByVal sNote As String, ByRef oContainerArea As CD_ContainerArea) As Boolean
        Dim oMatRelation As CD_MaterialRelation
        On Error GoTo ErrorHandler
        Dim bCorruptOID As Boolean
        Dim bKeepInShelf As Boolean
        Dim bFound As Boolean
        Dim eAnswer As MsgBoxResult
        Dim eRet As enumShelfReturnValue
        Dim lShelfLevel As Integer
        Dim bdoChild As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oChildren As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim sNoteValue As String
        Dim sInternalOID As String
        Dim sMsg As String
        Dim sRelationOID As String
        Dim sCheckMsg As String = ""

        ' Only the error handler changes this to False. A shelf with no children still returns
        ' True.
        lCreateShelfLoadChildren = True

        ' If GetChildren yields Nothing, the children loop and LoadContainerAreaRelations are both
        ' skipped.
        oChildren = CType(bdoShelf, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetChildren(sPartInShelfRel)
        If Not oChildren Is Nothing Then
            bdoChild = oChildren.GetSingleNext()
            Do While IsSomethingBDO(bdoChild)
                sNoteValue = CStr(CType(bdoChild, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetAttribute(sNote))
                ' The first '|'-separated item of the note is the internal OID. A second item,
                ' when present, is the stored shelf level; a note with a single item gives level
                ' -1.
                sInternalOID = oCMPASupport.gGetStringItem(sNoteValue, "|", 1)
                If oCMPASupport.gGetStringItemNo(sNoteValue, "|") > 1 Then
                    lShelfLevel = CInt(oCMPASupport.gGetStringItem(sNoteValue, "|", 2))
                Else
                    lShelfLevel = -1
                End If
                ' The child's own OID is saved on the matched relation, so the relation can be
                ' linked to this shelf data object later.
                sRelationOID = CStr(CType(bdoChild, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetAttribute("OID"))

                bCorruptOID = False
                ' The internal OID list is class-level and shared across shelves. The first repeat
                ' of an OID is recorded as corrupt, and that child is skipped.
                If Not collAllMatRelationInternalOIDinShelves.IsItem(sInternalOID) Then
                    collAllMatRelationInternalOIDinShelves.Add(sInternalOID)
                Else
                    If Not collMatRelationWithCorruptInternalOIDs.IsItem(sInternalOID) Then
                        collMatRelationWithCorruptInternalOIDs.Add(sInternalOID)
                        bCorruptOID = True
                    End If
                End If

                If Not bCorruptOID Then
                    bFound = False
                    ' This is a linear search over all material relations. The Exit For below
                    ' stops at the first relation whose internal UUID matches.
                    For Each oMatRelation In oCDAta.colMaterialRelations
                        If oMatRelation.sInternalUUID = sInternalOID Then
                            bFound = True
                            oMatRelation.SetShelfRelationOID(sRelationOID)
                            ' A level below 1, including the -1 from a note without a level, lets
                            ' oShelf.Add choose the placement. A level of 1 or more restores the
                            ' stored level directly.
                            If lShelfLevel < 1 Then
                                eRet = oShelf.Add(oMatRelation, False, True, False)
                                If eRet = enumShelfReturnValue.SRV_DOESNTFIT Or eRet = enumShelfReturnValue.SRV_FULL Then
                                    If eRet = enumShelfReturnValue.SRV_DOESNTFIT Then
                                        If Not oMatRelation.HasContainer Then
                                            sMsg = gFPrint(TT("The part '%1' does not fit into the shelf '%2' anymore."), New Object() {oMatRelation.GetID(), oShelf.sName()}) & vbCrLf
                                        Else
                                            sMsg = gFPrint(TT("Parts bin '%1' does not fit into shelf '%2' anymore."), New Object() {oMatRelation.GetID(), oShelf.sName()}) & vbCrLf
                                        End If
                                        sMsg = sMsg & TT("Eventually the dimensions of the shelf or of the parts bins have changed.") & vbCrLf
                                    Else
                                        sMsg = gFPrint(TT("Part '%1' does not fit into shelf '%2' anymore because of the shelf is filled up."), New Object() {oMatRelation.GetID(), oShelf.sName()}) & vbCrLf
                                        sMsg = sMsg & TT("Evtl. haben sich die Abmessungen des Regals geaendert." & vbCrLf)
                                    End If
                                    sMsg = sMsg & TT("The parts bin is set beside the shelf.")
                                    MsgBox(sMsg, MsgBoxStyle.Exclamation)
                                    ' The relation stays as Add left it and is only flagged, so it
                                    ' is removed from the shelf once loading has finished.
                                    oMatRelation.bRemoveFromShelfAfterLoad = True
                                End If
                            Else
                                bKeepInShelf = False
                                ' The stored level is kept if the shelf check passes. Otherwise a
                                ' visible container is kept only if the user answers No. An
                                ' invisible container is always kept. A relation without a
                                ' container is flagged for removal.
                                If oMatRelation.bCheckShelf(oShelf, sCheckMsg, True, True) Then
                                    bKeepInShelf = True
                                Else
                                    If IsSomething(oMatRelation.oMaterial.oContainer) Then
                                        If oMatRelation.bIsVisibleInContainerArea Then
                                            sCheckMsg = sCheckMsg & vbCrLf & TT("Should the parts bin removed from the shelf?")
                                            eAnswer = MsgBox(sCheckMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                                            If eAnswer = MsgBoxResult.No Then
                                                bKeepInShelf = True
                                            End If
                                        Else
                                            bKeepInShelf = True
                                            gDebugStop("an invisible container is left in the shelf")
                                        End If
                                    End If
                                End If
                                ' The relation is placed at its stored level whatever the check
                                ' returned. Removal is deferred through the flags below, so the
                                ' shelf contents match the stored data during the load.
                                oMatRelation.bIsInShelf = True
                                oMatRelation.oShelf = oShelf
                                oMatRelation.lShelfLevel = lShelfLevel
                                oShelf(oMatRelation.lShelfLevel).AddReference(oMatRelation, False, False)
                                If Not bKeepInShelf Then
                                    oMatRelation.bRemoveFromShelfAfterLoad = True
                                    ' The shelf-level flag records that at least one container on
                                    ' this shelf is due for removal after the load.
                                    oShelf.bContainersRemovedDuringLoad = True
                                End If
                            End If
                            Exit For
                        End If
                    Next

                    If Not bFound Then
                        gDebugMsgBox("DEBUG: Container not found!")
                        ' The orphaned child data object is deleted only if saving is possible and
                        ' the project filter settings are unchanged. Otherwise it stays in the
                        ' stored data.
                        If oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                            CType(bdoChild, ERGOPLANDOIMPLLib.IEP_BaseDataObject).Delete(1)
                        End If
                    End If
                End If

                bdoChild = oChildren.GetSingleNext()
            Loop

            ' This runs only after every child has been processed.
            m_oLoadStations.LoadContainerAreaRelations(bdoShelf, oContainerArea)
        End If

' A normal run also falls through to this label. There Err.Number is 0, so nothing is reported and
' the True set earlier is kept.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CE5_Load::lCreateShelfLoadChildren", Err.Number, Err.Description, False, 16, "")
            lCreateShelfLoadChildren = False
        End If
    End Function
End Class
