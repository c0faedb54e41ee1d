' Loads the stations of the client's line from the planning data objects into the ALB model,
' together with each station's material areas, tools and parts bin relations. LoadStations walks
' the line's station children and hands each one to LoadSingleStation. LoadSingleStation checks
' the sequence number parsed from the short name, builds the station through the subclass hook
' GenerateNewStation, reads its layout matrix, can lock it, and then loads its children.
' LoadStationChildren sends each child, by type, to the subclass work content code, to
' CreateContainerArea and LoadContainerAreaRelations, or to the tool loader. Subclasses supply the
' sort attribute names and the work content handling, and can set bNode so that a station is
' loaded a second time after the first pass. Errors raised while layout is read travel up to the
' nearest On Error handler, which reports them and makes that caller return False.
Imports Selveto.ALB.modMain.enumConfiguration, Selveto.ALB.modMain.enumSide, Selveto.ALB.modMain.enumFeature, Selveto.ALB.modMain.enumStationHeight, Selveto.ALB.modMain.enumStationType, Selveto.ALB.modS_HelperFunctions.enumDataType
''' <summary>
''' Abstract base, because station creation, the sort order of stations and their children, and work
''' content handling are left to derived loaders through the MustOverride members at the end.
''' </summary>
Friend MustInherit Class CE5_LoadStations
    Private m_oClient As CE5_Client
    Private m_oLoad As CE5_Load
    Private m_oTSALoad As C_TSALoad
    ''' <summary>
    ''' Per-station flag. LoadStations reads it after each station is loaded and clears it, so a
    ''' True value only ever refers to the station just processed.
    ''' </summary>
    Private m_bNode As Boolean = False
    ''' <summary>
    ''' Derived loaders set this while a station is being loaded to queue that station for the
    ''' second pass in LoadStations.
    ''' </summary>
    Protected Property bNode() As Boolean
        Get
            bNode = m_bNode
        End Get
        Set(ByVal value As Boolean)
            m_bNode = value
        End Set
    End Property
    ''' <summary>
    ''' The client supplies the line root object whose "nodes" children are the stations, and it
    ''' performs every object lock taken in this class.
    ''' </summary>
    Protected ReadOnly Property Client() As CE5_Client
        Get
            Client = m_oClient
        End Get
    End Property
    Protected ReadOnly Property Load() As CE5_Load
        Get
            Load = m_oLoad
        End Get
    End Property
    Protected ReadOnly Property TSALoad() As C_TSALoad
        Get
            TSALoad = m_oTSALoad
        End Get
    End Property

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Only stores the three collaborators; nothing is loaded until LoadStations is called.
    ''' </summary>
    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        m_oClient = client
        m_oLoad = load
        m_oTSALoad = tsaLoad
    End Sub
#End Region

    ''' <summary>
    ''' Returns False if an error is raised anywhere below, including layout read failures in the
    ''' helpers, which have no handler of their own; otherwise it returns the verdict of
    ''' CheckStationStructure. A station whose LoadSingleStation returns False does not stop the
    ''' loop.
    ''' </summary>
    Public Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
        On Error GoTo errHandler
        Dim bLockObjects As Boolean
        ' A light load (bOnlyTheFirst True) takes no read-write locks; the same flag also turns
        ' off the loading of parts bin relations further down.
        If bOnlyTheFirst = True Then
            bLockObjects = False
        Else
            bLockObjects = True
        End If
        Dim enumCollStations As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot
        ' The sort attribute name is fetched once and passed to every station, where it names the
        ' attribute that the sequence number is parsed from.
        Dim sNameshortAttrName As String = GetSortAttributeNameForStation()
        ' If the line has no "nodes" enumerator, both passes are skipped and the result depends
        ' only on CheckStationStructure.
        enumCollStations = Client.oBDO_Line.GetChildren("nodes")
        If Not enumCollStations Is Nothing Then
            oBDOStation = enumCollStations.GetSingleNext()
            Dim iStationNo As Integer = 0
            Dim collNodes As New Collection
            ' iStationNo counts every child, including ones LoadSingleStation rejects, so the
            ' indices stay aligned with the enumeration order used again in the second pass.
            Do While Not oBDOStation Is Nothing
                LoadSingleStation(bOnlyTheFirst, oBDOStation, bLockObjects, sNameshortAttrName)
                oBDOStation = enumCollStations.GetSingleNext()
                ' The flag is tested after the enumerator has advanced, but it still belongs to
                ' the station loaded just before. Example: with five stations where stations 1 and
                ' 3 set it, collNodes becomes {1, 3}.
                If m_bNode = True Then
                    collNodes.Add(iStationNo)
                    m_bNode = False
                End If
                iStationNo = iStationNo + 1
            Loop
            ' Second pass: a fresh enumerator is fetched from the line. A station is loaded again
            ' when the next unmatched entry in collNodes holds its index; the indices were stored
            ' in ascending order and Collection is one-based. The loop stops once every entry has
            ' been matched.
            If collNodes.Count > 0 Then
                enumCollStations = Client.oBDO_Line.GetChildren("nodes")
                oBDOStation = enumCollStations.GetSingleNext()
                iStationNo = 0
                Dim iNodePos As Integer = 1
                Do While Not oBDOStation Is Nothing
                    If collNodes.Count < iNodePos Then
                        Exit Do
                    End If
                    ' Continuing the example: index 1 matches entry 1 and is reloaded, index 3
                    ' matches entry 2 and is reloaded, and at index 4 iNodePos is 3, above the
                    ' count of 2, so the loop exits.
                    If collNodes(iNodePos) = iStationNo Then
                        LoadSingleStation(bOnlyTheFirst, oBDOStation, bLockObjects, sNameshortAttrName)
                        iNodePos = iNodePos + 1
                    End If
                    oBDOStation = enumCollStations.GetSingleNext()
                    iStationNo = iStationNo + 1
                Loop
            End If
        End If
        ' Runs only after both passes, so an override sees every station and its children already
        ' in the model.
        If CheckStationStructure() Then
            LoadStations = True
        Else
            LoadStations = False
        End If
        Exit Function
errHandler:
        ' A jump here with no pending error produces no report, just a False result.
        If Err.Number <> 0 Then gReportError("CE5_LoadStations::LoadStations", Err.Number, Err.Description, False, 16, "")
        LoadStations = False
    End Function

    ''' <summary>
    ''' Builds one station from a structure node. sciStation is the placement node and its
    ''' "ergocompbase" attribute is the station object itself. Children that are not stations, and
    ''' stations without a valid sequence number, are skipped while the result stays True.
    ''' </summary>
    Private Function LoadSingleStation(ByRef bOnlyTheFirst As Boolean, ByVal sciStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal bLockObjects As Boolean, ByVal sNameshort As String) As Boolean
        Dim oSeqNumViaNameshort As CE5_SeqNumViaNameShort_Station
        Dim bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oStation As CD_Station
        Dim sOutput As String
        Dim eLockMode As EPIPDCLIENTLib.EPLockMode
        LoadSingleStation = True
        bdoStation = sciStation.GetAttribute("ergocompbase")
        ' Non-station children of the line are ignored here without a log entry.
        If gIsTypeOk(bdoStation, PT_STATION, False) Then
            ' The short name is split on "." into number and sub number. Example: "12.3" gives 12
            ' and 3, "12" gives 12 and 0, and "1.2.3" or a non-numeric value leaves 0, which is
            ' invalid and leads to the log entry below.
            oSeqNumViaNameshort = New CE5_SeqNumViaNameShort_Station(bdoStation, sNameshort)
            If oSeqNumViaNameshort.SequenceNumberIsValid Then
                oStation = Nothing
                ' The station is attached to the global line object, not to Client.oBDO_Line. A
                ' Nothing result from the subclass hook skips the station silently.
                oStation = CreateStation(oCDAta.oLine, bdoStation, oSeqNumViaNameshort)
                If Not oStation Is Nothing Then
                    ' Layout is read before locking and before children are loaded. A bad graphic
                    ' return code raises an error that ends the whole LoadStations run in its
                    ' handler.
                    lLoadStationLayoutData(sciStation, bdoStation, oStation)
                    If bLockObjects = True Then
                        eLockMode = EPIPDCLIENTLib.EPLockMode.EPReadWriteLock
                        ' A failed lock returns False before any child is loaded, so the station
                        ' stays in the model without its workplaces or material areas.
                        If Client.LockObject(bdoStation, eLockMode, True) = False Then
                            LoadSingleStation = False
                            Exit Function
                        End If
                    End If
                    ' Passing Not bOnlyTheFirst means a light load skips parts bin relations of
                    ' the material areas.
                    If LoadStationChildren(oStation, bdoStation, bLockObjects, Not bOnlyTheFirst) = False Then
                        LoadSingleStation = False
                    Else
                        ' Sorting and position calculation need the workplaces that were just
                        ' added, so they happen only when children loaded without failure.
                        oStation.SortWorkplaces()
                        oStation.CalcPosition(False, 0, False)
                    End If
                End If
            Else
                sOutput = TT("Trying to load a Station which does not have a valid Sequence Number. The loading of the Station is cancelled.")
                oCApp.Log(sOutput, "LOAD STATION")
            End If
        End If
    End Function

    ''' <summary>
    ''' Creates the station through GenerateNewStation and fills width, length and station type from
    ''' the data object, then, depending on version and features, lock lengths and height. Each
    ''' attribute name comes from the configuration, with the default shown as the fallback.
    ''' </summary>
    Protected Function CreateStation(ByRef oLine As CD_Line, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oSeqNumViaNameshort As CE5_SeqNumViaNameShort_Station) As CD_Station
        Dim sNameshortAtt As String
        Dim sWidthAtt As String
        Dim sLengthAtt As String
        Dim sStationTypeAtt As String
        Dim sLeftLockLengthATT As String, _
            sRightLockLengthATT As String, _
            sStationHeightATT As String, _
            lStationHeight As Integer
        sNameshortAtt = oConfig.GetAttName(PT_STATION, "nameshort", "nameshort")
        sStationTypeAtt = oConfig.GetAttName(PT_STATION, "stationtype", "stationtype")
        sLeftLockLengthATT = oConfig.GetAttName(PT_STATION, "materialarea_locklength_left", "materialarea_locklength_left")
        sRightLockLengthATT = oConfig.GetAttName(PT_STATION, "materialarea_locklength_right", "materialarea_locklength_right")
        sStationHeightATT = oConfig.GetAttName(PT_STATION, "stationheight", "stationheight")
        sLengthAtt = oConfig.GetAttName(PT_STATION, "length", "length")
        sWidthAtt = oConfig.GetAttName(PT_STATION, "width", "width")
        CreateStation = Nothing
        CreateStation = GenerateNewStation(oLine, oBDOStation, oSeqNumViaNameshort)
        ' If the subclass returns Nothing, no attributes are read and Nothing is passed back to
        ' LoadSingleStation.
        If Not CreateStation Is Nothing Then
            With CreateStation
                ' Missing width and length default to 0, and a missing station type defaults to
                ' ST_NOTHING.
                .SetData("", oLine, _
                     GetAttrib(oBDOStation, sWidthAtt, 0, TYPE_NUMBER), _
                     GetAttrib(oBDOStation, sLengthAtt, 0, TYPE_NUMBER), _
                     GetAttrib(oBDOStation, sStationTypeAtt, _
                               ST_NOTHING, TYPE_NUMBER), _
                     False)
                ' Below version 200 the lock lengths are stored per side on the station's
                ' container areas. CreateContainerArea later hands this stored value to SetData.
                If oCDAta.oCSettings.lVialeVersion < 200 Then
                    .oContainerArea(S_LEFT).dLockLength = GetAttrib(oBDOStation, sLeftLockLengthATT, 0, TYPE_NUMBER)
                    .oContainerArea(S_RIGHT).dLockLength = GetAttrib(oBDOStation, sRightLockLengthATT, 0, TYPE_NUMBER)
                End If
                ' Height is read only when the station height check feature is set; otherwise the
                ' height object stays as the station creator left it.
                If oFeature.IsFeatureSet(F_CHECK_STATIONHEIGHT) = True Then
                    lStationHeight = GetAttrib(oBDOStation, sStationHeightATT, 0, TYPE_NUMBER)
                    If oCDAta.oCSettings.lVialeVersion >= 205 Then
                        ' From version 205 the raw value is stored as is when it lies between 0
                        ' and 2^(levels+1). Example: with lNumLevel 2 the range is 0 to 8, so 5 is
                        ' kept and 9 or -1 becomes SH_UNDEFINED.
                        If lStationHeight >= 0 And lStationHeight <= (2 ^ (.oHeight.lNumLevel + 1)) Then
                            .oHeight.iAllHeights = lStationHeight
                        Else
                            .oHeight.SetHeight(SH_UNDEFINED)
                        End If
                    Else
                        ' Older versions know only two heights: 1 for low and 2 for high. Any
                        ' other value, 0 included, becomes undefined.
                        Select Case lStationHeight
                            Case 1
                                .oHeight.SetHeight(SH_LOW)
                            Case 2
                                .oHeight.SetHeight(SH_HIGH)
                            Case Else
                                .oHeight.SetHeight(SH_UNDEFINED)
                        End Select
                    End If
                End If
            End With
        End If
    End Function

    ''' <summary>
    ''' Final hook for LoadStations. The base always accepts the loaded structure; an override that
    ''' returns False makes LoadStations return False after every station has been loaded.
    ''' </summary>
    Protected Overridable Function CheckStationStructure() As Boolean
        CheckStationStructure = True
    End Function

    ''' <summary>
    ''' Adds one tool placement to the station. Tool objects are shared in the global
    ''' collAllDistinctTools keyed by the tool's own OID, while each placement is keyed in the
    ''' station by the placement node's OID.
    ''' </summary>
    Private Sub LoadStationChildren_Tools( _
            ByRef oStation As CD_Station, ByVal bdoChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot, _
            ByVal sciChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot)
        Dim sInternalData As String, oAttributes As CE5_AttributeColl, hDataColl As Collection
        Dim sNameAtt As String, sNameshortAtt As String
        Dim oToolStation As CDR_ToolStation
        Dim sToolInternalID As String
        sInternalData = sciChildOfStation.GetAttribute("internalbalancingdata")
        ' A placement without internal balancing data is not added at all, so the station keeps no
        ' record of that tool.
        If sInternalData.Length = 0 Then
            ' nothing to do: no data!
        Else
            sNameAtt = oConfig.GetAttName(PT_TOOL, "name", "name")
            sNameshortAtt = oConfig.GetAttName(PT_TOOL, "nameshort", "nameshort")
            sToolInternalID = bdoChildOfStation.GetAttribute("OID")
            ' A tool placed at several stations is created only once. Later placements reuse the
            ' stored CD_Tool, keeping one shared object per tool OID.
            If Not oCDAta.collAllDistinctTools.ContainsKey(sToolInternalID) Then
                oAttributes = New CE5_AttributeColl
                oAttributes.Add("OID", TYPE_STRING, "")
                oAttributes.Add(sNameAtt, TYPE_STRING, "")
                oAttributes.Add(sNameshortAtt, TYPE_STRING, "")
                hDataColl = oAttributes.gGetAttributes(bdoChildOfStation)
                Dim oTool As New CD_Tool
                oTool.SetData(sToolInternalID, hDataColl(sNameAtt), hDataColl(sNameshortAtt), 1)
                oCDAta.collAllDistinctTools.Add(hDataColl("OID"), oTool)
            End If
            oToolStation = New CDR_ToolStation
            Dim sToolIID As String = sciChildOfStation.GetAttribute("OID")
            ' Build gets the placement OID, the balancing data string, the shared tool and the
            ' owning station. bUsed then starts False for every freshly loaded placement.
            oToolStation.Build(sToolIID, sInternalData, oCDAta.collAllDistinctTools.Item(sToolInternalID), oStation)
            oToolStation.bUsed = False
            oStation.colTools.Add(sToolIID, oToolStation)
        End If
    End Sub

    ''' <summary>
    ''' Walks the station's children sorted by the subclass sort attribute and builds workplaces,
    ''' material areas and tools. It returns False when a work content child fails, when a material
    ''' area cannot be created or locked, or when an error is raised.
    ''' </summary>
    Private Function LoadStationChildren( _
            ByRef oStation As CD_Station, ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, _
            Optional ByRef bLockObject As Boolean = True, _
            Optional ByRef bLoadRelationsToPartsbins As Boolean = True) As Boolean
        Dim enumCollMaterialAreas As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oChildBDOContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oChildSCIContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sNameshortAttrName As String
        ' set default return value
        LoadStationChildren = True
        On Error GoTo errHandler
        sNameshortAttrName = GetSortAttributeNameForStationChildren()
        ' The -1 argument is passed through to the sort call unchanged. A Nothing enumerator means
        ' a station without children, which counts as success.
        enumCollMaterialAreas = bdoStation.GetChildrenSorted("nodes", sNameshortAttrName, -1)
        If enumCollMaterialAreas Is Nothing Then
            ' no workplaces
            LoadStationChildren = True
            Exit Function
        End If
        oChildSCIContainerArea = enumCollMaterialAreas.GetSingleNext
        Do While Not oChildSCIContainerArea Is Nothing
            oChildBDOContainerArea = oChildSCIContainerArea.GetAttribute("ergocompbase")
            ' The work content check comes first, so a subclass can claim any child type before
            ' the fixed checks below.
            If CheckChildForWorkContentType(oChildBDOContainerArea) Then
                If CreateStationWorkContentChild(oStation, oChildBDOContainerArea, oChildSCIContainerArea, bLockObject) = False Then
                    ' error case in creation subroutine is already handled
                    ' now this subroutine must exit
                    LoadStationChildren = False
                    Exit Function
                End If
            ElseIf gIsTypeOk(oChildBDOContainerArea, PT_CONTAINER_AREA, True) = True Then
                ' setup container areas
                Dim oContainerArea As CD_ContainerArea
                ' CreateContainerArea returns Nothing both for an undefined side and for a raised
                ' error, and both cases end this method with False.
                oContainerArea = CreateContainerArea(oStation, oChildBDOContainerArea, oChildSCIContainerArea)
                If IsSomething(oContainerArea) Then
                    ' Relations are loaded only after the area exists, because
                    ' LoadContainerAreaRelations assigns the area to relations and places locked
                    ' areas in it.
                    If bLoadRelationsToPartsbins = True Then
                        LoadContainerAreaRelations(oChildBDOContainerArea, oContainerArea)
                    End If
                    If bLockObject = True Then
                        ' A failed lock jumps to the handler with no error pending, so nothing is
                        ' reported and the result is False.
                        If Client.LockObject(oChildBDOContainerArea, EPIPDCLIENTLib.EPLockMode.EPReadWriteLock, True) = False Then GoTo errHandler
                    End If
                Else
                    GoTo errHandler
                End If
            ElseIf gIsTypeOk(oChildBDOContainerArea, PT_TOOL, True) = True Then
                ' Tools are added regardless of the lock flag; no lock is taken for them here.
                LoadStationChildren_Tools(oStation, oChildBDOContainerArea, oChildSCIContainerArea)
            ElseIf Not gIsTypeOk(oChildBDOContainerArea, PT_SHELF, True) = True Then
                ' Reached for types that are neither work content, container area nor tool.
                ' Shelves fall through silently and everything else is only logged, so loading
                ' goes on.
                Dim sError As String
                sError = gFPrint(TT("The object <%1, %2>(OID:%3) does not match the ALB configuration. It will not be loaded!"), _
                                 oChildBDOContainerArea.GetAttribute("name"), _
                                 oChildBDOContainerArea.GetAttribute("nameshort"), _
                                 oChildBDOContainerArea.GetAttribute("OID"))
                sError = sError & vbCrLf & "asfdas sadfsa sa" & vbCrLf & "asfdas sadfsa sa" & vbCrLf & "asfdas sadfsa sa"
                oCApp.Log(sError, "CE5_Client::LoadStationChildren")
            End If
            oChildSCIContainerArea = enumCollMaterialAreas.GetSingleNext
        Loop
        Exit Function
errHandler:
        ' The report names CE5_Load although the method is in this class; search for that text
        ' when tracing a logged error.
        If Err.Number <> 0 Then gReportError("CE5_Load::LoadStationChildren", Err.Number, Err.Description, False, 16, "")
        LoadStationChildren = False
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the station's placement matrix into its geometry. It never returns False: a bad
    ''' graphic return code raises error 999 instead, which is caught by the caller's caller.
    ''' </summary>
    Private Function lLoadStationLayoutData(ByRef sciStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oStation As CD_Station) As Boolean
        Dim oGraphicUs As ERGOPLANDOIMPLLib.IEPGraphicData
        Dim tGraphicInformation As ERGOPLANDOIMPLLib.tagEPGraphicInformation
        Dim lRetCode As Integer
        ' initialize return value
        lLoadStationLayoutData = True
        ' The placement node's OID is kept on the station apart from the station object's own OID.
        oStation.sSCI_OID = sciStation.GetAttribute("OID")
        oGraphicUs = sciStation
        ' get all graphic relevant information via this interface
        Call oGraphicUs.GetAllGraphicAttributesVB( _
                            ERGOPLANDOIMPLLib.tagConstGraphicInfoLevel.EPGraphicLevelExtended, _
                            lRetCode, tGraphicInformation)
        If (lRetCode <> ERGOPLANDOIMPLLib.tagEPGraphicRetCodes.EPGraphicRetCodeOK) Then
            Err.Raise(999, "CE5_Load::lLoadStationiLayoutData", _
                      gFPrint(TT("Error when reading layout attributes of station '%1'."), _
                              oStation.sName))
        End If
        ' The 16-element matrix is read as 4x4. The nine values with indices 0-2, 4-6 and 8-10
        ' (every fourth element skipped) fill the nine transformation slots, and elements 12-14
        ' become the real X, Y and Z position.
        oStation.pGeometry.SetTransformationMatrixValue _
                 (0, tGraphicInformation.dblMatrix(0))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (1, tGraphicInformation.dblMatrix(1))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (2, tGraphicInformation.dblMatrix(2))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (3, tGraphicInformation.dblMatrix(4))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (4, tGraphicInformation.dblMatrix(5))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (5, tGraphicInformation.dblMatrix(6))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (6, tGraphicInformation.dblMatrix(8))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (7, tGraphicInformation.dblMatrix(9))
        oStation.pGeometry.SetTransformationMatrixValue _
                 (8, tGraphicInformation.dblMatrix(10))
        oStation.pGeometry.RealX = tGraphicInformation.dblMatrix(12)
        oStation.pGeometry.RealY = tGraphicInformation.dblMatrix(13)
        oStation.pGeometry.RealZ = tGraphicInformation.dblMatrix(14)
    End Function

    ''' <summary>
    ''' Builds or refreshes the station's material area for the side stored on the data object, sets
    ''' its size and locked areas, and reads its layout. It returns Nothing on an undefined side or
    ''' any raised error.
    ''' </summary>
    Protected Function CreateContainerArea(ByRef oStation As CD_Station, _
                                      ByRef bdoContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sciContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot) As CD_ContainerArea
        On Error GoTo errHandler
        Dim oAttributes As CE5_AttributeColl
        Dim hDataColl As Collection
        Dim eSide As enumSide
        Dim iError As Short
        Dim lCnt2 As Integer
        Dim oContainerArea As CD_ContainerArea
        Dim sNameAtt As String, sSideAtt As String, sWidthAtt As String, _
            sLengthAtt As String, sLockLengthAtt As String, sRectsAtt As String
        Dim sLockAreaCol As String, sLockAreaItem As String
        Dim lStartPos As Integer, lLength As Integer
        ' iError marks the stage reached. The handler puts it into the report text, so a failure
        ' points to the block that raised it.
        iError = 10000
        With oConfig
            sNameAtt = .GetAttName(PT_CONTAINER_AREA, "name", "name")
            sSideAtt = .GetAttName(PT_CONTAINER_AREA, "containerareaside", "containerareaside")
            sWidthAtt = .GetAttName(PT_CONTAINER_AREA, "width", "width")
            sLengthAtt = .GetAttName(PT_CONTAINER_AREA, "length", "length")
            sLockLengthAtt = .GetAttName(PT_CONTAINER_AREA, _
                                        "locklength", "materialarea_locklength_left")
            sRectsAtt = .GetAttName(PT_CONTAINER_AREA, "alb_lockedareas_stream", _
                                        "alb_lockedareas_stream")
        End With
        iError = 10100
        oAttributes = New CE5_AttributeColl
        oAttributes.Add("OID", TYPE_STRING, "")
        oAttributes.Add(sNameAtt, TYPE_STRING, "")
        oAttributes.Add(sSideAtt, TYPE_NUMBER, 0)
        oAttributes.Add(sLengthAtt, TYPE_FLOAT, 0)
        oAttributes.Add(sWidthAtt, TYPE_FLOAT, 0)
        oAttributes.Add(sLockLengthAtt, TYPE_FLOAT, 0)
        ' The locked areas stream attribute is requested only when the locked areas feature is
        ' set, which is also the only case in which it is read below.
        If oFeature.IsFeatureSet(F_LOCKED_AREAS) = True Then
            oAttributes.Add(sRectsAtt, TYPE_STRING, "")
        End If
        iError = 10150
        hDataColl = oAttributes.gGetAttributes(bdoContainerArea)
        iError = 10200
        eSide = hDataColl(sSideAtt)
        ' Any side value other than S_LEFT and S_RIGHT shows a message box and returns Nothing,
        ' which makes LoadStationChildren fail for the whole station.
        If Not (eSide = S_LEFT) And Not (eSide = S_RIGHT) Then
            MsgBox(gFPrint(TT("The material area <%1> in station <%2> has an undefined side!") & vbCrLf & _
                                      TT("Load progress will be aborted."), _
                           hDataColl("name")), MsgBoxStyle.Exclamation)
            CreateContainerArea = Nothing
            Exit Function
        End If
        ' The area already attached to the station for that side is reused, so the lock length set
        ' by CreateStation for old versions is carried over.
        oContainerArea = oStation.oContainerArea(eSide)
        iError = 10300
        If oContainerArea Is Nothing Then
            oContainerArea = New CD_ContainerArea

        End If
        ' Both OID arguments come from the same attribute. The lock length passed in is the one
        ' already on the station's area for this side, and the attribute value assigned just below
        ' then replaces it.
        oContainerArea.SetData(oStation, eSide, hDataColl(sNameAtt), "", _
                               hDataColl("OID"), hDataColl("OID"), oStation.oContainerArea(oContainerArea.eSide).dLockLength, False)
        oContainerArea.pGeometry.Length = hDataColl(sLengthAtt)
        oContainerArea.pGeometry.Width = hDataColl(sWidthAtt)
        oContainerArea.dLockLength = hDataColl(sLockLengthAtt)
        iError = 10400
        If oFeature.IsFeatureSet(F_LOCKED_AREAS) Then
            ' A positive lock length becomes one locked area at the far end. Example: length 1200
            ' and lock length 300 give CreateLockedArea(900, 1200). The lock length is then reset
            ' to 0, so the area is held only as a locked area.
            If oContainerArea.dLockLength > 0 Then
                Call oContainerArea.CreateLockedArea( _
                        (oContainerArea.pGeometry.Length - oContainerArea.dLockLength), _
                        oContainerArea.pGeometry.Length)
                oContainerArea.dLockLength = 0
            Else
                sLockAreaCol = hDataColl(sRectsAtt)
                ' The stream is split on "@" and read from its second item; each item is split on
                ' "|" into start and length. Example: items "100|50" and "300|20" after the first
                ' create locked areas (100, 50) and (300, 20).
                For lCnt2 = 2 To oCMPASupport.gGetStringItemNo(sLockAreaCol, "@")
                    sLockAreaItem = oCMPASupport.gGetStringItem(sLockAreaCol, "@", lCnt2)
                    lStartPos = oCMPASupport.gGetStringItem(sLockAreaItem, "|", 1)
                    lLength = oCMPASupport.gGetStringItem(sLockAreaItem, "|", 2)
                    Call oContainerArea.CreateLockedArea(lStartPos, lLength)
                Next
            End If
        Else
            ' Without the locked areas feature, the end-of-area locked area is built only when the
            ' new locked area mode is off, and the lock length is kept.
            If oContainerArea.dLockLength > 0 Then
                If Not oFeature.IsNewLockedArea Then
                    Call oContainerArea.CreateLockedArea( _
                            (oContainerArea.pGeometry.Length - oContainerArea.dLockLength), _
                            oContainerArea.pGeometry.Length)
                End If
            End If
        End If
        iError = 10500
        ' The placement OID is set here and set again by lLoadContainerAreaLayoutData, so both
        ' paths leave it filled.
        oContainerArea.sSCI_OID = sciContainerArea.GetAttribute("OID")
        iError = 10600
        Call lLoadContainerAreaLayoutData(sciContainerArea, bdoContainerArea, oContainerArea)
        ' In new locked area mode, an area whose graphic name differs from the default new
        ' material area graphic is marked dirty.
        If oFeature.IsNewLockedArea Then
            Dim sName As String
            sName = bdoContainerArea.GetAttribute("graphicname")
            If String.Compare(sName, "M alb_materialarea_default_new") <> 0 Then
                oContainerArea.SetDirty(True)
            End If
        End If
        CreateContainerArea = oContainerArea
