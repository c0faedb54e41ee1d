''' <summary>
''' Runs a modeless search over every process of every product variant and lists the matches in a
''' result list view. The user picks an attribute in cmbAttribute. Its stored item data selects
''' which input control is shown: a text combo, a yes/no combo, or a compare operator with a numeric
''' combo. cmdSearch_Click reads the visible input, whitespace-strips and upper-cases it, and
''' lFindProcesses tests each process with lCompareSearchTextAndAttribute, adds one row per hit and
''' sets the process's bInSearchDialog flag. On close the flags are cleared and the views refreshed.
''' Window bounds and column widths are kept in shared fields, so the next dialog instance reopens
''' with the same layout.
''' </summary>
Friend NotInheritable Class dlgSearchExt

    ''' <summary>
    ''' Most-recently-used entries for the free-text combo, at most five, oldest first; filled by
    ''' MaintainMRUItems and shown again by FillMRUCmbBoxItems.
    ''' </summary>
    Private listMRUSearchStrings As New List(Of String)
    ''' <summary>
    ''' Most-recently-used entries for the numeric combo, kept with the same five-entry rule as the
    ''' text list.
    ''' </summary>
    Private listMRUNumStrings As New List(Of String)
    Private m_searchText As String
    ' Save last search settings ...
    Private m_selectIndex As Short
    Private m_bStartDialog As Boolean
    Private internIsInitializing As Boolean = True
    Private Property IsInitializing() As Boolean
        Get
            Return internIsInitializing
        End Get
        Set(ByVal Value As Boolean)
            internIsInitializing = Value
        End Set
    End Property

    ''' <summary>
    ''' The attribute combo is filled before the compare, bool and numeric controls are set up, so
    ''' setting its SelectedIndex already runs cmbAttribute_SelectedIndexChanged to choose the
    ''' visible input control.
    ''' </summary>
    Private Sub dlgSearchExt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        PositionWindow()
        InitLvResult()
        InitCmbAttribute()
        InitCmbCompare()
        InitCmbBool()
        InitCmbNumValues()
        InitMiscControls()

        TW(Me, Nothing)

    End Sub

    ''' <summary>
    ''' These are shared fields, so they outlive one dialog instance and let the next opening reuse
    ''' the size, position and column widths saved in FormClosed.
    ''' </summary>
    Private Shared lastBoundsStored As Boolean = False
    Private Shared lastLocation As Point
    Private Shared lastSize As Size
    ''' <summary>
    ''' The array has five slots, but only indexes 0 to 3 are read and written, one per result
    ''' column.
    ''' </summary>
    Private Shared lastColumnWidths(4) As Integer

    ''' <summary>
    ''' Restores the saved bounds, then clamps the window into the working area of its screen. It
    ''' shrinks the window to fit first, then moves the top-left corner inside, then moves the
    ''' bottom-right corner inside. Example: area width 1920, Left 1800, Width 400 gives Right 2200,
    ''' so Left becomes 1920 - 400 = 1520.
    ''' </summary>
    Private Sub PositionWindow()
        If lastBoundsStored Then
            Me.Location = lastLocation
            Me.Size = lastSize
        End If
        Dim b As Rectangle = Screen.FromControl(Me).WorkingArea
        If Not b.Contains(Me.Bounds) Then
            If Me.Width > b.Width Then Me.Width = b.Width
            If Me.Height > b.Height Then Me.Height = b.Height
            If Not b.Contains(Me.Location) Then
                If Me.Left < b.X Then Me.Left = b.X
                If Me.Top < b.Y Then Me.Top = b.Y
            End If
            If Not b.Contains(Me.Bounds.Right, Me.Bounds.Bottom) Then
                If Me.Bounds.Right > b.Right Then Me.Left = b.Right - Me.Width
                If Me.Bounds.Bottom > b.Bottom Then Me.Top = b.Bottom - Me.Height
            End If
        End If
    End Sub

    Private Sub InitLvResult()
        ' On the first opening no widths are stored yet, so each of the four columns starts at 100
        ' pixels.
        If Not lastBoundsStored Then
            For i As Integer = 0 To 3
                lastColumnWidths(i) = 100
            Next
        End If
        Me.lvResult.Columns.Add(TT("Process No."), lastColumnWidths(0))
        Me.lvResult.Columns.Add(TT("Description"), lastColumnWidths(1))
        Me.lvResult.Columns.Add(TT("Average [min]:"), lastColumnWidths(2))
        ' The fourth column has no fixed caption; cmdSearch_Click sets it to the searched
        ' attribute's name, or clears it for the two fixed criteria.
        Me.lvResult.Columns.Add("", lastColumnWidths(3))
    End Sub

    ''' <summary>
    ''' The first two entries, process number and description, have fixed positions 0 and 1, which
    ''' cmdSearch_Click maps to criteria 1 and 2. Configured searchable attributes follow and store
    ''' their data type as item data for later GetItemData calls.
    ''' </summary>
    Private Sub InitCmbAttribute()
        Dim ind As Integer
        Dim iLastIndex As Short
        ind = Me.cmbAttribute.Items.Add(TT("Process No."))
        Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Me.cmbAttribute, ind, 2)
        ind = Me.cmbAttribute.Items.Add(TT("Description"))
        Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Me.cmbAttribute, ind, 2)

        Dim oCollAttr As C_AttributeConfigColl
        Dim oAttr As C_AttributeConfig
        oCollAttr = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)
        If Not IsNothing(oCollAttr) Then
            For i As Integer = 1 To oCollAttr.Count
                oAttr = oCollAttr.Item(i)
                If oAttr.bCanBeSearched Then
                    ind = Me.cmbAttribute.Items.Add(oAttr.sUIName)
                    Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(Me.cmbAttribute, ind, oAttr.eDataType)
                    ' Remembers which entry matches the attribute searched last time, so the
                    ' dialog reopens on it; with no match iLastIndex stays 0 and process number is
                    ' selected.
                    If oAttr.sUIName = oGlobalSettings.sLastSearchedAttr Then
                        iLastIndex = ind
                    End If
                End If
            Next
            Me.cmbAttribute.SelectedIndex = iLastIndex
        End If
    End Sub

    Private Sub InitCmbCompare()
        Me.CmbCompare.SelectedIndex = 0   ' Init to "="
    End Sub

    Private Sub InitCmbBool()
        ' The bool and numeric combos are placed exactly over the text combo, so whichever one
        ' cmbAttribute_SelectedIndexChanged makes visible appears in the same spot.
        Me.cmbBool.Location = Me.searchTxt.Location
        Me.cmbBool.SelectedIndex = 0
    End Sub

    Private Sub InitCmbNumValues()
        Me.cmbNumValues.Location = Me.searchTxt.Location
    End Sub

    Private Sub InitMiscControls()
        ' The "contains" label sits at the compare combo's height, taking its place for text
        ' attributes.
        Me.lblContains.Top = CmbCompare.Top
    End Sub

    Private Sub dlgSuchenExt_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim oProductVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        ' Clears the search-hit flag on every process so the views stop marking results once the
        ' dialog is gone, then submits the data and forces an update.
        For Each oProductVariant In oCDAta.colProductVariant
            For Each oProcess In oProductVariant.collProcessGraph
                oProcess.bInSearchDialog = False
            Next oProcess
        Next oProductVariant
        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        oCViewController.Update(True)
        ' Saves the layout into the shared fields for the next opening of the dialog.
        lastLocation = Me.Location
        lastSize = Me.Size
        For i As Integer = 0 To 3
            lastColumnWidths(i) = Me.lvResult.Columns(i).Width
        Next
        lastBoundsStored = True
    End Sub

    Private Sub lvwResult_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvResult.DoubleClick
        ' A double-click on a result row acts like the show button and selects that process.
        Call Me.cmdAnzeigen_Click(Me.cmdAnzeigen, New System.EventArgs())
    End Sub

    Private Sub searchTxt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles searchTxt.Leave
        MaintainMRUItems(searchTxt, listMRUSearchStrings)
    End Sub


    Private Sub cmbNumValues_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNumValues.Leave
        MaintainMRUItems(cmbNumValues, listMRUNumStrings)
    End Sub

    ''' <summary>
    ''' Adds the combo's current text to the MRU list unless it is empty or already present (exact,
    ''' case-sensitive match). With more than five entries the oldest, at index 0, is dropped; for
    ''' example a sixth distinct entry removes the first one.
    ''' </summary>
    Private Sub MaintainMRUItems(ByRef cmbBox As ComboBox, ByRef listMru As IList)
        If cmbBox.Text = "" Then Exit Sub
        For Each s As String In listMru
            If cmbBox.Text = s Then Exit Sub
        Next
        listMru.Add(cmbBox.Text)
        If listMru.Count > 5 Then
            listMru.RemoveAt(0)
        End If
    End Sub

    Private Sub cmbNumValues_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbNumValues.KeyPress
        ' gKeyCheckOK receives the allowed characters (digits, the decimal separator from
        ' gsDec_Sep and backspace, Chr(8)) and KeyAscii. If KeyAscii comes back 0, the keystroke
        ' is marked handled and does not reach the combo.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(cmbNumValues, "1234567890" & gsDec_Sep() & Chr(8), 64, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Refills a combo's drop-down when it gets focus. If the selected attribute is a configured
    ''' process attribute with a value list, its list items are offered; otherwise the MRU strings
    ''' are. The selected text is captured before Clear and reselected afterwards if it is one of
    ''' the new items.
    ''' </summary>
    Private Sub FillMRUCmbBoxItems(ByRef cmbBox As ComboBox, ByRef listMru As IList)
        Dim oAttr As C_AttributeConfig
        Dim bHasValueList As Boolean = False
        If Not IsNothing(oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)) Then
            If oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS).IsItem(Me.cmbAttribute.Text) Then
                oAttr = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS).Item(Me.cmbAttribute.Text)
                bHasValueList = oAttr.bHasValueList
            End If
        End If

        Dim sTemp As String = cmbBox.SelectedText
        cmbBox.Items.Clear()
        If bHasValueList Then
            Dim oListItem As C_CollectionItem
            For Each oListItem In oAttr.collListItems
                cmbBox.Items.Add(oListItem.sValue)
            Next
        Else
            Dim s As String
            For Each s In listMru
                cmbBox.Items.Add(s)
            Next
        End If
        cmbBox.SelectedItem = sTemp
    End Sub

    Private Sub cmbNumValues_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNumValues.Enter
        FillMRUCmbBoxItems(cmbNumValues, listMRUNumStrings)
        lvResult.Refresh()
    End Sub

    Private Sub searchTxt_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles searchTxt.Enter
        FillMRUCmbBoxItems(searchTxt, listMRUSearchStrings)
        ' Keeps the text present when the field was entered in m_searchText.
        Me.m_searchText = searchTxt.Text
        lvResult.Refresh()
    End Sub

    Private Sub cmdAnzeigen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnzeigen.Click
        ' With no row selected there is nothing to show, so the click is ignored.
        If lvResult.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim scrObject As New CV_ScreenObject
        ' The row's Tag holds the process sOID set in lFillLine. It is wrapped in a screen object
        ' and handed to the view controller as the current selection.
        scrObject.SetData(Nothing, -1, Me.lvResult.SelectedItems.Item(0).Tag, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
        oCViewController.SetSelectedObject(scrObject, enumView.V_NOTHING)
    End Sub

    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
        Me.Close()
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        Dim sAttr As String
        Dim sSearchText As String
        ' Indexes 0 and 1 are the fixed number and description criteria and need no extra column;
        ' any configured attribute gets its name as the fourth column's caption.
        If cmbAttribute.SelectedIndex > 1 Then
            lvResult.Columns(3).Text = cmbAttribute.Text
        Else
            lvResult.Columns(3).Text = ""
        End If
        ' Maps combo index to criterion: 0 to 1 (process number), 1 to 2 (description), anything
        ' higher to a configured attribute. sAttr is set only in that last case.
        Dim lCriteria As Integer = cmbAttribute.SelectedIndex + 1

        Select Case lCriteria
            Case 1
                sSearchText = searchTxt.Text
            Case 2
                sSearchText = searchTxt.Text
            Case Else
                sAttr = cmbAttribute.Text
                ' Reads the value from whichever input control cmbAttribute_SelectedIndexChanged
                ' left visible, so the value matches the attribute's data type.
                If cmbBool.Visible = True Then
                    sSearchText = cmbBool.Text
                ElseIf cmbNumValues.Visible = True Then
                    sSearchText = cmbNumValues.Text
                Else
                    sSearchText = searchTxt.Text
                End If
        End Select

        ' Normalizing before the comparison strips all whitespace and upper-cases the value, so "1
        ' 000" becomes "1000" before the numeric test.
        sSearchText = NormalizeText(sSearchText)
        lFindProcesses(lCriteria, sAttr, sSearchText)
        oCViewController.Update(True)

    End Sub

    ''' <summary>
    ''' Rebuilds the result list from scratch. Sorting is switched off while rows are added and
    ''' restored afterwards, inside BeginUpdate/EndUpdate so the list redraws once. Each process
    ''' first loses its hit flag and regains it only on a match.
    ''' </summary>
    Private Sub lFindProcesses(ByVal lCriteria As Integer, ByVal sAttr As String, ByVal sSearchText As String)
        Dim oProductVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oProcessAttr As CD_ProcessUserAttribute
        Dim lHitCount As Integer
        Dim lColSort As System.Windows.Forms.SortOrder

        Dim bValid As Boolean

        Dim sAttrValue As String
        With Me.lvResult
            .BeginUpdate()
            .Items.Clear()
            lColSort = .Sorting
            .Sorting = System.Windows.Forms.SortOrder.None
            For Each oProductVariant In oCDAta.colProductVariant
                For Each oProcess In oProductVariant.collProcessGraph
                    bValid = False
                    oProcess.bInSearchDialog = False
                    Select Case lCriteria
                        Case 1
                            ' Number and description are normalized the same way as the search
                            ' text, so spaces and letter case never affect the match.
                            bValid = lCompareSearchTextAndAttribute(NormalizeText(oProcess.sNR), NormalizeText(sSearchText))
                        Case 2
                            bValid = lCompareSearchTextAndAttribute(NormalizeText(oProcess.sName), NormalizeText(sSearchText))
                        Case Else
                            ' Only the first attribute whose UI name equals the searched name is
                            ' compared; Exit For stops the scan so later duplicates are ignored.
                            For Each oProcessAttr In oProcess.collProcessAttributes
                                If oProcessAttr.sUiName = sAttr Then
                                    If oProcessAttr.ePage = enumPageMode.PG_NOTES Then
                                        ' Notes are compared on their plain-text form,
                                        ' normalized like the search text.
                                        bValid = lCompareSearchTextAndAttribute(NormalizeText(oProcessAttr.sValueNonRTF), sSearchText)
                                    Else
                                        sAttrValue = NormalizeText(oProcessAttr.sValue)
                                        bValid = lCompareSearchTextAndAttribute(sAttrValue, sSearchText)
                                    End If
                                    Exit For
                                End If
                            Next

                    End Select

                    If bValid = True Then
                        lHitCount = lHitCount + 1
                        ' For the number and description criteria no attribute has been matched
                        ' here, and lFillLine looks it up itself.
                        lFillLine(oProcess, oProcessAttr, sAttr, sSearchText)
                        oProcess.bInSearchDialog = True
                    End If

                    ' Balanced processes get their workplace submitted for an update, so views
                    ' showing it can redraw the changed hit flag.
                    If oProcess.IsBalanced Then
                        oCViewController.Submit(oProcess.oWorkplace, enumHint.H_UPDATE)
                    End If
                Next oProcess
            Next oProductVariant
            .Sorting = lColSort
            .EndUpdate()
        End With
        ' Shows the hit count in the status strip, with singular and plural wording chosen by
        ' GetSearchResultDesc.
        Me.tsslStatus.Text = GetSearchResultDesc(lHitCount)


    End Sub

    ''' <summary>
    ''' Builds one result row: number, name, time, then the attribute value or a notes excerpt. A
    ''' new ListViewItem starts with one subitem, so the inserts fill positions 1 to 3 in order. If
    ''' an exception occurs, Debugger.Break is called and the row is not added.
    ''' </summary>
    Private Sub lFillLine(ByVal oProcess As CD_Process, ByVal oProcessAttr As CD_ProcessUserAttribute, ByVal sAttr As String, ByVal sSearchText As String)

        Try
            Dim oLVItem As ListViewItem

            oLVItem = New ListViewItem(oProcess.sNR)

            ' The Tag carries the process sOID so cmdAnzeigen_Click can select the process later.
            oLVItem.Tag = oProcess.sOID

            If oLVItem.SubItems.Count > 1 Then
                oLVItem.SubItems(1).Text = oProcess.sName
            Else
                oLVItem.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, oProcess.sName))
            End If


            If oLVItem.SubItems.Count > 2 Then
                oLVItem.SubItems(2).Text = oProcess.dTime
            Else
                oLVItem.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, oProcess.dTime))
            End If

            ' When no attribute was passed, it is looked up by UI name. If the loop ends without a
            ' match, the loop variable can still hold the last attribute, so a name check clears
            ' it in that case.
            If oProcessAttr Is Nothing Then
                For Each oProcessAttr In oProcess.collProcessAttributes
                    If oProcessAttr.sUiName = sAttr Then
                        Exit For
                    End If
                Next
                If Not oProcessAttr Is Nothing AndAlso oProcessAttr.sUiName <> sAttr Then oProcessAttr = Nothing
            End If

            If Not oProcessAttr Is Nothing Then
                If oProcessAttr.ePage <> enumPageMode.PG_NOTES Then
                    If oLVItem.SubItems.Count > 3 Then
                        oLVItem.SubItems(3).Text = oProcessAttr.sValue
                    Else
                        oLVItem.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, oProcessAttr.sValue))
                    End If
                Else
                    If oLVItem.SubItems.Count > 3 Then
                        ' For notes only an excerpt around the search text is shown, taken from
                        ' the plain-text form rather than the full value.
                        oLVItem.SubItems(3).Text = lGetStringSection(oProcessAttr.sValueNonRTF, sSearchText)
                    Else
                        oLVItem.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, lGetStringSection(oProcessAttr.sValueNonRTF, sSearchText)))
                    End If
                End If
            End If

            lvResult.Items.Add(oLVItem)

        Catch ex As Exception
            Debugger.Break()
        End Try

    End Sub


    ''' <summary>
    ''' Hides all five input controls and shows the ones that fit the selected attribute's data
    ''' type. Float and number get the compare combo plus the numeric combo, bool gets the yes/no
    ''' combo, and string or any other type gets the label and text combo. A changed selection is
    ''' stored as the last searched attribute and marks user data for saving.
    ''' </summary>
    Private Sub cmbAttribute_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAttribute.SelectedIndexChanged
        Dim eDataType As enumDataType
        If m_bStartDialog Then
            cmbAttribute.SelectedIndex = m_selectIndex
        End If
        ' With nothing selected the dialog behaves as for a text attribute.
        If cmbAttribute.SelectedIndex < 0 Then
            eDataType = enumDataType.TYPE_STRING
        Else
            eDataType = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cmbAttribute, Me.cmbAttribute.SelectedIndex)
        End If

        Me.CmbCompare.Visible = False
        Me.cmbNumValues.Visible = False
        Me.lblContains.Visible = False
        Me.searchTxt.Visible = False
        Me.cmbBool.Visible = False

        Select Case eDataType

            Case enumDataType.TYPE_FLOAT
                Me.CmbCompare.Visible = True
                Me.cmbNumValues.Visible = True

            Case enumDataType.TYPE_NUMBER
                Me.CmbCompare.Visible = True
                Me.cmbNumValues.Visible = True


            Case enumDataType.TYPE_STRING
                Me.lblContains.Visible = True
                Me.searchTxt.Visible = True

            Case enumDataType.TYPE_BOOL
                Me.cmbBool.Visible = True

            Case Else
                Me.lblContains.Visible = True
                Me.searchTxt.Visible = True
        End Select

        If Not (oGlobalSettings.sLastSearchedAttr = Me.cmbAttribute.Text) Then
            oGlobalSettings.sLastSearchedAttr = Me.cmbAttribute.Text
            oCDAta.oCSettings.oBalancing.bSaveUserData = True
        End If

        m_selectIndex = cmbAttribute.SelectedIndex
        m_bStartDialog = False

        ' The text field is cleared on every change so text entered for one attribute is not
        ' searched against another.
        searchTxt.Text = ""

    End Sub

    ''' <summary>
    ''' Text-like types match when the attribute contains the search text, ignoring case. For number
    ''' and float types, if either value is not numeric only "&lt;&gt;" matches. Otherwise both are
    ''' compared with a tolerance of 0.001. Example: search 5 and value 5.0004 satisfy "=", "&gt;="
    ''' and "&lt;=" but not "&gt;", since 0.0004 is not above 0.001.
    ''' </summary>
    Private Function lCompareSearchTextAndAttribute(ByRef sAttrValue As String, ByRef sSearchText As String) As Boolean
        Dim sCmp As String
        Dim dAttributeValue As Double
        Dim dValueToSearchFor As Double
        Dim bResult As Boolean
        Dim eDataType As enumDataType

        If cmbAttribute.SelectedIndex < 0 Then
            eDataType = enumDataType.TYPE_STRING
        Else
            eDataType = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cmbAttribute, Me.cmbAttribute.SelectedIndex)
        End If
        sCmp = CmbCompare.Text

        If (eDataType <> enumDataType.TYPE_NUMBER) And (eDataType <> enumDataType.TYPE_FLOAT) Then
            bResult = False
            If InStr(UCase(sAttrValue), UCase(sSearchText)) > 0 Then
                bResult = True
            End If
            Return bResult
        End If

        If IsNumeric(sSearchText) Then
            ' The implicit string-to-Double conversion follows the current culture, like IsNumeric
            ' above.
            dValueToSearchFor = sSearchText
        ElseIf sCmp = "<>" Then
            Return True
        Else
            Return False
        End If

        If IsNumeric(sAttrValue) Then
            dAttributeValue = sAttrValue
        ElseIf sCmp = "<>" Then
            Return True
        Else
            Return False
        End If

        Select Case sCmp

            Case "="
                If System.Math.Abs(dValueToSearchFor - dAttributeValue) < 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If

            Case "<>"
                If System.Math.Abs(dValueToSearchFor - dAttributeValue) >= 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If

            Case ">"
                If dAttributeValue - dValueToSearchFor > 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If

            Case "<"
                If dValueToSearchFor - dAttributeValue > 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If

            ' True when the value is at least the search value minus 0.001; for example 4.9995
            ' against 5 gives 5 - 4.9995 = 0.0005 < 0.001.
            Case ">="
                If dValueToSearchFor - dAttributeValue < 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If

            Case "<="
                If dAttributeValue - dValueToSearchFor < 0.001 Then
                    bResult = True
                Else
                    bResult = False
                End If
        End Select

        Return bResult
    End Function

    ''' <summary>
    ''' Zero and one hit get their own translated sentences; larger counts are passed to gFPrint for
    ''' the %1 placeholder.
    ''' </summary>
    Private Function GetSearchResultDesc(ByVal hitCount As Integer) As String
        Select Case hitCount
            Case 0
                Return TT("No processes were found.")
            Case 1
                Return TT("1 process was found.")
            Case Else
                Return gFPrint(TT("%1 processes were found."), hitCount)
        End Select
    End Function

    ''' <summary>
    ''' Removes every whitespace run and upper-cases with the current culture; for example "Ab c"
    ''' becomes "ABC". Null or empty input gives an empty string.
    ''' </summary>
    Private Function NormalizeText(ByVal before As String) As String
        If String.IsNullOrEmpty(before) Then
            Return String.Empty
        End If

        Dim expression As String = "\s+"
        Dim replacement As String = String.Empty
        Return System.Text.RegularExpressions.Regex.Replace(before, expression, replacement).ToUpper(Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Cuts a window from 10 characters before the first case-insensitive match to 10 after it,
    ''' with "..." marking cut ends. With Maximum and Minimum returning the larger and smaller
    ''' argument, a 50-character string with a 3-character match at 30 gives start 20 and length
    ''' min(23, 31) = 23, with "..." on both sides. Without a match, InStr gives 0 and the excerpt
    ''' starts at the beginning.
    ''' </summary>
    Private Function lGetStringSection(ByVal sWholeString As String, ByVal sSearchString As String) As String
        Dim iPos As Integer
        Dim iStart As Integer
        Dim iLen As Integer
        iPos = InStr(UCase(sWholeString), UCase(sSearchString))
        iStart = Maximum(iPos - 10, 1)
        iLen = Minimum(iPos - iStart + Len(sSearchString) + 10, Len(sWholeString) - iStart + 1)
        Return IIf(iStart > 1, "...", "") & Mid(sWholeString, iStart, iLen) & IIf(iStart + iLen < Len(sWholeString), "...", "")
    End Function

    ''' <summary>
    ''' Every header click flips the sort order and installs a comparer for the clicked column, so a
    ''' click on another column also reverses the order.
    ''' </summary>
    Private Sub lvResult_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvResult.ColumnClick
        If lvResult.Sorting = SortOrder.Ascending Then
            lvResult.Sorting = System.Windows.Forms.SortOrder.Descending
        Else
            lvResult.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If
        Me.lvResult.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.lvResult.Sorting)
    End Sub
End Class
