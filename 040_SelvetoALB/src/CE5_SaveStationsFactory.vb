Option Strict On
Option Explicit On

''' <summary>
''' Factory class for the classes that save the stations into pcs.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' Oct 03, 2013 	created
''' </history>
Friend Class CE5_SaveStationsFactory


	''' <summary>
	''' Only when oFeature.IsPMS() is true is the PMS variant created; every other edition gets the
	''' FAL variant.
	''' </summary>
	Friend Shared Function CreateSaveStations(ByVal oClient As CE5_Client, ByVal oSave As CE5_Save, ByVal oTSASave As C_TSASave) As CE5_SaveStations
		If oFeature.IsPMS() = False Then
			Return New CE5_SaveStations_FAL(oClient, oSave, oTSASave)
		Else
			Return New CE5_SaveStations_PMS(oClient, oSave, oTSASave)
		End If
	End Function

End Class
