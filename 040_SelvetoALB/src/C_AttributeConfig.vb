''' <summary>
''' Holds one attribute's configuration, filled by a single SetData call and then read through
''' read-only properties. For list and enum attributes, BuildAttributeValueList builds a collection
''' that maps each value to its translated display name, and GetValueFromList queries that
''' collection. Until the build runs, the collection is Nothing and bHasValueList is False. The
''' build also replaces the configured data type with TYPE_STRING, so SetData should come first and
''' the build afterwards.
''' </summary>
Friend Class C_AttributeConfig

	Private m_sIntern As String
	Private m_sConfig As String
	Private m_sUIName As String
	Private m_bIsUserDefined As Boolean = False
	Private m_bShowInDialog As Boolean
	Private m_bCanBeSearched As Boolean = False
	Private m_ePage As enumPageMode = enumPageMode.PG_GENERAL
	Private m_eDataType As enumDataType = enumDataType.TYPE_STRING
	Private m_iRow As Short
	Private m_idigits As Short
	Private m_dOutputFac As Double
	Private m_eAlign As enumAlignment


	''' <summary>
	''' Stays Nothing until BuildAttributeValueList meets attribute type 1 or 5; its keys are
	''' attribute values and its string values are translated names.
	''' </summary>
	Private m_oCollValues As C_Collection


	''' <summary>
	''' Overwrites every configured field in one step and leaves the value list untouched; iDigits
	''' and dOutputFac are passed ByRef but are only read.
	''' </summary>
	Public Sub SetData(ByVal sIntern As String, ByVal sConfig As String, ByVal sUIName As String, ByVal bUserDefined As Boolean, ByVal bShowInDialog As Boolean, ByRef iDigits As Short, ByVal ePage As enumPageMode, ByRef dOutputFac As Double, ByVal eDataType As enumDataType, ByVal bCanBeSearched As Boolean, ByVal eAlign As enumAlignment, ByVal iRow As Short)
		m_sIntern = sIntern
		m_sConfig = sConfig
		m_sUIName = sUIName
		m_bIsUserDefined = bUserDefined
		m_bShowInDialog = bShowInDialog
		m_idigits = iDigits
		m_ePage = ePage
		m_dOutputFac = dOutputFac
		m_eDataType = eDataType
		m_bCanBeSearched = bCanBeSearched
		m_eAlign = eAlign
		m_iRow = iRow

	End Sub

	''' <summary>
	''' Delegates to C_Collection.GetStrVal, so an unknown key comes back unchanged; bHasValueList
	''' must be True first, because the collection is otherwise Nothing.
	''' </summary>
	Public Function GetValueFromList(ByRef sKey As String) As String
		GetValueFromList = m_oCollValues.GetStrVal(sKey)
	End Function

	Friend ReadOnly Property bHasValueList() As Boolean
		Get
			Dim bRet As Boolean
			bRet = True
			If m_oCollValues Is Nothing Then
				bRet = False
			End If

			bHasValueList = bRet
		End Get
	End Property

	Friend ReadOnly Property iDigits() As Short
		Get
			iDigits = m_idigits
		End Get
	End Property

	''' <summary>
	''' Returns the page enum widened to Short.
	''' </summary>
	Friend ReadOnly Property ePage() As Short
		Get
			ePage = m_ePage
		End Get
	End Property

	Friend ReadOnly Property dOutputFac() As Double
		Get
			dOutputFac = m_dOutputFac
		End Get
	End Property

	Friend ReadOnly Property sIntern() As String
		Get
			sIntern = m_sIntern
		End Get
	End Property

	Friend ReadOnly Property eDataType() As enumDataType
		Get
			eDataType = m_eDataType
		End Get
	End Property

	Friend ReadOnly Property sConfig() As String
		Get
			sConfig = m_sConfig
		End Get
	End Property

	Friend ReadOnly Property sUIName() As String
		Get
			sUIName = m_sUIName
		End Get
	End Property

	Friend ReadOnly Property iRow() As Short
		Get
			iRow = m_iRow
		End Get
	End Property

	Friend ReadOnly Property eAlign() As enumAlignment
		Get
			eAlign = m_eAlign
		End Get
	End Property

	Public ReadOnly Property bShowInDialog() As Boolean
		Get
			bShowInDialog = m_bShowInDialog
		End Get
	End Property

	Public ReadOnly Property bUserDefined() As Boolean
		Get
			bUserDefined = m_bIsUserDefined
		End Get
	End Property

	Public ReadOnly Property bCanBeSearched() As Boolean
		Get
			bCanBeSearched = m_bCanBeSearched
		End Get
	End Property

	Public ReadOnly Property collListItems() As C_Collection
		Get
			collListItems = m_oCollValues
		End Get
	End Property


	''' <summary>
	''' oIEPType is ByRef: when the caller passes Nothing, the type found through the project's plan
	''' types is written back to the caller's variable.
	''' </summary>
	Public Sub BuildAttributeValueList(ByRef oIEPType As EPIPDCLIENTLib.IEPType)
		On Error GoTo ErrorHandler
		Dim oCFactory As ERGOPLANDOIMPLLib.EPConfigFactory
		Dim sNameOfDefaultPT As String
		Dim iAttrType As Short
		Dim pAttrType As EPIPDCLIENTLib.IEPAttributeTypeEnum
		Dim pAttrValue As EPIPDCLIENTLib.IEPAttributeType
		Dim pEnumChildren As EPIPDCLIENTLib.IEnumBaseDataObject
		Dim sValue As String
		Dim bHasOnlyNumericValues As Boolean
		Dim pAttr As EPIPDCLIENTLib.IEPAttribute
		Dim sTmp As String
		Dim oDefaultPlanType As ERGOPLANDOIMPLLib.DOProjectRoot

		'Collection´s die Attributwerte
		If oIEPType Is Nothing Then
			'Attribute der Planungsart herauslesen:
			'Hole Planungsartnamen des Default-PT:

			oCFactory = oCDataMan.oCE5_Client.GetConfigFactory()

			' Reads the project's plan type set and walks its "ergoplantype" children. The search
			' ends at the first child that matches the configured process value on the configured
			' process attribute and whose configtypename yields a type from the factory.
			oDefaultPlanType = oCDataMan.oCE5_Client.oBDO_Project.GetAttribute("ergoplantypeset")
			pEnumChildren = oDefaultPlanType.GetChildren("ergoplantype")

			If Not pEnumChildren Is Nothing Then
				Dim test As ERGOPLANDOIMPLLib.DOProjectRoot
				Dim sConfigTypeName As String

				test = pEnumChildren.GetSingleNext()
				Do While Not test Is Nothing
					If test.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_PROCESS, "")) = oConfig.GetPTValue(enumConfiguration.PT_PROCESS, "") Then
						sConfigTypeName = CStr(test.GetAttribute("configtypename"))
						oIEPType = oCFactory.GetType(sConfigTypeName, sNameOfDefaultPT)
						If Not oIEPType Is Nothing Then
							Exit Do
						End If
					End If
					test = pEnumChildren.GetSingleNext()
				Loop
			End If

		End If

		' calculate list from IEPType
		If Not oIEPType Is Nothing Then
			pAttr = oIEPType.GetAttribute(sIntern)
			If Not pAttr Is Nothing Then
				pAttrType = pAttr.GetAttributeTypeEnum()
			End If

			If Not pAttrType Is Nothing Then
				' Property 1 of the attribute is read as its type code; only codes 1 and 5 build a
				' list, and any other code keeps a list built by an earlier call.
				iAttrType = CShort(pAttr.GetProperty(1))

				'Werte nur für Listen (1) und Enums (5) auslesen
				If iAttrType = 1 Or iAttrType = 5 Then
					'Hier besser mit Collection-Objekt arbeiten
					m_oCollValues = New C_Collection

					' The collection has just been replaced by an empty one, so values from a
					' previous build are dropped; values are read until GetSingleNext returns
					' Nothing.
					pAttrValue = pAttrType.GetSingleNext()
					Do While Not pAttrValue Is Nothing
						sTmp = TT(CStr(pAttrValue.Get("name")))
						sValue = CStr(pAttrValue.Get("value"))
						' Hidden values get no entry at all.
						If Not CBool(pAttrValue.Get("ishidden")) Then

							'Eindeutige Daten (Keine doppelten Einträge erlauben)
							If Not m_oCollValues.IsItem(sValue) Then
								' Entries are keyed by value, so when two entries share a value
								' only the first display name is kept; Collection keys ignore
								' case, so "A" and "a" count as one value.
								m_oCollValues.AddStrVal(sValue, sTmp)
							End If

							If Not IsNumeric(sTmp) Then
								bHasOnlyNumericValues = True
							End If
						End If
						pAttrValue = pAttrType.GetSingleNext()
					Loop

					' Runs only after a list has been built, and replaces whatever data type
					' SetData stored.
					m_eDataType = enumDataType.TYPE_STRING 'Critic, Changed from COLLECTION
				End If
			End If
		End If

' This label is also reached on the normal path, so Err.Number decides whether to report; after an
' error the list may be only partly filled.
ErrorHandler:
		If Err.Number <> 0 Then
			gReportError("BulidAttributeValueList", Err.Number, Err.Description, False, 16, "")
		End If

	End Sub

End Class
