''' <summary>
''' Exception if operation is called in FAL mode though it is ment to only work in PMS mode.
''' </summary>
''' <remarks></remarks>
Public Class NotInPMSmodeException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

    ''' <summary>
    ''' Translated message text for more than one working unit in the virtual workplace, shared so
    ''' that every use reads the same.
    ''' </summary>
    Public Shared Function GetTooManyWUinVirtualWPmessage() As String
        Return TT("There are more than one working units in the virtual workplace.")

    End Function
End Class
