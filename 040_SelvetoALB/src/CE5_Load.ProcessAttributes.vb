' Reads a process's attributes from a project data object and copies them into a CD_ProcessData
' record, and places processes on the process graph. CreateProcessGetAttributes first resolves
' each logical attribute to its configured name. It queues the names with their data types in a
' CE5_AttributeColl and fetches them all in one gGetAttributes call. It then converts each value
' from the resulting name-keyed collection with a default. lSetUdfAttributes reuses that same
' collection and attribute configuration to format the user-defined values. SetProcessPosition
' follows a relation to a process OID and turns grid coordinates into graph coordinates.
Option Strict Off
Option Explicit On

Imports ERGOPLANDOIMPLLib
Imports Microsoft.VisualBasic.Compatibility


Partial Friend Class CE5_Load

	Public Function CreateProcessGetAttributes(ByRef oProcessData As CD_ProcessData, ByRef bdoProcess As DOProjectRoot, ByVal eProcessType As enumProcessType) As Boolean
		' Static locals keep their values across calls on the same instance, so the max-car
		' message box appears at most once and later calls still skip the max-car lookup.
		Static bNoMaxCarAttributeConfigured As Boolean = False
		Static bNoMaxCarAttributeWarningGiven As Boolean = False
		Dim bMaxCarSet As Boolean
		Dim oAttConfig As C_AttributeConfig
		Dim oAttConfigColl As C_AttributeConfigColl
		Dim oAttCollEx As CE5_AttributeColl
		Dim colTTValue As Collection
		Dim eAttType As enumConfiguration
		Dim oProcess As CD_Process

		Dim lLoadID As Short
		Dim iAttribute As Short
		Dim sATTName As String = ""
		Dim sATTNumber As String = ""
		Dim sATTValidTime As String = ""
		Dim sATTTime As String = ""
		Dim sATTCalcTime As String = ""
		Dim sATTCoderule As String = ""
		Dim sATTValueAdd As String = ""
		Dim sATTAuto As String = ""
		Dim sATTLocation As String = ""
		Dim sATTStatFrom As String = ""
		Dim sATTStatTo As String = ""
		Dim sATTCoderules As String = ""
		Dim sATTComment As String = ""
		Dim sAttWorkHeight As String = ""
		Dim sAttMaxCar As String = ""
		Dim sAttProductionLine30 As String = ""
		Dim iValidTime As Short
		Dim dTemp As Double
		Dim dValidTime As Double

		Const MODIFICATIONDATE As String = "modificationdate"

		On Error GoTo Exit_Function

		' Max-car is handled here only below version 210; at 210 or above, lSetUdfAttributes
		' handles the "maxcar" attribute instead.
		bMaxCarSet = oFeature.IsFeatureSet(enumFeature.F_MAXCAR) And oCDAta.oCSettings.lVialeVersion < 210
		' The result stays True unless the error handler at the end is reached.
		CreateProcessGetAttributes = True

		oAttConfigColl = New C_AttributeConfigColl

		' lLoadID records the current stage and goes into the error report: 1 is name lookup,
		' 2/21/22 build the request list, 3/31 fetch and read values, 7 reads the modification
		' date.
		lLoadID = 1
		With oConfig
			' Only the TSA type resolves names from the TSA configuration; every other type uses
			' the process configuration.
			If eProcessType <> enumProcessType.PT_TSA_TYPE Then
				eAttType = enumConfiguration.PT_PROCESS
			Else
				eAttType = enumConfiguration.PT_TSA
			End If

			' The attribute configuration list always comes from the process configuration,
			' whatever eAttType is.
			oAttConfigColl = .GetPTAttributes(enumConfiguration.PT_PROCESS)

			' The resolved names below are the keys under which colTTValue returns the values
			' later on.
			sATTName = .GetAttName(eAttType, "name", "name")
			sATTNumber = .GetAttName(eAttType, "nameshort", "nameshort")
			sATTValidTime = .GetAttName(eAttType, "validtime", "validtime")
			sATTTime = .GetAttName(eAttType, "time", "time")
			sATTCalcTime = .GetAttName(eAttType, "calctime", "calctime")
			sATTCoderule = .GetAttName(eAttType, "coderulefrequency", "coderulefrequency")
			sATTValueAdd = .GetAttName(eAttType, "valueaddingpercentage", "valueaddingpercentage")
			sATTAuto = .GetAttName(eAttType, "attribute_viale_1", "attribute_viale_1")
			sATTLocation = .GetAttName(eAttType, "carbodyposition", "carbodyposition")
			sATTStatFrom = .GetAttName(eAttType, "stationlinkagefrom", "stationlinkagefrom")
			sATTStatTo = .GetAttName(eAttType, "stationlinkageto", "stationlinkageto")
			sATTCoderules = .GetAttName(eAttType, "coderulestring", "coderulestring")
			sATTComment = .GetAttName(eAttType, "attribute_14", "attribute_14")
			sAttWorkHeight = .GetAttName(eAttType, "workheight", "workheight")

			If bMaxCarSet Then
				sAttMaxCar = .GetAttName(eAttType, "maxcar", "maxcar")
			End If
			' Add ProductionLine configured in the Index; CR_A40093
			If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
				sAttProductionLine30 = .GetAttName(eAttType, "productionline", "productionline")
			End If
		End With

		lLoadID = 2
		oAttCollEx = New CE5_AttributeColl
		lLoadID = 21
		' The collection is 1-based. User-defined attributes are queued first so their values come
		' back in the same fetch that lSetUdfAttributes later reads.
		For iAttribute = 1 To oAttConfigColl.Count
			oAttConfig = oAttConfigColl.Item(iAttribute)

			' only Udf attributes
			If oAttConfig.bUserDefined Then
				oAttCollEx.Add(oAttConfig.sIntern, oAttConfig.eDataType, "")
			End If
		Next iAttribute

		lLoadID = 22
		oAttCollEx.Add("OID", enumDataType.TYPE_STRING, "")
		oAttCollEx.Add(sATTName, enumDataType.TYPE_STRING, "")
		oAttCollEx.Add(sATTNumber, enumDataType.TYPE_STRING, "")
		oAttCollEx.Add(sATTValidTime, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTTime, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTCalcTime, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTCoderule, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTValueAdd, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTAuto, enumDataType.TYPE_BOOL, "")
		oAttCollEx.Add(sATTLocation, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTStatFrom, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTStatTo, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sATTCoderules, enumDataType.TYPE_STRING, "")
		' These fixed-name attributes are requested only when their feature is set. The reads
		' further down test the same features, so the lookups always match the requests.
		If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
			oAttCollEx.Add("orgid_1", enumDataType.TYPE_STRING, "")
			oAttCollEx.Add("attribute_23", enumDataType.TYPE_STRING, "")
		End If
		If oFeature.IsFeatureSet(enumFeature.F_SHOW_PROC_NR_AND_AP_NAME) Then
			oAttCollEx.Add("attribute_41", enumDataType.TYPE_STRING, "")
		End If
		If bMaxCarSet Then
			' An empty name means no max-car attribute is configured. Nothing is requested, and
			' the flag set below makes the reader assign bMaxCar = True instead of looking the
			' value up.
			If Len(sAttMaxCar) > 0 Then
				oAttCollEx.Add(sAttMaxCar, enumDataType.TYPE_BOOL, True)
			Else
				' there is no attribute configured for maxcar
				' that's OK: all processes used for max car
				If Not bNoMaxCarAttributeWarningGiven Then
					MsgBox(TT("For the attribute 'Max. Car' no attribute is configured in the balancing configuration.") & vbCrLf & TT("All processes will be used when displaying the maximum car.") & vbCrLf & vbCrLf & TT("If you want to define the processes by your own which processes are used for the display of the maximum car, you have to configure an according attribute in the plantype of the process."), MsgBoxStyle.Information, TT("No attribute defined for max. car."))
					bNoMaxCarAttributeConfigured = True
					bNoMaxCarAttributeWarningGiven = True
				End If
			End If
		End If

		oAttCollEx.Add(sATTComment, enumDataType.TYPE_NUMBER, "")
		oAttCollEx.Add(sAttWorkHeight, enumDataType.TYPE_NUMBER, "")
		If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
			oAttCollEx.Add(sAttProductionLine30, enumDataType.TYPE_NUMBER, "")
		End If

		' The modification date is requested as an object with Nothing as its default, so it is
		' not converted to a number or a string.
		oAttCollEx.Add(MODIFICATIONDATE, enumDataType.TYPE_OBJECT, Nothing)

		lLoadID = 3
		' One fetch returns every queued attribute in a Collection keyed by the names above; each
		' later Item call uses one of those names.
		colTTValue = oAttCollEx.gGetAttributes(bdoProcess)
		lLoadID = 31

		' Validtime picks the time mode below. Time and calctime are both read up front, but only
		' the one that matches the mode is used.
		iValidTime = GetAttribFromVar(colTTValue.Item(sATTValidTime), 0, enumDataType.TYPE_NUMBER)
		dTemp = GetAttribFromVar(colTTValue.Item(sATTTime), 0, enumDataType.TYPE_NUMBER)
		dValidTime = GetAttribFromVar(colTTValue.Item(sATTCalcTime), 0, enumDataType.TYPE_NUMBER)

		With oProcessData
			' Both OID fields get the same value here.
			.sOID = colTTValue.Item("OID")
			.sOIDReal = colTTValue.Item("OID")

			If oFeature.IsFeatureSet(enumFeature.F_SHOW_PROC_NR_AND_AP_NAME) Then
				.sNrPrefix = colTTValue.Item("attribute_41")
				.sNrMain = colTTValue.Item(sATTNumber)
				.sName = colTTValue.Item(sATTName)
			Else
				.sNrPrefix = ""
				.sNrMain = colTTValue.Item(sATTNumber)
				.sName = colTTValue.Item(sATTName)
			End If
			.dCodeweight = GetAttribFromVar(colTTValue.Item(sATTCoderule), 0, enumDataType.TYPE_NUMBER)
			' Value-adding percentage defaults to 100 when no value is stored; the other numeric
			' fields default to 0.
			.dValueAdding = GetAttribFromVar(colTTValue.Item(sATTValueAdd), 100, enumDataType.TYPE_NUMBER)
			' The stored value goes through CSng and then CBool, so any nonzero number becomes
			' True.
			.bAuto = CBool(CSng(GetAttribFromVar(colTTValue.Item(sATTAuto), False, enumDataType.TYPE_BOOL)))
			.oWorkArea = oCDAta.WPCCreateWorkAreaFromNumber(GetAttribFromVar(colTTValue.Item(sATTLocation), 0, enumDataType.TYPE_NUMBER))
			.lStatFrom = CInt(GetAttribFromVar(colTTValue.Item(sATTStatFrom), 0, enumDataType.TYPE_NUMBER))
			.lStatTo = CInt(GetAttribFromVar(colTTValue.Item(sATTStatTo), 0, enumDataType.TYPE_NUMBER))
			.sCoderule = GetAttribFromVar(colTTValue.Item(sATTCoderules), 0, enumDataType.TYPE_STRING)

			If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
				.sAUnaming = GetAttribFromVar(colTTValue.Item("orgid_1"), "", enumDataType.TYPE_STRING)
				.sSequencenumberFAKT = GetAttribFromVar(colTTValue.Item("attribute_23"), "", enumDataType.TYPE_STRING)
			End If

			' 2002-05-02 - with feature maxcar --> maxcar only configurable in process, not in taskgroup/production line
			'              --> is configured, then check if set
			'              --> is not configured, set mc to true
			If bMaxCarSet And Not bNoMaxCarAttributeConfigured Then
				.bMaxCar = GetAttribFromVar(colTTValue.Item(sAttMaxCar), True, enumDataType.TYPE_BOOL)
			Else
				.bMaxCar = True
			End If
			If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
				.sProductionline = GetAttribFromVar(colTTValue.Item(sAttProductionLine30), "", enumDataType.TYPE_STRING)
			End If
			' 2002-07-24 round workh to 5 digits., otherwise attr. value inconsistencies occur
			.dWorkHeight = Math.Round(CDbl(GetAttribFromVar(colTTValue.Item(sAttWorkHeight), 0, enumDataType.TYPE_NUMBER)), 5)

			' Times are divided by 60. A validtime of 0 with time 90 gives dEstimatedMaxTime 1.5;
			' a validtime of 1 uses calctime the same way. Any other value marks the time
			' undefined and clears dMaxTime.
			Select Case iValidTime
				' geschaetzt
				Case 0
					.eValidTime = enumValidTimeType.VTT_ESTIMATED
					.dEstimatedMaxTime = dTemp / 60
					' Gemessen
				Case 1
					.eValidTime = enumValidTimeType.VTT_CALCULATED
					.dCalculatedMaxTime = dValidTime / 60
					' undefiniert
				Case Else
					' also reset maxtime
					.eValidTime = enumValidTimeType.VTT_UNDEFINED
					.dMaxTime = 0
			End Select

			lLoadID = 7
			.dtModificationDate = GetAttribFromVar(colTTValue.Item(MODIFICATIONDATE), Nothing, enumDataType.TYPE_OBJECT)

			' Only the standard process type skips copying user-defined and searchable attributes
			' into collProcessAttributes.
			If eProcessType <> enumProcessType.PT_STANDARD_PROCESS_TYPE Then
				' all other types
				lSetUdfAttributes(oProcessData, colTTValue, oAttConfigColl)
			End If
		End With

		' For this type, oProcessData must really be a CD_Process. Otherwise the CType cast throws
		' and control goes to the error handler, which returns False.
		If eProcessType = enumProcessType.PT_PROCESS_TYPE Then
			oProcess = CType(oProcessData, CD_Process)
			oProcess.DetermineColor()
			' The side value is read under the name resolved from "attribute_14" and converted as
			' a number.
			oProcess.oContainerBunch.eSide = GetAttribFromVar(colTTValue.Item(sATTComment), 0, enumDataType.TYPE_NUMBER)

			CreateProcess_LoadCoderuleFromProducts(oProcess, bdoProcess)
		End If
	Exit_Function:
		' Any runtime error jumps here. The report includes the stage and the process number and
		' name, and the function then returns False.
		If Err.Number Then
			gReportError(gFPrint("CE5_Load::CreateProcessGetAttributes, %1", lLoadID), Err.Number, Err.Description & " | " & oProcessData.sNR & " | " & oProcessData.sName, False, 16, "")
			CreateProcessGetAttributes = False
		End If
	End Function


	''' <summary>
	''' Adds one entry to collProcessAttributes for each user-defined or searchable attribute, in
	''' configuration order, with its value turned into display text.
	''' </summary>
	Private Sub lSetUdfAttributes(ByRef oProcessData As CD_ProcessData, ByRef colTemValue As Collection, ByRef colProcessAttributes As C_AttributeConfigColl)

		Dim bMaxCarSet As Boolean
		Dim dValue As Double
		Dim iLoadID As Short
		Dim oAttConfig As C_AttributeConfig
		Dim sTemp As String
		Dim sValue As String


		On Error GoTo Exit_lSetUdfAttributes


		' This is the inverse of the version test in CreateProcessGetAttributes: here "maxcar" is
		' treated specially only from version 210 on.
		bMaxCarSet = oFeature.IsFeatureSet(enumFeature.F_MAXCAR) And oCDAta.oCSettings.lVialeVersion >= 210

		For iLoadID = 1 To colProcessAttributes.Count
			oAttConfig = colProcessAttributes.Item(iLoadID)
			If oAttConfig.bUserDefined Or oAttConfig.bCanBeSearched Then
				If bMaxCarSet And (oAttConfig.sIntern = "maxcar") Then
					' viale/sim.viale maxcar true/false
					' should not be displayed in watch attributes
					oProcessData.collProcessAttributes.Add(oAttConfig, "", "")
				Else
					' bestimmung des attr. werts / zahlt
					' The value is keyed by the name CreateProcessGetAttributes read it under: the
					' configured name, or the internal name where none is configured.
					sTemp = colTemValue.Item(oConfig.GetAttName(enumConfiguration.PT_PROCESS, oAttConfig.sIntern, oAttConfig.sIntern))
					' Float values are first scaled and then formatted. Example: a stored "2.5"
					' with output factor 60 and iDigits 2 gives 150 and the text "150.00". An
					' empty value is treated as 0, and factors of 0.001 or less in size are
					' ignored.
					If oAttConfig.eDataType = enumDataType.TYPE_FLOAT Then
						If Len(sTemp) = 0 Then
							sTemp = "0"
						End If
						dValue = GetAttribFromVar(sTemp, sTemp, oAttConfig.eDataType)
						'attention outputfactor
						If System.Math.Abs(oAttConfig.dOutputFac) > 0.001 Then
							dValue = dValue * oAttConfig.dOutputFac
						End If
						' iDigits of -1 or less means no fixed number of decimals, so an empty
						' format pattern is used.
						If oAttConfig.iDigits > -1 Then
							sValue = VB6.Format(dValue, "0." & New String("0"c, CInt(oAttConfig.iDigits)))
						Else
							sValue = VB6.Format(dValue, "")
						End If
					Else
						' For value-list attributes, the stored key is replaced by the list item's
						' display value. A key that is not in the list keeps the raw value.
						If oAttConfig.bHasValueList Then
							sValue = GetAttribFromVar(sTemp, sTemp, oAttConfig.eDataType)
							If oAttConfig.bHasValueList Then
								If oAttConfig.collListItems.IsItem(sValue) Then
									sValue = oAttConfig.collListItems.Item(sValue).sValue
								End If
							End If
						Else
							sValue = GetAttribFromVar(sTemp, sTemp, oAttConfig.eDataType)
						End If
					End If
					oProcessData.collProcessAttributes.Add(oAttConfig, sValue, "")

				End If
			End If
		Next iLoadID

