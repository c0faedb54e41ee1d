' Wraps a VB Collection of C_FeatureValue entries keyed by the feature enum's member name, so each
' feature appears at most once and can be found by name.
Option Strict Off
Option Explicit On
Friend Class C_FeatureColl
	Public m_Col As Collection
	
	Public Function Add(ByRef efFeature As enumFeature, Optional ByRef dFeatureValue As Double = 0, Optional ByRef sFeatureString As String = "") As C_FeatureValue
		Dim oNewMember As C_FeatureValue
		
		oNewMember = New C_FeatureValue
		
		'set the properties passed into the method
		oNewMember.SetFeatureValues(efFeature, dFeatureValue, sFeatureString)
		' The key is the enum's ToString, e.g. "F_MAXCAR". Adding the same feature twice raises an
		' ArgumentException from the Collection.
		m_Col.Add(oNewMember, efFeature.ToString())
		
		Add = oNewMember
		oNewMember = Nothing
	End Function
	
	Public Sub New()
        m_Col = New Collection
	End Sub
End Class
