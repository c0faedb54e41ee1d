' Saves a material area (container area) and the objects placed in it into the project database.
' lSaveContainerArea is the entry point. On first save it creates the station node and area
' object, otherwise it fetches them by stored OID; it then writes the area attributes, the node's
' placement matrix and finally the relations, picking one of three relation strategies from the
' advanced-material-planning feature and the logistics-planning mode. Each strategy compares the
' live area with the backup that oCDataMan holds from connection start. It calls create, update
' and delete helpers for parts-bin and locked-area relations, which store new database OIDs back
' into the CD_GraphicInfo objects and write dummy-container, locked-area and placement attributes.
' Relation helpers signal failure by returning False; the strategies stop at the first False, and
' lSaveContainerArea turns it into a CE_SilentException.
Imports System.Runtime.InteropServices

Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib

Imports Selveto.ALB.modMain
Imports Selveto.ALB.modS_HelperFunctions
Imports Selveto.ALB.modMatrixLib

''' <summary>
''' Holds the client and the save coordinator handed in by the constructor and uses them for
''' database queries, object creation, locks and single attribute writes; all other state is read
''' from the shared objects oCDataMan, oCDAta, oFeature and oConfig.
''' </summary>
Friend Class CE5_SaveMaterialArea

    'Local variables
    Private m_oClient As CE5_Client
    ''' <summary>
    ''' m_oSave supplies lSetAttribute for single attribute writes and bSaveAs, which makes every
    ''' relation strategy create all relations instead of comparing with the backup; m_oClient
    ''' supplies the query machine, the project object, the PT names and locking.
    ''' </summary>
    Private m_oSave As CE5_Save

    'Properties
    Protected ReadOnly Property Client() As CE5_Client
        Get
            Return m_oClient
        End Get
    End Property

    ''' <summary>
    ''' The class reaches the client both through Client and through m_oClient; both refer to the
    ''' object stored by the constructor.
    ''' </summary>
    Protected ReadOnly Property Save() As CE5_Save
        Get
            Return m_oSave
        End Get
    End Property

    ''' <summary>
    ''' No argument is checked; the save methods dereference Client and Save directly, so both must
    ''' be non-Nothing before any of them is called.
    ''' </summary>
    Public Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save)
        m_oClient = client
        m_oSave = save
    End Sub

    'Container Area:
    '================
    '------------------------------------------------------------------------------
    ' lSaveContainerArea
    '------------------------------------------------------------------------------
    ' Beschreibung:	  Speichert die ContainerArea + Relationen
    ' Parameter:	  container area
    ' Rückgabe:
    '------------------------------------------------------------------------------
    Friend Sub lSaveContainerArea(ByRef oContainerArea As CD_ContainerArea)
        ' The station node (l_bdoStation) receives the layout matrix, while the area object
        ' (l_bdoContainerArea) receives attributes and relations; both are resolved first because
        ' every later step writes to one of them.
        Dim l_bdoContainerArea As DOProjectRoot
        Dim l_bdoStation As DOProjectRoot
        Dim l_bdoStationTemp As DOProjectRoot
        Dim l_sMessage As String

        ' l_bNewStation keeps the Boolean default False for areas that already exist, which makes
        ' the attribute step keep the existing graphicname unless the new locked-area style
        ' requires a switch.
        Dim l_bNewStation As Boolean


        ' A temporary ID means the area has no database object yet, so a new station node is
        ' created as a nodes child of the owning station's object, using the PT configured for
        ' container areas.
        If oCDataMan.IsTempID(oContainerArea.sOIDReal) Then
            l_bdoStationTemp = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oContainerArea.oStation.sOIDReal)
            l_bdoStation = l_bdoStationTemp.NewChild("nodes", Client.PTforContainerArea)
            ' A NewChild that returns Nothing stops the whole save with a
            ' ConfigurationProblemException instead of a silent False.
            If l_bdoStation Is Nothing Then
                l_sMessage = TT("A material area could not be created!")
                Throw New ConfigurationProblemException(l_sMessage, "", Nothing)
            End If

            ' The area object is reached through the new node's relationobject2 attribute. Its OID
            ' becomes the area's real OID, and the node's OID is kept in sSCI_OID; on later saves
            ' the Else branch fetches both objects by exactly these two values.
            l_bdoContainerArea = l_bdoStation.GetAttribute("relationobject2")
            oContainerArea.SetOIDReal(l_bdoContainerArea.GetAttribute("OID"))
            oContainerArea.sSCI_OID = l_bdoStation.GetAttribute("OID")

            ' The new area is locked exclusively and recursively before any attributes or
            ' relations are written beneath it.
            Client.LockObject(l_bdoContainerArea, EPLockMode.EPLOCK_EXCLUSIVE_RECURSIVE, True)
            l_bNewStation = True

        Else
            ' Existing area: both objects are fetched by the OIDs stored at creation; no Nothing
            ' test follows, so both OIDs must resolve.
            l_bdoContainerArea = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oContainerArea.sOIDReal)
            l_bdoStation = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oContainerArea.sSCI_OID)
        End If


        'Save Balancing Attributes:
        '--------------------------
        lSaveContainerAreaAttributes(l_bdoContainerArea, oContainerArea, l_bNewStation)

        'Save Layout Information:
        '------------------------
        lSaveContainerAreaLayoutData(l_bdoStation, oContainerArea)

        'Save relations:
        '---------------
        If oFeature.IsAdvMatPlan = True Then
            ' With advanced material planning, relations reached through the area's outside corner
            ' are saved as well. A False from any strategy ends the save with a CE_SilentException
            ' built without a message.
            If Not lSaveContainerAreaRelationsNew(l_bdoContainerArea, oContainerArea) Then Throw New CE_SilentException
        ElseIf Not (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) Then
            ' Not (A Or B) means this branch runs for every logistics-planning mode except the two
            ' master-for-same-parts modes, which both fall to the Else branch.
            If Not lSaveContainerAreaRelations(l_bdoContainerArea, oContainerArea) Then Throw New CE_SilentException
        Else
            ' In the two master-for-same-parts modes only relations visible in the area get
            ' database relations, and relations that became invisible are deleted and detached
            ' from the area.
            If Not lSaveContainerAreaRelationsRemovingInvisibleMatRels(l_bdoContainerArea, oContainerArea) Then Throw New CE_SilentException
        End If

    End Sub

    ''' <summary>
    ''' Writes the area's scalar attributes through one CE5_AttributeColl, then sets graphicname
    ''' separately. The database attribute names come from oConfig for the container-area PT, each
    ''' with a literal default. bNewStation is only read, although it is passed ByRef.
    ''' </summary>
    Private Sub lSaveContainerAreaAttributes(ByRef bdoContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea, ByRef bNewStation As Boolean)
        Dim l_typColl As Collection
        Dim l_configsearch As C_Configuration
        Dim l_sAttList As String
        Dim l_sDefAttList As String

        'Container Area: name, side, length, width
        Dim l_sAttNameName, l_sAttNameSide, l_sAttNameWidth, l_sAttNameLength, l_sAttLockLength, l_sAttLockedAreasStream As String
        Dim l_oAttColl As CE5_AttributeColl


        'Exit if data has not changed:
        '-----------------------------
        If Not Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            ' Outside save-as, an unchanged area skips everything here, including the graphicname
            ' switch at the end; in save-as every attribute is rewritten whether or not
            ' DataHasChanged is set.
            If oContainerArea.DataHasChanged = False Then Exit Sub
        End If


        'Get name of attributes:
        '-----------------------
        l_configsearch = oConfig

        'Attribute: Name
        l_sDefAttList = "name"
        ' GetAttName maps the logical attribute of PT_CONTAINER_AREA to its configured database
        ' name, with the literal passed as third argument as default name.
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "name", l_sDefAttList)
        l_sAttNameName = l_sAttList

        'Attribute: containerareaside:
        l_sDefAttList = "containerareaside"
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "containerareaside", l_sDefAttList)
        l_sAttNameSide = l_sAttList

        'Attribute: width (of area):
        l_sDefAttList = "width"
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "width", l_sDefAttList)
        l_sAttNameWidth = l_sAttList

        'Attribute: length (of area):
        l_sDefAttList = "length"
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "length", l_sDefAttList)
        l_sAttNameLength = l_sAttList

        'Attribute: locklength:
        l_sDefAttList = "materialarea_locklength_left"
        ' The logical name locklength defaults to materialarea_locklength_left, so without
        ' configuration the lock length lands in that column.
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "locklength", l_sDefAttList)
        l_sAttLockLength = l_sAttList


        'Attribute: Locked Areas Stream
        l_sDefAttList = "alb_lockedareas_stream"
        l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_CONTAINER_AREA, "alb_lockedareas_stream", l_sDefAttList)
        l_sAttLockedAreasStream = l_sAttList


        'Set Attributes:
        '---------------
        l_configsearch = Nothing
        ' A fresh collection collects all values for one write: name as string, side as the
        ' numeric value of eSide, and length and width from the area geometry as floats.
        l_oAttColl = New CE5_AttributeColl

        l_oAttColl.Add(l_sAttNameName, enumDataType.TYPE_STRING, oContainerArea.sName)
        l_oAttColl.Add(l_sAttNameSide, enumDataType.TYPE_NUMBER, oContainerArea.eSide)

        'Length and width are set separately
        l_oAttColl.Add(l_sAttNameLength, enumDataType.TYPE_FLOAT, oContainerArea.pGeometry.Length)
        l_oAttColl.Add(l_sAttNameWidth, enumDataType.TYPE_FLOAT, oContainerArea.pGeometry.Width)

        ' With the locked-areas feature, the lock length column receives -1 and the locked areas
        ' travel in the stream attribute instead. In new locked-area mode the stream is written
        ' empty, because locked areas are then saved as separate objects by
        ' lSaveContainerArea_CreateRelationLockedArea. Without the feature, only
        ' GetOverallLockLength is written.
        If oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
            l_oAttColl.Add(l_sAttLockLength, enumDataType.TYPE_FLOAT, -1)
            If oFeature.IsNewLockedArea Then
                l_oAttColl.Add(l_sAttLockedAreasStream, enumDataType.TYPE_STRING, "")
            Else
                l_oAttColl.Add(l_sAttLockedAreasStream, enumDataType.TYPE_STRING, oContainerArea.GetLockedAreasStream)
            End If
        Else
            l_oAttColl.Add(l_sAttLockLength, enumDataType.TYPE_FLOAT, oContainerArea.GetOverallLockLength)
        End If

        ' All collected attributes go to the area object in one call; its result is not checked
        ' here, unlike the graphicname writes below.
        l_oAttColl.gSetAttributes(bdoContainerArea)

        ' A newly created area gets the default graphic that matches the locked-area style; a
        ' False from lSetAttribute aborts the save with a CE_SilentException.
        If bNewStation Then
            If oFeature.IsNewLockedArea Then
                'New Material Area:
                If Save.lSetAttribute(bdoContainerArea, "graphicname", "M alb_materialarea_default_new", enumDataType.TYPE_STRING) = False Then Throw New CE_SilentException
            Else
                'New Material Area:
                If Save.lSetAttribute(bdoContainerArea, "graphicname", "M alb_materialarea_default", enumDataType.TYPE_STRING) = False Then Throw New CE_SilentException
            End If
        Else
            ' An existing area is only ever switched to the new-style graphic, never back.
            ' String.Compare without options is case-sensitive and culture-aware, so any other
            ' spelling is overwritten.
            If oFeature.IsNewLockedArea Then
                Dim l_oldgraphicname As String = bdoContainerArea.GetAttribute("graphicname")
                If Not String.Compare(l_oldgraphicname, "M alb_materialarea_default_new") = 0 Then
                    'this was changed during update check to handle new style areas
                    If Save.lSetAttribute(bdoContainerArea, "graphicname", "M alb_materialarea_default_new", enumDataType.TYPE_STRING) = False Then Throw New CE_SilentException
                End If
            End If
        End If
    End Sub

    'Layoutdaten der Container Area speichern
    '------------------------------------------------------------------------------
    ' Beschreibung:	 speichert die Layout-daten der Container Area
    ' Parameter:
    ' Rückgabe:
    '------------------------------------------------------------------------------
    Private Sub lSaveContainerAreaLayoutData(ByRef sciContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea)
        ' sciContainerArea receives the station node from lSaveContainerArea, so the placement is
        ' stored on the node and not on the area object.
        Dim iepGraphicData As IEPGraphicData
        Dim lNumberOfInfos As Integer
        Dim epGraphicInformation As tagEPGraphicInformation
        Dim sMessage As String

        ' Outside save-as, the layout is left untouched when the project layout is fixed
        ' (bFixLayout) or the area's layout has not changed; save-as writes it even with a fixed
        ' layout.
        If Not Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            If oCDAta.bFixLayout = True Then Exit Sub
            If oContainerArea.LayoutHasChanged() = False Then Exit Sub
        End If

        ' The structure is initialised first; only slots 0-2, 4-6, 8-10 and 12-14 are overwritten
        ' below, so slots 3, 7, 11 and 15 keep their initial values.
        InitEPGraphicInformationMatrix(epGraphicInformation)

        ' The nine transformation values are spread over the 16-slot array in groups of four:
        ' values 0-2 go to slots 0-2, values 3-5 to slots 4-6 and values 6-8 to slots 8-10,
        ' skipping every fourth slot.
        epGraphicInformation.dblMatrix(0) = oContainerArea.pGeometry.GetTransformationMatrixValue(0)
        epGraphicInformation.dblMatrix(1) = oContainerArea.pGeometry.GetTransformationMatrixValue(1)
        epGraphicInformation.dblMatrix(2) = oContainerArea.pGeometry.GetTransformationMatrixValue(2)

        epGraphicInformation.dblMatrix(4) = oContainerArea.pGeometry.GetTransformationMatrixValue(3)
        epGraphicInformation.dblMatrix(5) = oContainerArea.pGeometry.GetTransformationMatrixValue(4)
        epGraphicInformation.dblMatrix(6) = oContainerArea.pGeometry.GetTransformationMatrixValue(5)

        epGraphicInformation.dblMatrix(8) = oContainerArea.pGeometry.GetTransformationMatrixValue(6)
        epGraphicInformation.dblMatrix(9) = oContainerArea.pGeometry.GetTransformationMatrixValue(7)
        epGraphicInformation.dblMatrix(10) = oContainerArea.pGeometry.GetTransformationMatrixValue(8)

        ' The area's real position goes into slots 12-14, the fourth group of four, after the
        ' three transformation groups.
        epGraphicInformation.dblMatrix(12) = oContainerArea.pGeometry.RealX
        epGraphicInformation.dblMatrix(13) = oContainerArea.pGeometry.RealY
        epGraphicInformation.dblMatrix(14) = oContainerArea.pGeometry.RealZ


        ' Assigning the node to an IEPGraphicData variable converts it to that interface; the
        ' conversion fails at run time if the object does not support it.
        iepGraphicData = sciContainerArea
        ' One graphic information record is written; lNumberOfInfos reports how many were taken,
        ' and any count other than 1 stops the save with an ApplicationException.
        iepGraphicData.SetAllGraphicAttributes(1, lNumberOfInfos, epGraphicInformation)
        If Not lNumberOfInfos = 1 Then
            sMessage = TT("Graphic information for material area could not be read.")
            Throw New ApplicationException(sMessage)
        End If

    End Sub

    'Relationen der ContainerArea speichern
    '------------------------------------------------------------------------------
    ' Beschreibung: Wird die ContainerArea geändert,
    '		Alle Relationen löschen und 'neu ertseufen' bzw. ändert.
    ' Parameter:
    ' Rückgabe:
    '------------------------------------------------------------------------------
    Private Function lSaveContainerAreaRelations(ByRef bdoContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
        ' Default relation strategy with three paths. New balancing or save-as creates everything.
        ' When the backup contains this area, each graphic info is created or updated, and a
        ' second pass deletes what disappeared. Without a backup entry, everything is created. The
        ' first False from a helper is returned at once, without undoing database changes already
        ' made.
        Dim l_oContainerAreaOld As CD_ContainerArea
        Dim l_bIsNotInCA As Boolean
        Dim l_bFound As Boolean
        Dim l_oGraphicInfo As CD_GraphicInfo
        Dim l_oGraphicInfoBackup As CD_GraphicInfo
        Dim l_oMatRel As CD_MaterialRelation
        Dim l_oMatRelBackUp As CD_MaterialRelation
        Dim l_oParentContainerArea As CD_ContainerArea
        Dim l_oLockedArea As CD_GraphicInfo

        ' In new balancing or save-as the backup is not consulted at all; every qualifying graphic
        ' info gets a new database relation, whatever OID it currently holds.
        If oCDAta.IsNewBalancing Or Save.bSaveAs Then
            'Loop through all Relations and add only the Dummy Relations:
            '------------------------------------------------------------
            For Each l_oMatRel In oContainerArea.collMatRelation
                ' Only container relations that are not in a shelf get parts-bin relations; Not
                ' binds to bIsInShelf alone, and And evaluates both flags.
                If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                    Next
                End If
                ' This test is independent of the container test above, so a relation that is both
                ' a container outside a shelf and a locked area gets a parts bin and a locked area
                ' for each of its graphic infos.
                If oFeature.IsNewLockedArea Then
                    If l_oMatRel.bIsLockedArea Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                End If
            Next

        Else
            'Get the old Materialrelations, which have been created for the same Container Area at start of server connection:
            '---------------------------------------------------------------------------------------------------------------
            If IsSomething(oCDataMan.GetDataBackup) Then l_oContainerAreaOld = oCDataMan.GetDataBackup.GetObjFromOID(oContainerArea.sOID)

            ' The old area was looked up by sOID in the backup. When the backup or that entry is
            ' missing, the Else branch treats the area as created during this balancing run and
            ' creates everything.
            If IsSomething(l_oContainerAreaOld) Then
                'loop through all relations of the container area:
                '-------------------------------------------------
                For Each l_oMatRel In oContainerArea.collMatRelation
                    'Only actions + dummy relations (operators etc..):
                    '--------------------------------------------------------------------------------
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then

                        'Loop through all GraphicInfos of the material relation:
                        '-------------------------------------------------------
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            ' A temporary OID marks a graphic info that was never stored, so it is
                            ' created now. The locked-area loop inside walks all graphic infos of
                            ' the relation, once for every temporary graphic info met here.
                            If oCDataMan.IsTempID(l_oGraphicInfo.sOID) Then
                                'GraphicRelation was not saved at first connection. Create it now:
                                '-----------------------------------------------------------------
                                If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                If oFeature.IsNewLockedArea Then
                                    If l_oMatRel.bIsLockedArea Then
                                        For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                        Next
                                    End If
                                End If
                            Else
                                'Check, if the relation was already in the container area when 'save as' was started:
                                '----------------------------------------------------------------------------------
                                l_bFound = False
                                ' GetDataBackup is non-Nothing here because l_oContainerAreaOld
                                ' was found in it. The live relation is looked up in the backup's
                                ' relation collection by its OID, to decide between updating and
                                ' re-creating.
                                l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                If IsSomething(l_oMatRelBackUp) Then

                                    'For shelf materila it´s not enough, that relation is in the old data base
                                    'It has to be in the same area as first time material was conneced to area
                                    'otherwise Connection/Disconnection will not work
                                    If l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf Then
                                        ' The graphic info counts as found only if the shelf flag
                                        ' is unchanged and its OID is among the backup's graphic
                                        ' infos; a relation moved into or out of a shelf is
                                        ' therefore always re-created.
                                        For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                            If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                                l_bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    'AlsoCheck if material relation has changed its area:
                                    If Not l_oMatRelBackUp.oContainerArea Is Nothing Then
                                        ' An update in place needs both conditions: the graphic
                                        ' info existed before, and the relation's area OID equals
                                        ' the backup's. Otherwise a new database relation is
                                        ' created, and in new locked-area mode the relation's
                                        ' locked areas as well.
                                        If l_bFound And l_oMatRel.oContainerArea.sOID() = l_oMatRelBackUp.oContainerArea.sOID() Then
                                            If Not lSaveContainerArea_UpdateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        Else
                                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                            If oFeature.IsNewLockedArea Then
                                                If l_oMatRel.bIsLockedArea Then
                                                    For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                        If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' The backup relation had no area, so the graphic info is
                                        ' saved as new, including locked areas in new locked-area
                                        ' mode.
                                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        If oFeature.IsNewLockedArea Then
                                            If l_oMatRel.bIsLockedArea Then
                                                For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                    If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                Next
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The relation is not in the backup at all, so it is created,
                                    ' with its locked areas in new locked-area mode.
                                    If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                    If oFeature.IsNewLockedArea Then
                                        If l_oMatRel.bIsLockedArea Then
                                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Else 'Material Relation + locked area
                        ' Relations that are not containers outside a shelf are saved here only as
                        ' locked areas, and only in new locked-area mode; other relations of this
                        ' kind get no database objects from this method.
                        If oFeature.IsNewLockedArea Then
                            If l_oMatRel.bIsLockedArea Then
                                'Loop through all GraphicInfos of the material relation:
                                '-------------------------------------------------
                                For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                    If oCDataMan.IsTempID(l_oLockedArea.sOID) Then
                                        'GraphicRelation was not saved at first connection. Create it now:
                                        '-----------------------------------------------------------------
                                        If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                    Else
                                        ' Same backup lookup as for parts bins, but l_bFound does
                                        ' not depend on the shelf flag.
                                        l_bFound = False
                                        l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                        If IsSomething(l_oMatRelBackUp) Then

                                            'Check for GraphicRelations
                                            '--------------------------
                                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                                If l_oGraphicInfoBackup.sOID = l_oLockedArea.sOID Then
                                                    l_bFound = True
                                                    Exit For
                                                End If
                                            Next

                                            'AlsoCheck if material relation has changed its area (no check necessary if an area is null):
                                            If Not (l_oMatRelBackUp.oContainerArea Is Nothing OrElse l_oMatRel.oContainerArea Is Nothing) Then
                                                ' When either relation has no area, OrElse skips the
                                                ' comparison, and nothing at all is written for this
                                                ' locked area. Otherwise the locked area is updated
                                                ' only if found with the same area OID, and created
                                                ' anew if not.
                                                If l_bFound And l_oMatRelBackUp.oContainerArea.sOID() = l_oMatRel.oContainerArea.sOID() Then
                                                    If Not lSaveContainerArea_UpdateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                Else
                                                    If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                End If
                                            End If

                                        End If

                                    End If
                                Next
                            End If
                        End If
                    End If

                Next

                'Delete the relations, which were removed from the material area:
                '------------------------------------------------------------------
                For Each l_oMatRelBackUp In l_oContainerAreaOld.collMatRelation

                    ' Deletion pass over the backup's relations. Not binds tighter than And, so
                    ' this reads (Not bIsInShelf) And bIsContainer, the same selection as the
                    ' create loop; all other backup relations are checked for locked areas only.
                    If Not l_oMatRelBackUp.bIsInShelf And l_oMatRelBackUp.bIsContainer Then
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Remove the relation from PT, if the relation was not updated with an area.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        ' l_oMatRel is the live relation with the backup's OID. When it no longer
                        ' exists or has lost its area, every graphic relation the backup lists for
                        ' it is deleted.
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        ElseIf l_oMatRel.oContainerArea Is Nothing Then
                            l_bIsNotInCA = True
                        End If

                        If l_bIsNotInCA Then
                            ' l_oMatRel may be Nothing here; lSaveContainerArea_DeleteRelation
                            ' then deletes only the database object and skips updating the live
                            ' relation.
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                            Next
                        Else
                            'Relation exists in old and new CA -> Check if DB information may have changed
                            If Not (l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf) Or Not (l_oMatRel.oContainerArea.sOID() = l_oMatRelBackUp.oContainerArea.sOID()) Then
                                'Recreate all GraphicRelations for the new materialrelation:
                                '-----------------------------------------------------------
                                For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                    ' A changed shelf flag or area left l_bFound False or the area
                                    ' comparison unequal above, so replacements were created
                                    ' there; all stored backup graphic relations are deleted, and
                                    ' temporary IDs are skipped because they have nothing in the
                                    ' database.
                                    If Not oCDataMan.IsTempID(l_oGraphicInfoBackup.sOID) Then
                                        If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    End If
                                Next
                            Else
                                'Delete old graphic relations (which are no more in the current material relation:
                                '---------------------------------------------------------------------------------------
                                For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                    ' Same shelf state and area: only backup graphic relations
                                    ' whose OID no longer appears in the live relation are
                                    ' deleted. Example: the backup holds A and B, and the live
                                    ' relation holds A and a temporary C. B is deleted, A was
                                    ' updated above, and C was created.
                                    l_bFound = False
                                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                                        If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                            l_bFound = True
                                            Exit For
                                        End If
                                    Next
                                    If Not l_bFound Then
                                        If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    End If
                                Next
                            End If
                        End If

                    Else
                        ' Other backup relations (shelf or non-container) only lose their
                        ' locked-area objects, and only when the live relation is gone or has no
                        ' area, either through its outside corner or directly.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Only locked area graphic relations have to be deleted.
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        Else
                            'Searching the Container Area of Locked Area
                            l_oParentContainerArea = Nothing
                            ' The outside corner's area takes precedence over a directly assigned
                            ' area when both are set.
                            If Not l_oMatRel.oOutsideCorner Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oOutsideCorner.oContainerArea
                            ElseIf Not l_oMatRel.oContainerArea Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oContainerArea
                            End If
                            If l_oParentContainerArea Is Nothing Then
                                l_bIsNotInCA = True
                            End If

                        End If

                        ' Relations that still resolve to an area keep their locked areas; the
                        ' create and update loop above already handled them.
                        If l_bIsNotInCA Then
                            'Delete ALL graphic relations:
                            '-----------------------------
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelationLockedArea(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                            Next
                        End If
                    End If
                Next

            Else
                'Material Relation wurde im Balancing-Lauf erstmals erzeugt:
                'Loop through all Relations and add only the Dummy Relations:
                '------------------------------------------------------------
                For Each l_oMatRel In oContainerArea.collMatRelation
                    ' No backup entry: the same creation rules as on the new-balancing path at the
                    ' top.
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                    If oFeature.IsNewLockedArea Then
                        If l_oMatRel.bIsLockedArea Then
                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                            Next
                        End If
                    End If
                Next
            End If
        End If

        ' Reached only when every helper call returned True.
        Return True

    End Function

    'Relationen der ContainerArea speichern
    '------------------------------------------------------------------------------
    ' Beschreibung: Wird die ContainerArea geändert,
    '		Alle Relationen löschen und 'neu ertseufen' bzw. ändert.
    '       Unterstützt die Änderung von ContainerAreas bzw. deren Zuweisung
    '       zu Relations bzw. GraphicInfos
    ' Parameter:
    ' Rückgabe:
    '------------------------------------------------------------------------------
    Private Function lSaveContainerAreaRelationsNew(ByRef bdoContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
        ' Strategy used with advanced material planning. It follows the three paths of
        ' lSaveContainerAreaRelations, but also covers relations attached to the area's outside
        ' corner, and it resolves a relation's area either directly or through its outside corner.
        ' The live area and the backup area must both have an oOutsideCorner, since its collection
        ' is iterated without a test.
        Dim l_bIsNotInCA As Boolean
        Dim l_bFound As Boolean
        Dim l_oContainerAreaOld As CD_ContainerArea
        Dim l_oGraphicInfo As CD_GraphicInfo
        Dim l_oGraphicInfoBackup As CD_GraphicInfo
        Dim l_oMatRel As CD_MaterialRelation
        Dim l_oMatRelBackUp As CD_MaterialRelation
        Dim l_oCD_MaterialRelationColl As CD_MaterialRelationColl
        Dim l_oContainerAreaNew As CD_ContainerArea
        Dim l_oContainerAreaBackup As CD_ContainerArea
        Dim l_oLockedArea As CD_GraphicInfo
        Dim l_oParentContainerArea As CD_ContainerArea

        If oCDAta.IsNewBalancing Or Save.bSaveAs Then
            'Loop through all Relations and add only the Dummy Relations:
            '------------------------------------------------------------
            For Each l_oMatRel In oContainerArea.collMatRelation
                If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                    Next
                End If
                If oFeature.IsNewLockedArea Then
                    If l_oMatRel.bIsLockedArea Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                End If
            Next

            ' Second creation pass over the outside corner's relations, with the same filters as
            ' for the area's own relations.
            For Each l_oMatRel In oContainerArea.oOutsideCorner.collMatRelation
                If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                    Next
                End If
                If oFeature.IsNewLockedArea Then
                    If l_oMatRel.bIsLockedArea Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                End If
            Next
        Else
            ' Unlike the default strategy, this path dereferences GetDataBackup without a Nothing
            ' test, so a backup must exist whenever it runs.
            l_oContainerAreaOld = oCDataMan.GetDataBackup.GetObjFromOID(oContainerArea.sOID)

            If IsSomething(l_oContainerAreaOld) Then
                ' A scratch collection merges the area's own relations and the outside corner's
                ' relations by reference, so one comparison loop handles both sources.
                l_oCD_MaterialRelationColl = New CD_MaterialRelationColl

                'Add relations & outside corner relations to one collection for two loops
                For Each l_oMatRel In oContainerArea.collMatRelation
                    l_oCD_MaterialRelationColl.AddReference(l_oMatRel, False, False)
                Next
                For Each l_oMatRel In oContainerArea.oOutsideCorner.collMatRelation
                    l_oCD_MaterialRelationColl.AddReference(l_oMatRel, False, False)
                Next

                'Hier findet der eigentliche Vergleich der neuen ContainerArea mit der alten ContainerArea statt
                For Each l_oMatRel In l_oCD_MaterialRelationColl
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            ' A temporary graphic info is created; in this strategy the
                            ' locked-area calls are made only in the Else branch, for relations
                            ' that are not containers outside a shelf.
                            If oCDataMan.IsTempID(l_oGraphicInfo.sOID) Then
                                If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                            Else
                                l_bFound = False
                                l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                If IsSomething(l_oMatRelBackUp) Then
                                    If l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf Then
                                        For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                            If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                                l_bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    'AlsoCheck if material relation has changed its area (directly or via outside corner):
                                    l_oContainerAreaBackup = Nothing
                                    ' The owning area is resolved on both sides: the direct area
                                    ' first, else the outside corner's area. Example: a relation
                                    ' that moved from the area itself to the area's outside corner
                                    ' resolves to the same area OID on both sides, so a found
                                    ' graphic info is updated rather than re-created.
                                    l_oContainerAreaNew = Nothing
                                    If Not l_oMatRelBackUp.oContainerArea Is Nothing Then
                                        l_oContainerAreaBackup = l_oMatRelBackUp.oContainerArea
                                    ElseIf Not l_oMatRelBackUp.oOutsideCorner Is Nothing Then
                                        l_oContainerAreaBackup = l_oMatRelBackUp.oOutsideCorner.oContainerArea
                                    End If
                                    If Not l_oMatRel.oContainerArea Is Nothing Then
                                        l_oContainerAreaNew = l_oMatRel.oContainerArea
                                    ElseIf Not l_oMatRel.oOutsideCorner Is Nothing Then
                                        l_oContainerAreaNew = l_oMatRel.oOutsideCorner.oContainerArea
                                    End If

                                    ' With a backup area present, the comparison dereferences
                                    ' l_oContainerAreaNew, so the live relation must still resolve
                                    ' to an area; without a backup area, the graphic info is
                                    ' simply created.
                                    If IsSomething(l_oContainerAreaBackup) Then
                                        If l_bFound And l_oContainerAreaNew.sOID() = l_oContainerAreaBackup.sOID() Then
                                            If Not lSaveContainerArea_UpdateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        Else
                                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        End If
                                    Else
                                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                    End If
                                Else
                                    If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                End If
                            End If
                        Next
                    Else
                        If oFeature.IsNewLockedArea Then
                            If l_oMatRel.bIsLockedArea Then
                                For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                    If oCDataMan.IsTempID(l_oLockedArea.sOID) Then
                                        'GraphicRelation was not saved at first connection. Create it now:
                                        If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                    Else
                                        l_bFound = False
                                        l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                        If IsSomething(l_oMatRelBackUp) Then
                                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                                If l_oGraphicInfoBackup.sOID = l_oLockedArea.sOID Then
                                                    l_bFound = True
                                                    Exit For
                                                End If
                                            Next

                                            ' Locked areas compare only the direct areas, and
                                            ' nothing is written when either is missing; And
                                            ' evaluates both Is Nothing tests before combining
                                            ' them.
                                            If Not l_oMatRelBackUp.oContainerArea Is Nothing And Not l_oMatRel.oContainerArea Is Nothing Then
                                                If l_bFound And l_oMatRelBackUp.oContainerArea.sOID() = l_oMatRel.oContainerArea.sOID() Then
                                                    If Not lSaveContainerArea_UpdateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                Else
                                                    If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                ' The scratch collection is emptied and refilled with the backup area's own
                ' relations and outside-corner relations for the deletion pass.
                l_oCD_MaterialRelationColl.RemoveAll()

                For Each l_oMatRel In l_oContainerAreaOld.collMatRelation
                    l_oCD_MaterialRelationColl.AddReference(l_oMatRel, False, False)
                Next
                For Each l_oMatRel In l_oContainerAreaOld.oOutsideCorner.collMatRelation
                    l_oCD_MaterialRelationColl.AddReference(l_oMatRel, False, False)
                Next

                For Each l_oMatRelBackUp In l_oCD_MaterialRelationColl

                    ' Deletion pass: container relations outside a shelf lose parts-bin relations,
                    ' all others only locked areas.
                    If Not l_oMatRelBackUp.bIsInShelf And l_oMatRelBackUp.bIsContainer Then
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Remove the relation from PT, if the relation was not updated with an area.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        Else
                            ' Here the outside corner's area is checked first, the reverse of the
                            ' comparison loop's order; the relation counts as out of the area only
                            ' when neither gives an area.
                            l_oParentContainerArea = Nothing
                            If Not l_oMatRel.oOutsideCorner Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oOutsideCorner.oContainerArea
                            ElseIf Not l_oMatRel.oContainerArea Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oContainerArea
                            End If
                            If l_oParentContainerArea Is Nothing Then
                                l_bIsNotInCA = True
                            End If
                        End If

                        If l_bIsNotInCA Then
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                            Next
                        Else
                            'Relation exists in old and new CA -> Check if DB information may have changed
                            l_oContainerAreaBackup = Nothing
                            l_oContainerAreaNew = Nothing
                            If Not l_oMatRelBackUp.oContainerArea Is Nothing Then
                                l_oContainerAreaBackup = l_oMatRelBackUp.oContainerArea
                            ElseIf Not l_oMatRelBackUp.oOutsideCorner Is Nothing Then
                                l_oContainerAreaBackup = l_oMatRelBackUp.oOutsideCorner.oContainerArea
                            End If
                            If Not l_oMatRel.oContainerArea Is Nothing Then
                                l_oContainerAreaNew = l_oMatRel.oContainerArea
                            ElseIf Not l_oMatRel.oOutsideCorner Is Nothing Then
                                l_oContainerAreaNew = l_oMatRel.oOutsideCorner.oContainerArea
                            End If

                            ' A changed shelf flag or resolved area means the loop above created
                            ' replacements, so every stored backup graphic relation is deleted;
                            ' both resolved areas are dereferenced in this test.
                            If Not (l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf) Or Not (l_oContainerAreaNew.sOID() = l_oContainerAreaBackup.sOID()) Then
                                'Recreate all GraphicRelations for the new materialrelation:
                                '-----------------------------------------------------------
                                For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                    If Not oCDataMan.IsTempID(l_oGraphicInfoBackup.sOID) Then
                                        If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    End If
                                Next
                            Else
                                'Delete old graphic relations (which are no more in the current material relation:
                                '---------------------------------------------------------------------------------------
                                For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                    ' As in the default strategy: with A and B in the backup and A
                                    ' plus a temporary C in the live relation, only B is deleted.
                                    l_bFound = False
                                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                                        If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                            l_bFound = True
                                            Exit For
                                        End If
                                    Next
                                    If Not l_bFound Then
                                        If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    End If
                                Next
                            End If
                        End If

                    Else
                        ' Locked-area deletion works as in the default strategy: all backup locked
                        ' areas go when the relation is gone or resolves to no area.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Only locked area graphic relations have to be deleted.
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        Else
                            'Searching the Container Area of Locked Area
                            l_oParentContainerArea = Nothing
                            If Not l_oMatRel.oOutsideCorner Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oOutsideCorner.oContainerArea
                            ElseIf Not l_oMatRel.oContainerArea Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oContainerArea
                            End If
                            If l_oParentContainerArea Is Nothing Then
                                l_bIsNotInCA = True
                            End If

                        End If

                        If l_bIsNotInCA Then
                            'Delete ALL graphic relations:
                            '-----------------------------
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelationLockedArea(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                            Next
                        End If
                    End If
                Next

            Else
                'Material Relation wurde im Balancing-Lauf erstmals erzeugt:
                'Loop through all Relations and add only the Dummy Relations:
                '------------------------------------------------------------
                For Each l_oMatRel In oContainerArea.collMatRelation
                    ' No backup entry: the area's own relations use the usual filter of container
                    ' and not in shelf.
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                    If oFeature.IsNewLockedArea Then
                        If l_oMatRel.bIsLockedArea Then
                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                            Next
                        End If
                    End If
                Next

                ' Outside-corner relations here are filtered by bIsShelf, while every other
                ' creation loop in this class filters by bIsInShelf.
                For Each l_oMatRel In oContainerArea.oOutsideCorner.collMatRelation
                    If l_oMatRel.bIsContainer And Not l_oMatRel.bIsShelf Then ' Removed shelf=outside corner OUTSIDE, else all shelf relations will be created a second time after re-start balancing #96
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                    If oFeature.IsNewLockedArea Then
                        If l_oMatRel.bIsLockedArea Then
                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                            Next
                        End If
                    End If
                Next
            End If
        End If
        Return True
    End Function

    'Relationen der ContainerArea speichern
    '------------------------------------------------------------------------------
    ' Beschreibung: Wird die ContainerArea geändert,
    '		Alle Relationen löschen und 'neu ertseufen' bzw. ändert.
    '       Relationen, die in der Material Area nicht sichtbar sind, werden entfernt.
    ' Parameter:
    ' Rückgabe:
    '------------------------------------------------------------------------------
    Private Function lSaveContainerAreaRelationsRemovingInvisibleMatRels(ByRef bdoContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
        ' Strategy for the two master-for-same-parts modes. It follows the default three paths,
        ' but a container relation gets a parts-bin relation only when bIsVisibleInContainerArea
        ' is True. The deletion pass treats a relation that became invisible like a removed one:
        ' its relations are deleted, and its area is cleared both on the live relation and on the
        ' matching relation in the process graph's container bunch.
        Dim l_bIsNotInCA As Boolean
        Dim l_bFound As Boolean
        Dim l_oContainerAreaOld As CD_ContainerArea
        Dim l_oGraphicInfo As CD_GraphicInfo
        Dim l_oGraphicInfoBackup As CD_GraphicInfo
        Dim l_oMatRel As CD_MaterialRelation
        Dim l_oMatRelBackUp As CD_MaterialRelation
        Dim l_oParentContainerArea As CD_ContainerArea
        Dim l_oLockedArea As CD_GraphicInfo

        If oCDAta.IsNewBalancing Or Save.bSaveAs Then
            'Loop through all Relations and add only the Dummy Relations:
            '------------------------------------------------------------
            For Each l_oMatRel In oContainerArea.collMatRelation
                ' Visibility is an extra filter on container relations only; locked areas are
                ' created whatever the visibility.
                If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) And l_oMatRel.bIsVisibleInContainerArea Then
                    For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                    Next
                End If

                If oFeature.IsNewLockedArea Then
                    If l_oMatRel.bIsLockedArea Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                End If
            Next
        Else
            ' GetDataBackup is dereferenced without a Nothing test on this path, so a backup must
            ' exist.
            l_oContainerAreaOld = oCDataMan.GetDataBackup.GetObjFromOID(oContainerArea.sOID)

            If IsSomething(l_oContainerAreaOld) Then

                'Hier findet der eigentliche Vergleich der neuen ContainerArea mit der alten ContainerArea statt
                For Each l_oMatRel In oContainerArea.collMatRelation

                    ' Invisible container relations fall into the Else branch and are saved only
                    ' as locked areas, if they are locked-area relations in new locked-area mode.
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) And l_oMatRel.bIsVisibleInContainerArea Then

                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs

                            If oCDataMan.IsTempID(l_oGraphicInfo.sOID) Then
                                If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                If oFeature.IsNewLockedArea Then
                                    If l_oMatRel.bIsLockedArea Then
                                        For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                            If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                        Next
                                    End If
                                End If
                            Else
                                l_bFound = False
                                l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                If IsSomething(l_oMatRelBackUp) Then
                                    If l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf Then
                                        For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                            If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                                l_bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    'AlsoCheck if material relation has changed its area
                                    If Not l_oMatRelBackUp.oContainerArea Is Nothing Then
                                        ' Update only when the graphic info is found and the area
                                        ' OID is unchanged; otherwise a new relation is created,
                                        ' with its locked areas in new locked-area mode.
                                        If l_bFound And l_oMatRel.oContainerArea.sOID() = l_oMatRelBackUp.oContainerArea.sOID() Then
                                            If Not lSaveContainerArea_UpdateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        Else
                                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                            If oFeature.IsNewLockedArea Then
                                                If l_oMatRel.bIsLockedArea Then
                                                    For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                        If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Else
                                        If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                        If oFeature.IsNewLockedArea Then
                                            If l_oMatRel.bIsLockedArea Then
                                                For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                    If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                Next
                                            End If
                                        End If
                                    End If
                                Else
                                    If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                                    If oFeature.IsNewLockedArea Then
                                        If l_oMatRel.bIsLockedArea Then
                                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Else
                        If oFeature.IsNewLockedArea Then
                            If l_oMatRel.bIsLockedArea Then
                                For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                    If oCDataMan.IsTempID(l_oLockedArea.sOID) Then
                                        'GraphicRelation was not saved at first connection. Create it now:
                                        If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                    Else
                                        l_bFound = False
                                        l_oMatRelBackUp = oCDataMan.GetDataBackup.colMaterialRelations.GetObjFromOID(l_oMatRel.sOID)
                                        If IsSomething(l_oMatRelBackUp) Then
                                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                                If l_oGraphicInfoBackup.sOID = l_oLockedArea.sOID Then
                                                    l_bFound = True
                                                    Exit For
                                                End If
                                            Next

                                            ' As in the other strategies, nothing is written for a
                                            ' stored locked area whose live or backup relation has
                                            ' no direct area.
                                            If Not l_oMatRelBackUp.oContainerArea Is Nothing And Not l_oMatRel.oContainerArea Is Nothing Then
                                                If l_bFound And l_oMatRelBackUp.oContainerArea.sOID() = l_oMatRel.oContainerArea.sOID() Then
                                                    If Not lSaveContainerArea_UpdateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                Else
                                                    If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                For Each l_oMatRelBackUp In l_oContainerAreaOld.collMatRelation

                    ' Deletion pass with the default selection of container relations outside a
                    ' shelf.
                    If Not l_oMatRelBackUp.bIsInShelf And l_oMatRelBackUp.bIsContainer Then
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Remove the relation from PT, if the relation was not updated with an area.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        ElseIf l_oMatRel.oContainerArea Is Nothing Or Not l_oMatRel.bIsVisibleInContainerArea Then
                            l_bIsNotInCA = True
                        End If

                        If l_bIsNotInCA Then
                            ' Every backup graphic relation is deleted; after each deletion, a
                            ' live relation that is invisible is detached from its area.
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                '#6422
                                If IsSomething(l_oMatRel) Then
                                    If Not l_oMatRel.bIsVisibleInContainerArea Then
                                        ' The matching relation is reached through the product
                                        ' variant of the material's process, that variant's
                                        ' process graph and the process's container bunch, keyed
                                        ' by the relation's OID. Material, process and product
                                        ' variant must all be set, and the assignment repeats for
                                        ' every deleted graphic relation.
                                        CType(oCDAta.GetObjFromOID(l_oMatRel.oMaterial.oProcess.oProductVariant.sOID), CD_ProductVariant).collProcessGraph.GetObjFromOID(l_oMatRel.oMaterial.oProcess.sOID).oContainerBunch.collMaterialRelation(l_oMatRel.sOID).oContainerArea = Nothing
                                        If Not l_oMatRel.oContainerArea Is Nothing Then
                                            l_oMatRel.oContainerArea = Nothing
                                        End If
                                    End If
                                End If
                            Next
                        ElseIf Not (l_oMatRelBackUp.bIsInShelf = l_oMatRel.bIsInShelf) Or Not (l_oMatRel.oContainerArea.sOID() = l_oMatRelBackUp.oContainerArea.sOID()) Then
                            'Relation exists in old and new CA, but DB information has changed:
                            'Delete the old graphic relations
                            '---------------------------------------------------------------------------------------
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                '#5135
                                If Not oCDataMan.IsTempID(l_oGraphicInfoBackup.sOID) Then
                                    ' Shelf flag or area changed: the stored backup graphic
                                    ' relations are deleted, skipping temporary ones, and an
                                    ' invisible relation is detached as above after each deletion.
                                    If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    '#6422
                                    If Not l_oMatRel.bIsVisibleInContainerArea Then
                                        CType(oCDAta.GetObjFromOID(l_oMatRel.oMaterial.oProcess.oProductVariant.sOID), CD_ProductVariant).collProcessGraph.GetObjFromOID(l_oMatRel.oMaterial.oProcess.sOID).oContainerBunch.collMaterialRelation(l_oMatRel.sOID).oContainerArea = Nothing
                                        If Not l_oMatRel.oContainerArea Is Nothing Then
                                            l_oMatRel.oContainerArea = Nothing
                                        End If
                                    End If
                                End If
                            Next
                        Else

                            'Delete old graphic relations (which are no more in the current material relation:
                            '---------------------------------------------------------------------------------------
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                ' Unchanged shelf state and area: only backup graphic relations
                                ' missing from the live relation are deleted, each followed by
                                ' detaching an invisible relation.
                                l_bFound = False
                                For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                                    If l_oGraphicInfoBackup.sOID = l_oGraphicInfo.sOID Then
                                        l_bFound = True
                                        Exit For
                                    End If
                                Next
                                If Not l_bFound Then
                                    If Not lSaveContainerArea_DeleteRelation(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                                    If Not l_oMatRel.bIsVisibleInContainerArea Then
                                        CType(oCDAta.GetObjFromOID(l_oMatRel.oMaterial.oProcess.oProductVariant.sOID), CD_ProductVariant).collProcessGraph.GetObjFromOID(l_oMatRel.oMaterial.oProcess.sOID).oContainerBunch.collMaterialRelation(l_oMatRel.sOID).oContainerArea = Nothing
                                        If Not l_oMatRel.oContainerArea Is Nothing Then
                                            l_oMatRel.oContainerArea = Nothing
                                        End If
                                    End If

                                End If
                            Next

                        End If
                    Else
                        ' Backup relations other than containers outside a shelf lose their locked
                        ' areas only when the live relation is gone or resolves to no area,
                        ' checking the outside corner first.
                        l_oMatRel = oCDAta.GetObjFromOID(l_oMatRelBackUp.sOID)
                        'Collect the relations which were deleted from the material area by the user for deleting. 
                        'Only locked area graphic relations have to be deleted.
                        l_bIsNotInCA = False

                        If l_oMatRel Is Nothing Then
                            l_bIsNotInCA = True
                        Else
                            'Searching the Container Area of Locked Area
                            l_oParentContainerArea = Nothing
                            If Not l_oMatRel.oOutsideCorner Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oOutsideCorner.oContainerArea
                            ElseIf Not l_oMatRel.oContainerArea Is Nothing Then
                                l_oParentContainerArea = l_oMatRel.oContainerArea
                            End If
                            If l_oParentContainerArea Is Nothing Then
                                l_bIsNotInCA = True
                            End If

                        End If

                        If l_bIsNotInCA Then
                            'Delete ALL graphic relations:
                            '-----------------------------
                            For Each l_oGraphicInfoBackup In l_oMatRelBackUp.collGraphicRelationOIDs
                                If Not lSaveContainerArea_DeleteRelationLockedArea(bdoContainerArea, l_oGraphicInfoBackup, l_oMatRel) Then Return False
                            Next
                        End If
                    End If

                Next

            Else

                'Material Relation wurde im Balancing-Lauf erstmals erzeugt:
                'Loop through all Relations and add only the Dummy Relations:
                '------------------------------------------------------------
                For Each l_oMatRel In oContainerArea.collMatRelation
                    ' No backup entry: everything is created as on first save, and this branch
                    ' does not apply the visibility filter.
                    If l_oMatRel.bIsContainer And (Not l_oMatRel.bIsInShelf) Then
                        For Each l_oGraphicInfo In l_oMatRel.collGraphicRelationOIDs
                            If Not lSaveContainerArea_CreateRelation(bdoContainerArea, l_oGraphicInfo) Then Return False
                        Next
                    End If
                    If oFeature.IsNewLockedArea Then
                        If l_oMatRel.bIsLockedArea Then
                            For Each l_oLockedArea In l_oMatRel.collGraphicRelationOIDs
                                If Not lSaveContainerArea_CreateRelationLockedArea(bdoContainerArea, l_oLockedArea) Then Return False
                            Next
                        End If
                    End If

                Next

            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Creates the database objects for one graphic info and writes their OIDs back into it. A
    ''' fixed-area relation gets a standalone dummy parts bin linked from the area, but only when
    ''' the dummy-container feature is set. Any other relation with a container gets a logical parts
    ''' bin linked from the area, which is in turn linked to the material's container. Runtime
    ''' errors are reported through gReportError and return False.
    ''' </summary>
    Friend Function lSaveContainerArea_CreateRelation(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        ' The normal path also falls through into Err_, where Err.Number is 0 and only the call
        ' stack is popped.
        On Error GoTo Err_

        oCCallStack.Add("lSaveContainerArea_CreateRelation")

        Dim l_sMessage As String
        Dim l_bdoRelation As DOProjectRoot
        Dim l_bdoMaterialTemp As DOProjectRoot
        Dim l_bdoCA_to_LogicalPB As DOProjectRoot
        Dim l_bdoLogicalPB_to_PB As DOProjectRoot
        Dim l_sRelationTypes As String
        Dim l_bdoDummyContainer As DOProjectRoot

        'Zuweisung echter Beziehungen
        l_sRelationTypes = "subcompitem"

        ' A fixed-area relation without the dummy-container feature creates nothing and still
        ' returns True, keeping its current OIDs.
        If oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            If oFeature.IsFeatureSet(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS) Then
                ' Resume Next lets a failing NewChild leave l_bdoDummyContainer as Nothing. The
                ' next line turns that into error 999 with a message about the PTS or balancing
                ' configuration, which Err_ then reports.
                On Error Resume Next
                l_bdoDummyContainer = Client.oBDO_Project.NewChild("", Client.PTforLogicalPartBin)
                On Error GoTo Err_

                If l_bdoDummyContainer Is Nothing Then Err.Raise(999, "CE5_Save::lSaveContainerAreaRelation", TT("Dummy parts bin could not be created! Please check your PTS or the balancing configuration!"))

                'Lock the PartsBin:
                '------------------
                m_oClient.LockObject(l_bdoDummyContainer, EPLockMode.EPLOCK_EXCLUSIVE, True)
                ' sFixedDummyContainerOID is how lSaveContainerArea_UpdateRelation finds this
                ' dummy later; lSaveContainerArea_DeleteRelation clears it.
                oGraphicInfo.oMatRelation.sFixedDummyContainerOID = l_bdoDummyContainer.GetAttribute("OID")

                ' A Nothing link jumps to Err_ without raising anything, so with no pending error
                ' the function returns its default False and nothing is reported.
                l_bdoRelation = CE5_Save.AddChild(bdoContainerArea, l_bdoDummyContainer, l_sRelationTypes)

                If IsNothing(l_bdoRelation) Then GoTo Err_
                ' For fixed areas, sOID names the dummy container itself and sOIDCAtoLogicalPB the
                ' area-to-dummy relation; the non-fixed branch below stores the relation OID in
                ' both.
                oGraphicInfo.sOID = l_bdoDummyContainer.GetAttribute("OID")
                oGraphicInfo.sOIDCAtoLogicalPB = l_bdoRelation.GetAttribute("OID")


                ' The dummy's attributes are written after sOID is set, so the attribute
                ' configured as partsBinID receives the dummy's own OID.
                If oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then lSaveDummyContainerAttributes(l_bdoDummyContainer, oGraphicInfo)

                'Update the relation information:
                '--------------------------------
                lSaveContainerAreaRelationAttributes(l_bdoRelation, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_CREATE)
            End If

        Else 'Nicht Fixed Area bzw. Temporary 
            ' Only relations with a container get a logical parts bin; the material's container
            ' object is fetched by OID and becomes the bin's child.
            If oGraphicInfo.oMatRelation.HasContainer Then
                l_bdoMaterialTemp = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oGraphicInfo.oMatRelation.oMaterial.oContainer.sOID)
                ' This NewChild runs without Resume Next, so a failure goes straight to Err_ and
                ' is reported with the error it raised.
                l_bdoDummyContainer = Client.oBDO_Project.NewChild("", Client.PTforLogicalPartBin)
                On Error GoTo Err_
                m_oClient.LockObject(l_bdoDummyContainer, EPLockMode.EPLOCK_EXCLUSIVE, True)

                l_bdoCA_to_LogicalPB = CE5_Save.AddChild(bdoContainerArea, l_bdoDummyContainer, l_sRelationTypes)

                ' This is the second link, from the logical bin to the material's container. Or
                ' evaluates both IsNothing tests; a missing link on either side ends in False
                ' without a report, as above.
                l_bdoLogicalPB_to_PB = CE5_Save.AddChild(l_bdoDummyContainer, l_bdoMaterialTemp, l_sRelationTypes)
                If IsNothing(l_bdoCA_to_LogicalPB) Or IsNothing(l_bdoLogicalPB_to_PB) Then GoTo Err_
                ' The bin-to-part relation gets a shared lock, while the bin itself holds an
                ' exclusive one.
                m_oClient.LockObject(l_bdoLogicalPB_to_PB, EPLockMode.EPLOCK_SHARED, True)

                ' sOID and sOIDCAtoLogicalPB both receive the area-to-bin relation's OID, which
                ' lSaveContainerArea_UpdateRelation relies on when it fetches both; the
                ' bin-to-part OID goes to sOIDLogicalPBtoPB.
                oGraphicInfo.sOID = l_bdoCA_to_LogicalPB.GetAttribute("OID")
                oGraphicInfo.sOIDCAtoLogicalPB = l_bdoCA_to_LogicalPB.GetAttribute("OID")
                oGraphicInfo.sOIDLogicalPBtoPB = l_bdoLogicalPB_to_PB.GetAttribute("OID")


                ' Written after sOID is set, so the partsBinID attribute receives the area-to-bin
                ' relation OID here; the result of this call is not checked.
                lSaveDummyContainerAttributes(l_bdoDummyContainer, oGraphicInfo)
                'Datenbank InternalBalancingdata für Logische PB bekanntmachen:
                l_bdoCA_to_LogicalPB.SetAttribute("internalbalancingdata", oGraphicInfo.oMatRelation.sInternalUUID)
                'Update the relation information:
                '--------------------------------
                lSaveContainerAreaRelationAttributes(l_bdoCA_to_LogicalPB, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_CREATE)
            Else
                ' A non-fixed relation without a container creates nothing; gDebugStop is called
                ' and the function still returns True.
                l_sMessage = ""
                gDebugStop(l_sMessage)
            End If

        End If

        ' Set before the Err_ label so that normal fall-through returns True.
        lSaveContainerArea_CreateRelation = True

