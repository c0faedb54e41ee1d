Option Strict Off
Option Explicit On 

Partial Friend Class CE5_Load
	Implements I_Load

	'load shelf from V5 DB
	Private Function lCreateShelf(ByRef sciShelf As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoShelf As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oStation As CD_Station, ByRef oContainerArea As CD_ContainerArea) As Boolean
		Dim oShelf As New CD_Shelf
		Dim oFatherMatRel As New CD_MaterialRelation
		Dim strAttName As String
		Dim strPTType As String
		Dim strLayoutAttName As String
		Dim oMatRel As CD_MaterialRelation
		Dim oContArea As CD_ContainerArea
		Dim oMatRelColl As CD_MaterialRelationColl
        Dim i As Integer
		Dim oMatRel1 As CD_MaterialRelation
		Dim sAnswer As String
		Dim strCorruptResults As String

        'Übergeordnete Bezugsmaterialbeziehung setzen
        If oCDAta.oCSettings.lVialeVersion < VIALEVERSION200 Then
            strAttName = oConfig.GetAttName(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "note", "note")
        Else
            strAttName = oConfig.GetAttName(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "note", "internalbalancingdata")
        End If

        ' The reverse relation type is needed here. The suffix is added only if missing, so
        ' "albspec_partsbin_positioned_in_shelf" becomes
        ' "albspec_partsbin_positioned_in_shelf_reverse", but a name already containing "_reverse"
        ' is left unchanged.
        strPTType = oConfig.GetPTType(enumConfiguration.PT_PARTSBIN_POSITIONED_IN_SHELF, "albspec_partsbin_positioned_in_shelf")
        If InStr(strPTType, "_reverse") = 0 Then
            strPTType = strPTType & "_reverse"
        End If

        ' On failure nothing is registered or locked and the caller gets False.
        If lLoadShelfAttributes(bdoShelf, oShelf) = False Then Return False

        ' The shelf and its father relation point at each other, and later steps reach the
        ' geometry only through oShelf.oFatherMatRel.
        oShelf.oFatherMatRel = oFatherMatRel
        'Active bit of fathermatrel
        oFatherMatRel.bIsShelf = True
        oFatherMatRel.oShelf = oShelf

        oShelf.sSCI_OID = sciShelf.GetAttribute("OID")

        'to save the position the father matrel must be set first
        ' 06.01.2003 Automatic Created Attribute must be set before load shelf and position of shelf layout data
        Dim bDynamicDataAvailable As Boolean = False
        ' The result decides further down whether the shelf is kept or deleted from the database.
        If oCDAta.oCSettings.lVialeVersion < VIALEVERSION200 Then
            bDynamicDataAvailable = LoadMatPlanungDataAttributes(bdoShelf, oFatherMatRel, True)
        Else
            bDynamicDataAvailable = LoadMatPlanungDataAttributes(sciShelf, oFatherMatRel, True)
        End If

        ' Derived from the shelf OID, e.g. shelf "A12" gives "fatherMatRelOfA12", so each shelf
        ' has exactly one father relation OID.
        oFatherMatRel.SetOID("fatherMatRelOf" & oShelf.sOID)
        'Set the relationship
        oFatherMatRel.oContainerArea = oStation.oContainerArea(oFatherMatRel.eSide)

        ' This writes into oShelf.oFatherMatRel.pGeometry, so it must run after the father
        ' relation is attached above.
        If oCDAta.oCSettings.lVialeVersion >= VIALEVERSION200 Then
            'LoadShelfLayoutData - load all coordinates of shelf (matrel)
            lLoadShelfLayoutData(sciShelf, bdoShelf, oShelf)
        End If

        'Lade Child-Objekte
        If lCreateShelfLoadChildren(bdoShelf, oShelf, strPTType, strAttName, oContainerArea) = False Then Return False
        'Check if there are information missing in database which are needed for a correct load
        If bDynamicDataAvailable = False Then
            ' Reset per shelf, so the log lists only this shelf's containers.
            strCorruptResults = Nothing
            strLayoutAttName = Nothing
            If bCCDoNotShowShelfCorruptMessage = False Then
                sAnswer = TT("One or more shelves do not have enough data required for correct loading.") & vbNewLine & TT("These shelves will not be loaded and will be deleted.")
                dlgMsgBox.ShowDialog_Renamed(sAnswer, TT("Corrupt Shelves"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), "OK")
                ' The result is a bit mask, so the checkbox state is tested with And.
                If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) <> 0 Then
                    bCCDoNotShowShelfCorruptMessage = True
                End If
            End If
            'Delete shelf from calculationcontainerareacoll
            If Not oShelf.oFatherMatRel Is Nothing Then
                ' Levels are indexed from 1 to lNumberOfLevels.
                For i = 1 To oShelf.lNumberOfLevels
                    oMatRelColl = oShelf(i)

                    For Each oMatRel1 In oMatRelColl
                        If Not oMatRel1.oMaterial Is Nothing Then
                            If Not oMatRel1.oMaterial.oProcess Is Nothing Then
                                If oMatRel1.oMaterial.oProcess.oWorkplace Is Nothing = False Then
                                    oContArea = oMatRel1.oMaterial.oProcess.oWorkplace.oStation.oContainerArea(oMatRel1.oMaterial.oProcess.oWorkplace.eContainerAreaSide)
                                    If Not oContArea Is Nothing Then
                                        ' With advanced material planning each container goes to
                                        ' the outside corner and is listed in the log. Otherwise
                                        ' it goes back to its workplace's container area, which is
                                        ' flagged for position recalculation.
                                        If oFeature.IsAdvMatPlan Then
                                            oMatRel1.oOutsideCorner = oContArea.oOutsideCorner

                                            If Not oMatRel1.oMaterial.oContainer Is Nothing Then
                                                ' Only relations that have a container object are
                                                ' named in the log.
                                                strCorruptResults = strCorruptResults & TT("Part bin: ") & oMatRel1.oMaterial.oContainer.sName & TT(" of process ") & oMatRel1.oMaterial.oProcess.sName & vbNewLine
                                            End If
                                        Else
                                            oMatRel1.oContainerArea = oContArea
                                            oContArea.bNeedsRecalcOfPositions = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next oMatRel1
                Next i
                ' The father relation is detached from area and corner before the database object
                ' is deleted.
                oShelf.oFatherMatRel.oContainerArea = Nothing
                oShelf.oFatherMatRel.oOutsideCorner = Nothing
                'we delete the shelf and publish a message into the applog
                bdoShelf.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_YES)
                ' If no container was collected, the log says "Empty" instead of an empty list.
                oCApp.Log(TT("Shelf ") & oShelf.sName & TT(" has been deleted on Load from ") & IIf(oContainerArea.eSide = enumSide.S_LEFT, "left container area of ", "right container area of ") & oStation.sName.ToString & vbNewLine & TT("Contents:   ") & IIf(String.IsNullOrEmpty(strCorruptResults) = True, TT("Empty"), strCorruptResults), TT("Corrupt Shelves"))
                ' Returns True although the shelf was deleted, so loading goes on. The shelf is
                ' neither added to collShelves nor locked.
                Return True
            End If
        End If

        ' Only shelves with complete data reach this point and get registered and locked.
        oCDAta.collShelves.AddReference(oShelf)
        'Locking for Update
        m_oParent.LockObject(bdoShelf, EPIPDCLIENTLib.EPLockMode.EP_PT_UPDATE, True)

        Return True
	End Function
	
	Private Function lLoadShelfLayoutData(ByRef sciShelf As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoShelf As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oShelf As CD_Shelf) As Boolean
		Dim iXpos As Integer
		Dim iYpos As Integer
		Dim GraphicData As ERGOPLANDOIMPLLib.IEPGraphicData
		Dim plGraphicCnt As Integer
		Dim tagGraphicInfo As ERGOPLANDOIMPLLib.tagEPGraphicInformation
		Dim sWarningMessage As String
        ' Static, so it keeps its value between calls on this instance. True means the warning is
        ' still shown.
        Static mLoadShelfLayoutDataDoNotShowThisAgain As Boolean = True
		
		lLoadShelfLayoutData = True
		
		oShelf.sSCI_OID = sciShelf.GetAttribute("OID")
		
		'Load Layout Data (Matrix, Position, etc)
		GraphicData = sciShelf
		' Exactly one graphic attribute set is expected. Any other count raises error 999.
		GraphicData.GetAllGraphicAttributesVB(1, plGraphicCnt, tagGraphicInfo)
		
		If plGraphicCnt <> 1 Then
			Err.Raise(999, "CE5_Load::lLoadStationLayoutData", gFPrint(TT("Error when reading layout attributes of shelf '%1'."), oShelf.sName))
		End If
		' Elements 12 to 14 of the matrix are taken as real X, Y, Z. Elements 0 to 8 are copied
		' into the transformation matrix further down.
		oShelf.oFatherMatRel.pGeometry.RealX = tagGraphicInfo.dblMatrix(12)
		oShelf.oFatherMatRel.pGeometry.RealY = tagGraphicInfo.dblMatrix(13)
		oShelf.oFatherMatRel.pGeometry.RealZ = tagGraphicInfo.dblMatrix(14)
		
		' Converted to internal layout coordinates before they are compared with the stored
		' position.
		iXpos = oShelf.oFatherMatRel.pGeometry.TransformRealXToInternal
		iYpos = oShelf.oFatherMatRel.pGeometry.TransformRealYToInternal
		'17.02.2009 V6R2010 - Moving or rotating shelves outside layout and check coordinates before writing it to V5 DB
		If (iXpos < 0) Then
            'To remove the check before writing we set the pos in method lWriteShelfLayoutData(ref bdoShelf as doprojectroot,ref oShelf as cd_shelf) to the shelf object after changing it in the layout
            iXpos = 0
            ' Y is reset together with X, even when only X was negative.
            iYpos = 0
			
			If mLoadShelfLayoutDataDoNotShowThisAgain = True Then
				' sWarningMessage starts as Nothing, so this yields just the formatted text.
				sWarningMessage = sWarningMessage & gFPrint(TT("The Shelf '%1' was rotated or moved in the Layout beyond the boundary." & "The new position will be adopted in ALB."), oShelf.sName)
				'Dialog box with message informing user
				dlgMsgBox.ShowDialog_Renamed(sWarningMessage, TT("Objects Moved in Layout."), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), TT("Ok"))
				
				'ALB-Configuration für CheckBoxe prüfen
				If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
					' From here on this instance no longer shows the warning.
					mLoadShelfLayoutDataDoNotShowThisAgain = False
				End If
			End If
			
		End If
		
		'17.02.2009 check coordinates
		If Math.Abs(iXpos - oShelf.oFatherMatRel.pGeometry.X) > 0.0001 Or Math.Abs(iYpos - oShelf.oFatherMatRel.pGeometry.Y) > 0.001 Then
			'Check whether the shelf has been moved by the user 09032013
			If oFeature.IsAdvMatPlan Then
				' With advanced material planning, a shelf stored at 0,0 inside the outside corner
				' keeps its computed position. Only other shelves adopt the layout position.
				If oShelf.oFatherMatRel.pGeometry.X <> 0 Or oShelf.oFatherMatRel.pGeometry.Y <> 0 Or oShelf.oFatherMatRel.bContainerIsInOC = False Then
					' Moved relations are collected only from version 200 on. Older versions still
					' get the new position below.
					If oCDAta.oCSettings.lVialeVersion >= VIALEVERSION200 Then 'Just don't change AutomaticlyCreated in earlier versions
                        oCDataMan.oCE5_Client.collMovedMatRelsInLayout.AddReference(oShelf.oFatherMatRel)
                    End If
					oShelf.oFatherMatRel.pGeometry.X = iXpos
					oShelf.oFatherMatRel.pGeometry.Y = iYpos
					' Marks the layout position as fixed, so it counts as placed by the user.
					oShelf.oFatherMatRel.bFixPos = True
				End If         
			Else
				If oCDAta.oCSettings.lVialeVersion >= VIALEVERSION200 Then 'Just don't change AutomaticlyCreated in earlier versions
                    oCDataMan.oCE5_Client.collMovedMatRelsInLayout.AddReference(oShelf.oFatherMatRel)
                End If
                oShelf.oFatherMatRel.pGeometry.X = iXpos
				oShelf.oFatherMatRel.pGeometry.Y = iYpos
				oShelf.oFatherMatRel.bFixPos = True
			End If
		End If
		
		With tagGraphicInfo
			' The nine orientation values are copied after the position check, whatever its
			' outcome.
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(0, .dblMatrix(0))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(1, .dblMatrix(1))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(2, .dblMatrix(2))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(3, .dblMatrix(3))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(4, .dblMatrix(4))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(5, .dblMatrix(5))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(6, .dblMatrix(6))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(7, .dblMatrix(7))
			oShelf.oFatherMatRel.pGeometry.SetTransformationMatrixValue(8, .dblMatrix(8))
		End With

        ' Always True. Failures leave only through Err.Raise.
        Return lLoadShelfLayoutData
    End Function
	
	''' <summary>
	''' Only acts with the PMS feature. Brings every station, including parallel ones, up to
	''' iNecessaryAmount workplaces.
	''' </summary>
	Private Sub CheckWorkplaceAmount(ByVal iNecessaryAmount As Integer)
		Dim oStation As CD_Station
		Dim oWorkAreaStation As CD_WorkArea
		Dim oWorkplace As CD_Workplace
		Dim sOID As String
		Dim iAmountOfWPsToBeCreated As Integer
        Dim i As Integer
		Dim eContAreaSide As enumSide
		Dim eLock As enumLockStatus
		Dim lPVLinkType As Integer
		Dim lPVLinkNo As Integer
		
        If oFeature.IsPMS = False Then
            'currently no dialog designed, therefore the same behaviour as in v4
        Else
            'check, if amount of necassary workplaces are existing. Default, no workplaces are existing and therefore an amount of necassary workplaces must be created
            For	Each oStation In oCDAta.oLine.collStations.IncludingParallelStations
                'Create workplaces for shelf
                If oStation.collWorkPlace.Count <> iNecessaryAmount Then
                    ' E.g. needed 3 and present 1 creates 2. Present 5 gives -2, so the loop does
                    ' not run and no workplace is removed.
                    iAmountOfWPsToBeCreated = iNecessaryAmount - oStation.collWorkPlace.Count
                    For i = 1 To iAmountOfWPsToBeCreated
                        eContAreaSide = enumSide.S_RIGHT
                        lPVLinkType = 1
                        ' False converts to 0 for this Integer.
                        lPVLinkNo = False
                        ' The temporary OID is passed to Init both as OID and as second
                        ' identifier.
                        sOID = oCDataMan.GetTempOID
                        eLock = enumLockStatus.SS_MANUALLYLOCKED
                        'Default WorkArea Worker
                        oWorkAreaStation = oCDAta.colAllowedWorkAreas.GetItemByPT(enumConfiguration.PT_WORKER).Clone
                        oWorkplace = New CD_Workplace
                        Call oWorkplace.Init(sOID, sOID, oStation, "", -1, -1)
                        Call oWorkplace.SetData(TT("Unassigned"), oWorkAreaStation, eLock, -1, -1, lPVLinkType, lPVLinkNo, eContAreaSide, True)
                        Call oStation.collWorkPlace.AddReference(oWorkplace)
                    Next i
                End If
            Next oStation
        End If
    End Sub

    ''' <summary>
    ''' Loads into an ALB Standard Process all data of a V5 Process
    ''' </summary>
    ''' <param name="bdoProcess">V5 Process Object</param>
    ''' <param name="oProcess">ALB Process object where data is stored</param>
    ''' <remarks></remarks>
    Friend Sub CreateStandardProcess(ByVal bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oProcess As CD_Process, ByVal lRelationPVNumber As Integer) Implements I_Load.CreateStandardProcess

        ' The attributes must be loaded before CreateTSA below.
        CreateProcessGetAttributes(oProcess, bdoProcess, enumProcessType.PT_STANDARD_PROCESS_TYPE)
        ' The process joins the graph of this variant, so the variant must be known by its number.
        oProcess.oProductVariant = oCDAta.GetProductVariantByNumber(lRelationPVNumber)
        'Move from function lLoadStandardProcess, else workerunit not set in loadprocessattributes function, checking problems in loadprocessuse derived by this
        oProcess.CreateTSA()
        oProcess.bIsStandardProcess = True
        'Save process in ALB collection
        oProcess.oProductVariant.collProcessGraph.AddReference(oProcess)

        'Insert in V_WORKPLACE list (in case it has workplaces, but this will happen later)
        Dim oCV_ScreenObj As CV_ScreenObject = New CV_ScreenObject
        ' In the workplace list view the screen object has no graph node.
        Dim oGraphNode As Lassalle.Flow.Node = Nothing
        oCV_ScreenObj.SetData(oGraphNode, -1, oProcess.sOID, oProcess, enumView.V_WORKPLACE, enumHint.H_NOTHING)
        oCV_WPList.ScreenObjects.Add(oCV_ScreenObj)
    End Sub

    ''' <summary>
    ''' Requests addtional product variants. The requirements for this method are: Call RequestDesignProcessesFromVisibleDesignStations(),
    ''' then pass m_colDesignStation to constructor of <see cref="V5C_LoadProduct"/>, then call <see cref="C_LoadProduct.LoadDesignHierachy"/>
    ''' </summary>
    ''' <returns>List of additional product variants. This list is empty if there are all known product variants. The returned list 
    ''' cannot be null (Not null on success)</returns>
    ''' <exception cref="Exception">Any inner exception </exception>
    Public Function GetAdditionalProductVariants() As List(Of CD_ProductVariant) Implements I_Load.GetAdditionalProductVariants
        Dim bdoProductVariants As Dictionary(Of String, ERGOPLANDOIMPLLib.DOProjectRoot)
        Dim ProductVariants As List(Of CD_ProductVariant)

        Try
            bdoProductVariants = m_LoadProductVariant.GetPossibleProductVariants

            ProductVariants = New List(Of CD_ProductVariant)
            For Each kvp As KeyValuePair(Of String, ERGOPLANDOIMPLLib.DOProjectRoot) In bdoProductVariants
                ' Known variants are skipped by key, so the list is empty when all variants are
                ' already loaded.
                If Not oCDAta.colProductVariant.IsItem(kvp.Key) Then
                    'Its a new Product Variant add it
                    ProductVariants.Add(m_LoadProductVariant.GetProductVariant(kvp.Value))
                End If
            Next
            Return ProductVariants

        Catch ex As ArgumentNullException
            Throw New Exception("Request of addional product variants failed.", ex)
        End Try

    End Function

    ''' <summary>
    ''' Check the Newly added containers in case they have a master Container
    ''' </summary>
    Private Function AddNewContainers(ByRef collNewlyAddedContainers As CD_MaterialRelationColl) As Boolean
        Dim oContainerArea As CD_ContainerArea
        Dim oStation As CD_Station
        Dim oMatRel As CD_MaterialRelation
        Dim oOtherSideContArea As CD_MaterialRelation
        Dim oOutsideCorner As CD_OutsideCorner
        Dim sAnswer As String
        Dim bNoDynamicDataAvailable As Boolean
        Dim oCont As CD_Container

        For Each oMatRel In collNewlyAddedContainers
            ' Per material area, a master is searched only in the container's own area.
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                If IsSomething(oMatRel.oContainerArea) = True Then
                    oContainerArea = oMatRel.oContainerArea
                    'Remove the container from the contiainerarea
                    oContainerArea.RemoveContainer(oMatRel.sOID)
                    'Check existence of same part and same process in other area
                    oOtherSideContArea = oContainerArea.collMatRelation.GetSameMatRelation(oMatRel)
                    If IsSomething(oOtherSideContArea) = True Then
                        'Add oMatrel in collDuplicates
                        oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        oMatRel.oOutsideCorner = Nothing
                        oMatRel.sMasterMatRelationOID = oOtherSideContArea.sOID
                        oMatRel.bContainerIsVisible = False
                        oMatRel.bContainerIsVisibleInOC = False
                        oMatRel.bIsMasterForMaterialPlanning = False
                        oMatRel.bUseMasterForMaterialPlanning = True
                    Else
                        'Assign the container to the all area OC instead of the CA
                        oMatRel.oOutsideCorner = oContainerArea.oOutsideCorner
                        oMatRel.oContainerArea = Nothing

                        oMatRel.bIsMasterForMaterialPlanning = True
                        oMatRel.bUseMasterForMaterialPlanning = False
                        oMatRel.sMasterMatRelationOID = Nothing
                        oMatRel.bContainerIsVisible = True
                        ' Positions are recalculated only after the corner was assigned, because
                        ' the container must already belong to it.
                        oMatRel.oOutsideCorner.CalcContainerPositions(False)
                    End If
                ElseIf IsSomething(oMatRel.oOutsideCorner) = True Then
                    'Check existence of same part and same process in same all area OC
                    oOtherSideContArea = oMatRel.oOutsideCorner.oContainerArea.collMatRelation.GetSameMatRelation(oMatRel)
                    If IsSomething(oOtherSideContArea) = True Then
                        'Add oMatrel in collDuplicates of the all area OC
                        oMatRel.oOutsideCorner.oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        'Remove from the all area OC
                        oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)
                        'Set all properties
                        oMatRel.oContainerArea = Nothing
                        oMatRel.sMasterMatRelationOID = oOtherSideContArea.sOID
                        oMatRel.bContainerIsVisible = False
                        oMatRel.bContainerIsVisibleInOC = False
                        oMatRel.bIsMasterForMaterialPlanning = False
                        oMatRel.bUseMasterForMaterialPlanning = True
                    Else
                        'Assign the container to the all area OC instead of the CA
                        oMatRel.oContainerArea = Nothing
                        oMatRel.bIsMasterForMaterialPlanning = True
                        oMatRel.bUseMasterForMaterialPlanning = False
                        oMatRel.sMasterMatRelationOID = Nothing
                        oMatRel.bContainerIsVisible = True
                        oMatRel.oOutsideCorner.CalcContainerPositions(False)
                    End If
                End If
            ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                If IsSomething(oMatRel.oContainerArea) = True Then
                    oContainerArea = oMatRel.oContainerArea
                    'Remove the container from the contiainerarea
                    oContainerArea.RemoveContainer(oMatRel.sOID)
                    'Check existence of same part and same process in other area
                    oOtherSideContArea = oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.GetSameMatRelation(oMatRel)
                    If IsSomething(oOtherSideContArea) = False Then
                        oOtherSideContArea = oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.GetSameMatRelation(oMatRel)
                    End If
                    If IsSomething(oOtherSideContArea) = True Then
                        'Add oMatrel in collDuplicates
                        oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        oMatRel.oOutsideCorner = Nothing
                        oMatRel.sMasterMatRelationOID = oOtherSideContArea.sOID
                        oMatRel.bContainerIsVisible = False
                        oMatRel.bContainerIsVisibleInOC = False
                        oMatRel.bIsMasterForMaterialPlanning = False
                        oMatRel.bUseMasterForMaterialPlanning = True
                    Else
                        'Assign the container to the all area OC instead of the CA
                        oMatRel.oOutsideCorner = oContainerArea.oOutsideCorner
                        oMatRel.oContainerArea = Nothing

                        oMatRel.bIsMasterForMaterialPlanning = True
                        oMatRel.bUseMasterForMaterialPlanning = False
                        oMatRel.sMasterMatRelationOID = Nothing
                        oMatRel.bContainerIsVisible = True
                        oMatRel.oOutsideCorner.CalcContainerPositions(False)
                    End If
                ElseIf IsSomething(oMatRel.oOutsideCorner) = True Then
                    ' Same left-then-right search, starting from the station of the corner's
                    ' container area.
                    oOtherSideContArea = oMatRel.oOutsideCorner.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.GetSameMatRelation(oMatRel)
                    If IsSomething(oOtherSideContArea) = False Then
                        oOtherSideContArea = oMatRel.oOutsideCorner.oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.GetSameMatRelation(oMatRel)
                    End If
                    If IsSomething(oOtherSideContArea) = True Then
                        'Add oMatrel in collDuplicates of the all area OC
                        oMatRel.oOutsideCorner.oContainerArea.collDupMatRelation.AddReference(oMatRel)
                        'Remove from the all area OC
                        oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID)
                        'Set all properties
                        oMatRel.oContainerArea = Nothing
                        oMatRel.sMasterMatRelationOID = oOtherSideContArea.sOID
                        oMatRel.bContainerIsVisible = False
                        oMatRel.bContainerIsVisibleInOC = False
                        oMatRel.bIsMasterForMaterialPlanning = False
                        oMatRel.bUseMasterForMaterialPlanning = True
                    Else
                        'Assign the container to the all area OC instead of the CA
                        oMatRel.oContainerArea = Nothing
                        oMatRel.bIsMasterForMaterialPlanning = True
                        oMatRel.bUseMasterForMaterialPlanning = False
                        oMatRel.sMasterMatRelationOID = Nothing
                        oMatRel.bContainerIsVisible = True
                        oMatRel.oOutsideCorner.CalcContainerPositions(False)
                    End If
                End If
            Else
                'There is no master available, thus the container remains in the Container Area or in the AreaOC.
                If oMatRel.oContainerArea Is Nothing = False Then
                    oMatRel.oOutsideCorner = oMatRel.oContainerArea.oOutsideCorner
                    oMatRel.oContainerArea = Nothing
                End If
                If oMatRel.oOutsideCorner Is Nothing = False Then
                    oMatRel.oOutsideCorner.CalcContainerPositions(False)
                    oMatRel.oContainerArea = Nothing
                End If
            End If
        Next
    End Function


End Class
