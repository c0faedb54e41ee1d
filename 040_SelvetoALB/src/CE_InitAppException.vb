''' <summary>
''' Thrown when the application could not be initialize locally or on server side.
''' </summary>
''' <remarks></remarks>
Public Class CE_InitAppException
    Inherits ApplicationException
    ''' <summary>
    ''' No message is given, so Message falls back to the ApplicationException default text.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates a new instance of the CE_InitAppException class.
    ''' </summary>
    ''' <param name="message">Exception message.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
	
    ''' <summary>
    ''' Creates a new instance of the CE_InitAppException class.
    ''' </summary>
    ''' <param name="message">Exception message.</param>
    ''' <param name="inner">Inner exception.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal message As String, ByVal inner As System.Exception)
        ' Keeping the inner exception preserves the original cause of the failed initialization in
        ' InnerException.
        MyBase.New(message, inner)
    End Sub
End Class
