''' <summary>
''' Groups material relations by their unique part-container ID, keeping for each ID a list of
''' entries that pair the relation with the station and container area it was resolved to. Add and
''' AddNew work out that station and area from one of three sources: the relation's own container
''' area, its shelf's parent relation, or its container bunch's workplace. They then append to the
''' list for the key, or start a new key. The Contains methods resolve the same location for a query
''' relation, fetch the key's list through WithKey and return the first stored relation at the same
''' station or container area; the older variants also require IsMaterialPlanningSame. Lookups are
''' linear scans over keys and then over entries, and keys keep their insertion order.
''' </summary>
Class CD_MaterialRelationMultiMap
    Inherits System.Object
    ' this is a multimap implementation using an arraylist. A better propabaly faster solution is to use a hashmap / perhaps
    ' a SortedList () of an Arraylist. Those solutions should be investigated later.

    Private multimap_ As ArrayList = New ArrayList

    '------------------------------------------------------
    Public Function ContainsInStation(ByRef oMatRelation As CD_MaterialRelation) As CD_MaterialRelation
        'returns the matrelation with the same if the same
        ' Check whether MatRelation is already in the multimap in the given station.

        ' get elements of the station
        Dim sOICStation As String
        With oMatRelation
            ' Only entries under the same part-container ID are candidates; Nothing here means the
            ' key was never added, and the method then falls through to return Nothing.
            Dim oStationList As ArrayList = WithKey(.GetUniquePartContainerID)

            ' A relation with its own container area that is not on a shelf uses that area's
            ' station. A shelved relation uses the station of its shelf's parent relation, leaving
            ' sOICStation unassigned when the parent or its area is missing. Otherwise the station
            ' comes from the container bunch's process workplace.
            If IsSomething(.oContainerArea) And Not oMatRelation.bIsInShelf Then
                sOICStation = oMatRelation.oContainerArea.oStation.sOIDReal
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation.sOID
                End If
            Else
                sOICStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.sOIDReal()
            End If

            If IsSomething(oStationList) Then
                For Each CStationCont As StationWithContWithMatReln In oStationList
                    ' AndAlso guards the entry's station, so entries stored without one (a shelved
                    ' relation whose parent had no area) are skipped. The first entry at the same
                    ' station whose material planning matches wins, even if later entries also
                    ' match.
                    If IsSomething(CStationCont.m_oStation_) AndAlso CStationCont.m_oStation_.sOIDReal = sOICStation Then
                        If CStationCont.m_oMatReln_.IsMaterialPlanningSame(oMatRelation) Then
                            Return CStationCont.m_oMatReln_
                        End If
                    End If
                Next
            End If
        End With

        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike ContainsInStation, a relation with no container area may take one from its outside
    ''' corner, and a match needs only the same station, with no IsMaterialPlanningSame check.
    ''' </summary>
    Public Function ContainsInStationNew(ByRef oMatRelation As CD_MaterialRelation) As CD_MaterialRelation
        'returns the matrelation with the same if the same
        ' Check whether MatRelation is already in the multimap in the given station.

        ' get elements of the station
        Dim sOICStation As String
        With oMatRelation
            Dim oStationList As ArrayList = WithKey(.GetUniquePartContainerID)

            Dim oContainerArea As CD_ContainerArea
            If IsSomething(.oContainerArea) Then
                oContainerArea = oMatRelation.oContainerArea
            ElseIf IsSomething(.oOutsideCorner) Then
                oContainerArea = oMatRelation.oOutsideCorner.oContainerArea
            End If

            ' Uses the area picked above, so a relation placed only through an outside corner
            ' resolves by that corner's area instead of falling to the container-bunch branch.
            If IsSomething(oContainerArea) And Not oMatRelation.bIsInShelf Then
                sOICStation = oContainerArea.oStation.sOIDReal
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation.sOID
                End If
                ' Runs after the container-area check, so when the parent relation has both, the
                ' outside corner's station replaces the one set just above.
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oOutsideCorner) Then
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea.oStation.sOID
                End If
            Else
                sOICStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.sOIDReal()
            End If

            If IsSomething(oStationList) Then
                For Each CStationCont As StationWithContWithMatReln In oStationList
                    If IsSomething(CStationCont.m_oStation_) AndAlso CStationCont.m_oStation_.sOIDReal = sOICStation Then
                        ' Returns the earliest added entry at the station. Example: A is added at
                        ' S1, then B at S2, both under key K; a query for K at S2 returns B, and a
                        ' later C added at S2 would never be returned by this method.
                        Return CStationCont.m_oMatReln_
                    End If
                Next
            End If
        End With

        Return Nothing
    End Function
    '------------------------------------------------------
    Public Function ContainsInContArea(ByRef oMatRelation As CD_MaterialRelation) As CD_MaterialRelation
        'returns the matrelation with the same if the same
        ' Check whether MatRelation is already in the multimap in the given station.

        ' get elements of the station
        Dim sOICContArea As String
        Dim sOICStation As String
        With oMatRelation
            Dim oStationList As ArrayList = WithKey(.GetUniquePartContainerID)

            ' Resolves both the container area and its station through the same three branches as
            ' ContainsInStation; in the bunch branch the area is the workplace station's area for
            ' the bunch's side.
            If IsSomething(.oContainerArea) And Not oMatRelation.bIsInShelf Then
                sOICContArea = oMatRelation.oContainerArea.sOIDReal()
                sOICStation = oMatRelation.oContainerArea.oStation.sOIDReal()
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    sOICContArea = oMatRelation.oShelf.oFatherMatRel.oContainerArea.sOID
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation.sOID
                End If
            Else
                sOICContArea = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.oContainerBunch.eSide).sOIDReal()
                sOICStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.sOIDReal()
            End If

            If IsSomething(oStationList) Then
                For Each CStationCont As StationWithContWithMatReln In oStationList
                    ' A match needs the same station, the same container area and an area side
                    ' equal to the query relation's eSide, then the same material planning; the
                    ' first such entry is returned.
                    If IsSomething(CStationCont.m_oStation_) AndAlso IsSomething(CStationCont.m_oContArea_) AndAlso CStationCont.m_oStation_.sOIDReal = sOICStation And CStationCont.m_oContArea_.sOIDReal = sOICContArea And CStationCont.m_oContArea_.eSide = oMatRelation.eSide Then
                        If CStationCont.m_oMatReln_.IsMaterialPlanningSame(oMatRelation) Then
                            Return CStationCont.m_oMatReln_
                        End If
                    End If
                Next
            End If
        End With
        Return Nothing
    End Function
    '------------------------------------------------------
    Public Function ContainsInContAreaNew(ByRef oMatRelation As CD_MaterialRelation) As CD_MaterialRelation
        'returns the matrelation with the same if the same
        ' Check whether MatRelation is already in the multimap in the given station.

        ' get elements of the station
        Dim sOICContArea As String
        Dim sOICStation As String
        With oMatRelation
            Dim oStationList As ArrayList = WithKey(.GetUniquePartContainerID)

            Dim oContainerArea As CD_ContainerArea
            If IsSomething(.oContainerArea) Then
                oContainerArea = oMatRelation.oContainerArea
            ElseIf IsSomething(.oOutsideCorner) Then
                oContainerArea = oMatRelation.oOutsideCorner.oContainerArea
            End If

            ' Area choice as in ContainsInStationNew: the relation's own area, else its outside
            ' corner's area, and with neither, the bunch branch below.
            If IsSomething(oContainerArea) And Not oMatRelation.bIsInShelf Then
                sOICContArea = oContainerArea.sOIDReal()
                sOICStation = oContainerArea.oStation.sOIDReal()
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    sOICContArea = oMatRelation.oShelf.oFatherMatRel.oContainerArea.sOID
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation.sOID
                End If
                ' Checked after the container-area case, so the parent's outside corner wins when
                ' both are present, replacing area and station together.
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oOutsideCorner) Then
                    sOICContArea = oMatRelation.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea.sOID
                    sOICStation = oMatRelation.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea.oStation.sOID
                End If
            Else
                sOICContArea = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.oContainerBunch.eSide).sOIDReal()
                sOICStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.sOIDReal()
            End If

            If IsSomething(oStationList) Then
                For Each CStationCont As StationWithContWithMatReln In oStationList
                    ' Matches on station, area and side only, with no material planning
                    ' comparison, returning the earliest added entry.
                    If IsSomething(CStationCont.m_oStation_) AndAlso IsSomething(CStationCont.m_oContArea_) AndAlso CStationCont.m_oStation_.sOIDReal = sOICStation And CStationCont.m_oContArea_.sOIDReal = sOICContArea And CStationCont.m_oContArea_.eSide = oMatRelation.eSide Then
                        Return CStationCont.m_oMatReln_
                    End If
                Next
            End If
        End With
        Return Nothing
    End Function
    '------------------------------------------------------
    Public Function WithKey(ByRef key As Object) As ArrayList

        ' Stays Nothing when no pair has the key, which the Add and Contains methods use to tell a
        ' new key from an existing one.
        Dim oList As ArrayList = Nothing

        For Each CPair As MultiMapPair In multimap_
            ' The key is compared with = on Object, so equality is decided late-bound on the
            ' runtime values; the first equal pair ends the scan.
            If key = CPair.key_ Then
                ' this entry needs to change
                oList = CPair.elements_
                Exit For
            End If
        Next

        ' Returns the pair's own list, not a copy, so items a caller adds to it, as Add does, land
        ' in the map directly.
        Return oList

    End Function
    '------------------------------------------------------
    Friend ReadOnly Property CollMatRelations() As CD_MaterialRelationColl
        Get
            ' Builds a fresh collection on each read, walking keys in insertion order and each
            ' key's entries in insertion order; each stored relation is handed to AddReference
            ' with both flags False.
            Dim oResColl As New CD_MaterialRelationColl
            Dim oPair As MultiMapPair
            Dim oEntry As StationWithContWithMatReln


            For Each oPair In multimap_
                For Each oEntry In oPair.elements_
                    oResColl.AddReference(oEntry.m_oMatReln_, False, False)
                Next

            Next


            Return oResColl
        End Get
    End Property
    '------------------------------------------------------
    Public Sub Add(ByVal oMatRelation As CD_MaterialRelation)
        Dim oStation As CD_Station = Nothing
        Dim oContAreaToAdd As CD_ContainerArea = Nothing
        With oMatRelation
            ' Same three-way resolution as ContainsInContArea; a shelved relation whose parent or
            ' parent's area is missing is stored with Nothing for both station and area.
            If IsSomething(.oContainerArea) And Not oMatRelation.bIsInShelf Then
                oStation = oMatRelation.oContainerArea.oStation
                oContAreaToAdd = oMatRelation.oContainerArea
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    oStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation
                    oContAreaToAdd = oMatRelation.oShelf.oFatherMatRel.oContainerArea
                End If
            Else
                oStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation
                oContAreaToAdd = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.oContainerBunch.eSide)
            End If
        End With


        ' Appending to an existing key's list needs no further update because WithKey hands back
        ' the live list.
        Dim oStationList As ArrayList = WithKey(oMatRelation.GetUniquePartContainerID)

        If IsSomething(oStationList) Then
            Dim oStaWithCont As New StationWithContWithMatReln(oStation, oContAreaToAdd, oMatRelation)
            oStationList.Add(oStaWithCont)
        Else
            ' A new key gets a pair whose constructor already holds this relation as its first
            ' entry, so every pair starts with one entry.
            Dim mapPair As New MultiMapPair(oMatRelation.GetUniquePartContainerID, oStation, oContAreaToAdd, oMatRelation)
            multimap_.Add(mapPair)
        End If

    End Sub
    '------------------------------------------------------
    Public Sub AddNew(ByVal oMatRelation As CD_MaterialRelation)
        Dim oStation As CD_Station = Nothing
        Dim oContAreaToAdd As CD_ContainerArea = Nothing
        With oMatRelation
            Dim oContainerArea As CD_ContainerArea
            ' Resolves station and area as the New lookup methods do, so relations added here are
            ' found by ContainsInStationNew and ContainsInContAreaNew under the same
            ' outside-corner rules.
            If IsSomething(.oContainerArea) Then
                oContainerArea = oMatRelation.oContainerArea
            ElseIf IsSomething(.oOutsideCorner) Then
                oContainerArea = oMatRelation.oOutsideCorner.oContainerArea
            End If

            If IsSomething(oContainerArea) And Not oMatRelation.bIsInShelf Then
                oStation = oContainerArea.oStation
                oContAreaToAdd = oContainerArea
            ElseIf oMatRelation.bIsInShelf Then
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oContainerArea) Then
                    oStation = oMatRelation.oShelf.oFatherMatRel.oContainerArea.oStation
                    oContAreaToAdd = oMatRelation.oShelf.oFatherMatRel.oContainerArea
                End If
                ' Overrides the container-area result when the parent relation also has an outside
                ' corner.
                If IsSomething(oMatRelation.oShelf.oFatherMatRel) AndAlso IsSomething(oMatRelation.oShelf.oFatherMatRel.oOutsideCorner) Then
                    oStation = oMatRelation.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea.oStation
                    oContAreaToAdd = oMatRelation.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea
                End If
            Else
                oStation = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation
                oContAreaToAdd = oMatRelation.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMatRelation.oContainerBunch.eSide)
            End If
        End With


        Dim oStationList As ArrayList = WithKey(oMatRelation.GetUniquePartContainerID)

        If IsSomething(oStationList) Then
            Dim oStaWithCont As New StationWithContWithMatReln(oStation, oContAreaToAdd, oMatRelation)
            oStationList.Add(oStaWithCont)
        Else
            Dim mapPair As New MultiMapPair(oMatRelation.GetUniquePartContainerID, oStation, oContAreaToAdd, oMatRelation)
            multimap_.Add(mapPair)
        End If

    End Sub
    '------------------------------------------------------
    Friend ReadOnly Property Keys() As ArrayList
        Get
            ' A new list on each read, with one key per pair; because Add reuses an existing pair
            ' for a known key, each key appears once.
            Dim key As ArrayList = New ArrayList
            Dim oPair As MultiMapPair

            For Each oPair In multimap_
                key.Add(oPair.key_)
            Next

            Return key
        End Get
    End Property
    '------------------------------------------------------
    Friend ReadOnly Property Count() As Integer
        Get
            ' Counts distinct keys, not stored relations: two relations added under one key give
            ' 1.
            Return multimap_.Count
        End Get
    End Property
    '------------------------------------------------------
    Public Sub RemoveAll()
        ' Each inner list is cleared before the outer list, so a list a caller still holds from
        ' WithKey is emptied too rather than left with its old entries.
        For i As Integer = multimap_.Count - 1 To 0 Step -1
            Dim keyList As MultiMapPair = CType(multimap_(i), MultiMapPair)
            If Not keyList Is Nothing Then
                keyList.elements_.Clear()
            End If
        Next
        multimap_.Clear()
    End Sub
    '------------------------------------------------------
    Friend Class StationWithContWithMatReln
        ''' <summary>
        ''' Location the relation was resolved to when added; station and area may be Nothing for a
        ''' shelved relation with no resolvable parent area.
        ''' </summary>
        Public m_oStation_ As CD_Station
        Public m_oContArea_ As CD_ContainerArea
        Public m_oMatReln_ As CD_MaterialRelation

        Public Sub New(ByRef oStation As CD_Station, ByRef oContArea As CD_ContainerArea, _
                     ByRef oMatReln As CD_MaterialRelation)

            m_oStation_ = oStation
            m_oContArea_ = oContArea
            m_oMatReln_ = oMatReln

        End Sub
    End Class
    '------------------------------------------------------
    Friend Class MultiMapPair
        ''' <summary>
        ''' Value from GetUniquePartContainerID, matched against query keys in WithKey.
        ''' </summary>
        Public key_ As Object
        ''' <summary>
        ''' Created with the pair and filled with StationWithContWithMatReln entries, one per added
        ''' relation.
        ''' </summary>
        Public elements_ As ArrayList = New ArrayList

        Public Sub New(ByRef key As Object, ByRef oStation As CD_Station, ByRef oContArea As CD_ContainerArea, ByRef oMatRelation As CD_MaterialRelation)

            Dim staCont As New StationWithContWithMatReln(oStation, oContArea, oMatRelation)
            key_ = key
            elements_.Add(staCont)

        End Sub
    End Class
    '------------------------------------------------------
End Class
