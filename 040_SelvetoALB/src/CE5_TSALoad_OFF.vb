''' <summary>
''' Stands in for TSA loading when TSA handling is off: each load step returns True at once, without
''' reading the project root or the workplace passed to it.
''' </summary>
Friend Class CE5_TSALoad_OFF
    Inherits C_TSALoad

#Region "IMPLEMENTATION"
    Public Overrides Function Load() As Boolean
        Return True
    End Function
    Public Overrides Function IsCorrectType() As Boolean
        ' Accepts the PMS feature or the no-TSA option; VB's Or does not short-circuit, so both
        ' settings are read every time.
        If oFeature.IsPMS Or oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Overrides Function LoadTSARelatedResourceObjects(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace) As Boolean
        Return True
    End Function
    Public Overrides Function LoadTSAWithResourceRelationsAndImplementsRelations(ByVal oWorkplace As CD_Workplace) As Boolean
        Return True
    End Function
    Public Overrides Function LoadTSAPrecedenceAndPartRelations() As Boolean
        Return True
    End Function
#End Region
End Class
