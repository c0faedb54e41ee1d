''' <summary>
''' Holds one text entry for the call stack collection.
''' </summary>
Friend Class C_CallInfo
    Private mvarErrorString As String

    Friend Property ErrorString() As String
        Get
            ErrorString = mvarErrorString
        End Get
        Set(ByVal Value As String)
            mvarErrorString = Value
        End Set
    End Property
End Class
