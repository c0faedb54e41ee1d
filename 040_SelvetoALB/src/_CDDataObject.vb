' Common data-object contract covering identifiers, name, class type, rating level, action-driven
' Modify, and TearDown.
#Region " _CDDataObject "
Friend Interface _CDDataObject

    ReadOnly Property rLevel() As Single
    Function eClass() As enumClassType
    Function Modify(ByRef oAction As CD_Action) As enumReturnValue
    Function sName() As String
    Function sOID() As String
    Function sOIDReal() As String
    Function TearDown() As Boolean

End Interface
#End Region
