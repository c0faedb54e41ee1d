' Keeps an ordered list of material relations in one VB Collection, mCol, which every method reads
' and changes. Each add method picks both a position (sorted by X, instance-model relations first,
' a given position, or the end) and a key (sOID, a caller's unique ID, GetUniquePartContainerID,
' or none). Lookups either use the collection key or scan every item by sOID, sOIDReal, material
' OID or number, colour code, or unique part container ID. Because the key depends on how an item
' was added, key-based lookups such as IsItemByUnqId find only items keyed that way, while the
' scans find items whatever their key. Resort rebuilds the whole order through AddReference.
Imports QIS.OM
Imports QIS.TP
Imports QIS.CS
Imports QIS.DM
Imports QIS.Basic5
Imports QIS.POC
Imports QIS.OI


Friend Class CD_MaterialRelationColl
    Implements IEnumerable
    ''' <summary>
    ''' Holds the relations in 1-based order, and that order is what indexing and For Each see.
    ''' Collection keys are matched without regard to case, and adding a key that is already present
    ''' throws, so most add methods first run the sOID scan in IsItem.
    ''' </summary>
    Dim mCol As Collection

    ''' <summary>
    ''' Refuses a relation whose sOID is already in the list: it calls gDebugStop and returns
    ''' Nothing. Otherwise the relation is keyed by sOID. In the default sorted mode, X stays
    ''' ascending: the relation goes before the first item with a larger X, or before the first
    ''' equal X when its GetTotalLength is 0. Example: with X values 10, 20, 30, a new X of 20 with
    ''' length 5 lands at index 3; with length 0 it lands at index 2, ahead of the old 20.
    ''' </summary>
    Friend Function AddReference(ByRef oMatRelation As CD_MaterialRelation, Optional ByRef bInsertPartsForInstanceModelFirst As Boolean = False, Optional ByRef bDoNotSort As Boolean = False) As CD_MaterialRelation
        Dim nCount As Integer
        Dim lIndex As Integer
        Dim bIsInserted As Boolean

        If IsItem(oMatRelation.sOID) Then
            gDebugStop("Element is already in collection!!")
            AddReference = Nothing
            Exit Function
        Else
            nCount = mCol.Count
            'if there are more than one items in the collection: put all items in order
            If nCount > 0 And Not bDoNotSort Then
                If Not bInsertPartsForInstanceModelFirst Then
                    Dim oTmpMat As CD_MaterialRelation
                    'for normal stations: compare the x-length and sort the smaller to the back of the list
                    For lIndex = 1 To nCount
                        oTmpMat = mCol.Item(lIndex)
                        If oMatRelation.pGeometry.X < oTmpMat.pGeometry.X _
                        Or (oMatRelation.pGeometry.X = oTmpMat.pGeometry.X And oMatRelation.GetTotalLength = 0) Then 'item was smaller then sort in the list (now bigger..) or item was bigger then standard item then insert before the bigger item
                            mCol.Add(oMatRelation, oMatRelation.sOID(), lIndex)
                            bIsInserted = True
                            Exit For
                        End If
                    Next

                    'it is possible that the component is as small as the smallest in the list, so add at the end
                    If Not bIsInserted Then mCol.Add(oMatRelation, oMatRelation.sOID(), , mCol.Count)
                Else 'for instance station: all parts with InstModels are put at the front in their sort order
                    ' Each flagged relation goes to index 1, so flagged relations gather at the
                    ' front with the most recently added first. Unflagged relations are appended.
                    If oMatRelation.bUsePartForInstanceModel Then 'so to find the good index, check boolean and add just after the first item that is not for instmodel
                        mCol.Add(oMatRelation, oMatRelation.sOID(), 1)
                    Else
                        mCol.Add(oMatRelation, oMatRelation.sOID(), , mCol.Count)
                    End If
                End If
            Else
                ' An empty list or bDoNotSort gives a plain append in arrival order.
                mCol.Add(oMatRelation, oMatRelation.sOID)
            End If
            AddReference = oMatRelation
        End If
    End Function

    ''' <summary>
    ''' Places the relation exactly as AddReference does, but keys it by sUnqID. The duplicate check
    ''' still scans sOID, so a relation whose sOID is already present is refused even under a new
    ''' unique ID. A repeated sUnqID with a new sOID passes the check and throws from
    ''' Collection.Add.
    ''' </summary>
    Friend Function AddUniqueReference(ByRef oMatRelation As CD_MaterialRelation, ByRef sUnqID As String, Optional ByRef bInsertPartsForInstanceModelFirst As Boolean = False, Optional ByRef bDoNotSort As Boolean = False) As CD_MaterialRelation
        Dim nCount As Integer
        Dim lIndex As Integer
        Dim bIsInserted As Boolean

        If IsItem(oMatRelation.sOID) Then
            gDebugStop("Element is already in collection!!")
            Return Nothing
        Else
            nCount = mCol.Count
            'if there are more than one items in the collection: put all items in order
            If nCount > 0 And Not bDoNotSort Then
                If Not bInsertPartsForInstanceModelFirst Then
                    Dim oTmpMat As CD_MaterialRelation
                    'for normal stations: compare the x-length and sort the smaller to the back of the list
                    For lIndex = 1 To nCount
                        oTmpMat = mCol.Item(lIndex)
                        If oMatRelation.pGeometry.X < oTmpMat.pGeometry.X _
                        Or (oMatRelation.pGeometry.X = oTmpMat.pGeometry.X And oMatRelation.GetTotalLength = 0) Then 'item was smaller then sort in the list (now bigger..) or item was bigger then standard item then insert before the bigger item
                            mCol.Add(oMatRelation, sUnqID, lIndex)
                            bIsInserted = True
                            Exit For
                        End If
                    Next

                    'it is possible that the component is as small as the smallest in the list, so add at the end
                    If Not bIsInserted Then mCol.Add(oMatRelation, sUnqID, , mCol.Count)
                Else 'for instance station: all parts with InstModels are put at the front in their sort order
                    If oMatRelation.bUsePartForInstanceModel Then 'so to find the good index, check boolean and add just after the first item that is not for instmodel
                        mCol.Add(oMatRelation, sUnqID, 1)
                    Else
                        mCol.Add(oMatRelation, sUnqID, , mCol.Count)
                    End If
                End If
            Else
                mCol.Add(oMatRelation, sUnqID)
            End If
            Return oMatRelation
        End If
    End Function

    ''' <summary>
    ''' Inserts before lBeforePosition without sorting; the default of 1 puts it at the front. It is
    ''' keyed by sOID and uses the same sOID duplicate check.
    ''' </summary>
    Function AddReferenceAtBegining(ByRef oMatRelation As CD_MaterialRelation, Optional ByRef lBeforePosition As Integer = 1) As CD_MaterialRelation
        If IsItem(oMatRelation.sOID) Then
            gDebugStop("Element is already in collection!!")
            Return Nothing
        Else
            mCol.Add(oMatRelation, oMatRelation.sOID, lBeforePosition)
            Return oMatRelation
        End If
    End Function

    ''' <summary>
    ''' Runs no duplicate check, so a key that is already present makes Collection.Add throw. An
    ''' empty sUnqId keys the item by GetUniquePartContainerID; a non-empty one keys it by sOID.
    ''' </summary>
    Function AddUnqReferenceAtBegining(ByRef oMatRelation As CD_MaterialRelation, Optional ByRef sUnqId As String = "", Optional ByRef lBeforePosition As Integer = 1) As CD_MaterialRelation
        If String.IsNullOrEmpty(sUnqId) Then
            mCol.Add(oMatRelation, oMatRelation.GetUniquePartContainerID, lBeforePosition)
        Else
            mCol.Add(oMatRelation, oMatRelation.sOID, lBeforePosition)
        End If
        Return oMatRelation
    End Function

    ''' <summary>
    ''' Appends after the current last item, keyed by sOID, after the sOID duplicate check.
    ''' </summary>
    Function AddReferenceAtEnd(ByRef oMatRelation As CD_MaterialRelation, Optional ByRef lAfterPosition As Integer = 1) As CD_MaterialRelation
        If IsItem(oMatRelation.sOID) Then
            gDebugStop("Element is already in collection!!")
            Return Nothing
        Else
            mCol.Add(oMatRelation, oMatRelation.sOID, , mCol.Count)
            Return oMatRelation
        End If
    End Function


    ''' <summary>
    ''' Creates a new relation and links it both ways with the material, so the material's
    ''' oMaterialRelation points back to it. It attaches the container bunch and appends the
    ''' relation. Without sKey the item has no key, so the key paths of IsItemByUnqId and
    ''' Item(String) miss it and only the scans find it.
    ''' </summary>
    Function Add(ByRef oMaterial As CD_Material, ByRef oContainerBunch As CD_ContainerBunch, Optional ByRef sKey As String = "") As CD_MaterialRelation
        Dim oMatRelation As CD_MaterialRelation

        oMatRelation = New CD_MaterialRelation
        oMatRelation.oMaterial = oMaterial
        oMaterial.oMaterialRelation = oMatRelation
        oMatRelation.oContainerBunch = oContainerBunch

        If Len(sKey) = 0 Then
            mCol.Add(oMatRelation)
        Else
            mCol.Add(oMatRelation, sKey)
        End If

        Add = oMatRelation
        oMatRelation = Nothing
    End Function

    ''' <summary>
    ''' An index below 1 or above Count returns Nothing instead of throwing.
    ''' </summary>
    Default ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_MaterialRelation
        Get
            If mCol.Count < vntIndexKey Or vntIndexKey <= 0 Then Return Nothing Else Return mCol.Item(vntIndexKey)
        End Get
    End Property

    ''' <summary>
    ''' Tries the collection key first. It then scans for an equal sOID, which also finds items
    ''' keyed by another ID or added without a key. A miss calls gDebugStop and returns Nothing.
    ''' </summary>
    Default ReadOnly Property Item(ByVal vntIndexKey As String) As CD_MaterialRelation
        Get
            Dim oMatRel As CD_MaterialRelation

            If mCol.Contains(vntIndexKey) Then
                Return mCol.Item(vntIndexKey)
            Else
                For Each oMatRel In mCol
                    If oMatRel.sOID = vntIndexKey Then
                        Return oMatRel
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

    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Sub Remove(ByRef vntIndex As Integer)
        ' Checks the index range with IsItem(Integer); an index outside it only calls gDebugStop.
        If IsItem(vntIndex) Then mCol.Remove(vntIndex) Else gDebugStop("Remove: Objekt nicht in Liste!")
    End Sub

    ''' <summary>
    ''' Removes only the first item whose sOID equals vntKey, by position, so it works whatever key
    ''' the item was added with. If nothing matches, nothing happens.
    ''' </summary>
    Sub Remove(ByRef vntKey As String)
        Dim lLoop As Integer
        Dim lCount As Integer
        Dim oMatRel As CD_MaterialRelation

        lCount = mCol.Count

        For lLoop = 1 To lCount
            oMatRel = mCol.Item(lLoop)
            If oMatRel.sOID = vntKey Then
                mCol.Remove(lLoop)
                ' Leaving right after the removal matters: the loop bound was fixed before the
                ' list shrank, so continuing would index past the end.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the 1-based position the removed item held. It also returns 1 when nothing matched,
    ''' so a result of 1 alone does not prove that anything was removed.
    ''' </summary>
    Function RemoveByIndex(ByRef vntKey As String) As Integer
        Dim lLoop As Integer
        Dim lCount As Integer
        Dim lPos As Integer
        Dim oMGR As CD_MaterialRelation

        lPos = 1

        lCount = mCol.Count

        For lLoop = 1 To lCount
            oMGR = mCol.Item(lLoop)
            If oMGR.sOID = vntKey Then
                mCol.Remove(lLoop)
                lPos = lLoop
                Exit For
            End If
        Next

        Return lPos
    End Function

    ''' <summary>
    ''' Removes the first item whose GetUniquePartContainerID equals sUnqID, leaving at once for the
    ''' same fixed-bound reason as Remove.
    ''' </summary>
    Sub RemoveUnqPrt(ByRef sUnqID As String)
        Dim lLoop As Integer
        Dim lCount As Integer
        Dim oMatRel As CD_MaterialRelation

        lCount = mCol.Count

        For lLoop = 1 To lCount
            oMatRel = mCol.Item(lLoop)
            If oMatRel.GetUniquePartContainerID = sUnqID Then
                mCol.Remove(lLoop)
                Exit Sub
            End If
        Next
    End Sub

    Sub RemoveAll()
        Dim lCount As Integer
        lCount = mCol.Count
        ' Removes from the last index down, so each removal leaves the lower indices still to be
        ' visited unchanged.
        While lCount >= 1
            mCol.Remove(lCount)
            lCount -= 1
        End While
    End Sub
    
    Sub RemoveAllWithFloatingPositions()
        Dim lCount As Integer
        Dim oMatRel As CD_MaterialRelation
        lCount = mCol.Count
        ' Walks backwards so a removal never shifts an index not yet visited. Every relation with
        ' bFixPos or bIsInShelf set is kept.
        While lCount >= 1
            oMatRel = mCol.Item(lCount)
            If Not oMatRel.bFixPos And Not oMatRel.bIsInShelf Then
                mCol.Remove(lCount)
            End If
            lCount -= 1
        End While
    End Sub

    ''' <summary>
    ''' Checks each top-level relation, then its collAllMatRelsForMaterial one level deep, before
    ''' moving to the next one. A nested match under an earlier relation therefore wins over a
    ''' top-level match further down, and deeper levels are not searched.
    ''' </summary>
    Function GetObjFromOID(ByVal sOID As String) As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation

        For Each oMatRel In mCol
            If oMatRel.sOID = sOID Then Return oMatRel
            If IsSomething(oMatRel.collAllMatRelsForMaterial) Then
                Dim oMatRelInternal As CD_MaterialRelation
                For Each oMatRelInternal In oMatRel.collAllMatRelsForMaterial
                    If oMatRelInternal.sOID = sOID Then Return oMatRelInternal
                Next
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Searches in the same order as GetObjFromOID, but compares sOIDReal.
    ''' </summary>
    Function GetObjFromRealOID(ByVal sOIDReal As String) As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation

        For Each oMatRel In mCol
            If oMatRel.sOIDReal = sOIDReal Then Return oMatRel
            If IsSomething(oMatRel.collAllMatRelsForMaterial) Then
                Dim oMatRelInternal As CD_MaterialRelation
                For Each oMatRelInternal In oMatRel.collAllMatRelsForMaterial
                    If oMatRelInternal.sOIDReal = sOIDReal Then Return oMatRelInternal
                Next
            End If
        Next

        Return Nothing
    End Function

    Sub New()
        mCol = New Collection
    End Sub

    ''' <summary>
    ''' Calls TearDown on every item, leaves them all in mCol, and returns True in every case.
    ''' </summary>
    Function TearDown() As Boolean
        Dim oMatRel As CD_MaterialRelation

        TearDown = True
        For Each oMatRel In mCol
            oMatRel.TearDown()
        Next
    End Function

    ''' <summary>
    ''' Valid indices run from 1 to Count.
    ''' </summary>
    Function IsItem(ByVal iIndex As Integer) As Boolean
        If iIndex < 1 Or iIndex > mCol.Count Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Consults only collection keys, so it finds sUnqID-keyed and sOID-keyed items but not unkeyed
    ''' ones from Add.
    ''' </summary>
    Function IsItemByUnqId(ByVal sUnqId As String) As Boolean
        Return mCol.Contains(sUnqId)
    End Function

    ''' <summary>
    ''' Scans sOID values with UCase on both sides and ignores keys; the add methods use this as
    ''' their duplicate check.
    ''' </summary>
    Function IsItem(ByVal sOID As String) As Boolean
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If UCase(sOID) = UCase(oMaterelation.sOID) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Skips relations without oMaterial and compares the material's sOID, ignoring case.
    ''' </summary>
    Function IsItemByMaterialID(ByRef sKey As String) As Boolean
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If IsSomething(oMaterelation.oMaterial) Then
                If UCase(sKey) = UCase(oMaterelation.oMaterial.sOID) Then Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Maps sKey through GetOIDOfSameProcTempID only when IsSameProcID accepts it, but maps every
    ''' relation's sOID before comparing. On an ID match, the colour code must also match, ignoring
    ''' case; the first hit returns True.
    ''' </summary>
    Function IsItemByRealOIDAndColorCode(ByRef sKey As String, ByRef sColorCode As String) As Boolean
        Dim oMatReltion As CD_MaterialRelation
        Dim bFound As Boolean = False
        Dim sMatOID As String
        If oCDataMan.IsSameProcID(sKey) Then
            sMatOID = oCDataMan.GetOIDOfSameProcTempID(sKey)
        Else
            sMatOID = sKey
        End If
        For Each oMatReltion In mCol
            If oCDataMan.GetOIDOfSameProcTempID(oMatReltion.sOID) = sMatOID Then
                If UCase(sColorCode) = UCase(oMatReltion.sColourCode) Then
                    bFound = True
                    Return bFound
                End If
            End If
        Next
        bFound = False
        Return bFound
    End Function
    ''' <summary>
    ''' Returns the first relation whose material sOID matches, ignoring case; relations without
    ''' oMaterial are skipped.
    ''' </summary>
    Function GetItemByMaterialID(ByRef sKey As String) As CD_MaterialRelation
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If IsSomething(oMaterelation.oMaterial) Then
                If UCase(sKey) = UCase(oMaterelation.oMaterial.sOID) Then Return oMaterelation
            End If
        Next

        Return Nothing
    End Function

    Function IsItemByMaterialNumber(ByRef sKey As String) As Boolean
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If IsSomething(oMaterelation.oMaterial) Then
                If UCase(sKey) = UCase(oMaterelation.oMaterial.sNumber) Then Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the first relation whose material number matches, ignoring case.
    ''' </summary>
    Function GetItemByMaterialNumber(ByRef sKey As String) As CD_MaterialRelation
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If IsSomething(oMaterelation.oMaterial) Then
                If UCase(sKey) = UCase(oMaterelation.oMaterial.sNumber) Then Return oMaterelation
            End If
        Next

        Return Nothing
    End Function

    Function GetItemByMaterialNumberAndColorCode(ByRef sNumber As String, ByRef sColorCode As String) As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation

        For Each oMatRel In mCol
            If IsSomething(oMatRel.oMaterial) Then
                ' Compares the number ignoring case, but the colour code with plain = and no
                ' UCase.
                If UCase(sNumber) = UCase(oMatRel.oMaterial.sNumber) _
                And sColorCode = oMatRel.sColourCode Then
                    Return oMatRel
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the first relation whose material sOID matches and accepts it only if its number
    ''' equals sNumber and, when sColorCode is given, its colour code matches too. Otherwise it
    ''' falls back to number (and colour) alone, ignoring sOID. Example: sOID hits a relation with
    ''' number A but sNumber is B, so the result is the first relation with number B, or Nothing.
    ''' </summary>
    Function GetItemByMaterialOIDAndNumber(ByRef sOID As String, ByRef sNumber As String, Optional ByRef sColorCode As String = "") As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation
        Dim bFound As Boolean = False

        oMatRel = GetItemByMaterialID(sOID)
        If IsSomething(oMatRel) Then
            If oMatRel.oMaterial.sNumber = sNumber Then
                If Len(sColorCode) > 0 Then
                    If oMatRel.sColourCode = sColorCode Then bFound = True
                Else
                    bFound = True
                End If
            End If
        End If
        If oMatRel Is Nothing Or Not bFound Then
            If Len(sColorCode) > 0 Then
                oMatRel = GetItemByMaterialNumberAndColorCode(sNumber, sColorCode)
            Else
                oMatRel = GetItemByMaterialNumber(sNumber)
            End If
        Else
            oMatRel = oMatRel
        End If

        Return oMatRel
    End Function

    ''' <summary>
    ''' Compares the relation's own sOID ignoring case, but unlike IsItem(String) it skips relations
    ''' without oMaterial.
    ''' </summary>
    Function GetItem(ByRef sKey As String) As CD_MaterialRelation
        Dim oMaterelation As CD_MaterialRelation

        For Each oMaterelation In mCol
            If IsSomething(oMaterelation.oMaterial) Then
                If UCase(sKey) = UCase(oMaterelation.sOID) Then Return oMaterelation
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a sorted copy through AddReference's default X ordering, then clears this list and
    ''' re-adds each item. Every item ends up keyed by sOID, whatever key it had before. A relation
    ''' whose sOID repeats one already added is refused by AddReference and so drops out of the
    ''' list. The temporary list is emptied without TearDown.
    ''' </summary>
    Sub Resort()
        Dim oMatRel As CD_MaterialRelation
        Dim oSortColl As Selveto.ALB.CD_MaterialRelationColl

        oSortColl = New Selveto.ALB.CD_MaterialRelationColl
        For Each oMatRel In mCol
            oSortColl.AddReference(oMatRel)
        Next
        RemoveAll()
        For Each oMatRel In oSortColl
            AddReference(oMatRel)
        Next
        oSortColl.RemoveAll()
    End Sub

    ''' <summary>
    ''' Returns the first matching relation rather than a Boolean. It compares
    ''' GetUniquePartContainerID ignoring case and skips relations without oMaterial.
    ''' </summary>
    Function ContainsItemByUnqPrtId(ByVal strUnqPrtId As String) As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation

        For Each oMatRel In mCol
            If IsSomething(oMatRel.oMaterial) Then
                If UCase(strUnqPrtId) = UCase(oMatRel.GetUniquePartContainerID) Then Return oMatRel
            End If
        Next

        Return Nothing
    End Function

    'the same as ContainsItemByUnqPrtId(ByVal strUnqPrtId as String) only it compares the same stuff
    Function GetSameMatRelation(oMatRelTarget As CD_MaterialRelation) As CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation
        For Each oMatRel In mCol
            If IsSomething(oMatRel.oMaterial) Then
                If UCase(oMatRelTarget.GetUniquePartContainerID) = UCase(oMatRel.GetUniquePartContainerID) Then
                    ' An equal unique part container ID is not enough: the relation is returned
                    ' only when IsMaterialPlanningSame also holds, otherwise the search goes on.
                    If oMatRelTarget.IsMaterialPlanningSame(oMatRel) Then
                        Return oMatRel
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

End Class
