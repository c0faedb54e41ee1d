' Manages the product variant collection of the data model: registering a newly added variant,
' finding the active and main variant, removing one or all empty variants, switching the viewed
' variant and counting workers. Adding and removing mirror each other. Each touches the
' per-variant entry in every workplace of the current and deleted stations, re-places or detaches
' material relations, then re-merges containers by the logistics planning mode. Both collect the
' affected outside corners in a sorted list and recalculate their container positions last.
' RemoveEmptyProductVariants relies on RemovePV to keep weights, the active variant and the main
' variant consistent after each removal.
Imports System.Windows.Forms

Partial Friend Class CD_Data
    Implements _CDDataObject

    'Since PPR is not recognised as a feature but as DB version, this needs to be given from GUI-> C_settings object

#Region "Product variant functions"

  ''' <summary>
  ''' Runs once a variant has been created; the Count = 2 test further down assumes the new variant
  ''' is already in colProductVariant. Returns RV_UNDO when validation rejects the variant. Returns
  ''' the balancing result when balancing reports RV_FALSE or RV_UNDO, in which case none of the
  ''' material or view updates below run. Otherwise it returns RV_TRUE.
  ''' </summary>
  Public Function UpdateAfterAddProVariant(ByRef oProductVariant As CD_ProductVariant, Optional ByVal bDuplicatePV As Boolean = False) As enumReturnValue

    Dim oStation As CD_Station
    Dim oWorkPlace As CD_Workplace
    Dim sDialogmessage As String = ""
    oCApp.SetHourglass(True)


    ' The hourglass is switched on before validation, so it must be switched off on this early
    ' exit as well as on the normal path.
    If UpdateAfterAddProVariant_IsPVOk(oProductVariant, bDuplicatePV) = False Then
      oCApp.SetHourglass(False)
      Return enumReturnValue.RV_UNDO
    End If

    ' Every workplace gets an entry keyed by the new variant's OID that refers to itself. Deleted
    ' stations are included so they carry the same keys that RemovePV later deletes from both
    ' station sets.
    For Each oStation In oCDAta.oLine.collStations.IncludingParallelStations

      For Each oWorkPlace In oStation.collWorkPlace
        oWorkPlace.colRelRWList.Add(oProductVariant.sOID, oWorkPlace)
      Next
    Next

    For Each oStation In oCDAta.oLine.collDeletedStations.IncludingParallelStations

      For Each oWorkPlace In oStation.collWorkPlace
        oWorkPlace.colRelRWList.Add(oProductVariant.sOID, oWorkPlace)
      Next
    Next

    If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS AndAlso Not oCDAta.CheckIdenticalProcessesPartConsistency() Then
    Else
    End If

    oCApp.SetHourglass(False)

    ' Duplicated variants skip balancing entirely. A changed main model forces a full rebalance
    ' (Nothing as variant) without asking. bMainModelChanged is only reset when that rebalance
    ' succeeds. Otherwise the user decides whether only the new variant is balanced.
    If Not bDuplicatePV Then
      If oCDAta.bMainModelChanged Then

        Dim returnvalue As enumReturnValue = _
                oCBalancing.DoAutomaticBalancing(True, Nothing, True, False)
        If returnvalue = enumReturnValue.RV_FALSE Or returnvalue = enumReturnValue.RV_UNDO Then
          Return returnvalue
        End If

        oCDAta.bMainModelChanged = False

      Else
        Dim sMessage As String = TT("Should the added product variant automatically be balanced to it?")
        Dim sCaption As String = TT("Automatic Line Balancing")
        If MessageBox.Show(sMessage, sCaption, _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, _
                           MessageBoxDefaultButton.Button1, _
                           MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes Then

          Dim returnvalue As enumReturnValue = _
                  oCBalancing.DoAutomaticBalancing(True, oProductVariant, True, False)

          If returnvalue = enumReturnValue.RV_FALSE Or returnvalue = enumReturnValue.RV_UNDO Then
            Return returnvalue
          End If

        Else

        End If
      End If
    End If

    ' With exactly two variants in the averaged mix view, the mode is changed through gChangeMode
    ' before the view is reset further down.
    If colProductVariant.Count = 2 And oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE Then
      gChangeMode(False)
    End If

      ' Both master-sharing part modes need the material planning attributes of all processes
      ' rebuilt before containers are merged below.
      If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
               oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
        InitMaterialPlanningAttributesForAllProcs(True, True)

      End If
    ' Collects each affected outside corner once, keyed by its container area OID with station
    ' sequence number, so the corners are recalculated in key order at the end.
    Dim collOutsideCorner As New SortedList(Of String, CD_OutsideCorner)
    If oFeature.IsAdvMatPlan Then
      For lProcIndex As Integer = 1 To oProductVariant.collProcessGraph.Count
        Dim oCDProc As CD_Process
        oCDProc = oProductVariant.collProcessGraph.Item(lProcIndex)
        ' Only balanced processes are considered. A relation that follows the master under a
        ' master-sharing mode stays where it is; every other relation is handed to the outside
        ' corner of its container area.
        If oCDProc IsNot Nothing And oCDProc.IsBalanced Then
          For lMatRealationIndex As Integer = 1 To oCDProc.oContainerBunch.collMaterialRelation.Count
            Dim oCDMR As CD_MaterialRelation
            oCDMR = oCDProc.oContainerBunch.collMaterialRelation.Item(lMatRealationIndex)
            If oCDMR IsNot Nothing Then
              If ((oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
               Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) _
               And oCDMR.bUseMasterForMaterialPlanning) = True Then
                ' do nothing
              Else

                If oCDMR.oContainerArea IsNot Nothing Then
                  ' After the hand-over the relation's container area is cleared, and the corner
                  ' recorded for recalculation is the one now held by the relation itself.
                  oCDMR.oContainerArea.oOutsideCorner.AddMatRel(oCDMR, False, False, True, False, False, True, True)

                  oCDMR.oContainerArea = Nothing

                  If collOutsideCorner.ContainsValue(oCDMR.oOutsideCorner) = False Then
                    collOutsideCorner.Add(oCDMR.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oCDMR.oOutsideCorner)
                  End If
                Else
                  If oCDMR.oOutsideCorner IsNot Nothing Then
                    If collOutsideCorner.ContainsValue(oCDMR.oOutsideCorner) = False Then
                      collOutsideCorner.Add(oCDMR.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oCDMR.oOutsideCorner)
                    End If
                  End If
                End If

              End If
            End If

          Next lMatRealationIndex

        End If
      Next lProcIndex


    End If
    ' Containers are merged either per material area or per station, matching the planning mode,
    ' and the whole data object is then submitted for redraw.
    If oFeature.IsAdvMatPlan Then
      If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
        MergeContainersInAllCA(True)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
      ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
        MergeContainersInAllStations(True)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
      End If
    End If
    ' Container positions are recalculated once per collected corner, and both the corner and its
    ' container area are redrawn.
    If oFeature.IsAdvMatPlan Then
      For Each oCDOutSideCorner As CD_OutsideCorner In collOutsideCorner.Values
        oCDOutSideCorner.CalcContainerPositions(False, Nothing)
        oCViewController.Submit(oCDOutSideCorner.oContainerArea, enumHint.H_UPDATE)
        oCViewController.Submit(oCDOutSideCorner, enumHint.H_UPDATE)
      Next oCDOutSideCorner

    End If

    ' The condition holds unless both modes are already set, so after adding, the view always
    ' shows separated variants in show-all mode.
    If Not oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Or _
      Not oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE Then
      oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED
      oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE

      'QSTPACB-8 keine mix- Variantenvergleich!
      oCV_Balancing.SwitchProcessDisplay(False)
    End If
      ' Re-sorting by weight runs after every add, including duplicates, followed by a refresh of
      ' the ALB menu.
      oCDAta.colProductVariant.ReSortProductVarByWeight()
    oCViewController.UpdateMenu("ALB")
    Return enumReturnValue.RV_TRUE


  End Function

  ''' <summary>
  ''' This function gets the active Modell
  ''' </summary>
  ''' <returns>active CD_ProductVariant</returns>
  ''' <remarks></remarks>
  Public Function GetActiveModel() As CD_ProductVariant

    'search for active model
    For Each oProductVariant As CD_ProductVariant In colProductVariant
      ' The first variant flagged active is returned; later flags are not examined.
      If oProductVariant.bActive Then Return oProductVariant
    Next
    'no act model = error
    If colProductVariant.Count > 0 Then
      ' As a fallback the first variant is made active, which changes the data. With an empty list
      ' only the debug stop runs and no variant is returned.
      gDebugStop("CRITICAL: No Active Model!!")
      'debug dummy function: set first model active
      colProductVariant.Item(1).bActive = True
      Return colProductVariant.Item(1)
    Else
      gDebugStop("CRITICAL: List of all product variants is empty!!")
    End If

  End Function

  ''' <summary>
  ''' This function gets the main Modell
  ''' </summary>
  ''' <returns>Main CD_ProductVariant</returns>
  ''' <remarks></remarks>
  Public Function GetMainModel() As CD_ProductVariant

    'search for main model
    For Each oProductVariant As CD_ProductVariant In colProductVariant
      ' The first variant flagged as main is returned, with the same fallback to the first variant
      ' as GetActiveModel.
      If oProductVariant.bMainVariant Then Return oProductVariant
    Next
    'no main model ´= error
    If colProductVariant.Count > 0 Then
      gDebugStop("CRITICAL: No Main Model!!")
      'debug dummy function: set first model as main
      colProductVariant.Item(1).bMainVariant = True
      Return colProductVariant.Item(1)
    Else
      gDebugStop("CRITICAL: List of all product variants is empty!!")
    End If
  End Function

  ''' <summary>
  ''' Removes an Modell.
  ''' </summary>
  ''' <returns>enumReturnValue</returns>
  ''' <remarks></remarks>
  Public Function ShowRemoveProductVariantDialog() As enumReturnValue
    Dim returnvalue As enumReturnValue = enumReturnValue.RV_FALSE
    ' The dialog reports its outcome through Tag: only "OK" gives RV_TRUE and refreshes the active
    ' variant label; an empty or other Tag gives RV_FALSE.
    Dim [oF] As New dlgRemovePV

    gShowDialog([oF])

    If [oF].Tag <> "" Then
      If [oF].Tag = "OK" Then
        returnvalue = enumReturnValue.RV_TRUE
        oCApp.frmmain.UpdateActiveProductVariantLabel()

      End If
    End If

    ' The dialog is closed only after its Tag has been read.
    [oF].Close()
    Return returnvalue

  End Function

  ''' <summary>
	''' Removes passed CD_ProductVariant from the data model: removes it from all controllers by changing the refenrence counter
  ''' </summary>
  ''' <param name="oProductVariant"></param>
  ''' <remarks>RefCount Model change</remarks>
  Public Function RemovePV(ByRef oProductVariant As CD_ProductVariant) As Boolean
    Dim dTotalWeight As Double
    Dim i As Short
    Dim sMetaMessage As String
    Dim collOutsideCorner As New SortedList(Of String, CD_OutsideCorner)

    ' For each process, its material relations are removed from their container area, from their
    ' outside corner (advanced material planning only) and from the global relation collection.
    ' The touched corners are recorded for the final recalculation.
    For Each oCDProc As CD_Process In oProductVariant.collProcessGraph
      If oCDProc.oContainerBunch.collMaterialRelation.Count > 0 Then
        For Each oCDMatRel As CD_MaterialRelation In oCDProc.oContainerBunch.collMaterialRelation
          If oCDMatRel IsNot Nothing Or oCDMatRel.oContainerArea IsNot Nothing Then
            If oCDMatRel.oContainerArea IsNot Nothing Then
              If oFeature.IsAdvMatPlan Then
                If Not collOutsideCorner.ContainsValue(oCDMatRel.oContainerArea.oOutsideCorner) Then
                  collOutsideCorner.Add(oCDMatRel.oContainerArea.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oCDMatRel.oContainerArea.oOutsideCorner)
                End If
              End If
              oCDMatRel.oContainerArea.RemoveContainer(oCDMatRel.sOID, False, False)
            End If
            If oFeature.IsAdvMatPlan Then
              If Not oCDMatRel.oOutsideCorner Is Nothing Then
                If Not collOutsideCorner.ContainsValue(oCDMatRel.oOutsideCorner) Then
                  collOutsideCorner.Add(oCDMatRel.oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber, oCDMatRel.oOutsideCorner)
                End If
                oCDMatRel.oOutsideCorner.RemoveContainer(oCDMatRel.sOID, False, False)
              End If
            End If
            oCDAta.colMaterialRelations.Remove(oCDMatRel.sOID)

          End If
        Next
      End If


      ' Process and assembly relations are detached so no other process keeps a link into the
      ' removed variant.
      If oCDProc.collProcessRelations.Count > 0 Then
        For Each oRelProc As CDR_Process In oCDProc.collProcessRelations
          If oRelProc IsNot Nothing Then
            oRelProc.RemoveFromAll()
          End If
        Next
      End If

      If oCDProc.collAssemblyProcessRelations.Count > 0 Then
        For Each oCDRProc As CDR_Process In oCDProc.collAssemblyProcessRelations
          If oCDRProc IsNot Nothing Then
            oCDRProc.RemoveAllAssemblyRelation()
          End If
        Next
      End If

    Next

    '---------------------------------- 
    ' delete pv from the workplaces in the pw Colls
    '----------------------------------
    For Each oStation As CD_Station In oCDAta.oLine.collStations.IncludingParallelStations
      ' Mirrors UpdateAfterAddProVariant by deleting the variant's entry from workplaces in both
      ' current and deleted stations.
      For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
        oWorkPlace.removeRelPWListBysOID(oProductVariant.sOID)
      Next
    Next
    For Each oStation As CD_Station In oCDAta.oLine.collDeletedStations.IncludingParallelStations
      For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
        oWorkPlace.removeRelPWListBysOID(oProductVariant.sOID)
      Next
    Next

    '---------------------------------- 
    ' delte pv also from the collection
    '----------------------------------
    For i = 1 To oCDAta.colProductVariant.Count
      If oProductVariant.sOID = oCDAta.colProductVariant.Item(i).sOID Then
        oCDAta.colProductVariant.Remove(i)
        Exit For
      End If
    Next i

    ' The first variant absorbs whatever weight the others leave. For example, remaining weights
    ' 0.3 and 0.25 sum to 0.55, so the first gets 1 − 0.55 = 0.45. A single remaining variant gets
    ' 1.
    If oCDAta.colProductVariant.Count > 1 Then
      For i = 2 To oCDAta.colProductVariant.Count
        dTotalWeight = dTotalWeight + oCDAta.colProductVariant.Item(i).dWeight
      Next i
      oCDAta.colProductVariant.Item(1).dWeight = 1 - Math.Round(dTotalWeight, 5)
    Else
      oCDAta.colProductVariant.Item(1).dWeight = 1
    End If

    ' If the removed variant was active, the first variant becomes active and the model mode OID
    ' follows it.
    If oProductVariant.bActive Then
      oCDAta.colProductVariant.Item(1).bActive = True
      oCDAta.sPVModelModeOID = oCDAta.colProductVariant.Item(1).sOID
      sMetaMessage = TT("Product variant %1 was set as active variant.")
      MsgBox(gFPrint(sMetaMessage, oCDAta.colProductVariant.Item(1).sName), MsgBoxStyle.Information, TT("New active product variant"))
    End If

    ' If the removed variant was main, the first variant becomes main and the material master is
    ' rebuilt. The advanced variant of that rebuild receives the collected outside corners.
    If oProductVariant.bMainVariant Then
      oCDAta.colProductVariant.Item(1).bMainVariant = True
      sMetaMessage = TT("Product variant %1 was set as main variant.")
      MsgBox(gFPrint(sMetaMessage, oCDAta.colProductVariant.Item(1).sName), MsgBoxStyle.Information, TT("New main variant"))
      If oFeature.IsAdvMatPlan Then
        oCDAta.MakeMaterialMasterInMainPVNew(collOutsideCorner)
      Else
        oCDAta.MakeMaterialMasterInMainPV()
      End If


    End If

    ' Only current stations are updated here, without expanding parallel stations and without the
    ' deleted stations.
    For Each oStation As CD_Station In oCDAta.oLine.collStations
      For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
        oWorkplace.UpdateAfterBalance(True, False)
      Next
    Next

    ' Same material re-initialisation, merging and corner recalculation as after adding, so both
    ' paths leave containers in the same state.
    If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or _
        oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
      InitMaterialPlanningAttributesForAllProcs(True, False)
    End If

    If oFeature.IsAdvMatPlan Then
      If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
        MergeContainersInAllCA(True)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
      ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
        MergeContainersInAllStations(True)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
      End If
    End If

    If oFeature.IsAdvMatPlan Then
      For Each oCDOutSideCorner As CD_OutsideCorner In collOutsideCorner.Values
        oCDOutSideCorner.CalcContainerPositions(False, Nothing)
        oCViewController.Submit(oCDOutSideCorner.oContainerArea, enumHint.H_UPDATE)
        oCViewController.Submit(oCDOutSideCorner, enumHint.H_UPDATE)
      Next oCDOutSideCorner
    End If

  End Function


  ''' <summary>
  ''' Removes all empty Modelle.
  ''' </summary>
  ''' <param name="bShowMessage"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function RemoveEmptyProductVariants(ByRef bShowMessage As Boolean) As Boolean
    Dim bReturnValue As Boolean = False

    ' The loop runs backwards because RemovePV shrinks the collection. Count is re-read on every
    ' pass, so the last variant always stays. For example, with A (processes), B (empty) and C
    ' (empty), C and then B are removed and A is kept. If all three are empty, A stays and only
    ' triggers the message.
    For lPVCIndex As Integer = oCDAta.colProductVariant.Count To 1 Step -1
      Dim oCDPV As CD_ProductVariant = oCDAta.colProductVariant.Item(lPVCIndex)
      If oCDAta.colProductVariant.Count > 1 Then
        If oCDPV.collProcessGraph.Count = 0 Then
          ' bShowMessage only suppresses the removal notice; the warning for a last, empty variant
          ' is always shown.
          If bShowMessage = True Then
            MsgBox(gFPrint(TT("The product variant '%1' contains no processes anymore!"), oCDPV.sName) & ControlChars.NewLine & _
                  TT("It will be removed from the balancing!"), MsgBoxStyle.Exclamation)

          End If
          RemovePV(oCDPV)
          oCViewController.UpdatePVComboBox()

          bReturnValue = True
        Else
          'Do nothing. Variante hat Prozesse und ist daher in Ordnung.
        End If
      Else 'If only one left, it has to stay
        If oCDPV.collProcessGraph.Count = 0 Then
          MsgBox(gFPrint(TT("The product variant '%1' contains no processes!"), oCDPV.sName), MsgBoxStyle.Exclamation)
        End If
      End If

    Next lPVCIndex


    Return bReturnValue
  End Function

#End Region

  ''' <summary>
  ''' intended to switch the active modell
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks>add View argument</remarks>
  Function ChangeMultiModeView() As enumReturnValue
    ' The selected combo box item is stored directly as the model mode OID, and the whole data
    ' model is then submitted for redraw. The result is always RV_TRUE.
    Dim returnValue As enumReturnValue = enumReturnValue.RV_TRUE

    'active model has changed by user screen adjust view
    m_sPVModelModeOID = oCApp.frmmain.cmbModel.Items(oCApp.frmmain.cmbModel.SelectedIndex)

    oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

    Return returnValue

  End Function

  ''' <summary>
  ''' Sums lMultiCycleCount over workplaces that have a process, using the current station list
  ''' only. For example, two qualifying workplaces with counts 1 and 2 give 3.
  ''' </summary>
  Public Function GetTotalWorkerNumber() As Integer
    Dim iNumber As Integer = 0

    ' With the PMS feature a workplace counts only if it is named "Werker"; otherwise it counts
    ' only if its process type is manual.
    If oFeature.IsPMS Then
      For Each oCDStation As CD_Station In mvaroLine.collStations
        For Each oCDWorkplace As CD_Workplace In oCDStation.collWorkPlace
          If oCDWorkplace.HasProcess(True, "") And oCDWorkplace.sName = "Werker" Then
            iNumber += oCDWorkplace.lMultiCycleCount
          End If
        Next
      Next
    Else
      For Each oCDStation As CD_Station In mvaroLine.collStations
        For Each oCDWorkplace As CD_Workplace In oCDStation.collWorkPlace
          If oCDWorkplace.HasProcess(True, "") And oCDWorkplace.GetProcessType = enumStationType.ST_MANU Then
            iNumber = iNumber + oCDWorkplace.lMultiCycleCount
          End If
        Next
      Next
    End If

    GetTotalWorkerNumber = iNumber
  End Function
End Class
