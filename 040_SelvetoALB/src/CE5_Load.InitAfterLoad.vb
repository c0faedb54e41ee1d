' Turns freshly loaded model data into a consistent state for editing. InitAfterLoad walks every
' product variant, or only the one passed in, and prepares each process in its graph. When all
' variants are handled it also runs the model-wide steps: shelf repair, station initialization,
' view refresh, weight and width checks, and restoring the dirty flag.
' InitAfterLoadAndBackupIsStored either returns the result of the new path when the advanced
' material planning feature is on, or runs the older path. That older path moves containers out of
' shelves, releases fixed positions, drops emptied shelves and recalculates container positions on
' each station side. Every method works on the shared oCDAta model and the view controller.
Partial Friend Class CE5_Load
  Implements I_Load

  Public Function InitAfterLoad(Optional ByRef oOnlyThisPV As CD_ProductVariant = Nothing) As Boolean Implements I_Load.InitAfterLoad

    'nach dem Laden ist eine Nacharbeitung erforderlich
    'Alle Objekte müssen Referenzen auf andere Objekte füllen

    Try

      'Zuerst prüfen ob ein Prozess Graph keinen Workplace hat
      For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
        ' This runs over all variants even when only one variant is requested, so every process
        ' without a workplace gets bIsNew, not just those of oOnlyThisPV.
        For Each oProc As CD_Process In oPV.collProcessGraph
          If (oProc.oWorkplace Is Nothing) Then
            oProc.bIsNew = True
          End If
        Next oProc
      Next oPV

      ' Runs once for the whole model, ahead of the per-variant loop and regardless of
      ' oOnlyThisPV.
      oCDAta.InitMaterialForInstanceModelLoading()

      'Bestimmte Logistik Attribute exportieren und zuweisen, falls Sie noch nicht gesetzt sind.
      Call lCheckEnhancedLogisticsAttributesAfterLoad()

      ' Ends up True only if oOnlyThisPV is given and at least one variant exists. With an empty
      ' variant collection it stays False and the model-wide branch runs.
      Dim bOnlyOnePV As Boolean = False
      For Each oPV As CD_ProductVariant In oCDAta.colProductVariant

        Dim bDoIt As Boolean = False
        If IsSomething(oOnlyThisPV) Then
          bOnlyOnePV = True
          ' Variants are matched by sOID rather than by reference, so a separate object carrying
          ' the same OID still selects that variant.
          If (oPV.sOID = oOnlyThisPV.sOID) Then
            bDoIt = True
          Else
            bDoIt = False
          End If
        Else
          bDoIt = True
          bOnlyOnePV = False
        End If

        If bDoIt Then
          For Each oProc As CD_Process In oPV.collProcessGraph

            ' Each selected process is reset to PDS_NOTHING before its material relations are
            ' checked and its material is initialized.
            oProc.eDirtyState = enumProDirtyState.PDS_NOTHING

            Call lCheckForMatRelationConsistencyOnLoad(oProc)


            If oProc.HasMaterial Then
              ' bOnlyOnePV is passed on, so the material initialization is told whether it runs
              ' for a single variant.
              Call lInitMaterial(oProc, bOnlyOnePV)
            End If

            ' A TSA is created only when none is attached; one loaded from the file is kept.
            If (oProc.oTSA Is Nothing) Then
              oProc.CreateTSA()
            End If
          Next
        End If

      Next oPV

      ' Everything in this branch is model-wide and is skipped when a single variant is
      ' reinitialized.
      If Not bOnlyOnePV Then

        'Prüfe ob die self und container Tabelle stimmen 
        'prüfe ob die  Shelf Container Areas überein stimmen
        Call lRepairCorruptShelfRelations()

        Call lMarkContainerAreasForRecalc()

        For Each oSta As CD_Station In oCDAta.oLine.collStations
          oSta.InitAfterLoad()
        Next

        Call oCViewController.UpdatePVComboBox()

        'Update ViewMixMode
        If (oCDAta.colProductVariant.Count > 1) Then
          ' With two or more variants the balancing view is switched to separated mode; with one
          ' variant the current mode stays.
          oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED
        End If

        ' The model counts as clean only if it is not a new balancing and no logistics data
        ' changed during load; either condition marks it dirty.
        If oCDAta.IsNewBalancing() = False And m_bLogistikDataHasChanged = False Then
          oCDAta.SetDirty(False)
        Else
          oCDAta.SetDirty(True)
        End If

        Call oCViewController.UpdateMenu("NACH_LADEN")

        'Analysiere ob identische Workareas in den Work Places genutzt werden
        oCDAta.FindIdenticalWorkAreas()

        Call UpdateProcessGraphCheckSum()

        Dim dWeightSum As Double = 0
        For Each oPV As CD_ProductVariant In oCDAta.colProductVariant
          dWeightSum += oPV.dWeight
        Next
        ' Weights are fractions meant to total 1, and rounding to 5 decimals absorbs
        ' floating-point error, so a sum like 0.9999999 passes. With several variants the user is
        ' only informed. With exactly one variant its weight is forced to 1, so a single variant
        ' stored at 0.5 becomes 1. With no variants nothing happens.
        If (System.Math.Round(dWeightSum, 5) <> 1) Then
          If oCDAta.colProductVariant.Count > 1 Then
            MsgBox(TT("The sum of the product variants weights is not 100%!") & vbCrLf & TT("Please check the weights in the settings of the product variants."), vbInformation)
          ElseIf oCDAta.colProductVariant.Count > 0 Then
            ' The collection is indexed from 1 here, so item 1 is the only variant.
            oCDAta.colProductVariant(1).dWeight = 1D
          End If
        End If

        ' Equal widths also trigger the message. The displayed values are divided by 1000 to give
        ' metres. For example, a station width of 4000 against a material area width of 2000 gives
        ' 4000 <= 4000 and shows 4 m against 4 m.
        If System.Math.Round(CDec(oCDAta.oCSettings.oProject.DefaultStationWidth), 5) <= System.Math.Round(CDec(2 * oCDAta.oCSettings.oProject.DefaultMatAreaWidth), 5) Then
          Dim sMessage As String = TT("The station width is smaller than the total width of the material area") & vbCrLf &
                                   gFPrint(TT("Station width: %1 m"), System.Math.Round(CDbl(oCDAta.oCSettings.oProject.DefaultStationWidth) / 1000D, 2)) & vbCrLf &
                                   gFPrint(TT("Total width material area: %1 m"), System.Math.Round(CDbl(2 * oCDAta.oCSettings.oProject.DefaultMatAreaWidth) / 1000D, 2)) & vbCrLf &
                                   TT("Please adjust these geometric settings in the base data!")
          MsgBox(sMessage, vbInformation)
        End If


        ' the unassigned workplaces that fill the PMS stations change no data
        Dim bDirty As Boolean = oCDAta.IsDirty()
        Call CheckWorkplaceAmount(5)
        ' Restores the flag read just before the workplace check, so the clean or dirty decision
        ' made above survives it.
        oCDAta.SetDirty(bDirty)
      Else
        ' In single-variant mode the only model-wide effect is resetting this variant's default
        ' cycle time to the project's default takt time.
        oOnlyThisPV.dDefaultCycleTime = oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime
      End If

    Catch ex As System.ArgumentNullException
      ' Only ArgumentNullException is wrapped; any other exception propagates unchanged. Whenever
      ' nothing is thrown the function returns True.
      Throw New Exception("Initialisation after Load could not be executed properly.", ex)
    End Try

    Return True

  End Function

  ''' <summary>
  ''' First checks the bunch of each visible container whose bunch process is balanced; AndAlso
  ''' stops before oProcess when the bunch is Nothing. Then it reparents each shelf's father
  ''' relation and checks that shelf for overfilling. MoveContainersToReparent runs once, after all
  ''' shelves.
  ''' </summary>
  Private Sub ReparentContainersAfterLoad()

    For Each oMaR As CD_MaterialRelation In oCDAta.colMaterialRelations
      If (oMaR.bIsVisibleInContainerArea AndAlso oMaR.bIsContainer AndAlso Not oMaR.oContainerBunch Is Nothing AndAlso oMaR.oContainerBunch.oProcess.IsBalanced) Then
        oMaR.CheckContainerBunch(True)
      End If
    Next
    For Each oShelf As CD_Shelf In oCDAta.collShelves
      Call oCDAta.ReparentMovedContainerInContainerArea(oShelf.oFatherMatRel)
      Call oShelf.CheckforOverFilledShelvesonLoad(oShelf)
    Next

    oCDAta.MoveContainersToReparent()

  End Sub

  Public Function InitAfterLoadAndBackupIsStored() As Boolean Implements I_Load.InitAfterLoadAndBackupIsStored

    ' The legacy path below always returns False, whereas the new path's own result is passed
    ' through.
    If (oFeature.IsAdvMatPlan = True) Then

      Return InitAfterLoadAndBackupIsStoredNew()

    Else

      ' Special Initialisation for Backup Files
      Dim colTempContainerAreas As New CD_ContainerAreaColl
      Dim colTempMaterialRelations As New CD_MaterialRelationColl

      ' Empty product variants are removed before any container reparenting.
      oCDAta.RemoveEmptyProductVariants(True)

      Call ReparentContainersAfterLoad()

      For Each oMaR As CD_MaterialRelation In oCDAta.colMaterialRelations
        If (oMaR.bIsVisibleInContainerArea And oMaR.bIsContainer) Then
          '-------------------------------------------------------------------------------------------
          ' Because of clean Data 'Shelf'
          If (oMaR.bIsInShelf And oMaR.bRemoveFromShelfAfterLoad) Then
            Dim oShelf As CD_Shelf = oMaR.oShelf
            oShelf(oMaR.lShelfLevel).Remove(oMaR.sOID)
            oShelf.oFatherMatRel.oContainerArea.AddMatRel(oMaR, False, False, True, False, False, False, True)
            If IsSomething(oMaR.oContainerArea) Then oMaR.oContainerArea.RemoveContainer(oMaR.sOID, False, False)

            oMaR.eSide = oMaR.oContainerBunch.eSide
            oMaR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaR.eSide).AddMatRel(oMaR, False, False, True, False, False, True, True)
            oMaR.bFixPos = False
            oMaR.bFixSide = False
            oMaR.bNeedsRecalcOfPosition = True
            If IsSomething(oMaR.oContainerArea) Then oMaR.oContainerArea.bNeedsRecalcOfPositions = True
          End If
          '-------------------------------------------------------------------------------------------
        End If
      Next
      For Each oMaR As CD_MaterialRelation In oCDAta.colMaterialRelations
        If oMaR.bIsVisibleInContainerArea And oMaR.bIsContainer Then
          ' Under automatic shelf handling, a container outside a shelf that changed in E5, uses
          ' new logistics data and passes CanBePutIntoShelf(0) is removed and re-added to the same
          ' area.
          If Not oMaR.bIsInShelf And oMaR.bContainerDataChangedInE5 And oMaR.bUseNewLogisticsData And oGlobalSettings.bAutomaticShelfHandling Then
            If oMaR.CanBePutIntoShelf(0) Then
              'delete Material relation from original container area, because it could be that moved by user
              'then put into shelf to avoid accompanying dialogs
              Dim oContArea As CD_ContainerArea = oMaR.oContainerArea
              If IsSomething(oContArea) Then
                oContArea.RemoveContainer(oMaR.sOID, True, False)
                oContArea.AddMatRel(oMaR, False, False, True, False, False, True, True)
                oContArea.bNeedsRecalcOfPositions = True
              End If
            End If
          End If
        End If
        If oMaR.bIsInShelf And oMaR.bUseNewLogisticsData Then
          ' Each shelf's father relation is collected once, keyed by its sOID.
          If Not colTempMaterialRelations.IsItem(oMaR.oShelf.oFatherMatRel.sOID) Then
            Call colTempMaterialRelations.AddReference(oMaR.oShelf.oFatherMatRel, False, False)
          End If
        End If
        ' Fixed positions are dropped and the relation moves to the station area on its bunch's
        ' side. The seventh AddMatRel argument follows bUseNewLogisticsData. The area it left is
        ' collected for recalculation.
        If (oMaR.bDeleteFixPosAfterLoad = True And oMaR.bIsVisibleInContainerArea) Then
          oMaR.bFixSide = False
          oMaR.bFixPos = False
          If IsSomething(oMaR.oContainerArea) Then
            Dim oCA As CD_ContainerArea = oMaR.oContainerArea
            oMaR.oContainerArea.RemoveContainer(oMaR.sOID, False, False)
            oMaR.eSide = oMaR.oContainerBunch.eSide
            If Not oMaR.bUseNewLogisticsData Then
              oMaR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaR.eSide).AddMatRel(oMaR, False, False, True, False, False, False, False)
            Else
              oMaR.oContainerBunch.oProcess.oWorkplace.oStation.oContainerArea(oMaR.eSide).AddMatRel(oMaR, False, False, True, False, False, True, False)
            End If
            If Not colTempContainerAreas.IsItem(oCA.sOID) Then
              Call colTempContainerAreas.AddReference(oCA)
            End If
          End If
        Else
          ' Otherwise the area of a relation with new logistics data or E5 changes is collected,
          ' de-duplicated by sOID, so each collected area is recalculated once below.
          If (oMaR.bUseNewLogisticsData Or oMaR.bContainerDataChangedInE5) And IsSomething(oMaR.oContainerArea) Then
            If Not colTempContainerAreas.IsItem(oMaR.oContainerArea.sOID) Then
              Call colTempContainerAreas.AddReference(oMaR.oContainerArea)
            End If
          End If
        End If

      Next

      For Each oShelf As CD_Shelf In oCDAta.collShelves
        Call oCDAta.ReparentMovedContainerInContainerArea(oShelf.oFatherMatRel)
      Next
      For Each oCA As CD_ContainerArea In colTempContainerAreas
        Call oCA.CalcContainerPositions(False, Nothing)
      Next
      For Each oMaR As CD_MaterialRelation In colTempMaterialRelations
      Next
      colTempMaterialRelations.RemoveAll()

      colTempMaterialRelations = Nothing
      colTempContainerAreas = Nothing
      ' An index loop is used because shelves are removed while iterating. After a removal, i is
      ' decremented so the shelf that shifted into slot i is not skipped. For example, removing
      ' shelf 2 of 4 makes the old shelf 3 the new item 2, which is visited next.
      Dim i As Integer = 1
      Do Until i > oCDAta.collShelves.Count
        Dim oShelf As CD_Shelf = oCDAta.collShelves.Item(i)
        If (oShelf.bContainersRemovedDuringLoad And oShelf.IsEmpty = 0 And oGlobalSettings.bAutomaticShelfHandling) Then
          ' A shelf without a father relation is kept even if it meets the conditions. Otherwise
          ' its father is removed from the area, the view gets a delete hint, and that area is
          ' flagged for recalculation.
          If IsSomething(oShelf.oFatherMatRel) Then
            Dim oContArea As CD_ContainerArea = oShelf.oFatherMatRel.oContainerArea
            oContArea.RemoveContainer(oShelf.oFatherMatRel.sOID(), False, False)
            oCViewController.Submit(oShelf.oFatherMatRel, enumHint.H_DELETE)
            oCDAta.collShelves.Remove(oShelf.sOID)
            oContArea.bNeedsRecalcOfPositions = True
            i -= 1
          End If
        End If
        i += 1
      Loop

      For Each oMatRel As CD_MaterialRelation In oCDAta.colMaterialRelations
        ' With bFixLayout set, no graphic relation OIDs are cleared and no shelf Y positions are
        ' changed.
        If Not oCDAta.bFixLayout Then
          If oMatRel.bContainerDataChangedInE5 Then
            Call oMatRel.collGraphicRelationOIDs.RemoveAll()
          End If
          If (oMatRel.bIsInShelf And IsSomething(oMatRel.oShelf)) And oCDAta.oCSettings.lVialeVersion < 211 Then
            ' Y becomes the shelf's inner width minus the relation's total width; an inner width
            ' of 1200 and a total width of 400 give Y = 800.
            oMatRel.pGeometry.Y = CInt(oMatRel.oShelf.pInnerGeometry.Width - oMatRel.GetTotalWidth)
            oMatRel.collGraphicRelationOIDs.RemoveAll()
          End If
        End If
      Next

      For Each oStation As CD_Station In oCDAta.oLine.collStations
        ' For each flagged side, fixed containers are positioned first and the rest afterwards.
        ' The flag is then cleared so later passes do not repeat the work.
        If oStation.oContainerArea(enumSide.S_LEFT).bNeedsRecalcOfPositions Then
          oStation.oContainerArea(enumSide.S_LEFT).CalcFixContainerPositions(-1)
          oStation.oContainerArea(enumSide.S_LEFT).CalcContainerPositions(False, Nothing)
          oStation.oContainerArea(enumSide.S_LEFT).bNeedsRecalcOfPositions = False
        End If
        If oStation.oContainerArea(enumSide.S_RIGHT).bNeedsRecalcOfPositions Then
          oStation.oContainerArea(enumSide.S_RIGHT).CalcFixContainerPositions(-1)
          oStation.oContainerArea(enumSide.S_RIGHT).CalcContainerPositions(False, Nothing)
          oStation.oContainerArea(enumSide.S_RIGHT).bNeedsRecalcOfPositions = False
        End If
      Next

      Call lInitAfterLoadABIS_CheckTSAs()
      Call lInitAfterLoad_CheckForUnusedTools()

      ' If any relations were moved in the layout during load, the dialog lists them and the model
      ' is marked dirty.
      If m_oParent.collMovedMatRelsInLayout.Count > 0 Then
        Call dlgMovedObjectsInLayout.InitDialog()
        gShowDialog(dlgMovedObjectsInLayout)
        dlgMovedObjectsInLayout.Close()
        Call oCDAta.SetDirty(True)
      End If

      Call RepairMultiCycleLimit()

      If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS AndAlso Not oCDAta.CheckIdenticalProcessesPartConsistency() Then
      End If

      Dim sKey As String = "Software\selveto\ergoplan\common"
      Dim sKeyVal As String = "DEL_R19_HUGE_PARTBIN_ALLOWANCE"
      Dim lDefaultVal As Integer = -2147483646
      Dim sDefaultVal As String = ""
      Dim bHKLM As Boolean = True
      ' The value overrides lHugeContAllowance only when the lookup returns something. CInt throws
      ' on a non-numeric value.
      If gGetKeyValue(sKey, sKeyVal, lDefaultVal, sDefaultVal, bHKLM) <> vbNullString Then
        oCDAta.lHugeContAllowance = CInt(gGetKeyValue(sKey, sKeyVal, lDefaultVal, sDefaultVal, bHKLM))
      End If

      Return False
    End If

  End Function


  ''' <summary>
  ''' Same as ReparentContainersAfterLoad, except that relations with bContainerIsInOC set skip the
  ''' bunch check and shelf reparenting. The overfill check still runs for every shelf.
  ''' </summary>
  Private Sub ReparentContainersAfterLoadNew()

    For Each oMaR As CD_MaterialRelation In oCDAta.colMaterialRelations
      If (oMaR.bIsVisibleInContainerArea AndAlso oMaR.bIsContainer AndAlso Not oMaR.oContainerBunch Is Nothing AndAlso oMaR.oContainerBunch.oProcess.IsBalanced AndAlso oMaR.bContainerIsInOC = False) Then
        oMaR.CheckContainerBunch(True)
      End If
    Next
    For Each oShelf As CD_Shelf In oCDAta.collShelves
      If oShelf.oFatherMatRel.bContainerIsInOC = False Then
        Call oCDAta.ReparentMovedContainerInContainerArea(oShelf.oFatherMatRel)
      End If
      Call oShelf.CheckforOverFilledShelvesonLoad(oShelf)
    Next

    oCDAta.MoveContainersToReparent()

  End Sub

End Class
