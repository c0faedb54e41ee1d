Imports System
Imports System.Collections.Generic

Imports System.Windows.Forms

''' <summary>
''' This class is an implementation of the IComparer interface.
''' </summary>
Public Class ListViewItemComparer
    Implements System.Collections.IComparer
    ''' <summary>
    ''' Zero-based SubItems index. Index 0 is the item's own text.
    ''' </summary>
    Private col As Integer
    Private order As SortOrder
    Public Sub New()
        col = 0
        order = SortOrder.Ascending
    End Sub
    ''' <summary>
    ''' Specifies the column to be sorted
    ''' </summary>
    ''' <param name="column"></param>
    ''' <param name="order"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        col = column
        Me.order = order
    End Sub
    ''' <summary>
    ''' Compare the items in the appropriate column
    ''' for objects x and y.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Try
            Dim returnVal As Integer = -1
            ' Cast the objects to be compared to ListViewItem objects
            If CType(x, ListViewItem).SubItems.Count <= col Or CType(y, ListViewItem).SubItems.Count <= col Then
                Return 0
            End If

            Dim ItemX As String = CType(x, ListViewItem).SubItems(col).Text
            Dim ItemY As String = CType(y, ListViewItem).SubItems(col).Text

            'Changes
            If ItemX.Length = 0 Then
                ' Empty cells get a sentinel that sorts them last in both orders. Ascending puts
                ' 999999999.00 at the end. Descending puts -999999999.00 lowest, and the negation
                ' below moves it to the end.
                If (order = SortOrder.Descending) Then
                    ItemX = "-999999999.00"
                Else
                    ItemX = "999999999.00" ' Bestand
                End If
            End If

            'workaround field sort, with %-sign
            If ItemX.Contains("%") Then
                ItemX = ItemX.Replace("%", "")
            End If

            If ItemY.Length = 0 Then
                If (order = SortOrder.Descending) Then
                    ItemY = "-999999999.00"
                Else
                    ItemY = "999999999.00" ' Bestand
                End If
            End If

            'workaround field sort, with %-sign
            If ItemY.Contains("%") Then
                ItemY = ItemY.Replace("%", "")
            End If
            ' Values are compared as decimals only when both cells parse. Otherwise a plain string
            ' compare is used, so "10" against "abc" is compared as text.
            If (IsNumeric(ItemX) And IsNumeric(ItemY)) Then
                returnVal = Decimal.Compare(Convert.ToDecimal(ItemX), Convert.ToDecimal(ItemY))
            Else
                returnVal = String.Compare(ItemX, ItemY)
            End If

            If order = SortOrder.Descending Then
                returnVal *= -1
            End If

            Return returnVal
        Catch ex As Exception
            ' Any exception is reported and the pair is treated as equal, so the sort finishes
            ' instead of throwing.
            gReportErrorEx(ex, False, 16)
            Return 0
        End Try
    End Function
End Class
