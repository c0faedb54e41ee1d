' Writes stations and their work content into pcs for the PMS variant. It stores the cycle time, a
' zero-padded short name, and the plan type for new child stations, which it reads from the master
' station. SaveStationWorkContent drives the work-content pass. It first indexes the first worker
' of each unlocked workplace by OID, for both the backup line and the current line. It then
' creates or re-links the node relations for the current workplaces. Deletions and renames follow
' only outside save-as mode and only when the backup and current lines share an OID. Each
' workplace keeps the OID of its node relation in NodeIdForWU, and the later delete steps read it
' back from the backup line.
Option Strict On
Option Explicit On

Imports ERGOPLANDOIMPLLib

Imports Selveto.ALB.CE5Constants
Imports Selveto.ALB.SerializableEntities
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' This class saves the strations into pcs in case of PMS version.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' Oct 03, 2013 	created
''' </history>
Friend Class CE5_SaveStations_PMS
	Inherits CE5_SaveStations


	''' <summary>
	''' Three-digit zero-padded format, so sequence number 7 gives "007" and 1234 stays "1234"
	''' because D3 pads but never truncates.
	''' </summary>
	Private Shared ReadOnly sFormatStr4StationSequenceNum As String = New String(CType("{0:D3}", Char()))
	''' <summary>
	''' Same three-digit format, used for the workplace position written into internalbalancingdata;
	''' position 2 gives "002".
	''' </summary>
	Private Shared ReadOnly sFormatStr4InterBalDataForNodesRel As String = New String(CType("{0:D3}", Char()))

	Public Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
		MyBase.New(client, save, tsaSave)
	End Sub

	Friend Overrides Sub CreateWorkersForAllWorkplaces()

		'In PMS, the workers are not created on the first station automatically.
		'They are changed to complete or temp ones later in another function.
	End Sub

	''' <summary>
	''' The active model's cycle time is multiplied by 60 and written as a Double, so 1.5 becomes
	''' 90.
	''' </summary>
	Protected Overrides Sub SaveStationCycleTime(ByVal bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal sCycletime As String, ByVal oStation As CD_Station)
		Save.lSetAttributeEx(bdoStation, sCycletime, CDbl(oStation.dCycleTime(oCDAta.GetActiveModel()) * 60), enumDataType.TYPE_ANY)
	End Sub
	Protected Overrides Sub SaveStationAttributeNameshort(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oStation As CD_Station, ByVal sNameshort As String)
		Dim sValue As String = CreateNameshortAttribute(oStation)
		Save.lSetAttributeEx(bdoStation, sNameshort, sValue, enumDataType.TYPE_STRING)
	End Sub

	''' <summary>
	''' Builds the sequence number, plus a sub-number when it is positive. Sequence 12 with sub 3
	''' gives "012.003", and sequence 12 with sub 0 gives "012". A negative sub-number throws
	''' instead of producing a name.
	''' </summary>
	Private Function CreateNameshortAttribute(ByVal oStation As CD_Station) As String

		Dim sbNameshort As New StringBuilder(String.Format(sFormatStr4StationSequenceNum, oStation.GetSequenceNumber()))

		Dim iSequenceSubNumber As Integer = oStation.GetSequenceSubNumber
		If (iSequenceSubNumber > 0) Then
			sbNameshort.Append(".")
			sbNameshort.Append(String.Format(sFormatStr4StationSequenceNum, iSequenceSubNumber))
		ElseIf iSequenceSubNumber < 0 Then
			Throw New IndexOutOfRangeException(TT("Slave station not included in the slave list of it's master station"))
		End If

		Return sbNameshort.ToString

	End Function


	''' <summary>
	''' A non-master station takes "plantype_name" from its master's object, fetched by the master's
	''' OID. A master station in save-as mode takes it from the first station of the line, if that
	''' station and its object exist; otherwise the result is Nothing. A master station outside
	''' save-as mode raises DataInconsistentException.
	''' </summary>
	Friend Overrides Function GetPlanTypeForNewChildStation(ByVal oStation As CD_Station) As String
		Dim sPlanTypeAtt As String = Nothing
		If Not oStation.IsMaster() Then
			Dim oBDOMasterStationById As ERGOPLANDOIMPLLib.DOProjectRoot = CType(Client.oQueryMachine.GetObjectById(oStation.MasterStation.sOIDReal()), ERGOPLANDOIMPLLib.DOProjectRoot)
			sPlanTypeAtt = CStr(oBDOMasterStationById.GetAttribute("plantype_name"))
		ElseIf oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then
			' o is only used for the IsSomething checks, first on the line's first station and
			' then on the object fetched for it.
			Dim o As Object = oCDAta.oLine.collStations(1)
			If IsSomething(o) Then
				Dim bdoMasterStation As ERGOPLANDOIMPLLib.DOProjectRoot
				bdoMasterStation = CType(Client.oQueryMachine.GetObjectById(oCDAta.oLine.collStations(1).sOID), ERGOPLANDOIMPLLib.DOProjectRoot)
				o = bdoMasterStation
				Dim bMasterFound As Boolean = IsSomething(o)
				bdoMasterStation = CType(o, ERGOPLANDOIMPLLib.DOProjectRoot)
				If bMasterFound Then
					sPlanTypeAtt = CStr(bdoMasterStation.GetAttribute("plantype_name"))
				End If
			End If
		Else

			Dim sDetails As String = TT("Link to master station in PMS mode is not set.")
			Dim sContext As String = TT("Internal error")
			Dim sCauses As String = TT("This problem can occur if data was modified outside of ALB.")

			Throw New DataInconsistentException(sContext, sCauses, sDetails, Nothing)
		End If
		Return sPlanTypeAtt
	End Function

	''' <summary>
	''' Both dictionaries are built before CreateAndUpdateWorkContent replaces temporary OIDs. Units
	''' that are new in this save are therefore keyed by their temporary ID in the current
	''' dictionary and never match a backup key. Save-as mode returns right after creation, so no
	''' relation or unit is deleted.
	''' </summary>
	Protected Overrides Sub SaveStationWorkContent()

		''create the dic for backup
		Dim dictBackupLineCopy As Dictionary(Of String, CD_WorkingUnit) = CreateDictionaryOfWorkingUnitsUnderLine(oCDataMan.GetDataBackup().oLine)
		Dim dictCurrentLineCopy As Dictionary(Of String, CD_WorkingUnit) = CreateDictionaryOfWorkingUnitsUnderLine(oCDAta.oLine)

		'create/assign WS for the current stations
		CreateAndUpdateWorkContent(dictBackupLineCopy, oCDAta.oLine)

		'if save as no delete work contnt
		If oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_SAVE_AS Then Return

		'the same Line-OID /no delete of station /no reorder of station
		If oCDataMan.GetDataBackup().oLine.sOIDReal() = oCDAta.oLine.sOIDReal() Then
			'1.delete the unused relations
			DeleteUnusedRelations(oCDataMan.GetDataBackup().oLine, oCDAta.oLine)

			'2.delte/update WS in case of open a new vwf
			DeleteAndUpdateWorkContent(dictBackupLineCopy, dictCurrentLineCopy)
		End If
	End Sub

	''' <summary>
	''' Visits every station, including parallel ones, and every unlocked workplace, looking only at
	''' its first worker. Units with a temporary ID get a newly created child, and existing units
	''' are re-linked.
	''' </summary>
	Private Sub CreateAndUpdateWorkContent(ByVal dictBackup As Dictionary(Of String, CD_WorkingUnit), ByVal oCurrentLine As CD_Line)

		For Each Station As CD_Station In oCurrentLine.collStations.IncludingParallelStations()


			' Reset for each station so the station object is looked up only when a relation must
			' be added. AddNewWorkingUnitChild takes it ByRef and keeps it for later workplaces of
			' the same station.
			Dim oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing


			' The 1-based index i is the position that ends up in internalbalancingdata.
			For i As Integer = 1 To Station.collWorkPlace.Count()

				Dim oWorkplace As CD_Workplace = Station.collWorkPlace.Item(i)


				' Locked workplaces are skipped here and in every other pass, so their relations
				' are neither created, moved nor deleted.
				If oWorkplace.IsLockedSomehow Then Continue For


				Dim currentWorkingUnit As CD_WorkingUnit = oWorkplace.collWorkers().Item(1)

				If currentWorkingUnit IsNot Nothing Then
					If oCDataMan.IsTempID(currentWorkingUnit.sOIDReal()) Then
						AddNewWorkingUnitChild(Station, oBDOStation, currentWorkingUnit, i)
					Else
						UpdateExistingWorkingUnitAssignment(dictBackup, Station, oBDOStation, i, oWorkplace, currentWorkingUnit)
					End If
				Else

				End If

			Next    ' workplaces
		Next    ' stùations
	End Sub

	''' <summary>
	''' Creates a new working unit as a nodes child of the station, using the unit's plan type. It
	''' then takes the unit object from the relation's relationobject2 attribute and replaces the
	''' temporary OID in the model with the real one, so the next save treats the unit as existing.
	''' Finally it stores the position, writes the name and records the relation OID on the
	''' workplace.
	''' </summary>
	Private Sub AddNewWorkingUnitChild(ByVal oStation As CD_Station, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal currentWorkingUnit As CD_WorkingUnit, ByVal currentPosition As Integer)
		Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
		Dim bdoWorkingUnit As ERGOPLANDOIMPLLib.DOProjectRoot

		If (oBDOStation Is Nothing) Then
			oBDOStation = CType(Client.oQueryMachine.GetObjectById(oStation.sOIDReal()), ERGOPLANDOIMPLLib.DOProjectRoot)
		End If

		bdoRelation = CType(oBDOStation.NewChild(sCE5AP_Nodes, currentWorkingUnit.GetPlanType()), ERGOPLANDOIMPLLib.DOProjectRoot)

		bdoWorkingUnit = CType(bdoRelation.GetAttribute(sCE5AP_relationobject2), ERGOPLANDOIMPLLib.DOProjectRoot)

		currentWorkingUnit.sOIDReal(CStr(bdoWorkingUnit.GetAttribute(sCE5_OID)))

		SetInternalbalancingdataForNodesRelation(currentPosition, bdoRelation)

		SetAttributesForWorkingUnit(currentWorkingUnit, bdoWorkingUnit)

		Dim currentWorkPlace As CD_Workplace = oStation.collWorkPlace.Item(currentPosition)

		'store the OID of the noderelation in the workplace
		currentWorkPlace.NodeIdForWU = CStr(bdoRelation.GetAttribute(sCE5_OID))
	End Sub

	''' <summary>
	''' Position 3 is written as "003".
	''' </summary>
	Private Shared Sub SetInternalbalancingdataForNodesRelation(ByVal currentPosition As Integer, ByVal bdoNode As ERGOPLANDOIMPLLib.DOProjectRoot)
		Dim sNodePosition As String = String.Format(sFormatStr4InterBalDataForNodesRel, currentPosition)
		bdoNode.SetAttribute("internalbalancingdata", sNodePosition)
	End Sub

	''' <summary>
	''' The attribute name is resolved through oConfig for the unit's ConfigurationKey, and the
	''' unit's name is written to it.
	''' </summary>
	Private Sub SetAttributesForWorkingUnit(ByVal currentWorkingUnit As CD_WorkingUnit, ByVal bdoWorkingUnit As ERGOPLANDOIMPLLib.DOProjectRoot)
		Dim attName As String = oConfig.GetAttName(currentWorkingUnit.ConfigurationKey, sCE5AP_Name, sCE5AP_Name)
		bdoWorkingUnit.SetAttribute(attName, currentWorkingUnit.CDDataObject_sName())
	End Sub

	''' <summary>
	''' Reuses the old relation when the backup shows this unit on a workplace of the same station,
	''' matched by station OID. If the unit is missing from the backup, or was only on other
	''' stations, the existing unit object is linked to this station with a new relation.
	''' </summary>
	Private Sub UpdateExistingWorkingUnitAssignment(ByVal dictBackup As Dictionary(Of String, CD_WorkingUnit), ByVal oStation As CD_Station, ByVal oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal currentPosition As Integer, ByVal currentWorkplace As CD_Workplace, ByVal currentWorkingUnit As CD_WorkingUnit)

		Dim oOldWorkingUnit As CD_WorkingUnit = Nothing

		If dictBackup.TryGetValue(currentWorkingUnit.sOIDReal(), oOldWorkingUnit) Then


			Dim listOldWorkplaces As List(Of CD_Workplace) = oOldWorkingUnit.ListWorkplaces
			Dim flagFound As Boolean = False
			Dim oOldWP As CD_Workplace = Nothing
			' Because the loop variable is declared outside, oOldWP still holds the matched
			' workplace after Exit For.
			For Each oOldWP In listOldWorkplaces
				If oOldWP.oStation.sOIDReal() = oStation.sOIDReal() Then
					flagFound = True
					Exit For
				End If
			Next

			If flagFound Then
				UpdateWorkingUnitRelation(currentPosition, currentWorkplace, oOldWP)
			Else 'Concurrent engineering??
				CreateNewChildRelation(oStation, oBDOStation, currentPosition, currentWorkplace, currentWorkingUnit)
			End If

		Else
			CreateNewChildRelation(oStation, oBDOStation, currentPosition, currentWorkplace, currentWorkingUnit)
		End If

	End Sub

	''' <summary>
	''' Acts only when the workplace OID differs from the backup one. In that case it rewrites the
	''' position on the old relation and copies the relation OID across. When the OIDs are equal
	''' nothing is written, and the workplace keeps the NodeIdForWU it already has.
	''' </summary>
	Private Sub UpdateWorkingUnitRelation(ByVal currentPosition As Integer, ByVal currentWorkplace As CD_Workplace, ByVal oOldWP As CD_Workplace)
		If currentWorkplace.sOIDReal() <> oOldWP.sOIDReal() Then
			Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = CType(Client.oQueryMachine.GetObjectById(oOldWP.NodeIdForWU), ERGOPLANDOIMPLLib.DOProjectRoot)
			SetInternalbalancingdataForNodesRelation(currentPosition, bdoRelation)
			currentWorkplace.NodeIdForWU = oOldWP.NodeIdForWU
		End If
	End Sub

	''' <summary>
	''' Unlike AddNewWorkingUnitChild, links the existing unit object, fetched by its OID, through
	''' AddChild, and sets no name.
	''' </summary>
	Private Sub CreateNewChildRelation(ByVal oStation As CD_Station, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal currentPosition As Integer, ByVal currentWorkplace As CD_Workplace, ByVal currentWorkingUnit As CD_WorkingUnit)
		If (oBDOStation Is Nothing) Then
			oBDOStation = CType(Client.oQueryMachine.GetObjectById(oStation.sOIDReal()), ERGOPLANDOIMPLLib.DOProjectRoot)
		End If

		Dim bdoWorkingUnit As ERGOPLANDOIMPLLib.DOProjectRoot = CType(Client.oQueryMachine.GetObjectById(currentWorkingUnit.sOIDReal()), ERGOPLANDOIMPLLib.DOProjectRoot)
		Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = CType(oBDOStation.AddChild(sCE5AP_Nodes, bdoWorkingUnit), ERGOPLANDOIMPLLib.DOProjectRoot)
		SetInternalbalancingdataForNodesRelation(currentPosition, bdoRelation)
		currentWorkplace.NodeIdForWU = CStr(bdoRelation.GetAttribute(sCE5_OID))
	End Sub

	''' <summary>
	''' Indexes the current stations by OID, then walks the backup stations. A station that still
	''' exists is compared workplace by workplace. For a station that is gone, the relation of each
	''' unlocked workplace with a first worker is deleted.
	''' </summary>
	Private Sub DeleteUnusedRelations(ByVal oOldLine As CD_Line, ByVal oCurrentLine As CD_Line)

		Dim dictCurrentLineStations As New Dictionary(Of String, CD_Station)
		' Dictionary.Add throws ArgumentException if two current stations share an OID.
		For Each oCurrrentStation As CD_Station In oCurrentLine.collStations.IncludingParallelStations()
			dictCurrentLineStations.Add(oCurrrentStation.sOIDReal(), oCurrrentStation)
		Next


		For Each oOldStation As CD_Station In oOldLine.collStations.IncludingParallelStations

			Dim oStationInCurrentLine As CD_Station = Nothing
			If dictCurrentLineStations.ContainsKey(oOldStation.sOIDReal()) Then
				oStationInCurrentLine = dictCurrentLineStations.Item(oOldStation.sOIDReal())
			End If

			If oStationInCurrentLine IsNot Nothing Then
				DeleteUnusedRelationsForExistingStation(oOldStation, oStationInCurrentLine)
			Else
				For Each oldWorkplace As CD_Workplace In oOldStation.collWorkPlace
					If Not oldWorkplace.IsLockedSomehow AndAlso oldWorkplace.collWorkers().Item(1) IsNot Nothing Then
						DeleteRelation(oldWorkplace.NodeIdForWU)
					End If
				Next
			End If

		Next
	End Sub


	''' <summary>
	''' An old relation is deleted only when no unlocked workplace of the current station holds a
	''' first worker with the same OID. A unit that merely moved position within the station keeps
	''' its relation, which UpdateWorkingUnitRelation re-positions.
	''' </summary>
	Private Sub DeleteUnusedRelationsForExistingStation(ByVal oOldStation As CD_Station, ByVal oCurrentStation As CD_Station)

		For i As Integer = 1 To oOldStation.collWorkPlace.Count()

			Dim oldWorkplace As CD_Workplace = oOldStation.collWorkPlace.Item(i)

			If oldWorkplace.IsLockedSomehow Then Continue For

			Dim oldWorkingUnit As CD_WorkingUnit = oldWorkplace.collWorkers().Item(1)
			If oldWorkingUnit Is Nothing Then Continue For

			Dim flagFound As Boolean = False
			For Each currentWorkplace As CD_Workplace In oCurrentStation.collWorkPlace
				If currentWorkplace.IsLockedSomehow Then Continue For

				Dim currentWorkingUnit As CD_WorkingUnit = currentWorkplace.collWorkers.Item(1)
				If currentWorkingUnit Is Nothing Then Continue For
				If oldWorkingUnit.sOIDReal() = currentWorkingUnit.sOIDReal() Then
					flagFound = True
					Exit For
				End If
			Next

			If Not flagFound Then
				DeleteRelation(oldWorkplace.NodeIdForWU)
			End If
		Next
	End Sub

	''' <summary>
	''' Looks up the relation by the OID stored in NodeIdForWU and deletes it with the
	''' EPConsiderParent option.
	''' </summary>
	Private Sub DeleteRelation(ByVal nodeId As String)
		Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing
		bdoRelation = CType(oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(nodeId), ERGOPLANDOIMPLLib.DOProjectRoot)
		bdoRelation.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPConsiderParent)
	End Sub

	''' <summary>
	''' For each backup unit, fetches the object by the unit's OID key. If the unit is absent from
	''' the current dictionary, that object is deleted. If the unit is present but its name changed,
	''' the new name is written to that object. Units found only in the current dictionary are not
	''' touched here.
	''' </summary>
	Private Sub DeleteAndUpdateWorkContent(ByVal dictBackup As Dictionary(Of String, CD_WorkingUnit), ByVal dictCurrent As Dictionary(Of String, CD_WorkingUnit))

		For Each kvpBackupWU As KeyValuePair(Of String, CD_WorkingUnit) In dictBackup
			Dim bdoNodeRelation As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing
			bdoNodeRelation = CType(oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(kvpBackupWU.Key), ERGOPLANDOIMPLLib.DOProjectRoot)

			If Not dictCurrent.ContainsKey(kvpBackupWU.Key) Then
				bdoNodeRelation.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EPConsiderParent)
			Else
				Dim oCurrentWorkingUnit As CD_WorkingUnit = Nothing
				oCurrentWorkingUnit = dictCurrent.Item(kvpBackupWU.Key)

				If oCurrentWorkingUnit.CDDataObject_sName() <> kvpBackupWU.Value.CDDataObject_sName() Then
					SetAttributesForWorkingUnit(oCurrentWorkingUnit, bdoNodeRelation)
				End If

			End If
		Next
	End Sub

	''' <summary>
	''' Keys working units by OID, skipping locked workplaces and empty ones. A unit placed on
	''' several workplaces is stored once, and the first occurrence in station-then-workplace order
	''' wins.
	''' </summary>
	Private Function CreateDictionaryOfWorkingUnitsUnderLine(ByRef oline As CD_Line) As Dictionary(Of String, CD_WorkingUnit)
		Dim dictRet As Dictionary(Of String, CD_WorkingUnit) = New Dictionary(Of String, CD_WorkingUnit)

		For Each oStation As CD_Station In oline.collStations.IncludingParallelStations()

			For Each oWorkplace As CD_Workplace In oStation.collWorkPlace

				If oWorkplace.IsLockedSomehow Then Continue For

				Dim currentWorkingUnit As CD_WorkingUnit = oWorkplace.collWorkers().Item(1)
				If currentWorkingUnit Is Nothing Then Continue For

				If Not dictRet.ContainsKey(currentWorkingUnit.sOIDReal()) Then
					dictRet.Add(currentWorkingUnit.sOIDReal(), currentWorkingUnit)
				End If

			Next    ' workplaces
		Next    ' stùations
		Return dictRet
	End Function
End Class
