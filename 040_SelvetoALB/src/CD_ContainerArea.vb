' Models one side of a station's material area, holding the material relations placed along the
' station length, a list of duplicate relations, two start positions for free placement, a lock
' length reserved at the end and an optional outside corner. Clone builds the area for a copied
' station, but it does not copy relations. It looks up their counterparts by OID in the line's
' data and re-points them to the copy, then clones shelves, locked areas and the corner.
' GetlocatedLength and GetRemainingLength measure used and free length from each relation's X plus
' total length. CalcPosition sizes the area to its station and places it by side.
#Region "Imports"
Imports Selveto.ALB.EPBDataModel
#End Region

Partial Friend Class CD_ContainerArea
	Implements _CDDataObject

#Region "Declarations - Enums - ..."
	Private Const m_rLevel As Single = 3
	Private mvarsOID As String
	Private mvarsOIDReal As String
	Private m_sSCI_OID As String
	Private m_sName As String
	Private m_sNummer As String
	Private m_oStation As CD_Station
	Private m_bDirty As Boolean
	''' <summary>
	''' Decides the Y placement in CalcPosition and whether the outside corner is named LEFT or
	''' RIGHT.
	''' </summary>
	Private m_eSide As modMain.enumSide
	Public pGeometry As C_GeometryEx
	''' <summary>
	''' Length kept free at the end of the station; GetRemainingLength subtracts it from the
	''' trailing gap.
	''' </summary>
	Private m_dLockLength As Integer
	''' <summary>
	''' GetStartPosition uses the larger of this and the fixed start as the point where free length
	''' begins.
	''' </summary>
	Private m_lStartFloatingPosition As Integer
	Private m_lStartFixPosition As Integer
	Private m_collMatRelation As CD_MaterialRelationColl
	''' <summary>
	''' Only cloned, and only used for outside corners, when oFeature.IsAdvMatPlan is set.
	''' </summary>
	Private m_collDupMatRelation As CD_MaterialRelationColl
	Private m_bNeedsRecalcOfPositions As Boolean
	Private m_oOutsidecorner As CD_OutsideCorner
	Private m_NodeInitialPosition As modS_HelperFunctions.typeLPoint
	Private m_RotatePB As Boolean
#End Region

#Region "Collections"
	''' <summary>
	''' The line's material relations must already be cloned into oParent.oLine.oCDataInLine,
	''' because each relation here is found there by sOID. A relation that is not found hits
	''' gDebugStop and is skipped.
	''' </summary>
	Friend Function Clone(ByRef oParent As CD_Station) As CD_ContainerArea
		Dim Result As New CD_ContainerArea
		Dim oMat As CD_MaterialRelation
		Dim oCloneMat As CD_MaterialRelation

		'Clone des ContainerAreas

		Result.SetData(oParent, m_eSide, m_sName, m_sNummer, mvarsOID, mvarsOIDReal, m_dLockLength, True)
		Result.SetDirty(m_bDirty)
		Result.sSCI_OID = m_sSCI_OID
		Result.pGeometry = pGeometry.Clone(Result)
		Result.lStartFloatingPosition = m_lStartFloatingPosition
		Result.lStartFixPosition = m_lStartFixPosition
		Result.oRotatePBinMA = m_RotatePB
		Result.bNeedsRecalcOfPositions = m_bNeedsRecalcOfPositions

		'Collectionen von Materialrelation clonen
		'And Containerbunch ist the Balancingobject
		For Each oMat In m_collMatRelation
			' A container relation is attached only if its workplace station's sequence number is
			' at or below this station's. For example, with this station at 5, a container from
			' station 3 is attached and one from station 7 is skipped. Relations that are not
			' containers only print a debug line.
			If oMat.bIsContainer Then
				If Not oMat.oContainerBunch.oProcess.oWorkplace Is Nothing Then
					'nur container, die CA2 oder davor sind duerfen dazugenommen werden
					If oMat.oContainerBunch.oProcess.oWorkplace.oStation.GetSequenceNumber() <= oStation.GetSequenceNumber Then
						oCloneMat = oParent.oLine.oCDataInLine.GetObjFromOID(oMat.sOID)
						If IsSomething(oCloneMat) Then
							'Container auch in die Collection des neunen clonestations pflanzen
							If oFeature.IsAdvMatPlan Then
								oCloneMat.SetContainerAreaNew(Result, True)
							Else
								oCloneMat.SetContainerArea(Result, True)
							End If
						Else
							gDebugStop("Ooops, Object not found!!")
						End If
					End If
				End If
			Else
				Debug.Print("Error in CD_CashBegin")
			End If
		Next

		'clone CollDupMatrelationen
		If oFeature.IsAdvMatPlan Then
			For Each oMat In m_collDupMatRelation
				If oMat.bIsContainer Then
					If Not oMat.oContainerBunch.oProcess.oWorkplace Is Nothing Then
						'only materials from ca2 or before are added
						If oMat.oContainerBunch.oProcess.oWorkplace.oStation.GetSequenceNumber() <= oStation.GetSequenceNumber Then
							oCloneMat = oParent.oLine.oCDataInLine.GetObjFromOID(oMat.sOID)
							If IsSomething(oCloneMat) Then
								Result.collDupMatRelation.AddReferenceAtEnd(oCloneMat, 1)
							Else
								gDebugStop("Ooops, Invisible Object not found!!")
							End If
						End If
					End If
				Else
					Debug.Print("Error in CD_CashBegin")
				End If
			Next
		End If

		'werden die Workplaces/ProcessWorkplaces nochmals durchgeczeht
		'Fehler muesste noch ausgebaut werden; temporaer hinzugefuegt;
		'fehler trete in items mit sequential bunching auf.
		'durch doppelbearbeitung von einzelnen Workplace
		For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
			For Each oRel As CD_RelPWList In oWorkplace.colRelRWList
				For Each oPW As CDR_ProcessWorkplace In oRel.colProcessWorkplace
					For Each oMat In oPW.oProcess.oContainerBunch.collMaterialRelation
						If Not oMat.oContainerArea Is Nothing Then
							If oMat.oContainerArea.oStation.GetSequenceNumber() < oStation.GetSequenceNumber() Then
								oCloneMat = oParent.oLine.oCDataInLine.GetObjFromOID(oMat.sOID)
								If IsSomething(oCloneMat) Then
									Dim oOtherStation As CD_Station = oParent.oLine.collStations.GetObjFromOID(oMat.oContainerArea.oStation.sOID)
									oCloneMat.SetContainerArea(oOtherStation.oContainerArea(oMat.eSide), True)
								Else
									gDebugStop("Ooops, Object not found!!")
								End If
							End If
						End If
					Next
				Next
			Next
		Next

		'Collectionen von Materialrelation clonen
		'And Shelf has to be located on the same container area where the real shelf is
		For Each oMat In m_collMatRelation
			' Shelves and locked areas are cloned after the container pass and are bound to Result
			' through CloneShelf and CloneLockedArea.
			If oMat.bIsShelf Then oCloneMat = oMat.CloneShelf(Result)
		Next

		'Collectionen von Materialrelation clonen
		'And locked areas ony have a material which makes no sense
		For Each oMat In m_collMatRelation
			If oMat.bIsLockedArea Then oCloneMat = oMat.CloneLockedArea(Result)
		Next

		' Without IsAdvMatPlan the clone keeps no outside corner.
		If oFeature.IsAdvMatPlan Then
			Result.oOutsideCorner = oOutsideCorner.Clone(Result)
		End If

		Return Result
	End Function

	Friend ReadOnly Property collMatRelation() As CD_MaterialRelationColl
		Get
			collMatRelation = m_collMatRelation
		End Get
	End Property

	Friend ReadOnly Property collDupMatRelation() As CD_MaterialRelationColl
		Get
			collDupMatRelation = m_collDupMatRelation
		End Get
	End Property

	''' <summary>
	''' Builds a new collection on each read, in relation order, from locked-area relations that
	''' have a locked area object.
	''' </summary>
	Friend ReadOnly Property collLockedAreas() As CD_LockedAreaColl
		Get
			Dim Result As New CD_LockedAreaColl
			Dim o As CD_MaterialRelation

			For Each o In m_collMatRelation
				If o.bIsLockedArea And IsSomething(o.oLockedArea) Then
					Result.AddReference(o.oLockedArea)
				End If
			Next

			collLockedAreas = Result
		End Get
	End Property

