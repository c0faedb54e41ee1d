' Loads stations and their active resources in PMS mode by overriding the hooks of
' CE5_LoadStations. A station whose sequence sub-number is 1 becomes a master inserted into the
' line. A sub-number above 1 makes it a slave attached to the already loaded master with the same
' sequence number, so masters must be loaded before their slaves. Each worker or machine child of
' a station gets a new workplace, placed by the internalbalancingdata value of its relation node
' and linked to a working unit that is shared by OID across stations. Data problems are logged or
' reported through gReportProblem, and the affected station or child is skipped by returning
' Nothing or False.
Option Strict On
Option Explicit On

Friend Class CE5_LoadStations_PMS
    Inherits CE5_LoadStations

    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        MyBase.New(client, load, tsaLoad)
    End Sub

    Protected Overrides Function GenerateNewStation(ByRef oLine As CD_Line, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oSeqNumViaNameshort As CE5_LoadStations.CE5_SeqNumViaNameShort_Station) As CD_Station
        Dim lMasterStationID As Integer = 0
        Dim lSlaveStationID As Integer = 0
        Dim oMasterStation As CD_Station
        Dim oCurrentStation As CD_Station
        Dim sstationName As String
        Dim sMessage As String
        Dim s As String
        Dim sMessage2 As String
        Dim sMessage3 As String

        sstationName = oConfig.GetAttName(enumConfiguration.PT_STATION, "name", "name")

        oMasterStation = Nothing
        oCurrentStation = Nothing

        ' Only a valid sub-number triggers master/slave handling; otherwise the Else branch
        ' inserts an ordinary station.
        If oSeqNumViaNameshort.SequenceSubNumberIsValid Then
            lSlaveStationID = oSeqNumViaNameshort.GetSequenceSubNumber
            Select Case lSlaveStationID
                Case 1
                    'the current station is a Master Station
                    oCurrentStation = oCDAta.oLine.InsertStation( _
                            CType(oBDOStation.GetAttribute("OID"), String), _
                            CStr(GetAttrib(oBDOStation, sstationName, "", enumDataType.TYPE_STRING)), Nothing, _
                            oSeqNumViaNameshort.GetSequenceNumber, False, True)
                Case Is > 1
                    lMasterStationID = oSeqNumViaNameshort.GetSequenceNumber()
                    ' The master is searched among the stations already in the line by its E5
                    ' sequence number, which equals the slave's own sequence number.
                    oMasterStation = oCDAta.oLine.collStations.GetStationByE5SequenceNumber(lMasterStationID)
                    ' The shared bNode flag is set whenever the line holds no stations at this
                    ' point, whether or not a master is found.
                    If (oCDAta.oLine.collStations.Count = 0) Then
                        bNode = True
                    End If
                    If (Not oMasterStation Is Nothing) Then
                        ' Order check against the master: if its last slave index is 2, sub-number
                        ' 3 is the expected next slave, sub-number 5 takes the gap branch below,
                        ' and sub-number 2 is rejected as out of sequence.
                        If oMasterStation.GetParallelStationIndexForLastSlaveStation + 1 = lSlaveStationID Then
                            'Master Station has the same count like the found Slave Station
                            oCurrentStation = CreateSlaveStation(oMasterStation, oLine, CType(oBDOStation.GetAttribute("OID"), String), CStr(GetAttrib(oBDOStation, sstationName, "", enumDataType.TYPE_STRING)), oSeqNumViaNameshort.GetSequenceNumber)
                            ' If adding fails, the failure is logged and no slave station
                            ' is returned.
                            If oMasterStation.AddSlaveStation(oCurrentStation) = False Then
                                sMessage = TT("Slave Station in PMS mode could not be added to the related Master Station. The loading of the Slave Station is cancelled.")
                                oCApp.Log(sMessage, "LOAD(SLAVE)STATION IN PMS-MODE")
                                ' Clearing the reference makes the method return Nothing for this
                                ' station.
                                oCurrentStation = Nothing
                            End If
                        ElseIf oMasterStation.GetParallelStationIndexForLastSlaveStation + 1 < lSlaveStationID Then
                            'Master Station has a lower Slave-Count like the found Slave Station
                            oCurrentStation = CreateSlaveStation(oMasterStation, oLine, CType(oBDOStation.GetAttribute("OID"), String), CStr(GetAttrib(oBDOStation, sstationName, "", enumDataType.TYPE_STRING)), oSeqNumViaNameshort.GetSequenceNumber)
                            ' In the gap case the slave is still added to the master; only a
                            ' failed add stops it, returning Nothing at once.
                            If oMasterStation.AddSlaveStation(oCurrentStation) = False Then
                                s = TT("Slave Station in PMS mode could not be added to the related Master Station. The loading of the Slave Station is cancelled.")
                                oCApp.Log(s, "LOAD(SLAVE)STATION IN PMS-MODE")
                                Return Nothing
                            End If
                            'Seq Subnumber has to be rewritten based on an incremental count which is already part in the SubNumber
                            Dim oCurrentSubNumber As Short
                            Dim index As Integer
                            ' After adding, the station's sub-number is read back and written into
                            ' the name: Remove drops the last dot and the one character after it,
                            ' then "." and the sub-number are appended, so "ST10.4" with
                            ' sub-number 3 becomes "ST10.3".
                            oCurrentSubNumber = CType(oCurrentStation.GetSequenceSubNumber, Short)
                            index = oCurrentStation.sName.LastIndexOf(".")
                            oCurrentStation.sName = oCurrentStation.sName.Remove(index, 2)
                            oCurrentStation.sName = oCurrentStation.sName + "." + oCurrentSubNumber.ToString
                        Else
                            'Master Station has a higher Slave- Count like the found Slave Station
                            'Q: Fehlermeldung oder Fehlerbehandlung
                            'A: Meldung reicht.
                            sMessage2 = TT("Trying to load a Slave Station in PMS mode which does not follow the required sequence at the related Master Station. The loading of the Slave Station is cancelled.")
                            oCApp.Log(sMessage2, "LOAD(SLAVE)STATION IN PMS-MODE")
                        End If
                    Else
                        'Master Station could not be found
                        sMessage3 = TT("Trying to load a Slave Station in PMS mode for which the related Master Station is not yet loaded. The loading of the Slave Station is cancelled.")
                        oCApp.Log(sMessage3, "LOAD(SLAVE)STATION IN PMS-MODE")
                    End If
                ' A sub-number of 0 or below matches no case and leaves the result Nothing.
                Case Else
            End Select
        Else
            ' Stations without a valid sub-number are inserted as plain stations, with the OID as
            ' identifier and the raw name attribute as name.
            oCurrentStation = oCDAta.oLine.InsertStation( _
                                        CType(oBDOStation.GetAttribute("OID"), String), _
                                        CType(oBDOStation.GetAttribute(sstationName), String), _
                                        Nothing, _
                                        oSeqNumViaNameshort.GetSequenceNumber, _
                                        False, _
                                        True)
        End If

        Return oCurrentStation
    End Function

    Protected Overrides Function CreateStationWorkContentChild(ByRef oStation As CD_Station, ByRef bdoChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoNodesRelationToStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bLockObject As Boolean) As Boolean
        Dim sSortAttribute As String = GetSortAttributeNameForStationChildren()
        Dim oSeqNumvIAwATTR As CE5_LoadStations.CE5_SeqNumViaAttribute
        Dim lseqNumber As Integer
        Dim oWorkplace As CD_Workplace

        ' The sequence number comes from the relation node between station and resource, not from
        ' the resource object itself.
        oSeqNumvIAwATTR = New CE5_LoadStations.CE5_SeqNumViaAttribute(bdoNodesRelationToStation, sSortAttribute)

        If oSeqNumvIAwATTR.SequenceNumberIsValid Then
            lseqNumber = oSeqNumvIAwATTR.SequenceNumber
            oWorkplace = CreateWorkplaceAndWorkingUnit(oStation, bdoChildOfStation, bdoNodesRelationToStation, lseqNumber)
            ' Nothing means the resource was already linked into this station, and
            ' CreateWorkplaceAndWorkingUnit has already reported the duplicate.
            If (oWorkplace Is Nothing) Then
                Return False
            End If
            ' As in FAL mode, the read-only lock is taken only after the workplace exists, and a
            ' failed lock leads to the error label with a False result.
            If bLockObject Then
                If Client.LockObject(bdoChildOfStation, EPIPDCLIENTLib.EPLockMode.SS_READONLY, True) = False Then
                    GoTo ERR_LockObject
                End If
            End If
        Else
            Dim sNameAttribute As String
            sNameAttribute = ""
            ' For the problem text, the resource's name attribute is chosen by its type, worker or
            ' machine.
            If gIsTypeOk(bdoChildOfStation, enumConfiguration.PT_WORKER) Then
                sNameAttribute = oConfig.GetAttName(enumConfiguration.PT_WORKER, "name", "name")
            ElseIf gIsTypeOk(bdoChildOfStation, enumConfiguration.PT_MACHINE) Then
                sNameAttribute = oConfig.GetAttName(enumConfiguration.PT_MACHINE, "name", "name")
            End If
            Dim sChildResourceName As String
            sChildResourceName = CType(bdoChildOfStation.GetAttribute(sNameAttribute), String)
            Dim sParentStationName As String
            sParentStationName = oStation.sName

            Dim sErroMsg As String
            Dim sInformation As String
            Dim sCause As String
            Dim fProblemExceptionStruction As ProblemException

            sErroMsg = TT("The Relation between Active Resource and Station is invalid.")
            sInformation = gFPrint(TT("The Relation between the Active Resource with name '%1' and the Station with name '%2' is invalid. ALB expects a valid sequence number via the internalbalancingdata attribute."), sChildResourceName, sParentStationName)
            sCause = TT("This problem can occur if data was modified outside of ALB.")

            ' The problem is reported rather than thrown, so only this child yields False.
            fProblemExceptionStruction = New DataInconsistentException(sErroMsg, sCause, sInformation)
            Call gReportProblem(fProblemExceptionStruction)
            Return False
        End If
        Return True
