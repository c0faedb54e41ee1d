''' <summary>
''' Exception with no details know by client. (Used when log should only be done on server side).
''' </summary>
''' <remarks></remarks>
Public Class CE_SilentException : Inherits ApplicationException

End Class
