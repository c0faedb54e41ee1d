' Re-runs and adjusts container merging when logistics planning shares a master container between
' processes with the same parts in one material area or station. RefineMergeForNewModes repeats
' the global merge and the container repositioning until no more merges happen.
' SetGoodContainerAreaDuringMerge tries to place a material relation into a shelf of the given
' container area, adding a standard shelf when automatic shelf handling is on.
' UpdateMergeContainerPosOnMove gives the free duplicate of each material relation of a moved
' process the spot that relation holds in its old area or station.
Partial Class CD_Data

  Function RefineMergeForNewModes(Optional ByRef bModeChange As Boolean = True) As Boolean

    If bModeChange Then
      'Recalculate merge for station mode:


      Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
      ' Only the two master modes scoped to a material area or a station need the iterative merge;
      ' other modes go straight to clearing the hourglass.
      Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA, enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
        Dim i As Int32 = 1
        Dim bMergeDone As Boolean
        While True
          bMergeDone = oCDAta.CarryOutMerge()
          ' With i starting at 1 this allows at most six CarryOutMerge calls and five
          ' repositioning passes: at i=6 one more merge runs and the loop exits.
          If bMergeDone = False OrElse i > 5 Then
            Exit While
          End If
          ' Positions of every station are recomputed after each successful merge, so the next
          ' CarryOutMerge works on current positions.
          For Each oStat As CD_Station In oCDAta.oLine.collStations
            oStat.CalcContainerPositions(True)
          Next
          i += 1
        End While
      End Select
      oCApp.SetHourglass(False)
    End If
  End Function

  Function SetGoodContainerAreaDuringMerge(ByRef oProcess As CD_Process, ByRef oMatRel As CD_MaterialRelation, ByRef oGoodCA As CD_ContainerArea) As Boolean
    Dim eLP As enumLogisticsPlanning = oCDAta.oCSettings.oBalancing.eLogisticsPlanning
    ' No shelf placement is done in these modes, and the function returns its default False.
    If eLP = enumLogisticsPlanning.LP_NONE OrElse eLP = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS OrElse eLP = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then Exit Function

    If oGoodCA Is Nothing Then Exit Function
    Dim oGoodCA_Next As CD_ContainerArea
    Dim bContinue As Boolean = True

    Dim oSameMatRel As CD_MaterialRelation
    Dim oDoneShelf As CD_Shelf
    Dim eShelfRet As enumShelfReturnValue
    While True
      ' oSameMatRel matters only when the shelf already exists, deciding whether that still counts
      ' as success.
      oSameMatRel = oGoodCA.CanPartBinBeMerged(oMatRel)
      Dim bActualPlacement As Boolean = True

      ' Existing shelves are tried in collection order; SRV_OK or SRV_SHELFALREADYEXISTS ends the
      ' search, and any other result moves on to the next shelf.
      For Each matRel As CD_MaterialRelation In oGoodCA.collMatRelation
        If matRel.bIsShelf = True Then
          eShelfRet = oMatRel.bPutIntoShelf(matRel.oShelf, bActualPlacement)
          Select Case eShelfRet
          Case enumShelfReturnValue.SRV_OK
            Return (True)
          Case enumShelfReturnValue.SRV_SHELFALREADYEXISTS
            If IsSomething(oSameMatRel) Then
              Return (True)
            Else
              Return (False)
            End If
          End Select
        End If
      Next matRel


      ' A standard shelf of the relation's default level is added only if the area's remaining
      ' length fits its outer length. If the relation then does not fit, the shelf is removed from
      ' the area and from the shelf collection, and the in-shelf flag is reset.
      If oGlobalSettings.bAutomaticShelfHandling Then
        oDoneShelf = oCDAta.getStandardShelf(oMatRel.lDefaultShelfLevel)
        If IsSomething(oDoneShelf) Then
          If oGoodCA.GetRemainingLength(False, Nothing) >= oDoneShelf.pOuterGeometry.Length Then
            oDoneShelf = oGoodCA.AddShelf(oDoneShelf)
            If oMatRel.bPutIntoShelf(oDoneShelf, bActualPlacement) = enumShelfReturnValue.SRV_OK Then
              Return (True)
            End If
            oMatRel.bIsInShelf = False
            oGoodCA.RemoveContainer(oDoneShelf.oFatherMatRel.sOID, False, False)
            oCDAta.collShelves.Remove(oDoneShelf.sOID)
          End If
        Else
          Return (False)
        End If
      End If
      If bContinue = True Then Exit While
      If oGoodCA.GetRemainingLength(False, Nothing) <= oMatRel.GetTotalLength Then Exit While
      oGoodCA_Next = oGoodCA.GetNextContainerArea


      If oGoodCA_Next Is Nothing Then
        Exit While
      End If
      oGoodCA = oGoodCA_Next
      'Check if material relation goes into shelf
    End While
  End Function

  Sub UpdateMergeContainerPosOnMove(ByRef oProcMoved As CD_Process, ByRef oTargetCA As CD_ContainerArea)
    Dim oSameMatRel As CD_MaterialRelation
    If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
      For Each oMatRel As CD_MaterialRelation In oProcMoved.oContainerBunch.collMaterialRelation
        ' Only relations still in an area other than the target are handled, and their duplicate
        ' is looked up in that old area.
        If oMatRel.oContainerArea IsNot Nothing AndAlso oMatRel.oContainerArea.sOID <> oTargetCA.sOID Then
          oSameMatRel = oMatRel.oContainerArea.collDupMatRelation.GetSameMatRelation(oMatRel)
          ' A duplicate is free only if it is in no container area and at no outside corner. It
          ' then takes the old spot, either added at the same X and Y or through AddandReplace in
          ' the shelf.
          If oSameMatRel IsNot Nothing AndAlso (oSameMatRel.oContainerArea Is Nothing And oSameMatRel.oOutsideCorner Is Nothing) Then
            If oMatRel.bIsInShelf = False Then
              oMatRel.oContainerArea.AddMatRel(oSameMatRel, False, False, True, False, False, False, True)
              oSameMatRel.pGeometry.X = oMatRel.pGeometry.X
              oSameMatRel.pGeometry.Y = oMatRel.pGeometry.Y
            Else 'Add And replace in shelf
              Dim oShelf As CD_Shelf = oMatRel.oShelf
              If oShelf IsNot Nothing Then
                oShelf.AddandReplace(oSameMatRel, oMatRel)
              End If
            End If
          End If
        End If
      Next oMatRel
    ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then 'Place material relation copy into other station of same side
      For Each oMatRel As CD_MaterialRelation In oProcMoved.oContainerBunch.collMaterialRelation
        ' Relations still in another station get their free duplicate, searched in the left area
        ' first, then in the right.
        If oMatRel.oContainerArea IsNot Nothing AndAlso oMatRel.oContainerArea.oStation.sOID <> oTargetCA.oStation.sOID Then
          oSameMatRel = oMatRel.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).collDupMatRelation.GetSameMatRelation(oMatRel)
          If oSameMatRel IsNot Nothing AndAlso (oSameMatRel.oContainerArea Is Nothing And oSameMatRel.oOutsideCorner Is Nothing) Then
            If oMatRel.bIsInShelf = False Then
              ' The duplicate goes to the area on the original relation's side, whichever side's
              ' collection held it.
              oMatRel.oContainerArea.oStation.oContainerArea(oMatRel.oContainerArea.eSide).AddMatRel(oSameMatRel, False, False, True, False, False, False, True)
              oSameMatRel.pGeometry.X = oMatRel.pGeometry.X
              oSameMatRel.pGeometry.Y = oMatRel.pGeometry.Y
              ' The jump skips the right-side search once a left-side duplicate is placed; a
              ' missing shelf still falls through to it.
              GoTo nextMatRel
            Else 'Add And replace in shelf
              Dim oShelf As CD_Shelf = oMatRel.oShelf
              If oShelf IsNot Nothing Then
                oShelf.AddandReplace(oSameMatRel, oMatRel)
                GoTo nextMatRel
              End If
            End If
          End If
          oSameMatRel = oMatRel.oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.GetSameMatRelation(oMatRel)
          If oSameMatRel IsNot Nothing AndAlso (oSameMatRel.oContainerArea Is Nothing And oSameMatRel.oOutsideCorner Is Nothing) Then
            If oMatRel.bIsInShelf = False Then
              oMatRel.oContainerArea.oStation.oContainerArea(oMatRel.oContainerArea.eSide).AddMatRel(oSameMatRel, False, False, True, False, False, False, True)
              oSameMatRel.pGeometry.X = oMatRel.pGeometry.X
              oSameMatRel.pGeometry.Y = oMatRel.pGeometry.Y
            Else 'Add And replace in shelf
              Dim oShelf As CD_Shelf = oMatRel.oShelf
              If oShelf IsNot Nothing Then
                oShelf.AddandReplace(oSameMatRel, oMatRel)
              End If
            End If
          End If
        End If
nextMatRel:
      Next oMatRel
    End If


  End Sub

End Class
