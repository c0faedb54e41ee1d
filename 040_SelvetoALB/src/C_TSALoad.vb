''' <summary>
''' Abstract TSA loader: subclasses implement the main load, a type check, loading a workplace's
''' resource objects, resource and implements relations, and precedence and part relations.
''' </summary>
Friend MustInherit Class C_TSALoad

    Public MustOverride Function Load() As Boolean
    Public MustOverride Function IsCorrectType() As Boolean
    Public MustOverride Function LoadTSARelatedResourceObjects(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace) As Boolean
    Public MustOverride Function LoadTSAWithResourceRelationsAndImplementsRelations(ByVal oWorkplace As CD_Workplace) As Boolean
    Public MustOverride Function LoadTSAPrecedenceAndPartRelations() As Boolean

End Class
