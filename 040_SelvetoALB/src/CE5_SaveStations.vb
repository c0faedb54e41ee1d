' Writes the stations of the in-memory line back to the planning database during a save and then
' removes the stations the user deleted. SaveStations visits every station, parallel ones
' included. A station whose real OID is still temporary gets a new node under the line, and the
' code descends through relationobject2 links to the real station object. Each station then
' receives its attributes, layout matrix, tools, workplaces and left and right container areas, in
' that order. Derived classes supply plan type, cycle time, short name and the optional workplace
' and work-content steps, using the client, save and TSA-save objects passed to the constructor.
' Unless a new balancing is running, deleted stations are then cleaned up: first their containers,
' tools, TSAs, part bins and material areas, then the station itself.
Option Strict Off
Option Explicit On 
Imports ERGOPLANDOIMPLLib.EP_BDO_TYPEINFO_FLAGS
Imports E5ClientAuthentication
Imports System.Windows.Forms
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib
Friend MustInherit Class CE5_SaveStations

    Private m_oClient As CE5_Client
    Private m_oSave As CE5_Save
    ''' <summary>
    ''' Can be replaced after construction through UpdateCurrentTSASafeReference, so derived code
    ''' should read it through the TSASave property rather than keep its own copy.
    ''' </summary>
    Private m_oTSASave As C_TSASave
    ''' <summary>
    ''' Edition-specific hooks: the plan type chosen here is passed to NewChild when a station with
    ''' a temporary id is created, and the two Save hooks run inside lSaveStationData after the
    ''' generic attributes, so they can overwrite them.
    ''' </summary>
    Friend MustOverride Function GetPlanTypeForNewChildStation(ByVal oStation As CD_Station) As String
    Friend MustOverride Sub CreateWorkersForAllWorkplaces()
    Protected MustOverride Sub SaveStationCycleTime(ByVal bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal sCycletime As String, ByVal oStation As CD_Station)
    Protected MustOverride Sub SaveStationAttributeNameshort(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oStation As CD_Station, ByVal sNameshort As String)
    '/ -------------------------------------------------------
    '/ TSA safe access method
    '/ -------------------------------------------------------
    Protected ReadOnly Property Client() As CE5_Client
        Get
            Return m_oClient
        End Get
    End Property

    Protected ReadOnly Property Save() As CE5_Save
        Get
            Return m_oSave
        End Get
    End Property

    '/ -------------------------------------------------------
    '/ TSA safe access method
    '/ -------------------------------------------------------
    Protected ReadOnly Property TSASave() As C_TSASave
        Get
            Return m_oTSASave
        End Get
    End Property

    Friend Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
        m_oClient = client
        m_oSave = save
        m_oTSASave = tsaSave
    End Sub

    ''' <summary>
    ''' Swaps in a new TSA save object; later reads of TSASave see it. The result is always True.
    ''' </summary>
    Friend Function UpdateCurrentTSASafeReference(ByVal oTSASave As C_TSASave) As Boolean
        m_oTSASave = oTSASave
        Return True
    End Function

    ''' <summary>
    ''' No-op by default. SaveStations calls it once, after every station has been written and
    ''' before any deletion, so an override sees all stations with real OIDs.
    ''' </summary>
    Protected Overridable Sub SaveStationWorkContent()
        '/ --this function is used for cell save
    End Sub

    ''' <summary>
    ''' No-op by default. It is called per station after its tools are saved, and a COMException
    ''' with one specific error code raised here becomes a message about a plan type not configured
    ''' as recursive.
    ''' </summary>
    Protected Overridable Sub SaveStationWorkplace(ByRef oStation As CD_Station, _
                                        ByVal bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot)
        '/ --this function is used for cell versions after Selveto V5R21 only
    End Sub

    ''' <summary>
    ''' The first loop must finish for all stations before deletion starts. Deleted stations are
    ''' handled only when no new balancing is active, and their dependent objects are removed before
    ''' the station, which is deleted with nested data objects.
    ''' </summary>
    Friend Sub SaveStations()
        Dim bdoStation As DOProjectRoot
        Dim bdoSCI As DOProjectRoot
        Dim bNewStation As Boolean
        Dim dataBackup As CD_Data
        Dim oBackupShelf As CD_Shelf
        Dim oNewShelf As CD_Shelf
        Dim bdoContainer As DOProjectRoot
        Dim sMsg As String
        Dim sMessage As String
        Dim errorMessage As String
        Dim bdoPlantype As DOProjectRoot
        Dim oStation As CD_Station
        Dim sBDOOID As String
        Dim i As Integer

        Try
            '/------------------------------------
            '/ To be sure that all station and
            '/ workplace tables are saved
            '/------------------------------------
            For Each oStation In oCDAta.oLine.collStations.IncludingParallelStations
                ' A temporary id means the station has no database object yet, so one is created.
                ' Otherwise the stored real and SCI ids are used to reload it.
                If oCDataMan.IsTempID(oStation.sOIDReal) Then
                    '/ ------------------------------
                    '/ new station
                    '/ ------------------------------
                    bdoSCI = Client.oBDO_Line.NewChild("nodes", GetPlanTypeForNewChildStation(oStation))
                    ' NewChild returns the relationship node under the line, not the station
                    ' itself; a missing node stops the whole save with a configuration message.
                    If bdoSCI Is Nothing Then
                        sMsg = modS_Language.TT("A station could not be created!")
                        Throw New ConfigurationProblemException(sMsg)
                    End If

                    ' The station object sits behind the relationship's relationobject2. Its table
                    ' name and plan type decide whether the loop below has to go further down.
                    bdoStation = bdoSCI.GetAttribute("relationobject2")
                    bdoPlantype = bdoStation.GetAttribute("ergoplantype")
                    sBDOOID = bdoStation.GetTableName()

                    '/ --------------------------------------------
                    '/ find first potential station in the hirarchy
                    '/ --------------------------------------------
                    i = 1

                    '/------------------------------------------------------
                    '/ The new created object has either plantype=PS_STATION 
                    '/ or it is a parallel station
                    '/------------------------------------------------------
                    While (sBDOOID <> oConfig.GetPTTypeEx(enumConfiguration.PT_STATION, "")) _
                        And (bdoPlantype.GetAttribute(oConfig.GetPTAttEx(enumConfiguration.PT_STATION, "")) <> oConfig.GetPTValueEx _
                        (enumConfiguration.PT_STATION, "")) _
                        Or sBDOOID = "relationship_nodes"
                        ' Each pass moves one level down while the object is not of the configured
                        ' station table and does not carry the station plan-type value, or while
                        ' it is still a relationship node. i starts at 1 and grows per pass, so
                        ' after the tenth descent it reaches 11 and the save stops even if that
                        ' object would have matched.
                        bdoStation = bdoStation.GetAttribute("relationobject2")
                        sBDOOID = bdoStation.GetTableName()
                        bdoPlantype = bdoStation.GetAttribute("ergoplantype")
                        i += 1
                        If i > 10 Then
                            errorMessage = modS_Language.TT("The station, which was created has a wrong plantype!")
                            Throw New ConfigurationProblemException(errorMessage)
                        End If
                    End While

                    ' The real OID replaces the temporary one, and the SCI OID is kept as well, so
                    ' the existing-station branch can reload both objects by id on a later save.
                    sBDOOID = CStr(bdoStation.GetAttribute("OID"))
                    oStation.SetOIDReal(sBDOOID)
                    oStation.sSCI_OID = CStr(bdoSCI.GetAttribute("OID"))
                    ' The new station is locked straight away, before any attribute is written to
                    ' it.
                    Client.LockObject_New(bdoStation, EPLockMode.normal, True)
                    bNewStation = True
                Else
                    '/ --------------------------------------------
                    '/ existing station
                    '/ --------------------------------------------
                    bdoStation = Client.oQueryMachine.GetObjectById(oStation.sOIDReal)
                    ' Both objects are fetched by id. The SCI is needed by lSaveStationLayoutData,
                    ' which writes the graphics onto it rather than onto the station.
                    bdoSCI = Client.oQueryMachine.GetObjectById(oStation.sSCI_OID)
                    bNewStation = False
                End If

                ' Attributes come first and layout second. DoEvents keeps the window responsive
                ' between the slower steps, which run per station inside one long loop.
                lSaveStationData(bdoStation, oStation)
                lSaveStationLayoutData(bdoStation, bdoSCI, oStation, bNewStation)
                Application.DoEvents()
                lSaveStationTools(oStation, bdoStation)
                Try
                    SaveStationWorkplace(oStation, bdoStation)
                Catch comException As System.Runtime.InteropServices.COMException
                    ' Only this error code is turned into a readable configuration problem,
                    ' keeping the COM error as inner exception. Any other COM error is rethrown
                    ' unchanged and reaches the outer handler.
                    If comException.ErrorCode = CType(-2147024809, Integer) Then
                        sMsg = _
                            modS_Language.TT("A workplace could not be created! The plantype probably was not configured as recursive!")
                        Throw New ConfigurationProblemException(sMsg, "", comException)
                    Else
                        Throw
                    End If
                End Try
                Application.DoEvents()
                ' Both sides' container areas are saved through the shared save helper. Because
                ' they are saved last, they see the station with its real OID.
                Save.SaveMatAreas.lSaveContainerArea(oStation.oContainerArea(enumSide.S_LEFT))
                Save.SaveMatAreas.lSaveContainerArea(oStation.oContainerArea(enumSide.S_RIGHT))
            Next

            '/ -------------------------------------------------
            '/ save station content (recalculated for cell save)
            '/ -------------------------------------------------
            SaveStationWorkContent()
            ' During a new balancing the deletion steps are skipped entirely, so neither
            ' containers nor deleted stations are removed here.
            If Not oCDAta.IsNewBalancing() Then
                '/ --------------------------------------------------
                '/ To be sure that all non station/line material 
                '/ containers are deleted (test for deleted 
                '/ station) 
                '/ --------------------------------------------------
                dataBackup = oCDataMan.GetDataBackup()
                ' The backup holds the data as it was loaded. Only shelves whose father chain
                ' reaches a station are checked, and each null link along that chain skips the
                ' shelf.
                If Not dataBackup Is Nothing Then
                    For i = 1 To dataBackup.collShelves.Count()
                        oBackupShelf = dataBackup.collShelves(i)
                        If IsSomething(oBackupShelf.oFatherMatRel) Then
                            If IsSomething(oBackupShelf.oFatherMatRel.oContainerArea) Then
                                If IsSomething(oBackupShelf.oFatherMatRel.oContainerArea.oStation) Then
                                    ' A shelf qualifies when its station is in the deleted list
                                    ' and its SCI id is real; shelves never saved have nothing to
                                    ' delete in the database.
                                    If oCDAta.oLine.collDeletedStations. _
                                    IsItem(oBackupShelf.oFatherMatRel.oContainerArea.oStation.sOID) _
                                    And Not oCDataMan.IsTempID(oBackupShelf.sSCI_OID) Then

                                        bdoContainer = oCDataMan.oCE5_Client.oQueryMachine. _
                                            GetObjectById(oBackupShelf.sSCI_OID)
                                        bdoContainer.Delete(EPDeleteOptions.DeleteOptionSci)
                                        oNewShelf = CType(oCDAta.GetObjFromOID( _
                                        oBackupShelf.sOID), CD_Shelf)
                                        If IsSomething(oNewShelf) Then
                                            ' The matching shelf in the current data gets a fresh
                                            ' temporary SCI id, so a later save creates a new
                                            ' container instead of referring to the one just
                                            ' deleted.
                                            oNewShelf.sSCI_OID = oCDataMan.GetTempOID()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                '/-----------------------------------
                '/ remove deleted stations from TEBOM
                '/ stations should deeper set to 
                '/ delete! to be improved!
                '/-----------------------------------
                For Each oStation In oCDAta.oLine.collDeletedStations
                    ' Deleted stations that were never saved still carry a temporary id and need
                    ' no database work.
                    If Not oCDataMan.IsTempID(oStation.sOIDReal) Then
                        bdoStation = Client.oQueryMachine.GetObjectById(oStation.sOIDReal)

                        '/----------------------------------------
                        '/ Delete the tools inplace because 
                        '/ all tools will be removed up
                        '/ automatically.
                        '/----------------------------------------
                        lSaveStationsRemoveTools(oStation)
                        ' The TSAs, part bins and material areas are cleared before the station is
                        ' deleted. The containers themselves were already deleted by the shelf
                        ' loop above.
                        lSaveStationsRemoveTSAs(oStation.sOID)
                        lSaveStationsRemovePartbins(oStation)
                        lSaveStationsRemoveMatAreas(oStation)

                        Try
                            bdoStation.Delete(EPDeleteOptions.DeleteOptionNestedDO)
                        Catch comException As System.Runtime.InteropServices.COMException
                            ' A locked station is reported to the user by name, or without a name
                            ' if the lookup returned nothing. CE_SilentException then ends the
                            ' save; it is not a COMException, so the outer handler does not catch
                            ' it.
                            If comException.ErrorCode = CType(-2147220400, Integer) Then
                                If Not bdoStation Is Nothing Then
                                    sMessage = String.Format(modS_Language.TT("The station '{0}' could not be deleted because it is locked."), bdoStation.GetAttribute("name"))
                                Else
                                    sMessage = modS_Language.TT("A station could not be deleted because it is locked.")
                                End If
                                MessageBox.Show(oCApp.frmmain, sMessage, modS_Language.TT("Error during save"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                Throw New CE_SilentException
                            Else
                                Throw
                            End If
                        End Try
                    End If
                Next
            End If
        Catch comException As System.Runtime.InteropServices.COMException
            ' The outer handler maps three COM error codes to readable exceptions and rethrows all
            ' others. The lock branch here is reached only by lock errors from deletions outside
            ' the inner station-delete handler, such as container, tool or material-area deletes.
            If comException.ErrorCode = CType(-2147220732, Integer) Then
                errorMessage = modS_Language.TT("A removed station could not be deleted because you have " & _
                                    "no right to delete this station or its workplaces.")
                Throw New ConfigurationProblemException(errorMessage, "", comException)
            ElseIf comException.ErrorCode = CType(-2147220400, Integer) Then
                Throw New InvalidOperationException(modS_Language _
                        .TT("An object could not be deleted because it is locked."), comException)
            ElseIf comException.ErrorCode = CType(-23454, Integer) Then
                errorMessage = _
                modS_Language.TT("Stations and workplaces cannot be created.")
                Throw New ConfigurationProblemException(errorMessage, "", comException)
            Else
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' For each side whose container area has a real id, all "nodes" children are detached in one
    ''' call. The children are not deleted, and sides with a temporary id are skipped.
    ''' </summary>
    Private Sub lSaveStationsRemovePartbins(ByVal oStation As CD_Station)
        Dim bdoLeft As DOProjectRoot
        Dim children As ERGOPLANDOIMPLLib.IEnumBaseDataObject

        If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal) Then
            bdoLeft = m_oClient.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal)
            children = bdoLeft.GetChildren("nodes")
            If Not children Is Nothing Then
                bdoLeft.RemoveChildren("nodes", children)
            End If
        End If
        If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal) Then
            bdoLeft = m_oClient.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal)
            children = bdoLeft.GetChildren("nodes")
            If Not children Is Nothing Then
                bdoLeft.RemoveChildren("nodes", children)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the left and right container-area objects with the SCI option. It is called after
    ''' the part bins were detached, and an id that resolves to nothing is skipped.
    ''' </summary>
    Sub lSaveStationsRemoveMatAreas(ByVal oStation As CD_Station)
        Dim bdoLeft As DOProjectRoot = Nothing

        If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal) Then
            bdoLeft = m_oClient.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal)
            If Not bdoLeft Is Nothing Then
                bdoLeft.Delete(EPDeleteOptions.DeleteOptionSci)
            End If
        End If
        If Not oCDataMan.IsTempID(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal) Then
            bdoLeft = m_oClient.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal)
            If Not bdoLeft Is Nothing Then
                bdoLeft.Delete(EPDeleteOptions.DeleteOptionSci)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes position and size only when needed: during Save As it always runs, otherwise only
    ''' when the layout is fixed or the station's layout changed.
    ''' </summary>
    Private Sub lSaveStationLayoutData(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, _
                                       ByRef sciStation As ERGOPLANDOIMPLLib.DOProjectRoot, _
                                       ByRef oStation As CD_Station, _
                                       ByRef bNewStation As Boolean)

        Dim gIf As IEPGraphicData
        Dim lGraphicSetExists As Integer
        Dim gInfo As tagEPGraphicInformation
        Dim datatype As enumDataType

        If Not Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            If Not oCDAta.bFixLayout AndAlso oStation.LayoutHasChanged() = False Then
                Exit Sub
            End If
        End If
        ' The nine transformation values fill three rows of four, leaving indices 3, 7 and 11 as
        ' the initialiser set them. For example, transformation value 3 lands at index 4 and value
        ' 6 at index 8, while indices 12 to 14 hold the real X, Y and Z position.
        modS_Layout.InitEPGraphicInformationMatrix(gInfo)

        gInfo.dblMatrix(0) = oStation.pGeometry.GetTransformationMatrixValue(0)
        gInfo.dblMatrix(1) = oStation.pGeometry.GetTransformationMatrixValue(1)
        gInfo.dblMatrix(2) = oStation.pGeometry.GetTransformationMatrixValue(2)
        gInfo.dblMatrix(4) = oStation.pGeometry.GetTransformationMatrixValue(3)
        gInfo.dblMatrix(5) = oStation.pGeometry.GetTransformationMatrixValue(4)
        gInfo.dblMatrix(6) = oStation.pGeometry.GetTransformationMatrixValue(5)
        gInfo.dblMatrix(8) = oStation.pGeometry.GetTransformationMatrixValue(6)
        gInfo.dblMatrix(9) = oStation.pGeometry.GetTransformationMatrixValue(7)
        gInfo.dblMatrix(10) = oStation.pGeometry.GetTransformationMatrixValue(8)
        gInfo.dblMatrix(12) = oStation.pGeometry.RealX
        gInfo.dblMatrix(13) = oStation.pGeometry.RealY
        gInfo.dblMatrix(14) = oStation.pGeometry.RealZ

        gIf = CType(sciStation, IEPGraphicData)
        ' The graphic set is written on the SCI, not the station object. Any flag other than 1
        ' coming back aborts the save.
        gIf.SetAllGraphicAttributes(1, lGraphicSetExists, gInfo)
        If Not lGraphicSetExists = 1 Then
            Throw New System.ApplicationException(modS_Language.TT("Layout information of station could not be written!"))
        End If

        Save.lSetAttributeEx(bdoStation, "length", oStation.pGeometry.Length, enumDataType.TYPE_ANY)
        Save.lSetAttributeEx(bdoStation, "width", oStation.pGeometry.Width, enumDataType.TYPE_ANY)

        ' The default graphic name is set for new stations, or for every station when
        ' lVialeVersion is below 200. With version 150 it is always rewritten; with version 200 an
        ' existing station keeps its own.
        If bNewStation Or oCDAta.oCSettings.lVialeVersion < 200 Then
            Save.lSetAttributeEx(bdoStation, "graphicname", "M alb_stationarea_default", datatype.TYPE_STRING)
        End If
    End Sub

    '/ -------------------------------------------------------
    '/ Stationdata will be saved here
    '/ -------------------------------------------------------
	Private Sub lSaveStationData(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oStation As CD_Station)
		Dim sAttrNameMaterialAreaLocklengthLeft As String
		Dim sAttrNameMaterialAreaLocklengthRight As String
		Dim sAttrNameName As String
		Dim sAttrNameNameshort As String
		Dim sAttrNameStationHeight As String
		Dim sAttrNameStationtype As String
		Dim sAttrNameTime As String

		' Each station attribute name is looked up in the configuration for the station plan type,
		' with the standard name passed as both key and fallback, so renamed attributes are
		' written under their configured names.
		sAttrNameName = oConfig.GetAttNameEx(enumConfiguration.PT_STATION, "name", "name")
        sAttrNameNameshort = oConfig.GetAttNameEx(enumConfiguration.PT_STATION, "nameshort", "nameshort")
        sAttrNameStationtype = oConfig.GetAttNameEx(enumConfiguration.PT_STATION, "stationtype", "stationtype")
        sAttrNameTime = oConfig.GetAttNameEx(enumConfiguration.PT_STATION, "cycletime", "cycletime")
        sAttrNameMaterialAreaLocklengthLeft = oConfig.GetAttNameEx _
        (enumConfiguration.PT_STATION, "materialarea_locklength_left", "materialarea_locklength_left")
        sAttrNameMaterialAreaLocklengthRight = oConfig.GetAttNameEx _
        (enumConfiguration.PT_STATION, "materialarea_locklength_right", "materialarea_locklength_right")
        sAttrNameStationHeight = oConfig.GetAttNameEx(enumConfiguration.PT_STATION, "stationheight", "stationheight")
        Save.lSetAttributeEx(bdoStation, sAttrNameName, oStation.sName(), enumDataType.TYPE_ANY)
        SaveStationAttributeNameshort(bdoStation, oStation, sAttrNameNameshort)
        Save.lSetAttributeEx(bdoStation, sAttrNameStationtype, oStation.Processtype, enumDataType.TYPE_ANY)
        ' The default takt time is multiplied by 60 before it is written, so 1.5 becomes 90.
        Save.lSetAttributeEx(bdoStation, sAttrNameTime, oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime * 60, enumDataType.TYPE_ANY)
        ' The edition may write the station's own cycle time over it (PMS: that of the active model,
        ' times the number of parallel stations; the FAL edition keeps the default).
        SaveStationCycleTime(bdoStation, sAttrNameTime, oStation)
        ' Station height is written only when the height-check feature is enabled; otherwise the
        ' attribute is left untouched.
        If oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) Then
            Save.lSetAttributeEx(bdoStation, sAttrNameStationHeight, oStation.oHeight.iAllHeights, enumDataType.TYPE_ANY)
        End If
    End Sub

    ''' <summary>
    ''' For each tool relation, a tool that is unused or not merged automatically is detached if it
    ''' has a real id. A merged, used tool is added as a new child when its id is temporary. When
    ''' its id is real, it is re-added only if no tool-type child of the station carries that id.
    ''' </summary>
    Private Sub lSaveStationTools(ByRef oStation As CD_Station, ByRef bdoStation As DOProjectRoot)
        Dim bdoTool As DOProjectRoot
        Dim bdoPartbin As DOProjectRoot
        Dim ocdr As CDR_ToolStation
        Dim pPartbins As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim bFoundTool As Boolean

        bFoundTool = False
        For Each ocdr In oStation.colTools.Values
            If Not oGlobalSettings.bMergeToolsAutomatically Or Not ocdr.bUsed Then
                If Not oCDataMan.IsTempID(ocdr.varsOID) Then
                    bdoTool = Client.oQueryMachine.GetObjectById(ocdr.varsOID)
                    bdoStation.RemoveChild("nodes", bdoTool)
                End If
            Else
                bFoundTool = False
                If oCDataMan.IsTempID(ocdr.varsOID) Then
                    bdoTool = Client.oQueryMachine.GetObjectById(ocdr.oTool.sOID)
                    ' AddChild returns the new child node, which then replaces the looked-up tool.
                    ' Its OID, not the tool's own, is stored in varsOID.
                    bdoTool = bdoStation.AddChild("nodes", bdoTool)
                    If bdoTool Is Nothing Then
                        Throw New ConfigurationProblemException _
                            (modS_Language.TT("A Tool could not be created!"))
                    End If

                    Save.lSetAttributeEx(bdoTool, "internalbalancingdata", ocdr.sWPSequenceNumber, enumDataType.TYPE_ANY)
                    ocdr.varsOID = CStr(bdoTool.GetAttribute("OID"))
                    Client.LockObject(bdoTool, EPLockMode.normal, True)
                Else
                    pPartbins = CType(bdoStation.GetChildren("nodes"), EPIPDCLIENTLib.IEnumBaseDataObject)
                    ' Without node children there is nothing to match, so the tool is added again
                    ' below and the remaining tools are still processed.
                    If pPartbins Is Nothing Then
                        ' Without node children there is nothing to match, so the tool is added
                        ' again below and the remaining tools are still processed.
                        bdoPartbin = Nothing
                    Else
                        bdoPartbin = CType(pPartbins.GetSingleNext(), DOProjectRoot)
                    End If
                    While Not bdoPartbin Is Nothing
                        bdoTool = CType(bdoPartbin.GetAttribute("ergocompbase"), DOProjectRoot)
                        If gIsTypeOk(bdoTool, enumConfiguration.PT_TOOL, True) Then
                            ' The stored id is compared with the child node's OID, not with the
                            ' tool object's, because varsOID was filled from the node AddChild
                            ' returned.
                            If ocdr.varsOID = bdoPartbin.GetAttribute("oid") Then
                                bFoundTool = True
                            End If
                        End If
                        bdoPartbin = CType(pPartbins.GetSingleNext(), DOProjectRoot)
                    End While

                    '/ --------------------------------------------
                    '/ if the tool is not found with the DOID than
                    '/ it must be inside the hirarchy, but with
                    '/ another DOID
                    '/ --------------------------------------------
                    If Not bFoundTool Then
                        bdoTool = Client.oQueryMachine.GetObjectById(ocdr.oTool.sOID)
                        bdoTool = bdoStation.AddChild("nodes", bdoTool)
                        If bdoTool Is Nothing Then
                            Throw New ConfigurationProblemException _
                                (modS_Language.TT("A Tool could not be created!"))
                        End If

                        ' Like the temporary-id branch, this stamps the workplace sequence number,
                        ' stores the new node's OID and locks it.
                        bdoTool.SetAttribute("internalbalancingdata", ocdr.sWPSequenceNumber)
                        ocdr.varsOID = CStr(bdoTool.GetAttribute("OID"))
                        Client.LockObject(bdoTool, EPLockMode.normal, True)
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Uses the backup copy of the station, so tools as they were loaded are deleted even if the
    ''' current data no longer lists them. Tools with a temporary id are skipped.
    ''' </summary>
    Private Sub lSaveStationsRemoveTools(ByVal oStation As CD_Station)
        Dim bdoTool As DOProjectRoot
        Dim oBackupStation As CD_Station
        Dim ocdr As CDR_ToolStation

        oBackupStation = oCDataMan.GetDataBackup.oLine.collStations.Item(oStation.sOID)
        If IsSomething(oBackupStation) Then
            For Each ocdr In oBackupStation.colTools.Values
                If Not oCDataMan.IsTempID(ocdr.sOID) Then
                    bdoTool = Client.oQueryMachine.GetObjectById(ocdr.sOID)
                    If IsSomethingBDO(bdoTool) Then
                        bdoTool.Delete(EPDeleteOptions.DeleteOptionSci)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Deletes the relation-behaviour objects of TSAs reached from the station's workplaces in the
    ''' backup data. Nothing is done during Save As or when no backup exists.
    ''' </summary>
    Private Sub lSaveStationsRemoveTSAs(ByVal sStationOID As String)
        Dim oBackupData As CD_Data
        Dim oStation As CD_Station
        Dim oWP As CD_Workplace
        Dim oRel As CD_RelPWList
        Dim oCDRB As CDR_ProcessWorkplace
        Dim bdoTSA As DOProjectRoot

        ' Records this method on the call stack; it is removed again by the RemoveLast at the end.
        oCCallStack.Add("CE5_SaveStations::lSaveStationsRemoveTSAs")

        oBackupData = oCDataMan.GetDataBackup()
        If IsSomething(oBackupData) And Not Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
            If oBackupData.oLine.collStations.IsItem(sStationOID) Then
                oStation = oBackupData.oLine.collStations(sStationOID)
                For Each oWP In oStation.collWorkPlace
                    For Each oRel In oWP.colRelRWList
                        For Each oCDRB In oRel.colProcessWorkplace
                            If IsSomething(oCDRB.oProcess.oTSA) Then
                                ' The delete is attempted only for real ids, but both ids are
                                ' cleared for every TSA found, so a later save cannot reuse an
                                ' object that was deleted or never existed.
                                If Not oCDataMan.IsTempID(oCDRB.oProcess.oTSA.sRelBehaviorOIDReal) Then
                                    bdoTSA = Client.oQueryMachine.GetObjectById(oCDRB.oProcess.oTSA.sRelBehaviorOIDReal)
                                    If IsSomethingBDO(bdoTSA) Then
                                        bdoTSA.Delete(EPDeleteOptions.DeleteOptionSci)
                                    End If
                                End If
                                '/ old ids must no be used anymore!
                                oCDRB.oProcess.oTSA.sRelBehaviorOIDReal = ""
                                oCDRB.oProcess.oTSA.sRelPredecessorOIDReal = ""
                            End If
                        Next
                    Next
                Next
            End If
        End If

        oCCallStack.RemoveLast()
    End Sub

End Class
