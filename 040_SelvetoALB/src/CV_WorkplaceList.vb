' Lists the processes of one workplace as ListView rows on frmWorkplaceList, ending with a sum
' row, and fills a header of cycle, idle, net and utilisation figures plus a combobox of every
' workplace of every station on the line. Show opens the form and chooses a workplace when none
' with a station is set, then calls UpdateView to rebuild the combobox. SetWorkplace chooses the
' workplace, clears rows and screen objects, refills rows through lFillList and lFillData, selects
' the matching combobox entry and fills the header. Each shown process registers a CV_ScreenObject
' whose line equals its row index, which SetSelectedNode and ScrollNode use to select rows asked
' for by other views. Static flags in SetWorkplace and UpdateView make calls that arrive while one
' is still running skip the rebuild.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop

''' <summary>
''' The list, the header and the combobox selection all describe the single workplace held in
''' m_oWorkplace.
''' </summary>
Friend Class CV_WorkplaceList
    Inherits CV_AbstractView

    Private Const E_VIEW As enumView = enumView.V_WORKPLACE

    ''' <summary>
    ''' Workplace whose processes are listed; SetWorkplace replaces it, while ClearWorkplaceObject
    ''' and a failing Show set it to Nothing, and Show treats Nothing as a cue to choose one.
    ''' </summary>
    Private m_oWorkplace As CD_Workplace
	Private m_oProcessToMove As CD_Process
    ''' <summary>
    ''' Every workplace of the line in combobox order, rebuilt by lInitWorkplaceCombobox;
    ''' GetPosition and SetWorkplace with an index read from it.
    ''' </summary>
    Public m_collWorkPlace As New CD_WorkplaceColl

    ''' <summary>
    ''' Backing field for oForm; Nothing until first access, and replaced whenever the form has been
    ''' disposed.
    ''' </summary>
    Private internForm As frmWorkplaceList
    Public ReadOnly Property oForm() As frmWorkplaceList
        Get
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                ' internForm is assigned before lCreateCols runs because lCreateCols reaches the
                ' list through m_lvWPList, which reads oForm again; with internForm still Nothing
                ' that read would start another form creation.
                internForm = New frmWorkplaceList
                Me.lCreateCols()
                ' Owned forms are minimised and closed together with their owner, so this window
                ' follows the main form.
                oCApp.frmmain.AddOwnedForm(internForm)
            End If
            oForm = internForm
        End Get
    End Property

	''' <summary>
	''' Reading Visible goes through oForm, so it creates the form and its columns if none exists
	''' yet.
	''' </summary>
	Friend Property Visible() As Boolean
		Get
			Visible = oForm.Visible
		End Get
		Set(ByVal Value As Boolean)
			oForm.Visible = Value
		End Set
	End Property

    ''' <summary>
    ''' Every access goes through oForm, so reading the list can create a fresh form with new
    ''' columns if the previous form was disposed.
    ''' </summary>
    Friend ReadOnly Property m_lvWPList() As System.Windows.Forms.ListView
        Get
            Return oForm.lvWPList
        End Get
    End Property

	Public Property oProcessToMove() As CD_Process
		Get
			oProcessToMove = Me.m_oProcessToMove
		End Get
		Set(ByVal Value As CD_Process)
			Me.m_oProcessToMove = Value
		End Set
	End Property

	Public ReadOnly Property oWorkplace() As CD_Workplace
		Get
			oWorkplace = Me.m_oWorkplace
		End Get
	End Property

    Public Overrides ReadOnly Property eView() As enumView
        Get
            Return Me.E_VIEW
        End Get
    End Property

	''' <summary>
	''' Builds the combobox text as sequence number, station name and work area name separated by
	''' spaces; when oWorkplace is Nothing the function returns Nothing.
	''' </summary>
	Private Function GetWPString(ByRef oWorkplace As CD_Workplace) As String
		If IsSomething(oWorkplace) Then
			GetWPString = CStr(oWorkplace.oStation.lRetrieveSeqNumber()) & " " & oWorkplace.oStation.sName & " " & oWorkplace.oWorkArea.GetName(False)
		End If
	End Function

	''' <summary>
	''' Appends one row per visible process of the current workplace, then a sum row, registers a
	''' screen object per process row and reapplies stored column order and widths. It expects
	''' m_oWorkplace to be set and the list to be empty, which SetWorkplace ensures by calling
	''' lRemoveAll first.
	''' </summary>
	Private Sub lFillList()

        Dim dTime As Double
        Dim dGap As Double
        Dim dTimeTotal As Double
        Dim lStartTime As Double
        Dim lCount As Integer
        Dim lCurrentTime As Double
        Dim lvItem As System.Windows.Forms.ListViewItem
        Dim oProcess As CD_Process
        Dim oHeader As System.Windows.Forms.ColumnHeader
        Dim oProcessWorkplace As CDR_ProcessWorkplace
        Dim oScreenObject As CV_ScreenObject

        oCApp.SetHourglass(True)

        With m_oWorkplace

            ' lStartTime tracks where the previous shown process ended, starting from the
            ' workplace's own start time for the active model, so each gap measures waiting time
            ' before a process.
            lStartTime = .GetStartTime(oCDAta.GetActiveModel(), Nothing)
            lCount = 0
            dTimeTotal = 0
            For Each oProcessWorkplace In .GetActiveRelWPList().colProcessWorkplace
                oProcess = oProcessWorkplace.oProcess
                ' Standard processes are skipped unless the global setting shows them; a skipped
                ' process gets no row and no sequence number, and it does not move lStartTime.
                If Not oProcess.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then
                    lCount = lCount + 1
                    ' Example: the workplace starts at 10.0 and the first process starts at 12.0
                    ' with time 3.0, giving gap 2.0 and a new lStartTime of 15.0; a second process
                    ' starting at 15.0 has gap 0.0, which lFillData shows as an empty Waiting time
                    ' cell.
                    dGap = oProcess.GetStartTime(True) - lStartTime
                    dTimeTotal = dTimeTotal + dGap
                    lCurrentTime = lCurrentTime + oProcess.dTime
                    Me.lFillData(m_lvWPList, oProcess, lCount, dGap)
                    lStartTime = oProcess.GetStartTime(True) + oProcess.dTime

                    oScreenObject = New CV_ScreenObject
                    ' The screen object's line is the row's index in the list, one less than the
                    ' number shown in the Seq column.
                    oScreenObject.SetData(Nothing, lCount - 1, oProcess.sOID, oProcess, enumView.V_WORKPLACE, enumHint.H_NOTHING)
                    m_dictScreenObjects.Add(oScreenObject)
                End If
            Next

            ' The sum row comes after all process rows and gets no screen object, so selection by
            ' screen object never lands on it.
            lCount = lCount + 1
            With m_lvWPList
                ' Sum row cells: workplace OID as item text, empty Seq, the Sum: label under No.,
                ' empty Description, then the weighted sum under Time, the max car sum under Max
                ' car, an empty Weight and the unweighted sum under Max Time.
                lvItem = m_lvWPList.Items.Add(m_oWorkplace.sOID)
                lvItem.Font = New System.Drawing.Font(m_lvWPList.Font, Drawing.FontStyle.Regular)
                lvItem.SubItems.Add("")
                lvItem.SubItems.Add(TT("Sum:"))
                lvItem.SubItems.Add("")
                ' oProcess still holds the last process the loop visited, so the sums are written
                ' only when that process is itself shown; with no processes the row carries just
                ' the Sum: label.
                If IsSomething(oProcess) Then
                    If Not oProcess.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then
                        'Summe der Bearbeitungszeit, Max Car und Codegewichte auf 3 Nachkommastellen gerundet anzeigen.
                        lvItem.SubItems().Add(m_oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED, False).ToString("0.000"))
                        lvItem.SubItems().Add(m_oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_MAXCAR, False).ToString("0.000"))
                        lvItem.SubItems().Add("")
                        lvItem.SubItems().Add(m_oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_UNWEIGHTED, False).ToString("0.000"))
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add("")
                    End If
                End If
            End With


            ' Builds one display position per column, in column order, taken from the stored value
            ' under this form's registry key when usable, otherwise from the column's current
            ' DisplayIndex.
            Dim i As Integer = -1
            ' Collect Columnindex
            Dim oRegKey As String = OCApp.RegKey & "\balancingwindows\" & Me.oForm.Name & "\columnindex"
            Dim aColumnConfig As New Collections.Generic.List(Of Integer)
            For Each header As System.Windows.Forms.ColumnHeader In Me.oForm.lvWPList.Columns
                oHeader = header
                ' A result of -1 is treated as no stored position for this header text.
                i = CInt(gGetKeyValue(oRegKey, oHeader.Text, -2147483647, -1, False))
                If oHeader.Index = 0 Then
                    ' Die ersten beiden Spalten werden aus noch nicht erklärten Gründen auf den DisplayIndex 1 gesetzt statt 0 / 0 
                    ' Daher bei index 0 einfach den richtigen Wert setzen
                    If i = -1 Then
                        aColumnConfig.Add(oHeader.DisplayIndex)
                    Else
                        aColumnConfig.Add(i)
                    End If
                Else
                    ' For every other column, a stored position already claimed by an earlier
                    ' column is also rejected; with stored positions 0, 2, 2 the third column
                    ' keeps its current DisplayIndex.
                    If i = -1 Or aColumnConfig.Contains(i) Then
                        aColumnConfig.Add(oHeader.DisplayIndex)
                    Else
                        aColumnConfig.Add(i)
                    End If
                End If
            Next
            For Each header As System.Windows.Forms.ColumnHeader In Me.oForm.lvWPList.Columns
                ' Wenn zuviele Spalten hinzugekommen sind geht es schief.
                Try
                    ' aColumnConfig has one entry per column in Index order; if this assignment
                    ' throws, the column is moved to the last display position instead.
                    header.DisplayIndex = aColumnConfig.Item(header.Index)
                Catch ex As Exception
                    header.DisplayIndex = oFOrm.lvWPList.Columns.Count - 1
                End Try
            Next

            For Each header As ColumnHeader In m_lvWPList.Columns
                If Not header.Index = 0 Then
                    lLoadListViewColumnWidth(Me.oForm, Me.m_lvWPList)
                End If
            Next

			oCApp.SetHourglass(False)
		End With

	End Sub 'lFillList

	''' <summary>
	''' Fills the header fields from m_oWorkplace for the active model; nothing is written when no
	''' workplace is set, and the time and utilisation fields stay unchanged when the workplace has
	''' no station.
	''' </summary>
	Private Sub lInitHeader()

        Dim eMode As enumTimeSumType
        Dim oProductVariant As CD_ProductVariant

		oProductVariant = oCDAta.GetActiveModel

        With oForm
			If Not m_oWorkplace Is Nothing Then
                .txtCycleTime.Text = m_oWorkplace.dCycleTime(oCDAta.GetActiveModel).ToString("0.000")
                .txtMultiCycleCount.Text = m_oWorkplace.lMultiCycleCount.ToString("0")
                ' Any positive multi-cycle limit shows YES in the suppressed multi-cycle field;
                ' zero or a negative limit shows NO.
                If m_oWorkplace.lMultiCycleLimit > 0 Then
                    .txtSuppressedMC.Text = TT("YES")
                Else
                    .txtSuppressedMC.Text = TT("NO")
                End If
				If IsSomething(oWorkplace.oStation) Then
	                .TxtWayTime.Text = m_oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED).ToString("0.000")
					' Picks the sum type from the balancing view mode: fixed length and time both
					' use weighted times, max time uses max car times, and any other mode leaves
					' eMode at its zero default.
					Select Case oCV_Balancing.eViewModeALBZeit
						Case enumViewMode.VM_FIXEDLENGTH
							eMode = enumTimeSumType.TST_WEIGHTED
						Case enumViewMode.VM_TIME
							eMode = enumTimeSumType.TST_WEIGHTED
						Case enumViewMode.VM_MAXTIME
							eMode = enumTimeSumType.TST_MAXCAR
					End Select
                    .txtIdleTime.Text = m_oWorkplace.GetIdleTime(oProductVariant.sOID, eMode).ToString("0.000")
					'Summe der Bearbeitungszeit in 3 Nachkommastellen.
                    .txtWorkTime.Text = m_oWorkplace.GetNetTime(oProductVariant.sOID, eMode, False).ToString("0.000")
                    .txtWorkTimeVA.Text = m_oWorkplace.GetNetTime(oProductVariant.sOID, eMode, True).ToString("0.000")
					' Non-value-adding time is total net time minus the value-adding part; for
					' example 50.000 total and 30.000 VA show 20.000.
					.txtWorkTimeNVA.Text = VB6.Format(m_oWorkplace.GetNetTime(oProductVariant.sOID, eMode, False) - m_oWorkplace.GetNetTime(oProductVariant.sOID, eMode, True), "0.000")
					'Netzeit in Prozent in 2 Nachkommastellen.
					.txtUtilizationTotal.Text = VB6.Format(m_oWorkplace.GetUtilisation(oProductVariant, eMode, False) * 100, "0.00")
					.txtUtilizationVA.Text = VB6.Format(m_oWorkplace.GetUtilisation(oProductVariant, eMode, True) * 100, "0.00")
					' Utilisation values are fractions scaled to percent, so 0.8534 total and 0.6
					' VA show 85.34, 60.00 and an NVA of 25.34.
					.txtUtilizationNVA.Text = VB6.Format((m_oWorkplace.GetUtilisation(oProductVariant, eMode, False) * 100) - (m_oWorkplace.GetUtilisation(oProductVariant, eMode, True) * 100), "0.00")
					' Writes the total again with the 00.00 pattern, which pads to two integer
					' digits, so 5.2 shows as 05.20.
					.txtUtilizationTotal.Text = VB6.Format(m_oWorkplace.GetUtilisation(oProductVariant, eMode, False) * 100, "00.00")
				End If
			End If
		End With

	End Sub 'lInitHeader


	''' <summary>
	''' Adds one process row whose cells follow the column order set by lCreateCols: sequence
	''' number, process number, name, time, max car mark, weight, max time, start time and waiting
	''' time, then cells for any further columns. Zero values appear as empty cells rather than
	''' 0.000.
	''' </summary>
	Private Sub lFillData(ByRef lvWPList As System.Windows.Forms.ListView, ByRef oProcess As CD_Process, ByVal lNumber As Integer, ByVal dGapTime As Double)

        Dim dCurrentTime As Double
		Dim lvItem As System.Windows.Forms.ListViewItem
		With lvWPList
			lvItem = m_lvWPList.Items.Add(oProcess.sOID)
			lvItem.Font = New System.Drawing.Font(lvItem.Font, Drawing.FontStyle.Regular)
			lvItem.SubItems.Add(CStr(lNumber))
			lvItem.SubItems.Add(oProcess.sNR)
			lvItem.SubItems.Add(oProcess.sName)
			'Bearbeitungszeit in 3 Nachkommastellen.
			If oProcess.dTime = 0.0# Then
				lvItem.SubItems.Add("")
			Else
				lvItem.SubItems.Add(oProcess.dTime.ToString("0.000"))
			End If
			If oProcess.bMaxCar Then
				lvItem.SubItems.Add("x")
			Else
				lvItem.SubItems.Add("")
            End If
            ' Code weight is held in percent units; dividing by 100 before the % pattern, which
            ' multiplies by 100 again, shows 75 as 75%.
            If oProcess.dCodeweight = 0.0# Then
                    lvItem.SubItems.Add("")
                Else
                ''Codegewichte in Prozent  in 0 Nachkommastellen.
                lvItem.SubItems.Add(VB6.Format(oProcess.dCodeweight / 100, "0%"))
            End If

            ' Whether the Max Time cell stays empty depends on dTime, not dMaxTime, so a process
            ' with zero time shows no max time either.
            If oProcess.dTime = 0.0# Then
                lvItem.SubItems.Add("")
            Else
                lvItem.SubItems.Add(oProcess.dMaxTime.ToString("0.000"))
            End If

            ' Start time comes from GetStartTime(True), the same call lFillList uses to compute
            ' the gap passed in as dGapTime.
            If oProcess.GetStartTime(True) = 0.0# Then
                lvItem.SubItems.Add("")
            Else
                lvItem.SubItems.Add(oProcess.GetStartTime(True).ToString("0.000"))
            End If

            If dGapTime = 0.0# Then
                lvItem.SubItems.Add("")
            Else
                lvItem.SubItems.Add(dGapTime.ToString("0.000"))
            End If

            ' The order matters: lFillproductVarriant appends a cell for every remaining column,
            ' and lFillAdditionalAttributes then overwrites the attribute columns among them in
            ' place.
            lFillproductVarriant(oProcess, lvItem)
            lFillAdditionalAttributes(oProcess, lvItem)

        End With

	End Sub 'lFillData

	''' <summary>
	''' lRow is a zero-based item index, the same value stored as a screen object's line; an index
	''' outside the list makes the Items lookup throw.
	''' </summary>
	Public Sub ScrollNode(ByVal lRow As Integer)
		'---------------------------------------------------------
		' Select Line lRow (and ensure visibility)
		'---------------------------------------------------------
		m_lvWPList.SelectedItems.Clear()
		m_lvWPList.Items(lRow).Selected = True
		m_lvWPList.EnsureVisible(lRow)
	End Sub


	''' <summary>
	''' Maps a screen object from any view to a row here: objects of other views are looked up by
	''' their sOID under this view's key, while objects of this view carry the row directly.
	''' </summary>
	Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Integer
		'---------------------------------------------------------
		' Selects Screenobject oScreenObject
		'---------------------------------------------------------
		Dim lRow As Integer
		Dim oScreenObject2 As CV_ScreenObject

        If Not oForm.Visible Then
        Else
            lRow = -1
            If Not oScreenObject.eView = enumView.V_WORKPLACE Then
                oScreenObject2 = m_dictScreenObjects(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_WORKPLACE))
                If IsSomething(oScreenObject2) Then lRow = oScreenObject2.lLine Else lRow = -1
            Else
                lRow = oScreenObject.lLine
            End If

            ' Row numbers greater than the item count are reported as a missing process and
            ' treated as not found.
            If lRow > m_lvWPList.Items.Count Then
                gReportError("CWorkPlacelist::SetSelectedNode", 8888, gFPrint(TT("Process %1 not found in list!"), oScreenObject.oDataObject.sOID), False)
                lRow = -1
            End If
            ' Returns 0 when the form is hidden or no row is found.
            If lRow >= 0 Then
                ScrollNode(lRow)
                SetSelectedNode = lRow
            End If
        End If

	End Function

	''' <summary>
	''' Resets the list to detail view with full-row selection and grid lines, clears items and
	''' columns, and adds the ten fixed columns whose order lFillData and the sum row rely on; a
	''' width of -1 sizes each column to its longest item.
	''' </summary>
	Private Sub lCreateCols()
        With m_lvWPList
            .Tag = ""
            .FullRowSelect = True
            .View = View.Details
            .GridLines = True
            .Items.Clear()
            .Font = New System.Drawing.Font(m_lvWPList.Font, Drawing.FontStyle.Regular)
            .Columns.Clear()
            .Columns.Add(TT("sOID"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Seq."), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("No."), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Description"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Time"), -1, HorizontalAlignment.Right)
            .Columns.Add(TT("Max car"), -1, HorizontalAlignment.Center)
            .Columns.Add(TT("Weight"), -1, HorizontalAlignment.Right)
            .Columns.Add(TT("Max Time"), -1, HorizontalAlignment.Right)
            .Columns.Add(TT("Start time"), -1, HorizontalAlignment.Right)
            .Columns.Add(TT("Waiting time"), -1, HorizontalAlignment.Right)
        End With
    End Sub


    ''' <summary>
    ''' Chooses the workplace to show, then rebuilds list and header. A workplace argument wins over
    ''' lIndex; with neither, the current m_oWorkplace is kept and must not be Nothing.
    ''' </summary>
    Public Sub SetWorkplace(Optional ByRef oWorkplace As CD_Workplace = Nothing, Optional ByRef lIndex As Integer = -1, Optional ByRef eView As enumView = enumView.V_NOTHING)
        ' Static, so it is shared by every instance and kept between calls; while true, a call
        ' skips the rebuild but still changes m_oWorkplace above.
        Static blnSetWorkplace As Boolean

		If IsSomething(oWorkplace) Then
			m_oWorkplace = oWorkPlace
		ElseIf lIndex > -1 Then
			m_oWorkplace = m_collWorkPlace.Item(lIndex)
        End If

        ' Unless called for the walkway view, a locked workplace is replaced by its predecessor,
        ' or by its drift predecessor when there is no direct one, until an unlocked workplace is
        ' found or none is left; then the last locked one stays. Because oWorkplace is ByRef, the
        ' caller's variable is overwritten during this walk.
        If eView <> enumView.V_WALKWAY Then
            While (m_oWorkplace.LockStatus = enumLockStatus.SS_LOCKED)
                If m_oWorkplace.GetPreviousWorkplace() Is Nothing Then
                    oWorkPlace = m_oWorkplace.GetPreviousWorkplaceforDrift()
                Else
                    oWorkPlace = m_oWorkplace.GetPreviousWorkplace()
                End If

                If IsSomething(oWorkPlace) Then m_oWorkplace = oWorkPlace Else Exit While
            End While
        End If

        If Not blnSetWorkplace Then
            blnSetWorkplace = True

            ' The list is hidden while it is cleared and refilled, and shown again once the header
            ' is filled.
            m_lvWPList.Visible = False
            If Not (m_oWorkplace.oWorkArea Is Nothing) Then oForm.Text = gFPrint(TT("Workplace %1"), m_oWorkplace.oWorkArea.GetName(False))

            Call lRemoveAll()
            Call lFillList()
            ' GetPosition relies on m_collWorkPlace already holding the line's workplaces, so
            ' lInitWorkplaceCombobox must have run before this call.
            oForm.cmbWPList.SelectedIndex = GetPosition()
            Call lInitHeader()
            m_lvWPList.Visible = True

            blnSetWorkplace = False
        End If
	End Sub


    ''' <summary>
    ''' Passes the selected rows, whose item text is the process OID, to the move dialog of the flow
    ''' view.
    ''' </summary>
    Public Sub ShowMoveToDlg()
        OCAddFlowView.ShowMoveToDlg(Me.m_lvWPList.SelectedItems)
    End Sub

    ''' <summary>
    ''' Shows the form, picks index 1 of the freshly built collection when no workplace with a
    ''' station is set, refreshes the combobox, and restores position and size only when all four
    ''' strings are given. Returns True on success; on any error it reports it, clears the
    ''' workplace, hides the form and returns False.
    ''' </summary>
    Public Function Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "") As Boolean
        On Error GoTo Err_Function

        Dim blnVisnew As Boolean
        Dim lRetVal As Integer

        oForm.Show()

        If oForm.Visible Then blnVisnew = True

        If m_oWorkplace Is Nothing OrElse m_oWorkplace.oStation Is Nothing Then
            lInitWorkplaceCombobox()
            oCV_WPList.SetWorkplace(Nothing, 1)
        End If

        UpdateView()

        ' CInt on a non-numeric string raises an error, which jumps to Err_Function.
        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
            oForm.WindowState = Windows.Forms.FormWindowState.Normal
            oForm.Top = CInt(strtop)
            oForm.Left = CInt(strleft)
            oForm.Height = CInt(strheight)
            oForm.Width = CInt(strwidth)
        End If

        ' blnVisnew is set only when the form is visible after Show; the layout is then redone and
        ' stored widths reapplied.
        If blnVisnew Then
            oForm.LayoutWPList()

            lLoadListViewColumnWidth(Me.oForm, oForm.lvWPList)
        End If

        blnVisnew = False
        Return True

Err_Function:
        If Err.Number Then
            gReportError("CV_WorkplaceList::Show", Err.Number, Err.Description)
            m_oWorkplace = Nothing
            oForm.Visible = False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the workplace combobox and reselects the current workplace without refilling the
    ''' process list; does nothing while the form is hidden.
    ''' </summary>
    Friend Sub UpdateView()
        ' Static guard kept between calls and shared by all instances, so a call made while a
        ' rebuild runs returns at once.
        Static blnUpdateWorkplaceView As Boolean

        If Not Visible Then
            Exit Sub
        End If

        If Not blnUpdateWorkplaceView Then
            blnUpdateWorkplaceView = True
            oForm.lInitProductVariantAttrColums()

            m_lvWPList.BeginUpdate()
            m_lvWPList.Visible = False

            lInitWorkplaceCombobox()

            ' With no current workplace the combobox is filled but no entry is selected.
            If IsSomething(m_oWorkPlace) Then
                Dim lIndex As Integer
                lIndex = GetPosition()
                oForm.cmbWPList.SelectedIndex = lIndex
            End If

            m_lvWPList.Visible = True
            m_lvWPList.EndUpdate()
            blnUpdateWorkplaceView = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the combobox and m_collWorkPlace in the same nested loop over stations and their
    ''' workplaces, so combobox item i and the i-th entry of the collection are the same workplace;
    ''' each entry is added with a running number starting at 1.
    ''' </summary>
    Private Sub lInitWorkplaceCombobox()

        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim lCount As Integer

        With Me.oForm
            .cmbWPList.Items.Clear()

            m_collWorkPlace.RemoveAll()
            lCount = 1
            If oCDAta.oLine.collStations.Count > 0 Then
                For Each oStation In oCDAta.oLine.collStations
                    For Each oWorkplace In oStation.collWorkPlace
                        .cmbWPList.Items.Add(GetWPString(oWorkplace))
                        m_collWorkPlace.AddReference(oWorkplace, lCount, True)
                        lCount = lCount + 1
                    Next oWorkplace
                Next oStation
            End If

        End With

    End Sub

    ''' <summary>
    ''' Returns the zero-based position of m_oWorkplace in m_collWorkPlace, compared by sOID; when
    ''' no entry matches, the result equals the number of entries, and m_oWorkplace must not be
    ''' Nothing while the collection has entries.
    ''' </summary>
    Private Function GetPosition() As Integer

        Dim lPosition As Integer = 0

        For Each oWorkplace As CD_Workplace In m_collWorkPlace
            If oWorkplace.sOID = m_oWorkplace.sOID Then Exit For
            lPosition = lPosition + 1
        Next

        Return lPosition

    End Function

	''' <summary>
	''' Clears the screen objects together with the rows, so neither holds anything for the old
	''' workplace afterwards.
	''' </summary>
	Private Sub lRemoveAll()
        Dim i As Integer

        '-------------------------------------------------
		' Clear m_dictScreenObjects and ListView
        '-------------------------------------------------
		m_dictScreenObjects.Clear()

		With m_lvWPList
			' Removes items from the last index down, so each removal leaves the lower indices
			' still to visit unchanged.
			For i = .Items.Count - 1 To 0 Step -1
				If Not .Items.Count = 0 Then
					.Items.Remove(.Items.Item(i))
				End If
			Next i
		End With

	End Sub


    ''' <summary>
    ''' Applies stored widths per column, looked up by form name, list name and header text; columns
    ''' without a stored width keep their current width.
    ''' </summary>
    Private Sub lLoadListViewColumnWidth(ByVal oForm As System.Windows.Forms.Form, ByVal lvListView As System.Windows.Forms.ListView)
        ' Get Width saved Width, if not -1 is returned
        Dim lWidth As Integer = -1

        For Each col As System.Windows.Forms.ColumnHeader In LVListView.Columns
            lWidth = LoadColumnWidth(oForm.Name, lvListView.Name, col.Text)
            If Not lWidth = -1 Then
                lvListView.Columns(col.Index).Width = lWidth
            End If

        Next

    End Sub

	''' <summary>
	''' Registers the form name in formCollection when the view is created; the form itself is
	''' created later, on first access to oForm.
	''' </summary>
	Public Sub New()
		MyBase.New()
		formCollection.Add("frmWorkplaceList", Nothing, Nothing, Nothing)
	End Sub

	Public Sub ClearWorkplaceObject()
		m_oWorkplace = Nothing
	End Sub



    ''' <summary>
    ''' Refreshes only the header figures, and only while the form is visible, leaving the rows
    ''' untouched.
    ''' </summary>
    Friend Sub lUpdateInitHeader()
        If oForm.Visible Then
            lInitHeader()
        End If
    End Sub

    ''' <summary>
    ''' Writes process attribute values into columns whose Tag holds a C_AttributeConfig, looking
    ''' each value up by the config's internal name.
    ''' </summary>
    Private Sub lFillAdditionalAttributes(ByVal oProcess As CD_Process, ByVal olvWPList As System.Windows.Forms.ListViewItem)
        Dim lViewStartsIndex As Integer
        Dim lViewEndsIndex As Integer

        ' lFillproductVarriant has already added a cell for every column, so the attribute cells
        ' are written in place.
        lViewStartsIndex = 1
        lViewEndsIndex = m_lvWPList.Columns.Count - 1

        For i As Integer = lViewStartsIndex To lViewEndsIndex
            Dim oSubItem As New Windows.Forms.ListViewItem.ListViewSubItem()
            Dim oHeader As Windows.Forms.ColumnHeader = Me.oForm.lvWPList.Columns.Item(i)
            ' A lookup that raises ArgumentException leaves the cell empty, as does a process
            ' without attributes.
            If Not oHeader.Tag Is Nothing AndAlso TypeOf (oHeader.Tag) Is C_AttributeConfig Then
                Try
                    oSubItem.Name = DirectCast(oHeader.Tag, C_AttributeConfig).sIntern
                    If oProcess.collProcessAttributes.Count > 0 Then
                        oSubItem.Text = oProcess.collProcessAttributes.Item(oSubItem.Name).sValue
                    End If
                Catch ex As ArgumentException
                    ' do nothing just return no Entry
                End Try
            End If
            ' A row with fewer cells than columns gets the cell appended; otherwise only attribute
            ' columns are replaced, so fixed cells and product variant marks stay as they are.
            If i >= olvWPList.SubItems.Count Then
                olvWPList.SubItems.Add(oSubItem)
            ElseIf TypeOf (oHeader.Tag) Is C_AttributeConfig Then
                olvWPList.SubItems(i) = oSubItem
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Füllen der Spalte der Product Varriant, für welche eine Prozessener Graph Hat, worauf er assingned bzwo. not-assigned ist
    ''' </summary>
    Private Sub lFillproductVarriant(ByVal oProcess As CD_Process, ByVal lvItem As System.Windows.Forms.ListViewItem)
        ' Appends one cell for each column after those already filled, so every row ends with as
        ' many cells as the list has columns. A column tagged PV names a product variant, and its
        ' cell gets x when that variant's process graph holds a process with the same sOIDReal as
        ' this one.
        Dim lViewStartsIndex As Integer
        Dim lViewEndsIndex As Integer
        lViewStartsIndex = lvItem.SubItems.Count
        lViewEndsIndex = m_lvWPList.Columns.Count - 1

        For i As Integer = lViewStartsIndex To lViewEndsIndex

            Dim oSubItem As New Windows.Forms.ListViewItem.ListViewSubItem()
            Dim oHeader As Windows.Forms.ColumnHeader = m_lvWPList.Columns(i)

            Try
                oSubItem.Name = oHeader.Text

                If IsSomething(oHeader.Tag) AndAlso oHeader.Tag.ToString = "PV" Then
                    Dim oProductVariant As CD_ProductVariant
                    Dim oProcessOfProductVariant As CD_Process

                    For Each oProductVariant In oCDAta.colProductVariant
                        ' A header such as Base (Active) is cut back to Base before it is compared
                        ' with variant names.
                        If oSubItem.Name.Contains("(Active)") Then oSubItem.Name = oSubItem.Name.Remove(oSubItem.Name.IndexOf(" (Active)"))

                        If oProductVariant.sName = oSubItem.Name Then
                            For Each oProcessOfProductVariant In oProductVariant.collProcessGraph
                                If oProcessOfProductVariant.sOIDReal = oProcess.sOIDReal Then
                                    oSubItem.Text = "x"
                                End If
                            Next
                        End If
                    Next
                End If
            Catch ex As ArgumentException
                ' do nothing just return no Entry
            End Try
            ' The cell is added even when no mark was set or an ArgumentException was caught,
            ' which keeps cells aligned with their columns.
            lvItem.SubItems.Add(oSubItem)
        Next

    End Sub

End Class
