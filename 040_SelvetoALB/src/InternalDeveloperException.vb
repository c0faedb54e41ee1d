' Defines an exception type that adds nothing to System.Exception.
Option Strict Off
Option Explicit On

Public Class InternalDeveloperException
    Inherits System.Exception

End Class
