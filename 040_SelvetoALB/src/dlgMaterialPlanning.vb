' Fills and prepares a material-planning dialog for one material relation. InitData stores the
' relation and its process, places the dialog next to dlgProcess, fills the stack, row and safety
' combos, captions the four tabs and locks the inputs when read-only or when the layout is fixed.
' LoadData relies on that stored relation: it copies the container geometry, rotation, stack and
' row counts, safety and fixed area into controls, picks the tab to show, loads the walk-to flags
' before the logistic list, and stores a baseline in m_ChangedVars between two CalcResult calls.
' Walk-to flags live in m_colWalkToValues keyed by sOID; lLoadWalkToFlag fills it and
' lSaveWalkToFlag writes it back to the relations. Both cover every relation of the material when
' bHasLogisticData is set, otherwise only the current one.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class dlgMaterialPlanning
    Inherits System.Windows.Forms.Form
#Region "Vom Windows Form Designer generierter Code"
    ''' <summary>
    ''' Receives dFixWidth divided by 1000 in LoadData; its text is then formatted into txtFixDepth.
    ''' </summary>
    Public WithEvents txtFixTiefe As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the relation's bRotated state on the logistics side, kept in step with chkGedreht and
    ''' chkRotated, and is made visible in LoadData.
    ''' </summary>
    Public WithEvents chkRotatedLogistics As System.Windows.Forms.CheckBox
    Public WithEvents lblContainerRotatedLogistics As System.Windows.Forms.Label
#End Region

    ' ---------------------------------------------------------------------------------------------------------------------------------
    '  Alle notwendigen Programmvariablen
    ' ---------------------------------------------------------------------------------------------------------------------------------

    '/// Zu Verfügung gestellte Daten der Teileauslegung übertragen
    Public Sub InitData(ByRef oMaterialRelation As CD_MaterialRelation, Optional ByRef bReadonly As Boolean = False)

        ' Passed to gReportError as the reporting location when Err.Number is set at the end of
        ' InitData.
        Const sFUNCTION_NAME As String = "dlgMaterialPlanning.SimulateLoadEvent"
        Dim i As Short

        ' Depends only on the argument and the global oCDAta, because m_oMatRelation is not yet
        ' assigned here. Either flag turns OK into Close only and locks all text boxes, the
        ' fixed-size fields and the four apply buttons.
        If bReadonly = True Or oCDAta.bFixLayout = True Then
            cmdCancel.Text = TT("Cl&ose")
            cmdOk.Visible = False
            fraPlanung(0).Enabled = False       'disable all Controls
            gSetAllTextsLocked(Me, True, "TextBox")          'setAll edit controls to read only
            gSetControlLocked(txtFixDepth, True)
            gSetControlLocked(txtFixLength, True)
            gSetControlLocked(ButApply1, True)
            gSetControlLocked(ButApply2, True)
            gSetControlLocked(ButApply3, True)
            gSetControlLocked(ButApply4, True)
        End If

        '(1) Datenzugriff
        m_oMatRelation = oMaterialRelation
        ' Later code reads the process name and code weight through this reference, so the
        ' relation must belong to a container bunch with a process.
        m_oProcess = oMaterialRelation.oContainerBunch.oProcess
        '(2) Dialog positionieren
        Me.StartPosition = FormStartPosition.CenterParent

        ' Compares in twips and keeps CenterParent unless the dialog fits below dlgProcess.
        ' Example at 15 twips per pixel: Top 100 px = 1500, plus 600, plus height 400 px = 6000,
        ' gives 8100, which is below a 1080 px screen (16200), so the dialog moves 300 twips (20
        ' px) down and right from dlgProcess.
        If VB6.PixelsToTwipsY(dlgProcess.Top) + 600 + VB6.PixelsToTwipsY(Me.Height) < VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) Then
            Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(dlgProcess.Top) + 300)
            Me.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(dlgProcess.Left) + 300)
        End If

        '(3) Dialog initialisieren
        ' -- Variablen löschen und initialisieren
        m_bObjectHasContainer = False
        ' -1 marks that no tab or list row is chosen yet; LoadData and lLoadLogisticData fill in
        ' real positions.
        m_iMPSelTab = -1
        m_iPreviousTab = 0
        m_lSelTabPos = -1
        m_lFastChange = 0

        ' -- Combos aufbauen
        'Stapel
        For i = 1 To 10
            ' Items hold 1 to 10, so item index = count - 1, which LoadData relies on when it sets
            ' SelectedIndex from lStaple.
            Me.cmbStapel.Items.Add(CStr(i))
        Next i
        'Reihen
        For i = 1 To 10
            ' Same 1 to 10 layout as the stack combo; LoadData maps lBehind to index lBehind - 1.
            Me.cmbReihen.Items.Add(CStr(i))
        Next i
        'Safety
        For i = 0 To 50 Step 10
            ' Six items 0, 10, ..., 50, so item index = safety / 10.
            Me.cmbSafety.Items.Add(CStr(i))
        Next i

        ' Dialog übersetzen
        TW(Me, ToolTip1)

        ' -- Icon setzen
        Me.Icon = oCApp.frmmain.Icon
        ' Captions are set by position, so the tab control needs at least four pages.
        With tabInputData
            .TabPages.Item(0).Text = TT("Assembly (1)")
            .TabPages.Item(1).Text = TT("Assembly (2)")
            .TabPages.Item(2).Text = TT("Logistic")
            .TabPages.Item(3).Text = TT("Fixed surface")
        End With
        ' Error abfangen
        If Err.Number <> 0 Then
            ' This check comes only after all the steps above; it reports through gReportError
            ' with the fixed arguments False and 16.
            gReportError(sFUNCTION_NAME, Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

    '/// Lädt den Walkto Flag Wert in eigene Variable, andernfalls kommt es in CD_MaterialRelation.lMaterialRelations
    '/// zur Endlosrekursion.
    Private Sub lLoadWalkToFlag()
        Dim i As Integer
        Dim oMatRelation As CD_MaterialRelation

        ' A new collection on every call drops any values not yet written back by lSaveWalkToFlag.
        m_colWalkToValues = New C_Collection
        ' With logistic data, one entry per relation of the same material is added, keyed by sOID;
        ' otherwise only the current relation is stored.
        If m_oMatRelation.bHasLogisticData Then
            For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatRelation = CType(m_oMatRelation.collAllMatRelsForMaterial(i), CD_MaterialRelation)
                m_colWalkToValues.AddBoolVal(oMatRelation.sOID, oMatRelation.bWalkToContainer)
            Next
        Else
            m_colWalkToValues.AddBoolVal(m_oMatRelation.sOID, m_oMatRelation.bWalkToContainer)
        End If
    End Sub

    '/// Der finale walkTo-Wert aus der Collection oder andernfalls der normale m_oMatRelation.bWalkToContainer-Objektwert
    '/// kommt in die Datenbank (ALB8)
    Private Sub lSaveWalkToFlag()
        Dim i As Integer
        Dim oMatRelation As CD_MaterialRelation

        ' Uses the same branch as lLoadWalkToFlag, so each relation's flag is looked up by the
        ' sOID under which it was stored.
        If m_oMatRelation.bHasLogisticData Then
            For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatRelation = CType(m_oMatRelation.collAllMatRelsForMaterial(i), CD_MaterialRelation)
                oMatRelation.bWalkToContainer = m_colWalkToValues.GetBoolVal(oMatRelation.sOID)
            Next
        Else
            m_oMatRelation.bWalkToContainer = m_colWalkToValues.GetBoolVal(m_oMatRelation.sOID)
        End If
    End Sub

    ''' <summary>
    ''' Fills the logistic list view from the material's relations, selects the row of the current
    ''' relation and shows grouping data; without logistic data the section stays visible but
    ''' disabled.
    ''' </summary>
    Private Sub lLoadLogisticData()
        Dim i As Integer, iSelPos As Integer
        Dim oItem As ListViewItem
        Dim oMatRelation As CD_MaterialRelation
        Dim sContainerNr As String

        If m_oMatRelation.bHasLogisticData Then
            For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatRelation = CType(m_oMatRelation.collAllMatRelsForMaterial(i), CD_MaterialRelation)

                ' One row per relation: colour code, container principle, number of containers and
                ' container number.
                oItem = Me.lvLogistikData.Items.Add(oMatRelation.sColourCode)
                oItem.SubItems.Add(CStr(oMatRelation.lContainerPrinciple))
                oItem.SubItems.Add(CStr(oMatRelation.lNumberOfContainer))

                'Load container number, if existing
                If oMatRelation.HasContainer Then
                    sContainerNr = oMatRelation.oMaterial.oContainer.sNummer
                Else
                    ' Relations without a container get an empty container-number cell.
                    sContainerNr = ""
                End If
                oItem.SubItems.Add(sContainerNr)

                ' Row i-1 is selected because the loop is 1-based and rows are added in order.
                ' m_lSelTabPos keeps the 1-based position, and LoadData later subtracts 1 when
                ' selecting a part-bin tab.
                If oMatRelation.sOID = m_oMatRelation.sOID Then
                    Me.lvLogistikData.Items(i - 1).Selected = True
                    m_lSelTabPos = i
                End If
            Next i

            ' Teilegruppierungsdaten holen
            oMatRelation = CType(m_oMatRelation.collAllMatRelsForMaterial(1), CD_MaterialRelation)
            ' Part family and supply type come from the first relation in the collection, so this
            ' needs a non-empty collection; the two check boxes below use the current relation
            ' instead.
            txtPartFamily.Text = oMatRelation.sPartFamily
            txtSupplyType.Text = oMatRelation.sSupplyType
            If m_oMatRelation.bAdditionalPart Then chkAdditionalPart.CheckState = System.Windows.Forms.CheckState.Checked Else chkAdditionalPart.CheckState = System.Windows.Forms.CheckState.Unchecked
            If m_oMatRelation.bJISLeadPart Then chkJISLeadPart.CheckState = System.Windows.Forms.CheckState.Checked Else chkJISLeadPart.CheckState = System.Windows.Forms.CheckState.Unchecked

        Else
            '(2) 11.10.2001 führe die Logistikdaten jetzt disabled, jedoch sichtbar
            Me.ButApply3.Enabled = False
            Me.ButApply3.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
            ' Logistic controls stay visible but cannot be edited when the relation has no
            ' logistic data.
            lChangeLogisticsDataEnableState(False)
        End If
        '(4) Wir merken uns die Autoselect-Position in der Variable iSelPos für spätere Bezugnahmen ab
        iSelPos = m_lSelTabPos
        ' m_lSelTabPos is saved before and restored after this assignment, so any handler that
        ' reacts to the text change cannot move the remembered row.
        txtContainerPrinciple.Text = CStr(m_oMatRelation.lStaple)   'alte Version
        m_lSelTabPos = iSelPos
        txtContainerCount.Text = CStr(m_oMatRelation.lBeschickung)
    End Sub

    Public Sub LoadData()
        Dim bHasContainer As Boolean
        Dim i As Integer
        Dim oContainer As CD_Container
        Dim oMaterial As CD_Material

        ' oContainer is Nothing whenever the relation has no material, and the Nothing checks
        ' below depend on that.
        oMaterial = m_oMatRelation.oMaterial
        oContainer = CType(If(m_oMatRelation.oMaterial Is Nothing, Nothing, m_oMatRelation.oMaterial.oContainer), CD_Container)

        '(1) setze die aktuell bestmögliche Tabpage und der zweiten Selektions-Tabs
        Me.lvLogistikData.Columns(0).Text = TT("Color code")
        Me.lvLogistikData.Columns(1).Text = TT("Container principle")
        Me.lvLogistikData.Columns(2).Text = TT("Number of containers / part")
        Me.lvLogistikData.Columns(3).Text = TT("Container number")
        chkRotatedLogistics.Visible = True
        lblContainerRotatedLogistics.Visible = True

        'CDOMINANCE: Erstmal die WalkTo-Werte JETZT laden, da es
        'sonst zur Endlosschleife zwischen lLoadLogisticData und MatRelCollapseDominanceLogicClasses kommt
        lLoadWalkToFlag()

        ' An unknown tab value falls back to the first assembly tab; step (6) can still force the
        ' fixed-area tab.
        Select Case m_oMatRelation.eSelectedTab
            Case enumMaterialPlaningTab.MPTAB_MONTAGE : m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(TPMontage1)
            Case enumMaterialPlaningTab.MPTAB_MONTAGENEW : m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(TPMontage2)
            Case enumMaterialPlaningTab.MPTAB_LOGISTIK : m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(TPLogistik)
            Case enumMaterialPlaningTab.MPTAB_FIXEDAREA : m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(TPFesteFlaeche)
            Case Else : m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(TPMontage1)
        End Select

        '(2) Initialisiere den Dialog
        ' -- Hauptdaten der Teileauslegung als Kontexthilfe anzeigen
        ApplyClick()

        With Me
            .lblAVO.Text = Trim$(m_oProcess.sName)        ' AVO
            ' A missing material leaves part number and quantity empty instead of failing.
            .lblTTNR.Text = If(oMaterial Is Nothing, "", oMaterial.sNumber)  ' Teilenummer
            .lblAVOHaeuf.Text = CStr(m_oProcess.dCodeweight)     ' Häufigkeit
            .lblAnz.Text = If(oMaterial Is Nothing, "", CStr(oMaterial.dQuantity(False)))       ' Anzahl

            '(4) Aktuellen Behälter laden
            If IsSomething(oContainer) Then
                '--------------------------------------------------------------------------------------------------
                ' Sicht 1
                '--------------------------------------------------------------------------------------------------
                .lblContainer.Text = oContainer.sName
                ' The parts quantity is only read when HasContainer confirms the chain; otherwise
                ' it shows 0.
                If m_oMatRelation.HasContainer() Then
                    .lblContainerCount.Text = CStr(m_oMatRelation.oMaterial.oContainer.lPartsQuantity)
                Else
                    .lblContainerCount.Text = "0"
                End If

                ' Depth is shown from the container geometry's Width.
                .lblLength.Text = CStr(oContainer.pGeometry.Length)
                .lblDepth.Text = CStr(oContainer.pGeometry.Width)

                If m_oMatRelation.bRotated Then
                    .chkGedreht.CheckState = System.Windows.Forms.CheckState.Checked
                    .chkRotated.CheckState = System.Windows.Forms.CheckState.Checked
                    chkRotatedLogistics.CheckState = System.Windows.Forms.CheckState.Checked

                Else
                    .chkGedreht.CheckState = System.Windows.Forms.CheckState.Unchecked
                    .chkRotated.CheckState = System.Windows.Forms.CheckState.Unchecked
                    chkRotatedLogistics.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                ' Stapel- und Reihenzahl
                If (m_oMatRelation.lStaple <= 0) Or (m_oMatRelation.lStaple > 10) Then
                    ' Values outside 1 to 10 select the first item ("1"); otherwise, for example,
                    ' lStaple 4 gives index 3, which shows "4".
                    .cmbStapel.SelectedIndex = 0
                Else
                    .cmbStapel.SelectedIndex = m_oMatRelation.lStaple - 1
                End If

                If (m_oMatRelation.lBehind <= 0) Or (m_oMatRelation.lBehind > 10) Then
                    .cmbReihen.SelectedIndex = 0
                Else
                    .cmbReihen.SelectedIndex = m_oMatRelation.lBehind - 1
                End If
                .txtBeschickung.Text = CStr(m_oMatRelation.lBeschickung)

                ' Safety
                If m_oMatRelation.dSafety < 0.0# Then
                    ' Negative safety selects "0" and anything above 50 selects the last item
                    ' ("50").
                    .cmbSafety.SelectedIndex = 0
                ElseIf m_oMatRelation.dSafety > 50.0# Then
                    .cmbSafety.SelectedIndex = cmbSafety.Items.Count - 1
                Else
                    ' CInt rounds halves to even: 30 gives index 3 ("30"), 25 gives 2.5, which
                    ' becomes 2 ("20"), and 35 gives 3.5, which becomes 4 ("40").
                    .cmbSafety.SelectedIndex = CInt(m_oMatRelation.dSafety / 10)
                End If

                If m_oMatRelation.dFixLength = 0.0# Then
                End If
                If m_oMatRelation.dFixWidth = 0.0# Then
                End If

                ' Stellflächen
                .lblStandardShelf.Text = CStr(oContainer.lDefaultShelfLevel)

                ' Each shelf level from 1 to 35 that the container accepts is added as "n, " to
                ' whatever the label already holds; with 2 and 5 this gives "2, 5, ".
                For i = 1 To 35
                    If oContainer.CanBePutIntoShelf(i) Then
                        .lblPossibleShelves.Text = .lblPossibleShelves.Text & CStr(i) & ", "
                    End If
                Next i
                ' Removes the trailing separator, so "2, 5, " becomes "2, 5".
                If VB.Right(lblPossibleShelves.Text, 2) = ", " Then _
                lblPossibleShelves.Text = VB.Left(lblPossibleShelves.Text, Len(lblPossibleShelves.Text) - 2)
            End If

            ' Stored fixed sizes are divided by 1000 for display; for example 2500 shows as 2.5.
            .txtFixLaenge.Text = CStr(m_oMatRelation.dFixLength / 1000)
            .txtFixTiefe.Text = CStr(m_oMatRelation.dFixWidth / 1000)

            ' The formatted text is parsed back with CDbl for the change baseline, so it must stay
            ' numeric.
            .txtFixLength.Text = VB6.Format(Me.txtFixLaenge.Text, "######0.#0")
            .txtFixDepth.Text = VB6.Format(Me.txtFixTiefe.Text, "######0.#0")
        End With
        Me.Refresh()

        ' (3) Liegt Das Objekt nicht in der Musterlieferung, so stell das Fix-Flag-Feld in der Dissoziationseinstellung ab
        ' Es muss m_bObjectHasContainer gesetzt werden
        bHasContainer = True

        ' Select Case True takes the first true case, so the Nothing test runs before sName is
        ' read.
        Select Case True
            Case oContainer Is Nothing
                bHasContainer = False
            Case oContainer.sName = ""
                bHasContainer = False
        End Select
        m_bObjectHasContainer = bHasContainer

        '(5) Setze von einem evtruell geladenen Fix Zustand des Objekts die Dialog-Button und Select auf den gleichen Stand
        If m_oMatRelation.bFix Or (bHasContainer = False) Then
        Else
            ' Initialisiere aufgrund des Fliestextes den Fest Button
            Me.optFixLength(2).Checked = True
            ' Only for a relation that is not fixed and has a container: the combos are set
            ' through Text, with out-of-range stacks shown as "1".
            If (m_oMatRelation.lStaple > 0) And (m_oMatRelation.lStaple <= 10) Then
                Me.cmbStapel.Text = CStr(m_oMatRelation.lStaple)
            Else
                Me.cmbStapel.Text = "1"
            End If

            ' Out-of-range row counts select the first item; valid ones set the text directly.
            If (m_oMatRelation.lBehind <= 0) Or (m_oMatRelation.lBehind > 10) Then
                Me.cmbReihen.SelectedIndex = 0
            Else
                Me.cmbReihen.Text = CStr(m_oMatRelation.lBehind)
            End If
            Me.txtBeschickung.Text = CStr(m_oMatRelation.lBeschickung)
            ' The raw value is set here, unlike the rounded index above, so 25 shows "25" rather
            ' than "20".
            Me.cmbSafety.Text = CStr(m_oMatRelation.dSafety)
        End If

        '(6) Disable bestimmter sachen, falls das Objekt keine Sinnvolle Basis hat
        If Not bHasContainer Then
            ' Without a container the fix options are disabled and the fixed-area tab is forced,
            ' and that choice is written back to the relation's eSelectedTab.
            Me.optFixLength(1).Enabled = False
            Me.optFixLength(2).Enabled = False
            m_oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
            m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(Me.TPFesteFlaeche)
        End If

        '(7) Den innerne Variablen setzen, um im Gegensatzt zur Assembly Planung einen aktuellen
        '    Start Wert zu haben, um die Änderungen am Teileträger anschließend festzustellen
        m_iPreviousTab = m_iMPSelTab

        ' CalcResult runs once before the logistic data is loaded and once after the baseline is
        ' stored.
        CalcResult()

        'Logistikdaten lesen
        lLoadLogisticData()

        '(8) Die Simulationsdaten für eventuelle Änderungen initialisieren
        '(9) Änderungs-Flag lesen und setzen
        Me.m_ChangedVars.bRotated = CBool(chkGedreht.CheckState)
        ' These values form the start state against which later edits are compared.
        Me.m_ChangedVars.lStapel = m_oMatRelation.lStaple
        Me.m_ChangedVars.sFixDepth = CDbl(txtFixDepth.Text)
        Me.m_ChangedVars.sFixLength = CDbl(txtFixLength.Text)
        Me.m_ChangedVars.lFeed = m_oMatRelation.lBeschickung
        Me.m_ChangedVars.dSafety = m_oMatRelation.dSafety
        ' Passes -1 and -1.0 to lContainerQuantity.
        Me.m_ChangedVars.lContainerQuantity = m_oMatRelation.lContainerQuantity(-1, -1.0#)

        CalcResult()

        '(11) Falls bereits ausgewähltes Material existiert, dann wähle/zeige dieses an, aber zunächst zeigt es den aktuellen Stand
        If (m_oMatRelation.bHasLogisticData = True) And (m_lSelTabPos <> -1) And (m_iMPSelTab = Me.tabInputData.TabPages.IndexOf(Me.TPLogistik)) Then
            ' Only when logistic data exists, a row matched the current relation and the logistics
            ' tab is chosen; the 1-based row position becomes a 0-based tab index.
            tabPartbins.SelectTab(m_lSelTabPos - 1)
        End If

        '(2) Je nach Feature Einstellung den Modus zuzulassen oder zu editieren festlegen
        Me.fraPlanung(0).BorderStyle = System.Windows.Forms.BorderStyle.None
        ' Both fix options are hidden regardless of the checked or enabled state set above.
        optFixLength(1).Visible = False
        optFixLength(2).Visible = False

        ' The shelf labels are hidden when the shelves feature is off.
        If Not oFeature.IsFeatureSet(enumFeature.F_SHELVES) Then
            Me.Label8.Visible = False
            Me.lblStandardShelf.Visible = False
            Me.lblPossibleShelves.Visible = False
            Me.Label5.Visible = False
        End If

        ' Keeps the relation's side as it was at load time.
        m_eOldSide = m_oMatRelation.eSide

        ' Caches the result of GetSameMatRels in m_oSamePBsColl.
        m_oSamePBsColl = m_oMatRelation.GetSameMatRels
    End Sub

End Class
