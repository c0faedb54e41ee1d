' Presents the active model's processes, or the standard process library, as rows of a list view
' and keeps a list of screen objects that maps each process OID to its row index. The form is
' created on demand through oForm. Show picks the initial pool by pressing a pool button, and
' UpdateView rebuilds everything: it clears the screen objects, regenerates the rows for the
' current pool mode, rebuilds the row map and reselects a row after moves. Each row-fill method
' reapplies the column order stored in the registry under the form's name, with column captions as
' value names. The status strip carries the sums of max process time, process time and max-car
' time for the listed rows.
Option Explicit On

Partial Friend Class CV_ProcessList
    Inherits CV_AbstractView

    Private Const E_VIEW As enumView = enumView.V_PROCESSLIST
    ''' <summary>
    ''' Created lazily by oForm and replaced whenever the user has closed (disposed) it.
    ''' </summary>
    Private internForm As frmProcessList
    Private m_MoveToDlg As dlgMoveProcessTo

    ''' <summary>
    ''' Sort state; Show resets it to no sort column (-1) and descending order on each call.
    ''' </summary>
    Private m_bSortOrderAsc As Boolean
    Private m_lSortColumn As Long

    ''' <summary>
    ''' Always returns a live form, building a new empty frmProcessList if none exists or the last
    ''' one was disposed; the new form has no rows until UpdateView runs.
    ''' </summary>
    Friend ReadOnly Property oForm() As frmProcessList
        Get
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmProcessList
            End If
            Return internForm
        End Get
    End Property

    ''' <summary>
    ''' Reading this goes through oForm, so after the form was closed it builds a fresh hidden form
    ''' and returns False; UpdateView relies on that to skip work.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Visible = oForm.Visible
        End Get
        Set(ByVal Value As Boolean)
            If Value = False Then
            End If
            oForm.Visible = Value
        End Set
    End Property

    Public Overrides ReadOnly Property eView() As enumView
        Get
            eView = E_VIEW
        End Get
    End Property

#Region "ListOfStandardProcess"
    ''' <summary>
    ''' Fills the list for the standard library mode, which UpdateView selects for
    ''' PPM_STANDARDLIBRARY. Rows come pre-sorted from the template library, and only rows for
    ''' CD_StandardProcess get a screen object.
    ''' </summary>
    Private Sub lCreateAllStandardProcesses(Optional ByVal bFromUpdateView As Boolean = False)
        Dim dSum As Double = 0
        Dim dSumMaxCarTime As Double
        Dim dSumMaxTime As Double

        Dim collStandardProcess As List(Of CD_ProcessData)
        Dim iZeile As Long = 0
        dSumMaxTime = 0
        dSumMaxCarTime = 0

        ' Clears all rows and resets captions first; the saved column order below is looked up by
        ' these captions.
        lCreateProcessListColumns()
        collStandardProcess = oTemplateLibrary.GetAllStandardProcessesSortedForListView

        ' Normally each row fill reapplies the saved column order, so an empty list would skip
        ' that step; this block applies the same order once.
        If collStandardProcess.Count = 0 Then
            Dim position As Integer = -1
            Dim sKey As String = oCApp.RegKey() & "\balancingwindows\" & oForm.Name & "\columnindex"
            Dim columnPositions As New List(Of Integer)
            For Each column As ColumnHeader In oForm.lvProcesses.Columns
                ' A result of -1 means no stored position for this caption, and the column keeps
                ' its current DisplayIndex.
                position = gGetKeyValue(sKey, column.Text, -2147483647, -1, False)
                If column.Index = 0 Then
                    If position = -1 Then
                        columnPositions.Add(column.DisplayIndex)
                    Else
                        columnPositions.Add(position)
                    End If
                Else
                    ' A column other than the first also keeps its current position when its
                    ' stored one was already taken by an earlier column. For example, if column 0
                    ' is stored at 2 and column 1 is also stored at 2, column 1 keeps its current
                    ' DisplayIndex.
                    If position = -1 Or columnPositions.Contains(position) Then
                        columnPositions.Add(column.DisplayIndex)
                    Else
                        columnPositions.Add(position)
                    End If
                End If
            Next

            For Each column As ColumnHeader In oForm.lvProcesses.Columns
                Try
                    ' If setting DisplayIndex throws, the column is moved to the last display
                    ' position instead of aborting the rebuild.
                    column.DisplayIndex = columnPositions(column.Index)
                Catch ex As Exception
                    column.DisplayIndex = oForm.lvProcesses.Columns.Count - 1
                End Try
            Next
        End If

        For Each oProcess As CD_ProcessData In collStandardProcess
            iZeile = iZeile + 1
            dSumMaxCarTime = dSumMaxCarTime + oProcess.dTime
            dSumMaxTime = dSumMaxTime + oProcess.dMaxTime

            ' The total count is passed so that every row number is zero-padded to the same width.
            lFillStandardProcessesListdata(oProcess, iZeile, collStandardProcess.Count)
            If TypeOf oProcess Is CD_StandardProcess Then
                Dim oScreenObject As New CV_ScreenObject
                ' The line is the index of the row just added, so the screen object points at this
                ' process's row.
                oScreenObject.SetData(Nothing, _
                oForm.lvProcesses.Items(oForm.lvProcesses.Items.Count - 1).Index, oProcess.sOID, _
                oProcess, enumView.V_PROCESSLIST, enumHint.H_NOTHING)
                m_dictScreenObjects.Add(oScreenObject)
            End If
        Next oProcess

        iZeile = iZeile + 1
        ' Items 0/1, 3/4 and 6/7 are caption/value pairs of the sum line; values use three
        ' decimals.
        oForm.statusStripSumLine.Items(0).Text = TT("Sum") & " " & TT("Max. Process time")
        oForm.statusStripSumLine.Items(1).Text = Format(dSumMaxTime, "0.000")
        oForm.statusStripSumLine.Items(3).Text = TT("Sum") & " " & TT("Process time")
        oForm.statusStripSumLine.Items(4).Text = Format(dSumMaxCarTime, "0.000")
        oForm.statusStripSumLine.Items(6).Text = TT("Sum") & " " & TT("Max Car Process time")
        oForm.statusStripSumLine.Items(7).Text = Format(dSum, "0.000")
        iZeile = iZeile + 1

        ' Rebuilds the row map from the final rows, which replaces the entries added in the loop
        ' above.
        ReorderScreenObjects()

        For Each aColumn As ColumnHeader In oForm.lvProcesses.Columns
            ' Skips the hidden OID column 0 and, without the ergonomics feature, the zero-width
            ' Ergo column 15. LoadListViewColumnWidth reloads every column itself, so any
            ' qualifying column triggers a full reload.
            If aColumn.Index <> 0 And IIf(oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS), True, aColumn.Index <> 15) Then
                LoadListViewColumnWidth()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends one row for a library entry. Column 0 holds the OID, then 16 cells follow, so
    ''' standard and non-standard rows have the same column count.
    ''' </summary>
    Private Sub lFillStandardProcessesListdata(ByRef oProcess As CD_ProcessData, ByVal lZeile As Long, ByVal count As Integer)
        Dim lItemWidth As Integer

        Dim lCount As Integer = lZeile
        Dim sZeile As String
        Dim dSumMaxTime As Double = 0

        Dim dSumMaxCarTime As Double

        dSumMaxCarTime = dSumMaxCarTime + oProcess.dTime

        dSumMaxTime = dSumMaxTime + oProcess.dMaxTime

        Dim lvItem As New ListViewItem(oProcess.sOID)

        lItemWidth = 0
        ' Counts the decimal digits of the row number, e.g. 7 gives 1.
        While (lCount > 0)
            lCount = lCount \ 10
            lItemWidth = (lItemWidth + 1)
        End While

        Dim index As Integer = 0
        ' Adds one leading zero for each digit the total count has beyond that. For row 7 of 123
        ' rows, the count has 3 digits, so two zeros give "007" and text sorting keeps numeric
        ' order.
        While (count > 0)
            count = count \ 10
            index = index + 1
            If index > lItemWidth Then
                sZeile = sZeile + "0"
            End If
        End While

        sZeile = sZeile + lZeile.ToString
        lvItem.SubItems.Add(sZeile)
        ' Station - Workplace stays empty because library entries are not placed at a workplace.
        lvItem.SubItems.Add("")
        lvItem.SubItems.Add(oProcess.sNR)
        lvItem.SubItems.Add(oProcess.sName)
        If TypeOf oProcess Is CD_StandardProcess Then
            lvItem.SubItems.Add(IIf(oProcess.bAuto, TT("Auto"), TT("Manual")))
            ' Percent values are stored as 0-100, so 75 becomes 0.75 and is shown as "75%".
            lvItem.SubItems.Add(Format(oProcess.dValueAdding / 100, "0%"))
            lvItem.SubItems.Add(IIf(oProcess.bMaxCar, "x", ""))
            lvItem.SubItems.Add(Format(oProcess.dMaxTime, "0.000"))
            lvItem.SubItems.Add(Format(oProcess.dCodeweight / 100, "0%"))
            lvItem.SubItems.Add(Format(oProcess.dTime, "0.000"))
            lvItem.SubItems.Add(oProcess.oWorkArea.GetName(False))
            ' Shows the station range as "from - to", e.g. "3 - 5", only when the start station is
            ' above zero.
            lvItem.SubItems.Add(IIf(oProcess.lStatFrom > 0, oProcess.lStatFrom & " - " & oProcess.lStatTo, ""))
            ' Part and tool counts are not shown for library entries.
            lvItem.SubItems.Add("")
            lvItem.SubItems.Add("")
            If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
                lvItem.SubItems.Add(oProcess.GetErgoString)
            Else
                lvItem.SubItems.Add("")
            End If
            lvItem.SubItems.Add(oCDAta.GetActiveModel.sName)
        Else
            ' Entries that are not CD_StandardProcess show grey with 12 blank cells, the same
            ' number of cells the branch above adds.
            lvItem.BackColor = System.Drawing.Color.LightGray
            For index2 As Integer = 1 To 12
                lvItem.SubItems.Add("")
            Next
        End If

        ' Reapplies the stored column order before each row is added, using the same rules as the
        ' empty-list case in lCreateAllStandardProcesses.
        Dim lColumnNumber As Integer = -1
        Dim sKey As String = oCApp.RegKey() & "\balancingwindows\" & oForm.Name & "\columnindex"
        Dim columnPositions As New List(Of Integer)

        For Each column As ColumnHeader In oForm.lvProcesses.Columns
            lColumnNumber = gGetKeyValue(sKey, column.Text, -2147483647, -1, False)
            If column.Index = 0 Then
                If lColumnNumber = -1 Then
                    columnPositions.Add(column.DisplayIndex)
                Else
                    columnPositions.Add(lColumnNumber)
                End If
            Else
                If lColumnNumber = -1 Or columnPositions.Contains(lColumnNumber) Then
                    columnPositions.Add(column.DisplayIndex)
                Else
                    columnPositions.Add(lColumnNumber)
                End If
            End If
        Next

        For Each column As ColumnHeader In oForm.lvProcesses.Columns
            Try
                column.DisplayIndex = columnPositions(column.Index)
            Catch ex As Exception
                column.DisplayIndex = oForm.lvProcesses.Columns.Count - 1
            End Try
        Next

        oForm.lvProcesses.Items.Add(lvItem)
    End Sub
