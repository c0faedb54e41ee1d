Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class dlgMaterialPlanning
	Inherits System.Windows.Forms.Form
	
	'Variables to store the content of this material relation in
	
	
	'Flag being set while Form is loading
	
	'0=Montage 1; 1=Montage 2; 2=Logistik; 3=Festeflaeche
	
	'flag whether the material relation has a container
	
	
	'The position of the partbin relation in the collAllmatrels Collection; index= 1+m_lTabPosition
	
	'Collection containing the whether a WalkTo or not values of a Partbin
	
	'The changed variables in the dialog
    'Number of Containers at the length of the band
    'Number of Containers at the depth of the band


    'Illustrates the PartBins being Same Parts at same Station

    Sub SaveData()
        'Purpose: 1. Save up the data for the currently Visible/Changed CDMatRelation Object
        '         2. Save the walk to flag
        Dim colY As New C_Collection 'Holds the yCoordinate of the selected Matrels
        Dim i As Integer
        Dim lContainerHeight As Integer
        Dim oTmpMatRel As CD_MaterialRelation
        Dim bFixedLength As Boolean 'flag indicating that the offset material planned fix
        Dim oMatToRelation As CD_MaterialRelation
        Dim lContainerQuantity As Integer
        Dim lContainerPrinciple As Integer
        Dim lMatAreaWidth As Integer = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
        Dim lShelfLength As Integer
        Dim lShelfIndex As Integer
        Dim bMoveAll As Boolean
        Dim lContainerNumber As Integer
        Dim oMatInTotColl As CD_MaterialRelation
        Dim eNewTab As enumMaterialPlaningTab
        Dim eOldTab As enumMaterialPlaningTab


        Dim oNewItem As C_CollectionItem
        Dim oShelf As CD_Shelf
        Dim lWidthFixedYIntoMaterialArea As Integer

        If m_oMatRelation.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then
            'Set flag to indicate move all
            bMoveAll = True

            oNewItem = New C_CollectionItem
            ' The width is taken before SetData resizes the partbin. This old width is later set
            ' against the new width to shift left-side partbins.
            oNewItem.lValue = m_oMatRelation.GetTotalWidth
            oNewItem.sKey = m_oMatRelation.sOID
            colY.AddReference(oNewItem)

        End If

        Call lSaveWalkToFlag()

        If m_oMatRelation.bHasLogisticData Then

            ' The first partbin of the material is the reference. The loop from 2 copies its feed,
            ' stacking and lBehind to the others.
            oTmpMatRel = m_oMatRelation.collAllMatRelsForMaterial.Item(1)

            If bMoveAll = False Then
                oNewItem = New C_CollectionItem
                oNewItem.lValue = oTmpMatRel.GetTotalWidth

                oNewItem.sKey = oTmpMatRel.sOID
                colY.AddReference(oNewItem)
            End If

            For i = 2 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatToRelation = m_oMatRelation.collAllMatRelsForMaterial.Item(i)


                If bMoveAll = False Then
                    oNewItem = New C_CollectionItem
                    oNewItem.lValue = oMatToRelation.GetTotalWidth
                    oNewItem.sKey = oMatToRelation.sOID
                    colY.AddReference(oNewItem)
                End If

                Select Case m_oMatRelation.eSelectedTab
                    Case enumMaterialPlaningTab.MPTAB_MONTAGE
                        lContainerPrinciple = cmbStapel.Text
                        lContainerQuantity = txtBeschickung.Text

                    Case enumMaterialPlaningTab.MPTAB_MONTAGENEW
                        lContainerQuantity = txtContainerCount.Text
                        lContainerPrinciple = txtContainerPrinciple.Text

                    ' This covers both Logistik and Festeflaeche: quantity and principle are
                    ' copied unchanged from the first partbin.
                    Case Else  'Festeflaeche
                        lContainerQuantity = oTmpMatRel.lBeschickung
                        lContainerPrinciple = oTmpMatRel.lStaple

                End Select

                Call oMatToRelation.SetContainerData(lContainerQuantity, lContainerPrinciple)
                oMatToRelation.lBehind = oTmpMatRel.lBehind

                'HACK due to unknown side switchting of partbins
                If m_oMatRelation.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                    ' Fixed position and side are cleared on the other partbins only when the
                    ' earlier tab was not Logistik.
                    oMatToRelation.bFixPos = False
                    oMatToRelation.bFixSide = False
                End If

            Next i


        End If

        ' Up to this line eSelectedTab still holds the tab saved last time, so every check above
        ' refers to that earlier tab and every check below refers to the newly chosen one. This
        ' assignment must stay between the two blocks.
        m_oMatRelation.eSelectedTab = m_iMPSelTab

        If m_bObjectHasContainer Then

            'MontageÄnderungen für die Gruppierung 10.12.2000
            Select Case m_oMatRelation.eSelectedTab
                Case enumMaterialPlaningTab.MPTAB_MONTAGE
                    If optFixLength(1).Checked Then
                        m_ChangedVars.sFixDepth = txtFixTiefe.Text
                        m_ChangedVars.sFixLength = txtFixLaenge.Text
                        ' A fixed length on Montage 1 always means a single container.
                        m_ChangedVars.lContainerQuantity = 1
                        bFixedLength = True
                    Else
                        lContainerHeight = cmbReihen.Text
                        bFixedLength = False
                        m_ChangedVars.bRotated = chkGedreht.CheckState
                        m_ChangedVars.dSafety = cmbSafety.Text
                        m_ChangedVars.lStapel = cmbStapel.Text
                        m_ChangedVars.lFeed = txtBeschickung.Text

                        ' CShort raises an OverflowException above 32767. With Option Strict Off,
                        ' the implicit text conversions in this block raise an
                        ' InvalidCastException on non-numeric input.
                        m_ChangedVars.lContainerQuantity = m_oMatRelation.lContainerQuantity(CShort(txtBeschickung.Text), m_ChangedVars.dSafety)
                    End If
                Case enumMaterialPlaningTab.MPTAB_MONTAGENEW
                    lContainerHeight = m_lContainersPerRow
                    m_ChangedVars.bRotated = chkRotated.CheckState

                    'when selecting the first tab on a partbin it must be stored to the database
                    If m_lSelTabPos <> -1 Then
                        m_ChangedVars.sFixLength = txtFixLaenge.Text
                        m_ChangedVars.sFixDepth = txtFixTiefe.Text
                    End If
                    m_ChangedVars.lFeed = txtContainerCount.Text
                    m_ChangedVars.lStapel = txtContainerPrinciple.Text
                    bFixedLength = False

                Case enumMaterialPlaningTab.MPTAB_LOGISTIK

                    'Nee: nur DIM aktualisieren
                    'MontageÄnderungen für die Gruppierung 10.12.2000

                    m_ChangedVars.bRotated = chkRotatedLogistics.CheckState

                    'Müssen auch die anderen Partbins aktualisiert werden
                    For Each oMatToRelation In m_oMatRelation.collAllMatRelsForMaterial
                        oMatToRelation.bRotated = chkRotatedLogistics.CheckState

                        'Set Length and Depth of all Partbins
                        'Set values if necessary
                        lContainerNumber = oMatToRelation.CalcContainersAlongLine
                        lContainerHeight = oMatToRelation.CalcContainersPerRow
                        ' Fixed depth and length are passed multiplied by 1000, so 0.8 becomes
                        ' 800. Only the rotation comes from the dialog here; the other values are
                        ' m_ChangedVars as it stands. Each partbin is submitted at once.
                        Call oMatToRelation.SetData("", "", "", m_ChangedVars.lContainerQuantity, m_ChangedVars.lStapel, lContainerHeight, lContainerNumber, m_ChangedVars.bRotated, m_ChangedVars.dSafety, m_ChangedVars.sFixDepth * 1000, m_ChangedVars.sFixLength * 1000, False, True, m_ChangedVars.lFeed, Nothing, False, False)
                        oCViewController.Submit(oMatToRelation, enumHint.H_UPDATE)
                    Next 'Next Partbin Relation

                Case enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    m_ChangedVars.sFixDepth = txtFixDepth.Text
                    m_ChangedVars.sFixLength = txtFixLength.Text
                    bFixedLength = True
            End Select
        Else
            m_ChangedVars.sFixDepth = CSng(txtFixDepth.Text)
            m_ChangedVars.sFixLength = CSng(txtFixLength.Text)
            bFixedLength = True
        End If

        If m_oMatRelation.bHasLogisticData Then

            For Each oMatToRelation In m_oMatRelation.collAllMatRelsForMaterial
                ' On other tabs, partbins without a container keep their data.
                If m_oMatRelation.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then

                    'In Logistics Tab data has already been copied. -> do not overwrite
                    If oMatToRelation.HasContainer Then
                        'Only these PartBins get new Y-Coordinates
                        oMatToRelation.SetData("", "", "", m_ChangedVars.lContainerQuantity, m_ChangedVars.lStapel, lContainerHeight, m_lContainersAlongBand, m_ChangedVars.bRotated, m_ChangedVars.dSafety, m_ChangedVars.sFixDepth * 1000, m_ChangedVars.sFixLength * 1000, bFixedLength, True, m_ChangedVars.lFeed, Nothing, False, False)
                    End If
                Else
                    ' A partbin's own recorded width is used when present. When only the current
                    ' relation was recorded (move all), its width serves every partbin. With
                    ' nothing recorded the old width counts as 0.
                    If colY.IsItem(oMatToRelation.sOID) Then
                        lWidthFixedYIntoMaterialArea = colY.Item(oMatToRelation.sOID).lValue
                    ElseIf colY.Count > 0 Then
                        lWidthFixedYIntoMaterialArea = colY.Item(1).lValue
                    Else
                        lWidthFixedYIntoMaterialArea = 0
                    End If
                    Select Case oMatToRelation.eSide
                        Case enumSide.S_LEFT
                            If oMatToRelation.bIsVisibleInContainerArea() Then
                                ' Left-side partbins keep their far edge, so y grows by the old
                                ' width minus the new width. Example: y=100, old width 300 and new
                                ' width 200 give y=200, and the edge stays at 400. The result is
                                ' then held between 0 and lMatAreaWidth.
                                oMatToRelation.pGeometry.y = CInt(oMatToRelation.pGeometry.y + lWidthFixedYIntoMaterialArea - oMatToRelation.GetTotalWidth())
                                If oMatToRelation.pGeometry.y < 0 Then oMatToRelation.pGeometry.y = 0
                                If (oMatToRelation.pGeometry.y + oMatToRelation.GetTotalWidth()) > lMatAreaWidth Then oMatToRelation.pGeometry.y = CInt(lMatAreaWidth - oMatToRelation.GetTotalWidth())
                            Else
                                ' A left-side partbin outside the visible area starts at the
                                ' beginning of the area.
                                oMatToRelation.pGeometry.y = 0
                            End If
                        Case enumSide.S_RIGHT
                            If oMatToRelation.bIsInShelf Then
                                ' A partbin in a shelf is bounded by the shelf's inner width;
                                ' otherwise the default material area width applies.
                                lShelfLength = oMatToRelation.oShelf.pInnerGeometry.Width
                            Else
                                lShelfLength = lMatAreaWidth
                            End If
                            If oMatToRelation.bIsVisibleInContainerArea() Then

                                'If the Offsetting is too big, limit it
                                If (oMatToRelation.pGeometry.y + oMatToRelation.GetTotalWidth()) > lShelfLength Then oMatToRelation.pGeometry.y = CInt(lShelfLength - oMatToRelation.GetTotalWidth())

                                'If the Offsetting changes the sign
                                If oMatToRelation.pGeometry.y < 0 Then oMatToRelation.pGeometry.y = 0
                            Else
                                ' A right-side partbin outside the visible area is pushed against
                                ' the far end of its shelf or of the material area.
                                oMatToRelation.pGeometry.y = CInt(lShelfLength - oMatToRelation.GetTotalWidth())
                            End If

                    End Select

                    oCViewController.Submit(oMatToRelation, enumHint.H_UPDATE)
                End If
            Next
        Else
            ' With no logistic data, the Logistik tab leaves this relation untouched.
            If m_oMatRelation.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then   'changed so it draws also when changing from montage 1 to festeflaeche or montage2
                If m_oMatRelation.HasContainer Then
                    m_oMatRelation.SetData("", "", "", m_ChangedVars.lContainerQuantity, m_ChangedVars.lStapel, lContainerHeight, m_lContainersAlongBand, m_ChangedVars.bRotated, m_ChangedVars.dSafety, m_ChangedVars.sFixDepth * 1000, m_ChangedVars.sFixLength * 1000, bFixedLength, True, m_ChangedVars.lFeed, Nothing, False, False)
                Else
                    ' Without a container only the fixed depth and length are kept. All container
                    ' counts are zero and the area is flagged as fixed.
                    m_oMatRelation.SetData("", "", "", 0, 0, 0, 0, False, 0, m_ChangedVars.sFixDepth * 1000, m_ChangedVars.sFixLength * 1000, True, True, 0, Nothing, False, False)
                End If
            End If
        End If

        If m_oMatRelation.eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then
            If bMoveAll Then
                ' lShelfIndex holds the recorded old width, not a shelf index. With bMoveAll the
                ' first entry is this relation's own width.
                lShelfIndex = colY.Item(1).lValue
            Else
                lShelfIndex = colY.Item(m_oMatRelation.sOID).lValue
            End If

            'Damit bringt man die Ränder der Bänder bei den Ecken zum verschwinden
            'Wenn es im Collection die ganze dazu gehörige Boxen nicht gibt (vielleicht
            'Fehlen die bei der Ecke)
            'nach Hinzufügen oder Y-Beschickung ändern

            If m_oMatRelation.eSide = enumSide.S_LEFT Then
                ' This is the same far-edge shift as for the other left-side partbins, without
                ' clamping. CheckAndRepairYCoordinate reorders the neighbours afterwards.
                m_oMatRelation.pGeometry.y = CInt(m_oMatRelation.pGeometry.y + lShelfIndex - m_oMatRelation.GetTotalWidth())
            End If

            'Jetzt die anderene Partbins die auf denselben Y-Koordinaten haben umordnen...
            m_oMatRelation.CheckAndRepairYCoordinate()

        End If

        'added to prevent crash caused by beginning of Y coordinate set to 0 if multiple folders are being changed
        If m_oMatRelation.bIsInShelf Then
            If IsSomething(m_oMatRelation.oShelf) Then
                My.Forms.dlgShelfPlanning.LoadData(m_oMatRelation.oShelf)
            End If
        End If

        If m_oMatRelation.eSide = enumSide.S_NOTHING Then
            ' A side lost during saving is restored to the side held before editing.
            m_oMatRelation.eSide = m_eOldSide
        End If

        If oFeature.IsAdvMatPlan = False Then
            ' Merging and attribute copying run only without advanced material planning, and only
            ' when logistics planning uses a master for same parts.
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Or _
                    oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then


                If IsSomething(m_oMatRelation.oContainerArea) Then
                    ' CanPartBinBeMerged returns the partbin to merge into, or nothing. After a
                    ' merge this relation is submitted for deletion, and the same partbins take
                    ' their attributes from the merge target.
                    oMatInTotColl = m_oMatRelation.oContainerArea.CanPartBinBeMerged(m_oMatRelation)
                    If IsSomething(oMatInTotColl) Then
                        m_oMatRelation.MergePartBin(oMatInTotColl)
                        oCViewController.Submit(m_oMatRelation, enumHint.H_DELETE)
                        'Copy Material Planning Atributtes to items which are the same
                        If IsSomething(m_oSamePBsColl) Then
                            If IsSomething(m_oSamePBsColl) Then
                                For Each oTmpMatRel In m_oSamePBsColl
                                    oTmpMatRel.MergePartBin(oMatInTotColl)
                                    'the distance to the wall shall keep the same as the dropped item
                                    oMatInTotColl.CopyMaterialPlanningAtributesExposedinDlg(oTmpMatRel)
                                    oTmpMatRel.RecalcMaterialAreaSize()
                                Next
                            End If
                        End If
                    Else
                        'There was no Pbin to merge to but copy to every same object if nany
                        'Copy Material Planning Atributtes to items which are the same
                        If IsSomething(m_oSamePBsColl) Then
                            For Each oTmpMatRel In m_oSamePBsColl
                                ' Without a merge target, the same partbins take their attributes
                                ' from this relation.
                                m_oMatRelation.CopyMaterialPlanningAtributesExposedinDlg(oTmpMatRel)
                                oTmpMatRel.RecalcMaterialAreaSize()
                            Next
                        End If
                    End If
                End If

                'IN BOTH CASES!
                If IsSomething(m_oSamePBsColl) Then
                    'Empty the Collection
                    m_oSamePBsColl.RemoveAll()
                    ' The collection is cleared on both paths so a later save does not reuse these
                    ' partbins.
                    m_oSamePBsColl = Nothing
                End If


                If IsSomething(m_oMatRelation.oContainerArea) Then
                    oCViewController.Submit(m_oMatRelation.oContainerArea, enumHint.H_UPDATE)
                End If
            End If
        End If

    End Sub
	Private Sub CalcResult()
		Dim oMatRelation As CD_MaterialRelation

		'Select Case Tab for calculation
		Select Case tabInputData.SelectedTab.Name
			Case "TPMontage1"
				Call lChangeLogisticsDataEnableState(False)
				Call ReloadLoadTabs(m_iMPSelTab)
				Call CalcMontage1()
			Case "TPMontage2"
				Call lChangeLogisticsDataEnableState(False)
				Call ReloadLoadTabs(m_iMPSelTab)
				Call CalcMontage2()
			Case "TPLogistik"
				If m_oMatRelation.bHasLogisticData = True Then
					Call lChangeLogisticsDataEnableState(True)
					' With an empty logistics list nothing is recalculated.
					If lvLogistikData.Items.Count <> 0 Then
						Call ReloadLoadTabs(m_iMPSelTab)
						Call CalcMontage2()
					End If
				Else
					Call lChangeLogisticsDataEnableState(False)
				End If
			Case "TPFesteFlaeche"
				Call lChangeLogisticsDataEnableState(False)
				Call ReloadLoadTabs(m_iMPSelTab)
				lblBand.Text = "0"
				lblPlatzMtr.Text = VB6.Format(txtFixLength.Text, "######0.#0")
				lblstreifenmtr.Text = VB6.Format(txtFixDepth.Text, "######0.#0")
			Case Else
				' Tab pages are matched by name, so a renamed page ends up here.
				Call gDebugStop("")
		End Select
		'Toggle walkTo Flag
		oMatRelation = lGetSelMatRel()
		' Setting CheckState raises ChkInWalkWay_CheckStateChanged, which writes the same value
		' back for the selected partbin unless IsInitializing is set.
		ChkInWalkWay.CheckState = IIf(m_colWalkToValues.GetBoolVal(oMatRelation.sOID), 1, 0)
	End Sub
	
	
	Private Sub lChangeLogisticsDataEnableState(ByVal bEnable As Boolean)
		
		lvLogistikData.Enabled = bEnable
        chkRotatedLogistics.Enabled = bEnable
        lblContainerRotatedLogistics.Enabled = bEnable
	End Sub
	
	
    Private Sub ReloadLoadTabs(ByRef iTab As Short)
        ' The Static value persists between calls on this form. It lets the first page be selected
        ' only once per stay on the Logistik tab, and any other tab resets it.
        Static gInitializeDialogFormLock As Boolean
        Dim i As Short
        'Remarks: Die Seiten tabPartBins müssen neu gezeichnet werde, sonst
        '         wird nur der Inhalt geändert
        Dim oMatToRelation As CD_MaterialRelation
        Dim j As Integer
        Dim sTabName As String

        tabPartbins.TabPages.Clear()

        If m_bObjectHasContainer Then
            If m_oMatRelation.bHasLogisticData And iTab = tabInputData.TabPages.IndexOf(TPLogistik) Then


                For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                    oMatToRelation = m_oMatRelation.collAllMatRelsForMaterial.Item(i)

                    'For Logistics draw all possible Shelves which could contain the Current Container of the Material
                    lblPossibleShelves.Text = ""
                    For j = 1 To 35
                        If m_oMatRelation.HasContainer Then
                            If m_oMatRelation.oMaterial.oContainer.CanBePutIntoShelf(j) Then lblPossibleShelves.Text = lblPossibleShelves.Text & IIf(Len(lblPossibleShelves.Text) > 0, ", ", "") & j
                        End If
                    Next 'Next Shelf

                    If oMatToRelation.HasContainer Then
                        sTabName = lGetPartbinTabName(oMatToRelation.oMaterial.oContainer)
                        Call tabPartbins.TabPages.Add(i - 1, sTabName)
                    End If
                Next i

                'Select Appropriate Tab
                If m_lSelTabPos <> -1 Then
                    ' m_lSelTabPos is 1-based while tab pages are 0-based.
                    tabPartbins.SelectedTab = tabPartbins.TabPages(m_lSelTabPos - 1)
                    ' A control has one parent, so adding panelPartBinView moves it away from the
                    ' page it was on.
                    tabPartbins.SelectedTab.Controls.Add(panelPartBinView)
                Else
                    tabPartbins.SelectedTab.Controls.Add(panelPartBinView)
                End If


                ' oMatToRelation here is the last partbin from the loop.
                If oMatToRelation.sOID = m_oMatRelation.sOID And Not gInitializeDialogFormLock Then
                    gInitializeDialogFormLock = True
                    tabPartbins.SelectedTab = tabPartbins.TabPages(0)
                End If


                oMatToRelation = Nothing

            Else
                gInitializeDialogFormLock = False

                lblPossibleShelves.Text = ""
                For j = 0 To 35
                    If m_oMatRelation.HasContainer Then
                        If m_oMatRelation.oMaterial.oContainer.CanBePutIntoShelf(j) Then lblPossibleShelves.Text = lblPossibleShelves.Text & IIf(Len(lblPossibleShelves.Text) > 0, ", ", "") & j
                    End If
                Next 'Next Shelf
                'If there has already been a tab selected and the partbin id exists
                If m_oMatRelation.bHasLogisticData And m_lSelTabPos <> -1 Then
                    oMatToRelation = m_oMatRelation.collAllMatRelsForMaterial.Item(m_lSelTabPos)
                    AddLoadTabs(0, oMatToRelation, lblPossibleShelves.Text)
                    oMatToRelation = Nothing
                Else
                    AddLoadTabs(0, m_oMatRelation, lblPossibleShelves.Text)
                End If
            End If
        Else
            ' oMatToRelation is still Nothing here, so AddLoadTabs receives no partbin.
            AddLoadTabs(0, oMatToRelation, "0")
        End If

    End Sub
	
	''' <summary>
	''' The container number names the tab; the name is used only when the number is empty.
	''' </summary>
	Function lGetPartbinTabName(ByVal oContainer As CD_Container) As String
		
		If oContainer.sNummer = "" Then
			lGetPartbinTabName = oContainer.sName
		Else
			lGetPartbinTabName = oContainer.sNummer
		End If
		
	End Function
	
    Private Sub chkGedreht_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGedreht.CheckStateChanged
        Dim iTempSwap As Short

        If IsInitializing Then Exit Sub

        With Shape1
            'Änderungen für die Gruppierung 01.12.2000  (Fuer alte daten nötig)siehe Doku GruppierungDatendefinitionMontageTab.doc
            iTempSwap = CShort(VB6.PixelsToTwipsX(.Width))
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsY(.Height))
            .Height = VB6.TwipsToPixelsY(iTempSwap)
        End With
        Call CalcResult()
    End Sub
    Private Function lGetSelMatRel() As CD_MaterialRelation
        lGetSelMatRel = m_oMatRelation
        If m_oMatRelation.bHasLogisticData Then
            ' -1 means no partbin tab has been chosen yet, and the first partbin of the material
            ' stands in.
            If m_lSelTabPos <> -1 Then
                lGetSelMatRel = m_oMatRelation.collAllMatRelsForMaterial.Item(m_lSelTabPos)
            Else
                lGetSelMatRel = m_oMatRelation.collAllMatRelsForMaterial.Item(1)
            End If
        End If
    End Function
	
    Private Sub ChkInWalkWay_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkInWalkWay.CheckStateChanged
        Dim oMatRelation As CD_MaterialRelation
        Dim bHasWalkToFlag As Boolean

        If IsInitializing Then Exit Sub

        'Choose the Correct Partbin
        oMatRelation = lGetSelMatRel()

        'Save the walk to flag for selected partbin
        bHasWalkToFlag = IIf(ChkInWalkWay.CheckState = CheckState.Checked, True, False)
        ' The flag is kept per partbin OID in m_colWalkToValues and is written out by
        ' lSaveWalkToFlag when data is saved.
        Call m_colWalkToValues.SetBoolVal(oMatRelation.sOID, bHasWalkToFlag)
    End Sub
	
    Private Sub chkRotated_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRotated.CheckStateChanged
        Dim iTempSwap As Short

        With ShapeMontageNew
            iTempSwap = CShort(VB6.PixelsToTwipsX(.Width))
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsY(.Height))
            .Height = VB6.TwipsToPixelsY(iTempSwap)
        End With
        Call CalcResult()
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The selection is cleared and the earlier tab restored before ApplyClick, so it works
        ' with the tab set before the dialog opened.
        m_lSelTabPos = -1
        'set previous tab
        m_iMPSelTab = m_iPreviousTab
        Call ApplyClick()
        ' The tag tells the caller the dialog was cancelled. Hide keeps the form instance for
        ' reuse.
        Me.Tag = "CANCEL"
        Me.Hide()
        oCApp.frmmain.Focus()
    End Sub
	
	
End Class
