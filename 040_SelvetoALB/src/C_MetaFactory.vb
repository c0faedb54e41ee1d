' *************************************************************************************************
'
'   This class generates the class CClient that controls the access to the 
'   Database of the external source
'
' *************************************************************************************************
Friend Class C_MetaFactory

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Both known sources get a fully set-up client from their factory, so for the XML source
    ''' the file is already read when this returns. An unknown source throws instead of
    ''' returning Nothing.
    ''' </summary>
    Public Shared Function GetClient(ByVal eBDSSource As enumBDSSource) As C_Client
        Dim oI_Factory As I_Factory

        Select Case eBDSSource
            Case enumBDSSource.BDS_E5Client
                oI_Factory = New CE5_Factory()

            Case enumBDSSource.BDS_XMLFile
                oI_Factory = New CV6_Factory()

            Case Else
                Throw New Exception("No Factory Delivered: Unknown BDS source")

        End Select

        Return oI_Factory.GetClient()
    End Function

End Class
