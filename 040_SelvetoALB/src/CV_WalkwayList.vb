' Shows every workplace of the line's stations in a ListView with its times, utilisation and
' walkway figures, one row per workplace. Show titles and displays the form, applies a saved
' window geometry when all four values are given, rebuilds the columns, sizes them and then calls
' UpdateView. UpdateView refreshes the internal workplace collection and refills the rows,
' skipping while the form is hidden or a refresh is already running. Every access to the form goes
' through oForm, which creates a new form whenever the previous one is missing or disposed.
Imports Microsoft.VisualBasic.Compatibility

Friend Class CV_WalkwayList
    Inherits CV_AbstractView

    Private Const E_VIEW As enumView = enumView.V_WALKWAY

    Private m_collWorkPlace As New CD_WorkplaceColl
    Private internForm As frmWalkwayList
    
#Region "Initialization / Properties"
    ''' <summary>
    ''' The form name is registered with all other arguments left as Nothing.
    ''' </summary>
    Public Sub New()
        ' Register form in form collection.
        formCollection.Add("frmWalkwayList", Nothing, Nothing, Nothing)
    End Sub

    Friend Property Visible() As Boolean
        Get
            Visible = oForm.Visible
        End Get
        Set(ByVal Value As Boolean)
            oForm.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Lazily creates the form and recreates it after it has been closed and disposed, so callers
    ''' never hold a dead form; a recreated form starts with default layout, which Show rebuilds.
    ''' </summary>
    Friend ReadOnly Property oForm() As frmWalkwayList

        Get
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmWalkwayList
            End If
            oForm = internForm
        End Get

    End Property

    Public Overrides ReadOnly Property eView() As enumView
        Get
            eView = enumView.V_WALKWAY
        End Get
    End Property
#End Region

    Friend Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", _
                    Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", _
                    Optional ByVal strwidth As String = "")

        oForm.Text = TT("Workplace list")
        oForm.Show()

        ' All four strings must be non-empty, otherwise the window keeps its current geometry; the
        ' strings are converted implicitly to integers on assignment, so non-numeric text raises a
        ' cast error.
        If Not strtop = "" And Not strleft = "" And Not strheight = "" And Not strwidth = "" Then
            oForm.WindowState = FormWindowState.Normal 'strstate        'If you activate this line, the second screen will not shows the correct information
            oForm.Top = strtop
            oForm.Left = strleft
            oForm.Height = strheight
            oForm.Width = strwidth
            
        End If

        'Format ListView
        lFormatCols()

        'Optimize column width
        lOptimizeColumnWidth(lvWorkplaceList)
        ' Widths saved earlier override the header-based sizes set just before, so the order of
        ' these two calls matters.
        lLoadListViewColumnWidth(oForm, oForm.lvWorkplaceList)


        UpdateView()

    End Sub

    Friend Sub UpdateView()
        ' A Static local keeps its value between calls, so a refresh triggered while one is
        ' running returns at once instead of rebuilding the list twice.
        Static bBusy As Boolean

        ' A hidden form is not filled; Show fills it after making it visible.
        If Not oForm.Visible Then Exit Sub
        If bBusy Then Exit Sub
        bBusy = True
        lvWorkplaceList.BeginUpdate()

        'Get list of workplaces
        lInitWorkplaceList()

        'remove all lines
        lvWorkplaceList.Items.Clear()

        'Fill List with workplaces
        lFillList()


        ' Bug_ID: 1468, 1469
        lvWorkplaceList.EndUpdate()
        bBusy = False

    End Sub

#Region "ListView"
    Private ReadOnly Property lvWorkplaceList() As Windows.Forms.ListView
        Get
            lvWorkplaceList = oForm.lvWorkplaceList
        End Get
    End Property

    ''' <summary>
    ''' Numbering runs on across stations: if the first station has three workplaces, the first
    ''' workplace of the next station gets 4.
    ''' </summary>
    Private Sub lFillList()
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim lNumber As Integer = 0

        oCApp.SetHourglass(True)

        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                lNumber += 1
                Call lFillLine(oWorkplace, lNumber)
            Next oWorkplace
        Next oStation

        oCApp.SetHourglass(False)

    End Sub

    ''' <summary>
    ''' The item text is the workplace's sOIDReal, placed in column 0, which
    ''' lLoadListViewColumnWidth hides with width 0.
    ''' </summary>
    Private Sub lFillLine(ByRef oWorkplace As CD_Workplace, ByVal lNumber As Integer)

        Dim oItem As Windows.Forms.ListViewItem

        'Add Item
        oItem = New Windows.Forms.ListViewItem(oWorkplace.sOIDReal())


        'Col 1 = Real Sequence No.
        oItem.SubItems.Add(CStr(lNumber))
        'Col 2 = Number
        oItem.SubItems.Add(CStr(lNumber))

        'col 3 = Station Name 
        oItem.SubItems.Add(oWorkplace.oStation.sName & " " & oWorkplace.oWorkArea.GetName)

        'Col 4 = GrossTime
        If oWorkplace.GetActiveRelWPList.GetGrossTime = 0 Then
            oItem.SubItems.Add("")
        Else
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetActiveRelWPList.GetGrossTime, "0.00"))
        End If


        'COl 5 = net time
        If oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED) = 0 Then
            oItem.SubItems.Add("")
        Else
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetActiveRelWPList.GetNetTime(enumTimeSumType.TST_WEIGHTED), "0.00"))
        End If


        'Col 6 = Idle Time
        If oWorkplace.GetActiveRelWPList.GetIdleTime(enumTimeSumType.TST_WEIGHTED) = 0 Then
            oItem.SubItems.Add("")
        Else
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetActiveRelWPList.GetIdleTime(enumTimeSumType.TST_WEIGHTED), "0.00"))
        End If

        'Col 7 = Utilisation
        If oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED) = 0 Then
            oItem.SubItems.Add("")
        Else
            ' Utilisation is a fraction turned into a percent with one decimal, for example 0.853
            ' becomes 85.3.
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_WEIGHTED) * 100, "0.0"))
        End If

        'Col 8 = Utilisation at 100%
        If oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_MAXCAR) = 0 Then
            oItem.SubItems.Add("")
        Else
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetUtilisation(oCDAta.GetActiveModel, enumTimeSumType.TST_MAXCAR) * 100, "0.0"))
        End If

        'Col 9 = Walkway Length
        If Math.Round(oWorkplace.GetActiveRelWPList.GetWalkWayLength, 2) = 0 Then
            oItem.SubItems.Add("")
        Else
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetActiveRelWPList.GetWalkWayLength, "0.00"))
        End If


        'Col 10 = Walkway Time
        If Math.Round(oWorkplace.GetActiveRelWPList.GetWalkWayLength, 2) = 0 Then
            oItem.SubItems.Add("")
        Else
            ' Walkway time is length divided by the walk speed setting and then by 60; a length of
            ' 120 with a speed of 1 gives 2.00.
            oItem.SubItems.Add(VB6.Format(oWorkplace.GetActiveRelWPList.GetWalkWayLength / oCDAta.oCSettings.oWalkways.dWalkSpeed / 60, "0.00"))
        End If

        'Unbold Font
        oItem.Font = New Font(oItem.Font, oItem.Font.Style And Not FontStyle.Bold)

        'Add the line
        lvWorkplaceList.Items.Add(oItem)

    End Sub

    ''' <summary>
    ''' Rebuilds the eleven columns from scratch; their order must match the order in which
    ''' lFillLine adds sub-items.
    ''' </summary>
    Private Sub lFormatCols()
        With lvWorkplaceList
            .Tag = ""
            .FullRowSelect = True
            .View = Windows.Forms.View.Details
            .GridLines = True

            .Items.Clear()
            .Font = New Font(.Font, .Font.Style Or FontStyle.Bold)
            .Columns.Clear()


            ' The first column holds the workplace identifier and is kept at width 0, so it is not
            ' translated.
            .Columns.Add("sOID")
            ' A width of -1 asks the ListView to size the column to its content.
            .Columns.Add(TT("Seq."), -1, Windows.Forms.HorizontalAlignment.Center)
            .Columns.Add(TT("No."), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Station"), -1, Windows.Forms.HorizontalAlignment.Left)
            .Columns.Add(TT("Time [min]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Net Time [min]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Idle Time [min]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Utilization [%]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Utilization at 100% [%]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Walkway [m]"), -1, Windows.Forms.HorizontalAlignment.Right)
            .Columns.Add(TT("Walkway [min]"), -1, Windows.Forms.HorizontalAlignment.Right)

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds m_collWorkPlace in line order with a running index starting at 0, the default value
    ''' of lcount.
    ''' </summary>
    Private Sub lInitWorkplaceList()

        'Erases all information from oWorkplace -collection
        Dim lcount As Integer
        m_collWorkPlace.RemoveAll()
        If oCDAta.oLine.collStations.Count > 0 Then


            For Each oStation As CD_Station In oCDAta.oLine.collStations


                For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                    m_collWorkPlace.AddReference(oWorkplace, lcount, True)
                    lcount = lcount + 1

                Next

            Next
        End If

    End Sub


    Private Sub lRemoveAll()
        Dim i As Integer

        m_dictScreenObjects.Clear()

        For i = lvWorkplaceList.Items.Count - 1 To 0 Step -1
            If Not lvWorkplaceList.Items.Count = 0 Then
                lvWorkplaceList.Items.Remove(lvWorkplaceList.Items(i))
            End If

        Next

    End Sub


#End Region

    ''' <summary>
    ''' Widths are looked up by form name, list name and column header text; -1 means no stored
    ''' width and leaves the column as it is. Because headers pass through TT, the key follows the
    ''' displayed text.
    ''' </summary>
    Private Sub lLoadListViewColumnWidth(ByVal oForm As Form, ByVal lvListView As ListView)

        ' Bug_ID: 1536
        Dim lWidth As Integer = -1

        For Each Column As Windows.Forms.ColumnHeader In lvListView.Columns
            lWidth = LoadColumnWidth(oForm.Name, lvListView.Name, Column.Text)
            If (lWidth <> -1) Then
                lvListView.Columns(Column.Index).Width = lWidth
            End If
        Next

        ' Column 0 is always forced hidden after any stored widths have been applied.
        lvListView.Columns(0).Width = 0
    End Sub
    Private Sub lOptimizeColumnWidth(ByVal lvWPList As System.Windows.Forms.ListView)

        For Each clmCol As ColumnHeader In lvWPList.Columns
            ' Column 0 is skipped so the hidden identifier column is not widened again.
            If Not clmCol.Index = 0 Then
                clmCol.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            End If
        Next
    End Sub

End Class
