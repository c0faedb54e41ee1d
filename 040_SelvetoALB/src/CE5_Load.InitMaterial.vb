' Prepares loaded material planning data: each process's material relations get a station, a
' container area, visibility, graphic infos and an entry in the global relation list. When no
' product variant was added, lInitMaterial first calls lMakeSelectedLogisticsContainerFirst so
' that the selected logistics container of each relation group leads its group. Its placement
' steps run only for processes that are material planning masters or that do not use a master, so
' they depend on the process flags. Those flags are set by the attribute methods, for all
' processes at once or per process, according to the configured logistics planning mode. After
' loading, shelves drop relations that are not visible in a container area, and marked shelves are
' rearranged.
Option Strict Off
Option Explicit On

Imports Router
Imports Lassalle.Flow
Imports ERGOPLANDOIMPLLib
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Partial Friend Class CE5_Load

	Implements I_Load


#Region "Material planning "

    ''' <summary>
    ''' Handles every relation in the process's container bunch and always returns True. bAddedPV =
    ''' True skips the reordering, the visibility step and the area recalculation, but the station,
    ''' graphic info, registration and Z steps still run.
    ''' </summary>
    Private Function lInitMaterial(ByRef oProcess As CD_Process, ByRef bAddedPV As Boolean) As Boolean

        If bAddedPV = False Then
            lMakeSelectedLogisticsContainerFirst(oProcess)
        End If

        For Each oMatRel As CD_MaterialRelation In oProcess.oContainerBunch.collMaterialRelation

            ' An empty colour code is stored as "-", so the relation never keeps an empty code.
            If oMatRel.sColourCode = "" Then
                oMatRel.sColourCode = "-"
            End If

            ' Only master processes, or processes that do not use a master, decide visibility
            ' here; processes that follow a master keep their flags.
            If bAddedPV = False And _
                (oProcess.bIsMasterProcessForMaterialPlanning Or Not oProcess.bUseMasterProcessForMaterialPlanning) Then

                If (oMatRel.bHasLogisticData()) Then
                    oMatRel.bContainerIsVisible = True
                    ' When this relation has logistic data but its logistics tab is not selected,
                    ' it stays the only visible one of its group; the other relations with a
                    ' different OID are hidden.
                    If Not oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        For Each oMatRelation As CD_MaterialRelation In oMatRel.collAllMatRelsForMaterial
                            If oMatRelation.sOID <> oMatRel.sOID Then
                                oMatRelation.bContainerIsVisible = False
                            End If
                        Next
                    End If
                Else
                    oMatRel.bContainerIsVisible = True
                End If

                ' The area size is recalculated from loaded data only; new balancings skip it.
                If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK And Not (oCDAta.IsNewBalancing()) Then
                    oMatRel.RecalcMaterialAreaSize()
                End If
            End If

            'set container area to material relation
            Dim oStation As CD_Station
            ' A positive station sequence number names a station; zero or less falls through to
            ' the workplace's own station in the ElseIf branch.
            If oMatRel.lStationSequenceNumber > 0 And _
                IsSomething(oMatRel.oContainerBunch.oProcess.oWorkplace) And _
                (oProcess.bIsMasterProcessForMaterialPlanning Or Not oProcess.bUseMasterProcessForMaterialPlanning) Then

                oStation = oCDAta.GetStationFromSequenceNumber(oMatRel.lStationSequenceNumber)

                If IsSomething(oStation) = True Then
                    oMatRel.sStationOID = oStation.sOID

                    ' Only the left and right sides take a station container area; other sides
                    ' keep their current area.
                    If oMatRel.eSide = enumSide.S_LEFT Or oMatRel.eSide = enumSide.S_RIGHT Then

                        ' With advanced material planning, only a master relation that does not
                        ' follow another master gets the station area directly.
                        If oFeature.IsAdvMatPlan Then
                            If oMatRel.bIsMasterForMaterialPlanning And Not oMatRel.bUseMasterForMaterialPlanning Then
                                oMatRel.oContainerArea = oStation.oContainerArea(oMatRel.eSide)
                            End If
                        Else
                            oMatRel.oContainerArea = oStation.oContainerArea(oMatRel.eSide)
                        End If
                    End If
                Else
                    ' The station number did not resolve, so the relation falls back to its
                    ' workplace station: X and Y are reset to 0 and side and position are unfixed,
                    ' so it can be placed again.
                    oMatRel.sStationOID = oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.sOID
                    oMatRel.oContainerArea = oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRel.eSide)
                    oMatRel.pGeometry.X = 0
                    oMatRel.pGeometry.Y = 0
                    oMatRel.bFixSide = False
                    oMatRel.bFixPos = False

                    'error message, station could not be found
                    Dim strMsg As String
                    ' Holds the single argument for %1 in the formatted message.
                    Dim Inst(0) As Object

                    Inst(0) = CStr(oMatRel.lStationSequenceNumber)
                    strMsg = TT("Error loading material planning data:") & vbNewLine & _
                                gFPrint(TT("The station No. %1 could not be found!"), Inst)

                    ' The wording depends on whether the relation has a container; both variants
                    ' fill %1 with the relation ID and %2 with the process's station name.
                    If oMatRel.HasContainer Then
                        strMsg = strMsg & gFPrint(TT("The container %1 will be placed on station %2."), oMatRel.GetID, oProcess.oWorkplace.oStation.sName)
                    Else
                        strMsg = strMsg & gFPrint(TT("The container for part %1 will be placed on station %2."), oMatRel.GetID, oProcess.oWorkplace.oStation.sName)
                    End If

                    MsgBox(strMsg, MsgBoxStyle.Exclamation, TT("Loading material planning data"))

                End If

            ElseIf IsSomething(oMatRel.oContainerBunch.oProcess.oWorkplace) And _
                (oProcess.bIsMasterProcessForMaterialPlanning Or Not oProcess.bUseMasterProcessForMaterialPlanning) Then

                oStation = oMatRel.oContainerBunch.oProcess.oWorkplace.oStation
                oMatRel.sStationOID = oStation.sOID
                oMatRel.oContainerArea = oStation.oContainerArea(oMatRel.eSide)

            End If

            'init temp oids for graphic info's
            For Each oGraphicInfo As CD_GraphicInfo In oMatRel.collGraphicRelationOIDs
                ' Graphic infos without an OID get a temporary one, so each one has an OID.
                If oGraphicInfo.sOID = "" Then
                    oGraphicInfo.sOID = oCDataMan.GetTempOID
                End If
            Next

            'need at least one Graphic Info
            If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                ' The fixed area tab needs at least one graphic info; if there is none, one is
                ' created at the relation's X, Y and Z.
                If oMatRel.collGraphicRelationOIDs.Count = 0 Then
                    Dim oGraphicInfo As New CD_GraphicInfo

                    oGraphicInfo.sOID = oCDataMan.GetTempOID
                    oGraphicInfo.oMatRelation = oMatRel

                    oGraphicInfo.pGeometry.X = oMatRel.pGeometry.X
                    oGraphicInfo.pGeometry.Y = oMatRel.pGeometry.Y
                    oGraphicInfo.pGeometry.Z = oMatRel.pGeometry.Z

                    oMatRel.collGraphicRelationOIDs.AddReference(oGraphicInfo)
                End If
            End If

            ' Registers the relation in the global list once, keyed by OID, so a repeated load
            ' does not add it twice.
            If Not oCDAta.colMaterialRelations.IsItem(oMatRel.sOID) Then
                oCDAta.colMaterialRelations.AddReference(oMatRel, False, False)
            End If

            ' For loaded data, Z is derived from the container bunch; a new balancing keeps the Z
            ' it has.
            If Not oCDAta.IsNewBalancing Then
                oMatRel.pGeometry.Z = oMatRel.GetZCoordinateForContainerBunch
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Walks the bunch by index. In each relation's group it moves the member with
    ''' lSelectedContainer = 1 to position 1, and that member replaces the current relation in the
    ''' bunch and in the line data. Example: bunch [A, B], group [A, B] with B selected: the group
    ''' becomes [B, A], A leaves the bunch, j goes back to 0, B is already present, so the bunch
    ''' ends as [B].
    ''' </summary>
    Private Function lMakeSelectedLogisticsContainerFirst(ByRef oProcess As CD_Process) As Boolean

        Dim j, k As Integer
        Dim collContainers As New Collection
        Dim collVisited As New Collection
        Dim matRel As CD_MaterialRelation
        Dim limit As Integer

        ' A For loop fixes its upper bound on entry, so limit is recomputed after each pass and
        ' checked at the top to stop once the bunch has shrunk.
        limit = oProcess.oContainerBunch.collMaterialRelation.Count

        For j = 1 To limit

            If limit < j Then
                Exit For
            End If

            matRel = oProcess.oContainerBunch.collMaterialRelation(j)
            ' Each relation is visited once, so two selected relations of one group do not
            ' swap places without end.
            If collVisited.Contains(matRel.sOID) Then Continue For
            ' The relation is keyed by its OID, so the Contains test above finds it.
            collVisited.Add(matRel, matRel.sOID)
            With matRel

                If IsSomething(.collAllMatRelsForMaterial) Then
                    For i As Integer = 1 To .collAllMatRelsForMaterial.Count
                        Dim oMatRel As CD_MaterialRelation = .collAllMatRelsForMaterial.Item(i)


                        ' Position 1 already holding the selected member needs no move; only a
                        ' selected member further back is moved.
                        If oMatRel.lSelectedContainer = 1 And i > 1 Then
                            .collAllMatRelsForMaterial.Remove(i)
                            .collAllMatRelsForMaterial.Add(oMatRel, , 1)

                            ' Every member gets the same reordered group collection, so all of
                            ' them see the selected container first.
                            For k = 1 To .collAllMatRelsForMaterial.Count
                                Dim oMR As CD_MaterialRelation

                                oMR = .collAllMatRelsForMaterial.Item(k)
                                oMR.collAllMatRelsForMaterial = .collAllMatRelsForMaterial

                            Next

                            collContainers.Clear()
                            ' The current relation leaves the bunch; the selected one is added at
                            ' the end only if the bunch does not already hold it.
                            oProcess.oContainerBunch.collMaterialRelation.Remove(.sOID)
                            ' The next relation has moved into slot j, so slot j is visited again.
                            j -= 1

                            If Not oProcess.oContainerBunch.collMaterialRelation.IsItem(oMatRel.sOID) Then
                                oProcess.oContainerBunch.collMaterialRelation.AddReference(oMatRel, False, False)
                            End If

                            'for compatibility
                            .oContainerBunch.oProcess.oCDData.oLine.oCDataInLine.colMaterialRelations.Remove(.sOID)

                            If Not .oContainerBunch.oProcess.oCDData.oLine.oCDataInLine.colMaterialRelations.IsItem(oMatRel.sOID) Then
                                .oContainerBunch.oProcess.oCDData.oLine.oCDataInLine.colMaterialRelations.AddReference(oMatRel, False, False)
                            End If

                            oMatRel = Nothing

                            ' Only one selected member is moved per relation; the rest of the
                            ' group is not scanned.
                            Exit For

                        End If

                        oMatRel = Nothing

                    Next
                End If
            End With

            matRel = Nothing

            limit = oProcess.oContainerBunch.collMaterialRelation.Count

        Next

    End Function

    ''' <summary>
    ''' Calls Rearrange on each shelf collected in m_ShelfsToRearrange and marks the data dirty only
    ''' when that collection exists.
    ''' </summary>
    Private Function lRearrangeContainersInShelfsAfterLoad() As Boolean

        If IsSomething(m_ShelfsToRearrange) Then
            Dim i As Integer
            Dim oShelf As CD_Shelf

            For i = 1 To m_ShelfsToRearrange.Count

                oShelf = m_ShelfsToRearrange(i)

                oShelf.Rearrange()

            Next

            oCDAta.SetDirty(True)
        End If

    End Function

    ''' <summary>
    ''' Sets the material planning flags for the configured logistics mode and then removes, from
    ''' every shelf, the relations that are no longer visible in a container area.
    ''' </summary>
    Private Function lCheckEnhancedLogisticsAttributesAfterLoad() As Boolean

        ' New balancings, and files that were loaded without enhanced material planning
        ' attributes, get all flags rebuilt for all processes.
        If (oCDAta.IsNewBalancing() Or Me.m_bEnhancedMatPlanningAttributesLoaded = False) Then

            lInitMaterialPlanningAttributesForAllProcs()

        Else

            Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning

                ' The first two modes set per-process flags and then copy them into the relations;
                ' the three same-parts modes each have one method for all data.
                Case enumLogisticsPlanning.LP_NONE
                    For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                        For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                            lInitMaterialPlanningAttriubtesForNoEnhancedLogisticsMode(oProcess)
                        Next
                    Next
                    oCDAta.SetMatPlanningFlagsInMatRelations()

                Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                    For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                        For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                            InitMaterialPlanningAttributesForSameProcsMode(oProcess)
                        Next
                    Next
                    oCDAta.SetMatPlanningFlagsInMatRelations()

                Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS
                    InitMaterialPlanningAttributesForSamePartsMode()

                Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                    InitMaterialPlanningAttributesForSamePartsModeInStation()

                Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                    InitMaterialPlanningAttributesForSamePartsModeInMaterialArea()

            End Select

        End If

        Dim i As Integer = 1
        ' At most one relation is removed per pass, because the For Each cannot go on after its
        ' collection is changed. The same shelf is scanned again until a pass removes nothing, and
        ' only then does i move on.
        While i <= oCDAta.collShelves.Count

            Dim oShelf As CD_Shelf
            Dim oMatRel As CD_MaterialRelation

            oShelf = oCDAta.collShelves(i)

            Dim matRelRemovedFromShelf As Boolean = False

            For j As Integer = 1 To oShelf.lShelfLevelsCount

                For Each oMatRel In oShelf(j)
                    If (oMatRel.bIsVisibleInContainerArea() = False) Then
                        oShelf.Remove(oMatRel)
                        ' A removed relation also loses its container area, so it no longer refers
                        ' to the shelf.
                        oMatRel.oContainerArea = Nothing
                        matRelRemovedFromShelf = True
                        Exit For
                    End If
                Next

                If matRelRemovedFromShelf Then
                    Exit For
                End If
            Next

            If (matRelRemovedFromShelf = False) Then
                i += 1
            End If
        End While

    End Function

    ''' <summary>
    ''' Sets master and user flags for every process of every product variant, and for relations in
    ''' the same-parts mode. The other modes set no flags here but still reach the relation flag
    ''' step.
    ''' </summary>
    Private Function lInitMaterialPlanningAttributesForAllProcs() As Boolean

        Dim oMaterialPartContainers As New CD_MaterialColl

        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess As CD_Process In oProductVariant.collProcessGraph

                Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning

                    Case enumLogisticsPlanning.LP_NONE
                        ' A process is its own master when its variant is the main variant or its
                        ' OID lacks "SAMEPROC"; in this mode no process uses a master.
                        If oProcess.oProductVariant.bMainVariant Or Not (oProcess.sOID.Contains("SAMEPROC")) Then
                            oProcess.bIsMasterProcessForMaterialPlanning = True
                        Else
                            oProcess.bIsMasterProcessForMaterialPlanning = False
                        End If
                        oProcess.bUseMasterProcessForMaterialPlanning = False

                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                        ' Only processes that have an identical process can follow a master; a
                        ' unique process is always its own master.
                        If oProcess.HasIdenticalProcess Then
                            If oProcess.oProductVariant.bMainVariant Or Not (oProcess.sOID.Contains("SAMEPROC")) Then
                                oProcess.bIsMasterProcessForMaterialPlanning = True
                                oProcess.bUseMasterProcessForMaterialPlanning = False
                            Else
                                oProcess.bIsMasterProcessForMaterialPlanning = False
                                oProcess.bUseMasterProcessForMaterialPlanning = True
                            End If
                        Else
                            oProcess.bIsMasterProcessForMaterialPlanning = True
                            oProcess.bUseMasterProcessForMaterialPlanning = False
                        End If

                    Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS
                        ' Across all variants and processes, the first container relation seen for
                        ' a material number becomes the master. Later ones with the same number
                        ' follow it, with the master OID read through the stored material's
                        ' oMaterialRelation.
                        For Each oMatRel As CD_MaterialRelation In oProcess.oContainerBunch.collMaterialRelation
                            If oMatRel.bIsContainer Then
                                If oMaterialPartContainers.IsItemByMaterialNumber(oMatRel.oMaterial.sNumber) Then
                                    oMatRel.bIsMasterForMaterialPlanning = False
                                    oMatRel.bUseMasterForMaterialPlanning = True
                                    oMatRel.sMasterMatRelationOID = oMaterialPartContainers(oMatRel.oMaterial.sNumber).oMaterialRelation.sOID
                                Else
                                    'this mat rel is the master mat rel
                                    oMaterialPartContainers.AddReference(oMatRel.oMaterial)
                                    oMatRel.bIsMasterForMaterialPlanning = True
                                    oMatRel.bUseMasterForMaterialPlanning = False
                                    oMatRel.sMasterMatRelationOID = ""
                                    ' The master gets side and position unfixed, so it can be
                                    ' placed freely.
                                    oMatRel.bFixPos = False
                                    oMatRel.bFixSide = False
                                End If
                            End If
                        Next
                End Select

            Next
        Next

        ' With advanced material planning, relation flags are copied only for the first two modes;
        ' otherwise they are copied for every mode except same parts, which already set relation
        ' flags above.
        If oFeature.IsAdvMatPlan Then
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or _
            oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
                'set mat planning flag for all cd_materialRelations
                oCDAta.SetMatPlanningFlagsInMatRelations()
            End If
        Else
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning <> enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Then
                oCDAta.SetMatPlanningFlagsInMatRelations()
            End If
        End If

        ' The material collection is only a lookup for this call and is emptied afterwards.
        If IsSomething(oMaterialPartContainers) Then
            oMaterialPartContainers.RemoveAll()
            oMaterialPartContainers = Nothing
        End If

        Return True

    End Function

    Private Function lInitMaterialPlanningAttriubtesForNoEnhancedLogisticsMode(ByRef oProcess As CD_Process) As Boolean
        ' Only new processes get flags; loaded processes keep theirs. A new process never uses a
        ' master, and it is its own master unless it has an identical process, is not in the main
        ' variant and has "SAMEPROC" in its OID.
        If oProcess.bIsNew Then
            oProcess.bUseMasterProcessForMaterialPlanning = False
            If oProcess.HasIdenticalProcess Then
                If oProcess.oProductVariant.bMainVariant Or Not (oProcess.sOID.Contains("SAMEPROC")) Then
                    oProcess.bIsMasterProcessForMaterialPlanning = True
                Else
                    oProcess.bIsMasterProcessForMaterialPlanning = False
                End If
            Else
                oProcess.bIsMasterProcessForMaterialPlanning = True
            End If
        End If

        Return True
    End Function


#End Region

    ''' <summary>
    ''' With advanced material planning, the work is handed to the workplace-wide method. Otherwise
    ''' only new balancings reinitialise all processes, and the call always returns True.
    ''' </summary>
    Public Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean Implements I_Load.InitMaterialPlanningAttributesForSamePartsModeInStation

        If oFeature.IsAdvMatPlan Then
            'do for all processes in a workplace
            InitMaterialPlanningAttributesForSamePartsModeInStationNew()
            Return True
        End If

        If oCDAta.IsNewBalancing() Then
            oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
        End If

        Return True

    End Function

End Class
