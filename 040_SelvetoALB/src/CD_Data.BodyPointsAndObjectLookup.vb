Option Strict Off
Option Explicit On

Partial Class CD_Data
	Implements _CDDataObject

    ' Holds all allowed assembly line body points which are filled in WPCFillAllowedBodyPoints

    ''' <summary>
    ''' Appends the body points allowed for the balancing type. Nothing here clears
    ''' colAllowedBodyPoints first, and types other than the three listed add nothing.
    ''' </summary>
    Public Sub WPCFillAllowedBodyPoints(ByVal eBalancingType As enumBalancingType)
        Dim pMECBodyPoint As typePoint

        ' The second argument of each Add is a distinct power of two, so each point owns one bit.
        ' For example, the sum 5 (1 + 4) can only come from right and left.
        Select Case eBalancingType
            ' Automotive uses three points on one line, X = 10, spaced along Y at 0, 50 and 100.
            Case enumBalancingType.BT_THREE_WORKPLACES
                ' right hand
                With pMECBodyPoint
                    .X = 10
                    .Y = 0
                End With
                oCDAta.colAllowedBodyPoints.Add("ID_1", 1, pMECBodyPoint, TT("right"), TT("R")) ' right
                ' center
                With pMECBodyPoint
                    .X = 10
                    .Y = 50
                End With
                oCDAta.colAllowedBodyPoints.Add("ID_2", 2, pMECBodyPoint, TT("center"), TT("M")) ' center
                ' left hand
                With pMECBodyPoint
                    .X = 10
                    .Y = 100
                End With
                oCDAta.colAllowedBodyPoints.Add("ID_3", 4, pMECBodyPoint, TT("left"), TT("L")) ' left
            ' BT_Nothing uses the same 4 x 3 grid as aerospace. X steps through 10, 35, 60 and 90
            ' from rear to front, and Y steps through 10, 50 and 90 from left to right.
            Case enumBalancingType.BT_FREE_WORKPLACES, enumBalancingType.BT_Nothing
                With pMECBodyPoint
                    .X = 10
                    .Y = 10
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_11",
                    1,
                    pMECBodyPoint,
                    TT("rear left"),
                    TT("RL"))
                With pMECBodyPoint
                    .X = 35
                    .Y = 10
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_12",
                    2,
                    pMECBodyPoint,
                    TT("rear middle left"),
                    TT("RML"))
                With pMECBodyPoint
                    .X = 60
                    .Y = 10
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_13",
                    4,
                    pMECBodyPoint,
                    TT("front middle left"),
                    TT("FML"))
                With pMECBodyPoint
                    .X = 90
                    .Y = 10
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_14",
                    8,
                    pMECBodyPoint,
                    TT("front left"),
                    TT("FL"))

                With pMECBodyPoint
                    .X = 10
                    .Y = 50
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_21",
                    16,
                    pMECBodyPoint,
                    TT("rear middle"),
                    TT("RM"))
                With pMECBodyPoint
                    .X = 35
                    .Y = 50
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_22",
                    32,
                    pMECBodyPoint,
                    TT("inside rear"),
                    TT("IR"))
                With pMECBodyPoint
                    .X = 60
                    .Y = 50
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_23",
                    64,
                    pMECBodyPoint,
                    TT("inside front"),
                    TT("IF"))
                With pMECBodyPoint
                    .X = 90
                    .Y = 50
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_24",
                    128,
                    pMECBodyPoint,
                    TT("front middle"),
                    TT("FM"))

                With pMECBodyPoint
                    .X = 10
                    .Y = 90
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_31",
                    256,
                    pMECBodyPoint,
                    TT("rear right"),
                    TT("RR"))
                With pMECBodyPoint
                    .X = 35
                    .Y = 90
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_32",
                    512,
                    pMECBodyPoint,
                    TT("rear middle right"),
                    TT("RMR"))
                With pMECBodyPoint
                    .X = 60
                    .Y = 90
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_33",
                    1024,
                    pMECBodyPoint,
                    TT("front middle right"),
                    TT("FMR"))
                With pMECBodyPoint
                    .X = 90
                    .Y = 90
                End With
                oCDAta.colAllowedBodyPoints.Add(
                    "ID_34",
                    2048,
                    pMECBodyPoint,
                    TT("front right"),
                    TT("FR"))
        End Select
    End Sub

    ' The below functions are needed for our next generation data model with the
    ' localised material relations.

    ' This call goes through all material relations on the way to find the
    ' material relation with the given internal name.
    Public Function GetMaterialRelationByInternalID(ByVal sInternalUUID As String) As CD_MaterialRelation
        ' Top-level relations are checked before their nested ones, and the first match wins. The
        ' result is Nothing when no internal UUID matches.
        For Each oCMaterialRelation As CD_MaterialRelation In m_colMaterialRelations
            ' We can stop here as soon as we find the first or the master
            ' material relation. They should only occur once in the datamodel.
            If oCMaterialRelation.sInternalUUID = sInternalUUID Then Return oCMaterialRelation
            ' Relations without nested relations are skipped.
            If oCMaterialRelation.collAllMatRelsForMaterial IsNot Nothing Then
                For Each oCMatRel As CD_MaterialRelation In oCMaterialRelation.collAllMatRelsForMaterial
                    ' We can stop here as soon as we find the first or the master
                    ' material relation. They should only occur once in the datamodel.
                    If oCMatRel.sInternalUUID = sInternalUUID Then Return oCMatRel
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects every relation, top level or nested, whose internal UUID matches. The result is an
    ''' empty collection when none match.
    ''' </summary>
    Public Function GetAllMaterialRelationsByInternalID(ByVal sInternalUUID As String) As CD_MaterialRelationColl
        Dim colAllMaterialRelationsByInternalID As New CD_MaterialRelationColl

        For Each oCMaterialRelation As CD_MaterialRelation In m_colMaterialRelations
            ' If we find a material relation in the top level of our collection...
            If oCMaterialRelation.sInternalUUID = sInternalUUID Then
                ' ... add it!
                colAllMaterialRelationsByInternalID.AddReference(oCMaterialRelation, False, True)
            End If

            If oCMaterialRelation.collAllMatRelsForMaterial IsNot Nothing Then
                For Each oCMatRel As CD_MaterialRelation In oCMaterialRelation.collAllMatRelsForMaterial
                    ' ... and also if there is something nested...
                    If oCMatRel.sInternalUUID = sInternalUUID Then
                        ' ... only add the nested if it is not already added as the
                        ' top level material relation item holding this nested child.
                        If Not colAllMaterialRelationsByInternalID.IsItem(oCMatRel.sOID) And
                   Not oCMatRel.sOID = oCMaterialRelation.sOID Then
                            colAllMaterialRelationsByInternalID.AddReference(oCMatRel, False, True)
                        End If
                    End If
                Next
            End If
        Next
        Return colAllMaterialRelationsByInternalID
    End Function

    ''' <summary>
    ''' Returns processes, not material relations. The master OID is only compared, never changed.
    ''' </summary>
    Public Function GetAllUseMasterMaterialRelations(ByRef sMasterMatRelationOID As String) As CD_ProcessColl
        Dim colAllMaterialRelationsBySpecificOID As New CD_ProcessColl

        For Each oCMaterialRelation As CD_MaterialRelation In m_colMaterialRelations
            ' If we find a material relation in the top level of our collection...
            If oCMaterialRelation.sMasterMatRelationOID = sMasterMatRelationOID Then
                ' ... add it!
                colAllMaterialRelationsBySpecificOID.AddReference(oCMaterialRelation.oContainerBunch.oProcess, -1, False)
            End If

            If oCMaterialRelation.collAllMatRelsForMaterial IsNot Nothing Then
                For Each oCMatRel As CD_MaterialRelation In oCMaterialRelation.collAllMatRelsForMaterial
                    ' ... and also if there is something nested...
                    If oCMatRel.sMasterMatRelationOID = sMasterMatRelationOID Then
                        ' ... only add the nested if it is not already added as the
                        ' top level material relation item holding this nested child.
                        If Not colAllMaterialRelationsBySpecificOID.IsItem(oCMaterialRelation.oContainerBunch.oProcess.sOID) And
                   Not oCMatRel.sMasterMatRelationOID = oCMaterialRelation.sMasterMatRelationOID Then
                            ' A nested match adds the process of the top-level holder, not
                            ' anything taken from the nested relation.
                            colAllMaterialRelationsBySpecificOID.AddReference(oCMaterialRelation.oContainerBunch.oProcess, -1, False)
                        End If
                    End If
                Next
            End If
        Next
        Return colAllMaterialRelationsBySpecificOID
    End Function


	''' <summary>
	''' Every step searches only if the steps before it found nothing. The order decides which
	''' object wins when the same real OID appears in several places. The result is Nothing when no
	''' step matches.
	''' </summary>
	Public Function GetObjFromRealOID(ByVal sOIDReal As String) As Object
		Dim i As Integer
		Dim oCProductVariant As CD_ProductVariant
		Dim oCWorkplace As CD_Workplace
		Dim oCStation As CD_Station
		Dim oCShelf As CD_Shelf
		Dim oContainerBunch As CD_ContainerBunch
		Dim oCContainerArea As CD_ContainerArea
		Dim lCount As Integer
		Dim oResult As Object

		oResult = Nothing
		
		' This loop does not stop at a match, so if several variants share the real OID, the last
		' one wins.
		For Each oCProductVariant In m_colProductVariant
			If sOIDReal = oCProductVariant.sOIDReal Then
				oResult = oCProductVariant
			End If
		Next 
		If Not oResult Is Nothing Then
			
		Else
			' 1. Try to find the object in the product variant data
			For Each oCProductVariant In m_colProductVariant
				oResult = oCProductVariant.collProcessGraph.GetObjFromRealOID(sOIDReal)
				If Not oResult Is Nothing Then
					GoTo LFound
				End If
			Next oCProductVariant

			' 2. Was not found in the processgraph try, so try the Stations
			If Not oResult Is Nothing Then
				GoTo LFound
			End If
			' Only collStations is searched here. GetObjFromOID also includes parallel stations.
			oResult = oLine.collStations.GetObjFromRealOID(sOIDReal)
			If Not oResult Is Nothing Then
				GoTo LFound
			End If

			' 3. Was not found in the station try, so try the workplaces
			oResult = oLine.GetWorkplaceFromRealOID(sOIDReal)
			If Not oResult Is Nothing Then
				GoTo LFound
			End If

			' 4. Was not found with the workplace try, so try the material relations
			' (which are now intances of a product variant)
			oResult = colMaterialRelations.GetObjFromRealOID(sOIDReal)
			If Not oResult Is Nothing Then
				GoTo LFound
			End If

			' 5. Was not found with the material relation try, so now try to find the shelves
			For i = 1 To collShelves.Count()
				' A shelf matches on its own real OID first, then on the real OID of its father
				' material relation. In the second case the relation is returned, not the shelf.
				If sOIDReal = collShelves.Item(i).sOIDReal Then
					oResult = collShelves.Item(i)
					GoTo LFound
				ElseIf sOIDReal = collShelves.Item(i).oFatherMatRel.sOIDReal() Then 
					oResult = collShelves.Item(i).oFatherMatRel
					GoTo LFound
				End If
			Next i
			' 6. Strange case, we now look for "containers", but can't find the shelves. Logic states
			' that we first have to look of the shelves and after that for the containers
			For Each oCStation In oLine.collStations
				' The left container area is checked before the right one on each station.
				If oCStation.oContainerArea(enumSide.S_LEFT).sOIDReal() = sOIDReal Then
					oResult = oCStation.oContainerArea(enumSide.S_LEFT)
					Exit For 
				End If
				If oCStation.oContainerArea(enumSide.S_RIGHT).sOIDReal() = sOIDReal Then
					oResult = oCStation.oContainerArea(enumSide.S_RIGHT)
					Exit For 
				End If
			Next oCStation
			
		End If
