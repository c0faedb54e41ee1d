' Picks the station loader for the current mode: the PMS variant when oFeature.IsPMS is true,
' otherwise the FAL variant, both built from the same arguments.
Option Strict On
Option Explicit On

Friend Class CE5_LoadStationsFactory
    Friend Shared Function CreateLoadStations(ByVal oClient As CE5_Client, ByVal oLoad As CE5_Load, ByVal oTSALoad As C_TSALoad) As CE5_LoadStations
        If oFeature.IsPMS = False Then
            Return New CE5_LoadStations_FAL(oClient, oLoad, oTSALoad)
        Else
            Return New CE5_LoadStations_PMS(oClient, oLoad, oTSALoad)
        End If
    End Function
End Class