#End Region

#Region "Properties incl. Datamanagement"
	Friend Property sSCI_OID() As String
		Get
			sSCI_OID = m_sSCI_OID
		End Get
		Set(ByVal Value As String)
			m_sSCI_OID = Value
		End Set
	End Property

	Friend Property sName() As String
		Get
			sName = m_sName
		End Get
		Set(ByVal Value As String)
			m_sName = Value
		End Set
	End Property

	Public ReadOnly Property oStation() As CD_Station
		Get
			oStation = m_oStation
		End Get
	End Property


	Public Property oRotatePBinMA() As Boolean
		Get
			oRotatePBinMA = m_RotatePB
		End Get
		Set(Value As Boolean)
			m_RotatePB = Value
		End Set
	End Property

	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = m_rLevel
		End Get
	End Property

	Friend Property eSide() As modMain.enumSide
		Get
			eSide = m_eSide
		End Get
		Set(ByVal Value As modMain.enumSide)
			m_eSide = Value
		End Set
	End Property

	Friend Property lStartFixPosition() As Integer
		Get
			lStartFixPosition = m_lStartFixPosition
		End Get
		Set(ByVal Value As Integer)
			' A negative value is clamped to 0 and gDebugStop is raised.
			If Value >= 0 Then
				m_lStartFixPosition = Value
			Else
				m_lStartFixPosition = 0
				Dim s As String = "sollte eigentlich nicht vorkommen!!"
				gDebugStop(s)
			End If
		End Set
	End Property

	Friend Property lStartFloatingPosition() As Integer
		Get
			lStartFloatingPosition = m_lStartFloatingPosition
		End Get
		Set(ByVal Value As Integer)
			' A negative value is still stored unchanged, and only gDebugStop is raised.
			If Value >= 0 Then
				m_lStartFloatingPosition = Value
			Else
				m_lStartFloatingPosition = Value
				Dim s As String = "sollte eigentlich nicht vorkommen!!"
				gDebugStop(s)
			End If
		End Set
	End Property

	Public Property dLockLength() As Integer
		Get
			dLockLength = m_dLockLength
		End Get
		Set(ByVal Value As Integer)
			' The station's view update is submitted only when the value actually changes.
			If m_dLockLength <> Value Then
				m_dLockLength = Value
				Call oCViewController.Submit(oStation, enumHint.H_UPDATE)
			End If
		End Set
	End Property

	Public Property bNeedsRecalcOfPositions() As Boolean
		Get
			bNeedsRecalcOfPositions = m_bNeedsRecalcOfPositions
		End Get
		Set(ByVal Value As Boolean)
			m_bNeedsRecalcOfPositions = Value
		End Set
	End Property
