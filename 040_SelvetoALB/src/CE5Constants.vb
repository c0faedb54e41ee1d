''' <summary>
''' Names and version numbers of the E5 data model that the load and save modules share:
''' the attribute and relation names they read and write, and the viale versions from which
''' the stored layout changes.
''' </summary>
Module CE5Constants

    Public Const sCE5_OID As String = "OID"
    Public Const sCE5AP_Name As String = "name"
    Public Const sCE5AP_Nodes As String = "nodes"
    Public Const sCE5AP_relationobject2 As String = "relationobject2"

    Public Const VIALEVERSION200 As Integer = 200
    Public Const VIALEVERSION300 As Integer = 300
    Public Const VIALEVERSION301 As Integer = 301

End Module
