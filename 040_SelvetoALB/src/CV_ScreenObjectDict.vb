''' <summary>
''' Indexes screen objects three ways: by key, by data-object OID and by line number, with every
''' lookup returning Nothing on a miss. Add always enters the key, enters the OID only when it is
''' not Nothing, and enters the line only when it is above zero, so each of those must be unique or
''' Dictionary.Add throws. RemoveByKey looks the object up first so it can drop its OID and line
''' entries too. Enumeration walks a list copied from the key index and cached in mValues; Add,
''' RemoveByKey and Clear each reset that cache, so the next enumeration copies afresh.
''' </summary>
Class CV_ScreenObjectDict 
    Implements IEnumerable(Of CV_ScreenObject)

    Private mKeyDictionary As New Dictionary(Of String, CV_ScreenObject)
    Private mDataObjectDictionary As New Dictionary(Of String, CV_ScreenObject)
    Private mLineDictionary As New Dictionary(Of Integer, CV_ScreenObject)
    Private mValues As List(Of CV_ScreenObject)

    Default Public ReadOnly Property ItemByKey(ByVal sIndexKey As String) As CV_ScreenObject
        Get
            If mKeyDictionary.ContainsKey(sIndexKey) Then
                Return mKeyDictionary(sIndexKey)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ItemByOID(ByVal sOID As String) As CV_ScreenObject
        Get
            If mDataObjectDictionary.ContainsKey(sOID) Then
                Return mDataObjectDictionary(sOID)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ItemByLine(ByVal line As Integer) As CV_ScreenObject
        Get
            If mLineDictionary.ContainsKey(line) Then
                Return mLineDictionary(line)
            End If
            Return Nothing
        End Get
    End Property

    Public Function IsItem(ByVal sKey As String) As Boolean
        Return mKeyDictionary.ContainsKey(sKey)
    End Function

    Public Sub Add(ByRef oSO As CV_ScreenObject)
        mKeyDictionary.Add(oSO.sKey, oSO)
        If oSO.sOID IsNot Nothing Then
            mDataObjectDictionary.Add(oSO.sOID, oSO)
        End If
        If oSO.lLine > 0 Then
            mLineDictionary.Add(oSO.lLine, oSO)
        End If
        mValues = Nothing
    End Sub
    Public Sub RemoveByKey(ByRef sIndexKey As String)
        Dim oSO As CV_ScreenObject = Me(sIndexKey)
        mKeyDictionary.Remove(sIndexKey)
        If Not oSO Is Nothing Then
            If oSO.sOID IsNot Nothing Then
                mDataObjectDictionary.Remove(oSO.sOID)
            End If
            If oSO.lLine > 0 Then
                mLineDictionary.Remove(oSO.lLine)
            End If
        End If
        mValues = Nothing
    End Sub
    Public Sub RemoveByDataObject(ByRef oDO As _CDDataObject)
        Dim oSO As CV_ScreenObject = Me.ItemByOID(oDO.sOID)
        Me.RemoveByKey(oSO.sKey)

    End Sub

    Public Sub Clear()
        mKeyDictionary.Clear()
        mDataObjectDictionary.Clear()
        mLineDictionary.Clear()
        mValues = Nothing
    End Sub

    Public Overloads Function GetGenericEnumerator() As IEnumerator(Of CV_ScreenObject)

        If mValues Is Nothing Then
            mValues = New List(Of CV_ScreenObject)(mKeyDictionary.Values)
        End If
        Return mValues.GetEnumerator
    End Function

    Private Function GetTypedEnumerator() As IEnumerator(Of CV_ScreenObject) Implements IEnumerable(Of CV_ScreenObject).GetEnumerator
        Return Me.GetGenericEnumerator()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator _
       Implements System.Collections.IEnumerable.GetEnumerator
        Return GetGenericEnumerator()
    End Function


End Class