Err_:

        ' Only a pending error is reported and forces False; jumps made without an error keep
        ' whatever result is already set.
        If Err.Number <> 0 Then
            gReportError("CE5_Save::lSaveContainerArea_CreateRelation", Err.Number, Err.Description, False, 16, "")
            lSaveContainerArea_CreateRelation = False
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Creates one locked-area object under the project, links it from the area with a subcompitem
    ''' relation, stores the object and relation OIDs in the graphic info, and writes its attributes
    ''' and placement. Unlike parts bins there is no fixed-area or feature gate, and errors are
    ''' reported under the CreateRelation name.
    ''' </summary>
    Friend Function lSaveContainerArea_CreateRelationLockedArea(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        On Error GoTo Err_

        oCCallStack.Add("lSaveContainerArea_CreateRelationLockedArea")

        Dim l_bdoRelation As DOProjectRoot
        Dim l_bdoLockedArea As DOProjectRoot
        Dim l_sRelationTypes As String

        'Zuweisung echter Beziehungen
        l_sRelationTypes = "subcompitem"

        ' Same Resume Next pattern as for dummy containers: a failed NewChild becomes error 999
        ' with a readable message.
        On Error Resume Next
        l_bdoLockedArea = Client.oBDO_Project.NewChild("", Client.PTforLockedArea)
        On Error GoTo Err_

        If l_bdoLockedArea Is Nothing Then Err.Raise(999, "CE5_Save::lSaveContainerAreaRelation", TT("Locked Area could not be created! Please check your PTS or the balancing configuration!"))

        'Lock the Locked Area:
        '---------------------
        m_oClient.LockObject(l_bdoLockedArea, EPLockMode.EPLOCK_EXCLUSIVE, True)
        ' sOID receives the new object's OID already before linking, so it holds that OID even
        ' when the link fails and the function returns False.
        oGraphicInfo.sOID = l_bdoLockedArea.GetAttribute("OID")

        l_bdoRelation = CE5_Save.AddChild(bdoContainerArea, l_bdoLockedArea, l_sRelationTypes)

        If IsNothing(l_bdoRelation) Then GoTo Err_
        oGraphicInfo.sOID = l_bdoLockedArea.GetAttribute("OID")
        ' sOIDCAtoLockedArea is what lSaveContainerArea_UpdateRelationLockedArea uses to find the
        ' link for placement updates.
        oGraphicInfo.sOIDCAtoLockedArea = l_bdoRelation.GetAttribute("OID")

        ' Neither result below is checked; a failed placement write raises error 972, which Err_
        ' reports.
        lSaveLockedAreaAttributes(l_bdoLockedArea, oGraphicInfo)

        'Update the relation information:
        '--------------------------------
        lSaveLockedAreaRelationAttributes(l_bdoRelation, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_CREATE)

        lSaveContainerArea_CreateRelationLockedArea = True

Err_:
        If Err.Number <> 0 Then
            gReportError("CE5_Save::lSaveContainerArea_CreateRelation", Err.Number, Err.Description, False, 16, "")
            lSaveContainerArea_CreateRelationLockedArea = False
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Refreshes stored parts-bin data for one graphic info. Fixed-area relations without the dummy
    ''' feature, and graphic infos with temporary OIDs, are left unchanged. With the feature, a
    ''' fixed-area relation gets its dummy attributes rewritten, plus its area-to-dummy placement
    ''' when layout or dummy data changed. Other relations get dummy attributes in master modes and
    ''' a new placement when their layout changed. Exit_ returns True, Err_ returns False.
    ''' </summary>
    Friend Function lSaveContainerArea_UpdateRelation(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim l_bdoRelation As DOProjectRoot
        Dim l_bdoMaterial As DOProjectRoot
        Dim l_bHasContainer As Boolean
        Dim l_sMessage As String

        oCCallStack.Add("lSaveContainerArea_UpdateRelation")

        ' A fixed-area relation without the dummy feature has no dummy to update; control passes
        ' to Exit_ and True is returned.
        If (oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) And Not oFeature.IsFeatureSet(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS) Then
            'Fixed Area but no fixed Area dummy creation
        Else
            ' With the dummy feature set, l_bHasContainer is True even for relations without a
            ' container. A temporary sOID has nothing stored, so control falls to Exit_ with True.
            l_bHasContainer = oGraphicInfo.oMatRelation.HasContainer Or oFeature.IsFeatureSet(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS)
            If l_bHasContainer And Not oCDataMan.IsTempID(oGraphicInfo.sOID) Then
                If (oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) And (oFeature.IsFeatureSet(enumFeature.F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS)) Then
                    If (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA) Or (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) Then
                        ' In master modes, the dummy's attributes are rewritten before the change
                        ' test whenever a dummy OID is recorded.
                        If Not oGraphicInfo.oMatRelation.sFixedDummyContainerOID = "" Then
                            l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.oMatRelation.sFixedDummyContainerOID)
                            If Not lSaveDummyContainerAttributes(l_bdoRelation, oGraphicInfo) Then GoTo Err_
                        End If
                    End If

                    ' Skipped only when neither the layout nor the dummy-container data changed;
                    ' Exit_ still returns True.
                    If oGraphicInfo.LayoutHasChanged = False Then
                        If oGraphicInfo.oMatRelation.DummyContainerDataHasChanged = False Then GoTo Exit_
                    End If

                    Try
                        ' The Try guards only the lookup. A failure is reported with the exception
                        ' text and returns False after popping the call stack; a temporary dummy
                        ' OID returns True.
                        If Not oCDataMan.IsTempID(oGraphicInfo.oMatRelation.sFixedDummyContainerOID) Then
                            l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.oMatRelation.sFixedDummyContainerOID)
                        Else
                            GoTo Exit_
                        End If
                    Catch ex As Exception
                        gReportError("CE5_Save::lSaveContainerArea_UpdateRelation", Err.Number, TT("Error when saving the relation from TSA to part.") & vbLf & ex.Message, False, 16, "")
                        oCCallStack.RemoveLast()
                        Return False
                    End Try

                    ' This function has no On Error handler, so the Err.Raise below leaves it as
                    ' an exception for the caller.
                    If IsSomethingBDO(l_bdoRelation) Then
                        If Not lSaveDummyContainerAttributes(l_bdoRelation, oGraphicInfo) Then GoTo Err_ 'Could not find Dummy Container to update
                    Else
                        l_sMessage = "Internal Error: The dummy container for the fixed material area was not found" & vbCrLf & "Data in Database seems to be corrupt."
                        Err.Raise(123, "CE5_Save::lSaveContainerArea_UpdateRelation", l_sMessage)
                    End If

                    ' IsSomething tests the OID string; when it is set, the area-to-dummy
                    ' relation's placement is rewritten in update mode, which keeps the layout
                    ' when bFixLayout is on.
                    If IsSomething(oGraphicInfo.sOIDCAtoLogicalPB) Then
                        l_bdoMaterial = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOIDCAtoLogicalPB)

                        lSaveContainerAreaRelationAttributes(l_bdoMaterial, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE)
                    End If
                Else

                    ' For non-fixed relations, lSaveContainerArea_CreateRelation stored the
                    ' area-to-bin relation OID in both sOID and sOIDCAtoLogicalPB, so both lookups
                    ' then resolve to that same object.
                    If Not oGraphicInfo.sOID = "" Then
                        l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOID)
                    End If

                    If IsNothing(oGraphicInfo.sOIDCAtoLogicalPB) Then
                        'The relation placed directly in the material area resides in oGraphicInfo.sOID
                    Else
                        l_bdoMaterial = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOIDCAtoLogicalPB)
                    End If

                    'Save 'DummyParts Bin' information:
                    '----------------------------------
                    If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                        ' lSaveDummyContainerAttributes builds its attributes but skips the write
                        ' for objects in the relationship_nodes table.
                        If IsSomethingBDO(l_bdoRelation) Then
                            If Not lSaveDummyContainerAttributes(l_bdoRelation, oGraphicInfo) Then GoTo Err_
                        End If
                    End If

                    ' The placement is rewritten only when the layout changed;
                    ' internalbalancingdata is set on the link first and again inside
                    ' lSaveContainerAreaRelationAttributes.
                    If IsSomethingBDO(l_bdoRelation) And Not IsNothing(oGraphicInfo.sOIDCAtoLogicalPB) Then

                        If oGraphicInfo.LayoutHasChanged() Then
                            'Datenbank InternalBalancingdata für Logische PB bekanntmachen:
                            l_bdoMaterial.SetAttribute("internalbalancingdata", oGraphicInfo.oMatRelation.sInternalUUID)
                            lSaveContainerAreaRelationAttributes(l_bdoMaterial, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE)

                            If IsSomethingBDO(l_bdoRelation) Then
                            End If
                            'Update 'DummyParts Bin' information:
                            '------------------------------------
                            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                                ' In master modes the dummy attributes are written once more after
                                ' the placement update.
                                If IsSomethingBDO(l_bdoRelation) Then
                                    If Not lSaveDummyContainerAttributes(l_bdoRelation, oGraphicInfo) Then GoTo Err_
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

Exit_:

        lSaveContainerArea_UpdateRelation = True
        oCCallStack.RemoveLast()
        Exit Function

' Reached only by GoTo after a False from lSaveDummyContainerAttributes; no report is made here.
Err_:
        lSaveContainerArea_UpdateRelation = False
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Refreshes a stored locked area: its attributes always, and its placement only when the
    ''' layout changed. Graphic infos with temporary OIDs are skipped and return True.
    ''' </summary>
    Friend Function lSaveContainerArea_UpdateRelationLockedArea(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim l_bdoCA_to_LockedArea As DOProjectRoot
        Dim l_bdoRelation As DOProjectRoot

        oCCallStack.Add("lSaveContainerArea_UpdateRelationLockedArea")

        If Not oCDataMan.IsTempID(oGraphicInfo.sOID) Then

            If Not oGraphicInfo.sOID = "" Then
                l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOID)
            End If

            ' sOID names the locked-area object itself (see
            ' lSaveContainerArea_CreateRelationLockedArea), so its attributes are rewritten on it;
            ' the link object is fetched separately through sOIDCAtoLockedArea.
            If IsSomethingBDO(l_bdoRelation) And Not IsNothing(oGraphicInfo.sOID) Then

                ' A False from the attribute write jumps to Err_ and returns False.
                If Not lSaveLockedAreaAttributes(l_bdoRelation, oGraphicInfo) Then GoTo Err_
                'Update graphic relation information:
                '------------------------------------
                If oGraphicInfo.LayoutHasChanged() Then
                    'Update the relation information:
                    '--------------------------------
                    If Not String.IsNullOrEmpty(oGraphicInfo.sOIDCAtoLockedArea) Then l_bdoCA_to_LockedArea = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOIDCAtoLockedArea)
                    ' The placement is rewritten only when the link OID resolves; an error 972
                    ' raised by the writer propagates, as this function has no error handler.
                    If IsSomething(l_bdoCA_to_LockedArea) Then
                        lSaveLockedAreaRelationAttributes(l_bdoCA_to_LockedArea, oGraphicInfo, CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE)
                    End If
                End If

            End If
        End If


        lSaveContainerArea_UpdateRelationLockedArea = True
        oCCallStack.RemoveLast()
        Exit Function

Err_:
        lSaveContainerArea_UpdateRelationLockedArea = False
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Deletes the stored database object named by oGraphicInfo.sOID. When a live relation is
    ''' passed, it also clears the relation's fixed dummy OID and gives the graphic info fresh
    ''' temporary IDs. Graphic infos with temporary OIDs are ignored and return True.
    ''' </summary>
    Friend Function lSaveContainerArea_DeleteRelation(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo, ByVal oMatRelation As CD_MaterialRelation) As Boolean
        Dim l_bdoRelation As DOProjectRoot
        Dim l_oGraphicInfo As CD_GraphicInfo
        Dim l_bErrorCode As Boolean
        Dim l_sMessage As String

        oCCallStack.Add("lSaveContainerArea_DeleteRelation")


        On Error GoTo Err_

        'Delete Relation between Material-CA and balancing_material:
        '-----------------------------------------------------------
        If Not oCDataMan.IsTempID(oGraphicInfo.sOID) Then

            ' When the OID no longer resolves, nothing is deleted and the function still returns
            ' True.
            l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOID)


            If IsSomethingBDO(l_bdoRelation) Then
                ' An object that is already gone raises the warning that Err_ treats as success.
                l_bdoRelation.Delete(EPDeleteOptions.EPDELETEOPTION_DELETE_DELETE_DELETE)

                'Update the data of the material relation:
                If IsSomething(oMatRelation) Then
                    ' The relation no longer has a stored fixed dummy, so the OID used by
                    ' lSaveContainerArea_UpdateRelation is cleared.
                    oMatRelation.sFixedDummyContainerOID = ""
                    ' When the live relation lists this OID among its graphic infos, the passed
                    ' graphic info gets fresh IDs from oCDataMan.GetTempOID for sOID and
                    ' sOIDCAtoLogicalPB.
                    If oMatRelation.collGraphicRelationOIDs.IsItem(oGraphicInfo.sOID) Then
                        l_oGraphicInfo = oMatRelation.collGraphicRelationOIDs.Item(oGraphicInfo.sOID)
                        oGraphicInfo.sOID = oCDataMan.GetTempOID
                        oGraphicInfo.sOIDCAtoLogicalPB = oCDataMan.GetTempOID
                    End If

                End If
                l_bErrorCode = True
            End If
        End If

        ' Set before the Err_ label so that normal fall-through returns True.
        lSaveContainerArea_DeleteRelation = True

