''' <summary>
''' Plain record stored in C_Collection; dValue and lValue hold text. Clone copies all five fields
''' into a new item, so the copy can be stored elsewhere without sharing changes.
''' </summary>
Friend Class C_CollectionItem
    Public sKey As String
    Public sValue As String
    Public bValue As Boolean
    Public dValue As String
    Public lValue As String

    Friend Function Clone() As C_CollectionItem
        Dim oCollItemClone As C_CollectionItem

        oCollItemClone = New C_CollectionItem
        oCollItemClone.sKey = sKey
        oCollItemClone.sValue = sValue
        oCollItemClone.bValue = bValue
        oCollItemClone.dValue = dValue
        oCollItemClone.lValue = lValue

        Return oCollItemClone
    End Function
End Class
