''' <summary>
''' Picks the TSA load and save classes from two global settings: the PMS feature forces the OFF
''' classes, and otherwise the TSA option selects OFF or FAL.
''' </summary>
Public Class CE5_TSAPersistencyFactory
    ''' <summary>
    ''' Example: with IsPMS False and eTsaOption TSA_NoTSA, this returns CE5_TSALoad_OFF; only a
    ''' non-PMS setup with another option gets FAL.
    ''' </summary>
    Friend Shared Function CreateTSALoad(ByVal oClient As CE5_Client, ByVal oLoad As CE5_Load) As C_TSALoad
        If Not oFeature.IsPMS Then
            If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then
                Return New CE5_TSALoad_OFF
            Else
                Return New CE5_TSALoad_FAL(oClient, oLoad)
            End If
        Else
            Return New CE5_TSALoad_OFF
        End If
    End Function
    ''' <summary>
    ''' Uses the same test as CreateTSALoad, so load and save get matching classes while the
    ''' settings stay the same.
    ''' </summary>
    Friend Shared Function CreateTSASave(ByVal oClient As CE5_Client, ByVal oSave As CE5_Save) As C_TSASave
        If Not oFeature.IsPMS Then
            If oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then
                Return New CE5_TSASave_OFF
            Else
                Return New CE5_TSASave_FAL(oClient, oSave)
            End If
        Else
            Return New CE5_TSASave_OFF
        End If
    End Function
End Class