LFound: 
		GetObjFromRealOID = oResult

	End Function


	''' <summary>
	''' Search order: variants, process graphs, stations including parallel ones, workplaces,
	''' workers, material relations, shelves, container and locked areas, then outside corners. The
	''' first hit is returned, and the result is Nothing when nothing matches.
	''' </summary>
	Public Function GetObjFromOID(ByVal sOID As String) As Object

		Dim i As Integer
		Dim lCount As Integer
		Dim oCProductVariant As CD_ProductVariant
		Dim oCStation As CD_Station
		Dim oCWorkplace As CD_Workplace
		Dim oCWorker As CD_Worker
		Dim oContainerBunch As CD_ContainerBunch
		Dim oCContainerArea As CD_ContainerArea
		Dim oCLockedArea As CD_LockedArea
		Dim oCOutsideCorner As CD_OutsideCorner
		Dim oCShelf As CD_Shelf
        Dim oResult As Object = Nothing
		
		For Each oCProductVariant In colProductVariant
			If sOID = oCProductVariant.sOID Then
				oResult = oCProductVariant
			End If
		Next 
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        For Each oCProductVariant In colProductVariant
            ' The first process graph that resolves the OID ends the variant scan.
            oResult = oCProductVariant.collProcessGraph.GetObjFromOID(sOID)
            If Not (oResult Is Nothing) Then
                Exit For
            End If
        Next
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        For Each oCStation In oLine.collStations.IncludingParallelStations
			If sOID = oCStation.sOID() Then
				oResult = oCStation
				GetObjFromOID = oResult
				Exit Function
			End If
		Next 

        oResult = oLine.GetWorkplaceFromOID(sOID)
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        For Each oCStation In oLine.collStations.IncludingParallelStations
            For Each oCWorkplace In oCStation.collWorkPlace
                ' Exit For leaves only the workplace loop, so the station loop checks oResult
                ' again itself.
                If oCWorkplace.collWorkers.IsItem(sOID) Then
                    oResult = oCWorkplace.collWorkers.Item(sOID)
                    Exit For
                End If
            Next
            If Not (oResult Is Nothing) Then
                Exit For
            End If
        Next
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        oResult = colMaterialRelations.GetObjFromOID(sOID)
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        For i = 1 To collShelves.Count
            If sOID = collShelves.Item(i).sOID Then
                oResult = collShelves.Item(i)
                Return oResult
            ElseIf sOID = collShelves.Item(i).oFatherMatRel.sOID() Then
                oResult = collShelves.Item(i).oFatherMatRel
                Return oResult
            End If
        Next i

        For Each oCStation In oLine.collStations.IncludingParallelStations

            ' A container area match ends the station loop, and its locked areas are then not
            ' searched.
            If oCStation.oContainerArea(enumSide.S_LEFT).sOID() = sOID Then
                oResult = oCStation.oContainerArea(enumSide.S_LEFT)
                Exit For
            End If
            If oCStation.oContainerArea(enumSide.S_RIGHT).sOID() = sOID Then
                oResult = oCStation.oContainerArea(enumSide.S_RIGHT)
                Exit For
            End If

            For Each oCLockedArea In oCStation.oContainerArea(enumSide.S_LEFT).collLockedAreas
                If oCLockedArea.sOID = sOID Then
                    oResult = oCLockedArea
                    Return oResult
                End If
            Next
            For Each oCLockedArea In oCStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas
                If oCLockedArea.sOID = sOID Then
                    oResult = oCLockedArea
                    Return oResult
                End If
            Next
        Next
        If Not (oResult Is Nothing) Then
            Return oResult
        End If

        ' Outside corners are searched only when advanced material planning is enabled, and only
        ' on collStations.
        If oFeature.IsAdvMatPlan Then
            For Each oCStation In oLine.collStations
                If oCStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.sOID() = sOID Then
                    oResult = oCStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner
                    Exit For
                End If
                If oCStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.sOID() = sOID Then
                    oResult = oCStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner
                    Exit For
                End If
            Next
        End If
LFound:

        GetObjFromOID = oResult

    End Function

    ' Get the material relation from the data model. Either from the materialrelation
    ' collection or from the shelf under the folder "Unallocated Parts".
    Public Function GetMatRelFromOID(ByVal sOID As String) As CD_MaterialRelation
        ' A shelf match returns the shelf's father material relation, never the shelf, so the
        ' result type always holds. The result is Nothing when no relation or shelf matches.
        Dim i As Integer

        GetMatRelFromOID = Nothing

        ' Try to find the object in the material relation data
        GetMatRelFromOID = colMaterialRelations.GetObjFromOID(sOID)
        If Not GetMatRelFromOID Is Nothing Then
            GoTo LFound
        End If
        For i = 1 To collShelves.Count
            If sOID = collShelves.Item(i).sOID Then
                GetMatRelFromOID = collShelves.Item(i).oFatherMatRel
                Exit For
            ElseIf sOID = collShelves.Item(i).oFatherMatRel.sOID() Then 
                GetMatRelFromOID = collShelves.Item(i).oFatherMatRel
                Exit For
            End If
        Next i
LFound: 
	End Function
    ' This sub is only used by the interfaces to current release of CapacityPlanner and
    ' MecBalancing to get the "shreparts" which have been merged into the logistics of
    ' other shared parts to be re distributed again on the same stations.
    Sub ReDistMergedPBsFrmOldBal()

        ' Only the two master-based logistics modes merge shared parts, so any other mode leaves
        ' every material relation as it is.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning <> enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA And
           oCDAta.oCSettings.oBalancing.eLogisticsPlanning <> enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            Exit Sub
        End If

        For Each oCMaterialRelation As CD_MaterialRelation In oCDAta.colMaterialRelations

            ' Check if the material is one of the material which had been merged together
            ' on a station with another part (master part).
            If Not String.IsNullOrEmpty(oCMaterialRelation.sMasterMatRelationOID) Then
                ' Get the master material relation.
                Dim oCMasterMatRel As CD_MaterialRelation = oCDAta.GetMatRelFromOID(oCMaterialRelation.sMasterMatRelationOID)
                ' A master that cannot be resolved, or one without a container area, leaves this
                ' relation unchanged.
                If oCMasterMatRel IsNot Nothing Then
                    If oCMasterMatRel.oContainerArea IsNot Nothing Then
                        ' Object must be redistributed to the same station ...
                        Dim oCContainerArea As CD_ContainerArea
                        ' For the same-station mode, the target is the container area on the
                        ' master's station, but on this relation's own side, not the master's
                        ' side.
                        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            ' The master's container area is used only to reach its station.
                            oCContainerArea = oCMasterMatRel.oContainerArea.oStation.oContainerArea(oCMaterialRelation.eSide)
                            If oCContainerArea IsNot Nothing Then
                                ' Any container this relation holds in the target area is removed
                                ' before the relation is listed in collDupMatRelation.
                                oCContainerArea.RemoveContainer(oCMaterialRelation.sOID(), False, False)
                                oCContainerArea.collDupMatRelation.AddReference(oCMaterialRelation, False, False)

                                ' Inserting the shrepart logistic means removing it from any existing container
                                ' (unallocated, old ccontainer or whatever).
                                oCMaterialRelation.oContainerArea = Nothing
                                oCMaterialRelation.oOutsideCorner = Nothing
                                oCMaterialRelation.bContainerIsVisible = False
                                oCMaterialRelation.bContainerIsVisibleInOC = False
                                oCMaterialRelation.bIsMasterForMaterialPlanning = False
                                ' this data is calculated so indicate why the system removed the
                                ' logistics
                                oCMaterialRelation.bUseMasterForMaterialPlanning = True
                            End If
                            ' Object must be redistributed to the same material (different stations) ...
                        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                            oCContainerArea = oCMasterMatRel.oContainerArea
                            If oCContainerArea IsNot Nothing Then
                                oCContainerArea.RemoveContainer(oCMaterialRelation.sOID(), False, False)
                                oCContainerArea.collDupMatRelation.AddReference(oCMaterialRelation, False, False)

                                ' Inserting the shrepart logistic means removing it from any existing container
                                ' (unallocated, old ccontainer or whatever).
                                oCMaterialRelation.oContainerArea = Nothing
                                oCMaterialRelation.oOutsideCorner = Nothing
                                oCMaterialRelation.bContainerIsVisible = False
                                oCMaterialRelation.bContainerIsVisibleInOC = False
                                oCMaterialRelation.bIsMasterForMaterialPlanning = False
                                ' this data is calculated so indicate why the system removed the
                                ' logistics
                                oCMaterialRelation.bUseMasterForMaterialPlanning = True
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ' Get the one worker with the given worker OID
    Friend Function GetWorkerFromOID(ByVal sWorkerOID As String) As CD_Worker

        ' Only collStations is scanned, and the first worker with the OID wins. The result is
        ' Nothing when no worker matches.
        For Each oCStation As CD_Station In mvaroLine.collStations
            For Each oCWorkplace As CD_Workplace In oCStation.collWorkPlace
                For Each oCWorker As CD_Worker In oCWorkplace.collWorkers
                    If oCWorker.sOID = sWorkerOID Then Return oCWorker
                Next
            Next
        Next

        Return Nothing

    End Function

    ' Get the one TSA with the given TSA OID
    Friend Function GetTSAFromOID(ByVal sOID As String) As CD_TSA

        ' The first process whose TSA carries the OID wins, across variants in collection order.
        For Each oCProductVariant As CD_ProductVariant In m_colProductVariant
            For Each oCProcess As CD_Process In oCProductVariant.collProcessGraph
                If oCProcess.oTSA.sOID = sOID Then Return oCProcess.oTSA
            Next
        Next

        Return Nothing

    End Function

	''' <summary>
	''' Dirty when this object's own flag or the line's flag is set.
	''' </summary>
	Friend Function IsDirty() As Boolean

		IsDirty = False

        If m_bDirty Then
            IsDirty = True
        Else
            If oLine.IsDirty Then
                IsDirty = True
            End If
        End If

	End Function

	''' <summary>
	''' Clearing also clears the line's flag, because IsDirty reports dirty while either flag is
	''' set. Setting the flag to True touches only this object.
	''' </summary>
	Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
		m_bDirty = bSetValue
        If bSetValue = False Then
            oLine.SetDirty(False)
        End If
    End Sub

    Public Sub SetNewBalancing(Optional ByRef bNew As Boolean = True)
        m_bNewBalancing = bNew
    End Sub
    Public Function IsNewBalancing() As Boolean
        IsNewBalancing = m_bNewBalancing
    End Function

