' Builds and maintains the balancing list, a list view that groups each station's workplaces into
' blocks: a bold header row, one row per shown active process, a sum row, an optional worker
' utilization row and a blank separator. UpdateView wraps lUpdateView, which saves the scroll
' position, clears the rows and the screen-object dictionary together, rebuilds both, refills the
' station combo and restores the scroll position. Each process row registers a CV_ScreenObject
' holding its row index, which SetSelectedNode uses to map a selection from any view onto a row.
' Show opens the form, titles the columns, fills the list and then applies the saved column widths
' and window bounds.
Option Explicit On

Imports System
Imports System.Resources

Friend Class CV_ListBalancing : Inherits CV_AbstractView

    'Parent of this class
    'In this class are no childs

#Region "Member"

    ''' <summary>
    ''' View identifier returned by eView. It is also used to build the screen-object keys that
    ''' SetSelectedNode looks up.
    ''' </summary>
    Private Const E_VIEW As enumView = enumView.V_BALANCINGLIST
    Private m_MoveToDlg As dlgMoveProcessTo = dlgMoveProcessTo
    ''' <summary>
    ''' Index of the first visible row. lGetTopRow saves it before the list is cleared, and
    ''' lSetTopRow restores it after a rebuild or a failed update.
    ''' </summary>
    Private m_TopRow As Integer

    ''' <summary>
    ''' Number of fixed data columns after column 0. It is also the index of the last fixed column,
    ''' so variant and attribute columns start at index 12.
    ''' </summary>
    Private Const m_NoOfColumns As Integer = 11

    ''' <summary>
    ''' Backing field for oForm. Use oForm instead, because it recreates the form when it has been
    ''' disposed.
    ''' </summary>
    Private internForm As frmBalancingList

#End Region