' There is no Exit Function before this label, so success also runs into it. The Err.Number test
' keeps the area as the result when no error occurred.
errHandler:
        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_Load::CreateContainerArea, %1", iError), Err.Number, _
                        Err.Description & " | " & oStation.sOID & " | " & oStation.sName, False, 16, "")
            CreateContainerArea = Nothing
        End If
    End Function

    ''' <summary>
    ''' Same matrix mapping as the station layout loader, applied to a material area. The raised
    ''' message names the left or right side so the failing area can be found.
    ''' </summary>
    Private Function lLoadContainerAreaLayoutData(ByRef sciContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
        Dim tGraphicInformation As ERGOPLANDOIMPLLib.tagEPGraphicInformation
        Dim oGraphicUs As ERGOPLANDOIMPLLib.IEPGraphicData
        Dim iError As Short
        Dim lRetCode As Integer
        ' initialize return value
        lLoadContainerAreaLayoutData = True
        iError = 11000
        oContainerArea.sSCI_OID = sciContainerArea.GetAttribute("OID")
        oGraphicUs = sciContainerArea
        iError = 11100
        Call oGraphicUs.GetAllGraphicAttributesVB( _
                            ERGOPLANDOIMPLLib.tagConstGraphicInfoLevel.EPGraphicLevelExtended, _
                            lRetCode, tGraphicInformation)
        ' Error 999 is raised with no local handler, so it ends up in CreateContainerArea's
        ' handler and is reported there with stage 11100.
        If lRetCode <> ERGOPLANDOIMPLLib.tagEPGraphicRetCodes.EPGraphicRetCodeOK Then
            If oContainerArea.eSide = S_LEFT Then
                Err.Raise(999, "CE5_Load::lLoadStationiLayoutData", _
                     gFPrint(TT("Error when reading layout attributes of left material area of station '%1'."), _
                             oContainerArea.oStation.sName))
            Else
                Err.Raise(999, "CE5_Load::lLoadStationiLayoutData", _
                     gFPrint(TT("Error when reading layout attributes of right material area of station '%1'."), _
                             oContainerArea.oStation.sName))
            End If
        End If
        iError = 11200
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (0, tGraphicInformation.dblMatrix(0))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (1, tGraphicInformation.dblMatrix(1))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (2, tGraphicInformation.dblMatrix(2))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (3, tGraphicInformation.dblMatrix(4))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (4, tGraphicInformation.dblMatrix(5))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (5, tGraphicInformation.dblMatrix(6))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (6, tGraphicInformation.dblMatrix(8))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (7, tGraphicInformation.dblMatrix(9))
        oContainerArea.pGeometry.SetTransformationMatrixValue _
            (8, tGraphicInformation.dblMatrix(10))
        oContainerArea.pGeometry.RealX = tGraphicInformation.dblMatrix(12)
        oContainerArea.pGeometry.RealY = tGraphicInformation.dblMatrix(13)
        oContainerArea.pGeometry.RealZ = tGraphicInformation.dblMatrix(14)
        iError = 11300
    End Function

    ''' <summary>
    ''' Reads the parts bin placements under a material area, links each one to its material
    ''' relation through the internal balancing data ID, records its graphic data, and in new locked
    ''' area mode turns locked area placements into locked areas of the material area.
    ''' </summary>
    Friend Function LoadContainerAreaRelations(ByRef bdoContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
        Dim bdoContainer As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoContainer2 As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim sciContainer As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oIEnumBDO As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bProceed As Boolean
        Dim collRelations As New Collection
        Dim lRCnt As Integer
        Dim bRexist As Boolean
        Dim oContGraphInfo As CD_GraphicInfo
        Dim oRelation As CD_MaterialRelation
        Dim oLockedRelation As CD_MaterialRelation
        Dim sInternalRelID As String
        Dim bdoLocAr As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bLockedArea2 As Boolean
        Dim lContLength As Integer
        Dim lContWidth As Integer
        Dim sLockedAreaName As String
        Dim oCallStack As C_CallStackColl
        Dim sContWidth As String
        Dim sContLength As String
        Dim sAreYouSure As String
        'Add this function in the call stack
        oCallStack = oCCallStack
        oCallStack.Add("CE5_Load::LoadContainerAreaRelations")
        'First collect all the materialrelations
        If oCDAta.oCSettings.lVialeVersion < 300 And Not oFeature.IsDC Then
            oIEnumBDO = bdoContainerArea.GetChildren("balancing_resource_consistsof_resource")
        Else
            oIEnumBDO = bdoContainerArea.GetChildren("nodes")
        End If
        If Not oIEnumBDO Is Nothing Then
            sciContainer = oIEnumBDO.GetSingleNext
            Do While IsSomethingBDO(sciContainer)
                ' here is exactly one SCI_assposition with two subbdo - one container
                ' and a second one of abstract type without specialisation.
                ' this second might be a content sci, a ROOMREF or - for station
                ' or area starters - NULL
                ' if both SCIs are not workplaces nor Containers(materials) then the
                ' container must be surely a area starter, so leave it
                If oCDAta.oCSettings.lVialeVersion < 300 And Not oFeature.IsDC Then
                    ' In the legacy branch the ID is read as a number with -1 as the default and
                    ' compared only with the empty string.
                    sInternalRelID = GetAttrib(sciContainer, "internalbalancingdata", -1, TYPE_NUMBER_FROM_STRING)
                    If sInternalRelID <> "" Then
                        oRelation = oCDAta.GetMaterialRelationByInternalID(sInternalRelID)
                        If Not oRelation Is Nothing Then
                            ' Legacy relations have no graphic object yet, so three temporary OIDs
                            ' stand in for the graphic object and its two links so that later
                            ' references can find this entry.
                            oContGraphInfo = New CD_GraphicInfo
                            'Generate temp OID's to enable to find out in the pointing references
                            oContGraphInfo.sOID = oCDataMan.GetTempOID
                            oContGraphInfo.sOIDCAtoLogicalPB = oCDataMan.GetTempOID
                            oContGraphInfo.sOIDLogicalPBtoPB = oCDataMan.GetTempOID
                            oContGraphInfo.oMatRelation = oRelation
                            ' A relation takes this area only if it has none yet and its process
                            ' is the master for material planning or does not use a master
                            ' process, so an area already set is never replaced.
                            If oRelation.oContainerArea Is Nothing And IsSomething(oContainerArea) And _
                                    (oRelation.oContainerBunch.oProcess.bIsMasterProcessForMaterialPlanning Or Not oRelation.oContainerBunch.oProcess.bUseMasterProcessForMaterialPlanning) Then
                                oRelation.oContainerArea = oContainerArea
                            End If
                            lLoadContainerLayoutData(sciContainer, oContGraphInfo)
                            oRelation.collGraphicRelationOIDs.AddReference(oContGraphInfo)
                            ' When Save As is possible, the legacy placement is deleted after it
                            ' has been read: the whole data object for fixed area relations, and
                            ' only the structure node otherwise.
                            If Client.SaveAsIsPossible Then
                                If oRelation Is Nothing Then
                                    sciContainer.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPDelete_SCI)
                                ElseIf oRelation.bSavedAsFixedArea = True Then
                                    sciContainer.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPDelete_DO)
                                Else
                                    sciContainer.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPDelete_SCI)
                                End If
                            End If
                        End If
                    End If
                Else 'VC4==========================================
                    bProceed = False
                    bdoContainer = sciContainer.GetAttribute("relationobject2")
                    ' Only placements whose second related object is a container or a logical
                    ' parts bin are treated as parts bins.
                    If gIsTypeOk(bdoContainer, PT_CONTAINER, True) = True Or _
                            gIsTypeOk(bdoContainer, PT_LOGICAL_PARTSBIN, True) = True _
                            Then
                        bProceed = True
                    End If
                    bLockedArea2 = False
                    ' The same related object is also checked for the locked area type. That type
                    ' differs from the container types, so a placement takes the parts bin path or
                    ' the locked area path below.
                    If oFeature.IsNewLockedArea = True Then
                        bdoLocAr = sciContainer.GetAttribute("relationobject2")
                        If gIsTypeOk(bdoLocAr, PT_LOCKED_AREA, True) = True Then
                            bLockedArea2 = True
                        End If
                    End If
                End If 'VC4 <----------------------------------------
                If bProceed Then
                    sInternalRelID = GetAttrib(sciContainer, "internalbalancingdata", "-1", TYPE_STRING)
                    ' "-1" is the default for a missing attribute. The empty-string case ends up
                    ' in the message about parts bins created outside ALB.
                    If sInternalRelID <> "-1" And sInternalRelID <> "" Then
                        oRelation = oCDAta.GetMaterialRelationByInternalID(sInternalRelID)
                        If oRelation Is Nothing Then
                            ' A placement whose relation is unknown is deleted only when saving is
                            ' possible and the project filter settings are unchanged.
                            If oCDataMan.SaveIsPossible = True And oCDAta.IsProjectFilterSettingsNotChanged(True) = True Then
                                sciContainer.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPDelete_SCI)
                            End If
                        Else
                            bdoContainer = sciContainer.GetAttribute("relationobject2")
                            oContGraphInfo = New CD_GraphicInfo
                            ' The graphic info is keyed by the container's real OID, and the OID
                            ' of the link from area to logical parts bin is that of the placement
                            ' node.
                            oContGraphInfo.sOID = CStr(bdoContainer.GetAttribute("OID"))
                            oContGraphInfo.sOIDCAtoLogicalPB = CStr(GetAttrib(sciContainer, "OID", "", TYPE_STRING))
                            ' The container is locked read-only whatever the caller's lock flag,
                            ' since that flag is not passed into this method.
                            Call m_oClient.LockObject(bdoContainer, EPIPDCLIENTLib.EPLockMode.EPReadOnlyLock, True)
                            oContGraphInfo.oMatRelation = oRelation
                            'Force setting containerarea for containerbunch
                            If oRelation.oContainerArea Is Nothing AndAlso IsSomething(oContainerArea) AndAlso _
                                    IsSomething(oRelation.oContainerBunch) AndAlso _
                                    (oRelation.oContainerBunch.oProcess.bIsMasterProcessForMaterialPlanning Or Not oRelation.oContainerBunch.oProcess.bUseMasterProcessForMaterialPlanning) Then
                                oRelation.oContainerArea = oContainerArea
                            End If
                            ' load graphic data
                            Dim sciGrContainer As ERGOPLANDOIMPLLib.IEP_BaseDataObject, _
                                oEnumBDO1 As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
                            ' The first child of the container supplies the OID of the link from
                            ' logical parts bin to parts bin, and it is locked as well. A dummy bin of a
                            ' fixed area has no such link (no child, or an empty list).
                            oEnumBDO1 = bdoContainer.GetChildren("nodes")
                            If Not oEnumBDO1 Is Nothing AndAlso oEnumBDO1.GetCount > 0 Then
                                sciGrContainer = oEnumBDO1.GetSingleNext()
                                oContGraphInfo.sOIDLogicalPBtoPB = sciGrContainer.GetAttribute("OID")
                                Call m_oClient.LockObject(sciGrContainer, CType(4, EPIPDCLIENTLib.EPLockMode), True)
                                Call lLoadContainerLayoutData(sciContainer, oContGraphInfo)
                            End If
                            ' For relations saved as a fixed area, the dummy container's OID is
                            ' stored on the relation and the layout is read again from the same
                            ' placement node.
                            If oRelation.bSavedAsFixedArea = True Then
                                ' Packaging: graphic relation must be loaded too
                                bdoContainer2 = sciContainer.GetAttribute("relationobject2")
                                oContGraphInfo.oMatRelation.sFixedDummyContainerOID = CStr(bdoContainer2.GetAttribute("OID"))
                                Call lLoadContainerLayoutData(sciContainer, oContGraphInfo)
                            End If
                            oRelation.collGraphicRelationOIDs.AddReference(oContGraphInfo)
                            'Have we already processed this PBRelation???
                            bRexist = False
                            ' A relation ID is collected only once, even when several placements
                            ' point to the same relation.
                            For lRCnt = 1 To collRelations.Count
                                If collRelations(lRCnt) = sInternalRelID Then
                                    bRexist = True
                                End If
                            Next
                            If bRexist = False Then collRelations.Add(sInternalRelID)
                        End If
                    Else
                        ' no ID: these parts bins were created outside ALB
                        Static bNewIdPbRelationCreated As Boolean = False
                        ' The Static flag lives as long as this loader instance, so the message
                        ' appears at most once per instance, however many areas have such bins.
                        If Not bNewIdPbRelationCreated Then
                            Call MsgBox(TT("Parts bins have been found that were created outside ALB.") & vbCrLf & _
                                    TT("These parts bins will not be shown in ALB."), MsgBoxStyle.Information, TT("ALB Warning"))
                            bNewIdPbRelationCreated = True
                        End If
                    End If
                End If
                'Check if we have a locked area container!!!
                If bLockedArea2 Then
                    ' Each locked area placement gets its own new relation object, sized from the
                    ' placement node's length and width attributes named by the logical parts bin
                    ' configuration.
                    oLockedRelation = New CD_MaterialRelation
                    sContLength = oConfig.GetAttName(PT_LOGICAL_PARTSBIN, "length", "length")
                    sContWidth = oConfig.GetAttName(PT_LOGICAL_PARTSBIN, "width", "width")
                    lContLength = CInt(sciContainer.GetAttribute(sContLength))
                    lContWidth = CInt(sciContainer.GetAttribute(sContWidth))
                    sLockedAreaName = CStr(sciContainer.GetAttribute("name"))
                    oContGraphInfo = New CD_GraphicInfo
                    oContGraphInfo.sOID = bdoLocAr.GetAttribute("OID")
                    oContGraphInfo.oMatRelation = oLockedRelation
                    'Setting to avoid GC on refreshtree in dataman
                    oContGraphInfo.oMatRelation.SetOID(oContGraphInfo.sOID)
                    oContGraphInfo.sOIDCAtoLockedArea = sciContainer.GetAttribute("OID")
                    oContGraphInfo.oMatRelation.pGeometry.Width = lContWidth
                    oContGraphInfo.oMatRelation.pGeometry.Length = lContLength
                    oContGraphInfo.oMatRelation.oContainerArea = oContainerArea
                    oContGraphInfo.oMatRelation.bIsLockedArea = True
                    Call lLoadContainerLayoutData(sciContainer, oContGraphInfo)
                    ' The layout helper has already turned the placement matrix into internal
                    ' coordinates, so X and Y are copied from the graphic info onto the relation.
                    oContGraphInfo.oMatRelation.pGeometry.X = oContGraphInfo.pGeometry.X
                    oContGraphInfo.oMatRelation.pGeometry.Y = oContGraphInfo.pGeometry.Y
                    ' A negative X means no usable graphic. The relation's area link is cleared
                    ' and only a message is shown; no locked area is created.
                    If oContGraphInfo.oMatRelation.pGeometry.X < 0 Then
                        'This locked area has no correct graphic relation
                        oContGraphInfo.oMatRelation.oContainerArea = Nothing
                        If oContainerArea.eSide = S_LEFT Then
                            sAreYouSure = gFPrint(TT("There is no graphic or graphic is corrupt for locked area %1 in left material area of %2."), sLockedAreaName, oContainerArea.oStation.sName) & vbCrLf & _
                                    TT("Locked area will not be created.")
                            Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                        Else
                            sAreYouSure = gFPrint(TT("There is no graphic or graphic is corrupt for locked area %1 in right material area of %2."), sLockedAreaName, oContainerArea.oStation.sName) & "." & vbCrLf & _
                                    TT("Locked area will not be created.")
                            Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                        End If
                    Else
                        ' bdoContainer holds the same related object as bdoLocAr here, so it is
                        ' the locked area object that gets the read-only lock.
                        Call m_oClient.LockObject(bdoContainer, EPIPDCLIENTLib.EPLockMode.EPReadOnlyLock, True)
                        oContGraphInfo.oMatRelation.collGraphicRelationOIDs.AddReference(oContGraphInfo)
                        ' The locked area is created first and then checked against the material
                        ' area. Any negative value, or any start or size beyond the area's length
                        ' or width, removes it again after a message.
                        oContainerArea.CreateLockedAreaNew(oContGraphInfo.oMatRelation.pGeometry.X, oContGraphInfo.oMatRelation.pGeometry.Y, _
                                                           oContGraphInfo.oMatRelation.pGeometry.Length, oContGraphInfo.oMatRelation.pGeometry.Width, _
                                                           sLockedAreaName, oContGraphInfo.oMatRelation)
                        'delete locked area and raise a warning when locked area is out of bounds
                        If (oContGraphInfo.oMatRelation.oLockedArea.lStartX < 0 Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lStartY < 0 Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lLength < 0 Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lWidth < 0) Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lStartX > oContainerArea.pGeometry.Length Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lStartY > oContainerArea.pGeometry.Width Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lLength > oContainerArea.pGeometry.Length Or _
                            oContGraphInfo.oMatRelation.oLockedArea.lWidth > oContainerArea.pGeometry.Width _
                            Then
                            If oContainerArea.eSide = S_LEFT Then
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in left material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            Else
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in right material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            End If
                            Call oContainerArea.RemoveLockedArea(oContGraphInfo.oMatRelation.oLockedArea)
                        ElseIf oContGraphInfo.oMatRelation.oLockedArea.lStartX + oContGraphInfo.oMatRelation.oLockedArea.lLength > oContainerArea.pGeometry.Length Then
                            If oContainerArea.eSide = S_LEFT Then
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in left material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            Else
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in right material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            End If
                            Call oContainerArea.RemoveLockedArea(oContGraphInfo.oMatRelation.oLockedArea)
                        ElseIf oContGraphInfo.oMatRelation.oLockedArea.lStartY + oContGraphInfo.oMatRelation.oLockedArea.lWidth > oContainerArea.pGeometry.Width Then
                            If oContainerArea.eSide = S_LEFT Then
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in left material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            Else
                                sAreYouSure = gFPrint(TT("Locked area %1 is out of bounds or does not fit in right material area of %2."), _
                                                      oContGraphInfo.oMatRelation.oLockedArea.sName & " (" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartX) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lStartY) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lLength) & "-" & _
                                                      CStr(oContGraphInfo.oMatRelation.oLockedArea.lWidth) & ")", _
                                                      oContGraphInfo.oMatRelation.oContainerArea.oStation.sName) & vbCrLf & _
                                             TT("Locked area will not be created.")
                                Call MsgBox(sAreYouSure, MsgBoxStyle.Information, TT("Invalid data"))
                            End If
                            Call oContainerArea.RemoveLockedArea(oContGraphInfo.oMatRelation.oLockedArea)
                        End If
                    End If
                End If
                sciContainer = oIEnumBDO.GetSingleNext
            Loop
            'So here we have a collection of relations we need to load the
            'related data for
            For lRCnt = 1 To collRelations.Count
                ' Each distinct relation ID collected in the loop is looked up once more through
                ' the global data.
                oRelation = oCDAta.GetMaterialRelationByInternalID(collRelations(lRCnt))
            Next
        End If
        ' The method returns True whenever it runs to the end. Skipped or deleted placements do
        ' not change the result.
        LoadContainerAreaRelations = True
        'remove the current function from the callstack (was done with the .add before)
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Reads a placement's matrix and, for containers inside a shelf, rotates it by the shelf level
    ''' angle and shifts it by the shelf depth and level overhang before storing it. Raises error
    ''' 999 on a bad graphic return code.
    ''' </summary>
    Private Function lLoadContainerLayoutData(ByRef bdoContainerRelation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oGraphicInfo As CD_GraphicInfo) As Boolean
        Dim tGraphicInformation As ERGOPLANDOIMPLLib.tagEPGraphicInformation
        Dim oGraphicUs As ERGOPLANDOIMPLLib.IEPGraphicData
        Dim lRetCode As Integer
        Dim dAlpha As Double
        Dim dBeta As Double
        Dim dTiefe As Double
        Dim multiMatrix As modMatrixLib.Matrix
        Dim dTempOffset As Double
        Dim dBiegungY As Double
        ' initialize return value
        lLoadContainerLayoutData = True
        oGraphicUs = bdoContainerRelation
        ' get all graphic relevant information via this interface
        Call oGraphicUs.GetAllGraphicAttributesVB( _
                            ERGOPLANDOIMPLLib.tagConstGraphicInfoLevel.EPGraphicLevelExtended, _
                            lRetCode, tGraphicInformation)
        ' The message uses the relation's ID, so oMatRelation must be set on the graphic info
        ' before this call; every caller in this class does so.
        If lRetCode <> ERGOPLANDOIMPLLib.tagEPGraphicRetCodes.EPGraphicRetCodeOK Then
            Err.Raise(999, "CE5_Load::lLoadContainerLayoutData", _
                 gFPrint(TT("Error when reading layout attributes of container '%1'."), _
                         oGraphicInfo.oMatRelation.GetID))
        End If
        'calculate the positions which should be the values in the ini file.
        'Postions in ini file are hubpunkt when not rotated
        ' quick fix for reliefe
        'Check if container is inside shelf
        If oGraphicInfo.oMatRelation.bIsInShelf = True Then
            'Rotate client coordinate system
            If oGraphicInfo.oMatRelation.bRotated Then
                ' A rotated container uses the level angle as alpha and an unrotated one uses its
                ' negative as beta. The other angle stays 0.
                dAlpha = oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle
            Else
                dBeta = -oGraphicInfo.oMatRelation.oShelfLevel.dLevelAngle
            End If
            ' Angles at or below 0.001 in size count as flat, so the matrix is left unrotated and
            ' only the translation below applies.
            If System.Math.Abs(dBeta) > 0.001 Or System.Math.Abs(dAlpha) > 0.001 Then
                multiMatrix = ConvertArrayToMatrix(tGraphicInformation.dblMatrix, 4, 4)
                ' The offset is half the shelf's inner width plus the placement's Y. Example:
                ' inner width 400 and Y 50 give 250.
                dTempOffset = oGraphicInfo.oMatRelation.oShelf.pInnerGeometry.Width / 2 + tGraphicInformation.dblMatrix(13)
                'calc electronic sagging
                If System.Math.Abs(System.Math.Cos(dBeta)) > 0.0001 Then
                    ' Continuing the example, beta -0.1 gives tan(-0.1) * 250, about -25.08. Near
                    ' 90 degrees, sine times offset/0.0001 keeps the value finite instead of
                    ' calling Tan.
                    dBiegungY = System.Math.Tan(dBeta) * dTempOffset
                Else
                    dBiegungY = System.Math.Sin(dBeta) * (dTempOffset / 0.0001)
                End If
                ' When alpha is set it overrides the beta result with tan(alpha) * offset. When
                ' alpha is 0, the else branch only replaces a near-zero result, and sin(0) leaves
                ' it at 0.
                If System.Math.Cos(dAlpha) > 0.0001 And System.Math.Abs(dAlpha) > 0.0 Then
                    dBiegungY = System.Math.Tan(dAlpha) * dTempOffset
                Else
                    If System.Math.Abs(dBiegungY) < 0.000001 Then
                        dBiegungY = System.Math.Sin(dAlpha) * (dTempOffset / 0.0001)
                    End If
                End If
                'rotate
                RotateInShelf(0.0, -dTempOffset, -dBiegungY, -dBeta, -dAlpha, multiMatrix)
                ' RotateInShelf receives the negated offset, deflection and angles, and the
                ' rotated matrix is written back into the same array before the translation is
                ' applied.
                ConvertMatrixToArray(multiMatrix, tGraphicInformation.dblMatrix)
            End If
            'translate client coordinate system. dx = (shelflength-containerlength)/2 and dz = levelhemming
            'leftlower corner of shelflevel -> with xml=0 and yml=shelflength
            dTiefe = (oGraphicInfo.oMatRelation.oShelf.pOuterGeometry.Length - oGraphicInfo.oMatRelation.oShelf.pInnerGeometry.Length) / 2
            ' The depth shift is half the difference between the shelf's outer and inner length.
            ' Example: 1000 outer and 900 inner subtract 50 from X. Y is reduced by the level
            ' overhang.
            tGraphicInformation.dblMatrix(12) = tGraphicInformation.dblMatrix(12) - dTiefe
            tGraphicInformation.dblMatrix(13) = tGraphicInformation.dblMatrix(13) - oGraphicInfo.oMatRelation.oShelfLevel.dOverhang
        End If
        ' Position and rotation are stored only after any shelf adjustment, so both describe the
        ' adjusted matrix.
        oGraphicInfo.pGeometry.RealX = tGraphicInformation.dblMatrix(12)
        oGraphicInfo.pGeometry.RealY = tGraphicInformation.dblMatrix(13)
        oGraphicInfo.pGeometry.RealZ = tGraphicInformation.dblMatrix(14)
        ' here the complete Geometric matrix is valid
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (0, tGraphicInformation.dblMatrix(0))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (1, tGraphicInformation.dblMatrix(1))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (2, tGraphicInformation.dblMatrix(2))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (3, tGraphicInformation.dblMatrix(4))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (4, tGraphicInformation.dblMatrix(5))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (5, tGraphicInformation.dblMatrix(6))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (6, tGraphicInformation.dblMatrix(8))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (7, tGraphicInformation.dblMatrix(9))
        oGraphicInfo.pGeometry.SetTransformationMatrixValue _
                (8, tGraphicInformation.dblMatrix(10))
        ' The angles and the internal transform are computed last, because both read the nine
        ' matrix values just set.
        oGraphicInfo.pGeometry.CalcRotationAngles()
        Call oGraphicInfo.pGeometry.TransformRealToInternalForObject(oGraphicInfo, enumClassType.CT_GRAPHICINFO)
    End Function

    ''' <summary>
    ''' Name of the attribute LoadStationChildren sorts a station's children by.
    ''' </summary>
    Protected MustOverride Function GetSortAttributeNameForStationChildren() As String
    ''' <summary>
    ''' Name of the attribute each station's sequence number is parsed from.
    ''' </summary>
    Protected MustOverride Function GetSortAttributeNameForStation() As String
    ''' <summary>
    ''' Returns True for children the derived loader handles as work content; this test runs before
    ''' the container area, tool and shelf checks.
    ''' </summary>
    Protected MustOverride Function CheckChildForWorkContentType(ByRef bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot) As Boolean
    ''' <summary>
    ''' Builds a work content child of the station; returning False makes LoadStationChildren and
    ''' LoadSingleStation fail for that station.
    ''' </summary>
    Protected MustOverride Function CreateStationWorkContentChild(ByRef oStation As CD_Station, ByRef bdoChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoSciChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bLockObject As Boolean) As Boolean
    ''' <summary>
    ''' Creates the bare station object; CreateStation then fills in its data. Nothing skips the
    ''' station.
    ''' </summary>
    Protected MustOverride Function GenerateNewStation(ByRef oLine As CD_Line, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oSeqNumViaNameshort As CE5_SeqNumViaNameShort_Station) As CD_Station
    ''' <summary>
    ''' Parses a short name of the form "number" or "number.subnumber" into two integers. Both start
    ''' at 0, so any value that does not parse leaves 0, which the derived validity checks treat as
    ''' invalid.
    ''' </summary>
    Protected MustInherit Class CE5_SeqNumViaNameShort
        Private m_iSeqNum As Integer
        Private m_iSeqSubNum As Integer
        Protected ReadOnly Property SequenceNumber() As Integer
            Get
                SequenceNumber = m_iSeqNum
            End Get
        End Property
        Protected ReadOnly Property SequenceSubNumber() As Integer
            Get
                SequenceSubNumber = m_iSeqSubNum
            End Get
        End Property
        ''' <summary>
        ''' Takes the attribute name directly. The other constructor first looks the name up in the
        ''' configuration for the given object type.
        ''' </summary>
        Protected Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sNameShortFromConfig As String)
            Init()
            Dim sNameShortVal As String
            sNameShortVal = getNameShortVal(oBDOObject, sNameShortFromConfig)
            parseNameShortVal(sNameShortVal)
        End Sub
        Protected Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eBalancingConfig As enumConfiguration)
            Init()
            Dim sNameShortFromConfig As String
            Dim sNameShortVal As String
            sNameShortFromConfig = getNameShortFromConfig(eBalancingConfig)
            sNameShortVal = getNameShortVal(oBDOObject, sNameShortFromConfig)
            parseNameShortVal(sNameShortVal)
        End Sub
        Private Sub Init()
            m_iSeqNum = 0
            m_iSeqSubNum = 0
        End Sub
        ''' <summary>
        ''' The configuration entry "nameshort" is looked up for the given object type, with
        ''' "nameshort" also as the fallback name.
        ''' </summary>
        Private Function getNameShortFromConfig(ByVal eBalancingConfig) As String
            getNameShortFromConfig = oConfig.GetAttName( _
                                            eBalancingConfig, _
                                            "nameshort", "nameshort")
        End Function
        Private Function getNameShortVal(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sNameShortFromConfig As String) As String
            getNameShortVal = GetAttrib(oBDOObject, sNameShortFromConfig, 0, TYPE_STRING)
        End Function
        Private Sub parseNameShortVal(ByRef sNameshortVal As String)
            With sNameshortVal
                Dim sParts() As String
                sParts = .Split(".")
                ' Only one or two parts are accepted. Each part is taken only if IsNumeric accepts
                ' it, so "7.x" gives 7 and 0.
                If sParts.Length > 0 And sParts.Length < 3 Then
                    If IsNumeric(sParts(0)) Then m_iSeqNum = CInt(sParts(0))
                    If sParts.Length > 1 Then
                        If IsNumeric(sParts(1)) Then m_iSeqSubNum = CInt(sParts(1))
                    End If
                End If
            End With
        End Sub
    End Class
    ''' <summary>
    ''' Station form of the parser. It exposes both numbers and requires a positive main number for
    ''' a valid station.
    ''' </summary>
    Protected Class CE5_SeqNumViaNameShort_Station
        Inherits CE5_SeqNumViaNameShort
        Implements I_SeqNum, I_SeqSubNum
        Public Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sNameShortFromConfig As String)
            MyBase.New(oBDOObject, sNameShortFromConfig)
        End Sub
        Public Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eBalancingConfig As enumConfiguration)
            MyBase.New(oBDOObject, eBalancingConfig)
        End Sub
        Public Function GetSequenceNumber() As Integer Implements I_SeqNum.GetSequenceNumber
            GetSequenceNumber = SequenceNumber
        End Function
        Public Function GetSequenceSubNumber() As Integer Implements I_SeqSubNum.GetSequenceSubNumber
            GetSequenceSubNumber = SequenceSubNumber
        End Function
        ''' <summary>
        ''' Valid only if both numbers are positive. Example: "4.2" passes, while "4" or "4.0"
        ''' fails.
        ''' </summary>
        Public Function SequenceSubNumberIsValid() As Boolean Implements I_SeqSubNum.SequenceSubNumberIsValid
            With Me
                SequenceSubNumberIsValid = _
                    .SequenceNumber > 0 And _
                    .SequenceSubNumber > 0
            End With
        End Function
        Public Function SequenceNumberIsValid() As Boolean Implements I_SeqNum.SequenceNumberIsValid
            SequenceNumberIsValid = _
                SequenceNumber > 0
        End Function
    End Class
    ''' <summary>
    ''' Workplace form of the parser. It checks and exposes only the main number, so a sub number is
    ''' parsed but never read through this class.
    ''' </summary>
    Protected Class CE5_SeqNumViaNameShort_Workplace
        Inherits CE5_SeqNumViaNameShort
        Implements I_SeqNum
        Public Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sNameShortFromConfig As String)
            MyBase.New(oBDOObject, sNameShortFromConfig)
        End Sub
        Public Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eBalancingConfig As enumConfiguration)
            MyBase.New(oBDOObject, eBalancingConfig)
        End Sub
        Public Function GetSequenceNumber() As Integer Implements I_SeqNum.GetSequenceNumber
            GetSequenceNumber = SequenceNumber
        End Function
        Public Function SequenceNumberIsValid() As Boolean Implements I_SeqNum.SequenceNumberIsValid
            SequenceNumberIsValid = _
                SequenceNumber > 0
        End Function
    End Class
    ''' <summary>
    ''' Reads a sequence number from a single attribute with no "." splitting. A non-numeric value
    ''' leaves 0, which SequenceNumberIsValid rejects.
    ''' </summary>
    Protected Class CE5_SeqNumViaAttribute
        Private m_iSeqNum As Integer
        Public ReadOnly Property SequenceNumber() As Integer
            Get
                SequenceNumber = m_iSeqNum
            End Get
        End Property
        Public Sub New(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sAttributeName As String)
            Init()
            Dim sVal As String
            sVal = getVal(oBDOObject, sAttributeName)
            parseValString(sVal)
        End Sub
        Private Sub Init()
            m_iSeqNum = 0
        End Sub
        Private Function getVal(ByRef oBDOObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef sAttributeName As String) As String
            getVal = GetAttrib(oBDOObject, sAttributeName, 0, TYPE_STRING)
        End Function
        ''' <summary>
        ''' CInt rounds numeric text that is not whole, so "7.6" gives 8.
        ''' </summary>
        Private Sub parseValString(ByRef sVal As String)
            If IsNumeric(sVal) Then m_iSeqNum = CInt(sVal)
        End Sub
        Public Function SequenceNumberIsValid() As Boolean
            SequenceNumberIsValid = _
                SequenceNumber > 0
        End Function
    End Class
    ''' <summary>
    ''' Contract for the main sequence number; valid means greater than 0 in both implementing
    ''' classes here.
    ''' </summary>
    Protected Interface I_SeqNum
        Function GetSequenceNumber() As Integer
        Function SequenceNumberIsValid() As Boolean
    End Interface
    ''' <summary>
    ''' Contract for the sub number; implemented only by the station parser.
    ''' </summary>
    Protected Interface I_SeqSubNum
        Function GetSequenceSubNumber() As Integer
        Function SequenceSubNumberIsValid() As Boolean
    End Interface
End Class
