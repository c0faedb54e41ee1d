''' <summary>
''' There are problems with the data.
''' </summary>
''' <remarks></remarks>
Public Class DataInconsistentException
    Inherits ProblemException

    Public Sub New(ByVal sMessage As String, ByVal sHint As String, ByVal sDetails As String, Optional ByVal innerException As Exception = Nothing)
        ' Only the title is fixed. Unlike configuration problems, the caller must also supply the
        ' hint.
        MyBase.New(TT("Data Inconsistency"), sMessage, sHint, sDetails, innerException)
    End Sub
End Class
