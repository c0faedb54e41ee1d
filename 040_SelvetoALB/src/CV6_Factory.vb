''' <summary>
''' Builds a CV6_Client and runs its setup, so the XML file is already read when it is returned.
''' </summary>
Friend Class CV6_Factory
    Implements I_Factory

    Public Function GetClient() As C_Client Implements I_Factory.GetClient
        Dim returnCli As New CV6_Client
        returnCli.SetUpAndInitialize()
        Return returnCli
    End Function


End Class
