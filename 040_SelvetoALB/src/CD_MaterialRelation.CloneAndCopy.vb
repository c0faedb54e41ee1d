' Creates, fills and duplicates material relations, which tie a material's container to a station,
' a shelf, a locked area or a container bunch. The constructor sets the defaults. SetData writes
' the core planning quantities and sizes, and every copy routine passes through it before copying
' the remaining fields. CloneLockedArea and both CloneShelf overloads build new objects and
' register them in the owning line's collections, and CopyAttributes fills a target the caller
' already holds. Clone and Copy create nothing: they look up the object already stored under the
' same OID in the process data and attach it to a container bunch and shelf level.
' IsMaterialPlanningSame compares two relations using only the fields of the planning tab they
' have selected.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class CD_MaterialRelation
	Implements _CDDataObject
	''' <summary>
	''' Sets the defaults a relation has before SetData or a copy routine overwrites them, and
	''' creates the objects it owns: material, graphic info collection and geometry.
	''' </summary>
	Public Sub New()
		MyBase.New()
		
		' The starting planning tab depends on the logistics planning feature: fixed area when it
		' is on, montage otherwise.
		If oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK) Then
            m_eMatPlanSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
		Else
            m_eMatPlanSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGE
		End If
		
		m_bIsMasterForMaterialPlanning = True
		m_bUseMasterForMaterialPlanning = False
		m_bUsePartForInstanceModel = True
		m_lStoredNumberOfPartsPerProcess = -1
		m_bUseNewLogisticsData = False
        m_bContainerIsVisible = True
        m_bInvisibleInOC = False
		
		
		mvardFixWidth = 0
		mvardFixLength = 0
		m_eSide = enumSide.S_NOTHING
        m_sStationOID = ""


        m_bIsShelf = False
		m_lShelfLevel = 0
		m_bWalkToContainer = False
		
		
		' Each new relation gets its own empty material, so CloneShelf has to set oMaterial to
		' Nothing explicitly to drop it.
		m_oMaterial = New CD_Material
		
		collGraphicRelationOIDs = New CD_GraphicInfoColl

        ' The geometry keeps a back reference to its owner; the clone routines call
        ' pGeometry.Clone with the new relation for the same reason.
        pGeometry = New C_GeometryEx
        pGeometry.oObject = Me

        m_sMasterMatRelationOID = ""

        ' Container rotation defaults to the global setting and falls back to False when no global
        ' settings object exists yet.
        If Not oGlobalSettings Is Nothing Then
            mvarbRotated = oGlobalSettings.bRotateContainers
        Else
            mvarbRotated = False
        End If

        m_HasPriority = 0
	End Sub
	
	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			'this is the level for a storage place
			rLevel = 2
		End Get
	End Property
	
    ''' <summary>
    ''' Writes the core planning data, keeping the current value whenever an input is empty or out
    ''' of range. OIDs and the station OID are kept when empty, quantity, staple and behind when not
    ''' above zero, and fix width and length when negative. Along-line count, rotation, safety, fix
    ''' flag, planned flag and Beschickung are always overwritten, so a call that leaves them out
    ''' resets them to their defaults. Example: SetData(lConQualtity:=0, dNewFixWidth:=-1) keeps
    ''' quantity and width but sets mvarlAlongLine back to 1 and mvarbRotated to False.
    ''' </summary>
    Friend Sub SetData(Optional ByVal sOID As String = "", _
                       Optional ByVal sOIDReal As String = "", _
                              Optional ByRef sStationOID As String = "", _
                              Optional ByVal lConQualtity As Integer = 1, _
                              Optional ByVal lNewStaple As Integer = 1, _
                              Optional ByVal lNewBehind As Integer = 1, _
                              Optional ByVal lNewAlongLine As Integer = 1, _
                              Optional ByVal bNewRotated As Boolean = False, _
                              Optional ByVal dNewSafety As Double = 0, _
                              Optional ByVal dNewFixWidth As Double = 0, _
                              Optional ByVal dNewFixLength As Double = 0, _
                              Optional ByVal bNewFix As Boolean = True, _
                              Optional ByVal bPlanned As Boolean = False, _
                              Optional ByVal lNewBeschickung As Integer = 1, _
                              Optional ByRef oShelf As CD_Shelf = Nothing, _
                              Optional ByVal bNewIsInShelf As Boolean = False, _
                              Optional ByVal bNewIsShelf As Boolean = False _
                              )
        If Len(sOID) > 0 Then
            mvarsOID = sOID
        End If
        If Len(sOIDReal) > 0 Then
            mvarsOIDReal = sOIDReal
        End If

        If lConQualtity > 0 Then
            mvarlContainerQuantity = lConQualtity
        End If

        If lNewStaple > 0 Then
            mvarlStaple = lNewStaple
        End If

        If lNewBehind > 0 Then
            mvarlBehind = lNewBehind
        End If

        mvarlAlongLine = lNewAlongLine
        mvarbRotated = bNewRotated
        mvardSafety = dNewSafety

        If dNewFixWidth >= 0 Then
            mvardFixWidth = dNewFixWidth
        End If

        If dNewFixLength >= 0 Then
            mvardFixLength = dNewFixLength
        End If

        m_bFix = bNewFix
        mvarbPlanned = bPlanned
        mvarlBeschickung = lNewBeschickung

        If Len(sStationOID) > 0 Then
            m_sStationOID = sStationOID
        End If

        ' Shelf membership changes only when a shelf object is passed, so the copy routines, which
        ' pass none, never change it here.
        If IsNothing(oShelf) = False Then
            ' only Matrel could be added to Shelf!
            If bNewIsInShelf Then
                ' A relation flagged as both in-shelf and shelf is refused membership with a
                ' message, but the shelf still gets this relation as its father in the next block.
                If bNewIsShelf Then
                    MsgBox(TT("Shelves cannot be put in shelves!"), MsgBoxStyle.Exclamation)
                Else
                    m_bIsInShelf = True
                    m_oShelf = oShelf
                End If
            End If

            If bNewIsShelf Then
                oShelf.oFatherMatRel = Me
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new relation for a locked area in the given container area. It carries the source's
    ''' OIDs and planning data, a cloned geometry and a cloned locked area, and is added to the
    ''' line's material relation collection reached through oCA. No shelf is passed to SetData, so
    ''' shelf fields keep their constructor defaults.
    ''' </summary>
    Friend Function CloneLockedArea(ByRef oCA As CD_ContainerArea) As CD_MaterialRelation
        Dim oContGraphicInfo As CD_GraphicInfo
        Dim oClonedGraphicInfo As CD_GraphicInfo

        Dim oClonedMatRel As New CD_MaterialRelation
        With oClonedMatRel
            .SetData(sOID(), _
                     sOIDReal(), _
                     m_sStationOID, _
                     mvarlContainerQuantity, _
                     mvarlStaple, _
                     mvarlBehind, _
                     mvarlAlongLine, _
                     mvarbRotated, _
                     mvardSafety, _
                     mvardFixWidth, _
                     mvardFixLength, _
                     m_bFix, _
                     mvarbPlanned, _
                     mvarlBeschickung)
            .bFixPos = m_bFixPos
            .bFixSide = m_bFixSide
            ' Cloning with the new owner makes the copied geometry point back to the clone, not
            ' the source.
            .pGeometry = pGeometry.Clone(oClonedMatRel)
            .bIsLockedArea = True
            .oContainerArea = oCA

            ' The source's locked area is cloned with the new relation as owner; the clone does
            ' not share it.
            .oLockedArea = m_oLockedArea.Clone(oClonedMatRel)


        End With

        'Add GraphicInfos to MatRel
        If oFeature.IsNewLockedArea Then
            ' Graphic infos are copied only when the new locked area feature is on; otherwise the
            ' clone's collection stays empty.
            If IsSomething(collGraphicRelationOIDs) Then
                For Each oContGraphicInfo In collGraphicRelationOIDs
                    'oContGraphicInfo is of type GraphicInfo
                    'Clone the Model Ref to the Shelf
                    'It ist important that we clone the GraphInfo
                    'with Aliases. The Cloned Shelf will get its aliases not
                    '1:1 but from the Cloned matrelation pointing plannedmatrelation

                    oClonedGraphicInfo = oContGraphicInfo.Clone(oClonedMatRel)
                    ' Each graphic info is cloned for the new relation and added to the collection
                    ' the constructor created.
                    oClonedMatRel.collGraphicRelationOIDs.AddReference(oClonedGraphicInfo)
                Next
            End If
        End If


        'UPGRADE_WARNING: Greifen Sie nicht auf ein oder mehrere abgelehnte Member zu. Klicken Sie auf "Weitere Informationen", um den Grund zu erfahren, Nebeneffekt(e) möglich.
        oCA.oStation.oLine.oCDataInLine.colMaterialRelations.AddReference(oClonedMatRel, False, False)


        CloneLockedArea = oClonedMatRel
    End Function
	
	''' <summary>
	''' Builds a new shelf relation inside a container area. It has no material and no container
	''' bunch, copies the planning data, graphic infos, shelf relation OID and level, and gets its
	''' own clone of the shelf. That cloned shelf is added to the line's shelf collection.
	''' </summary>
	Friend Function CloneShelf(ByRef oCA As CD_ContainerArea) As CD_MaterialRelation
		'this clones a mat rel for a shelf in a containerArea
		
		Dim oContGraphicInfo As CD_GraphicInfo
		Dim oClonedGraphicInfo As CD_GraphicInfo
		Dim oClonedShelf As New CD_MaterialRelation
		
        ' Only shelf relations are meant to come here; the message sends ordinary relations to
        ' Clone.
        If Not bIsShelf() Then
            gDebugStop("use clone to clone normal material relations")
		End If
		
		oClonedShelf.oMaterial = Nothing
		oClonedShelf.oContainerBunch = Nothing
		
		oClonedShelf.pGeometry = pGeometry.Clone(oClonedShelf)
		
		oClonedShelf.eSide = eSide
		oClonedShelf.bFixPos = m_bFixPos
		oClonedShelf.bFixSide = m_bFixSide
        ' The fixed dummy container OID is copied as is, not regenerated.
        oClonedShelf.sFixedDummyContainerOID = m_sFixedDummyContainerOID



        oClonedShelf.SetData(sOID(), _
                             sOIDReal(), _
                             m_sStationOID, _
                             mvarlContainerQuantity, _
                             mvarlStaple, _
                             mvarlBehind, _
                             mvarlAlongLine, _
                             mvarbRotated, _
                             mvardSafety, _
                             mvardFixWidth, _
                             mvardFixLength, _
                             m_bFix, _
                             mvarbPlanned, _
                             mvarlBeschickung)
        ' oShelf first points to the source's shelf; it is replaced further down by a clone owned
        ' by the new relation.
        oClonedShelf.oShelf = oShelf
        oClonedShelf.bIsShelf = True

        oClonedShelf.oContainerArea = oCA
		
		' The internal UUID is shared with the source, so the two relations carry the same UUID.
		oClonedShelf.sInternalUUID = sInternalUUID
		
        If IsSomething(collGraphicRelationOIDs) Then
            For Each oContGraphicInfo In collGraphicRelationOIDs
                'oContGraphicInfo is of type GraphicInfo
                'Clone the Model Ref to the Shelf
                'It ist important that we clone the GraphInfo
                'with Aliases. The Cloned Shelf will get its aliases not
                '1:1 but from the Cloned matrelation pointing plannedmatrelation
                oClonedGraphicInfo = oContGraphicInfo.Clone(oClonedShelf)
                oClonedShelf.collGraphicRelationOIDs.AddReference(oClonedGraphicInfo)
            Next
        End If

        ' The shelf relation OID goes through its setter, not straight into the field.
        oClonedShelf.SetShelfRelationOID(m_sShelfRelationOID)
		
		oClonedShelf.lShelfLevel = m_lShelfLevel
		
		
		' The shelf is cloned with the new relation as owner, and this cloned shelf, not the
		' source's, is what gets registered in the line.
		oClonedShelf.oShelf = oShelf.Clone(oClonedShelf)
		
        'UPGRADE_WARNING: Greifen Sie nicht auf ein oder mehrere abgelehnte Member zu. Klicken Sie auf "Weitere Informationen", um den Grund zu erfahren, Nebeneffekt(e) möglich.
        oCA.oStation.oLine.oCDataInLine.collShelves.AddReference(oClonedShelf.oShelf)
		
		
		CloneShelf = oClonedShelf
		
	End Function
	
	''' <summary>
	''' Outside-corner overload of CloneShelf. It follows the same steps but links the clone to the
	''' outside corner instead of a container area, also copies both container visibility flags, and
	''' reaches the line through the corner's container area.
	''' </summary>
	Friend Function CloneShelf(ByRef oCA As CD_OutsideCorner) As CD_MaterialRelation
		'this clones a mat rel for a shelf in a containerArea
		
		Dim oContGraphicInfo As CD_GraphicInfo
		Dim oClonedGraphicInfo As CD_GraphicInfo
		Dim oClonedShelf As New CD_MaterialRelation
		
        If Not bIsShelf() Then
            gDebugStop("use clone to clone normal material relations")
        End If
		
		oClonedShelf.oMaterial = Nothing
		oClonedShelf.oContainerBunch = Nothing
		
		oClonedShelf.pGeometry = pGeometry.Clone(oClonedShelf)
		
		oClonedShelf.eSide = eSide
		oClonedShelf.bFixPos = m_bFixPos
		oClonedShelf.bFixSide = m_bFixSide
        oClonedShelf.sFixedDummyContainerOID = m_sFixedDummyContainerOID


        oClonedShelf.SetData(sOID(), _
                             sOIDReal(), _
                             m_sStationOID, _
                             mvarlContainerQuantity, _
                             mvarlStaple, _
                             mvarlBehind, _
                             mvarlAlongLine, _
                             mvarbRotated, _
                             mvardSafety, _
                             mvardFixWidth, _
                             mvardFixLength, _
                             m_bFix, _
                             mvarbPlanned, _
                             mvarlBeschickung)
        oClonedShelf.oShelf = oShelf
        oClonedShelf.bIsShelf = True

        ' Only oOutsideCorner is set here; oContainerArea keeps its default.
        oClonedShelf.oOutsideCorner = oCA

        oClonedShelf.sInternalUUID = sInternalUUID

        If IsSomething(collGraphicRelationOIDs) Then
            For Each oContGraphicInfo In collGraphicRelationOIDs
                'oContGraphicInfo is of type GraphicInfo
                'Clone the Model Ref to the Shelf
                'It ist important that we clone the GraphInfo
                'with Aliases. The Cloned Shelf will get its aliases not
                '1:1 but from the Cloned matrelation pointing plannedmatrelation
                oClonedGraphicInfo = oContGraphicInfo.Clone(oClonedShelf)
                oClonedShelf.collGraphicRelationOIDs.AddReference(oClonedGraphicInfo)
            Next
        End If

        oClonedShelf.SetShelfRelationOID(m_sShelfRelationOID)

        oClonedShelf.lShelfLevel = m_lShelfLevel
        ' These visibility flags are copied only in this overload; the container area overload
        ' leaves the constructor defaults.
        oClonedShelf.bContainerIsVisible = bContainerIsVisible
        oClonedShelf.bContainerIsVisibleInOC = bContainerIsVisibleInOC

        oClonedShelf.oShelf = oShelf.Clone(oClonedShelf)

        'UPGRADE_WARNING: Greifen Sie nicht auf ein oder mehrere abgelehnte Member zu. Klicken Sie auf "Weitere Informationen", um den Grund zu erfahren, Nebeneffekt(e) möglich.
        oCA.oContainerArea.oStation.oLine.oCDataInLine.collShelves.AddReference(oClonedShelf.oShelf)


        CloneShelf = oClonedShelf

    End Function

    ''' <summary>
    ''' Copies this container relation's data into a target the caller already holds, instead of
    ''' creating one. With bOnlyMatPlanningAttributes set, the target keeps its own OIDs and only
    ''' planning, geometry and display fields are copied; otherwise material, graphic infos,
    ''' logistics and part data are copied too.
    ''' </summary>
    Friend Function CopyAttributes(ByRef oMatRelationCopy As CD_MaterialRelation, Optional ByRef bOnlyMatPlanningAttributes As Boolean = False) As Boolean

        Dim oContGraphicInfo As CD_GraphicInfo
        Dim oClonedGraphicInfo As CD_GraphicInfo

        Dim lOriginalClonedOID As String
        Dim lOriginalClonedOIDReal As String

        ' The target's own OIDs are saved before SetData overwrites them, so they can be put back
        ' when only planning attributes are wanted. Example: target OID "7", source OID "3": after
        ' SetData the target reads "3", and with the flag set it is restored to "7".
        lOriginalClonedOID = oMatRelationCopy.sOID
        lOriginalClonedOIDReal = oMatRelationCopy.sOIDReal

        If oMatRelationCopy Is Nothing Then
            gDebugStop("oMatRelationCopy NOT initialized!!!")
        End If

        If Not bIsContainer() Then
            gDebugStop("Use CloneShelf to clone a shelf or CloneLockedArea to clone a LockedArea!")
        End If

        ' The station OID argument is left out, so the target keeps its station. bIsInShelf is
        ' passed without a shelf, so SetData's shelf branch does nothing.
        oMatRelationCopy.SetData(sOID(), _
                                 sOIDReal(), _
                                 , _
                                 mvarlContainerQuantity, _
                                 mvarlStaple, _
                                 mvarlBehind, _
                                 mvarlAlongLine, _
                                 mvarbRotated, _
                                 mvardSafety, _
                                 mvardFixWidth, _
                                 mvardFixLength, _
                                 m_bFix, _
                                 mvarbPlanned, _
                                 mvarlBeschickung, _
                                 bNewIsInShelf:=bIsInShelf)
        If bOnlyMatPlanningAttributes Then
            oMatRelationCopy.SetOID(lOriginalClonedOID)
            oMatRelationCopy.SetOIDReal(lOriginalClonedOIDReal)
        End If

        'Nur einmal beim der ersten Übernahme eingesetzt
        oMatRelationCopy.lStationSequenceNumber = m_lStationSequenceNumber

        ' Geometry is cloned in both modes, so even a planning-only copy moves the target to the
        ' source's position.
        oMatRelationCopy.pGeometry = pGeometry.Clone(oMatRelationCopy)
        oMatRelationCopy.bWalkToContainer = m_bWalkToContainer

        oMatRelationCopy.eSide = m_eSide

        oMatRelationCopy.bFixPos = m_bFixPos
        oMatRelationCopy.bFixSide = m_bFixSide

        oMatRelationCopy.bManuallyRemovedFromShelf = m_bManuallyRemovedFromShelf
        oMatRelationCopy.bNeedsRecalcOfPosition = m_bNeedsRecalcOfPosition
        oMatRelationCopy.lSelectedContainer = m_lSelectedContainer

        ' The selected planning tab is copied in both modes, which matters because
        ' IsMaterialPlanningSame compares by tab first.
        oMatRelationCopy.eSelectedTab = m_eMatPlanSelectedTab


        oMatRelationCopy.bContainerIsVisible = m_bContainerIsVisible
        oMatRelationCopy.bSavedAsFixedArea = m_bSavedAsFixedArea
        oMatRelationCopy.bContainerIsVisibleInOC = m_bInvisibleInOC

        oMatRelationCopy.sContAreaOID = m_strContAreaOID


        If Not bOnlyMatPlanningAttributes Then
            ' The material is cloned with the target as owner, replacing the target's current
            ' material.
            oMatRelationCopy.oMaterial = m_oMaterial.Clone(oMatRelationCopy)

            oMatRelationCopy.sInternalUUID = sInternalUUID

            oMatRelationCopy.sRelTSAPartOID = m_sRelTSAPartOID


            ' Cloned graphic infos are added to whatever the target's collection already holds;
            ' nothing is removed first.
            For Each oContGraphicInfo In collGraphicRelationOIDs
                'oContGraphicInfo is of type GraphicInfo
                'Clone the Model Ref to the Shelf
                'It ist important that we clone the GraphInfo
                'with Aliases. The Cloned Shelf will get its aliases not
                '1:1 but from the Cloned matrelation pointing plannedmatrelation
                oClonedGraphicInfo = oContGraphicInfo.Clone(oMatRelationCopy)
                oMatRelationCopy.collGraphicRelationOIDs.AddReference(oClonedGraphicInfo)
            Next


            oMatRelationCopy.SetShelfRelationOID(m_sShelfRelationOID)

            oMatRelationCopy.sFixedDummyContainerOID = m_sFixedDummyContainerOID

            oMatRelationCopy.sColourCode = m_sColourCode
            oMatRelationCopy.lContainerPrinciple = m_lContainerPrinciple
            oMatRelationCopy.sSupplyType = m_sSupplyType

            ' The target's container count comes from the per-part container count field.
            oMatRelationCopy.lNumberOfContainer = m_lNumberOfContainerPerPart
            oMatRelationCopy.sPartFamily = m_sPartFamily
            oMatRelationCopy.bAdditionalPart = m_bAdditionalPart
            oMatRelationCopy.bJISLeadPart = m_bJISLeadPart

            oMatRelationCopy.bLogistikDataChangedInE5 = m_bLogistikDataChangedInE5
            oMatRelationCopy.bContainerDataChangedInE5 = m_bContainerDataChangedInE5


            ' store new symbollength and -width
            oMatRelationCopy.dStoredContainerLength = m_dStoredContainerLength
            oMatRelationCopy.dStoredContainerWidth = m_dStoredContainerWidth


            oMatRelationCopy.bRepositionAfterLoad = m_bRepositionAfterLoad
            oMatRelationCopy.bHasNewContainerInE5 = m_bHasNewContainerInE5
            oMatRelationCopy.bDeleteFixPosAfterLoad = m_bDeleteFixPosAfterLoad

            oMatRelationCopy.bIsMasterForMaterialPlanning = m_bIsMasterForMaterialPlanning
            oMatRelationCopy.bUseMasterForMaterialPlanning = m_bUseMasterForMaterialPlanning
            oMatRelationCopy.sMasterMatRelationOID = m_sMasterMatRelationOID


            oMatRelationCopy.bUsePartForInstanceModel = m_bUsePartForInstanceModel
            oMatRelationCopy.lStoredNumberOfPartsPerProcess = m_lStoredNumberOfPartsPerProcess

            oMatRelationCopy.PartName = m_sPartName
            oMatRelationCopy.PartId = m_sPartId
            oMatRelationCopy.ProcName = m_sProcName
            oMatRelationCopy.ProcId = m_sProcId

        End If
       
    End Function
    ''' <summary>
    ''' Returns the relation already stored in the container bunch's process data under this
    ''' relation's OID, not a new object. That object, and every relation in its
    ''' collAllMatRelsForMaterial collection, is attached to the bunch. When the source sits in a
    ''' shelf, the found relation is also moved into the matching shelf from that data at the right
    ''' level.
    ''' </summary>
    Friend Function Clone(ByRef oConBunch As CD_ContainerBunch) As CD_MaterialRelation
        Dim oRelationFromData As CD_Shelf
        Dim oMatRel As CD_MaterialRelation

        Dim oCloneMatRel As CD_MaterialRelation

        Dim oNewFatherMatRel As CD_MaterialRelation

        If bIsShelf Then
            gDebugStop("Use CloneShelf to clone a shelf!")
        End If
		
		' The lookup is by mvarsOID, so the source and the returned relation share an OID; the
		' bunch's data must already hold it.
		oCloneMatRel = oConBunch.oProcess.oCDData.GetObjFromOID(mvarsOID)
        'UPGRADE_WARNING: Kann verschachtelte Funktionen verlieren. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If oCloneMatRel Is Nothing Then
            gDebugStop("")
        End If
        oCloneMatRel.oContainerBunch = oConBunch

        ' Outside-corner link and visibility are carried over only when advanced material planning
        ' is on; Copy skips this step.
        If oFeature.IsAdvMatPlan Then
            oCloneMatRel.oOutsideCorner = Me.oOutsideCorner
            oCloneMatRel.bContainerIsVisibleInOC = Me.bContainerIsVisibleInOC
        End If

        ' All relations for the same material are moved to the same bunch, so they stay together.
        If IsSomething(oCloneMatRel.collAllMatRelsForMaterial) Then
            For Each oMatRel In oCloneMatRel.collAllMatRelsForMaterial
                oMatRel.oContainerBunch = oConBunch
            Next
        End If

        ' The shelf in the target data is looked up by the OID of the source's shelf, so both data
        ' sets must use the same shelf OID.
        If bIsInShelf And IsSomething(m_oShelf) Then
            'clone shelf relation
            oRelationFromData = oConBunch.oProcess.oCDData.GetObjFromOID(oShelf.sOID)

            If IsSomething(oRelationFromData) Then
                oCloneMatRel.oShelf = oRelationFromData
                oCloneMatRel.bIsInShelf = True
                ' The level comes from the source's shelf entry stored under the clone's OID,
                ' which CInt requires to be numeric. Example: the source shelf holds OID "12" at
                ' level 3, so the clone gets level 3 and is added to level 3 of the found shelf.
                oNewFatherMatRel = oShelf.Item(CInt(oCloneMatRel.sOID))
                If IsSomething(oNewFatherMatRel) Then
                    If oNewFatherMatRel.lShelfLevel > 0 Then
                        oCloneMatRel.lShelfLevel = oNewFatherMatRel.lShelfLevel

                    End If
                End If
                ' A level of zero or less means no level is known, so the relation is linked to
                ' the shelf but placed on no level.
                If oCloneMatRel.lShelfLevel > 0 Then
                    ' The IsItem check means repeated calls do not add the same relation twice to
                    ' one level.
                    If Not oRelationFromData(oCloneMatRel.lShelfLevel).IsItem(oCloneMatRel.sOID) Then
                        'UPGRADE_WARNING: Greifen Sie nicht auf ein oder mehrere abgelehnte Member zu. Klicken Sie auf "Weitere Informationen", um den Grund zu erfahren, Nebeneffekt(e) möglich.
                        oRelationFromData(oCloneMatRel.lShelfLevel).AddReference(oCloneMatRel, False, False)
                    End If
                End If
            End If
        End If
        Clone = oCloneMatRel
    End Function
	
    ''' <summary>
    ''' Same lookup and rewiring as Clone, without copying the outside-corner link and its
    ''' visibility flag.
    ''' </summary>
    Friend Function Copy(ByRef oConBunch As CD_ContainerBunch) As CD_MaterialRelation
        Dim oRelationFromData As CD_Shelf
        Dim oMatRel As CD_MaterialRelation

        Dim oCloneMatRel As CD_MaterialRelation

        Dim oNewFatherMatRel As CD_MaterialRelation

        If bIsShelf Then
            gDebugStop("Use CloneShelf to clone a shelf!")
        End If

        oCloneMatRel = oConBunch.oProcess.oCDData.GetObjFromOID(mvarsOID)
        'UPGRADE_WARNING: Kann verschachtelte Funktionen verlieren. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If oCloneMatRel Is Nothing Then
            gDebugStop("")
        End If
        oCloneMatRel.oContainerBunch = oConBunch


        If IsSomething(oCloneMatRel.collAllMatRelsForMaterial) Then
            For Each oMatRel In oCloneMatRel.collAllMatRelsForMaterial
                oMatRel.oContainerBunch = oConBunch
            Next
        End If

        If bIsInShelf And IsSomething(m_oShelf) Then
            'clone shelf relation
            oRelationFromData = oConBunch.oProcess.oCDData.GetObjFromOID(oShelf.sOID)

            If IsSomething(oRelationFromData) Then
                oCloneMatRel.oShelf = oRelationFromData
                oCloneMatRel.bIsInShelf = True
                oNewFatherMatRel = oShelf.Item(CInt(oCloneMatRel.sOID))
                If IsSomething(oNewFatherMatRel) Then
                    If oNewFatherMatRel.lShelfLevel > 0 Then
                        oCloneMatRel.lShelfLevel = oNewFatherMatRel.lShelfLevel

                    End If
                End If
                If oCloneMatRel.lShelfLevel > 0 Then
                    If Not oRelationFromData(oCloneMatRel.lShelfLevel).IsItem(oCloneMatRel.sOID) Then
                        'UPGRADE_WARNING: Greifen Sie nicht auf ein oder mehrere abgelehnte Member zu. Klicken Sie auf "Weitere Informationen", um den Grund zu erfahren, Nebeneffekt(e) möglich.
                        oRelationFromData(oCloneMatRel.lShelfLevel).AddReference(oCloneMatRel, False, False)
                    End If
                End If
            End If
        End If
        Copy = oCloneMatRel


    End Function
    ''' <summary>
    ''' Starts from True and sets False when the selected tabs differ. Otherwise it applies the
    ''' field checks for that tab, then compares container part quantities. The argument must not be
    ''' Nothing. Doubles are compared with a tolerance of 0.00001: fix widths 100.000004 and 100
    ''' differ by 0.000004 and still count as the same.
    ''' </summary>
    Public Function IsMaterialPlanningSame(ByRef oMatRelation As CD_MaterialRelation) As Boolean
        'needed for clipboard functionality

        'Returns true, if two materialrelation data containing material planning are identical

        IsMaterialPlanningSame = True

        If Not oMatRelation.eSelectedTab = eSelectedTab Then
            'Different container planning
            IsMaterialPlanningSame = False
        Else

            ' Fixed area compares only the fixed width and length.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                If Math.Abs(oMatRelation.dFixWidth - dFixWidth) > 0.00001 Or _
                    Math.Abs(oMatRelation.dFixLength - dFixLength) > 0.00001 Then
                    IsMaterialPlanningSame = False
                    Exit Function
                End If
            End If

            ' Logistics compares colour code, container principle, container count and rotation.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                'Logistic tab
                If oMatRelation.sColourCode <> sColourCode Or _
                    oMatRelation.lContainerPrinciple <> lContainerPrinciple Or _
                    oMatRelation.lNumberOfContainer <> lNumberOfContainer Or _
                    oMatRelation.bRotated <> bRotated Then
                    IsMaterialPlanningSame = False
                    Exit Function
                End If

            End If

            ' Classic montage compares staple, behind, Beschickung, safety and rotation.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGE Then
                'Is montage tab
                If oMatRelation.lStaple <> lStaple Or _
                    oMatRelation.lBehind <> lBehind Or oMatRelation.lBeschickung <> lBeschickung Or _
                    Math.Abs(oMatRelation.dSafety - dSafety) > 0.00001 Or _
                    oMatRelation.bRotated <> bRotated Then
                    IsMaterialPlanningSame = False
                    Exit Function
                End If

            End If

            ' New montage compares only Beschickung, staple and rotation.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGENEW Then
                'Is montage tab
                If oMatRelation.lBeschickung <> lBeschickung Or oMatRelation.lStaple <> lStaple Or _
                    oMatRelation.bRotated <> bRotated Then
                    IsMaterialPlanningSame = False
                    Exit Function
                End If

            End If

            ' Part quantities are compared only when both relations have a material with a
            ' container; if either is missing, that check is skipped and the result stays as set
            ' above. Tabs other than these four reach only this check.
            If Not oMatRelation.oMaterial Is Nothing And Not oMaterial Is Nothing Then
                If Not oMatRelation.oMaterial.oContainer Is Nothing And Not oMaterial.oContainer Is Nothing Then
                    If oMatRelation.oMaterial.oContainer.lPartsQuantity <> oMaterial.oContainer.lPartsQuantity Then
                        IsMaterialPlanningSame = False
                    End If
                End If
            End If

        End If
    End Function

End Class
