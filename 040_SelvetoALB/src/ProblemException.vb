''' <summary>
''' A problem happend which is no error in the software but a configuration error or a not configured user setting. Other problems are also based on this class.
''' </summary>
''' <remarks></remarks>
Public Class ProblemException
    Inherits ApplicationException

    Private m_sTitle As String
    Public ReadOnly Property Title() As String
        Get
            Return m_sTitle
        End Get
    End Property

    Private m_sHint As String
    Public ReadOnly Property Hint() As String
        Get
            Return m_sHint
        End Get
    End Property

    Private m_sDetails As String
    Public ReadOnly Property Details() As String
        Get
            Return m_sDetails
        End Get
    End Property

    ''' <summary>
    ''' Protected, so only subclasses can be created. Message holds sMessage, while Title, Hint and
    ''' Details are separate parts. All of them are set only here.
    ''' </summary>
    Protected Sub New(ByVal sTitle As String, ByVal sMessage As String, ByVal sHint As String, ByVal sDetails As String, Optional ByVal innerException As Exception = Nothing)
        MyBase.New(sMessage, innerException)
        m_sTitle = sTitle
        m_sHint = sHint
        m_sDetails = sDetails
    End Sub
End Class