#End Region

#Region "Public Functions"
	''' <summary>
	''' Returns the end X (X + total length) of one relation. For a process, the last matching
	''' non-shelf relation in collection order wins. For a relation, its own end is returned. With
	''' no argument, the last non-shelf entry is used, or 0 if there is none. Example: X=200 and
	''' length 150 give 350. Runtime errors are swallowed, reported through gDebugStop and cleared,
	''' and the call-stack entry is always removed.
	''' </summary>
	Public Function GetlocatedLength(Optional ByRef oObject As Object = Nothing) As Double
		oCCallStack.Add("GetAllocatedLength")
		On Error Resume Next
		Dim oMat1 As CD_MaterialRelation = Nothing
		Dim oMat As CD_MaterialRelation
		Dim dLength As Double
		Dim i As Integer
		Dim oCA As CD_ContainerArea
		Dim colMatRels As New CD_MaterialRelationColl
		Dim colDuplicateMat As New CD_MaterialRelationColl

		If IsSomething(oObject) Then
			If TypeOf oObject Is CD_Process Then
				Dim oProcess As CD_Process = CType(oObject, CD_Process)
				For Each oMat In collMatRelation
					If oMat.oContainerBunch.oProcess Is oProcess And Not oMat.bIsInShelf Then
						dLength = oMat.pGeometry.X + oMat.GetTotalLength
					End If
				Next
			ElseIf TypeOf oObject Is CD_MaterialRelation Then
				oMat1 = CType(oObject, CD_MaterialRelation)
				dLength = oMat1.pGeometry.X + oMat1.GetTotalLength
			Else
				MsgBox("this case should not happen, CD_Matterialrelation::GetAllocatedLength")
			End If
		Else
			If collMatRelation.Count > 0 Then
				For i = collMatRelation.Count To 1 Step -1
					If Not collMatRelation.Item(i).bIsInShelf Then
						oMat1 = collMatRelation.Item(i)
						Exit For
					End If
				Next 'i
				If oMat1 Is Nothing Then  ' x++ trefferfall in zusammenhangsarbeit 20090115
					dLength = 0
				Else
					dLength = oMat1.pGeometry.X + oMat1.GetTotalLength
				End If
			Else
				dLength = 0
			End If
		End If

		If Err.Number Then
			Dim s As String = ""
			gDebugStop(s)
			Err.Clear()
		End If

		oCA = Nothing
		oCCallStack.RemoveLast()

		Return dLength

	End Function

	''' <summary>
	''' Walks non-shelf relations in collection order, measuring each gap from the previous end,
	''' starting at GetStartPosition. oObject is skipped, so its gap merges with the next one. The
	''' trailing gap is station length minus the last end minus the lock length, floored at 0.
	''' Example: start 0, relations at X=100 (length 50) and X=300 (length 100), station 1000, lock
	''' 100. The gaps are 100, 150 and 500, so the sum is 750 and the max is 500. Interior gaps are
	''' not floored.
	''' </summary>
	Public Function GetRemainingLength(Optional ByRef bSumAllRemainingLength As Boolean = False, Optional ByRef oObject As CD_MaterialRelation = Nothing) As Double
		Dim oMat As CD_MaterialRelation = Nothing
		Dim dLength As Double
		Dim dMaxAvailableLength As Double = 0
		Dim dMaxLength As Double = -1
		Dim i As Int16

		Dim lStartPosition As Integer = GetStartPosition()

		If collMatRelation.Count > 0 Then
			For i = 1 To collMatRelation.Count
				If Not collMatRelation.Item(i).bIsInShelf Then
					If IsSomething(oObject) Then
						If collMatRelation.Item(i).sOID <> CType(oObject, CD_MaterialRelation).sOID Then
							dLength = collMatRelation.Item(i).pGeometry.X - lStartPosition
							lStartPosition = collMatRelation.Item(i).pGeometry.X + collMatRelation.Item(i).GetTotalLength
							dMaxAvailableLength = dMaxAvailableLength + dLength
							If dLength > dMaxLength Then
								dMaxLength = dLength
							End If
						End If
					Else
						dLength = collMatRelation.Item(i).pGeometry.X - lStartPosition
						lStartPosition = collMatRelation.Item(i).pGeometry.X + collMatRelation.Item(i).GetTotalLength
						dMaxAvailableLength = dMaxAvailableLength + dLength
						If dLength > dMaxLength Then
							dMaxLength = dLength
						End If
					End If
				End If
			Next i

			' The trailing gap is taken from the last non-shelf entry even when that entry is
			' oObject.
			For i = collMatRelation.Count To 1 Step -1
				If Not collMatRelation.Item(i).bIsInShelf Then
					oMat = collMatRelation.Item(i)
					Exit For
				End If
			Next
			If IsSomething(oMat) Then
				dLength = (m_oStation.pGeometry.Length - (oMat.pGeometry.X + oMat.GetTotalLength)) - m_dLockLength
			Else
				dLength = (m_oStation.pGeometry.Length - m_dLockLength)
			End If
			If dLength < 0 Then dLength = 0
			dMaxAvailableLength = dMaxAvailableLength + dLength
			If dLength > dMaxLength Then
				dMaxLength = dLength
			End If
			If bSumAllRemainingLength Then
				Return dMaxAvailableLength
			Else
				Return dMaxLength
			End If
		Else
			' With no relations the start position is not subtracted, only the lock length.
			Return m_oStation.pGeometry.Length - m_dLockLength
		End If


	End Function

	Public Function sOID() As String
		sOID = mvarsOID
	End Function

	Public Function sOIDReal() As String
		sOIDReal = mvarsOIDReal
	End Function

	Public Sub SetOIDReal(ByRef sNewOIDReal As String)
		mvarsOIDReal = sNewOIDReal
	End Sub

	Public Function CalcPosition() As Boolean
		Dim bReturn As Boolean = True
		' In VB this reads (Width = Default) = False, so the area is marked dirty during SS_LOAD
		' only when its width is about to change.
		If oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_LOAD And pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth = False Then
			SetDirty(True)
		End If
		pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
		pGeometry.Length = oStation.pGeometry.Length

		Select Case eSide

			Case enumSide.S_LEFT
				pGeometry.X = 0
				pGeometry.Y = 0

			Case enumSide.S_RIGHT
				pGeometry.X = 0
				' The right side sits against the far edge. For example, station width 3000 and
				' area width 800 give Y=2200.
				pGeometry.Y = oStation.pGeometry.Width - pGeometry.Width

			Case Else
				' Width and length are already set when an unknown side is reported here.
				MsgBox("error in calcposition of mat area: object not initialised")
				bReturn = False
		End Select
		Return bReturn
	End Function

	Public Function CalcOutsideCornerPosition() As Boolean
		' Every side other than S_LEFT gets the RIGHT corner name. The corner's OID is this area's
		' OID plus "_OTCORNER", and m_oOutsidecorner must already exist.
		If Me.eSide = enumSide.S_LEFT Then
			m_oOutsidecorner.SetData(Me, "LEFT_OT_CORNER", Me.sOID & "_OTCORNER", False)
		Else
			m_oOutsidecorner.SetData(Me, "RIGHT_OT_CORNER", Me.sOID & "_OTCORNER", False)
		End If
		m_oOutsidecorner.CalcPosition()
	End Function

	Public Property oOutsideCorner() As CD_OutsideCorner
		Get
			oOutsideCorner = m_oOutsidecorner
		End Get
		Set(ByVal value As CD_OutsideCorner)
			m_oOutsidecorner = value
		End Set
	End Property

	Public Function GetContainerQuantity() As Integer
		Dim oMat As CD_MaterialRelation
		Dim i As Integer = 0
		Dim oTempProc As CD_Process
		Dim oTempWorkplace As CD_Workplace
		Dim oTempProWp As CDR_ProcessWorkplace

		' Counts every relation, including shelves and locked areas.
		i = Me.collMatRelation.Count

		Return i
	End Function

#End Region

#Region "Private functions"
	Public Function GetStartPosition() As Integer
		' On a tie the floating value is returned, which equals the fixed one.
		If m_lStartFixPosition > m_lStartFloatingPosition Then
			Return m_lStartFixPosition
		Else
			Return m_lStartFloatingPosition
		End If
	End Function

	Public Function GetOIDWithStationSequenceNumber() As String
		Dim builder As New System.Text.StringBuilder()
		' AppendLine adds a line break after each part. For example, sequence 7 and OID "A1"
		' produce "007", "@" and "A1" on three lines.
		builder.AppendLine(Me.oStation.GetSequenceNumber.ToString("000"))
		builder.AppendLine("@")
		builder.Append(Me.sOID)

		Return builder.ToString
	End Function

#End Region


End Class