#Region "Constructors"

    ''' <summary>
    ''' Registers the form name in the application's form collection. The form itself is only
    ''' created on first access to oForm.
    ''' </summary>
    Public Sub New()

        modMain.formCollection.Add("frmBalancingList")

    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' Lazily creates the form and replaces it after it is disposed, for example once the user
    ''' closes it. Callers get a live form and never Nothing.
    ''' </summary>
    Friend ReadOnly Property oForm() As frmBalancingList
        Get
            'If Form doesnt exist
            If ((internForm Is Nothing) OrElse internForm.IsDisposed) Then
                'Initialize form
                internForm = New frmBalancingList()
            End If
            Return internForm
        End Get
    End Property

    Friend Property Visible() As Boolean
        Get
            Return Me.oForm.Visible
        End Get
        Set(ByVal Value As Boolean)

            ' Hiding the form drops all rows and their screen objects, so SetSelectedNode cannot
            ' map a node to a row while the list is hidden.
            If Not Value Then
                lRemoveAll()
            End If

            Me.oForm.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Shortcut to the form's list view. Reading it creates the form if none exists yet.
    ''' </summary>
    Public ReadOnly Property lvWPList() As ListView
        Get
            Return oForm.lvWPList
        End Get
    End Property

    Public Overrides ReadOnly Property eView() As enumView
        Get
            Return E_VIEW
        End Get
    End Property

#End Region


#Region "Methods"

    ''' <summary>
    ''' The steps run in a fixed order: titles must exist before the column widths are looked up by
    ''' column text. The bounds are applied only when all four strings are non-empty, and CInt
    ''' throws if any of them is not numeric.
    ''' </summary>
    Public Sub Show(Optional ByVal strState As String = "", _
            Optional ByVal strTop As String = "", Optional ByVal strLeft As String = "", _
            Optional ByVal strHeight As String = "", Optional ByVal strWidth As String = "")

        'Show form
        Me.oForm.Show()

        'Fill Listview columns titles
        Me.lFillListBalancingColumns()

        'Update view
        Me.UpdateView()

        'Optimize column width
        Me.lOptimizeColumnWidth(Me.lvWPList)

        ' Widths are read per column title, so titles changed by lFillListBalancingColumns decide
        ' which saved widths apply.
        Me.lLoadListViewColumnWidth(Me.oForm, Me.lvWPList)

        If Me.oForm.cmbStation.Items.Count > 0 Then
            Me.oForm.cmbStation.SelectedIndex = 0
        End If


        'Set up form position and size
        If strTop <> "" And strLeft <> "" And strHeight <> "" And strWidth <> "" Then
            ' The window is switched to Normal first so that the bounds apply to a normal window
            ' rather than a minimized or maximized one.
            Me.oForm.WindowState = FormWindowState.Normal
            Me.oForm.Top = CInt(strTop)
            Me.oForm.Left = CInt(strLeft)
            Me.oForm.Height = CInt(strHeight)
            Me.oForm.Width = CInt(strWidth)
        End If

    End Sub

    Public Sub UpdateView()

        ' The hourglass wraps the whole rebuild. The Finally block re-enables the list and
        ' restores the scroll position even when lUpdateView throws.
        oCApp.SetHourglass(True)

        Try
            Cursor.Current = Cursors.WaitCursor
            lUpdateView()

            'Throw an exception
        Catch ex As Exception

            ' Any exception is logged and shown to the user rather than rethrown, so callers
            ' always return normally.
            Dim sMSG As String = TT("There is a failure but it didn't cause any data loss.") & vbNewLine & vbNewLine & _
                                 TT("Message: " & ex.Message) & vbNewLine & _
                                 TT("Source : " & ex.Source) & vbNewLine & _
                                 TT("Method : " & ex.TargetSite.ToString()) & vbNewLine & _
                                 TT("Stack  : " & ex.StackTrace)

            Call oCApp.Log(sMSG, "Exception")
            MsgBox(sMSG, , Nothing)

        Finally
            'Enable listview
            lvWPList.Enabled = True
            Cursor.Current = Cursors.Default
            'Set listview to the old scroll position
            Call lSetTopRow()
        End Try

        oCApp.SetHourglass(False)

    End Sub

    ''' <summary>
    ''' Returns the selected row index, or -1 when the form is hidden or the object has no row. When
    ''' the form reports a process selection in progress, nothing is selected and -1 is returned.
    ''' </summary>
    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Integer

        'Form is not visible
        If Not Me.oForm.Visible Then
            Return -1
        End If

        'Return value
        Dim lIndex As Integer = -1

        If Not Me.oForm.bIsProcessSelect Then

            'Change in different view?
            If oScreenObject.eView <> enumView.V_BALANCINGLIST Then 'NO

                'Get index of object in the tree
                Dim oScreenObject_t As CV_ScreenObject
                ' A node from another view is matched through the key built from its OID with this
                ' view and H_NOTHING, the same key parameters lCreateAll registers.
                oScreenObject_t = m_dictScreenObjects(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_BALANCINGLIST, enumHint.H_NOTHING))

                'Object exists
                If Not (oScreenObject_t Is Nothing) Then
                    lIndex = oScreenObject_t.lLine
                Else
                    lIndex = -1
                End If


            Else
                'Get index of listviewitem
                lIndex = oScreenObject.lLine

            End If

            ' A stored row index can point past the end if the list shrank after the screen
            ' objects were registered. That case is reported and treated as not found.
            If lIndex >= lvWPList.Items.Count Then
                Call gReportError("CWorkPlacelist::SetSelectedNode", _
                    8888, gFPrint(TT("Process %1 not found in list!"), _
                    oScreenObject.oDataObject.sOID), False, 16, "")
                lIndex = -1
            End If

            If lIndex = -1 Then
                Return -1
            End If

            lvWPList.SelectedItems.Clear()

            lvWPList.Items(lIndex).Selected = True
            lvWPList.EnsureVisible(lIndex)
            lvWPList.Update()
            lvWPList.Refresh()

        End If

        Return lIndex

    End Function

    ''' <summary>
    ''' The index is the zero-based combo index. Stations are added to the combo in collection
    ''' order, so index i maps to collStations.Item(i + 1); for example, index 0 maps to the first
    ''' station.
    ''' </summary>
    Public Sub SelectStation(ByRef lIndex As Integer)

        Dim oStation As CD_Station = oCDAta.oLine.collStations.Item(lIndex + 1)
        Dim lItem As ListViewItem
        Dim lItemIndex As Integer

        For lItemIndex = 0 To Me.lvWPList.Items.Count - 1

            lItem = Me.lvWPList.Items.Item(lItemIndex)

            ' Scans from the top, so the first match is the workplace header row rather than its
            ' sum row, which carries the same OID. If that workplace was skipped as locked under
            ' PMS, no row matches and nothing scrolls.
            If lItem.Text.CompareTo(oStation.collWorkPlace.Item(1).sOID) = 0 Then
                Me.lvWPList.EnsureVisible(lItemIndex)
                Me.lvWPList.TopItem = Me.lvWPList.Items.Item(lItemIndex)
                Exit Sub
            End If

        Next
    End Sub

    Public Sub ShowMoveToDlg()

        oCAddFlowView.ShowMoveToDlg(Me.lvWPList.SelectedItems)

    End Sub

    ''' <summary>
    ''' Only selected rows whose text resolves to a CD_Process are collected. Blank separators,
    ''' workplace header and sum rows, and worker rows are skipped by the empty-text and type
    ''' checks.
    ''' </summary>
    Public Sub UnbalanceSelectedProcesses()

        'Process object
        Dim oProcess As New CD_Process()
        Dim oCollBookUnBalancing As New CD_ProcessColl()

        Try

            'Get selected processes
            For Each itSelItem As ListViewItem In lvWPList.SelectedItems

                If Not itSelItem Is Nothing Then

                    If Not String.IsNullOrEmpty(itSelItem.Text) Then

                        'Get object with itSelItem.Text as OID
                        Dim objGet = oCDAta.GetObjFromOID(itSelItem.Text)

                        If Not objGet Is Nothing Then

                            If TypeOf objGet Is CD_Process Then

                                oProcess = CType(objGet, CD_Process)

                                ' The collection receives the view controller's object for the
                                ' same OID rather than the data object found above.
                                oCollBookUnBalancing.AddReference(CType(oCViewController.GetObjectFromOID(oProcess.sOID), CD_Process), -1, False)

                            End If

                        End If

                    End If

                End If
            Next


            'Process/processes selected
            If oCollBookUnBalancing.Count > 0 Then

                'Unbalancing
                oCBalancing.UnbalanceSelectedProcess(oCollBookUnBalancing)

            End If

        Catch ex As Exception

            Dim sMSG As String = TT("There is a failure.") & vbNewLine & vbNewLine & _
                                 TT("Message: " & ex.Message) & vbNewLine & _
                                 TT("Source : " & ex.Source) & vbNewLine & _
                                 TT("Method : " & ex.TargetSite.ToString()) & vbNewLine & _
                                 TT("Stack  : " & ex.StackTrace)

            Call oCApp.Log(sMSG, "Exception")
            MsgBox(sMSG, , Nothing)

        Finally

            ' Focus is handed back only when the unbalance started from this list, and then moves
            ' on to the process list if that is visible.
            If oForm.bUnbalanceInitiatedFromBalancingList Then

                Me.oForm.Focus()

                If frmProcessList.Visible Then
                    frmProcessList.Focus()
                End If
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Opens the tool list for the given station with empty position and size arguments.
    ''' </summary>
    Public Sub ToolsView(ByVal sStationId As String)

        'Show tool view
        oCV_WorkplaceToolList.Show(sStationId, "", "", "", "", "")

    End Sub

#Region "Subroutines"


    ''' <summary>
    ''' lInitProductVariantAttrColums runs first so the variant and attribute columns exist before
    ''' rows are filled against them.
    ''' </summary>
    Private Sub lUpdateView()

        With oForm

            'Init colums for the model
            .lInitProductVariantAttrColums()

            lvWPList.BeginUpdate()
            oForm.Text = gFPrint(TT("%1 - Balancing List"), Trim(oCDAta.GetActiveModel.sName))

            ' The top row must be saved before lRemoveAll, because clearing the items loses
            ' TopItem.
            Call lGetTopRow()
            Call lRemoveAll()
            Call lCreateAll()
            Call lUpdateComboBox()
            Call lSetTopRow()

            lvWPList.EndUpdate()

        End With

    End Sub

    ''' <summary>
    ''' Emits one block per workplace in station order. For a non-PMS workplace with two shown
    ''' processes the block has five rows: header, two processes, sum and blank. PMS adds a
    ''' utilization row when the workplace has exactly one worker.
    ''' </summary>
    Private Sub lCreateAll()

        Dim oProcessWP As CDR_ProcessWorkplace
        Dim dTotalTime As Double
        Dim dMaxCarTotalTime As Double
        Dim dUnweightedTime As Double
        Dim lvItem As ListViewItem
        Dim bLocked As Boolean
        ' Created once on the first header row and then shared by every header row in this
        ' rebuild.
        Dim oBoldFont As Font

        With Me.internForm
            .lvWPList.BeginUpdate()

            'Get all Workplaces
            For Each oStation As CD_Station In oCDAta.oLine.collStations

                'Station has WPs
                For Each oWP As CD_Workplace In oStation.collWorkPlace

                    bLocked = oWP.IsLockedSomehow()

                    ' Under PMS, locked workplaces are left out entirely. Otherwise they are shown
                    ' with the locked background color.
                    If oFeature.IsPMS And bLocked Then
                        Continue For
                    End If

                    'Get Workplace in listview
                    lvItem = .lvWPList.Items.Add(oWP.sOID)

                    'Workplace empty
                    lvItem.Text = oWP.sOID
                    lvItem.SubItems.Add("")

                    If oFeature.IsPMS Then

                        Dim sWorkerName As String = ""

                        ' The worker name is shown only for exactly one worker. With none or
                        ' several, the row shows the station name followed by " - ".
                        If oWP.collWorkers.Count = 1 Then
                            sWorkerName = oWP.collWorkers.Item(1).Name
                        End If

                        lvItem.SubItems.Add(oStation.sName & " - " & sWorkerName)

                    Else
                        lvItem.SubItems.Add(oStation.sName & " - " & _
                                            TT("Workplace") & " " & _
                                            oWP.oWorkArea.GetName(False))
                    End If

                    If oBoldFont Is Nothing Then

                        oBoldFont = New Font(lvItem.Font, lvItem.Font.Style Or FontStyle.Bold)

                    End If

                    lvItem.Font = oBoldFont

                    If bLocked Then
                        lvItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_LOCKED)
                    Else
                        lvItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_HEADER)
                    End If


                    Dim bShown As Boolean = False

                    For Each oProcessWP In oWP.GetActiveRelWPList.colProcessWorkplace

                        'Is a standard process and dont show standard processes?
                        If Not oProcessWP.oProcess.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then 'NO

                            'Get Workplace in listview
                            lvItem = .lvWPList.Items.Add(oProcessWP.oProcess.sOID)
                            bShown = True

                            'Workplace empty
                            lFillProcessData(oProcessWP.oProcess, lvItem)

                            If bLocked Then
                                lvItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_LOCKED)
                            Else
                                lvItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_BACKROUND)
                            End If

                            'Write the screen data in a collection object
                            Dim oScreenObject As New CV_ScreenObject()

                            ' Stores the item's current index as the row line, so the screen
                            ' objects stay valid only until the next clear of the list.
                            Call oScreenObject.SetData(Nothing, lvItem.Index, oProcessWP.oProcess.sOID, oProcessWP.oProcess, enumView.V_BALANCINGLIST, enumHint.H_NOTHING)
                            Call m_dictScreenObjects.Add(oScreenObject)

                        End If

                    Next

                    ' Sum row: blank at 1, "Sum:" at 2 and blank at 3, so the three totals land
                    ' under the Process time, Max car and Max. Process time columns.
                    lvItem = .lvWPList.Items.Add(oWP.sOID)
                    lvItem.SubItems.Add("")
                    lvItem.SubItems.Add(TT("Sum:"))
                    lvItem.SubItems.Add("")

                    ' oProcessWP keeps the last value from the loop above. Totals are added only
                    ' when at least one process row was shown for this workplace.
                    If IsSomething(oProcessWP) Then

                        'Was any process row shown for this workplace?
                        If bShown Then

                            ' A zero total is shown as an empty cell rather than 0.000, matching
                            ' the process rows.
                            dTotalTime = oWP.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED, False)
                            If dTotalTime <> 0D Then
                                lvItem.SubItems.Add(dTotalTime.ToString("0.000"))
                            Else
                                lvItem.SubItems.Add("")
                            End If

                            dMaxCarTotalTime = oWP.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_MAXCAR, False)
                            If dMaxCarTotalTime <> 0D Then
                                lvItem.SubItems.Add(dMaxCarTotalTime.ToString("0.000"))
                            Else
                                lvItem.SubItems.Add("")
                            End If

                            dUnweightedTime = oWP.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_UNWEIGHTED, False)
                            If dUnweightedTime <> 0D Then
                                lvItem.SubItems.Add(dUnweightedTime.ToString("0.000"))
                            Else
                                lvItem.SubItems.Add("")
                            End If
                        End If
                    End If

                    If oFeature.IsPMS Then

                        If oWP.collWorkers.Count = 1 Then

                            Dim oWorker As CD_WorkingUnit = oWP.collWorkers.Item(1)

                            lvItem = .lvWPList.Items.Add(oWorker.sOID)

                            lvItem.SubItems.Add(oWorker.Name)
                            lvItem.SubItems.Add(TT("Utilization:"))
                            ' Utilization is formatted as a percentage, for example 0.875 becomes
                            ' 87.50%.
                            lvItem.SubItems.Add(oWorker.GetUtilization(oCDAta.GetActiveModel).ToString("0.00%"))

                        End If

                    End If

                    ' The blank separator row closes each workplace block.
                    lvItem = .lvWPList.Items.Add("")
                    lvItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_BACKROUND)

                Next 'WorkPlace hinzufügen

            Next

            .lvWPList.EndUpdate()

        End With

    End Sub

    ''' <summary>
    ''' Appends subitems 1 to 11 in the order of the fixed column titles. The variant helper then
    ''' appends one subitem for every remaining column, and the attribute helper overwrites some of
    ''' those by index, so each row ends with one subitem per column.
    ''' </summary>
    Private Sub lFillProcessData( _
            ByRef oProcess As CD_Process, _
            ByRef lvItem As ListViewItem)

        lvItem.SubItems.Add(oProcess.sNR)
        lvItem.SubItems.Add(oProcess.sName)

        If oProcess.bAuto Then
            lvItem.SubItems.Add(TT("Auto"))
        Else
            lvItem.SubItems.Add(TT("Manual"))
        End If

        If oProcess.dTime <> 0D Then
            lvItem.SubItems.Add(oProcess.dTime.ToString("0.000"))
        Else
            lvItem.SubItems.Add("")
        End If

        If oProcess.bMaxCar Then
            lvItem.SubItems.Add("x")
        Else
            lvItem.SubItems.Add("")
        End If

        If oProcess.dMaxTime <> 0D Then
            lvItem.SubItems.Add(oProcess.dMaxTime.ToString("0.000"))
        Else
            lvItem.SubItems.Add("")
        End If

        If oProcess.dCodeweight <> 0D Then
            ' Code weight is shown with two decimals and a percent sign, for example 12.5 becomes
            ' 12.50%.
            lvItem.SubItems.Add(oProcess.dCodeweight.ToString("0.00") & "%")
        Else
            lvItem.SubItems.Add("")
        End If

        lvItem.SubItems.Add(oProcess.oWorkArea.GetName(False))

        If oProcess.HasStationLinkeage Then

            ' A span is written as a range, for example 3 and 5 give "3 to 5". A single station
            ' gives just "3".
            If oProcess.lStatFrom <> oProcess.lStatTo Then
                lvItem.SubItems.Add(oProcess.lStatFrom.ToString & " to " & oProcess.lStatTo.ToString)
            Else
                lvItem.SubItems.Add(oProcess.lStatFrom)

            End If
        Else
            lvItem.SubItems.Add("")
        End If

        If oProcess.oContainerBunch.collMaterialRelation.Count <> 0 Then
            lvItem.SubItems.Add(oProcess.GetNumberOfContainers.ToString)
        Else
            lvItem.SubItems.Add("")
        End If


        If oProcess.dictTools.Count <> 0 Then
            lvItem.SubItems.Add(oProcess.dictTools.Count.ToString)
        Else
            lvItem.SubItems.Add("")
        End If

        lFillproductVarriant(oProcess, lvItem)

        lFillAdditionalAttributes(oProcess, lvItem)

        'Reset the index of the columns when this function is called
        Dim lValue As Integer = -1
        'REGISTRY
        Dim sSectionKey As String = oCApp.RegKey & "\balancingwindows\" & oForm.Name & "\" & "columnindex"

        ' Collects the saved display position for each column in column order. It is rebuilt and
        ' reapplied for every process row filled.
        Dim colColumnIndex As New List(Of Integer)

        For Each oColumn As ColumnHeader In Me.oForm.lvWPList.Columns
            'lookup
            lValue = CInt(gGetKeyValue(sSectionKey, oColumn.Text, CInt(-2147483647), CObj(-1), False))

            ' Column 0 takes its saved value even if it repeats one used elsewhere. Later columns
            ' fall back to their current DisplayIndex when no value is saved or the value is
            ' already taken.
            If oColumn.Index = 0 Then
                'FIRST COLUMN dont change its Index

                If lValue = -1 Then
                    'Regedit doent contain the key, set the index of the column to the current
                    colColumnIndex.Add(oColumn.DisplayIndex)
                Else
                    colColumnIndex.Add(lValue)
                End If

            Else

                ' For example, if columns 1 and 2 were both saved as 3, column 2 keeps its current
                ' DisplayIndex.
                If lValue = -1 Or colColumnIndex.Contains(lValue) Then

                    'Regedit doent contain the key, set the index of the column to the current
                    colColumnIndex.Add(oColumn.DisplayIndex)

                Else
                    colColumnIndex.Add(lValue)
                End If
            End If
        Next

        'sort columns
        For Each oColumn As ColumnHeader In Me.oForm.lvWPList.Columns
            Try
                ' Setting an invalid display position throws, and the column is then moved to the
                ' last position.
                oColumn.DisplayIndex = colColumnIndex.Item(oColumn.Index)
            Catch ex As Exception
                'sort is not working so try to put the column at the end
                oColumn.DisplayIndex = Me.oForm.lvWPList.Columns.Count - 1
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Station names are added in collection order, which SelectStation relies on to map the combo
    ''' index back to a station.
    ''' </summary>
    Private Sub lUpdateComboBox()
        With oForm

            .cmbStation.Items.Clear()

            If oCDAta.oLine.collStations.Count > 0 Then
                'Fill combobox with all station id´s
                For Each oStation As CD_Station In oCDAta.oLine.collStations
                    .cmbStation.Items.Add(oStation.sName)
                Next
            End If

        End With
    End Sub

    ''' <summary>
    ''' Rows and screen objects are always cleared together, because the screen objects store row
    ''' indices that become meaningless once the items are gone.
    ''' </summary>
    Private Sub lRemoveAll()

        lvWPList.Items.Clear()

        m_dictScreenObjects.Clear()

    End Sub

    ''' <summary>
    ''' Column 0 keeps its designer title. Columns 1 to 11 match the order in which lFillProcessData
    ''' appends subitems.
    ''' </summary>
    Private Sub lFillListBalancingColumns()

        'Name the column titles
        'Fill ListView with the selected default Work Area
        With Me.lvWPList

            .Columns.Item(1).Text = TT("Proc.No.")
            .Columns.Item(2).Text = TT("Process Description")
            .Columns.Item(3).Text = TT("Type")
            .Columns.Item(4).Text = TT("Process time")
            .Columns.Item(5).Text = TT("Max car")
            .Columns.Item(6).Text = TT("Max. Process time")
            .Columns.Item(7).Text = TT("Option weight")
            .Columns.Item(8).Text = TT("Area")
            .Columns.Item(9).Text = TT("Station Link")
            .Columns.Item(10).Text = TT("No. parts")
            .Columns.Item(m_NoOfColumns).Text = TT("No. tools")

        End With

    End Sub

    ''' <summary>
    ''' Widths are looked up by form name, list name and column title. A result of -1 means no saved
    ''' width, and the column keeps its current width.
    ''' </summary>
    Private Sub lLoadListViewColumnWidth( _
            ByVal oForm As Form, ByVal lvListView As ListView)

        Dim lWidth As Integer = -1

        'Set the column width
        For Each column1 As ColumnHeader In lvListView.Columns
            'Load from registry and set the column width
            lWidth = LoadColumnWidth(oForm.Name, lvListView.Name, column1.Text)
            If lWidth <> -1 Then lvListView.Columns(column1.Index).Width = lWidth
        Next

    End Sub

    ''' <summary>
    ''' Counts three rows per counted workplace plus one per process in its active list. For
    ''' example, a workplace with two processes counts 5. Under PMS only workplaces that are not
    ''' locked are counted; otherwise all are counted.
    ''' </summary>
    Private Function lCalcNecessaryNoOfItems() As Integer

        Dim lValue As Integer = 0

        For Each oStation As CD_Station In oCDAta.oLine.collStations 'Alle Stationen

            'Station has WPs
            For Each oWP As CD_Workplace In oStation.collWorkPlace

                Dim bLocked As Boolean

                If oFeature.IsPMS Then
                    bLocked = Not oWP.IsLockedSomehow
                Else
                    bLocked = True
                End If

                If bLocked Then
                    'Workplace row
                    lValue += 3

                    For Each oProcess As CDR_ProcessWorkplace In oWP.GetActiveRelWPList.colProcessWorkplace
                        'Process row
                        lValue += 1
                    Next

                End If

            Next

        Next

        Return lValue

    End Function

    ''' <summary>
    ''' For each column other than column 0, it reloads the saved widths for the whole list. The
    ''' result is the same as one lLoadListViewColumnWidth call when there is at least a second
    ''' column.
    ''' </summary>
    Private Sub lOptimizeColumnWidth(ByVal lvWPList As ListView)

        For Each column As ColumnHeader In lvWPList.Columns

            If column.Index <> 0 Then

                Call lLoadListViewColumnWidth( _
                    Me.oForm, lvWPList)

            End If

        Next

    End Sub

    Private Sub lGetTopRow()
        If lvWPList.Items.Count > 0 Then
            m_TopRow = lvWPList.TopItem.Index
        Else
            m_TopRow = 0
        End If

    End Sub

    ''' <summary>
    ''' Restores the saved top row. If the list has shrunk, it falls back to the last row; for
    ''' example, a saved row 40 with 30 items shows row 29. An empty list is left alone.
    ''' </summary>
    Private Sub lSetTopRow()
        If lvWPList.Items.Count > m_TopRow Then
            lvWPList.TopItem = lvWPList.Items(m_TopRow)
        ElseIf lvWPList.Items.Count > 0 Then
            lvWPList.TopItem = lvWPList.Items(lvWPList.Items.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Only columns tagged with a C_AttributeConfig are written. The value is looked up by the
    ''' config's internal name, and a missing name is absorbed by the ArgumentException handler,
    ''' leaving the cell empty.
    ''' </summary>
    Private Sub lFillAdditionalAttributes( _
            ByVal oProcess As CD_Process, ByVal lvItem As ListViewItem)

        ' Filling starts after the fixed columns and writes into the subitems already added for
        ' the attribute columns.
        Dim lIdx As Integer = m_NoOfColumns + 1

        For lIdx = lIdx To lvWPList.Columns.Count - 1

            Dim oItem As New ListViewItem.ListViewSubItem
            Dim oColumn As ColumnHeader = lvWPList.Columns.Item(lIdx)

            If Not oColumn.Tag Is Nothing AndAlso _
                TypeOf oColumn.Tag Is C_AttributeConfig Then

                Try

                    oItem.Name = CType(oColumn.Tag, C_AttributeConfig).sIntern

                    If oProcess.collProcessAttributes.Count > 0 Then

                        oItem.Text = oProcess.collProcessAttributes.Item(oItem.Name).sValue

                    End If

                Catch ex As ArgumentException
                    'Ignore - internal names are set so this exception cant occure
                End Try


            End If

            If TypeOf oColumn.Tag Is C_AttributeConfig Then
                ' Replaces the placeholder subitem that lFillproductVarriant appended at the same
                ' index, so the column count of the row does not change.
                lvItem.SubItems(lIdx) = oItem
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts at the row's current subitem count, which after the fixed columns is 12, and appends
    ''' exactly one subitem per remaining column. Only columns tagged "PV" can receive an "x".
    ''' </summary>
    Private Sub lFillproductVarriant( _
            ByVal oProcess As CD_Process, ByVal lvItem As ListViewItem)

        Dim lIdx As Integer = lvItem.SubItems.Count

        For lIdx = lIdx To lvWPList.Columns.Count - 1

            Dim oItem As New ListViewItem.ListViewSubItem
            ' Current variant column
            Dim oColumn As ColumnHeader = lvWPList.Columns.Item(lIdx)

            Try

                oItem.Name = oColumn.Text

                If IsSomething(oColumn.Tag) Then

                    If oColumn.Tag.ToString = "PV" Then
                        'For each variant
                        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                            If oItem.Name.Contains("(Active)") Then
                                ' The header text carries an " (Active)" suffix for the active
                                ' variant. It is stripped so the text can be compared with the
                                ' variant name; for example, "V1 (Active)" becomes "V1".
                                oItem.Name = oItem.Name.Remove(oItem.Name.IndexOf(" (Active)"))
                            End If

                            If oProductVariant.sName = oItem.Name Then

                                'Go through all processes in the variant
                                For Each oListProcess As CD_Process In oProductVariant.collProcessGraph

                                    ' Processes are compared by sOIDReal, so a copy of the process
                                    ' in the variant graph still marks the cell.
                                    If oListProcess.sOIDReal = oProcess.sOIDReal Then
                                        oItem.Text = "x"
                                    End If

                                Next

                            End If

                        Next

                    End If
                End If


            Catch ex As ArgumentException
                'Ignore - internal names are set so this exception cant occure
            End Try

            ' The subitem is appended even when it stays empty, keeping the cell indices aligned
            ' with the column indices for lFillAdditionalAttributes.
            lvItem.SubItems.Add(oItem)

        Next

    End Sub

#End Region

#End Region

End Class
