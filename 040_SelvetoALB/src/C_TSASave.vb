''' <summary>
''' Abstract TSA saver: subclasses implement Save, a type check, saving a workplace's resource
''' objects, saving or deleting a TSA given both oTSA and oOldTSA, and saving relations.
''' </summary>
Friend MustInherit Class C_TSASave

    Public MustOverride Function Save() As Boolean

    Public MustOverride Function IsCorrectType() As Boolean

    Public MustOverride Sub SaveTSARelatedResourceObjects(ByVal bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oWorkplace As CD_Workplace)

    Public MustOverride Overloads Function SaveTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA) As Boolean

    Public MustOverride Overloads Sub DeleteTSA(ByRef oTSA As CD_TSA, ByRef oOldTSA As CD_TSA)

    Public MustOverride Function SaveTSARelations() As Boolean

End Class
