''' <summary>
''' Keeps a stack of C_CallInfo entries, each keyed by its 1-based position as text. Add pushes an
''' entry, RemoveLast pops the newest one, and GetPath joins all entries in order into one string
''' for reporting.
''' </summary>
Friend Class C_CallStackColl
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    '---------> Interface from outside --------->
    Public Function Add(ByRef ErrorString As String) As C_CallInfo
        'create a new object
        Dim objNewMember As C_CallInfo
        objNewMember = New C_CallInfo
        Dim lErrNr As Integer

        objNewMember.ErrorString = ErrorString

        lErrNr = 0
        ' The key is Count + 1; if that key is already taken, for example after a middle entry was
        ' removed, the new member is returned but not stored.
        If Not mCol.Contains(Me.Count + 1) Then
            lErrNr = 2
            mCol.Add(objNewMember, Me.Count + 1)
        End If

        Add = objNewMember
        objNewMember = Nothing

    End Function

    ''' <summary>
    ''' Prefixes each entry with " -&gt; ", so entries "A" and "B" give " -&gt; A -&gt; B"; an empty
    ''' stack gives an empty result.
    ''' </summary>
    Public Function GetPath() As String
        Dim sPath As String

        Dim objInfo As C_CallInfo

        For Each objInfo In mCol
            sPath = sPath & " -> " & objInfo.ErrorString
        Next


        GetPath = sPath

    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As C_CallInfo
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
        GetEnumerator = mCol.GetEnumerator()
    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

    Public Sub RemoveAll()
        Dim i As Short


        ' Removes by index from the end, so the indexes still to be removed stay valid.
        For i = mCol.Count To 1 Step -1
            mCol.Remove(i)
        Next i


    End Sub

    Public Sub RemoveLast()

        If Me.Count > 0 Then
            ' An Integer argument removes by position, which here is the newest entry.
            mCol.Remove(Me.Count)
        End If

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
    Protected Overrides Sub Finalize()
        Class_Terminate()
        MyBase.Finalize()
    End Sub
End Class
