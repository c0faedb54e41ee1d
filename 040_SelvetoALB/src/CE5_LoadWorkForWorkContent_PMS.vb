''' <summary>
''' Specialization of CE5_LoadWorkForWorkContent for PMS.
''' </summary>
Friend Class CE5_LoadWorkForWorkContent_PMS
    Inherits CE5_LoadWorkForWorkContent

    ''' <summary>
    ''' Keeps a relation object together with the attribute collection read from it, so the
    ''' attributes are read once in lGetPairIdToRel and then passed on unchanged as the value of
    ''' each pair in lGetRelationPairs.
    ''' </summary>
    Private Structure RelAttrPair
        Public Sub New(ByVal bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal colAttrValues As Microsoft.VisualBasic.Collection)
            m_bdoRelation = bdoRelation
            m_colAttrValues = colAttrValues
        End Sub

        Public m_bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
        Public m_colAttrValues As Microsoft.VisualBasic.Collection
    End Structure

    ''' <summary>
    ''' Only forwards the client, load and TSA load to the base class and adds no state of its own.
    ''' </summary>
    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        MyBase.New(client, load, tsaLoad)
    End Sub

    ''' <summary>
    ''' Create for each working unit an appropriate virtual workplace object. 
    ''' This is done by loading the ergoplandoimpl-relation proc_runningon_plant which seems to logically conains
    ''' working unit and virtual workplace. Therefore CD_Workplace.sWUOID is filled and
    ''' the according entry of CD_Line.dicWUOIDToWorkplace is set.
    ''' </summary>
    ''' <remarks>The relations are also processed, if there were properties modified, which are not saved on server.</remarks>
    Friend Overrides Sub LoadWorkForWorkContent()
        ' Maps each relation object found for a station to that station, and does the same for
        ' working units in the next dictionary, so that a pair of relations can be turned back
        ' into its station and its working unit.
        Dim dicStationRels As Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_Station)
        Dim dicWUORelIDToWU As Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_WorkingUnit)
        Dim dicPairs As Dictionary(Of CE5_ProcessWorkplaceRelation_PMS, Microsoft.VisualBasic.Collection)
        Dim stb As New System.Text.StringBuilder
        Dim bError As Boolean

        ' Both maps are loaded by fresh server queries before pairing starts, because
        ' lGetRelationPairs works on their key sets and the loop below looks each relation up in
        ' these same dictionaries.
        dicStationRels = lLoadRelationsForStations()
        dicWUORelIDToWU = lLoadRelationsForWorkingUnits()

        'build relation pairs between station and workingunit relation and store for each pair the attributes:
        dicPairs = lGetRelationPairs(dicStationRels.Keys, dicWUORelIDToWU.Keys)

        'for each pair
        'determine target station/working unit
        bError = False
        ' Each pair is built only from keys of the two dictionaries, so the two lookups below find
        ' their entries; the value of each entry is the station-side attribute collection.
        For Each kvp As KeyValuePair(Of CE5_ProcessWorkplaceRelation_PMS, Microsoft.VisualBasic.Collection) In dicPairs
            Dim relationPair As CE5_ProcessWorkplaceRelation_PMS
            Dim colAttrValues As Microsoft.VisualBasic.Collection
            Dim bdoTargetStation As CD_Station
            Dim bdoTargetWorkingUnit As CD_WorkingUnit
            Dim bRelationFound As Boolean

            relationPair = kvp.Key
            colAttrValues = kvp.Value

            bdoTargetStation = dicStationRels(relationPair.bdoRelStationProc)
            bdoTargetWorkingUnit = dicWUORelIDToWU(relationPair.bdoRelWokingunitProc)

            'determine workplace
            bRelationFound = False
            ' Scans the working unit's workplaces for the one whose station is the same object as
            ' the target station; the first match receives the relation and its attributes, and
            ' the scan stops there.
            For Each bdoWorkPlace As CD_Workplace In bdoTargetWorkingUnit.ListWorkplaces
                If bdoTargetStation Is bdoWorkPlace.oStation Then
                    bRelationFound = True
                    lHandleRelation(relationPair, colAttrValues, bdoWorkPlace)
                    Exit For
                End If
            Next

            ' Unmatched pairs are collected rather than thrown at once, so one exception lists
            ' every pair that has no workplace.
            If Not bRelationFound Then
                stb.AppendLine("Relation pair:")
                stb.Append(CreateRelationErrorMessage(String.Empty, relationPair.bdoRelStationProc))
                stb.Append(CreateRelationErrorMessage(String.Empty, relationPair.bdoRelWokingunitProc))
                stb.AppendLine()

                bError = True
            End If

        Next

        ' The header is inserted at position 0 after the loop so it appears once, ahead of all
        ' collected pair blocks.
        If bError Then
            stb.Insert(0, "The following relation pairs can not be associated with a workplace:" & System.Environment.NewLine)
            Throw New DataInconsistentException(TT("Unable to assign working unit to virtual workplace."), _
                                                TT("This problem can occur if data was modified outside of ALB."), _
                                                stb.ToString, Nothing)
        End If

        ' Runs only when every pair found a workplace; it then loads the TSA data for each
        ' workplace of each station with its resource and implements relations.
        For Each bdoStation As CD_Station In oCDAta.oLine.collStations
            For Each bdoWorkplace As CD_Workplace In bdoStation.collWorkPlace
                Me.TSALoad.LoadTSAWithResourceRelationsAndImplementsRelations(bdoWorkplace)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Loads all defined relations ('proc_runningon_plant') from stations.
    ''' </summary>
    ''' <returns>A Dictionary with relationen -> Stations.</returns>
    ''' <remarks>Perform a query sow we are independent from the cache.</remarks>
    Private Function lLoadRelationsForStations() As Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_Station)
        ' For each station, the station's server object is fetched by sOIDReal and used as the
        ' target in a query on the relation table; each relation found is mapped to that station.
        Dim dicRels As New Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_Station)
        Dim bdoRel As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim listItems As EPIPDCLIENTLib.IEnumBaseDataObject

        For Each bdoStation As CD_Station In oCDAta.oLine.collStations
            ' bdoRel first holds the station object used as query target and is then reused for
            ' the query results.
            bdoRel = Client.oQueryMachine.GetObjectById(bdoStation.sOIDReal)
            ' The query machine is shared, so the previous search is reset before this station's
            ' table, name, owner, target and sort order are set.
            Client.oQueryMachine.ResetSearch()
            Client.oQueryMachine.SetSearchTable(sSearchTableRel)
            Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelname, EPIPDCLIENTLib.Operator.epEQUAL, sNameRelPRP)
            Client.oQueryMachine.SetSearchAttribute(sSearchAttrOwnerergoitem, EPIPDCLIENTLib.Operator.epEQUAL, Client.oBDO_ManuConcept)
            Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelTarget, EPIPDCLIENTLib.Operator.epEQUAL, bdoRel)
            Client.oQueryMachine.SetOrderAttribute(sAttrNameSortindex) 'Sortieren nach gew?nschtem Attribut

            listItems = Client.oQueryMachine.GetSearchResult()

            ' A Nothing result means the station adds no entries; otherwise GetSingleNext is
            ' called until it returns Nothing.
            If listItems IsNot Nothing Then
                bdoRel = listItems.GetSingleNext()
                While Not bdoRel Is Nothing
                    ' Dictionary.Add throws ArgumentException if the same relation object is
                    ' already a key.
                    dicRels.Add(bdoRel, bdoStation)
                    bdoRel = listItems.GetSingleNext()
                End While
            End If
        Next

        Return dicRels
    End Function

    ''' <summary>
    ''' Loads all defined relations ('proc_runningon_plant') to working units.
    ''' </summary>
    ''' <returns>A list of bdoRels.</returns>
    ''' <remarks>Perform a query sow we are independent from the cache.</remarks>
    Private Function lLoadRelationsForWorkingUnits() As Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_WorkingUnit)
        ' Records the working units already queried, because one unit can be listed by several
        ' workplaces and must be queried and entered only once.
        Dim relatedWorkingUnits As New List(Of CD_WorkingUnit)
        Dim dicRels As New Dictionary(Of ERGOPLANDOIMPLLib.DOProjectRoot, CD_WorkingUnit)
        Dim bdoRel As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim listItems As EPIPDCLIENTLib.IEnumBaseDataObject

        'query relations for each workingunit
        'working units which are owned by more than one station are queried multiple times.
        For Each bdoStation As CD_Station In oCDAta.oLine.collStations
            For Each bdoWorkPlace As CD_Workplace In bdoStation.collWorkPlace
                For Each bdoWorkingUnit As CD_WorkingUnit In bdoWorkPlace.collWorkers
                    ' Skips a unit queried earlier in this call, so each unit is queried once,
                    ' however many workplaces list it.
                    If relatedWorkingUnits.Contains(bdoWorkingUnit) Then
                        Continue For
                    End If

                    Try
                        ' Builds the same query as for stations, with the working unit's server
                        ' object as the relation target.
                        bdoRel = Client.oQueryMachine.GetObjectById(bdoWorkingUnit.sOIDReal)
                        Client.oQueryMachine.ResetSearch()
                        Client.oQueryMachine.SetSearchTable(sSearchTableRel)
                        Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelname, EPIPDCLIENTLib.Operator.epEQUAL, sNameRelPRP) '"proc_runningon_plant"
                        Client.oQueryMachine.SetSearchAttribute(sSearchAttrOwnerergoitem, EPIPDCLIENTLib.Operator.epEQUAL, Client.oBDO_ManuConcept) 'Item = BDO_Manufacturing.Concept

                        Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelTarget, EPIPDCLIENTLib.Operator.epEQUAL, bdoRel)

                        Client.oQueryMachine.SetOrderAttribute(sAttrNameSortindex) 'Sortieren nach gew?nschtem Attribut

                        listItems = Client.oQueryMachine.GetSearchResult()

                        If listItems IsNot Nothing Then
                            bdoRel = listItems.GetSingleNext()
                            While Not bdoRel Is Nothing
                                'Do the query and add all relations to dicRels
                                dicRels.Add(bdoRel, bdoWorkingUnit)
                                bdoRel = listItems.GetSingleNext()
                            End While
                        End If
                        ' The unit is marked as done only after its query and all Adds have
                        ' succeeded.
                        relatedWorkingUnits.Add(bdoWorkingUnit)
                    Catch ex As Exception
                        dicRels = Nothing
                        ' Throw without an argument rethrows the original exception with its stack
                        ' trace, so the method never returns a partial map.
                        Throw
                    End Try
                Next
            Next
        Next

        'return all query results
        Return dicRels
    End Function

    ''' <summary>
    ''' Combines relations from station and working unit to pairs.
    ''' </summary>
    ''' <param name="enumStationRels">All proc_runningon_plant relations to stations.</param>
    ''' <param name="enumWorkingUnitRels">All proc_runningon_plant relations to working units.</param>
    ''' <returns>A dictionary (Relationpair -> RelationAttributes). relationpair and relationattributes are defined by
    ''' CE5_LoadWorkForWorkContent_PMS.</returns>
    Private Function lGetRelationPairs(ByVal enumStationRels As IEnumerable(Of ERGOPLANDOIMPLLib.DOProjectRoot), ByVal enumWorkingUnitRels As IEnumerable(Of ERGOPLANDOIMPLLib.DOProjectRoot)) As Dictionary(Of CE5_ProcessWorkplaceRelation_PMS, Microsoft.VisualBasic.Collection)
        ' key -> pairid
        ' value -> relation
        Dim dicStationRels As Dictionary(Of String, RelAttrPair) = lGetPairIdToRel(enumStationRels)
        ' Both sides are keyed by the pair id taken from each relation's 'internalbalancingdata'
        ' attribute; either call throws if an id is missing or duplicated on its side.
        Dim dicWorkingUnitRels As Dictionary(Of String, RelAttrPair) = lGetPairIdToRel(enumWorkingUnitRels)
        Dim dicPairResult As New Dictionary(Of CE5_ProcessWorkplaceRelation_PMS, Microsoft.VisualBasic.Collection)
        Dim stb As New System.Text.StringBuilder
        Dim bError As Boolean

        bError = False
        ' Matches each station relation to the working-unit relation with the same pair id. For
        ' example, station ids {A, B} and working unit ids {A, C} give the pair A, a missing
        ' working-unit relation for B, and a missing station relation for C.
        For Each kvp As KeyValuePair(Of String, RelAttrPair) In dicStationRels
            Dim relWorkingUnitRel As RelAttrPair = Nothing

            If dicWorkingUnitRels.TryGetValue(kvp.Key, relWorkingUnitRel) Then
                'Add to result
                dicPairResult.Add(New CE5_ProcessWorkplaceRelation_PMS(kvp.Value.m_bdoRelation, relWorkingUnitRel.m_bdoRelation), kvp.Value.m_colAttrValues)
                ' A matched id is removed from the working-unit map, so whatever is left after
                ' this loop has no station partner.
                dicWorkingUnitRels.Remove(kvp.Key)
            Else
                stb.AppendLine(CreateRelationErrorMessage(String.Format("Missing proc_runningon_plant-relation to working unit for pair id '{0}'. Existing relation to station:", kvp.Key), kvp.Value.m_bdoRelation))
                bError = True
            End If
        Next

        'process the remaining pairs
        For Each kvp As KeyValuePair(Of String, RelAttrPair) In dicWorkingUnitRels
            stb.AppendLine(CreateRelationErrorMessage(String.Format("Missing proc_runningon_plant-relation to station for pair id '{0}'. Existing relation oid working unit:", kvp.Key), kvp.Value.m_bdoRelation))
            bError = True
        Next

        ' The check uses the message length, which is non-empty exactly when bError was set, since
        ' each error appends a line.
        If stb.Length > 0 Then
            Throw New DataInconsistentException(TT("Unable to process working units because of missing relation(s)."), _
                                                TT("This problem can occur if data was modified outside of ALB."), _
                                                stb.ToString, Nothing)
        End If

        Return dicPairResult
    End Function

    ''' <summary>
    ''' Returns the pairid (if found) of the attribute colAttrValues.
    ''' </summary>
    ''' <param name="colAttrValues">The collection of relation attributes which must have an attribute 'internalbalancingdata'.</param>
    ''' <param name="sPairId">The value of the 5. entry of the 'internalbalancingdata'-attribute.</param>
    ''' <returns>true if pairid was found, othewise false.</returns>
    Private Function lTryGetPairId(ByVal colAttrValues As Microsoft.VisualBasic.Collection, ByRef sPairId As String) As Boolean
        ' Reads the 'internalbalancingdata' value from the relation's attribute collection by its
        ' name.
        Dim sInternalBalancingData As String = colAttrValues(sAttrNameInternalbalancingdata)

        ' sPairId is cleared first, so it stays Nothing on every False return.
        sPairId = Nothing
        If sInternalBalancingData Is Nothing Then
            Return False
        End If

        ' The value must hold at least five '|'-separated items before item 5 is taken as the pair
        ' id, so a value with only four items returns False.
        If oCMPASupport.gGetStringItemNo(sInternalBalancingData, "|") < 5 Then
            Return False
        End If

        sPairId = oCMPASupport.gGetStringItem(sInternalBalancingData, "|", 5)
        Return True
    End Function

    ''' <summary>
    ''' Returns a dictionary of relationpair id to relation and its attributes.
    ''' </summary>
    ''' <param name="enumRels">All relations to analyse.</param>
    ''' <returns>Returns a dictionary of relationpair id to relation and its attributes.</returns>
    Private Function lGetPairIdToRel(ByVal enumRels As IEnumerable(Of ERGOPLANDOIMPLLib.DOProjectRoot)) As Dictionary(Of String, RelAttrPair)
        ' Builds a map from pair id to relation plus attributes and collects every bad relation
        ' before failing, so one exception reports all of them.
        Dim dicResult As New Dictionary(Of String, RelAttrPair)
        Dim stb As New System.Text.StringBuilder
        Dim bError As Boolean

        bError = False
        For Each bdoRel As ERGOPLANDOIMPLLib.DOProjectRoot In enumRels
            Dim colAttrValues As Microsoft.VisualBasic.Collection
            Dim sPairId As String
            ' Attributes are read once here and kept in the RelAttrPair, so later steps do not
            ' read them from the relation again.
            colAttrValues = lGetRelationAttributes(bdoRel)

            If lTryGetPairId(colAttrValues, sPairId) Then
                Try
                    ' Add throws ArgumentException when a second relation has a pair id that is
                    ' already stored; the catch reports both relations.
                    dicResult.Add(sPairId, New RelAttrPair(bdoRel, colAttrValues))
                Catch ex As ArgumentException
                    'Out Put Relation Relation
                    stb.AppendFormat("Duplicate pair Id '{0}' of proc_runningon_plant relations:", sPairId)
                    stb.AppendLine()
                    stb.Append(CreateRelationErrorMessage(String.Empty, bdoRel))
                    ' Looks up the relation stored first under the same id, so the message shows
                    ' both relations that share it.
                    stb.Append(CreateRelationErrorMessage(String.Empty, dicResult(sPairId).m_bdoRelation))
                    stb.AppendLine()

                    bError = True
                End Try
            Else
                ' A relation without a readable pair id is recorded, and the loop goes on checking
                ' the remaining relations.
                stb.AppendLine(CreateRelationErrorMessage("Invalid format in 'internalbalancingdata'-attribute: Unable to extract pair id.", bdoRel))
                bError = True
            End If
        Next

        If bError Then
            'error case
            dicResult = Nothing
            ' Thrown only after all relations are checked; the message names the relation from the
            ' configured text for PT_PROC_RUNNINGON_PLANT, with sNameRelPRP passed to that lookup.
            Throw New DataInconsistentException(gFPrint(TT("Invalid data in attribute of '%1'-relation."), oConfig.GetPTValue(enumConfiguration.PT_PROC_RUNNINGON_PLANT, sNameRelPRP)), _
                                                TT("This problem can occur if data was modified outside of ALB."), _
                                                stb.ToString, Nothing)
        End If

        Return dicResult
    End Function

    ''' <summary>
    ''' Builds a text block with an optional heading line, then the details of the relation and of
    ''' its two related objects, each ending with a newline so blocks can be appended one after
    ''' another.
    ''' </summary>
    Private Function CreateRelationErrorMessage(ByVal sMessage As String, ByVal bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot) As String
        Dim stb As System.Text.StringBuilder
        ' An empty or Nothing message adds no heading line, which is how the pair and duplicate
        ' reports list bare relation blocks.
        If String.IsNullOrEmpty(sMessage) Then
            stb = New System.Text.StringBuilder()
        Else
            stb = New System.Text.StringBuilder(sMessage + System.Environment.NewLine)
        End If
        stb.AppendFormat("Relation: {0}", GetObjDetails(bdoRelation))
        stb.AppendLine()
        stb.Append("Relation Object 1: ")
        ' The related object is passed straight in; GetObjDetails writes a fixed note when it is
        ' Nothing.
        stb.Append(GetObjDetails(bdoRelation.GetAttribute(sAttrNameRelationobject1)))
        stb.AppendLine()
        stb.Append("Relation Object 2: ")
        stb.Append(GetObjDetails(bdoRelation.GetAttribute(sAttrNameRelationobject2)))
        stb.AppendLine()

        Return stb.ToString
    End Function

    ''' <summary>
    ''' Reads the id and three attributes for a readable one-line description used only in error
    ''' texts.
    ''' </summary>
    Private Function GetObjDetails(ByVal bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot) As String
        Dim stb As String = String.Empty
        Dim sOID As String = Nothing
        Dim sTablename As String = Nothing
        Dim sName As String = Nothing
        Dim sNicks As String = Nothing

        If bdoObject IsNot Nothing Then
            ' If a COM call fails, the values read before it are still printed and the rest stay
            ' Nothing, which String.Format shows as empty; a failure on 'nameshort' gives Oid and
            ' Name but empty Nameshort and Tablename, after the error line.
            Try
                sOID = bdoObject.GetId
                sName = bdoObject.GetAttribute("name")
                sNicks = bdoObject.GetAttribute("nameshort")
                sTablename = bdoObject.GetAttribute("tablename")
            Catch ex As System.Runtime.InteropServices.COMException
                stb = String.Format("Error while requesting object's attributes: {0}{1}", ex.Message, System.Environment.NewLine)
            End Try
            stb &= String.Format("Oid: '{0}', Name: '{1}', Nameshort: '{2}' Tablename: '{3}'", sOID, sName, sNicks, sTablename)
        Else
            stb = "Given object is nothing."
        End If

        Return stb
    End Function

End Class
