''' <summary>
''' The other half of CD_WorkingUnit: the fields its methods read and the members that CD_Machine
''' and CD_Worker override.
''' </summary>
Partial Public MustInherit Class CD_WorkingUnit

    Friend m_Name As String
    Friend m_sOID As String
    Friend m_sOIDReal As String
    Friend m_listWorkplaces As New List(Of CD_Workplace)

    Friend MustOverride Function CDDataObject_eClass() As modMain.enumClassType

    Private Function _CDDataObject_eClass() As modMain.enumClassType Implements _CDDataObject.eClass
        Return CDDataObject_eClass()
    End Function

    ' The working unit as the assignment dialog shows it
    Friend MustOverride Function CreateWUforDialog() As WorkingUnitAssignment.WorkingUnit

    ' The E5 plan type the unit is saved with
    Friend MustOverride Function GetPlanType() As String

    Friend MustOverride ReadOnly Property ConfigurationKey() As modMain.enumConfiguration

    Friend MustOverride Function Clone() As CD_WorkingUnit

    Friend MustOverride Function CreateWorkArea() As CD_WorkArea

End Class
