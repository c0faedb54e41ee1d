''' <summary>
''' Wraps a VB Collection of C_CollectionItem objects that can be reached by string key or by
''' 1-based index. AddStrVal and AddBoolVal go through Add, which creates the item and registers it
''' under its key. The Get and Set helpers check IsItem first, so a missing key never raises an
''' error and each helper has its own fallback instead.
''' </summary>
Friend Class C_Collection
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    '---------> Interface from outside --------->
    Public Function AddStrVal(ByRef sKey As String, ByRef sVal As String) As C_CollectionItem
        Dim objNewItem As C_CollectionItem
        objNewItem = Add(sKey)
        objNewItem.sValue = sVal

        AddStrVal = objNewItem

        objNewItem = Nothing


    End Function
    Public Function AddBoolVal(ByRef sKey As String, ByRef bVal As Boolean) As C_CollectionItem
        Dim objNewItem As C_CollectionItem
        objNewItem = Add(sKey)
        objNewItem.bValue = bVal
        AddBoolVal = objNewItem
        objNewItem = Nothing

    End Function

    ''' <summary>
    ''' An empty key stores the item without a key, so it can be reached only by index or
    ''' enumeration; a key already in use makes Collection.Add raise an error.
    ''' </summary>
    Public Function Add(Optional ByRef sKey As String = "") As C_CollectionItem
        Dim objNewItem As C_CollectionItem
        objNewItem = New C_CollectionItem
        objNewItem.sKey = sKey
        If Len(sKey) = 0 Then
            mCol.Add(objNewItem)
        Else
            mCol.Add(objNewItem, objNewItem.sKey)
        End If
        Add = objNewItem
        objNewItem = Nothing
    End Function

    ''' <summary>
    ''' Stores the caller's own item object, so changes made through either reference are shared;
    ''' Clone gives an independent item.
    ''' </summary>
    Public Function AddReference(ByRef oCollItem As C_CollectionItem) As C_CollectionItem
        If Len(oCollItem.sKey) = 0 Then
            mCol.Add((oCollItem))
        Else
            mCol.Add((oCollItem), oCollItem.sKey)
        End If
        AddReference = oCollItem
    End Function

    ''' <summary>
    ''' Collection keys are compared without regard to case.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sKey As String) As C_CollectionItem
        Get
            Item = mCol.Item(sKey)
        End Get
    End Property
    ''' <summary>
    ''' The index starts at 1.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal iItem As Integer) As C_CollectionItem

        Get
            Item = mCol.Item(iItem)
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

    Public Sub Remove(ByRef sKey As String)
        mCol.Remove(sKey)

    End Sub
    Public Sub Remove(ByRef iIndex As Integer)
        mCol.Remove((iIndex))

    End Sub

    ''' <summary>
    ''' A missing key falls back to the key itself, so GetStrVal("X") on a collection without "X"
    ''' returns "X".
    ''' </summary>
    Public Function GetStrVal(ByVal sKey As String) As String
        Dim objCollItem As C_CollectionItem
        Dim sVal As String

        sVal = sKey
        If IsItem(sKey) Then
            objCollItem = Me.Item(sKey)
            sVal = objCollItem.sValue
        End If

        GetStrVal = sVal
        objCollItem = Nothing

    End Function

    ''' <summary>
    ''' Keys that are not present are ignored silently.
    ''' </summary>
    Public Sub SetBoolVal(ByVal sKey As String, ByVal bVal As Boolean)
        Dim objCollItem As C_CollectionItem

        If IsItem(sKey) Then
            objCollItem = Me.Item(sKey)
            objCollItem.bValue = bVal
        End If

    End Sub
    ''' <summary>
    ''' Keys that are not present give False.
    ''' </summary>
    Public Function GetBoolVal(ByVal sKey As String) As Boolean
        Dim objCollItem As C_CollectionItem
        Dim bVal As Boolean

        If IsItem(sKey) Then
            objCollItem = Me.Item(sKey)
            bVal = objCollItem.bValue
        End If

        GetBoolVal = bVal
        objCollItem = Nothing
    End Function

    Public Function IsItem(ByVal sKey As String) As Boolean

        If mCol.Contains(sKey) Then
            IsItem = True
        Else
            IsItem = False
        End If

    End Function

    Public Sub New()
        mCol = New Collection
    End Sub
End Class
