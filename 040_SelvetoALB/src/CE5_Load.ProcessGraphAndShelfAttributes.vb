Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib

Partial Friend Class CE5_Load
	Implements I_Load
	
#Region "Process functions"
	''' <summary>
	''' Checks recursively (if group) if process block of group already exists. If not it is created
	''' </summary>
	''' <param name="oEnumObjListe"> Object list of processes or groups</param>
	''' <param name="dX">x coordinate</param>
	''' <param name="dY">y coordinate</param>
	''' <param name="oPV">Productvariant object</param>
	''' <param name="actCDData">Platform or equipment</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function lLoadProcessGraphGroup(ByRef oEnumObjListe As IEnumBaseDataObject, ByVal dX As Double, ByVal dY As Double, ByRef oPV As CD_ProductVariant, ByRef actCDData As CD_Data) As Boolean
		' ******************************************************************
		' Description: checks recursively (if group) if process block of group already exists. If not it is created
		' Parameters: oEnumObjListe: object list of processes or groups
		'             oPV: productvariant object
		'             actCDData: platform or equipment
		' ******************************************************************
		Dim bdoProcess As DOProjectRoot
		Dim oEnumObjSubprocesses As IEnumBaseDataObject
		Dim oEnumObjSubGroup As IEnumBaseDataObject
		Dim sTableName As String
		Dim typePr As typeLPoint
		
		' True unless placing a process fails. This function has no error handler, so runtime
		' errors propagate to the caller's handler.
		lLoadProcessGraphGroup = True
		bdoProcess = oEnumObjListe.GetSingleNext
		Do Until bdoProcess Is Nothing
			
			' get permanent processes (not resources)
			oEnumObjSubprocesses = bdoProcess.GetChildren("subcompviewitem")
			
			' Positions are relative to the enclosing group, so offsets add up through nesting:
			' posx 10 inside a group at absolute x 50 gives 60. CInt rounds the sum to an integer.
			typePr.X = CInt(bdoProcess.GetAttribute("posx") + dX)
			typePr.Y = CInt(bdoProcess.GetAttribute("posy") + dY)
			
			If oEnumObjSubprocesses IsNot Nothing Then
				Dim bdoSubProcess As DOProjectRoot
				bdoSubProcess = oEnumObjSubprocesses.GetSingleNext
				Do Until bdoSubProcess Is Nothing
					sTableName = bdoSubProcess.GetTableName
					Select Case sTableName
						' Group entries are skipped here because the recursive call on the
						' "subcompview" children places their content.
						Case "subcompviewitemlistprocess" ' groups are handled later
						Case "subcompviewitemitempro"
							If Not SetProcessPosition(bdoSubProcess, typePr, oPV, actCDData) Then
								GoTo ErrExit
							End If
					End Select
					bdoSubProcess = oEnumObjSubprocesses.GetSingleNext
				Loop 
			End If
			
			oEnumObjSubGroup = bdoProcess.GetChildren("subcompview")
			
			If oEnumObjSubGroup IsNot Nothing Then
				' Passes the accumulated absolute position so child items are offset from this
				' group, not from the graph origin.
				If Not lLoadProcessGraphGroup(oEnumObjSubGroup, CDbl(typePr.X), CDbl(typePr.Y), oPV, actCDData) Then GoTo ErrExit
			End If
			
			bdoProcess = oEnumObjListe.GetSingleNext
		Loop 
		
		Exit Function
		
