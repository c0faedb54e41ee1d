''' <summary>
''' Keeps CD_MaterialRelation objects in order in a 1-based VB Collection and finds them by relation
''' OID, real OID, material OID, material number or colour code. AddReference keys each entry by its
''' sOID and places it by X coordinate, at the front for instance-model parts, or at the end. Add
''' appends a new relation under an optional caller key, so keys and sOID can differ, which is why
''' the string indexer falls back to a scan. Most lookups are linear scans that return the first
''' match. Resort rebuilds the order through a temporary collection, and TearDown drops the store,
''' so it must be the last call on an instance.
''' </summary>
Friend Class CD_MaterialRelationNonKeyColl
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Holds the relations. Keys come from sOID in AddReference or from sKey in Add, and the
    ''' Collection throws on a duplicate key.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' if bDoNotSort is True then bInsertPartsForInstanceModelFirst is ignored -> this property is only known for instancemodels
    ''' </summary>
    ''' <param name="oMatRelation"></param>
    ''' <param name="bInsertPartsForInstanceModelFirst"></param>
    ''' <param name="bDoNotSort"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function AddReference(ByRef oMatRelation As CD_MaterialRelation, Optional ByRef bInsertPartsForInstanceModelFirst As Boolean = False, Optional ByRef bDoNotSort As Boolean = False) As CD_MaterialRelation

        ' Matches sOID ignoring case, like Collection keys, so a duplicate is caught here instead
        ' of making mCol.Add throw; the passed object is returned without being stored.
        If IsItem(oMatRelation.sOID) = True Then
            gDebugStop("Element is already in collection!!")
            AddReference = oMatRelation
            Exit Function
        End If

        Dim oOldMatRelation As CD_MaterialRelation
        Dim i As Integer
        Dim iCnt As Integer

        iCnt = Me.mCol.Count

        ' An empty collection or bDoNotSort skips every ordering rule and appends; the sorting
        ' branches need an existing element to compare against.
        If iCnt > 0 And bDoNotSort = False Then

            If bInsertPartsForInstanceModelFirst = False Then  'bIsInstanceModel = False

                Dim bAdded As Boolean
                'always sort by X-coordinate 
                For i = 1 To iCnt
                    oOldMatRelation = mCol.Item(i)

                    ' Inserts before the first element with a larger X, or with an equal X when
                    ' the new one has zero total length. Example: stored X values 10, 20, 30 and a
                    ' new X of 20: with nonzero length it goes before index 3 (after the existing
                    ' 20); with zero length it goes before index 2.
                    If oMatRelation.pGeometry.X < oOldMatRelation.pGeometry.X Or _
                                (oMatRelation.pGeometry.X = oOldMatRelation.pGeometry.X And oMatRelation.GetTotalLength = 0) Then

                        mCol.Add(oMatRelation, oMatRelation.sOID(), i, Nothing)
                        bAdded = True

                        Exit For
                    End If
                Next i
                ' No element had a larger X, so the new one goes after the current last element.
                If Not bAdded Then
                    mCol.Add(oMatRelation, oMatRelation.sOID(), Nothing, mCol.Count)
                End If

            ElseIf oMatRelation.bUsePartForInstanceModel Then
                ' Placed before index 1, so the most recently added instance-model part ends up
                ' first.
                mCol.Add(oMatRelation, oMatRelation.sOID(), 1, Nothing)
            Else
                mCol.Add(oMatRelation, oMatRelation.sOID(), Nothing, mCol.Count)
            End If
        Else

            mCol.Add(oMatRelation, oMatRelation.sOID(), Nothing, Nothing)
        End If

        AddReference = oMatRelation
    End Function

    Public Function Add(ByRef oMaterial As CD_Material, ByRef oContainerBunch As CD_ContainerBunch, Optional ByRef sKey As String = "") As CD_MaterialRelation

        ' The new relation is linked both ways with the material and appended without sorting.
        ' Without sKey it has no key, so it is reachable only by index or by scanning.
        Dim oNewMember As New CD_MaterialRelation

        'set the properties passed into the method
        oNewMember.oMaterial = oMaterial
        oMaterial.oMaterialRelation = oNewMember
        oNewMember.oContainerBunch = oContainerBunch
        If Len(sKey) = 0 Then
            mCol.Add(oNewMember)
        Else
            mCol.Add(oNewMember, sKey)
        End If

        'return the object created 
        Add = oNewMember
        oNewMember = Nothing

    End Function

    Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_MaterialRelation
        Get
            ' An index above Count yields Nothing instead of a Collection error.
            If mCol.Count >= vntIndexKey Then
                Item = mCol.Item(vntIndexKey)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_MaterialRelation
        Get
            Dim col As CD_MaterialRelation
            ' Tries the Collection key first (case-insensitive), then a case-sensitive scan on
            ' sOID for entries stored under another key or none.
            If mCol.Contains(vntIndexKey) Then
                Item = mCol.Item(vntIndexKey)
            Else
                For Each col In mCol
                    If col.sOID = vntIndexKey Then
                        Return col
                    End If
                Next
                gDebugStop("")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator

    End Function

    ''' <summary>
    ''' Removes only the first entry whose sOID equals the key, by position; no match leaves the
    ''' collection unchanged.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)

        Dim i, iCnt As Integer
        Dim oObj As CD_MaterialRelation

        iCnt = Me.mCol.Count

        For i = 1 To iCnt

            oObj = mCol.Item(i)

            If oObj.sOID = vntIndexKey Then
                ' Leaving at once matters: removal shifts later entries down, and the loop bound
                ' iCnt would then run past the end.
                Me.mCol.Remove(i)
                Exit Sub
            End If

        Next i

    End Sub

    Sub RemoveAll()

        Dim i As Integer

        ' Walks backwards so each removal only shifts entries that have already been visited.
        For i = Me.mCol.Count To 1 Step -1
            Me.mCol.Remove(i)
        Next

    End Sub

    Sub RemoveAllWithFloatingPositions()

        Dim i As Integer

        For i = Me.mCol.Count To 1 Step -1

            Dim oMatRel As CD_MaterialRelation = Me.mCol.Item(i)
            ' Entries with a fixed position or in a shelf are kept; all others are removed.
            If oMatRel.bFixPos = False And oMatRel.bIsInShelf = False _
                Then Me.mCol.Remove(i)

        Next

    End Sub


    ''' <summary>
    ''' Checks each top-level entry and then its collAllMatRelsForMaterial before moving to the next
    ''' entry, so a nested match can win over a later top-level one. Returns Nothing if nothing
    ''' matches.
    ''' </summary>
    Public Function GetObjFromOID(ByVal sOID As String) As Object

        GetObjFromOID = Nothing

        Dim oCD_MatRelation, oCD_MatRelation2 As CD_MaterialRelation

        For Each oCD_MatRelation In mCol

            If oCD_MatRelation.sOID = sOID Then
                GetObjFromOID = oCD_MatRelation
                Exit For
            End If

            If IsSomething(oCD_MatRelation.collAllMatRelsForMaterial) Then
                For Each oCD_MatRelation2 In oCD_MatRelation.collAllMatRelsForMaterial
                    If oCD_MatRelation2.sOID = sOID Then
                        GetObjFromOID = oCD_MatRelation2
                        Exit Function
                    End If
                Next
            End If

        Next
    End Function

    ''' <summary>
    ''' Same search order as GetObjFromOID, but compares sOIDReal.
    ''' </summary>
    Public Function GetObjFromRealOID(ByVal sOIDReal As String) As Object

        GetObjFromRealOID = Nothing

        Dim oCD_MatRelation, oCD_MatRelation2 As CD_MaterialRelation

        For Each oCD_MatRelation In mCol

            If oCD_MatRelation.sOIDReal = sOIDReal Then
                GetObjFromRealOID = oCD_MatRelation
                Exit For
            End If

            If IsSomething(oCD_MatRelation.collAllMatRelsForMaterial) Then
                For Each oCD_MatRelation2 In oCD_MatRelation.collAllMatRelsForMaterial
                    If oCD_MatRelation2.sOIDReal = sOIDReal Then
                        GetObjFromRealOID = oCD_MatRelation2
                        Exit Function
                    End If
                Next
            End If

        Next
    End Function

    Sub New()
        MyBase.New()
        mCol = New Collection
    End Sub


    ''' <summary>
    ''' Each member is torn down before the collection reference is released. Afterwards mCol is
    ''' Nothing, so the instance must not be used again.
    ''' </summary>
    Public Function TearDown() As Boolean

        Dim oLocal As CD_MaterialRelation
        TearDown = True
        For Each oLocal In mCol
            oLocal.TearDown()
        Next

        mCol = Nothing

    End Function

    ''' <summary>
    ''' Case-insensitive match on the relation's own sOID; returns False when none matches or the
    ''' collection is empty.
    ''' </summary>
    Function IsItem(ByVal sKey As String) As Boolean

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol

            'search key upper case
            If UCase(sKey) = UCase(oLocal.sOID) Then
                IsItem = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Entries without a material are skipped; the key is compared to the material's sOID, ignoring
    ''' case.
    ''' </summary>
    Function IsItemByMaterialID(ByRef sKey As String) As Boolean

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sKey) = UCase(oLocal.oMaterial.sOID) Then
                    IsItemByMaterialID = True
                    Exit For
                End If
            End If
        Next

    End Function

    Function IsItemByRealOIDAndColorCode(ByRef sKey As String, ByRef sColorCode As String) As Boolean

        Dim oLocal As CD_MaterialRelation
        Dim sKeyOfSameProcTempID As String

        ' The search key is mapped through GetOIDOfSameProcTempID only when IsSameProcID accepts
        ' it. Each stored sOID is always mapped, so both sides are compared in the same form.
        If oCDataMan.IsSameProcID(sKey) Then
            sKeyOfSameProcTempID = oCDataMan.GetOIDOfSameProcTempID(sKey)
        Else
            sKeyOfSameProcTempID = sKey
        End If

        For Each oLocal In mCol

            'search key upper case
            If oCDataMan.GetOIDOfSameProcTempID(oLocal.sOID) = sKeyOfSameProcTempID Then
                ' Colour codes are compared ignoring case here, unlike
                ' GetItemByMaterialNumberAndColorCode.
                If UCase(sColorCode) = UCase(oLocal.sColourCode) Then
                    IsItemByRealOIDAndColorCode = True
                    Exit For
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the first relation whose material sOID matches, ignoring case, or Nothing.
    ''' </summary>
    Public Function GetItemByMaterialID(ByRef sKey As String) As CD_MaterialRelation

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sKey) = UCase(oLocal.oMaterial.sOID) Then
                    GetItemByMaterialID = oLocal
                    Exit Function
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Compares the material number, ignoring case; entries without a material are skipped.
    ''' </summary>
    Function IsItemByMaterialNumber(ByRef sKey As String) As Boolean

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sKey) = UCase(oLocal.oMaterial.sNumber) Then
                    IsItemByMaterialNumber = True
                    Exit For
                End If
            End If
        Next

    End Function

    Public Function GetItemByMaterialNumber(ByRef sKey As String) As CD_MaterialRelation

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sKey) = UCase(oLocal.oMaterial.sNumber) Then
                    Return oLocal
                End If
            End If
        Next

    End Function

    Public Function GetItemByMaterialNumberAndColorCode(ByRef sNumber As String, ByRef sColorCode As String) As CD_MaterialRelation

        Dim oLocal As CD_MaterialRelation

        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sNumber) = UCase(oLocal.oMaterial.sNumber) And sColorCode = oLocal.sColourCode Then
                    Return oLocal
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' first tries to get the Material by sOID -> if found nothing it will try by Number or if colorcode > 0 try by ItemByMaterialNumberAndColorCode
    ''' </summary>
    ''' <param name="sOID"></param>
    ''' <param name="sNumber"></param>
    ''' <param name="sColorCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemByMaterialOIDAndNumber(ByRef sOID As String, ByRef sNumber As String, Optional ByRef sColorCode As String = "") As CD_MaterialRelation

        Dim bItemFoundByOID As Boolean
        bItemFoundByOID = False
        ' The match by material OID is kept only if its number matches exactly (case-sensitive)
        ' and, when sColorCode is given, its colour code matches too.
        GetItemByMaterialOIDAndNumber = GetItemByMaterialID(sOID)

        If IsSomething(GetItemByMaterialOIDAndNumber) Then
            If GetItemByMaterialOIDAndNumber.oMaterial.sNumber = sNumber Then
                If Len(sColorCode) > 0 Then
                    If GetItemByMaterialOIDAndNumber.sColourCode = sColorCode Then bItemFoundByOID = True
                Else
                    bItemFoundByOID = True
                End If
            End If
        End If

        ' Example: OID "A" is found but stored with colour "red" while "blue" is requested, so the
        ' OID hit is dropped and the number plus colour search decides. That search may return
        ' Nothing.
        If GetItemByMaterialOIDAndNumber Is Nothing Or bItemFoundByOID = False Then 'get it by number 
            If Len(sColorCode) > 0 Then 'we have found that we have the same OID for different Colorcodes
                GetItemByMaterialOIDAndNumber = GetItemByMaterialNumberAndColorCode(sNumber, sColorCode)
            Else
                GetItemByMaterialOIDAndNumber = GetItemByMaterialNumber(sNumber)
            End If
        End If
    End Function

    ''' <summary>
    ''' Matches the relation's sOID, ignoring case, but only among entries that have a material;
    ''' others are never returned.
    ''' </summary>
    Public Function GetItem(ByRef sKey As String) As CD_MaterialRelation

        Dim oLocal As CD_MaterialRelation


        For Each oLocal In mCol
            If IsSomething(oLocal.oMaterial) Then
                'search key upper case
                If UCase(sKey) = UCase(oLocal.sOID) Then
                    Return oLocal
                End If
            End If
        Next

    End Function


    ''' <summary>
    ''' Re-applies the ordering rules of AddReference with default arguments, so after clearing each
    ''' entry is placed by X coordinate. The order coming out of the temporary collection decides
    ''' ties.
    ''' </summary>
    Public Sub Resort()

        Dim oTemp As New CD_MaterialRelationColl

        For Each oMatRelation As CD_MaterialRelation In mCol
            oTemp.AddReference(oMatRelation)
        Next

        ' Clearing first is needed because AddReference would otherwise see every entry as a
        ' duplicate and skip it.
        RemoveAll()  'als clear

        For Each oMatRelation As CD_MaterialRelation In oTemp
            AddReference(oMatRelation)
        Next

        ' Empties the temporary collection once its entries have been moved back.
        oTemp.RemoveAll()
    End Sub

End Class
