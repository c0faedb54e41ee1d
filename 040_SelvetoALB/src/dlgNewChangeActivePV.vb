' Shows one row per product variant, with main and active option buttons, a visibility check box,
' name, weight percent, takt time and a per-row button, and writes the edited values back into the
' variants in oCDAta. On load, InitDialog creates extra rows from each control array's element 0,
' positions them, fills them in collection order and sizes the window. OK runs the weight-sum
' check, then SaveData, and puts "OK" or "CANCEL" in Tag before hiding. The per-row button saves
' first, then copies that variant, appends a row for the copy and refills every row.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class dlgNewChangeActivePV
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Takt time of the last active row that SaveData read; that value is also written to the
	''' default takt time in the balancing settings.
	''' </summary>
	Dim m_dTaktzeit As Double
	Private m_bInitialiting As Boolean
	Private Const visibleLinesUntilScroll As Integer = 15
	Private Const windowFixPartHeight As Integer = 185
	
    ''' <summary>
    ''' Vertical offset of the template takt button inside its row, used as the margin above and
    ''' below every row.
    ''' </summary>
    Public ReadOnly Property LineSpace() As Integer
        Get
            Return Me._Vtaktbtn.Location.Y
        End Get
    End Property

    Public ReadOnly Property LineHeight() As Integer
        Get
            Return Me._Vtaktbtn.Height
        End Get
    End Property

    ''' <summary>
    ''' Each row takes one margin above, the control height and one margin below. With LineSpace 4
    ''' and LineHeight 20, three rows give 3 * 28 = 84.
    ''' </summary>
    Public Function GetContentPanelHeight(ByVal lines As Integer) As Integer
        Return lines * (LineSpace + LineHeight + LineSpace)
    End Function

    ''' <summary>
    ''' The window grows for at most 15 rows and adds a fixed 185 on top. The three content panels
    ''' always get the height of every row. With 20 variants and a row pitch of 28, the window gets
    ''' 15 * 28 + 185 = 605, while the panels get 560.
    ''' </summary>
    Public Sub UpdateSizes()
        Dim lLines As Integer = Math.Min(oCDAta.colProductVariant.Count, 15)
        Me.Height = Me.GetContentPanelHeight(lLines) + 185
        Dim lContentPanelHeight As Integer = Me.GetContentPanelHeight(oCDAta.colProductVariant.Count)
        Me.pnlContent.Height = lContentPanelHeight
        Me.pnlMainPV.Height = lContentPanelHeight
        Me.pnlActive.Height = lContentPanelHeight
    End Sub

    ''' <summary>
    ''' Gives each row seven consecutive tab stops in left-to-right order, so row 2 uses 14 to 20,
    ''' and the OK and Cancel buttons follow the last row.
    ''' </summary>
    Public Sub UpdateTabIndices()
        For i As Integer = 0 To Me.opMainPV.Count - 1
            Me.opMainPV(i).TabIndex = i * 7
            Me.opActive(i).TabIndex = i * 7 + 1
            Me.cbVisible(i).TabIndex = i * 7 + 2
            Me.txtPG(i).TabIndex = i * 7 + 3
            Me.txtWeight(i).TabIndex = i * 7 + 4
            Me.txtTaktTime(i).TabIndex = i * 7 + 5
            Me.VtaktTime(i).TabIndex = i * 7 + 6
        Next

        Me.btnOK.TabIndex = Me.opMainPV.Count * 7
        Me.btnCancel.TabIndex = Me.btnOK.TabIndex + 1
    End Sub

    ''' <summary>
    ''' Starts at 1 because element 0 of every control array is the designer-placed template row.
    ''' </summary>
    Public Sub CreateVarianceLines()
        For i As Integer = 1 To oCDAta.colProductVariant.Count - 1
            Me.CreateVarianceLine(i)
        Next
    End Sub

    ''' <summary>
    ''' Loads element index into each of the seven control arrays and makes it visible and enabled.
    ''' Callers must pass an index that is not already loaded.
    ''' </summary>
    Public Sub CreateVarianceLine(ByVal index As Integer)
        Me.opMainPV.Load(index)
        Me.opMainPV(index).Visible = True
        Me.opMainPV(index).Enabled = True
        Me.opActive.Load(index)
        Me.opActive(index).Visible = True
        Me.opActive(index).Enabled = True
        Me.cbVisible.Load(index)
        Me.cbVisible(index).Visible = True
        Me.cbVisible(index).Enabled = True
        Me.txtPG.Load(index)
        Me.txtPG(index).Visible = True
        Me.txtPG(index).Enabled = True
        Me.txtWeight.Load(index)
        Me.txtWeight(index).Visible = True
        Me.txtWeight(index).Enabled = True
        Me.txtTaktTime.Load(index)
        Me.txtTaktTime(index).Visible = True
        Me.txtTaktTime(index).Enabled = True
        Me.VtaktTime.Load(index)
        Me.VtaktTime(index).Visible = True
        Me.VtaktTime(index).Enabled = True
    End Sub

    Public Sub LocateVarianceLines()
        For i As Integer = 1 To oCDAta.colProductVariant.Count - 1
            Me.LocateVarianceLine(i)
        Next
    End Sub

    ''' <summary>
    ''' Copies size from the element-0 template of each column and moves the row down by whole row
    ''' pitches. With template Top 4, LineHeight 20 and LineSpace 4, index 2 lands at 4 + 2 * 28 =
    ''' 60. The pitch must match GetContentPanelHeight, or rows will not fit the panels.
    ''' </summary>
    Public Sub LocateVarianceLine(ByVal index As Integer)
        With Me._opMainPV_0
            Me.opMainPV(index).Height = .Height
            Me.opMainPV(index).Width = .Width
            Me.opMainPV(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With

        With Me._opActive_0
            Me.opActive(index).Height = .Height
            Me.opActive(index).Width = .Width
            Me.opActive(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With
  
        With Me._cbVisible_0
            Me.cbVisible(index).Height = .Height
            Me.cbVisible(index).Width = .Width
            Me.cbVisible(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With

        With Me._txtPG_0
            Me.txtPG(index).Height = .Height
            Me.txtPG(index).Width = .Width
            Me.txtPG(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With

        With Me._txtWeight_0
            Me.txtWeight(index).Height = .Height
            Me.txtWeight(index).Width = .Width
            Me.txtWeight(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With

        With Me._texttaktTime
            Me.txtTaktTime(index).Height = .Height
            Me.txtTaktTime(index).Width = .Width
            Me.txtTaktTime(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With

        With Me._Vtaktbtn
            Me.VtaktTime(index).Height = .Height
            Me.VtaktTime(index).Width = .Width
            Me.VtaktTime(index).Top = .Top + index * (Me.LineHeight + Me.LineSpace * 2)
        End With
    End Sub

    ''' <summary>
    ''' Rows must exist and be placed before the fill loop, which indexes them with a counter in
    ''' enumeration order. Row i therefore shows the i-th variant of the collection.
    ''' </summary>
    Public Sub InitDialog()
        Dim i As Integer
        Dim dWeightSum As Double

        i = 0
        dWeightSum = 0
        Me.CreateVarianceLines()
        Me.LocateVarianceLines()
        For Each pv As CD_ProductVariant In oCDAta.colProductVariant
            Me.opMainPV(i).Checked = pv.bMainVariant
            Me.opActive(i).Checked = pv.bActive
            Me.cbVisible(i).Checked = pv.bVisible
            If pv.sName = "" Then
                Me.txtPG(i).Text = gFPrint("Product Variant %1", i)
            Else
                Me.txtPG(i).Text = pv.sName
            End If
            ' Weights are stored as fractions and shown as percentages, so 0.25 appears as
            ' "25.00". The raw percentages are also summed for the total label.
            Me.txtWeight(i).Text = VB6.Format(pv.dWeight * 100, "0.00")
            dWeightSum += pv.dWeight * 100
            Me.txtTaktTime(i).Text = CStr(pv.dDefaultCylceTime)
            ' In variant-matrix planning mode the per-row button stays disabled, so no variant can
            ' be copied from this dialog.
            If oGlobalSettings.ePlanningMode = enumPlanningMode.PM_VARIANT_MATRIX Then
                Me.VtaktTime(i).Enabled = False
            End If
            i = i + 1
        Next

        '    Nur wenn nur eine Line da ist, ist diese Anordnung sinnvoll
        If oCDAta.colProductVariant.Count = 1 Then
            Me.opActive(0).Checked = True
            Me.txtTaktTime(0).Focus()
        End If

        ' Sizing and tab order run after the rows exist, because both read the row count.
        Me.UpdateSizes()
        Me.UpdateTabIndices()

        Me.lblSumValue.Text = VB6.Format(dWeightSum, "0.00")

        Me.check_txtWeights()
    End Sub

    ''' <summary>
    ''' Collection items are addressed from 1 and control rows from 0, hence i - 1 on every control.
    ''' Returns False when the user cancels or a check fails, and True after the update is
    ''' submitted.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim i As Integer
        Dim m_bNoVisible As Boolean
        Dim bUserQuestion As Boolean

        bUserQuestion = False
        m_bNoVisible = True
        ' First pass only detects whether any main-variant option differs from the stored flag. It
        ' stops at the first difference.
        For i = 1 To oCDAta.colProductVariant.Count
            If Not oCDAta.colProductVariant.Item(CObj(i)).bMainVariant = Me.opMainPV(i - 1).Checked Then
                bUserQuestion = True
                Exit For
            End If
        Next i

        If bUserQuestion Then
            Dim lRetVal As MsgBoxResult
            ' When IsPMS is set, the change is accepted without asking. Otherwise Cancel leaves
            ' before any variant is modified, and No keeps the old main variant while still saving
            ' the other fields.
            If oFeature.IsPMS Then
                lRetVal = MsgBoxResult.Yes
            Else
                lRetVal = _
                  MsgBox(TT("Hint: You changed the main variant.") & vbNewLine & TT("At first it will be balanced for the main variant.") & vbNewLine & TT("Afterwards the other product variants will be added.") & vbNewLine & TT("ATTENTION: the old balancing result will get lost!") & vbNewLine & TT("Do you really want to change the main variant?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, TT("Change main variant"))
            End If
            Select Case lRetVal
                Case MsgBoxResult.Yes
                    oCDAta.bMainModelChanged = True
                Case MsgBoxResult.No
                    oCDAta.bMainModelChanged = False
                Case MsgBoxResult.Cancel
                    oCDAta.bMainModelChanged = False
                    Return False
            End Select
        End If

        For i = 1 To oCDAta.colProductVariant.Count
            With oCDAta.colProductVariant.Item(CObj(i))
                If IsNumeric(Me.txtWeight(i - 1).Text) Then
                    ' Converts the percent text back to a fraction rounded to four places. For
                    ' example, "33.33" becomes 0.3333; text that is not numeric gives 0.
                    .dWeight = Math.Round(CDbl(Me.txtWeight(i - 1).Text) / 100, 4)
                Else
                    .dWeight = 0
                End If

                If oCDAta.bMainModelChanged Then
                    .bMainVariant = Me.opMainPV(i - 1).Checked
                End If

                .bActive = Me.opActive(i - 1).Checked

                ' Every active row overwrites the global default takt time in turn, so with
                ' several active rows the last one read is the value kept.
                If .bActive AndAlso IsNumeric(Me.txtTaktTime(i - 1).Text) Then
                    Me.m_dTaktzeit = CDbl(Me.txtTaktTime(i - 1).Text)

                    oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime = Me.m_dTaktzeit
                End If

                .bVisible = Me.cbVisible(i - 1).Checked
                If (.bVisible) Then
                    m_bNoVisible = False
                End If

                If IsNumeric(Me.txtTaktTime(i - 1).Text) Then
                    .dDefaultCylceTime = Math.Round(CDbl(Me.txtTaktTime(i - 1).Text), 4)
                Else
                    .dDefaultCylceTime = 0
                End If
               
                ' Fields of rows before this one have already been written into their variants
                ' when this check returns False.
                If .dDefaultCylceTime = 0 Then
                    MsgBox(TT("Takt Time cannot be zero."), MsgBoxStyle.Critical, TT("Balancing not feasible"))
                    Return False
                End If

                If oFeature.IsPMS = False Then
                    ' A calculation period of 0 disables this limit. With a period of 60 and a
                    ' takt of 75, the save is rejected.
                    If oCDAta.oCSettings.oBalancing.dCalculationPeriod < .dDefaultCylceTime And oCDAta.oCSettings.oBalancing.dCalculationPeriod <> 0 Then
                        MsgBox(TT("Takt Time cannot be more than calculation period."), MsgBoxStyle.Critical, TT("Balancing not feasible"))
                        Return False
                    End If
                End If
            End With
        Next i

        ' The view controller is notified only when all rows passed and at least one variant is
        ' visible.
        If m_bNoVisible = True Then
            MsgBox(TT("At least one product variant has to be visible!"), MsgBoxStyle.Critical, TT("Balancing not feasible"))
            Return False
        Else
            oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
            Return True
        End If
    End Function



    Private Sub dlgNewChangeActivePV_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If oCDAta.colProductVariant.Count = 1 Then
            Me._texttaktTime.Focus()
        End If
    End Sub

	''' <summary>
	''' Rows must be built by InitDialog before the form is centred, because InitDialog sets the
	''' form height.
	''' </summary>
	Private Sub dlgNewChangeActivePV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TW(Me, Me.ToolTip1)
		Me.InitDialog()

        oCApp.gCenterForm(Me)
    End Sub

    ''' <summary>
    ''' Unloads the rows loaded at runtime; element 0 of each array belongs to the designer and is
    ''' left in place.
    ''' </summary>
    Private Sub dlgNewChangeActivePV_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim i As Short

        For i = 1 To oCDAta.colProductVariant.Count - 1
            Me.opMainPV.Unload(i)
            Me.opActive.Unload(i)
            Me.txtPG.Unload(i)
            Me.txtWeight.Unload(i)
            Me.txtTaktTime.Unload(i)
        Next i

    End Sub

    Private Sub txtPG_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPG.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = Me.txtPG.GetIndex(CType(eventSender, TextBox))

        If KeyCode = System.Windows.Forms.Keys.Delete Then KeyCode = 0
    End Sub

    ''' <summary>
    ''' Every typed character is replaced by 0 and marked handled, so variant names cannot be typed
    ''' into here.
    ''' </summary>
    Private Sub txtPG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPG.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = Me.txtPG.GetIndex(CType(eventSender, TextBox))

        KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    'Eigentlich eine schlechte Funktion, da es die Klasse Collection nicht kann.
    Private Function GetDWeightSum() As Double
        Dim i As Integer
        Dim WeightSum As Double = 0

        For i = 1 To oCDAta.colProductVariant.Count
            ' A non-numeric or empty field shows a message and gets focus, but the loop continues
            ' and counts that field as 0.
            If Not IsNumeric(Me.txtWeight(i - 1).Text) Then
                MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
                Me.txtWeight(i - 1).Focus()
            End If

            If Me.txtWeight(i - 1).Text <> "" And IsNumeric(Me.txtWeight(i - 1).Text) Then
                WeightSum += Math.Round(CDbl(Me.txtWeight(i - 1).Text), 2)
            End If
        Next i
        Return Math.Round(WeightSum, 2)
    End Function

    ''' <summary>
    ''' The total is black only when it is exactly 100.00, and red otherwise.
    ''' </summary>
    Private Sub set_txtWeightSum_color(ByVal dWeightSum As Double)
        lblSumValue.Text = VB6.Format(dWeightSum, "0.00")
        If dWeightSum = 100.0 Then
            lblSumValue.ForeColor = System.Drawing.Color.Black
        Else
            lblSumValue.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    Private Sub check_txtWeights()
        Dim dWeightSum As Double

        dWeightSum = Me.GetDWeightSum()
        Me.set_txtWeightSum_color(dWeightSum)
    End Sub

    ''' <summary>
    ''' Up and Down arrows move focus between the weight fields of neighbouring rows, stopping at
    ''' the first and last row.
    ''' </summary>
    Private Sub txtWeight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWeight.KeyDown
        Dim Index As Short = Me.txtWeight.GetIndex(CType(sender, TextBox))
        Dim iMax As Short = Me.txtWeight.Count

        Select Case e.KeyValue
            Case System.Windows.Forms.Keys.Up
                If Index > 0 Then
                    Me.txtWeight(Index - 1).Focus()
                End If
            Case System.Windows.Forms.Keys.Down
                If Index < iMax - 1 Then
                    Me.txtWeight(Index + 1).Focus()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Wired to Leave, so the total is recomputed whenever a weight field loses focus.
    ''' </summary>
    Private Sub txtWeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWeight.Leave
        If Me.m_bInitialiting Then
            Return
        End If
        Me.check_txtWeights()
    End Sub

    Private Sub txtWeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWeight.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Index As Short = Me.txtWeight.GetIndex(CType(sender, TextBox))
        ' Allows digits, the locale decimal separator and backspace. When KeyAscii comes back as
        ' 0, the key is dropped.
        gKeyCheckOK(Me.txtWeight(Index), "1234567890" & gsDec_Sep() & vbBack, 6, KeyAscii)
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtWeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWeight.Leave
        Dim Index As Short = Me.txtWeight.GetIndex(CType(eventSender, TextBox))

        ' Re-renders the field with two decimals when focus leaves, so "25" becomes "25.00".
        Me.txtWeight(Index).Text = VB6.Format(Me.txtWeight(Index).Text, "0.00")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim dWeightSum As Double
        Dim Res As MsgBoxResult
        Dim sMainPV As String

        dWeightSum = Me.GetDWeightSum()
        Me.set_txtWeightSum_color(dWeightSum)

        sMainPV = oCDAta.GetMainModel().sOID

        ' With a sum other than 100, the user may still save. Answering No returns with the dialog
        ' left open and nothing written.
        If (dWeightSum <> 100.0) Then
            Res = MsgBox(TT("The sum of the product variants weights is not 100%!") & vbNewLine & TT("Do you want to save the changes anyway?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TT("Set weightings"))
            If Res = MsgBoxResult.No Then
                Return
            End If
        End If

        If Me.SaveData() Then
            ' Tag carries the outcome to whoever shows the dialog.
            Me.Tag = "OK"
            Me.Hide()
            ' Runs only after a successful save.
            oCDAta.colProductVariant.ReSortProductVarByWeight()
        Else
            Me.Tag = "CANCEL"
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Tag = "CANCEL"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The copy gets a new object id derived from the source id, keeps the process graph name and
    ''' checksum, and is neither active nor main.
    ''' </summary>
    Private Function CopyProductVariant(ByVal oProductVariant As CD_ProductVariant) As CD_ProductVariant
        Dim oPV As CD_ProductVariant
        oPV = oProductVariant.Clone()
        oPV.sOID = oCDataMan.GetSameProcTempOID(oProductVariant.sOID)
        oPV.bRelationBalancesPGExists = False
        oPV.sProcGraphName = oProductVariant.sProcGraphName
        oPV.lProcessGraphCheckSum = oProductVariant.lProcessGraphCheckSum
        oPV.bActive = False
        oPV.bMainVariant = False

        Return oPV
    End Function


    Private Sub VtaktTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VtaktTime.Click

        Dim Index As Short = Me.VtaktTime.GetIndex(CType(sender, Button))
        Dim i As Integer = 0
        Dim k As Short
        Dim iValue As Short
        Dim oProductVariant As CD_ProductVariant
        Dim dWeightSum As Double

        Dim oProc As New CD_Process
        oProductVariant = New CD_ProductVariant

        Dim bStart As Boolean = True

        ' The source variant is captured before SaveData and the re-sort, which may change
        ' collection positions, so the copy comes from the row that was clicked.
        Dim oOldPV As CD_ProductVariant = oCDAta.colProductVariant.Item(Index + 1)

        ' Pending edits are saved first; if saving fails, focus goes back to the clicked row's
        ' takt field and nothing is copied.
        If Not Me.SaveData() Then
            Me.txtTaktTime(Index).Focus()
        Else

            oCApp.SetHourglass(True)

            oCDAta.colProductVariant.ReSortProductVarByWeight()

            oProductVariant = oCDAta.CopyProductVariant(oOldPV)
            oCDAta.colProductVariant.AddReference(oProductVariant)
            oOldPV.CopyProcesses(oProductVariant)

            ' Copied processes are pointed back at the new variant rather than the one they were
            ' copied from.
            For Each oProc In oProductVariant.collProcessGraph
                oProc.oProductVariant = oProductVariant
            Next oProc

            ' The copy was appended, so its row is at index Count - 1.
            k = oCDAta.colProductVariant.Count

            Me.CreateVarianceLine(k - 1)
            Me.LocateVarianceLine(k - 1)

            ' Rows are refilled in the re-sorted collection order, so values can move between rows
            ' after the copy.
            For Each pv As CD_ProductVariant In oCDAta.colProductVariant
                Me.opMainPV(i).Checked = pv.bMainVariant
                Me.opActive(i).Checked = pv.bActive
                Me.cbVisible(i).Checked = pv.bVisible

                If pv.sName = "" Then
                    Me.txtPG(i).Text = gFPrint("Product Variant %1", i)
                Else
                    Me.txtPG(i).Text = pv.sName
                End If

                If oCDAta.colProductVariant.Count <= 15 Then
                    If bStart = True Then
                        Me.UpdateSizes()
                        bStart = False
                    End If
                    Me.txtWeight(i).Text = VB6.Format(pv.dWeight * 100, "0.00")
                    dWeightSum += pv.dWeight * 100
                    Me.txtTaktTime(i).Text = CStr(pv.dDefaultCylceTime)
                    i = i + 1
                Else
                    If bStart Then
                        bStart = False
                    End If
                    Me.UpdateSizes()
                    Me.txtWeight(i).Text = VB6.Format(pv.dWeight * 100, "0.00")
                    dWeightSum += pv.dWeight * 100
                    Me.txtTaktTime(i).Text = CStr(pv.dDefaultCylceTime)
                    i = i + 1
                End If
            Next

            Me.UpdateTabIndices()
            Me.lblSumValue.Text = VB6.Format(dWeightSum, "0.00")
            Me.set_txtWeightSum_color(Math.Round(dWeightSum, 2))
            Me.txtTaktTime(0).Focus()

            If oCDAta.colProductVariant.Count() > 15 Then
                iValue = CShort(100.0 * (CDbl("1" & CStr(k)) / 100.0))
            End If

            ' Any result other than RV_TRUE is turned into an exception.
            If oCDAta.UpdateAfterAddProVariant(oProductVariant, True) <> enumReturnValue.RV_TRUE Then
                Throw New ApplicationException("Undefined State after UpdateAfterAddProVariant")
            End If

            oCApp.SetHourglass(False)
        End If

    End Sub

    Private Sub txtTaktTime_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTaktTime.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim iMax As Short
        Dim Index As Short = Me.txtTaktTime.GetIndex(CType(eventSender, TextBox))
        iMax = Me.txtTaktTime.Count
        ' Same key filter as the weight fields: digits, decimal separator and backspace.
        gKeyCheckOK(Me.txtTaktTime(Index), "1234567890" & gsDec_Sep() & vbBack, 6, KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtTaktTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTaktTime.KeyDown
        Dim Index As Short = Me.txtTaktTime.GetIndex(CType(sender, TextBox))
        Dim iMax As Short = Me.txtTaktTime.Count

        Select Case e.KeyValue
            ' Enter runs the same path as clicking OK, including the weight-sum prompt and
            ' SaveData.
            Case System.Windows.Forms.Keys.Enter
                Me.btnOK_Click(sender, e)
            Case System.Windows.Forms.Keys.Up
                If Index > 0 Then
                    Me.txtTaktTime(Index - 1).Focus()
                End If
            Case System.Windows.Forms.Keys.Down
                If Index < iMax - 1 Then
                    Me.txtTaktTime(Index + 1).Focus()
                End If
        End Select

    End Sub

    Private Sub lblSum_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSum.LocationChanged

    End Sub
End Class
