' Holds an attribute's name, default value and data type as public fields.
Imports vb = Microsoft.VisualBasic
Friend Class CE5_Attribute

    Public sAttribute As String
    Public vDefault As Object
    Public eType As enumDataType

End Class