Exit_lSetUdfAttributes:
		If Err.Number Then
			gReportError(gFPrint("CE5_Load::lSetUdfAttributes"), Err.Number, Err.Description & " | " & oProcessData.sNR & " | " & oProcessData.sName, False, 16, "")
		End If
	End Sub


	''' <summary>
	''' Follows subcompitem → relationobject2 → OID to find the process. If the same process exists
	''' in other product variants, it switches to the copy for oPV's sequence number.
	''' </summary>
	Private Function SetProcessPosition(ByRef oSVI As DOProjectRoot, ByRef pAbs As typeLPoint, ByRef oPV As CD_ProductVariant, ByRef actCDData As CD_Data) As Boolean

		Dim bdoSV As DOProjectRoot
		Dim bdoRelation As DOProjectRoot
		Dim lLoadID As Short
		Dim oProcess As CD_Process
		Dim sValue As String

		SetProcessPosition = True

		On Error GoTo Exit_Function

		lLoadID = 1
		bdoSV = oSVI.GetAttribute("subcompitem")
		lLoadID = 2
		bdoRelation = bdoSV.GetAttribute("relationobject2")

		lLoadID = 3
		sValue = GetAttrib(bdoRelation, "OID", Nothing, enumDataType.TYPE_STRING)
		lLoadID = 4

		oProcess = actCDData.GetObjFromOID(sValue)


		If IsSomething(oProcess) Then
			If actCDData.IsSameProcInOtherProductVariants(oProcess.sOID, oPV) Then
				oProcess = actCDData.GetSameProcess(oProcess.sOID, oPV.lSequenceNumber)
			End If
		End If

		' When no process is found, the function stops in debug and returns True without setting
		' any position.
		If oProcess Is Nothing Then
			' shouldn't happen!
			gDebugStop("")
			Exit Function
		End If

		lLoadID = 5
		' Grid units are scaled to graph coordinates. Example: posx 3, pAbs.X 2, raster 20 and
		' offset 10 give (3+2)*20+10 = 110.
		oProcess.pProcessGraphPosition.X = (GetAttrib(oSVI, "posx", 0, enumDataType.TYPE_NUMBER) + pAbs.X) * oCV_ProcGraph.GetRaster().X + oCV_ProcGraph.GetOffset.X

		lLoadID = 6
		oProcess.pProcessGraphPosition.Y = (GetAttrib(oSVI, "posy", 0, enumDataType.TYPE_NUMBER) + pAbs.Y) * oCV_ProcGraph.GetRaster().Y + oCV_ProcGraph.GetOffset.Y

Exit_Function:
		' Errors are reported with the stage number, and the function then returns False.
		If Err.Number Then
			gReportError(gFPrint("CE5_Client::SetProcessPosition, Step %1", lLoadID), Err.Number, Err.Description, False, 16, "")
			SetProcessPosition = False
		End If
	End Function


	Private Function lLoadImplementLinkProcessToTSA(ByVal bdoProcess As DOProjectRoot, ByVal oProcess As CD_Process) As Boolean

		Dim enumE As IEPEnumBaseDataObject
		Dim bdoRelation As DOProjectRoot
		Dim sConfig As String

		sConfig = oConfig.GetPTType(enumConfiguration.PT_PROC_IMPLEMENTS_PROC, "proc_implements_proc") & "_reverse"

		Throw New Exception("Not implemented yet.")
	End Function

End Class