Err_:
        'If the object was already deleted, do not throw the error:
        '----------------------------------------------------------
        ' 0x8004082D ->Warning: The object was already deleted with its ID
        If Err.Number <> 0 Then
            ' Convert.ToInt32 with base 16 accepts the 0x prefix and maps values above
            ' Int32.MaxValue to the same negative Integer that Err.Number holds; an already
            ' deleted object counts as success.
            If Err.Number = Convert.ToInt32("0x8004082D", 16) Then
                lSaveContainerArea_DeleteRelation = True
            ElseIf Err.Number = &H80040450 Then
                l_sMessage = String.Format(TT("An object could not be deleted because it is locked."))
                MessageBox.Show(oCApp.frmmain, l_sMessage, TT("Error during save"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                oCCallStack.RemoveLast()
                Return False
            Else
                gReportError("CE5_Save:lSaveContainerArea_DeleteRelation", Err.Number, Err.Description, False, 16, "")
                lSaveContainerArea_DeleteRelation = False
            End If
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Locked-area counterpart of lSaveContainerArea_DeleteRelation: it deletes the object named by
    ''' sOID and renews only sOID. There is no fixed-dummy reset and no case for locked objects, so
    ''' that error goes to gReportError.
    ''' </summary>
    Friend Function lSaveContainerArea_DeleteRelationLockedArea(ByRef bdoContainerArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo, ByVal oMatRelation As CD_MaterialRelation) As Boolean
        Dim l_bdoRelation As DOProjectRoot
        Dim l_oGraphicInfo As CD_GraphicInfo

        oCCallStack.Add("lSaveContainerArea_DeleteRelationLockedArea")

        On Error GoTo Err_

        'Delete Relation between Material-CA and locked area:
        '-----------------------------------------------------------
        If Not oCDataMan.IsTempID(oGraphicInfo.sOID) Then

            ' The object is fetched by sOID; when it does not resolve, nothing is deleted and True
            ' is returned.
            l_bdoRelation = Client.oQueryMachine.GetObjectById(oGraphicInfo.sOID)

            If IsSomethingBDO(l_bdoRelation) Then
                l_bdoRelation.Delete(EPDeleteOptions.EPDELETEOPTION_DELETE_DELETE_DELETE)

                'Update the data of the material relation:
                If IsSomething(oMatRelation) Then
                    ' When the live relation lists this OID, only the passed graphic info's sOID
                    ' is replaced by a fresh ID from oCDataMan.GetTempOID.
                    If oMatRelation.collGraphicRelationOIDs.IsItem(oGraphicInfo.sOID) Then
                        l_oGraphicInfo = oMatRelation.collGraphicRelationOIDs.Item(oGraphicInfo.sOID)
                        oGraphicInfo.sOID = oCDataMan.GetTempOID
                    End If
                End If

            End If
        End If
        lSaveContainerArea_DeleteRelationLockedArea = True

Err_:
        'If the object was already deleted, do not throw the error:
        '----------------------------------------------------------
        ' 0x8004082D ->Warning: The object was already deleted with its ID
        If Err.Number <> 0 Then
            ' An already deleted object counts as success, the same as in
            ' lSaveContainerArea_DeleteRelation.
            If Err.Number = Convert.ToInt32("0x8004082D", 16) Then
                lSaveContainerArea_DeleteRelationLockedArea = True
            Else
                gReportError("CE5_Save:lSaveContainerArea_DeleteRelationLockedArea", Err.Number, Err.Description, False, 16, "")
                lSaveContainerArea_DeleteRelationLockedArea = False
            End If
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Writes internalbalancingdata and the placement matrix of a parts-bin relation. The matrix is
    ''' a rotation about Z by a base angle, followed by translation to the graphic info's position,
    ''' plus adjustments for shelf material. The shelf steps change oGraphicInfo.pGeometry in place,
    ''' so the shifted position is what stays in the graphic info.
    ''' </summary>
    Private Function lSaveContainerAreaRelationAttributes(ByRef bdoRelation As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo, ByRef eUpdateMode As CE5_Save.enumSaveRelationForLayoutOption) As Boolean
        Dim l_dAngleInRad As Double
        Dim l_dAngleInDeg As Double

        Dim l_iEPGraphicData As IEPGraphicData
        Dim l_lNumberOfInfos As Integer
        Dim l_epGraphicInformation As tagEPGraphicInformation

        Dim l_dRelAngleX As Double
        Dim l_dRelAngleY As Double

        Dim l_dRelDistanceYMaterialArea As Double
        Dim l_dRelAngleYShelfLevel As Double
        Dim l_moTemp As Matrix

        oCCallStack.Add("lSaveContainerAreaRelationAttributes")

        ' If internalbalancingdata cannot be written, nothing else is done and False is returned.
        If Not Save.lSetAttribute(bdoRelation, "internalbalancingdata", oGraphicInfo.oMatRelation.sInternalUUID, enumDataType.TYPE_NUMBER) Then
            'Daten kann mann damit nicht verändern
        Else

            ' In update mode with a fixed layout, only internalbalancingdata is written; creation
            ' always writes the placement.
            If oCDAta.bFixLayout And eUpdateMode = CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE Then
                'Layout is fixed: keep the layout information
            Else

                'Calculate Base-Angle
                '--------------------
                If oGraphicInfo.oMatRelation.eSide = enumSide.S_LEFT Or oGraphicInfo.oMatRelation.bIsInShelf Then
                    ' Left-side material and shelf material use angle 0; every other side uses Pi,
                    ' a half turn about Z.
                    l_dAngleInRad = 0.0#
                Else
                    l_dAngleInRad = Pi
                End If

                ' Rotated relations that are not fixed add a quarter turn. Example: right side,
                ' not in a shelf, rotated gives Pi + Pi/2 = 3Pi/2.
                If oGraphicInfo.oMatRelation.bRotated And Not oGraphicInfo.oMatRelation.bFix = True Then
                    ' Rotated 90 Degree
                    '------------------
                    l_dAngleInRad = l_dAngleInRad + PI / 2.0#
                End If

                InitEPGraphicInformationMatrix(l_epGraphicInformation)
                'Set Shelf Height
                '------------------
                If oGraphicInfo.oMatRelation.bIsInShelf Then
                    'Check if Shelf is upside down
                    If oGraphicInfo.oMatRelation.bRotated Then
                        ' Rotated shelf material carries the level angle in l_dAngleInDeg,
                        ' otherwise it goes to l_dRelAngleYShelfLevel; the other variable stays 0,
                        ' which selects the RotateInShelf branch below.
                        l_dAngleInDeg = oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle
                    Else
                        l_dRelAngleYShelfLevel = oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle
                    End If

                    'Die Anpssung wurden eingeführt da LL aus der Datenbank wieder als Länge versteht. LL wird als Durchhang gewertet.
                    oGraphicInfo.pGeometry.RealY = oGraphicInfo.pGeometry.RealY + oGraphicInfo.oMatRelation.oShelf.GetMaxOverhang - oGraphicInfo.oMatRelation.oShelfLevel.dOverhang

                    ' These two lines change the stored position in place, so each call shifts it
                    ' again. RealY moves by the shelf's maximum overhang minus the level's
                    ' overhang, and RealZ rises by the maximum overhang times the tangent of the
                    ' level angle, which Math.Tan takes in radians. Example: maximum overhang 100,
                    ' level overhang 40, angle 0.1 give RealY +60 and RealZ +10.03.
                    oGraphicInfo.pGeometry.RealZ = oGraphicInfo.pGeometry.RealZ + oGraphicInfo.oMatRelation.oShelf.GetMaxOverhang * System.Math.Tan(oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle)
                Else
                    'Only for new Phase1 construction method for outside corners:
                    '-------------------------------------------------------------
                    If Not oGraphicInfo.oMatRelation.bIsShelf Then
                        ' Non-shelf material takes Z from the material relation's own geometry;
                        ' relations with bIsShelf keep their graphic info's Z.
                        oGraphicInfo.pGeometry.RealZ = oGraphicInfo.oMatRelation.pGeometry.RealZ
                    End If
                End If


                ' Rounding to five places removes floating-point residue, so quarter turns give
                ' exact values: for 3Pi/2 the sine is -1 and the cosine 0 instead of about
                ' -1.8E-16.
                l_dRelAngleY = System.Math.Round(System.Math.Sin(l_dAngleInRad), 5)
                l_dRelAngleX = System.Math.Round(System.Math.Cos(l_dAngleInRad), 5)

                'Set Geometry
                '------------
                l_moTemp = CreateMatrix(4, 4, New Double() {l_dRelAngleX, -l_dRelAngleY, 0.0#, oGraphicInfo.pGeometry.RealX, _
                                                    l_dRelAngleY, l_dRelAngleX, 0.0#, oGraphicInfo.pGeometry.RealY, _
                                                    0.0#, 0.0#, 1.0#, oGraphicInfo.pGeometry.RealZ, _
                                                    0.0#, 0.0#, 0.0#, 1.0#})


                ' Read in rows of four, the matrix is [cos, -sin, 0, X], [sin, cos, 0, Y], [0, 0,
                ' 1, Z], [0, 0, 0, 1]; for the 3Pi/2 example the first two rows are [0, 1, 0, X]
                ' and [-1, 0, 0, Y].
                If oGraphicInfo.oMatRelation.bIsInShelf Then
                    ' Only levels tilted by more than 0.001 in absolute value get the extra
                    ' RotateInShelf step. The distance passed is half the shelf's inner width plus
                    ' the already adjusted RealY, and it stays 0 when the material has no
                    ' container.
                    If Math.Abs(l_dRelAngleYShelfLevel) > 0.001 Then
                        If IsSomething(oGraphicInfo.oMatRelation.oMaterial.oContainer) Then
                            l_dRelDistanceYMaterialArea = oGraphicInfo.oMatRelation.oShelf.pInnerGeometry.Width / 2 + oGraphicInfo.pGeometry.RealY
                        End If

                        RotateInShelf(0.0#, -l_dRelDistanceYMaterialArea, 0.0#, -l_dRelAngleYShelfLevel, l_dAngleInDeg, l_moTemp)

                    ElseIf Math.Abs(l_dAngleInDeg) > 0.001 Then
                        If IsSomething(oGraphicInfo.oMatRelation.oMaterial.oContainer) Then
                            l_dRelDistanceYMaterialArea = oGraphicInfo.oMatRelation.oShelf.pInnerGeometry.Width / 2 + oGraphicInfo.pGeometry.RealY
                        End If

                        ' Same call as in the first branch; which of the two angles is non-zero
                        ' decides the rotation that RotateInShelf adds.
                        RotateInShelf(0.0#, -l_dRelDistanceYMaterialArea, 0.0#, -l_dRelAngleYShelfLevel, l_dAngleInDeg, l_moTemp)
                    End If
                End If


                ' The final matrix is flattened into dblMatrix and written as a single graphic
                ' record.
                ConvertMatrixToArray(l_moTemp, l_epGraphicInformation.dblMatrix)


                l_iEPGraphicData = bdoRelation
                l_iEPGraphicData.SetAllGraphicAttributes(1, l_lNumberOfInfos, l_epGraphicInformation)

                ' This function has no error handler, so error 972 propagates. The Err_ handler of
                ' lSaveContainerArea_CreateRelation reports it, while from
                ' lSaveContainerArea_UpdateRelation it leaves as an exception.
                If Not l_lNumberOfInfos = 1 Then
                    Err.Raise(972, "CE5_Save::lSaveContainerAreaRelationAttributes", TT("Layout information of a parts bin could not be written"))
                End If
            End If
            ' True after a placement write or after the fixed-layout skip; False only when
            ' internalbalancingdata could not be written.
            lSaveContainerAreaRelationAttributes = True
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Placement writer for locked-area links. It mirrors the parts-bin version but has no
    ''' internalbalancingdata, base angle, rotation or shelf handling, so the rotation part is
    ''' always the identity and only the translation varies.
    ''' </summary>
    Private Function lSaveLockedAreaRelationAttributes(ByRef bdoRelation As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo, ByRef eUpdateMode As CE5_Save.enumSaveRelationForLayoutOption) As Boolean
        Dim l_dAngleInRad As Double
        Dim l_dRelAngleY As Double
        Dim l_dRelAngleX As Double

        Dim l_iEPGraphicData As IEPGraphicData
        Dim l_lNumberOfInfos As Integer
        Dim l_epGraphicInformation As tagEPGraphicInformation

        Dim l_moTemp As Matrix

        oCCallStack.Add("lSaveLockedAreaRelationAttributes")

        'Layoutinfos für Dummy-Area setzen
        '---------------------------------
        If oCDAta.bFixLayout And eUpdateMode = CE5_Save.enumSaveRelationForLayoutOption.SR_UPDATE Then

        Else

            ' Angle 0 gives sine 0 and cosine 1, an identity rotation, so the matrix carries only
            ' RealX, RealY and RealZ.
            l_dAngleInRad = 0.0#

            InitEPGraphicInformationMatrix(l_epGraphicInformation)
            'Set Shelf Height
            '------------------

            If Not oGraphicInfo.oMatRelation.bIsShelf Then
                ' As for parts bins, non-shelf relations take Z from the material relation,
                ' written into oGraphicInfo.pGeometry.
                oGraphicInfo.pGeometry.RealZ = oGraphicInfo.oMatRelation.pGeometry.RealZ
            End If

            l_dRelAngleY = System.Math.Round(System.Math.Sin(l_dAngleInRad), 5)
            l_dRelAngleX = System.Math.Round(System.Math.Cos(l_dAngleInRad), 5)

            'Set Geometry
            '------------
            l_moTemp = CreateMatrix(4, 4, New Double() {l_dRelAngleX, -l_dRelAngleY, 0.0#, oGraphicInfo.pGeometry.RealX, _
                                                l_dRelAngleY, l_dRelAngleX, 0.0#, oGraphicInfo.pGeometry.RealY, _
                                                0.0#, 0.0#, 1.0#, oGraphicInfo.pGeometry.RealZ, _
                                                0.0#, 0.0#, 0.0#, 1.0#})

            ConvertMatrixToArray(l_moTemp, l_epGraphicInformation.dblMatrix)


            l_iEPGraphicData = bdoRelation
            l_iEPGraphicData.SetAllGraphicAttributes(1, l_lNumberOfInfos, l_epGraphicInformation)
            If Not l_lNumberOfInfos = 1 Then
                Err.Raise(972, "CE5_Save::lSaveLockedAreaRelationAttributes", TT("Layout information of a Locked Area could not be written"))
            End If
        End If
        ' True in both branches. A failure surfaces only as error 972, which
        ' lSaveContainerArea_CreateRelationLockedArea catches and
        ' lSaveContainerArea_UpdateRelationLockedArea lets propagate.
        lSaveLockedAreaRelationAttributes = True

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Writes the attributes of a dummy or logical parts bin. Fixed areas add size, a generated
    ''' name and the dummy graphic; every call sets part number and partsBinID; the
    ''' logistics-planning mode decides the part and process fields. Objects in the
    ''' relationship_nodes table are skipped, so called on a relation the function returns True
    ''' without writing.
    ''' </summary>
    Private Function lSaveDummyContainerAttributes(ByRef bdoDummyContainer As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim l_strPartNameAttribute As String = ""
        Dim l_strPartNumberAttribute As String = ""
        Dim l_strPartSAPAttribute As String
        Dim l_attrLength As String
        Dim l_attrWidth As String
        Dim l_strTSANameAttribute As String = ""
        Dim l_strTSANumberAttribute As String
        Dim l_strTSAList As String = ""
        Dim l_strProcessList As String = ""

        Dim l_oAttrColl As CE5_AttributeColl
        Dim l_ProcessPartBunchColl As CD_ProcessColl
        Dim l_strCombined As String = ""


        oCCallStack.Add("CE5Client::lSaveDummyContainerAttributes")

        On Error GoTo Err_

        If Not (oGraphicInfo.oMatRelation.oMaterial Is Nothing) Then

            ' GetAllProcForPB supplies the processes served by the parts bin; their names and OIDs
            ' are accumulated into two strings with the " | " separator.
            l_ProcessPartBunchColl = oGraphicInfo.oMatRelation.GetAllProcForPB

            For Each oProcess As CD_Process In l_ProcessPartBunchColl
                Dim strTSA As String = oProcess.sName
                Dim strTSAID As String = oProcess.sOID

                'Collect all processes of the parts bin (#5032)
                l_strTSANameAttribute = oCMPASupport.gAddStringItem(l_strTSANameAttribute, " | ", strTSA)
                l_strCombined = oCMPASupport.gAddStringItem(l_strCombined, " | ", strTSAID)

            Next
        End If

        l_oAttrColl = New CE5_AttributeColl

        ' Only fixed-area dummies get length, width, a generated name and the dummy graphic; the
        ' %1 in the name template receives the part number.
        If oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            Dim l_configsearch As C_Configuration
            l_configsearch = oConfig
            Dim l_sDefAttList As String
            Dim l_sAttList As String

            l_sDefAttList = "length"
            l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "length", l_sDefAttList)
            l_attrLength = l_sAttList

            l_sDefAttList = "width"
            l_sAttList = l_configsearch.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "width", l_sDefAttList)
            l_attrWidth = l_sAttList


            l_oAttrColl.Add(l_attrLength, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.GetTotalLength)
            l_oAttrColl.Add(l_attrWidth, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.GetTotalWidth)
            l_oAttrColl.Add("name", enumDataType.TYPE_STRING, gFPrint(TT("ALB Dummy parts bin for part %1"), New Object() {oGraphicInfo.oMatRelation.oMaterial.sNumber}))
            l_oAttrColl.Add("graphicname", enumDataType.TYPE_STRING, "M alb_dummycontainer_default")

        End If


        Dim l_configsearch2 As C_Configuration
        l_configsearch2 = oConfig
        Dim l_sDefAttList2 As String
        Dim l_sAttList2 As String

        ' The six part and process attributes map to configurable names for PT_LOGICAL_PARTSBIN,
        ' with attribute_20 to attribute_25 as default names.
        l_sDefAttList2 = "attribute_20"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "partName", l_sDefAttList2)
        l_strPartNameAttribute = l_sAttList2


        l_sDefAttList2 = "attribute_21"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "partNumber", l_sDefAttList2)
        l_strPartNumberAttribute = l_sAttList2


        l_sDefAttList2 = "attribute_22"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "processList", l_sDefAttList2)
        l_strProcessList = l_sAttList2


        l_sDefAttList2 = "attribute_23"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "tsaList", l_sDefAttList2)
        l_strTSAList = l_sAttList2

        l_sDefAttList2 = "attribute_24"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "partID", l_sDefAttList2)
        l_strPartSAPAttribute = l_sAttList2

        l_sDefAttList2 = "attribute_25"
        l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOGICAL_PARTSBIN, "partsBinID", l_sDefAttList2)
        l_strTSANumberAttribute = l_sAttList2

        ' Part number and partsBinID are written in every mode. These lines dereference oMaterial,
        ' so a relation without a material ends in Err_ with an error report and False.
        l_oAttrColl.Add(l_strPartNumberAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sNumber)
        ' partsBinID receives oGraphicInfo.sOID, which is the dummy's own OID for fixed areas and
        ' the area-to-bin relation OID otherwise, depending on what the caller stored before this
        ' call.
        l_oAttrColl.Add(l_strTSANumberAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.sOID)


        ' The three master modes write the material's name and OID plus the collected process
        ' strings. The two FLOW modes use PartName, PartId, ProcName and ProcId prepared on the
        ' relation. Any other mode adds nothing further.
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                l_oAttrColl.Add(l_strPartNameAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sName)
                l_oAttrColl.Add(l_strPartSAPAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sOID)
                l_oAttrColl.Add(l_strProcessList, enumDataType.TYPE_STRING, l_strTSANameAttribute)
                l_oAttrColl.Add(l_strTSAList, enumDataType.TYPE_STRING, l_strCombined)
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
                l_oAttrColl.Add(l_strPartNameAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sName)
                l_oAttrColl.Add(l_strPartSAPAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sOID)
                l_oAttrColl.Add(l_strProcessList, enumDataType.TYPE_STRING, l_strTSANameAttribute)
                l_oAttrColl.Add(l_strTSAList, enumDataType.TYPE_STRING, l_strCombined)
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION_AVAILABLE_SYSTEM
                l_oAttrColl.Add(l_strPartNameAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sName)
                l_oAttrColl.Add(l_strPartSAPAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.oMaterial.sOID)
                l_oAttrColl.Add(l_strProcessList, enumDataType.TYPE_STRING, l_strTSANameAttribute)
                l_oAttrColl.Add(l_strTSAList, enumDataType.TYPE_STRING, l_strCombined)

            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA_FLOW
                l_oAttrColl.Add(l_strPartNameAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.PartName)
                l_oAttrColl.Add(l_strPartSAPAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.PartId)
                l_oAttrColl.Add(l_strProcessList, enumDataType.TYPE_STRING, oGraphicInfo.oMatRelation.ProcName)
                l_oAttrColl.Add(l_strTSAList, enumDataType.TYPE_STRING, oGraphicInfo.oMatRelation.ProcId)
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION_FLOW
                l_oAttrColl.Add(l_strPartNameAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.PartName)
                l_oAttrColl.Add(l_strPartSAPAttribute, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.PartId)
                l_oAttrColl.Add(l_strProcessList, enumDataType.TYPE_STRING, oGraphicInfo.oMatRelation.ProcName)
                l_oAttrColl.Add(l_strTSAList, enumDataType.TYPE_STRING, oGraphicInfo.oMatRelation.ProcId)
        End Select

        lSaveDummyContainerAttributes = True
        ' Attributes are written only to objects outside the relationship_nodes table; the result
        ' of gSetAttributes becomes the return value.
        If Not bdoDummyContainer.GetTableName() = "relationship_nodes" Then
            If Not l_oAttrColl.gSetAttributes(bdoDummyContainer) Then
                lSaveDummyContainerAttributes = False
            Else
                lSaveDummyContainerAttributes = True
            End If
        End If

Err_:
        ' Any runtime error in the body is reported here and forces False.
        If Err.Number <> 0 Then
            gReportError("CE5_Save:lSaveDummyContainerAttributes", Err.Number, Err.Description, False, 16, "")
            lSaveDummyContainerAttributes = False
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Writes locked-area attributes. Only fixed-area relations get length, width, the locked
    ''' area's name and the default locked-area graphic; for other tabs the collection stays empty
    ''' and is still passed to gSetAttributes.
    ''' </summary>
    Private Function lSaveLockedAreaAttributes(ByRef bdoLockedArea As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim l_attrLength As String
        Dim l_attrWidth As String

        Dim l_oAttrColl As CE5_AttributeColl

        oCCallStack.Add("CE5Client::lSaveLockedAreaAttributes")

        On Error GoTo Err_

        l_oAttrColl = New CE5_AttributeColl


        If oGraphicInfo.oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            Dim l_configsearch2 As C_Configuration
            l_configsearch2 = oConfig
            Dim l_sDefAttList2 As String
            Dim l_sAttList2 As String

            l_sDefAttList2 = "length"
            l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOCKED_AREA, "length", l_sDefAttList2)
            l_attrLength = l_sAttList2


            l_sDefAttList2 = "width"
            l_sAttList2 = l_configsearch2.GetAttName(enumConfiguration.PT_LOCKED_AREA, "width", l_sDefAttList2)
            l_attrWidth = l_sAttList2


            l_oAttrColl.Add(l_attrLength, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.GetTotalLength)
            l_oAttrColl.Add(l_attrWidth, enumDataType.TYPE_NUMBER, oGraphicInfo.oMatRelation.GetTotalWidth)
            l_oAttrColl.Add("name", enumDataType.TYPE_STRING, oGraphicInfo.oMatRelation.oLockedArea.sName)
            l_oAttrColl.Add("graphicname", enumDataType.TYPE_STRING, "M alb_lockedarea_default")

        End If

        lSaveLockedAreaAttributes = True
        ' As for dummy containers, objects in relationship_nodes are skipped and True is returned.
        If Not bdoLockedArea.GetTableName() = "relationship_nodes" Then
            If Not l_oAttrColl.gSetAttributes(bdoLockedArea) Then
                lSaveLockedAreaAttributes = False
            Else
                lSaveLockedAreaAttributes = True
            End If
        End If

Err_:
        If Err.Number <> 0 Then
            gReportError("CE5_Save:lSaveLockedAreaAttributes", Err.Number, Err.Description, False, 16, "")
            lSaveLockedAreaAttributes = False
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Alternative placement writer for parts-bin relations, with different rules from
    ''' lSaveContainerAreaRelationAttributes. It skips everything whenever the layout is fixed, in
    ''' any mode. Shelf material faces Pi, and the quarter turn applies whatever bFix says. RealY
    ''' moves only by the level overhang, and nameshort is also written with the material number.
    ''' </summary>
    Private Function lSaveContainerAreaRelationAttributes_ORG(ByRef bdoRelation As DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim l_dAngleInRad As Double
        Dim l_dAngleInDeg As Double

        Dim l_iEPGraphicData As IEPGraphicData
        Dim l_lNumberOfInfos As Integer
        Dim l_epGraphicInformation As tagEPGraphicInformation

        Dim l_dRelAngleX As Double
        Dim l_dRelAngleY As Double

        Dim l_dRelDistanceYMaterialArea As Double
        Dim l_dRelDistanceYShelfLevel As Double
        Dim l_moTemp As Matrix

        oCCallStack.Add("lSaveContainerAreaRelationAttributes_ORG")

        'Layoutinfos für parts bin setzen
        '--------------------------------
        If oCDAta.bFixLayout Then
            'Layout is fixed: nothing to write
        Else

            ' A failed internalbalancingdata write jumps to L_Exit and returns the default False.
            If Not Save.lSetAttribute(bdoRelation, "internalbalancingdata", oGraphicInfo.oMatRelation.sInternalUUID, enumDataType.TYPE_NUMBER) Then
                GoTo L_Exit
            End If

            'Calculate Base-Angle
            '--------------------
            If oGraphicInfo.oMatRelation.eSide = enumSide.S_LEFT And Not oGraphicInfo.oMatRelation.bIsInShelf Then
                ' Angle 0 here only for left-side material outside a shelf; shelf material and
                ' other sides face Pi.
                l_dAngleInRad = 0.0#
            Else
                l_dAngleInRad = Pi
            End If

            If oGraphicInfo.oMatRelation.bRotated Then
                ' Rotated 90 Degree
                '------------------
                l_dAngleInRad = l_dAngleInRad + PI / 2.0#
            End If

            InitEPGraphicInformationMatrix(l_epGraphicInformation)

            'Set Shelf Height
            '------------------
            If oGraphicInfo.oMatRelation.bIsInShelf Then
                l_dAngleInDeg = oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle
                ' The level overhang is added to RealY in place, so repeated calls add it again.
                oGraphicInfo.pGeometry.RealY = oGraphicInfo.pGeometry.RealY + oGraphicInfo.oMatRelation.oShelfLevel.dOverhang
            End If


            l_dRelAngleY = System.Math.Round(System.Math.Sin(l_dAngleInRad), 5)
            l_dRelAngleX = System.Math.Round(System.Math.Cos(l_dAngleInRad), 5)

            'Set Geometry
            '------------
            l_moTemp = CreateMatrix(4, 4, New Double() {l_dRelAngleX, -l_dRelAngleY, 0.0#, oGraphicInfo.pGeometry.RealX, _
                                                l_dRelAngleY, l_dRelAngleX, 0.0#, oGraphicInfo.pGeometry.RealY, _
                                                0.0#, 0.0#, 1.0#, oGraphicInfo.pGeometry.RealZ, _
                                                0.0#, 0.0#, 0.0#, 1.0#})


            If oGraphicInfo.oMatRelation.bIsInShelf Then
                ' Tilted levels get the extra RotateInShelf step with the half-width distance,
                ' here with a positive sign and with the level angle passed negated.
                If Math.Abs(l_dAngleInDeg) > 0.001 Then
                    If IsSomething(oGraphicInfo.oMatRelation.oMaterial.oContainer) Then
                        l_dRelDistanceYMaterialArea = oGraphicInfo.oMatRelation.oShelf.pInnerGeometry.Width / 2 + oGraphicInfo.pGeometry.RealY
                    End If

                    RotateInShelf(0.0#, l_dRelDistanceYMaterialArea, 0.0#, -l_dAngleInDeg, -l_dRelDistanceYShelfLevel, l_moTemp)
                End If
            End If


            ConvertMatrixToArray(l_moTemp, l_epGraphicInformation.dblMatrix)


            l_iEPGraphicData = bdoRelation
            l_iEPGraphicData.SetAllGraphicAttributes(1, l_lNumberOfInfos, l_epGraphicInformation)

            ' nameshort receives the material number before the record count is checked; its
            ' result is not checked.
            Save.lSetAttribute(bdoRelation, "nameshort", oGraphicInfo.oMatRelation.oMaterial.sNumber, enumDataType.TYPE_STRING)

            If Not l_lNumberOfInfos = 1 Then
                ' No error handler here either, so error 972 propagates to the caller.
                Err.Raise(972, "CE5_Save::lSaveContainerAreaRelationAttributes_ORG", TT("Layout information of a parts bin could not be written"))
            End If
        End If

        ' True also when the layout is fixed and nothing was written.
        lSaveContainerAreaRelationAttributes_ORG = True

L_Exit:
        oCCallStack.RemoveLast()
    End Function


    ''' <summary>
    ''' Builds de-duplicated, semicolon-separated strings for part name, part ID, process name and
    ''' process ID and hands them back through the ByRef parameters. Each source is the material's
    ''' value (or its process's value) directly followed by the relation's prepared string, then
    ''' split on ";".
    ''' </summary>
    Private Function CheckForDuplicates(ByRef oGraphicInfo As CD_GraphicInfo, ByRef PartName As String, ByRef PartId As String, ByRef ProcName As String, ByRef ProcId As String) As Boolean
        Dim tempPartName As String = oGraphicInfo.oMatRelation.oMaterial.sName & oGraphicInfo.oMatRelation.PartName
        Dim tempPartID As String = oGraphicInfo.oMatRelation.oMaterial.sOID & oGraphicInfo.oMatRelation.PartId
        Dim tempProcName As String = oGraphicInfo.oMatRelation.oMaterial.oProcess.sName & oGraphicInfo.oMatRelation.ProcName
        Dim tempProcId As String = oGraphicInfo.oMatRelation.oMaterial.oProcess.sOID & oGraphicInfo.oMatRelation.ProcId
        Dim i As Integer

        ' Remove repeated entry from multiple materials in same relation item - just for PartName #7889
        Dim tempArray() As String = tempPartName.Split(New Char() {";"c})
        ' A piece is appended only if the result built so far does not already contain its trimmed
        ' text. Example: material name A and PartName ";B;A" give "A;B;A", which becomes "A;B".
        tempPartName = ""
        For i = 0 To tempArray.Length - 1
            ' Contains is a substring test with the trimmed piece, while the piece is appended
            ' untrimmed, keeping its original spacing.
            If Not tempPartName.Contains(Trim(tempArray(i))) Then
                If tempPartName = "" Then
                    tempPartName = tempPartName & tempArray(i)
                Else
                    tempPartName = tempPartName & ";" & tempArray(i)
                End If
            End If
        Next
        PartName = tempPartName '#7888

        ' The same de-duplication is applied to the part ID.
        tempArray = tempPartID.Split(New Char() {";"c})
        tempPartID = ""
        For i = 0 To tempArray.Length - 1
            If Not tempPartID.Contains(Trim(tempArray(i))) Then
                If tempPartID = "" Then
                    tempPartID = tempPartID & tempArray(i)
                Else
                    tempPartID = tempPartID & ";" & tempArray(i)
                End If
            End If
        Next
        PartId = tempPartID '#7888

        ' The same de-duplication is applied to the process name.
        tempArray = tempProcName.Split(New Char() {";"c})
        tempProcName = ""
        For i = 0 To tempArray.Length - 1
            If Not tempProcName.Contains(Trim(tempArray(i))) Then
                If tempProcName = "" Then
                    tempProcName = tempProcName & tempArray(i)
                Else
                    tempProcName = tempProcName & ";" & tempArray(i)
                End If
            End If
        Next
        ProcName = tempProcName '#7888

        tempArray = tempProcId.Split(New Char() {";"c})
        tempProcId = ""
        For i = 0 To tempArray.Length - 1
            'only for background coloring combined processes
            If Not Trim(tempArray(i)).StartsWith("SAMEPROC@") Then
                If Not tempProcId.Contains(Trim(tempArray(i))) Then
                    If tempProcId = "" Then
                        tempProcId = tempProcId & tempArray(i)
                    Else
                        tempProcId = tempProcId & ";" & tempArray(i)
                    End If
                End If
            End If
        Next
        ' The four results reach the caller only through the ByRef parameters.
        ProcId = tempProcId '#7888
    End Function

End Class
