Option Strict Off
Option Explicit On

Partial Friend Class CD_Data

    ''' <summary>
    ''' Reads back what lAttributeCondFilter2String wrote: "count§items per condition§", one
    ''' length and "§" per item, then all items joined. Gives one row per condition and one column
    ''' per item; iConditions receives the count and iItems the items per condition.
    ''' </summary>
    Private Function lAttributeCondFilter2UI(ByVal sFilter As String, ByRef iConditions As Short, ByRef iItems As Short) As String(,)
        Dim iPos As Integer = 1
        Dim iNext As Integer

        iNext = InStr(iPos, sFilter, "§")
        iConditions = CShort(Mid(sFilter, iPos, iNext - iPos))
        iPos = iNext + 1
        iNext = InStr(iPos, sFilter, "§")
        iItems = CShort(Mid(sFilter, iPos, iNext - iPos))
        iPos = iNext + 1

        Dim aLengths(iConditions * iItems - 1) As Integer
        Dim i As Integer
        For i = 0 To aLengths.Length - 1
            iNext = InStr(iPos, sFilter, "§")
            aLengths(i) = CInt(Mid(sFilter, iPos, iNext - iPos))
            iPos = iNext + 1
        Next i

        Dim aResult(iConditions - 1, iItems - 1) As String
        For i = 0 To aLengths.Length - 1
            aResult(i \ iItems, i Mod iItems) = Mid(sFilter, iPos, aLengths(i))
            iPos = iPos + aLengths(i)
        Next i
        Return aResult
    End Function

End Class