ErrExit: 
		lLoadProcessGraphGroup = False
	End Function
	
	''' <summary>
	''' This function reads the process graph of the structure tree and creates corresponding ALB process items
	''' </summary>
	''' <param name="oPV">Productvariant object</param>
	''' <param name="actCDData">Platform or equipment</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function lLoadProcessGraphItems(ByRef oPV As CD_ProductVariant, ByRef actCDData As CD_Data) As Boolean
		' ******************************************************************
		' Description: this function reads the process graph of the structure
		'              tree and creates corresponding ALB process items
		' Parameters: oPV: productvariant object
		' ******************************************************************
		Dim bdoProcPlan As DOProjectRoot
		' The state value is appended to the error report to show which step failed.
		Dim lErrorHandlerState As Short = 1
		
		On Error GoTo ErrExit
		
		bdoProcPlan = m_oParent.oQueryMachine.GetObjectById(oPV.sOIDProcPlan)
		
        lErrorHandlerState = 10
        Dim bdoProcGraph As DOProjectRoot = bdoProcPlan.GetAttribute("graph bom")
        Dim oEnumObjListe As IEnumBaseDataObject = bdoProcGraph.GetChildren("subcompviewitem")
		
		If Not oEnumObjListe Is Nothing Then
			Dim bdoProcess As DOProjectRoot
			bdoProcess = oEnumObjListe.GetSingleNext
			
			Dim typePr As typeLPoint
			typePr.X = 0
			typePr.Y = 0
			
			Do Until bdoProcess Is Nothing
				
				Select Case bdoProcess.GetTableName
					' get permanent processes (not resources)
					Case "subcompviewitemlistprocess"
					' groups are handled later
					Case "subcompviewitemitempro"
						' At the top level the result of SetProcessPosition is not checked, unlike
						' inside groups.
						SetProcessPosition(bdoProcess, typePr, oPV, actCDData)
				End Select
				
				bdoProcess = oEnumObjListe.GetSingleNext
			Loop 
			
		End If
		
		lErrorHandlerState = 40
        Dim oEnumObjSubGroup As IEnumBaseDataObject = bdoProcGraph.GetChildren("subcompview")
		
		If Not oEnumObjSubGroup Is Nothing Then
			' A failing group jumps to ErrExit with no runtime error set, so nothing is reported
			' and the function returns False.
			If Not lLoadProcessGraphGroup(oEnumObjSubGroup, 0, 0, oPV, actCDData) Then GoTo ErrExit
		End If
		
		lErrorHandlerState = 50
		' Reference comparison: relations are loaded only when actCDData is the same object as
		' oCDAta.
		If oCDAta Is actCDData Then
			' Returns False without reporting an error.
			If Not LoadProcessRelations(actCDData, oPV) Then Return False
		End If
		lErrorHandlerState = 110
		
		Return True
		
		
ErrExit: 
		' Any nonzero error number is treated as True. The function returns its default False
		' after reporting.
		If Err.Number Then _
			gReportError("CE5_Load::lLoadProcessGraphItems " & lErrorHandlerState, Err.Number, Err.Description)
	End Function
	
	''' <summary>
	''' Check if it is already existing in the equipment or reference process. Checks only processes inside a group.
	''' </summary>
	''' <param name="oDataObject">Platform or equipment</param>
	''' <param name="oPV">Productvariant object</param>
	''' <param name="oProc">Process object</param>
	''' <param name="bProcHasSameProc">True if process has same process in a different productvariant</param>
	''' <param name="oProcPV">Productvariant object of process</param>
	''' <remarks></remarks>
	Private Sub lProcHasSameProc(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant, ByRef oProc As CD_Process, ByRef bProcHasSameProc As Boolean, Optional ByRef oProcPV As CD_ProductVariant = Nothing)
		' ******************************************************************
		' Description: check if it is already existing in the equipment or
		'              reference process. Checks only processes inside a
		'              group.
		' Parameters: oDataObject: active platform or equipment
		'             oPV: active product variant object
		'             oProc: process to check
		' Returns: bProcHasSameProc - true, if process has same process in
		'                             different productvariant
		' ******************************************************************
		Dim oSameProc As CD_Process
		' "And" does not short-circuit, so both sides are evaluated even when HasSameProcess
		' returns False.
		If oProc.HasSameProcess(oProcPV) And CBool(oProc.oProductVariant.lSequenceNumber <> oPV.lSequenceNumber) Then
            oSameProc = oDataObject.GetSameProcess(oProc.sOID, oPV.lSequenceNumber)
            If IsSomething(oSameProc) Then
				' oProc is ByRef, so the caller continues with the process of the other variant
				' that has the same OID.
				oProc = oSameProc
				bProcHasSameProc = True
			End If
		End If
	End Sub
