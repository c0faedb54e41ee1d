' Hands out a C_Client to whoever holds the factory.
#Region " I_Factory "
Friend Interface I_Factory
    Function GetClient() As C_Client
End Interface
#End Region
