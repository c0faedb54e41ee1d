''' <summary>
''' Holds CDR_WorkerTSA relations in a VB Collection keyed by each relation's sOID. Lookups by key
''' or by 1-based index return Nothing instead of throwing. ContainsWorker and removal by worker
''' scan the relations and compare sWorkerOID. Clone builds a new collection of copied relations
''' under the same keys.
''' </summary>
Friend Class CDR_WorkerTSAColl
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    
    Friend Function GetEnumerator() As System.Collections.IEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Friend Sub AddReference(ByRef oWorkerTSA As CDR_WorkerTSA)
        ' Adding a second relation whose sOID is already in the collection makes Collection.Add
        ' throw.
        mCol.Add(oWorkerTSA, oWorkerTSA.sOID)
    End Sub

    Friend Function IsItem(ByVal sKey As String) As Boolean
        If mCol.Contains(sKey) Then
            IsItem = True
        Else
            IsItem = False
        End If
    End Function

    Friend Function ContainsWorker(ByRef oWorker As CD_Worker) As Boolean
        Dim oRel As CDR_WorkerTSA

        For Each oRel In mCol
            ' Linear scan that returns True at the first relation whose sWorkerOID equals the
            ' worker's sOID.
            If oRel.sWorkerOID = oWorker.sOID Then
                ContainsWorker = True
                Exit Function
            End If
        Next oRel

        ContainsWorker = False
    End Function

    Friend Function Item(ByVal iIndex As Integer) As CDR_WorkerTSA
        ' Valid indexes run from 1 to Count; 0, negative values or Count+1 yield Nothing.
        If iIndex <= mCol.Count And iIndex > 0 Then
            Item = mCol.Item(iIndex)
        Else
            Item = Nothing
        End If
    End Function

    Friend Function Item(ByVal sKey As String) As CDR_WorkerTSA
        If mCol.Contains(sKey) Then
            Item = mCol.Item(sKey)
        Else
            Item = Nothing
        End If
    End Function

    Friend Function Clone() As CDR_WorkerTSAColl
        Dim oCol As CDR_WorkerTSAColl = New CDR_WorkerTSAColl
        Dim oWorkerTSA As CDR_WorkerTSA

        For Each oWorkerTSA In mCol
            oCol.AddReference(oWorkerTSA.Clone)
        Next oWorkerTSA

        Clone = oCol
    End Function

    Public Sub New()
        MyBase.New()
        mCol = New Collection
    End Sub

    Public Sub Remove(ByRef oWorker As CD_Worker)
        Dim oRelationWorkerProject As CDR_WorkerTSA
        Dim oFound As CDR_WorkerTSA = Nothing

        ' Only the first relation for that worker is removed; any further relations with the same
        ' sWorkerOID remain.
        For Each oRelationWorkerProject In mCol
            If oRelationWorkerProject.sWorkerOID = oWorker.sOID Then
                oFound = oRelationWorkerProject
                Exit For
            End If
        Next oRelationWorkerProject

        If IsSomething(oFound) Then
            mCol.Remove(oFound.sOID)
        End If
    End Sub

    Public Sub Remove(ByRef oWorkerTSARelation As CDR_WorkerTSA)
        If IsSomething(oWorkerTSARelation) Then
            ' Removes by the relation's sOID key; a relation that is not in this collection makes
            ' Collection.Remove throw.
            mCol.Remove(oWorkerTSARelation.sOID)
        End If
    End Sub
End Class
