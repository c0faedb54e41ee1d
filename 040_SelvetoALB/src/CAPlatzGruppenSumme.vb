' Accumulates two running totals, WS and NWS; each Add call adds its delta to the total and keeps
' it for LastWS or LastNWS.
Option Strict On
Option Explicit On

Friend Class CAPlatzGruppenSumme
	Public rWS As Double
	Private rWSDelta As Double
	Public rNWS As Double
	Private rNWSDelta As Double
	Public rSA_WS, rSA_NWS As Double
	
	Public Function LastWS() As Double
		LastWS = rWSDelta
	End Function
	
	Public Function LastNWS() As Double
		LastNWS = rNWSDelta
	End Function
	
	''' <summary>
	''' Zeroes every field, including rSA_WS and rSA_NWS, which no other method here touches.
	''' </summary>
	Public Sub Reset()
		rWS = 0
		rWSDelta = 0
		rNWS = 0
		rNWSDelta = 0
		rSA_WS = 0
		rSA_NWS = 0
	End Sub
	
	Public Sub AddNWS(ByVal rDelta As Double)
		rNWSDelta = rDelta
		rNWS = rNWS + rNWSDelta
	End Sub
	
	Public Sub AddWS(ByVal rDelta As Double)
		rWSDelta = rDelta
		rWS = rWS + rWSDelta
	End Sub
End Class
