''' <summary>
''' Chooses the PMS or FAL subclass of CE5_LoadWorkForWorkContent from the oFeature.IsPMS flag and
''' passes it the same client, load and TSA load.
''' </summary>
Friend Class CE5_LoadWorkForWorkContentFactory
    Friend Shared Function CreateLoadWorkForWorkContent(ByVal oClient As CE5_Client, ByVal oLoad As CE5_Load, ByVal oTSALoad As C_TSALoad) As CE5_LoadWorkForWorkContent
        If oFeature.IsPMS Then
            Return New CE5_LoadWorkForWorkContent_PMS(oClient, oLoad, oTSALoad)
        Else
            Return New CE5_LoadWorkForWorkContent_FAL(oClient, oLoad, oTSALoad)
        End If
    End Function
End Class
