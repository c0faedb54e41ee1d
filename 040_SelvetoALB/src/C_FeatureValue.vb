' Holds one feature entry: its enum number, a numeric value and a text. SetFeatureValues sets all
' three together, and they are read through the properties or copied out in one call.
Option Strict Off
Option Explicit On
Friend Class C_FeatureValue
    Private m_efFeatureNumber As enumFeature
    Public Property efFeatureNumber() As enumFeature
		Get
			efFeatureNumber = m_efFeatureNumber
		End Get
        Set(ByVal Value As enumFeature)
            m_efFeatureNumber = Value
        End Set
    End Property

    Private m_dFeatureValue As Double
	Public Property dFeatureValue() As Double
		Get
			dFeatureValue = m_dFeatureValue
		End Get
		Set(ByVal Value As Double)
			m_dFeatureValue = Value
		End Set
	End Property
	
	Private m_sFeatureString As String
	Public Property sFeatureString() As String
		Get
            sFeatureString = m_sFeatureString
		End Get
        Set(ByVal Value As String)
            m_sFeatureString = Value
        End Set
    End Property
	
	''' <summary>
	''' Overwrites all three fields at once. C_FeatureColl.Add calls it right after creating the
	''' entry.
	''' </summary>
	Public Sub SetFeatureValues(ByRef efFeatureNumber As enumFeature, ByRef dValue As Double, ByRef sString As String)
		m_efFeatureNumber = efFeatureNumber
		m_dFeatureValue = dValue
		m_sFeatureString = sString
	End Sub
	
    ''' <summary>
    ''' Copies the three fields into the caller's ByRef variables rather than returning them.
    ''' </summary>
    Public Function GetFeatureValues(ByRef efFeatureNumber As enumFeature, ByRef dValue As Double, ByRef sString As String) As Boolean
        GetFeatureValues = False

        efFeatureNumber = m_efFeatureNumber
        dValue = m_dFeatureValue
        sString = m_sFeatureString
    End Function
End Class
