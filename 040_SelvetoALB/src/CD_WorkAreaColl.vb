' Holds work areas, addressed by 1-based position or by an optional string key, and tears them all
' down together. The two default Item overloads differ on a missing entry: the string key returns
' Nothing, while a bad position raises the Collection's error. GetItemByPT picks an area by plan
' type.
Option Explicit On
Friend Class CD_WorkAreaColl
    Implements IEnumerable

    Private mCol As Collection

    Public Function Add(ByRef lColor As Integer, Optional ByRef sKey As String = "") As CD_WorkArea
        Dim oMyWorkArea As New CD_WorkArea

        'set the properties passed into the method
        oMyWorkArea.lColor = lColor

        If Len(sKey) = 0 Then
            mCol.Add(oMyWorkArea)
        Else
            mCol.Add(oMyWorkArea, sKey)
        End If

        'return the object created
        Return oMyWorkArea

    End Function

    Public Function AddReference(ByRef oWorkArea As CD_WorkArea) As CD_WorkArea

        ' Added without a key, so this area can be reached only by position, enumeration or
        ' GetItemByPT, never by string key.
        mCol.Add(oWorkArea)

        AddReference = oWorkArea
    End Function

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As CD_WorkArea
        Get
            Item = mCol.Item(iIndex)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal sKey As String) As CD_WorkArea
        Get
            ' Checking Contains first turns an unknown key into Nothing instead of an exception.
            If mCol.Contains(sKey) Then
                Item = mCol.Item(sKey)
            Else
                Item = Nothing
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

    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub

    Public Sub New()
        mCol = New Collection
    End Sub

    Public Sub RemoveAll()

        Dim i As Short

        ' Runs backwards so each removal leaves the remaining lower indices valid.
        For i = mCol.Count To 1 Step -1
            mCol.Remove(i)
        Next i

    End Sub

    Public Function TearDown() As Boolean
        TearDown = True

        ' Tears down each area's points, then drops the collection, so the collection is unusable
        ' afterwards.
        For Each oMyWorkArea As CD_WorkArea In mCol
            oMyWorkArea.TearDown()
        Next

        mCol = Nothing
    End Function
    Public Function GetItemByPT(ByVal ePT As enumConfiguration) As CD_WorkArea
        ' Returns the first area in insertion order with that plan type, or Nothing if none has
        ' it.
        For Each oWorkarea As CD_WorkArea In mCol
            If oWorkarea.ePlantype = ePT Then
                Return oWorkarea
            End If
        Next
        Return Nothing
    End Function
End Class
