''' <summary>
''' Exception that collects the names of attributes that could not be written. Each name is added
''' with AppendAttribute, and Message lists the names after a translated heading, each name followed
''' by a space.
''' </summary>
Public Class CE_AttributesNotWrittenException : Inherits ApplicationException

    Private m_oAttList As List(Of String)
    Public Sub AppendAttribute(ByVal sAttName As String)
        m_oAttList.Add(sAttName)
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Dim sb As Text.StringBuilder
            
            sb = New Text.StringBuilder
            sb.Append(TT("Error while writing to the following attribute(s):") + vbNewLine)
            For Each s As String In m_oAttList
                sb.Append(s)
                sb.Append(" ")
            Next
			
            Return sb.ToString
        End Get
    End Property
	
    Public Sub New()
        MyBase.New()
        m_oAttList = New List(Of String)

    End Sub
	
    ''' <summary>
    ''' Passes an empty message to the base class, because the text comes only from the overridden
    ''' Message; ex is kept as InnerException.
    ''' </summary>
    Public Sub New(ByRef ex As System.Exception)
        MyBase.New("", ex)
        m_oAttList = New List(Of String)
    End Sub
End Class
