''' <summary>
''' Returns the PMS save strategy when oFeature.IsPMS is set, else the FAL one, giving either the
''' same client, save and TSA-save objects.
''' </summary>
Public Class CE5_SaveWorkForWorkContentFactory
    Friend Shared Function CreateSaveWorkForWorkContent(ByVal oClient As CE5_Client, ByVal oSave As CE5_Save, ByVal oTSASave As C_TSASave) As CE5_SaveWorkForWorkContent
        If oFeature.IsPMS Then
            Return New CE5_SaveWorkForWorkContent_PMS(oClient, oSave, oTSASave)
        Else
            Return New CE5_SaveWorkForWorkContent_FAL(oClient, oSave, oTSASave)
        End If
    End Function
End Class
