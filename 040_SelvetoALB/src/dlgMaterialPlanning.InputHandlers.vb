' Validates and recalculates the material planning dialog's input, then commits or abandons it
' when OK is pressed. Text boxes, combo boxes, tabs and option buttons call CalcResult on each
' change, except while IsInitializing is set. Key-press handlers filter characters through
' gKeyCheckOK, and most of them route Enter to cmdOk_Click. cmdOk_Click runs lIsInputOk, adjusts
' which container relation has logistics active, and then hides the form with Tag "OK", or "UNDO"
' after a runtime error. CalcMontage1 and CalcMontage2 write the band count, area metres and strip
' metres into labels, and share m_lContainersPerRow and m_lContainersAlongBand with the rest of
' the form.
#Region "Imports"

Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

#End Region
Partial Friend Class dlgMaterialPlanning
    Inherits System.Windows.Forms.Form
#Region "Methods: Form"


#Region "cmdOK"
    ''' <summary>
    ''' Pushes a call-stack entry on entry and pops it on every way out, including early exits and
    ''' the error handler, so pushes and pops stay balanced. The activated mode is m_iMPSelTab,
    ''' which can differ from the tab on screen.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim oMatRel As CD_MaterialRelation
        Dim sMsg As String
        Dim i As Short
        Dim iMaxLogistics As Short

        oCCallStack.Add("dlgMaterialPlanning::cmdOk_Click")
        On Error GoTo ERROR_HANDLER

        ' When the visible tab is not the activated mode, the user is asked. Answering No returns
        ' with the dialog still open; any other answer continues with the activated mode.
        If Not m_iMPSelTab = tabInputData.SelectedIndex Then
            sMsg = TT("Hint: The actually shown calculation mode is not activated!") & vbCrLf & TT("If you want to activate this calculation mode press 'Use'.") & vbCrLf & TT("Close material planning without save?")
            If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                oCCallStack.RemoveLast()
                Exit Sub
            End If
        End If


        If Not lIsInputOk() Then
            oCCallStack.RemoveLast()
            Exit Sub
        End If

        ' The activated mode, not the visible tab, is stored on the relation, because both
        ' logistics branches below read eSelectedTab.
        m_oMatRelation.eSelectedTab = m_iMPSelTab

        ' Fast-change branch: it runs when m_lFastChange is above 1, the activated mode is not the
        ' logistics tab and logistics data exists. The loop looks for the relation whose container
        ' name equals m_sPreviousContainer.
        If m_lFastChange > 1 And Not m_iMPSelTab = tabInputData.TabPages.IndexOf(TPLogistik) And m_oMatRelation.bHasLogisticData Then
            For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatRel = CType(m_oMatRelation.collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
                If oMatRel.HasContainer Then
                    If oMatRel.oMaterial.oContainer.sName = m_sPreviousContainer Then
                        oMatRel = Nothing
                        Exit For
                    End If
                End If
                oMatRel = Nothing
            Next i
            ' A For loop that ends without Exit For leaves i at Count + 1, so no match falls back
            ' to index 1. Example: 3 relations and no match gives i = 4, which becomes 1. With no
            ' relations, i is 1 and stays 1.
            i = IIf(i > m_oMatRelation.collAllMatRelsForMaterial.Count, 1, i)


            ' The selected tab is saved before ActivateLogistics and written back after it, so the
            ' mode set above is what remains whatever the call does to eSelectedTab.
            Dim tmpTab As enumMaterialPlaningTab = m_oMatRelation.eSelectedTab
            m_oMatRelation.ActivateLogistics(i)
            m_oMatRelation.eSelectedTab = tmpTab

            ' The caption of TabPage1 in tabPartbins is used as the container name to search for.
            Dim sTabKey As String = tabPartbins.TabPages(tabPartbins.TabPages.IndexOf(TabPage1)).Text

            For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                oMatRel = CType(m_oMatRelation.collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
                If oMatRel.HasContainer Then
                    If oMatRel.oMaterial.oContainer.sName = sTabKey Then

                        ' Fixed length and width are stored in millimetres and shown in metres;
                        ' for example, 1500 is shown as "1.5". Setting the text raises
                        ' TextChanged, which recalculates unless IsInitializing is set.
                        txtFixLaenge.Text = CStr(oMatRel.dFixLength / 1000)
                        txtFixTiefe.Text = CStr(oMatRel.dFixWidth / 1000)

                        Exit For
                    End If
                End If
                oMatRel = Nothing
            Next i
            oMatRel = Nothing

            ' i is the index where the search stopped. When nothing matched, it is one past the
            ' last relation, because there is no fallback here.
            m_oMatRelation.DeactivateLogistics(i, True)
        Else

            ' When logistics is the activated mode and the previous tab was not 2, logistics is
            ' activated for the relation whose container matches m_sSelContainer. If none matches,
            ' the relation at index 1 is used.
            If m_oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                If m_iPreviousTab <> 2 Then
                    For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                        oMatRel = CType(m_oMatRelation.collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
                        If oMatRel.HasContainer Then
                            If m_sSelContainer = oMatRel.oMaterial.oContainer.sName Then
                                oMatRel = Nothing
                                Exit For
                            End If
                        End If
                        oMatRel = Nothing
                    Next i
                    i = IIf(i > m_oMatRelation.collAllMatRelsForMaterial.Count, 1, i)
                    m_oMatRelation.ActivateLogistics(i)
                End If
            Else
                ' Deactivate last container
                If m_iPreviousTab = 2 Then
                    iMaxLogistics = m_oMatRelation.collAllMatRelsForMaterial.Count
                    For i = 1 To iMaxLogistics
                        oMatRel = CType(m_oMatRelation.collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
                        oMatRel = Nothing
                    Next i

                    ' When leaving logistics (previous tab 2), the relation whose container name
                    ' equals TabPage1's caption is found and its logistics is deactivated.
                    Dim sTabKey As String = tabPartbins.TabPages(tabPartbins.TabPages.IndexOf(TabPage1)).Text
                    For i = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                        oMatRel = CType(m_oMatRelation.collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
                        If oMatRel.HasContainer Then
                            If oMatRel.oMaterial.oContainer.sName = sTabKey Then
                                Exit For
                            End If
                        End If
                        oMatRel = Nothing
                    Next i

                    m_oMatRelation.DeactivateLogistics(i, True)

                End If
            End If
            If IsSomething(oMatRel) Then oMatRel = Nothing
        End If


        ' The fast-change counter is reset, and the current container is remembered as the one the
        ' fast-change branch searches for on the next OK.
        m_lFastChange = 0
        m_sPreviousContainer = m_sSelContainer

        ' Tag records the outcome for whoever reads the form afterwards. Hide, unlike Close, keeps
        ' the instance and its control values available.
        Me.Tag = "OK"
        Me.Hide()

        oCCallStack.RemoveLast()

        oCApp.frmmain.Focus()
        Exit Sub

' On any runtime error, the dialog is hidden with Tag "UNDO", so the result is not treated as
' confirmed.
ERROR_HANDLER:
        If Err.Number Then
            Me.Tag = "UNDO"
            Me.Hide()
            oCApp.frmmain.Focus()
        End If
        oCCallStack.RemoveLast()
    End Sub
#End Region

#Region "Private: lIsInputOK"
    ''' <summary>
    ''' Returns False at the first failed check, showing a message and usually marking the field.
    ''' The checks run in this order: the two fields must be numeric, the label sizes must fit one
    ''' shelf level, each tab's required values must be above zero, and the summed lengths on the
    ''' shelf level must fit.
    ''' </summary>
    Private Function lIsInputOk() As Boolean
        Dim bOk As Boolean = True
        Dim bIllegalInput As Boolean


        If Not IsNumeric(txtFixDepth.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtFixDepth)
            bOk = False

        ElseIf Not IsNumeric(txtFixLength.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            gMarkiereFalscheEingabe(txtFixLength)
            bOk = False
        Else

            If m_oMatRelation.bIsInShelf Then
                Dim sMsg As String
                ' The labels hold metres and the shelf geometry is in millimetres, hence the
                ' factor 1000. Example: a label value of 1.25 becomes 1250, which is rejected
                ' against an inner length of 1200. Or evaluates both comparisons.
                bIllegalInput = gCNum(lblPlatzMtr.Text) * 1000 > m_oMatRelation.oShelf.pInnerGeometry.Length Or gCNum(lblstreifenmtr.Text) * 1000 > m_oMatRelation.oShelf.pInnerGeometry.Width
                If bIllegalInput Then
                    sMsg = TT("The planned material area does not fit into a shelf level!") & vbCrLf & TT("Please change the planning parameters")
                    MsgBox(sMsg, MsgBoxStyle.Exclamation, TT("Illegal specifications"))
                    Return False
                End If
            End If


            If m_oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGE Then
                ' Option 2 computes from the filling, which must be above zero and at most 32000;
                ' a failed zero check also clears the box. Option 1 uses a fixed area, so both of
                ' its dimensions must be above zero.
                If optFixLength.Item(2).Checked Then


                    If Not CheckTextBoxForNullInput(txtBeschickung) Then
                        txtBeschickung.Text = ""
                        Return False

                    ElseIf CDbl(txtBeschickung.Text) > 32000 Then
                        gMarkiereFalscheEingabe(txtBeschickung)
                        MsgBox(TT("Filling may not exceed 32000!"), MsgBoxStyle.Critical, TT("Error!"))
                        Return False
                    End If

                ElseIf optFixLength.Item(1).Checked Then

                    If Not CheckTextBoxForNullInput(txtFixLaenge) OrElse Not CheckTextBoxForNullInput(txtFixTiefe) Then
                        Return False
                    End If
                End If
            ElseIf m_oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGENEW Then

                ' The new montage tab needs both the row count and the container count to be above
                ' zero.
                If Not CheckTextBoxForNullInput(txtContainerPrinciple) OrElse Not CheckTextBoxForNullInput(txtContainerCount) Then Return False


            End If

            If m_oMatRelation.bIsInShelf Then

                ' The sum is an Integer, so lengths added to it are rounded to whole millimetres.
                Dim fContainerWidthSum As Integer = 0

                ' Recalculates first, so the labels read below reflect the current input.
                CalcResult()

                If m_oMatRelation.HasContainer Then
                    ' In mode 2, the total lengths of all relations for this material that fit the
                    ' shelf's level count are added up. Otherwise, this relation's area label is
                    ' converted to millimetres.
                    If m_iMPSelTab = 2 Then
                        For i As Integer = 1 To m_oMatRelation.collAllMatRelsForMaterial.Count
                            Dim oMatRel As CD_MaterialRelation = CType( _
                                                m_oMatRelation.collAllMatRelsForMaterial.Item(i) _
                                                                , CD_MaterialRelation)
                            If oMatRel.CanBePutIntoShelf(m_oMatRelation.oShelf.lShelfLevelsCount) Then
                                fContainerWidthSum = CInt(fContainerWidthSum + oMatRel.GetTotalLength())
                            End If
                            oMatRel = Nothing
                        Next i
                    Else
                        fContainerWidthSum = lblPlatzMtr.Text * 1000
                    End If
                Else
                    fContainerWidthSum = lblPlatzMtr.Text * 1000
                End If

                Dim dGesamtbreite As Double = 0
                Dim oShelfMatRel As CD_MaterialRelation
                ' Adds the lengths of every relation on this shelf level, using the freshly
                ' computed value in place of this relation's stored length (matched by sOID).
                ' Example: others 800 plus this 500 gives 1300, which is rejected against an inner
                ' length of 1200.
                For Each oShelfMatRel In m_oMatRelation.oShelf.collMatRelation(m_oMatRelation.lShelfLevel)

                    If oShelfMatRel.sOID = m_oMatRelation.sOID Then
                        dGesamtbreite = dGesamtbreite + fContainerWidthSum
                    Else
                        dGesamtbreite = dGesamtbreite + oShelfMatRel.GetTotalLength
                    End If
                Next

                If dGesamtbreite > m_oMatRelation.oShelf.pInnerGeometry.Length Then

                    MsgBox(TT("The container does not fit in this shelf"), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        lIsInputOk = bOk

    End Function
#End Region
    ''' <summary>
    ''' Select Case False picks the first case whose expression is False, and later cases are not
    ''' evaluated. So "abc" hits the IsNumeric case before CDbl can fail, and "0" or "-2" hits the
    ''' second case. Returns True only for a number above zero.
    ''' </summary>
    Private Function CheckTextBoxForNullInput(ByVal oText As TextBox) As Boolean

        Select Case False
            Case IsNumeric(oText.Text)
                gMarkiereFalscheEingabe(oText)
                MsgBox(TT("This value must not be 0!"), MsgBoxStyle.Critical, TT("Error!"))
                Return False

            Case Not CDbl(oText.Text) <= 0
                gMarkiereFalscheEingabe(oText)
                MsgBox(TT("This value must not be 0!"), MsgBoxStyle.Critical, TT("Error!"))
                Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Recalculates, then shows the load tab for the first selected list item, using its zero-based
    ''' index. Nothing more happens when the list is empty or nothing is selected.
    ''' </summary>
    Private Sub lvLogistikData_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        CalcResult()
        If lvLogistikData.Items.Count = 0 Then Exit Sub
        If lvLogistikData.SelectedIndices.Count = 0 Then Exit Sub
        ShowLoadTab(lvLogistikData.SelectedIndices.Item(0))
    End Sub

#Region "OptFixLength_[special options]"

    ''' <summary>
    ''' Only the newly checked button triggers a recalculation, so switching options recalculates
    ''' once rather than twice.
    ''' </summary>
    Private Sub optFixLength_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFixLength.CheckedChanged
        Dim Index As Short
        If IsInitializing Then Exit Sub

        If CBool(eventSender.Checked) Then
            Index = optFixLength.GetIndex(eventSender)
            CalcResult()
        End If

    End Sub
#End Region


#Region "tabinputdata_tabpagechanged"
    Private Sub tabInputData_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabInputData.Click

        ' With containers, a click only recalculates. Without them, every Panel on every tab page
        ' except TPFesteFlaeche is disabled and its children are greyed, leaving the fixed-area
        ' page as the only one that can be edited.
        If m_bObjectHasContainer Then CalcResult() : Exit Sub

        For Each TabPage As TabPage In tabInputData.TabPages
            If Not TabPage Is TPFesteFlaeche Then
                For Each oCnt As Control In TabPage.Controls
                    If TypeOf oCnt Is Panel Then
                        oCnt.Enabled = False
                        For Each oPnlCnt As Control In oCnt.Controls
                            oPnlCnt.BackColor = SystemColors.Control
                        Next
                    End If
                Next
            End If

        Next

    End Sub
#End Region

#Region "FÝnd next partbin"
    ''' <summary>
    ''' Only with logistics data: shows the clicked partbin's load tab, stores its one-based
    ''' position in m_lSelTabPos, then recalculates.
    ''' </summary>
    Private Sub tabPartbins_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabPartbins.Click
        If m_oMatRelation.bHasLogisticData Then
            ShowLoadTab(tabPartbins.SelectedIndex)
            m_lSelTabPos = tabPartbins.SelectedIndex + 1
            CalcResult()
        End If
    End Sub
#End Region

#Region "TextBox: keypress check"

#Region "txtBeschickung"
    ''' <summary>
    ''' Allows digits and Backspace, up to 6 characters. The key code left after gKeyCheckOK is
    ''' written back into KeyChar. If it is Enter, the key is consumed and OK runs as if clicked.
    ''' </summary>
    Private Sub txtBeschickung_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtBeschickung.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        gKeyCheckOK(txtBeschickung, "1234567890" & Chr(System.Windows.Forms.Keys.Back), 6, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = _
            System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            cmdOk_Click(eventSender, eventArgs)
        End If
    End Sub
#End Region

#Region "txtContainerCount"
    ''' <summary>
    ''' Recalculates on each change and puts focus back on the box, so typing can continue after the
    ''' recalculation.
    ''' </summary>
    Private Sub txtContainerCount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContainerCount.TextChanged


        If IsInitializing Then Exit Sub
        CalcResult()
        txtContainerCount.Focus()

    End Sub

    Private Sub txtContainerCount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtContainerCount.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Same filtering as the filling box, but limited to 3 characters.
        gKeyCheckOK(txtContainerCount, "1234567890" & Chr(System.Windows.Forms.Keys.Back), 3, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            cmdOk_Click(eventSender, eventArgs)
        End If
    End Sub
#End Region

#Region "txtContainerPrinciple"
    Private Sub txtContainerPrinciple_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtContainerPrinciple.TextChanged
        If IsInitializing Then Exit Sub
        CalcResult()
        txtContainerPrinciple.Focus()

    End Sub
    ''' <summary>
    ''' Band layout for the new montage mode; it does nothing without containers. The counts come
    ''' from the two text boxes on TPMontage2, otherwise from the relation after
    ''' CalcContainersPerRow. Example: width 1200 and container width 400 give 3 per row; with 4
    ''' rows and 10 containers, the result is 2 entire rows and 5 along the band.
    ''' </summary>
    Private Sub CalcMontage2()

        Dim bIsRotated As Boolean
        Dim dWidth As Double
        Dim lContAlongBand As Integer
        Dim iRows As Integer
        Dim lEntireRows As Integer
        Dim iCntAlongBand As Integer
        Dim iRest As Integer
        Dim oMatRel As CD_MaterialRelation

        If Not m_bObjectHasContainer Then Exit Sub

        oMatRel = lGetSelMatRel()

        With oMatRel

            If _
            txtContainerPrinciple.Text <> "" And txtContainerCount.Text <> "" And _
            IsNumeric(txtContainerPrinciple.Text) And _
             IsNumeric(txtContainerCount.Text) Then

                If (tabInputData.SelectedTab.Name = TPMontage2.Name) Then
                    lContAlongBand = CInt(txtContainerCount.Text)
                    iRows = CInt(txtContainerPrinciple.Text)
                    ' CheckState is converted to Boolean, so an indeterminate state also counts as
                    ' rotated.
                    bIsRotated = chkRotated.CheckState
                Else
                    .CalcContainersPerRow()
                    lContAlongBand = .lNumberOfContainer
                    iRows = .lContainerPrinciple
                    bIsRotated = chkRotatedLogistics.CheckState
                End If

                '--------------------------------------------------------------------------------------------------------
                '//Berechnung der Streifenanzahl und der auf einem Band liegende Anzahl an KLT'S
                '--------------------------------------------------------------------------------------------------------

                If .bIsInShelf Then
                    ' The available width is the shelf's inner width, or the project's default
                    ' material-area width when not in a shelf.
                    dWidth = .oShelf.pInnerGeometry.Width
                Else
                    dWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
                End If

                If .GetOverallWidth(1, bIsRotated) > 0 Then
                    ' Integer division gives how many containers fit side by side. A container
                    ' wider than the area, or a width of zero, still counts as 1.
                    m_lContainersPerRow = CInt(dWidth \ .GetOverallWidth(1, bIsRotated))
                    If m_lContainersPerRow = 0 Then m_lContainersPerRow = 1
                Else
                    m_lContainersPerRow = 1
                End If

                ' Ceiling of rows divided by per-row capacity, computed before the clamping below.
                ' Example: 4 rows at 3 per row gives 4 \ 3 + 1 = 2.
                lEntireRows = iRows \ m_lContainersPerRow + IIf(iRows Mod m_lContainersPerRow = 0, 0, 1)


                ' Clamps the per-row value to the counts actually entered, so the strip width
                ' below never covers more containers than exist.
                If m_lContainersPerRow > lContAlongBand Then m_lContainersPerRow = lContAlongBand
                If m_lContainersPerRow > iRows Then m_lContainersPerRow = iRows


                '80--------------------------------------------------------------------------------------------------------
                '//Berechnung der Bandmeter
                '--------------------------------------------------------------------------------------------------------
                If iRows > 0 Then
                    ' Full groups along the band are count \ rows, multiplied by the entire rows.
                    ' Example: 10 \ 4 = 2, and 2 × 2 = 4.
                    iCntAlongBand = lContAlongBand \ iRows

                    iCntAlongBand = lEntireRows * iCntAlongBand
                Else
                    iCntAlongBand = 0
                End If

                If iRows > 0 Then
                    iRest = lContAlongBand Mod iRows
                Else
                    iRest = 0
                End If

                ' Leftover containers (10 mod 4 = 2) need a ceiling of 2 / 3 = 1 extra position,
                ' so the band count becomes 5. The guards keep zero rows or zero per row from
                ' dividing by zero.
                If m_lContainersPerRow > 0 Then
                    iCntAlongBand = _
                            iCntAlongBand + iRest \ m_lContainersPerRow + IIf(iRest Mod m_lContainersPerRow = 0, 0, 1)
                Else
                    iCntAlongBand = 0
                End If

                ' Strip metres are the clamped per-row count times one container's width; area
                ' metres are the band count times one container's length. Both are converted from
                ' millimetres to metres.
                lblstreifenmtr.Text = VB6.Format((m_lContainersPerRow * .GetOverallWidth(1, bIsRotated)) / 1000, "######0.#0")

                lblBand.Text = CStr(iCntAlongBand)

                lblPlatzMtr.Text = VB6.Format(((iCntAlongBand * .GetOverallLength(1, bIsRotated)) / 1000), "######0.#0")

                m_lContainersAlongBand = iCntAlongBand
            End If
        End With

    End Sub

    Private Sub txtContainerPrinciple_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtContainerPrinciple.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Digits and Backspace only, limited to 3 characters; Enter triggers OK.
        gKeyCheckOK(txtContainerPrinciple, "1234567890" & Chr(System.Windows.Forms.Keys.Back), 3, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = _
            System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True
            cmdOk_Click(eventSender, eventArgs)
        End If
    End Sub
#End Region

#Region "txtfixlaenge"
    Private Sub txtFixLaenge_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFixLaenge.TextChanged
        If IsInitializing Then Exit Sub
        CalcResult()
        txtFixLaenge.Focus()
    End Sub

    Private Sub txtFixTiefe_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFixTiefe.TextChanged
        If IsInitializing Then Exit Sub
        CalcResult()
        txtFixTiefe.Focus()
    End Sub

    Private Sub txtFixLaenge_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFixLaenge.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Also allows the decimal separator returned by gsDec_Sep. A key that comes back as 0 is
        ' suppressed through Handled, and Enter does not trigger OK here.
        gKeyCheckOK(txtFixLaenge, "1234567890" & gsDec_Sep() & Chr(System.Windows.Forms.Keys.Back), 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
#End Region

#End Region

#Region "cmbStapel"
    ''' <summary>
    ''' Combo changes recalculate straight away without moving focus.
    ''' </summary>
    Private Sub cmbStapel_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStapel.SelectedIndexChanged
        If IsInitializing Then Exit Sub
        CalcResult()
    End Sub
#End Region

#Region "cmbReihen"
    Private Sub cmbReihen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbReihen.SelectedIndexChanged
        If IsInitializing Then Exit Sub
        CalcResult()
    End Sub
#End Region

#Region "cmbSafety"
    Private Sub cmbSafety_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSafety.SelectedIndexChanged
        If IsInitializing Then Exit Sub
        CalcResult()
    End Sub
#End Region

#Region "txtBeschickung"
    Private Sub txtBeschickung_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBeschickung.TextChanged
        If IsInitializing Then Exit Sub
        CalcResult()
        txtBeschickung.Focus()
    End Sub
#End Region

    ''' <summary>
    ''' Old montage mode. Option 1 takes the fixed length and depth as they are, with a band count
    ''' of 1. Option 2 derives them from filling, safety factor, stacks and rows. With neither
    ''' option checked, zeros are written to the labels.
    ''' </summary>
    Private Sub CalcMontage1()

        Dim strFunctionName As String = "dlgMaterialPlanning.RecalcAndRefresh"

        Dim lAnzContainerGesamt As Integer
        Dim iLaengsrichtung As Integer
        Dim dFlaechenmeter As Double
        Dim dStreifenmtr As Double
        Dim dSicherheitsfaktor As Double
        Dim iBeschickung As Integer


        If optFixLength.Item(1).Checked = True Then
            If Not IsNumeric(txtFixLaenge.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(txtFixTiefe.Text) Then GoTo ENDE_MICH
            ' The values are passed through the same pattern as the labels, so what is shown
            ' matches what was entered.
            dFlaechenmeter = CDbl(VB6.Format(CDbl(txtFixLaenge.Text), "######0.#0"))
            dStreifenmtr = CDbl(VB6.Format(CDbl(txtFixTiefe.Text), "######0.#0"))
            iLaengsrichtung = 1

        ElseIf optFixLength.Item(2).Checked = True Then
            If Not IsNumeric(lblLength.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(lblDepth.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(cmbStapel.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(cmbReihen.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(txtBeschickung.Text) Then GoTo ENDE_MICH
            If Not IsNumeric(cmbSafety.Text) Then GoTo ENDE_MICH

            dSicherheitsfaktor = CDbl(cmbSafety.Text)
            Dim iStapel As Integer = CShort(cmbStapel.Text)
            Dim iReihen As Integer = CShort(cmbReihen.Text)

            ' Values of 32000 or more are rejected and the last typed character is removed.
            ' Changing the text raises TextChanged, which recalculates with the shortened value.
            ' The outer call then stops so the labels keep that result.
            If CInt(txtBeschickung.Text) < 32000 Then
                ' Keeping the value below 32000 also keeps CShort inside the Short range, whose
                ' maximum is 32767.
                iBeschickung = CShort(txtBeschickung.Text)
            Else
                gMarkiereFalscheEingabe(txtBeschickung)
                MsgBox(TT("This value must not be greater than 32000!"), MsgBoxStyle.Critical, TT("Error!"))
                txtBeschickung.Text = VB.Left(txtBeschickung.Text, Len(txtBeschickung.Text) - 1)
                Exit Sub
            End If
            Dim oMatRel As CD_MaterialRelation = lGetSelMatRel()
            With oMatRel

                ' The total container count comes from the filling and the safety factor. The
                ' count along the line then comes from stacks, rows and that total, and is kept in
                ' m_lContainersAlongBand.
                lAnzContainerGesamt = .lContainerQuantity(iBeschickung, dSicherheitsfaktor)

                iLaengsrichtung = .lAlongLine(iStapel, iReihen, lAnzContainerGesamt)
                m_lContainersAlongBand = iLaengsrichtung
                ' Length and width are computed from the along-line count and the row count,
                ' rotated when chkGedreht is checked, and converted from millimetres to metres.
                dFlaechenmeter = .GetOverallLength(iLaengsrichtung, chkGedreht.Checked) / 1000

                dStreifenmtr = .GetOverallWidth(iReihen, chkGedreht.Checked) / 1000

            End With
        End If

        lblBand.Text = CStr(iLaengsrichtung)
        lblPlatzMtr.Text = VB6.Format(dFlaechenmeter, "######0.#0")
        lblstreifenmtr.Text = VB6.Format(dStreifenmtr, "######0.#0")
        Exit Sub

' Invalid input only resets local variables, so the labels keep the values from the last
' successful calculation.
ENDE_MICH:
        lAnzContainerGesamt = 0
        iLaengsrichtung = 0
        dFlaechenmeter = 0
        dStreifenmtr = 0

    End Sub
#End Region

End Class
