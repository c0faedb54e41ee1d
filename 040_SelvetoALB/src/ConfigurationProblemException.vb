''' <summary>
''' Problem with configuration. E.g. setting from registry missing.
''' </summary>
''' <remarks></remarks>
Public Class ConfigurationProblemException
    Inherits ProblemException

    Public Sub New(ByVal sMessage As String, Optional ByVal sDetails As String = "", Optional ByVal innerException As Exception = Nothing)
        ' Title and hint are fixed and translated here. Callers supply only the message and
        ' details.
        MyBase.New(TT("Configuration Problem"), sMessage, TT("Adjust your configuration."), sDetails, innerException)
    End Sub
End Class