ERR_LockObject:
        If (Err.Number <> 0) Then
            gReportError("CE5_LoadStations_FAL::LoadStationWorkContentChild", Err.Number, Err.Description)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Workers and machines count as work content children; any other child type does not.
    ''' </summary>
    Protected Overrides Function CheckChildForWorkContentType(ByRef bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot) As Boolean
        If gIsTypeOk(bdoObject, enumConfiguration.PT_WORKER) = True Then
            Return True
        ElseIf gIsTypeOk(bdoObject, enumConfiguration.PT_MACHINE) = True Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' PMS uses fixed attribute names instead of looking them up through oConfig.
    ''' </summary>
    Protected Overrides Function GetSortAttributeNameForStationChildren() As String
        Return "internalbalancingdata"
    End Function

    Protected Overrides Function GetSortAttributeNameForStation() As String
        Return "nameshort"
    End Function

    Protected Overrides Function CheckStationStructure() As Boolean
        Dim oProblemExceptionStruction As ProblemException
        Dim sErroMsg As String
        Dim sInformation As String
        Dim sCause As String
        ' Throwing inside the Try sends the failure to the single Catch, which reports it and
        ' returns False. DataInconsistentException is caught there because it is a
        ' ProblemException, as the assignment in CreateStationWorkContentChild shows.
        Try
            If Not oCDAta.oLine.HasValidStations Then
                sErroMsg = TT("Resource structure for PMS mode inconsistent")
                sInformation = String.Format(TT("No stations available under current line"))
                sCause = TT("Station structure for PMS mode possibly not created by appropriate script")
                Throw New DataInconsistentException(sErroMsg, sCause, sInformation)
            End If
        Catch oProblemExceptionStruction
            Call gReportProblem(oProblemExceptionStruction)
            Return False
        End Try
        Return True
    End Function

    Private Function CreateWorkplaceAndWorkingUnit(ByRef oStation As CD_Station, ByRef bdoActiveResource As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal bdoNodesRelationToStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal lSequenceNumber As Integer) As CD_Workplace
        Dim sOID As String
        Dim oAttributeName As String
        Dim sName As String
        Dim oWorkingUnit As CD_WorkingUnit
        Dim sBase26NumberString As String
        Dim oWorkplace As CD_Workplace

        'Find the related Workingunit
        sOID = CType(bdoActiveResource.GetAttribute("OID"), String)
        ' Looking up the working unit by OID lets a resource linked to several stations share one
        ' working unit, with one workplace per link.
        oWorkingUnit = CType(oCDAta.GetObjFromOID(sOID), CD_WorkingUnit)
        ' A resource not loaded yet gets a new worker or machine by type, named from its
        ' configured name attribute and using its OID for both identifiers.
        If (oWorkingUnit Is Nothing) Then
            'Create a new workingunit
            If gIsTypeOk(bdoActiveResource, enumConfiguration.PT_WORKER) Then
                oWorkingUnit = CD_Worker.Create()
            ElseIf gIsTypeOk(bdoActiveResource, enumConfiguration.PT_MACHINE) Then
                oWorkingUnit = CD_Machine.Create
            End If

            'Get name and set name and OID of workingunit
            oAttributeName = oConfig.GetAttName(oWorkingUnit.ConfigurationKey, "name", "name")
            sName = CType(bdoActiveResource.GetAttribute(oAttributeName), String)
            Call oWorkingUnit.SetData(sOID, sOID, sName)
        Else
            Dim oAssignedWorkingUnit As CD_WorkingUnit
            ' If the existing working unit is already assigned to this station, the link is a
            ' second one into the same station; it is reported and yields Nothing before any
            ' workplace is created.
            oAssignedWorkingUnit = oStation.GetActiveResourceByOID(sOID)
            If (oAssignedWorkingUnit Is Nothing = False) Then
                Dim sErroMsg As String
                Dim sCause As String
                Dim sInformation As String
                Dim oProblemExceptionStruction As ProblemException

                sInformation = oStation.sName
                sName = oAssignedWorkingUnit.Name
                sErroMsg = TT("Active Resource is multiply linked into the same station.")
                sInformation = gFPrint(TT("The Active Resource with name '%1' is multiply linked to the station with name '%2'. ALB can only accept Active Resources which show a single link into the same station."), sName, sInformation)
                sCause = TT("This problem can occur if data was modified outside of ALB.")

                oProblemExceptionStruction = New DataInconsistentException(sErroMsg, sCause, sInformation)
                Call gReportProblem(oProblemExceptionStruction)
                Return Nothing
            End If
        End If

        ' PMS workplaces get fixed defaults (open lock, count 1, limit 0, right side) instead of
        ' values read from attributes.
        Dim lLockStatus As enumLockStatus = enumLockStatus.SS_OPEN
        Dim lCount As Integer = 1
        Dim lLimit As Integer = 0
        Dim lSide As enumSide = enumSide.S_RIGHT
        Dim sOIDGen As String

        ' The workplace is identified by a temporary OID from oCDataMan, used for both
        ' identifiers.
        sOIDGen = oCDataMan.GetTempOID
        oWorkplace = New CD_Workplace

        With oWorkplace
            .Init(sOIDGen, sOIDGen, oStation)
            Call .SetData(, , lLockStatus, , , lCount, lLimit, lSide, True)
        End With
        ' The workplace is added to the station at the relation's sequence number before the
        ' working unit is attached.
        oStation.collWorkPlace.AddReference(oWorkplace, lSequenceNumber)
        ' The relation node's OID is copied into a new string and handed to AttachWorkingUnit
        ' together with the working unit.
        sBase26NumberString = New String(CType(CType(bdoNodesRelationToStation.GetAttribute("OID"), String), Char()))
        Call oWorkplace.AttachWorkingUnit(oWorkingUnit, sBase26NumberString)

        'Add only if not already present
        If oWorkingUnit.ListWorkplaces.Contains(oWorkplace) = False Then
            oWorkingUnit.ListWorkplaces.Add(oWorkplace)
        End If

        Return oWorkplace

    End Function

    ''' <summary>
    ''' A slave is built from its master, initialised with its OID as both identifiers, its name and
    ''' the line, and given the master's sequence number. It is not inserted into the line here,
    ''' only returned for AddSlaveStation.
    ''' </summary>
    Private Function CreateSlaveStation(ByRef oMasterStation As CD_Station, ByRef oLine As CD_Line, ByVal sOID As String, ByVal sName As String, ByVal iSequenceNumber As Integer) As CD_Station
        Dim oSlaveStation As New CD_Station(oMasterStation)
        oSlaveStation.Init(sOID, sOID, sName, oLine, , , )
        oSlaveStation.E5SequenceNumber = iSequenceNumber
        Return oSlaveStation
    End Function

End Class
