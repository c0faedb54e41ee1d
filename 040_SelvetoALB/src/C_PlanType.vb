' Plain holder for a plan type's name and a Short type number, with no checks on either value.
Option Strict Off
Option Explicit On
Friend Class C_PlanType
	
	Private mvarsName As String
	Private mvariType As Short
	
	Public Property iType() As Short
		Get
			iType = mvariType
		End Get
		Set(ByVal Value As Short)
			mvariType = Value
		End Set
	End Property
	
	Public Property sName() As String
		Get
			sName = mvarsName
		End Get
		Set(ByVal Value As String)
			mvarsName = Value
		End Set
	End Property
End Class