#End Region
	
	''' <summary>
	''' Function returns true if desired attribute mapping is done
	''' </summary>
	''' <param name="bdoShelf">Shelf object</param>
	''' <param name="oShelf">Shelf</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function lLoadShelfAttributes(ByRef bdoShelf As DOProjectRoot, ByRef oShelf As CD_Shelf) As Boolean
		' ******************************************************************
		' Description: function returns true if desired attribute
		'              mapping is done
		' Parameters: bdoShelf: shelfobject
		'             oShelf: shelf object
		' Returns: Function returns true if desired attribute mapping is done
		' ******************************************************************
		On Error GoTo ErrExit
		' task 4869
		Dim lErrorHandlerState As Integer = 1
		Dim i As Integer
		Dim oAttributesColl As CE5_AttributeColl
		Dim oValueColl As Collection
		Dim dHeight, dProtrude, dAngle As Double
		
		' task 5094
		Dim asShelflevelHeights(5) As String
		Dim asShelflevelAngle(5) As String
		Dim asShelflevelProtrude(5) As String
		
		
		
		Dim sShelfNameCatalog As String
		Dim sShelfShortCatalog As String
		Dim sShelfLevelCatalog As String
		Dim sCatalogWidth As String
		Dim sCatalogHeight As String
		Dim sCatalogInnerLength As String
		Dim sCatalogFloorHeight As String
		Dim sLevelCount As String
		Dim sShelfIsDefault As String
		
		With oConfig
			sShelfNameCatalog = .GetAttName(enumConfiguration.PT_SHELF, "name", "name")
			sShelfShortCatalog = .GetAttName(enumConfiguration.PT_SHELF, "nameshort", "nameshort")
			sShelfLevelCatalog = .GetAttName(enumConfiguration.PT_SHELF, "length", "length")
			sCatalogWidth = .GetAttName(enumConfiguration.PT_SHELF, "width", "width")
			sCatalogHeight = .GetAttName(enumConfiguration.PT_SHELF, "height", "height")
			sCatalogInnerLength = .GetAttName(enumConfiguration.PT_SHELF, "innerlength", "innerlength")
			sCatalogFloorHeight = .GetAttName(enumConfiguration.PT_SHELF, "floorheight", "floorheight")
			' task 5094
			If oFeature.IsFeatureSet(enumFeature.F_SHELFLEVEL_ATTRIBUTES) Then
				' Loop runs 1 to 6 to build the attribute names but fills array slots 0 to 5; the
				' arrays declared with (5) hold exactly six entries.
				For i = 1 To 6
					asShelflevelHeights(i - 1) = .GetAttName(enumConfiguration.PT_SHELF, "shelflevelheight" & i, "shelflevelheight" & i)
					asShelflevelAngle(i - 1) = .GetAttName(enumConfiguration.PT_SHELF, "shelflevelangle" & i, "shelflevelangle" & i)
					asShelflevelProtrude(i - 1) = .GetAttName(enumConfiguration.PT_SHELF, "shelflevelprotrude" & i, "shelflevelprotrude" & i)
				Next i
			End If
			sLevelCount = .GetAttName(enumConfiguration.PT_SHELF, "numberoflevels", "numberoflevels")
			sShelfIsDefault = .GetAttName(enumConfiguration.PT_SHELF, "isdefaultshelf", "isdefaultshelf")
		End With
		' object attributes
		oAttributesColl = New CE5_AttributeColl
		' OID is read once but passed twice to SetData, for the first two arguments.
		oAttributesColl.Add("OID", enumDataType.TYPE_STRING, "")
		oAttributesColl.Add(sShelfNameCatalog, enumDataType.TYPE_STRING, "")
		oAttributesColl.Add(sShelfShortCatalog, enumDataType.TYPE_STRING, "")
		' object attributes
		oAttributesColl.Add(sShelfLevelCatalog, enumDataType.TYPE_NUMBER, 0)
		oAttributesColl.Add(sCatalogWidth, enumDataType.TYPE_NUMBER, 0)
		oAttributesColl.Add(sCatalogHeight, enumDataType.TYPE_NUMBER, 0)
		oAttributesColl.Add(sCatalogInnerLength, enumDataType.TYPE_NUMBER, 0)
		oAttributesColl.Add(sCatalogFloorHeight, enumDataType.TYPE_NUMBER, 0)
		If oFeature.IsFeatureSet(enumFeature.F_SHELFLEVEL_ATTRIBUTES) Then
			For i = 0 To 5
				oAttributesColl.Add(asShelflevelHeights(i), enumDataType.TYPE_NUMBER, 0)
				oAttributesColl.Add(asShelflevelAngle(i), enumDataType.TYPE_NUMBER, 0)
				oAttributesColl.Add(asShelflevelProtrude(i), enumDataType.TYPE_NUMBER, 0)
			Next 
		End If
		' A missing level count defaults to 1. Zero or negative values are rejected further down.
		oAttributesColl.Add(sLevelCount, enumDataType.TYPE_NUMBER, 1)
		oAttributesColl.Add(sShelfIsDefault, enumDataType.TYPE_BOOL, False)
		
		lErrorHandlerState = 2
		
		' Errors at this state come from the attribute mapping and are reported as a configuration
		' problem.
		oValueColl = oAttributesColl.gGetAttributes(bdoShelf)
		
		' class data attributes
		lErrorHandlerState = 3
		' Width and height are each passed twice to SetData.
		oShelf.SetData(
			GetAttribFromVar(oValueColl.Item("OID"), "", enumDataType.TYPE_STRING),
			GetAttribFromVar(oValueColl.Item("OID"), "", enumDataType.TYPE_STRING),
			GetAttribFromVar(oValueColl.Item(sShelfNameCatalog), "", enumDataType.TYPE_STRING),
			GetAttribFromVar(oValueColl.Item(sShelfShortCatalog), "", enumDataType.TYPE_STRING),
			GetAttribFromVar(oValueColl.Item(sLevelCount), 1, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sShelfIsDefault), 1, enumDataType.TYPE_BOOL),
			GetAttribFromVar(oValueColl.Item(sShelfLevelCatalog), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogWidth), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogHeight), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogInnerLength), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogWidth), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogHeight), 0, enumDataType.TYPE_NUMBER),
			GetAttribFromVar(oValueColl.Item(sCatalogFloorHeight), 0, enumDataType.TYPE_NUMBER),
			"",
			""
		)
		
		' task 5062
		lErrorHandlerState = 4
		
		' A shelf with no levels is rejected with a message box and returns False, so the caller
		' does not get it.
		If oShelf.lNumberOfLevels <= 0 Then
			MsgBox(gFPrint(TT("The number of shelf levels of shelf '%1' is smaller or equal 0."), oShelf.sName) & vbNewLine & _
				   TT("The shelf will not be available in ALB!") & vbNewLine & _
				   TT("Please check the shelf properties in the shelf library in Process Engineer."), MsgBoxStyle.Exclamation, Nothing)
			Return False
		End If
		
		lErrorHandlerState = 5
		' task 4869
		' task 5094
		If oFeature.IsFeatureSet(enumFeature.F_SHELFLEVEL_ATTRIBUTES) Then
			For i = 0 To oShelf.lShelfLevelsCount - 1
				' Only six level attribute names are mapped, so levels above the sixth keep
				' whatever data they already had.
				If i < 6 Then
					dHeight = CType(GetAttribFromVar(oValueColl.Item(asShelflevelHeights(i)), 0, enumDataType.TYPE_NUMBER), Double)
					' The catalogue angle is stored with its sign reversed, e.g. 15 in the
					' catalogue becomes -15 on the level.
					dAngle = -1 * CType(GetAttribFromVar(oValueColl.Item(asShelflevelAngle(i)), 0, enumDataType.TYPE_NUMBER), Double)
					dProtrude = CType(GetAttribFromVar(oValueColl.Item(asShelflevelProtrude(i)), 0, enumDataType.TYPE_NUMBER), Double)
					' task 6749
					oShelf.GetShelfLevelByIndex(i + 1).SetData(dHeight, dProtrude, dAngle)
				End If
			Next 
            
            ' This date check runs only when the shelf level attribute feature is set.
            Dim dtModification As Date = CDate(bdoShelf.GetAttribute("modificationdate"))
            Dim dtCalculated As Date = CDate(oCDAta.oCSettings.oBalancing.vModificationDate)
            ' ToOADate values are in days, so 1.1574074074074073E-03 is 100 seconds (100 / 86400).
            ' A shelf counts as changed only when its catalogue modification date is more than
            ' about 100 seconds newer than the stored balancing date. Rounding to 5 decimals
            ' (about 0.86 s) keeps tiny date differences from counting.
            If Math.Round(dtModification.ToOADate() - dtCalculated.ToOADate(), 5) > 1.1574074074074073E-03 Then
                ' The collection is created lazily on first use and stays Nothing until a changed
                ' shelf is found.
                If Not IsSomething(m_ShelfsToRearrange) Then m_ShelfsToRearrange = New CD_ShelfColl
                ' Keyed by shelf OID so a shelf used in several places is queued only once.
                If Not m_ShelfsToRearrange.IsItem(oShelf.sOID) Then
                    m_ShelfsToRearrange.AddReference(oShelf)
                End If
            End If
		End If
		
		lErrorHandlerState = 6
		
		Return True
		
ErrExit: 
		If Err.Number Then
			If lErrorHandlerState = 2 Then
				Dim sMsg As String = TT("The attribute mapping for shelves is not correct. Please edit the ALB configuration.")
				gReportError(gFPrint("CE5_Load::lLoadShelfAttributes, %1", lErrorHandlerState), Err.Number, sMsg)
			Else
				gReportError(gFPrint("CE5_Load::lLoadShelfAttributes, %1", lErrorHandlerState), Err.Number, Err.Description)
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Create the shelf items
	''' </summary>
	''' <param name="bdoContainerArea">ECS product Container area</param>
	''' <param name="oContainerArea">Containerarea</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function lLoadShelvesForContainerArea(ByRef bdoContainerArea As DOProjectRoot, ByRef oContainerArea As CD_ContainerArea) As Boolean
		
		Dim bSuccess As Boolean
        Dim oNodesEnum As IEPEnumBaseDataObject =  _
        bdoContainerArea.GetChildren("nodes")
		
		If Not oNodesEnum Is Nothing Then
			Dim bdoAreaFeature As DOProjectRoot
			bdoAreaFeature = oNodesEnum.GetSingleNext
			Do While IsSomethingBDO(bdoAreaFeature)
				Dim bdoShelf As DOProjectRoot
				bdoShelf = bdoAreaFeature.GetAttribute("relationobject2")
				If gIsTypeOk(bdoShelf, enumConfiguration.PT_SHELF, False) Then
                    ' Returns True regardless of the individual shelf creation results.
                    bSuccess = lCreateShelf(bdoAreaFeature, bdoShelf, oContainerArea.oStation, oContainerArea)
				End If
				bdoAreaFeature = oNodesEnum.GetSingleNext
			Loop 
			
		End If
		
		Return True
	End Function
	
	Private Function LoadShelvesForOldALBVersion() As Boolean
		
		Dim bSuccess As Boolean = True
		Dim bdoAreaFeature As DOProjectRoot
		Dim oNodesEnum As IEnumBaseDataObject
		Dim oStation As CD_Station
		
		' Only project versions below 200 get shelves created per station. The stations are read
		' from the line.
		If oCDAta.oCSettings.lVialeVersion < 200 Then
			For	Each oStation In oCDAta.oLine.collStations
				
				Dim bdoStation As DOProjectRoot = m_oParent.oQueryMachine.GetObjectById(oStation.sOIDReal)
				oNodesEnum = bdoStation.GetAllChildren("nodes")
				
				If Not (oNodesEnum Is Nothing) Then
					Dim bdoShelf As DOProjectRoot
					bdoAreaFeature = oNodesEnum.GetSingleNext
					Dim iIndex As Integer = 0
					While IsSomethingBDO(bdoAreaFeature)
						bdoShelf = bdoAreaFeature.GetAttribute("relationobject2")
						If gIsTypeOk(bdoShelf, enumConfiguration.PT_SHELF, False) Then
                            ' No container area is passed; these shelves belong to the station
                            ' only.
                            lCreateShelf(bdoAreaFeature, bdoShelf, oStation, Nothing)
						End If
						bdoAreaFeature = oNodesEnum.GetSingleNext
                    End While
				End If
			Next oStation
		End If
		
		' bSuccess is set only at initialisation, so this returns True.
		Return bSuccess
	End Function
	
End Class
