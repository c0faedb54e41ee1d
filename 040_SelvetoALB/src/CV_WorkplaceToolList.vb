''' <summary>
''' Builds a per-workplace tool list for the active model in a list view on a form that is created
''' on demand. Show brings up the form, labels the columns and fills the rows through UpdateView. It
''' then restores saved column widths and an optional window position. UpdateView clears the list
''' and calls lFillList, which walks stations and workplaces. For each workplace that needs tools it
''' writes a bold header row, then one block of process rows per tool, and it ends with a summary of
''' how many workplaces use each tool. The two shading flags are fields, so alternating row colors
''' carry over between calls and refreshes.
''' </summary>
Friend Class CV_WorkplaceToolList

    Private m_eView As enumView
    Private internForm As frmWorkplaceToolList

    ''' <summary>
    ''' Return the correct instance of the Assign Tools List form
    ''' If the form has not been created yet, it will be created by this step!
    ''' </summary>
    Friend ReadOnly Property oForm() As frmWorkplaceToolList
        Get
            ' A form the user has closed after Show is disposed, so IsDisposed catches that case
            ' and a fresh form is made; every member that goes through oForm therefore works on a
            ' live form.
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmWorkplaceToolList()
            End If

            Return internForm
        End Get
    End Property

    Friend Property Visible() As Boolean
        Get
            ' Reading or setting Visible goes through oForm, so either one creates the form if
            ' none exists yet.
            Return oForm.Visible
        End Get
        Set(ByVal value As Boolean)
            If value = False Then

            End If
            oForm.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Shading flag for lFillLine. It flips only on rows that start a new tool, so continuation
    ''' rows of the same tool keep its shade. As a field it keeps its last value across refreshes.
    ''' </summary>
    Dim bLineUsed As Boolean
    Public ReadOnly Property lvWpToolsProcs() As System.Windows.Forms.ListView
        Get
            Return oForm.lvWpToolsProcs
        End Get
    End Property
    Public Sub Show(ByVal sStationId As String, Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")
        ' The form must be shown before UpdateView, because UpdateView leaves without filling
        ' anything while Visible is False.
        oForm.Show()
        lCreateWorkplaceToolColumns()
        UpdateView(sStationId)
        oForm.BringToFront()

        ' Stored widths are looked up by column header text, so this has to run after
        ' lCreateWorkplaceToolColumns has set the translated headers.
        LoadListViewColumnWidth()

        ' The position is applied only when all four strings are given; each must convert with
        ' CInt, or an exception is raised.
        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then

            oForm.WindowState = FormWindowState.Normal
            oForm.Top = CInt(strtop)
            oForm.Left = CInt(strleft)
            oForm.Height = CInt(strheight)
            oForm.Width = CInt(strwidth)

        End If
    End Sub
    ''' <summary>
    ''' lRow must be a valid item index; the old selection is cleared first so only that row ends up
    ''' selected.
    ''' </summary>
    Public Sub ScrollNode(ByVal lRow As Integer)
        With lvWpToolsProcs
            .SelectedItems.Clear()
            .Items.Item(lRow).Selected = True
            .EnsureVisible(lRow)
        End With
    End Sub
    Private Sub lFillList(ByVal sStation_id As String)
        Dim sToolName As String
        Dim lIndex2 As Integer
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oProcess As CD_Process
        Dim oToolX As CD_Tool
        Dim lStartRow As Integer
        Dim oPWP As CDR_ProcessWorkplace
        Dim sWPName As String
        Dim strToolName As String = "" 'sorting by workplace and toolname
        sWPName = ""
        sToolName = ""


        ' Counts, per tool key, how many workplaces need the tool. A tool counts once per
        ' workplace because dictNeedingTools holds each key only once.
        Dim dictSameProcessStep As Dictionary(Of String, Integer) 'sorting by workplace and process-checking
        dictSameProcessStep = New Dictionary(Of String, Integer)
        Dim dictTools As Dictionary(Of String, CD_Tool)
        Dim dictNeedingTools As Dictionary(Of String, CD_Tool)
        Dim dictProcessesNeedingTools As Dictionary(Of String, CD_Process)
        oCApp.SetHourglass(True)
        lvWpToolsProcs.Visible = False
        lStartRow = 0
        'sorting by workplace and toolname
        lIndex2 = 0
        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                dictProcessesNeedingTools = New Dictionary(Of String, CD_Process)
                dictNeedingTools = New Dictionary(Of String, CD_Tool)
                For Each oPWP In oWorkplace.GetActiveRelWPList().colProcessWorkplace
                    ' Add raises an error if the same process OID appears twice in one workplace's
                    ' active relation list.
                    dictProcessesNeedingTools.Add(oPWP.oProcess.sOID, oPWP.oProcess)

                    For Each strToolName In oPWP.oProcess.dictTools.Keys
                        If Not (dictNeedingTools.ContainsKey(strToolName)) Then
                            ' The tool object is taken from the shared collAllDistinctTools by the
                            ' key found in the process, not from the process itself.
                            dictNeedingTools.Add(strToolName, oCDAta.collAllDistinctTools.Item(strToolName))
                        End If
                    Next
                Next

                dictTools = New Dictionary(Of String, CD_Tool)
                For Each sToolName In dictNeedingTools.Keys
                    dictTools.Add(sToolName, oCDAta.collAllDistinctTools.Item(sToolName))
                    ' one Tool for more process

                    If Not (dictSameProcessStep.ContainsKey(sToolName)) Then
                        ' Example: a tool needed in workplaces A and B ends with count 2, however
                        ' many processes in A use it.
                        dictSameProcessStep.Add(sToolName, 1)
                    Else
                        dictSameProcessStep.Item(sToolName) += 1
                    End If

                Next

                'sort dictTool by toolname
                Dim dictSortedTool As SortedDictionary(Of String, CD_Tool)
                dictSortedTool = New SortedDictionary(Of String, CD_Tool)
                dictSortedTool = Me.getSortedToolDict(dictTools)

                ' Workplaces whose processes need no tools get neither a header nor rows.
                If dictSortedTool.Count > 0 Then
                    sWPName = oWorkplace.oStation.sName & " - " & TT("Workplace") & " " & oWorkplace.oWorkArea.GetName
                    lFillLine(oWorkplace.oStation.sOID, sWPName)
                    ' lIndex2 tracks the index of the next row added. A header at row 0 followed
                    ' by three process rows puts the next header at row 4. If the station has
                    ' several workplaces, the last matching header wins, and lStartRow stays 0
                    ' when none matches.
                    If oWorkplace.oStation.sOID = sStation_id Then lStartRow = lIndex2
                    ' Cleared so the following process rows come out as normal rows, since
                    ' lFillLine styles any row carrying a workplace name as a header.
                    sWPName = ""
                    lIndex2 += 1
                    ' first loop for sorting by workplace and toolname
                    For Each oToolX In dictSortedTool.Values

                        'sort ToolOID by process name---order by toolname
                        strToolName = oToolX.sName 'sorting by workplace and toolname

                        Dim dictSortedProcess As SortedDictionary(Of String, CD_Process)
                        dictSortedProcess = New SortedDictionary(Of String, CD_Process)
                        dictSortedProcess = Me.getSortedProcessDict(oToolX.dictProcesses)

                        For Each oProcess In dictSortedProcess.Values
                            ' per WP one Tool only once left side
                            If dictProcessesNeedingTools.ContainsKey(oProcess.sOID) Then
                                lFillLine(oProcess.sOID, sWPName, strToolName, oToolX.sNumber, oProcess.sName, oProcess.sNR)
                                lIndex2 += 1

                                sWPName = ""
                                ' Only the first process row of a tool shows its name; the blank
                                ' name on later rows keeps them in the same shade.
                                strToolName = ""
                            End If

                        Next
                    Next 'All Tools in one workplace

                End If
            Next
        Next
        ' blank line
        lFillLine()
        lIndex2 += 1
        ' Summary header; its empty OID makes lFillLine_ToolsCount style it as a header row.
        lFillLine_ToolsCount(, TT("Tool"), TT("Total quantity"))
        lIndex2 += 1
        For Each oToolX In oCDAta.collAllDistinctTools.Values
            ' Tools that no workplace needs have no count and are skipped; the count is looked up
            ' by sOID against the keys taken from the processes' dictTools.
            If dictSameProcessStep.ContainsKey(oToolX.sOID) Then
                lFillLine_ToolsCount(oToolX.sOID, oToolX.sName, dictSameProcessStep.Item(oToolX.sOID))
                lIndex2 += 1
            End If
        Next
        ' Scrolls to the header chosen for the requested station.
        lvWpToolsProcs.EnsureVisible(lStartRow)

        lvWpToolsProcs.Visible = True
        oCApp.SetHourglass(False)

    End Sub
    Private Sub lFillLine(Optional ByRef sOID As String = "", Optional ByRef sWPName As String = "", Optional ByRef sToolName As String = "", Optional ByRef sToolNumber As String = "", Optional ByRef sProcName As String = "", Optional ByRef sProcNr As String = "")
        ' only fill those lines with blank
        With lvWpToolsProcs
            Dim lItem As ListViewItem
            ' The OID becomes the item text in column 0; the other five values fill the subitems
            ' in column order 1 to 5.
            lItem = .Items.Add(sOID) ' if sOID = ""
            lItem.SubItems.Add(sWPName)
            lItem.SubItems.Add(sToolName)
            lItem.SubItems.Add(sToolNumber)
            lItem.SubItems.Add(sProcName)
            lItem.SubItems.Add(sProcNr)
            ' A workplace name marks a header row, which is bold with its own color and leaves the
            ' shading flag untouched.
            If sWPName.Length > 0 Then
                lItem.Font = New Font(lItem.Font, lItem.Font.Style Or FontStyle.Bold)
                lItem.BackColor = ColorTranslator.FromOle(BALLIST_WP_HEADER)
            Else
                If sToolName.Length > 0 Then
                    If bLineUsed Then
                        bLineUsed = False
                    Else
                        bLineUsed = True
                    End If
                End If
                If bLineUsed Then  'alternating color
                    lItem.BackColor = ColorTranslator.FromOle(RGB(255, 250, 250))
                Else
                    lItem.BackColor = ColorTranslator.FromOle(RGB(238, 233, 233))
                End If
            End If
        End With
    End Sub
    Private bColorGray As Boolean
    ''' <summary>
    ''' Same row building as lFillLine, but with only three columns, for the tool count summary.
    ''' </summary>
    Private Sub lFillLine_ToolsCount(Optional ByRef sOID As String = "", Optional ByRef sWPName As String = "", Optional ByRef sToolName As String = "", Optional ByRef sProcName As String = "")
        ' only fill those lines with blank
        With lvWpToolsProcs
            Dim lItem As ListViewItem
            lItem = .Items.Add(sOID) ' if sOID = ""
            lItem.SubItems.Add(sWPName)
            lItem.SubItems.Add(sToolName)
            ' An empty OID is the summary header. Data rows always carry a count text, so each one
            ' flips bColorGray and the shade alternates row by row.
            If sOID.Length = 0 Then
                lItem.BackColor = System.Drawing.SystemColors.Control
                lItem.Font = New Font(lItem.Font, lItem.Font.Style Or FontStyle.Bold)

            Else
                If sToolName.Length > 0 Then
                    If bColorGray Then
                        bColorGray = False
                    Else
                        bColorGray = True
                    End If
                End If
                If bColorGray Then  'alternating color
                    lItem.BackColor = ColorTranslator.FromOle(RGB(255, 250, 250))
                Else
                    lItem.BackColor = ColorTranslator.FromOle(RGB(238, 233, 233))
                End If
            End If
        End With
    End Sub

    Friend Sub UpdateView(Optional ByVal sOIDStation As String = "")
        Dim oCDMVariant As CD_ProductVariant = oCDAta.GetActiveModel
        Dim sModelName As String = oCDMVariant.sName
        oForm.Text = sModelName & " - " & (TT("Workplace tools list"))
        ' The title tells the user whether tools were merged automatically.
        If oGlobalSettings.bMergeToolsAutomatically Then
            oForm.Text = oForm.Text & " (" & TT("automatically merged") & ")"
        End If
        Try
            With oForm.lvWpToolsProcs
                .BeginUpdate()
                oForm.Enabled = False
                Cursor.Current = Cursors.WaitCursor
                ' Exit Sub inside Try still runs Finally, so the list update is ended and the form
                ' re-enabled even when nothing is filled.
                If Visible = False Then
                    Exit Sub
                End If
                Call lRemoveAll()
                Call lFillList(sOIDStation)
            End With

        Catch ex As Exception
            ' The error is logged and shown, then Finally restores the form, so a failure partway
            ' leaves whatever rows were already added visible.
            Dim sMsg As String = TT("There is a failure.") & vbNewLine & vbNewLine
            sMsg = sMsg & TT("Message: " & ex.Message) & vbNewLine
            sMsg = sMsg & TT("Source : " & ex.Source) & vbNewLine
            sMsg = sMsg & TT("Method : " & ex.TargetSite.ToString) & vbNewLine
            sMsg = sMsg & TT("Stack  : " & ex.StackTrace)

            oCApp.Log(sMsg, "Exception")
            MsgBox(sMsg)

        Finally
            With oForm.lvWpToolsProcs
                .EndUpdate()
                ' lFillList hides the list while filling; this shows it again, also after an
                ' exception.
                .Visible = True
                oCApp.SetHourglass(False)
                oForm.Enabled = True
                Cursor.Current = Cursors.Default
            End With
        End Try
    End Sub
    Private Sub lRemoveAll()
        ' Items are removed from the last index down so the indexes still to be visited stay
        ' valid.
        For index As Integer = Me.lvWpToolsProcs.Items.Count - 1 To 0 Step -1
            If Me.lvWpToolsProcs.Items.Count Then
                Me.lvWpToolsProcs.Items.Remove(Me.lvWpToolsProcs.Items(index))
            End If
        Next
    End Sub
    Public Sub New()
        MyBase.New()
        ' Registers the form by name and fixes this view's kind; the form itself is created later
        ' by oForm.
        formCollection.Add("frmWorkplaceToolList")
        m_eView = enumView.V_WORKPLACETOOLLIST
    End Sub
    Private Sub lCreateWorkplaceToolColumns()

        ' Column 0 keeps its designer header because it holds the OID; the list view needs at
        ' least six columns for these indexes.
        lvWpToolsProcs.Items.Clear()
        lvWpToolsProcs.Columns(1).Text = TT("Workplace")
        lvWpToolsProcs.Columns(2).Text = TT("Toolname")
        lvWpToolsProcs.Columns(3).Text = TT("Toolnumber")
        lvWpToolsProcs.Columns(4).Text = TT("Processname")
        lvWpToolsProcs.Columns(5).Text = TT("Processnumber")
    End Sub
    Private Sub LoadListViewColumnWidth()
        Dim lWidth As Integer = -1
        For Each objColumn As ColumnHeader In Me.lvWpToolsProcs.Columns
            lWidth = LoadColumnWidth(Me.oForm.Name, Me.lvWpToolsProcs.Name, objColumn.Text)
            ' -1 means no width is stored for this header, so the designer width is kept.
            If Not lWidth = -1 Then
                Me.lvWpToolsProcs.Columns(objColumn.Index).Width = lWidth
            End If
        Next
    End Sub
    ''' <summary>
    ''' Orders tools by name. A second tool with an already used name gets the key name_OID, so it
    ''' is kept and sorts right after the first; for example "Drill" and "Drill_7".
    ''' </summary>
    Private Function getSortedToolDict(ByRef dictTools As Dictionary(Of String, CD_Tool)) As SortedDictionary(Of String, CD_Tool)
        Dim dictSortedTool As New SortedDictionary(Of String, CD_Tool)
        For Each oTool As CD_Tool In dictTools.Values
            If (dictSortedTool.ContainsKey(oTool.sName)) Then
                dictSortedTool.Add(oTool.sName & "_" & oTool.sOID, oTool)
            Else
                dictSortedTool.Add(oTool.sName, oTool)
            End If
        Next
        Return dictSortedTool
    End Function
    ''' <summary>
    ''' Orders processes by name, with the same name_OID rule for duplicate names as
    ''' getSortedToolDict.
    ''' </summary>
    Private Function getSortedProcessDict(ByRef dictProcesses As Dictionary(Of String, CD_Process)) As SortedDictionary(Of String, CD_Process)

        Dim dictSortedProcess As New SortedDictionary(Of String, CD_Process)
        For Each oProcess As CD_Process In dictProcesses.Values
            If (dictSortedProcess.ContainsKey(oProcess.sName)) Then
                dictSortedProcess.Add(oProcess.sName & "_" & oProcess.sOID, oProcess)
            Else
                dictSortedProcess.Add(oProcess.sName, oProcess)
            End If
        Next
        Return dictSortedProcess
    End Function
End Class
