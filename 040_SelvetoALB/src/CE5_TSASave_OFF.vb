' ******************************************************************************
' ******************************************************************************
Friend Class CE5_TSASave_OFF
    Inherits C_TSASave

    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Writes nothing and reports success to the caller.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        Return True
    End Function


    Public Overrides Function IsCorrectType() As Boolean

        ' And evaluates both operands. A feature set that is not PMS with eTsaOption TSA_SaveTSAs
        ' gives False. Every other combination gives True, including PMS with that option.
        If ((oFeature.IsPMS = False) And (oGlobalSettings.eTsaOption = enumTSAOptions.TSA_SaveTSAs)) Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Overrides Sub SaveTSARelatedResourceObjects(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, _
                                                       ByVal oWorkplace As CD_Workplace)

    End Sub

    ''' <summary>
    ''' Like Save, SaveTSA and SaveTSARelations report success without writing any TSA or relation.
    ''' </summary>
    Public Overrides Function SaveTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean
        Return True
    End Function

    Public Overrides Sub DeleteTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA)
    End Sub

    Public Overrides Function SaveTSARelations() As Boolean

        Return True

    End Function
End Class
