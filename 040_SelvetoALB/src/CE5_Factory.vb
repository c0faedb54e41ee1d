''' <summary>
''' Supplies the I_Factory client by creating a CE5_Client, storing it in oCDataMan.oCE5_Client
''' before running SetUpAndInitialize, then returning that same instance.
''' </summary>
Friend Class CE5_Factory
    Implements I_Factory
    Public Function GetClient() As Selveto.ALB.C_Client Implements I_Factory.GetClient
        Dim oE5_Client As New CE5_Client
        oCDataMan.oCE5_Client = oE5_Client
        oE5_Client.SetUpAndInitialize()

        Return oE5_Client
    End Function
End Class
