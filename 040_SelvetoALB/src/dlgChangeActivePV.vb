' Lets the user edit each product variant in oCDAta.colProductVariant: its weight in percent, and
' its main and active flags. On Load the dialog adds one row of control-array instances for each
' variant after the designer's row 0, fills the rows from the collection and sizes itself. With
' more than 15 variants, a scrollbar moves an inner picture box instead. Weight edits keep txtSum
' current. OK checks that total, then SaveData copies the rows back by position (collection item j
' is row j-1) and submits oCDAta to oCViewController. Success is reported through Tag before the
' form is hidden, and closing unloads the added rows again.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing

Friend Class dlgChangeActivePV
	Inherits System.Windows.Forms.Form


    Sub InitDialog()
        Dim i As Short
        Dim productVariant As CD_ProductVariant

        Dim counter As Integer = 0
        Dim dWeight As Double

        dWeight = 0.00

        ' Each added row takes its sizes from the row above and sits 100 twips below it. Tab order
        ' runs name, weight, main, active within a row and then on to the next row's name, e.g.
        ' opActive(0) hands on to txtPG(1).
        For i = 1 To oCDAta.colProductVariant.Count - 1
            txtPG.Load(i) 'creates control instance
            txtPG.Item(i).Height = txtPG.Item(i - 1).Height
            txtPG.Item(i).Width = txtPG.Item(i - 1).Width
            txtPG.Item(i).Top = TwipsToPixelsY(PixelsToTwipsY(txtPG.Item(i - 1).Top) + PixelsToTwipsY(txtPG.Item(i - 1).Height) + 100)
            txtPG.Item(i).Visible = True
            txtPG.Item(i).Enabled = True
            txtPG.Item(i).TabIndex = opActive(i - 1).TabIndex + 1

            txtWeight.Load(i) 'creates control instance
            txtWeight.Item(i).Height = txtWeight.Item(i - 1).Height
            txtWeight.Item(i).Width = txtWeight.Item(i - 1).Width
            txtWeight.Item(i).Top = TwipsToPixelsY(PixelsToTwipsY(txtWeight.Item(i - 1).Top) + PixelsToTwipsY(txtWeight.Item(i - 1).Height) + 100)
            txtWeight.Item(i).Visible = True
            txtWeight.Item(i).Enabled = True
            txtWeight.Item(i).TabIndex = txtPG.Item(i).TabIndex + 1

            opMainPV.Load(i) 'creates control instance
            opMainPV.Item(i).Height = opMainPV.Item(i - 1).Height
            opMainPV.Item(i).Width = opMainPV.Item(i - 1).Width
            ' Both option-button columns sit 750 twips above their row's name box.
            opMainPV.Item(i).Top = TwipsToPixelsY(PixelsToTwipsY(txtPG.Item(i).Top) - 750)
            opMainPV.Item(i).Visible = True
            opMainPV.Item(i).Enabled = True
            opMainPV.Item(i).TabIndex = txtWeight.Item(i).TabIndex + 1

            opActive.Load(i) 'creates control instance
            opActive.Item(i).Height = opActive.Item(i - 1).Height
            opActive.Item(i).Width = opActive.Item(i - 1).Width
            opActive.Item(i).Top = TwipsToPixelsY(PixelsToTwipsY(txtPG.Item(i).Top) - 750)
            opActive.Item(i).Visible = True
            opActive.Item(i).Enabled = True
            opActive.Item(i).TabIndex = opMainPV.Item(i).TabIndex + 1
        Next i


        ' counter is the zero-based row of the current variant, so collection item n fills row
        ' n-1.
        For Each productVariant In oCDAta.colProductVariant
            opMainPV(CShort(counter)).Checked = productVariant.bMainVariant
            opActive(CShort(counter)).Checked = productVariant.bActive
            If productVariant.sName = "" Then
                ' An unnamed variant gets a generated label built with its zero-based row number.
                txtPG(CShort(counter)).Text = gFPrint("Product Variant %1", counter)
            Else
                txtPG(CShort(counter)).Text = productVariant.sName
            End If


            ' This test gives the same answer on every pass. Up to 15 variants, the dialog,
            ' frames, buttons and sum grow or move down by one row height plus 100 twips per
            ' variant. Beyond that, fixed twip sizes are used and only Picture2, the scrolled
            ' content, grows.
            If oCDAta.colProductVariant.Count <= 15 Then
                'deactivate vscrollbar
                VScroll1.Visible = False
                ' Frame and dialog are sized to the controls, which are scaled to the font in use (fixed
                ' twips cut off the weight column and the buttons when that font is wider or the caption higher).
                frFrame.Width = Picture1.Right + Picture1.Left
                Me.ClientSize = New Size(frFrame.Right + frFrame.Left, btnOK.Bottom + frFrame.Top)
                Me.Height = TwipsToPixelsY(PixelsToTwipsY(Me.Height) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                btnOK.Top = TwipsToPixelsY(PixelsToTwipsY(btnOK.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                btnCancel.Top = TwipsToPixelsY(PixelsToTwipsY(btnCancel.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                lblSum.Top = TwipsToPixelsY(PixelsToTwipsY(lblSum.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                txtSum.Top = TwipsToPixelsY(PixelsToTwipsY(txtSum.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                ' The weight is stored as a fraction and shown as a percent, so 0.25 becomes
                ' "25.00". The percent is also added to the running total.
                txtWeight.Item(counter).Text = Format(productVariant.dWeight * 100, "0.00")

                dWeight = dWeight + (productVariant.dWeight * 100)

                'avoid that frframe is larger than finally
                frFrame.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                'avoid that frames at backlevel are too big 
                frameMainPV.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) - 750)
                frameActive.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) - 750)
                Picture1.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) - 310)
                Picture2.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) - 310)
                counter = counter + 1
            Else
                ' Fixed outer size in twips, with the buttons pinned near the bottom, whatever the
                ' number of variants.
                VScroll1.Visible = True
                Me.Width = TwipsToPixelsX(8520)
                Me.Height = TwipsToPixelsY(9465)
                btnOK.Top = TwipsToPixelsY(8625)
                btnCancel.Top = TwipsToPixelsY(8625)
                lblSum.Top = TwipsToPixelsY(PixelsToTwipsY(lblSum.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                txtSum.Top = TwipsToPixelsY(PixelsToTwipsY(txtSum.Top) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                txtWeight.Item(counter).Text = Format(productVariant.dWeight * 100, "0.00")

                dWeight = dWeight + (productVariant.dWeight * 100)

                frFrame.Height = TwipsToPixelsY(8225)
                Picture1.Height = TwipsToPixelsY(7915)
                ' Picture1 stays at 7915 twips as the visible window while Picture2 grows by one
                ' row per variant. Their difference becomes the scroll range set below.
                Picture2.Height = TwipsToPixelsY(PixelsToTwipsY(Picture2.Height) + PixelsToTwipsY(txtWeight.Item(counter).Height) + 100)
                frameMainPV.Height = Picture2.Height
                frameActive.Height = Picture2.Height
                counter = counter + 1
                VScroll1.Height = TwipsToPixelsY(PixelsToTwipsY(frFrame.Height) - 130)
            End If

        Next productVariant

        ' The total is written once at the end. Setting each weight's text above may also raise
        ' txtWeight_TextChanged, which computes the same sum.
        txtSum.Text = Format(dWeight, "0.00")

        'Scrolling 
        'set parameters

        If oCDAta.colProductVariant.Count > 15 Then
            Dim PCont As Short
            ' After the first loop, i is left at Count. With 20 variants, "1" & "20" gives "120",
            ' divided by 100 gives 1.2, times 100 gives PCont = 120, which is used as both the
            ' page step and the line step.
            PCont = CShort(100 * ((1 & CStr(i)) / 100))
            VScroll1.Maximum = VScroll1.Maximum + PCont - VScroll1.LargeChange
            VScroll1.LargeChange = PCont
            ' A scrollbar's Value reaches at most Maximum - LargeChange + 1. Adding LargeChange -
            ' 1 therefore makes the highest value equal Picture2's height minus Picture1's in
            ' twips, exactly the distance the scroll handlers shift Picture2 up.
            VScroll1.Maximum = PixelsToTwipsY(Picture2.Height) - PixelsToTwipsY(Picture1.Height) + VScroll1.LargeChange - 1
            VScroll1.SmallChange = CShort(100 * ((1 & CStr(i)) / 100))
        End If

    End Sub


    ''' <summary>
    ''' Hiding rather than closing keeps the form, and its Tag, alive after the dialog ends.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Tag = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim bSuccess As Boolean
        Dim dSum As Double
        Dim sMainModelOID As String


        ' txtSum holds the two-decimal total kept by txtWeight_TextChanged. Any value other than
        ' exactly 100 asks for confirmation, and No leaves the dialog open with nothing saved.
        dSum = CDbl(txtSum.Text)
        sMainModelOID = oCDAta.GetMainModel.sOID

        If dSum <> 100 Then
            Dim answer As MsgBoxResult = MsgBox(TT("The sum of the product variants weights is not 100%!") & vbCrLf & TT("Do you want to save the changes anyway?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, TT("Set weightings"))
            If answer = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        bSuccess = SaveData()

        ' SaveData returns False when the user cancels the main-variant prompt; the dialog then
        ' stays visible with Tag set to "CANCEL".
        If bSuccess Then
            Me.Tag = "OK"
            Me.Hide()
        Else
            Me.Tag = "CANCEL"
        End If

    End Sub

    ''' <summary>
    ''' Writes the dialog rows back into the variants in collection order and submits oCDAta with
    ''' H_UPDATE. It returns False, having changed nothing, only when the main-variant prompt is
    ''' cancelled.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim removeMainModel As Boolean
        Dim answer As MsgBoxResult
        Dim productVariant As CD_ProductVariant
        Dim j As Integer = 1
        Dim mods(8) As String

        'Check if the user has changed the main model
        SaveData = False
        ' A main-variant change is detected when any variant's stored flag differs from its row's
        ' option button.
        For j = 1 To oCDAta.colProductVariant.Count
            productVariant = CType(oCDAta.colProductVariant.Item(j), CD_ProductVariant)
            If productVariant.bMainVariant <> opMainPV(CShort(j - 1)).Checked Then
                removeMainModel = True
                Exit For
            End If
        Next j

        If removeMainModel Then
            mods(0) = TT("Hint: You changed the main variant.")
            mods(1) = vbCrLf
            mods(2) = TT("At first it will be balanced for the main variant.")
            mods(3) = vbCrLf
            mods(4) = TT("Afterwards the other product variants will be added.")
            mods(5) = vbCrLf
            mods(6) = TT("ATTENTION: the old balancing result will get lost!")
            mods(7) = vbCrLf
            mods(8) = TT("Do you really want to change the main variant?")
            ' Yes and No both go on to save weights and active flags. Only Yes sets
            ' bMainModelChanged, which lets the main flags be copied below; Cancel stops before
            ' anything is written.
            answer = MsgBox(Join(mods, ""), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, TT("Change main variant"))
            Select Case answer
                Case MsgBoxResult.Yes
                    'unbalance & remove main model
                    oCDAta.bMainModelChanged = True
                Case MsgBoxResult.No
                    'unbalance & don't remove main model
                    oCDAta.bMainModelChanged = False
                Case MsgBoxResult.Cancel
                    oCDAta.bMainModelChanged = False
                    Return False
            End Select
        End If


        For j = 1 To oCDAta.colProductVariant.Count
            productVariant = CType(oCDAta.colProductVariant.Item(j), CD_ProductVariant)
            If IsNumeric(txtWeight.Item(CShort(j - 1)).Text) Then
                ' The percent text becomes a fraction rounded to four places, e.g. "33.33" gives
                ' 0.3333. Text that isn't numeric stores 0.
                productVariant.dWeight = System.Math.Round(CDbl(txtWeight.Item(CShort(j - 1)).Text) / 100, 4)
            Else
                productVariant.dWeight = 0.0#
            End If

            ' Main flags are copied only when bMainModelChanged is true, so answering No keeps the
            ' old main variant.
            If oCDAta.bMainModelChanged = True Then
                productVariant.bMainVariant = opMainPV.Item(CShort(j - 1)).Checked
            End If

            productVariant.bActive = opActive.Item(CShort(j - 1)).Checked
            ' While the main form's model combo is not on its first entry, every active variant's
            ' OID is written to sPVModelModeOID in turn, so the last active variant in the
            ' collection wins.
            If productVariant.bActive And (oCApp.frmmain.cmbModel.SelectedIndex <> 0) Then
                oCDAta.sPVModelModeOID = productVariant.sOID
            End If
        Next j

        'Update CData Structure
        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        SaveData = True

    End Function

    ''' <summary>
    ''' Centring and translating run before InitDialog, so the rows are built on the already
    ''' translated layout.
    ''' </summary>
    Private Sub dlgChangeActivePV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        oCApp.gCenterForm(Me)
        modS_Language.TW(Me, ToolTip1)
        InitDialog()
    End Sub


    Private Sub dlgChangeActivePV_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Short

        ' Unloads the same indices 1 to Count-1 that InitDialog loaded; row 0 belongs to the
        ' designer. This relies on the variant count not changing while the dialog is open.
        For i = 1 To CShort(oCDAta.colProductVariant.Count - 1)
            'unload all the dynamically loaded controls
            opMainPV.Unload(i)
            opActive.Unload(i)
            txtPG.Unload(i)
            txtWeight.Unload(i)
        Next i
        SaveMDIWindowPosition(Me, True, False)
    End Sub

    Private Sub Label3_Click()

    End Sub

    Private Sub Label1_Click()

    End Sub


    ''' <summary>
    ''' Swallows the Delete key, which KeyPress below would never see.
    ''' </summary>
    Private Sub txtPG_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPG.KeyDown
        Dim Index As Short = txtPG.GetIndex(eventSender)
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            KeyCode = 0
            eventArgs.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Every typed character is zeroed and marked handled, so together with the Delete check the
    ''' name boxes cannot be edited from the keyboard.
    ''' </summary>
    Private Sub txtPG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPG.KeyPress
        Dim Index As Short = txtPG.GetIndex(eventSender)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtWeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWeight.TextChanged
        Dim Index As Short = txtWeight.GetIndex(eventSender)
        Dim i As Integer
        Dim dSum As Double

        ' Skips recalculation while the array holds a different number of boxes than there are
        ' variants, as while rows are still being loaded.
        If oCDAta.colProductVariant.Count <> txtWeight.Count() Then
            Exit Sub
        End If

        dSum = 0.0#
        For i = 1 To oCDAta.colProductVariant.Count

            If txtWeight.Item(CShort(i - 1)).Text = "" Then

                ' An emptied box is set to "0" so it counts as zero. Non-numeric text raises a
                ' warning, takes the focus back and is left out of the sum.
                txtWeight.Item(CShort(i - 1)).Text = "0"
            End If

            If Not IsNumeric(txtWeight.Item(CShort(i - 1)).Text) Then
                MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
                txtWeight.Item(CShort(i - 1)).Focus()
            End If

            If txtWeight.Item(CShort(i - 1)).Text <> "" And IsNumeric(txtWeight.Item(CShort(i - 1)).Text) Then
                ' Each term is rounded to two places, so three boxes of 33.33 add up to 99.99 and
                ' turn the total red.
                dSum = dSum + System.Math.Round(CDbl(txtWeight.Item(CShort(i - 1)).Text), 2)
            End If
        Next i


        txtSum.Text = Format(dSum, "0.00")

        If System.Math.Round(dSum, 2) <> 100 Then
            txtSum.ForeColor = System.Drawing.Color.Red
        Else
            txtSum.ForeColor = System.Drawing.Color.Black
        End If

    End Sub

    Private Sub txtWeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWeight.KeyPress
        Dim Index As Short = txtWeight.GetIndex(eventSender)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Allowed keys are digits, the locale's decimal separator and backspace (Chr(8)). If the
        ' check zeroes KeyAscii, the key is dropped.
        gKeyCheckOK(txtWeight.Item(Index), "1234567890" & gsDec_Sep() & Chr(8), 6, KeyAscii)

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtWeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWeight.Leave
        Dim Index As Short = txtWeight.GetIndex(eventSender)
        ' On leaving a weight box, its text is reformatted to the same two-decimal pattern used
        ' for display.
        txtWeight.Item(Index).Text = Format(txtWeight.Item(Index).Text, "0.00")
    End Sub


    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)

        Picture2.Top = TwipsToPixelsY(-newScrollValue)
    End Sub

    Private Sub VScroll1_ThumbTrack(ByVal newScrollValue As Integer)

        Picture2.Top = TwipsToPixelsY(-newScrollValue)
    End Sub

    ''' <summary>
    ''' ThumbTrack fires while dragging and EndScroll when scrolling stops. Both move Picture2 up by
    ''' the scroll value in twips, and all other event types are ignored.
    ''' </summary>
    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Dim newScrollValue As Integer = eventArgs.NewValue
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScroll1_ThumbTrack(newScrollValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(newScrollValue)
        End Select
    End Sub

End Class