#End Region

    ''' <summary>
    ''' Fills the list for the balanced, unbalanced or all-process pools of the active model. It
    ''' sums the displayed times and sets the max-car sum either per workplace (balanced) or through
    ''' GetMaxCarTime.
    ''' </summary>
    Private Sub lCreateAll(Optional ByVal bFromUpdateView As Boolean = False)
        Dim oProcessColl As CD_ProcessColl
        Dim oWorkplaceColl As New CD_WorkplaceColl
        Dim iZeile As Long = 0
        Dim dSumMaxTime As Double
        Dim dSumMaxCarTime As Double
        Dim dSumMaxCar As Double = 0

        dSumMaxTime = 0
        dSumMaxCarTime = 0

        lCreateProcessListColumns()
        ' Any mode other than balanced or unbalanced lists the model's whole process graph.
        Select Case oForm.eProcessPoolMode
            Case enumProcessPoolMode.PPM_BALANCED
                oProcessColl = oCDAta.GetActiveModel.GetBalancedProcesses
            Case enumProcessPoolMode.PPM_UNBALANCED
                oProcessColl = oCDAta.GetActiveModel.GetUnbalancedProcesses
                ' With no unbalanced processes no row fill runs, so the saved column order is
                ' applied here instead.
                If oProcessColl.Count = 0 Then
                    Dim position As Integer = -1
                    Dim sKey As String = oCApp.RegKey() & "\balancingwindows\" & oForm.Name & "\columnindex"
                    Dim columnPositions As New List(Of Integer)
                    For Each column As ColumnHeader In oForm.lvProcesses.Columns
                        position = gGetKeyValue(sKey, column.Text, -2147483647, -1, False)
                        If column.Index = 0 Then
                            If position = -1 Then
                                columnPositions.Add(column.DisplayIndex)
                            Else
                                columnPositions.Add(position)
                            End If
                        Else
                            If position = -1 Or columnPositions.Contains(position) Then
                                columnPositions.Add(column.DisplayIndex)
                            Else
                                columnPositions.Add(position)
                            End If
                        End If
                    Next

                    For Each column As ColumnHeader In oForm.lvProcesses.Columns
                        Try
                            column.DisplayIndex = columnPositions(column.Index)
                        Catch ex As Exception
                            column.DisplayIndex = oForm.lvProcesses.Columns.Count - 1
                        End Try
                    Next
                End If
            Case Else ' enumProcessPoolMode.PPM_ALL
                oProcessColl = oCDAta.GetActiveModel.collProcessGraph
        End Select

        For Each oActiveProcess As CD_Process In oProcessColl
            ' Standard processes are listed only when the global setting to show them is on.
            ' Skipped processes don't advance the row number, but the padding width still follows
            ' the full collection count.
            If Not oActiveProcess.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then
                iZeile = (iZeile + 1)
                dSumMaxCarTime = dSumMaxCarTime + oActiveProcess.dTime
                dSumMaxTime = dSumMaxTime + oActiveProcess.dMaxTime

                If oForm.eProcessPoolMode = enumProcessPoolMode.PPM_ALL Then
                ElseIf oForm.eProcessPoolMode = enumProcessPoolMode.PPM_BALANCED Then
                    Dim oWorkplace As CD_Workplace
                    Dim oRelPwlist As CD_RelPWList
                    ' Each workplace counts once: the first process seen for a workplace adds that
                    ' workplace's net max-car time from its active relation list, and later
                    ' processes at the same workplace add nothing.
                    If Not oWorkplaceColl.IsItem(oActiveProcess.oWorkplace.sOID()) Then
                        Dim iKey As Integer
                        iKey = -1
                        oWorkplace = oActiveProcess.oWorkplace
                        oWorkplaceColl.AddReference(oWorkplace, iKey, False)

                        oRelPwlist = oActiveProcess.oWorkplace.GetActiveRelWPList
                        dSumMaxCar = dSumMaxCar + oRelPwlist.GetNetTime(enumTimeSumType.TST_MAXCAR, False)
                    End If
                ElseIf oForm.eProcessPoolMode = enumProcessPoolMode.PPM_UNBALANCED Then
                End If
                lFillProcListdata(oActiveProcess, iZeile, oProcessColl.Count)
                ' Only balanced processes get a screen object here; ReorderScreenObjects later
                ' rebuilds the full row map anyway.
                If oActiveProcess.IsBalanced Then
                    Dim oScreenObject As New CV_ScreenObject
                    oScreenObject.SetData(Nothing, _
                    oForm.lvProcesses.Items(oForm.lvProcesses.Items.Count - 1).Index, oActiveProcess.sOID, _
                    oActiveProcess, enumView.V_PROCESSLIST, enumHint.H_NOTHING)
                    m_dictScreenObjects.Add(oScreenObject)
                End If
            End If
        Next oActiveProcess

        ' Outside the balanced pool the max-car sum comes from GetMaxCarTime, which counts each
        ' group of alternative processes only once.
        If Not oForm.eProcessPoolMode = enumProcessPoolMode.PPM_BALANCED Then
            dSumMaxCar = GetMaxCarTime(enumTimeSumType.TST_MAXCAR, False)
        End If

        oForm.statusStripSumLine.Items(0).Text = TT("Sum") & " " & TT("Max. Process time")
        oForm.statusStripSumLine.Items(1).Text = Format(dSumMaxTime, "0.000")
        oForm.statusStripSumLine.Items(3).Text = TT("Sum") & " " & TT("Process time")
        oForm.statusStripSumLine.Items(4).Text = Format(dSumMaxCarTime, "0.000")
        oForm.statusStripSumLine.Items(6).Text = TT("Sum") & " " & TT("Max Car Process time")
        oForm.statusStripSumLine.Items(7).Text = Format(dSumMaxCar, "0.000")
        iZeile = (iZeile + 1)

        ReorderScreenObjects()

        For Each aColumn As ColumnHeader In oForm.lvProcesses.Columns
            If aColumn.Index <> 0 And IIf(oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS), True, aColumn.Index <> 15) Then
                LoadListViewColumnWidth()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends one row for a model process. It fills the 16 fixed cells, then one cell per
    ''' remaining column for product variants, then overwrites attribute columns. This order matters
    ''' because lFillproductVarriant starts at the first column that has no cell yet.
    ''' </summary>
    Private Sub lFillProcListdata(ByRef oProcess As CD_Process, ByVal lZeile As Long, ByVal count As Integer)
        Dim lItemWidth As Integer

        Dim icount As Integer = lZeile
        Dim sZeile As String
        Dim dSumMaxTime As Double = 0
        Dim dSumMaxCarTime As Double

        dSumMaxCarTime = dSumMaxCarTime + oProcess.dTime
        dSumMaxTime = dSumMaxTime + oProcess.dMaxTime

        Dim lvItem As New ListViewItem(oProcess.sOID)

        lItemWidth = 0
        While (icount > 0)
            icount = icount \ 10
            lItemWidth = lItemWidth + 1
        End While

        Dim index As Integer = 0
        ' Same zero-padding as for library rows: the number of leading zeros is the count's digits
        ' minus the row number's digits.
        While (count > 0)
            count = count \ 10
            index = index + 1
            If index > lItemWidth Then
                sZeile = sZeile + "0"
            End If
        End While

        sZeile = sZeile + lZeile.ToString
        lvItem.SubItems.Add(sZeile)

        If oProcess.IsBalanced Then
            ' Balanced processes show their station name and the workplace's work area name,
            ' joined by " - ".
            lvItem.SubItems.Add(oProcess.oWorkplace.oStation.sName & " - " & oProcess.oWorkplace.oWorkArea.GetName(False))
        Else
            lvItem.SubItems.Add("")
        End If

        lvItem.SubItems.Add(oProcess.sNR)
        lvItem.SubItems.Add(oProcess.sName)

        lvItem.SubItems.Add(IIf(oProcess.bAuto, TT("Auto"), TT("Manual")))
        lvItem.SubItems.Add(Format(oProcess.dValueAdding / 100, "0%"))
        lvItem.SubItems.Add(IIf(oProcess.bMaxCar, "x", ""))
        lvItem.SubItems.Add(Format(oProcess.dMaxTime, "0.000"))
        lvItem.SubItems.Add(Format(oProcess.dCodeweight / 100, "0%"))
        lvItem.SubItems.Add(Format(oProcess.dTime, "0.000"))
        lvItem.SubItems.Add(oProcess.oWorkArea.GetName(False))
        lvItem.SubItems.Add(IIf(oProcess.lStatFrom > 0, oProcess.lStatFrom & " - " & oProcess.lStatTo, ""))

        ' Part and tool counts are shown only when greater than zero; otherwise the cell is blank.
        lvItem.SubItems.Add(IIf(oProcess.oContainerBunch.collMaterialRelation.Count > 0, oProcess.oContainerBunch.collMaterialRelation.Count, ""))
        lvItem.SubItems.Add(IIf(oProcess.dictTools.Count > 0, oProcess.dictTools.Count, ""))

        If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
            lvItem.SubItems.Add(oProcess.GetErgoString)
        Else
            lvItem.SubItems.Add("")
        End If
        lvItem.SubItems.Add(oCDAta.GetActiveModel.sName)
        ' With the 16 fixed cells plus the OID text, the row has 17 entries before this call.
        ' Every column after that is a product variant or attribute column.
        lFillproductVarriant(oProcess, lvItem)
        lFillAdditionalAttributes(oProcess, lvItem)


        ' Reapplies the stored column order before adding the row, with the same rules as in
        ' lCreateAllStandardProcesses.
        Dim lColumnNumber As Integer = -1
        Dim sKey As String = oCApp.RegKey() & "\balancingwindows\" & oForm.Name & "\columnindex"
        Dim columnPositions As New List(Of Integer)

        For Each column As ColumnHeader In oForm.lvProcesses.Columns
            lColumnNumber = gGetKeyValue(sKey, column.Text, -2147483647, -1, False)
            If column.Index = 0 Then
                If lColumnNumber = -1 Then
                    columnPositions.Add(column.DisplayIndex)
                Else
                    columnPositions.Add(lColumnNumber)
                End If
            Else
                If lColumnNumber = -1 Or columnPositions.Contains(lColumnNumber) Then
                    columnPositions.Add(column.DisplayIndex)
                Else
                    columnPositions.Add(lColumnNumber)
                End If
            End If
        Next

        For Each column As ColumnHeader In oForm.lvProcesses.Columns
            Try
                column.DisplayIndex = columnPositions(column.Index)
            Catch ex As Exception
                column.DisplayIndex = oForm.lvProcesses.Columns.Count - 1
            End Try
        Next
        oForm.lvProcesses.Items.Add(lvItem)
    End Sub

    ''' <summary>
    ''' When the feature for user-defined attributes is on, fills each column tagged with a
    ''' C_AttributeConfig with the process attribute named by its sIntern.
    ''' </summary>
    Private Sub lFillAdditionalAttributes(ByVal oProcess As CD_Process, ByVal lvItem As ListViewItem)
        Dim key As ListViewItem.ListViewSubItem
        Dim iColumn As Integer

        If oFeature.IsFeatureSet(enumFeature.F_SHOW_USER_DEFINED_PROC_ATTRIBUTES_IN_PROCESSLIST) Then
            For iColumn = 1 To oForm.lvProcesses.Columns.Count - 1
                key = New ListViewItem.ListViewSubItem
                Dim col As ColumnHeader = oForm.lvProcesses.Columns(iColumn)

                If Not col.Tag Is Nothing AndAlso TypeOf col.Tag Is C_AttributeConfig Then
                    Try
                        key.Name = (DirectCast(col.Tag, C_AttributeConfig)).sIntern
                        If oProcess.collProcessAttributes.Count > 0 Then
                            ' An ArgumentException from the lookup is caught, so a process without
                            ' that attribute gets an empty cell.
                            key.Text = oProcess.collProcessAttributes.Item(key.Name).sValue
                        End If
                    Catch ae As ArgumentException
                    End Try
                End If
                ' Columns beyond the row's current cells get a new cell even when untagged, to
                ' keep cells aligned with columns. Existing cells are replaced only in tagged
                ' columns. After lFillproductVarriant every column already has a cell, so only
                ' replacement happens then.
                If iColumn >= lvItem.SubItems.Count Then
                    lvItem.SubItems.Add(key)
                ElseIf Not col.Tag Is Nothing AndAlso TypeOf col.Tag Is C_AttributeConfig Then
                    lvItem.SubItems(iColumn) = key
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one cell for each column that has no cell yet. For columns tagged "PV", the cell shows
    ''' "x" when the variant named by the caption contains the process.
    ''' </summary>
    Private Sub lFillproductVarriant(ByVal oProcess As CD_Process, ByVal lvItem As ListViewItem)
        Dim key As ListViewItem.ListViewSubItem
        Dim iColumn As Integer

        For iColumn = lvItem.SubItems.Count To oForm.lvProcesses.Columns.Count - 1
            key = New ListViewItem.ListViewSubItem
            Dim col As ColumnHeader = oForm.lvProcesses.Columns(iColumn)
            Try
                key.Name = col.Text
                If IsSomething(col.Tag) Then
                    If col.Tag.ToString = "PV" Then
                        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                            ' The active variant's caption carries a " (Active)" suffix that is
                            ' stripped before comparing names. If "(Active)" appears without the
                            ' leading space, IndexOf gives -1 and Remove throws an
                            ' ArgumentOutOfRangeException, which the ArgumentException catch
                            ' handles, leaving the cell empty.
                            If key.Name.Contains("(Active)") Then
                                key.Name = key.Name.Remove(key.Name.IndexOf(" (Active)"))
                            End If
                            If oProductVariant.sName = key.Name Then
                                For Each aProcess As CD_Process In oProductVariant.collProcessGraph
                                    ' Matching uses sOIDReal, so a process counts as part of a
                                    ' variant when the variant's graph holds a process with the
                                    ' same real OID.
                                    If aProcess.sOIDReal = oProcess.sOIDReal Then
                                        key.Text = "x"
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Catch ae As ArgumentException
            End Try
            ' The cell is added even after an exception, so each column keeps exactly one cell.
            lvItem.SubItems.Add(key)
        Next

    End Sub

    ''' <summary>
    ''' Callers must pass a row index within the list; SetSelectedNode checks this before calling.
    ''' </summary>
    Private Sub lScrollNode(ByVal lRow As Integer)
        oForm.lvProcesses.SelectedItems.Clear()
        If Not oForm.lvProcesses.Items.Count <= 0 Then
            ' After a process move or drag-and-drop the row is only scrolled into view, not
            ' selected, and the moved flag is reset so the next call selects normally.
            If oCAddFlowView.IsProcessMoved Or oGlobalSettings.bIsDragDrop Then
                oForm.lvProcesses.Items(lRow).Selected = False
                oCAddFlowView.IsProcessMoved = False
            Else
                oForm.lvProcesses.Items(lRow).Selected = True
            End If
            oForm.lvProcesses.EnsureVisible(lRow)
        End If
    End Sub

    ''' <summary>
    ''' Returns the row now showing the given screen object's process, or -1 when the list is
    ''' hidden, the process has no row, or the row lies beyond the list.
    ''' </summary>
    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Integer
        Dim lNewNode As Long
        lNewNode = -1

        If Not oForm.Visible Then
            Return -1
        End If

        ' A screen object from another view carries that view's line, so this view's own entry is
        ' looked up by a key built from the OID, this view and H_NOTHING.
        If Not oScreenObject.eView = enumView.V_PROCESSLIST Then
            Dim tmp As CV_ScreenObject = CType(Me.m_dictScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_PROCESSLIST, enumHint.H_NOTHING)), CV_ScreenObject)
            If IsSomething(tmp) Then
                lNewNode = tmp.lLine
            End If
        Else
            lNewNode = oScreenObject.lLine
        End If

        ' A stale line at or past the row count is reported as error 8888 and treated as not
        ' found.
        If lNewNode >= oForm.lvProcesses.Items.Count Then
            gReportError("CVorgangslisteDarstellung::SetSelectedNode", 8888, gFPrint(TT("Process %1 not found in list!"), oScreenObject.oDataObject.sOID), False, 16, "")
            lNewNode = -1
        End If

        If lNewNode = -1 Then
            Return -1
        End If
        Me.lScrollNode(CInt(lNewNode))
        Return CInt(lNewNode)
    End Function

    ''' <summary>
    ''' Shows the form, chooses the initial pool and restores column widths. The window position and
    ''' size are applied only when all four strings are given, and each must convert with CInt.
    ''' </summary>
    Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")


        If oGlobalSettings.bShowStandardProcesses Then
            oForm.cmdShowStandardProcesses.Visible = True
        Else
            oForm.cmdShowStandardProcesses.Visible = False
        End If
        oForm.Show()
        m_lSortColumn = -1
        m_bSortOrderAsc = False

        Dim CO As CD_ProcessColl
        CO = oCDAta.GetActiveModel.GetUnbalancedProcesses
        ' Opens on the unbalanced pool when unbalanced processes exist, otherwise on all
        ' processes, by pressing the matching form button.
        If CO.Count > 0 Then
            oForm.cmdShowUnbalancedProcesses.PerformClick()
        Else
            oForm.cmdShowAllProcesses.PerformClick()
        End If
        LoadListViewColumnWidth()

        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
            oForm.WindowState = FormWindowState.Normal
            oForm.Top = CInt(strtop)
            oForm.Left = CInt(strleft)
            oForm.Height = CInt(strheight)
            oForm.Width = CInt(strwidth)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole list for the current pool mode and, after a process move or
    ''' drag-and-drop, scrolls back to the row that was under the recorded mouse position. Errors
    ''' are reported, not thrown.
    ''' </summary>
    Friend Sub UpdateView()
        Dim lRow As Long
        If Not Me.Visible Then
            Exit Sub
        End If
        Try


            ' Product variant columns are rebuilt before any row, because each row fill adds one
            ' cell per column that exists at that time.
            oForm.lInitProductVariantAttrColums()

            oForm.lvProcesses.BeginUpdate()
            ' Captured before the rebuild clears the rows; the detached item still holds its OID
            ' text, which is used to find its new row.
            Dim oSelectedItem As ListViewItem = oForm.lvProcesses.GetItemAt(oForm.m_x, oForm.m_y)
            Me.lRemoveAll()

            Select Case oForm.eProcessPoolMode
                Case enumProcessPoolMode.PPM_STANDARDLIBRARY
                    Me.lCreateAllStandardProcesses(True)
                Case Else
                    Me.lCreateAll(True)
            End Select
            'Scroll
            If IsSomething(oSelectedItem) Then
                Dim oScreenObject As CV_ScreenObject = modMain.oCV_ProcList.ScreenObjects.ItemByOID(oSelectedItem.Text)
                If IsSomething(oScreenObject) Then
                    ' If the item is not found again, lRow stays 0 and the scroll targets the
                    ' first row.
                    lRow = oScreenObject.lLine
                End If
            End If

            SetTitle()

            If oCAddFlowView.IsProcessMoved Or oGlobalSettings.bIsDragDrop Then
                Me.lScrollNode(CInt(lRow))
            End If

        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        Finally
            ' EndUpdate runs even after an error, so the list view always leaves the batched
            ' update state begun above.
            oForm.lvProcesses.EndUpdate()
            oForm.lvProcesses.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' The standard library title stands alone; the other pool titles are prefixed with the active
    ''' model's name and " - ".
    ''' </summary>
    Private Sub SetTitle()
        Dim strText As String = ""
        Dim bStandardProcessList As Boolean = False

        Select Case oForm.eProcessPoolMode
            Case enumProcessPoolMode.PPM_BALANCED
                strText = TT("Process List (Balanced Processes)")
            Case enumProcessPoolMode.PPM_UNBALANCED
                strText = TT("Process List (Unbalanced Processes)")
            Case enumProcessPoolMode.PPM_ALL
                strText = TT("Process List (All Processes)")
            Case enumProcessPoolMode.PPM_STANDARDLIBRARY
                strText = TT("Process List (Standard Processes)")
                bStandardProcessList = True
        End Select

        If bStandardProcessList Then
            oForm.Text = strText
        Else
            Dim oProductVariant As CD_ProductVariant = oCDAta.GetActiveModel
            Dim strName As String = oProductVariant.sName
            oForm.Text = strName & " - " & strText
        End If
    End Sub

    ''' <summary>
    ''' Only the row map is cleared here; rows are cleared by lCreateProcessListColumns during the
    ''' rebuild.
    ''' </summary>
    Private Sub lRemoveAll()
        m_dictScreenObjects.Clear()

    End Sub

    Public Sub New()
        formCollection.Add("frmProcessList")
    End Sub

    ''' <summary>
    ''' Discards all screen objects and builds one per row whose OID text resolves to a process, so
    ''' every line equals the row's current index. Rows with empty text or an unknown OID get no
    ''' entry.
    ''' </summary>
    Public Sub ReorderScreenObjects()
        Try
            m_dictScreenObjects.Clear()
            For Each curitem As ListViewItem In oForm.lvProcesses.Items
                If Not String.IsNullOrEmpty(curitem.Text) Then
                    Dim curscreenobj As New CV_ScreenObject
                    Dim curProcess As CD_Process = oCViewController.GetObjectFromOID(curitem.Text)
                    If IsSomething(curProcess) Then
                        curscreenobj.SetData(Nothing, curitem.Index, curProcess.sOID, _
                            curProcess, enumView.V_PROCESSLIST, enumHint.H_NOTHING)
                        m_dictScreenObjects.Add(curscreenobj)
                    End If
                End If
            Next
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Clears all rows and sets captions for columns 1 to 16; column 0 keeps its caption and holds
    ''' the OID. Captions also serve as registry value names for stored positions and widths, so
    ''' they must be set before those lookups.
    ''' </summary>
    Private Sub lCreateProcessListColumns()
        oForm.lvProcesses.Items.Clear()

        oForm.lvProcesses.Columns(1).Text = TT("No.")
        oForm.lvProcesses.Columns(2).Text = TT("Station - Workplace")
        oForm.lvProcesses.Columns(3).Text = TT("Proc.No.")
        oForm.lvProcesses.Columns(4).Text = TT("Process Description")
        oForm.lvProcesses.Columns(5).Text = TT("Type")
        oForm.lvProcesses.Columns(6).Text = TT("VA")
        oForm.lvProcesses.Columns(7).Text = TT("Max car")
        oForm.lvProcesses.Columns(8).Text = TT("Max. Process time")
        oForm.lvProcesses.Columns(9).Text = TT("Option weight")
        oForm.lvProcesses.Columns(10).Text = TT("Process time")
        oForm.lvProcesses.Columns(11).Text = TT("Area")
        oForm.lvProcesses.Columns(12).Text = TT("Station Link")
        oForm.lvProcesses.Columns(13).Text = TT("No. parts")
        oForm.lvProcesses.Columns(14).Text = TT("No. tools")

        oForm.lvProcesses.Columns(15).Text = TT("Ergo")
        ' Without the ergonomics feature the Ergo column is hidden by giving it zero width.
        If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
            oForm.lvProcesses.Columns(15).Width = 50
        Else
            oForm.lvProcesses.Columns(15).Width = 0
        End If
        oForm.lvProcesses.Columns(16).Text = TT("Product variant")
    End Sub

    ''' <summary>
    ''' The selected rows are handed on as they are; the other view handles the move.
    ''' </summary>
    Public Sub ShowMoveToDlg()
        oCAddFlowView.ShowMoveToDlg(oForm.lvProcesses.SelectedItems)
    End Sub

    ''' <summary>
    ''' Applies the stored width for each caption, and -1 keeps the current width. Column 0 is then
    ''' forced to zero width so the OID column stays hidden whatever was stored.
    ''' </summary>
    Private Sub LoadListViewColumnWidth()
        Dim lColumWidth As Integer = -1
        For Each column As ColumnHeader In oForm.lvProcesses.Columns
            lColumWidth = LoadColumnWidth(oForm.Name, oForm.lvProcesses.Name, column.Text)
            If lColumWidth <> -1 Then
                oForm.lvProcesses.Columns(column.Index).Width = lColumWidth
            End If
        Next

        oForm.lvProcesses.Columns(0).Width = 0
    End Sub

    Public Sub DeleteStandardProcessFromUnbalancedList(ByVal sOID As String)
        ' Flat style on the unbalanced button is read as the sign that the unbalanced pool is
        ' showing; in other modes nothing is removed.
        If oForm.cmdShowUnbalancedProcesses.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            For Each lItem As ListViewItem In oForm.lvProcesses.Items
                If lItem.Text = sOID Then
                    lItem.Remove()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sums the max process time of max-car processes in the all or unbalanced pool, rounded to
    ''' five decimals. With bValueAdding each time is scaled by its value-adding share, e.g. 4.0 at
    ''' 50 gives 2.0. Only TST_MAXCAR is summed; any other type adds nothing.
    ''' </summary>
    Public Function GetMaxCarTime(Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED, Optional ByRef bValueAdding As Boolean = False) As Double
        Dim collProcesses As CD_ProcessColl
        Dim collActualWPs As New CD_ProcessColl
        Dim dSum As Double = 0
        Dim dProcessTime As Double

        If oForm.eProcessPoolMode = enumProcessPoolMode.PPM_ALL Then
            collProcesses = oCDAta.GetActiveModel.collProcessGraph
        ElseIf oForm.eProcessPoolMode = enumProcessPoolMode.PPM_UNBALANCED Then
            collProcesses = oCDAta.GetActiveModel.GetUnbalancedProcesses
        End If

        For Each oProcess As CD_Process In collProcesses
            dProcessTime = IIf(bValueAdding, oProcess.dValueAdding / 100, 1)
            Select Case eTimeSumType
                Case enumTimeSumType.TST_MAXCAR
                    If oProcess.bMaxCar Then
                        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                            ' A process with alternatives is counted once per group, using the
                            ' largest scaled max time among the process and its max-car
                            ' alternatives. For example, A at 4.0 with max-car alternative B at
                            ' 6.0 and non-max-car C at 9.0 adds 6.0.
                            If oProcess.GetAlternativeProc(Nothing).Count > 0 Then
                                'Prozess ist ein Mehrfachprozess.
                                If collActualWPs.IsItem(oProcess.sOID) Then
                                    'oProcess soll als nächstes bearbeitet werden, ist jedoch bereits bearbeitet worden.
                                Else
                                    Dim oMaxCarProcess As CD_Process
                                    oMaxCarProcess = oProcess
                                    'Initialisierungswert für MaxCar Prozess setzen
                                    dSum = oProcess.dMaxTime * dProcessTime

                                    For Each oItem As CD_Process In oProcess.GetAlternativeProc(Nothing)
                                        If oForm.eProcessPoolMode = enumProcessPoolMode.PPM_ALL Then
                                            If oItem.bMaxCar And dSum < (oItem.dMaxTime * dProcessTime) Then
                                                dSum = (oItem.dMaxTime * dProcessTime)
                                                oMaxCarProcess = oItem
                                            End If
                                        ElseIf oForm.eProcessPoolMode = enumProcessPoolMode.PPM_UNBALANCED Then
                                            ' In the unbalanced pool, balanced alternatives are
                                            ' not considered for the maximum.
                                            If Not oItem.IsBalanced Then
                                                If oItem.bMaxCar And dSum < (oItem.dMaxTime * dProcessTime) Then
                                                    dSum = (oItem.dMaxTime * dProcessTime)
                                                    oMaxCarProcess = oItem
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' Records the considered alternatives so that, when the loop
                                    ' reaches them, their group is not counted a second time.
                                    For Each oItem As CD_Process In oProcess.GetAlternativeProc(Nothing)
                                        If oForm.eProcessPoolMode = enumProcessPoolMode.PPM_ALL Then
                                            If Not collActualWPs.IsItem(oItem.sOID) Then
                                                collActualWPs.AddReference(oItem, -1, False)
                                            End If
                                        ElseIf oForm.eProcessPoolMode = enumProcessPoolMode.PPM_UNBALANCED Then
                                            If Not oItem.IsBalanced Then
                                                If Not collActualWPs.IsItem(oItem.sOID) Then
                                                    collActualWPs.AddReference(oItem, -1, False)
                                                End If
                                            End If
                                        End If
                                    Next

                                    GetMaxCarTime = GetMaxCarTime + dSum
                                End If
                            Else
                                GetMaxCarTime = GetMaxCarTime + oProcess.dMaxTime * dProcessTime
                            End If
                        Else
                            GetMaxCarTime = GetMaxCarTime + oProcess.dMaxTime * dProcessTime
                        End If
                    End If 'bMaxCar
                Case Else
                    Call gDebugStop("this case should never happen!")
            End Select
        Next oProcess

        ' The function name serves as the running total, which starts at 0.
        Return Math.Round(GetMaxCarTime, 5)

    End Function

End Class
