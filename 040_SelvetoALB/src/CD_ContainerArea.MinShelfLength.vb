Partial Friend Class CD_ContainerArea

    ''' <summary>
    ''' Outer length of the shortest shelf standing in this area; 0 when the area holds no shelf.
    ''' </summary>
    Friend Function CalcMinShelfLength() As Double
        Dim dMin As Double = 0
        For Each oMatRel As CD_MaterialRelation In collMatRelation
            If oMatRel.bIsShelf AndAlso IsSomething(oMatRel.oShelf) Then
                If dMin = 0 Or oMatRel.oShelf.pOuterGeometry.Length < dMin Then dMin = oMatRel.oShelf.pOuterGeometry.Length
            End If
        Next
        Return dMin
    End Function

End Class
