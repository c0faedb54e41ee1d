' Keeps TSAs in a VB Collection keyed by their sOID, and AddReference throws when that OID is
' already present. Every Item overload returns Nothing instead of throwing when the key or
' position is absent.
Option Explicit On
Option Strict On

Friend Class CD_TSAColl
    Implements System.Collections.IEnumerable

    'local variable to hold collection
    Private mCol As Collection

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    Public Sub AddReference(ByRef oTSA As CD_TSA)
        mCol.Add(oTSA, oTSA.sOID)
    End Sub

    Public Function IsItem(ByVal sOID As String) As Boolean
        Return mCol.Contains(sOID)
    End Function

    Public Function IsItem(ByRef oTSA As CD_TSA) As Boolean
        Return mCol.Contains(oTSA.sOID)
    End Function

    Public Function Item(ByVal sOID As String) As CD_TSA
        If mCol.Contains(sOID) Then
            Return CType(mCol.Item(sOID), CD_TSA)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Looks up by the argument's sOID and returns the stored TSA, which need not be the same
    ''' instance as the argument.
    ''' </summary>
    Public Function Item(ByRef oTSA As CD_TSA) As CD_TSA
        If mCol.Contains(oTSA.sOID) Then
            Return CType(mCol.Item(oTSA.sOID), CD_TSA)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Positions are 1-based, so 0, negative numbers and anything beyond Count give Nothing.
    ''' </summary>
    Public Function Item(ByVal iIndex As Integer) As CD_TSA
        If iIndex <= 0 OrElse iIndex > mCol.Count Then
            Return Nothing
        Else
            Return CType(mCol.Item(iIndex), CD_TSA)
        End If
    End Function

    Public Sub RemoveAll()
        While mCol.Count > 0
            mCol.Clear()
        End While


    End Sub

    Public Sub New()
        MyBase.New()
        mCol = New Collection
    End Sub
End Class
