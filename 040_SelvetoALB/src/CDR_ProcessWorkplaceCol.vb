''' <summary>
''' Keeps an ordered VB Collection of CDR_ProcessWorkplace relations. Add builds a new relation from
''' a process, a workplace and a start time. AddReference inserts an existing relation under its own
''' sKey, optionally before a 1-based position that GetBeforePos can work out from sequence numbers
''' or from a plain index. TearDown passes teardown to each relation and then releases mCol, so it
''' has to be the last call made on the collection.
''' </summary>
Friend Class CDR_ProcessWorkplaceCol
    Implements System.Collections.IEnumerable
	
    Private mCol As Collection
	
    Public Function Add(ByRef dStartTime As Double, ByRef oProcess As CD_Process, ByRef oWorkplace As CD_Workplace, Optional ByRef sKey As String = "") As CDR_ProcessWorkplace
        Dim oNew As CDR_ProcessWorkplace = New CDR_ProcessWorkplace

        oNew.Build(oProcess, oWorkplace, Nothing, dStartTime, -1)

        ' An empty or Nothing key stores the relation without a key, so Item can then reach it
        ' only by index; a key that is already present makes Collection.Add throw.
        If Len(sKey) = 0 Then
            mCol.Add(oNew)
        Else
            mCol.Add(oNew, sKey)
        End If

        'Return the new object
        Add = oNew
    End Function

    Public Function GetBeforePos(ByVal lBeforePosition As Integer, ByVal bAbsolutePosition As Boolean) As Integer
        'Returns the relation at the beforePosition
        Dim i As Integer
        If bAbsolutePosition Then
            If mCol.Count = 0 Then
                GetBeforePos = -1
            Else
                GetBeforePos = -1
                For i = 1 To mCol.Count
                    ' Scans in collection order for the first relation whose lE5SequenceNumber is
                    ' greater than the given value; e.g. sequence numbers 10, 20, 30 with
                    ' lBeforePosition 15 give 2, while 30 or more gives -1.
                    If lBeforePosition < mCol.Item(i).lE5SequenceNumber Then
                        'Found
                        GetBeforePos = i
                        Exit For
                    End If
                Next
            End If
        Else
            GetBeforePos = -1
            If lBeforePosition > -1 Then
                ' In relative mode the value is returned unchanged when it lies from 0 to Count;
                ' e.g. with Count 3, a value of 3 is kept but 4 becomes -1.
                If lBeforePosition > mCol.Count Then
                    GetBeforePos = -1
                Else
                    GetBeforePos = lBeforePosition
                End If
            End If
        End If
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CDR_ProcessWorkplace
        Get
            Item = mCol.Item(vntIndexKey)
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

    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
	
    Private Sub Class_Initialize()
        mCol = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        mCol = Nothing
    End Sub
	
    Public Sub RemoveAll()
        Dim i As Short

        ' Removes from the last index down, so the indexes still to be visited do not shift during
        ' the loop.
        For i = mCol.Count To 1 Step -1
            mCol.Remove(i)
        Next i
    End Sub
	
    Public Function AddReference(ByRef oRelationProcWP As CDR_ProcessWorkplace, Optional ByVal lBeforePosition As Integer = -1) As Boolean
        Dim lPos As Integer

        lPos = -1
        If lBeforePosition > -1 Then
            lPos = lBeforePosition
        End If
        ' A position of -1 or an empty collection appends at the end; otherwise lPos becomes
        ' Collection.Add's Before index, and the relation's sKey must not already be present.
        If lPos = -1 Or mCol.Count = 0 Then
            mCol.Add(oRelationProcWP, oRelationProcWP.sKey)
        Else
            mCol.Add(oRelationProcWP, oRelationProcWP.sKey, lPos)
        End If

        AddReference = True
    End Function

    Public Function TearDown() As Boolean
        Dim bRet As Boolean
        Dim procWP As CDR_ProcessWorkplace

        bRet = True

        For Each procWP In mCol
            procWP.TearDown()
        Next procWP

        mCol = Nothing

        TearDown = bRet
    End Function
End Class