#Region "CD_DataObject Implementation"
	Private Function sOIDReal() As String Implements _CDDataObject.sOIDReal

		sOIDReal = mvarsOIDReal
	End Function

    ''' <summary>
    ''' A fixed display name, as there is only one data object.
    ''' </summary>
    Private Function sName() As String Implements _CDDataObject.sName
        sName = "the data object"
    End Function

    Private Function eClass() As enumClassType Implements _CDDataObject.eClass
        eClass = enumClassType.CT_NOTHING
    End Function

    ''' <summary>
    ''' Runs a menu action and returns its result code. Each branch stores its own return value in
    ''' lRetVal.
    ''' </summary>
    Private Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Dim lRetVal As Integer
        Dim bOK As Boolean

        Select Case oAction.eAction
            Case enumAction.A_AUTOREBALANCE
                ' Run the balancing
                lRetVal = oCBalancing.DoAutomaticBalancing(True, Nothing, False, False)
            Case enumAction.A_STATIONMANAGEMENT
                ' Open the station management dialog
                lRetVal = ShowStationManagementDialog()
            Case enumAction.A_CHANGEMULTMODEVIEW
                ' Use multiple cycle time (if defined)
                lRetVal = ChangeMultiModeView()

            Case enumAction.A_SAVE_TO_E5
                ' Save the project
                lRetVal = oCDataMan.ProjectSave
            Case enumAction.A_SAVEAS_TO_E5
                ' Save as a new project
                lRetVal = oCDataMan.ProjectSaveAs
            Case enumAction.A_DELETE_IN_E5
                ' Remove the project
                bOK = oCDataMan.ProjectDelete
                ' CInt(True) is -1 and CInt(False) is 0, so a successful delete returns -1.
                lRetVal = CInt(bOK)
            Case enumAction.A_BASEDATASET
                ' Open the project properties dialog
                lRetVal = ShowProjectSettingDialog()
            Case enumAction.A_BODYDIRECTION
                ' Open the body direction dialog
                lRetVal = ShowBodyDirectionDialog()
            Case enumAction.A_ADDPROCESSGRAPH
                ' Open the product variant add dialog
                lRetVal = ShowAddProductVariantDialog()
            Case enumAction.A_CHANGE_PRODUCT_VARIANT_DATA
                lRetVal = ShowProductVariantDataDlg(False)
            Case enumAction.A_REMOVEPRODUCTVARIANT
                ' Open the product variant remove dialog
                lRetVal = ShowRemoveProductVariantDialog()
            Case enumAction.A_UPDATE_FROM_E5
                ' Update Project (e.g. after Balancing)
                lRetVal = oCDataMan.ProjectUpdate()
            Case enumAction.A_ASSIGN_WORKINGUNIT_TO_STATION
                ' Assign Working Unit to Station
                lRetVal = AssignWorkingunitToStation()
            Case Else
                ' An unknown action leaves lRetVal at 0, which is what Modify then returns.
                gDebugStop("impossible case")
        End Select


        Modify = lRetVal
    End Function

#End Region

End Class
