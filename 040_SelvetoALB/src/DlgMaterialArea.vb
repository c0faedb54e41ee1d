' Shows a container area's material relations in a dialog, with shelves in one list view and free
' containers with their planned material area need in the other. Callers run InitDialog first,
' which builds the columns, caption and outside-corner button. LoadData then fills the rows and
' lays the dialog out through the resize code, which indexes the columns InitDialog creates, so
' the order matters. Under advanced material planning, the outside-corner button switches both
' lists between the area's own relations and those of its outside corner, and its caption records
' which view is shown. Double-clicking a row passes the object to oCViewController for editing and
' refreshes the shown need, while OK or Cancel leave "OK" or "UNDO" in Tag and hide the form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class dlgMaterialArea
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set by InitDialog and again by LoadData; the outside-corner toggle and the double-click
    ''' refresh read their relations from it.
    ''' </summary>
    Private m_oContainerArea As CD_ContainerArea

#Region "Property"

    Friend ReadOnly Property oContainerArea() As CD_ContainerArea
        Get
            Return m_oContainerArea
        End Get
    End Property

#End Region

    Private Sub btnAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAbbruch.Click
        ' Cancel only hides the form, so FormClosing does not run and the "UNDO" set here is what
        ' stays in Tag.
        Me.Tag = "UNDO"
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        Me.Tag = "OK"
        ' Tells FormClosing, if the form is later closed, to keep the "OK" result instead of
        ' overwriting it with "UNDO".
        IsClosedByOK = True
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Runs when the form is closed rather than hidden through the buttons; any close not preceded
    ''' by OK is recorded as "UNDO", and the flag is reset so the next showing starts from the
    ''' cancel default.
    ''' </summary>
    Private Sub dlgMaterialArea_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not IsClosedByOK Then
            Me.Tag = "UNDO"
        End If
        Me.Hide()
        IsClosedByOK = False
    End Sub
    Private Sub dlgMaterialArea_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        modMain.oCApp.gCenterForm(Me)
        TW(Me, Me.ToolTip1)
        Me.Icon = modMain.oCApp.frmmain.Icon
    End Sub

    ''' <summary>
    ''' While True, the resize handler skips all layout.
    ''' </summary>
    Private IsInitializing As Boolean
    Private IsClosedByOK As Boolean
    ''' <summary>
    ''' Must run before LoadData, because it creates the six container columns and four shelf
    ''' columns that the layout code indexes by position, and it clears any rows left from an
    ''' earlier use; columns are only ever added here, never removed.
    ''' </summary>
    Public Sub InitDialog(ByRef oContainerArea As CD_ContainerArea)

        IsClosedByOK = False
        m_oContainerArea = oContainerArea

        'Outside Corner Button deactivate if the Ocm collMat Count is 0
        If modMain.oFeature.IsAdvMatPlan Then
            ' With no outside-corner relations there is nothing to switch to, so the toggle starts
            ' disabled; only the double-click refresh enables it again.
            If oContainerArea.oOutsideCorner.collMatRelation.Count = 0 Then
                OCorMAbtn.Enabled = False
            End If
        End If

        'part information listview
        With Me.lvContainer
            .Tag = ""
            .FullRowSelect = True
            .View = View.Details
            .GridLines = True
            .Items.Clear()

            ' Bold is set on the list view so the column headers appear bold; each row added later
            ' strips it off again.
            .Font = New System.Drawing.Font(lvContainer.Font, lvContainer.Font.Style Or FontStyle.Bold)

            ' Column order is fixed: index 0 holds the OID, which is later hidden at width 0 but
            ' still read on double-click, and index 5 holds the planned need that the double-click
            ' handler rewrites.
            .Columns.Add(TT("ID"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Part number"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Part name"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Container Name"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Container geometry"), -1, HorizontalAlignment.Right)
            .Columns.Add(TT("Planned material area needs"), -1, HorizontalAlignment.Right)
        End With

        'shelf information listview
        With Me.lvShelfList
            .Tag = ""
            .FullRowSelect = True
            .View = View.Details
            .GridLines = True
            .Items.Clear()

            ' Built from lvContainer's font, which has already been made bold above, so both lists
            ' get bold headers.
            .Font = New System.Drawing.Font(lvContainer.Font, lvContainer.Font.Style Or FontStyle.Bold)

            .Columns.Add(TT("ID"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Number"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Name"), -1, HorizontalAlignment.Left)
            .Columns.Add(TT("Shelf geometry"), -1, HorizontalAlignment.Right)
        End With

        'Caption-Headline: Material Area Properties of ...
        Dim sSide As String
        ' If the side is neither left nor right, sSide stays Nothing and adds nothing to the
        ' caption beyond the separating space.
        If oContainerArea.eSide = enumSide.S_LEFT Then
            sSide = TT("Left")
        ElseIf oContainerArea.eSide = enumSide.S_RIGHT Then
            sSide = TT("Right")
        End If

        Me.Text = TT(Me.Text) & " " & oContainerArea.oStation.sName & " " & sSide

        ' The caption starts as "Outside Corner Information": the lists show the area's own
        ' relations, and the next click switches to the outside corner.
        If modMain.oFeature.IsAdvMatPlan Then
            OCorMAbtn.Visible = True
            OCorMAbtn.Text = TT("Outside Corner Information")
        Else
            OCorMAbtn.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Only appends rows, so both lists must be empty beforehand, as InitDialog or the double-click
    ''' handler leave them; calling it again without clearing would list every relation twice.
    ''' </summary>
    Public Sub LoadData(ByRef oContainerArea As CD_ContainerArea)
        m_oContainerArea = oContainerArea

        'fill shelf information listview
        For Each oMatRelation As CD_MaterialRelation In oContainerArea.collMatRelation
            ' Shelves of the area, each shown with its outer geometry as "length mm x width mm".
            If oMatRelation.bIsShelf Then
                Dim Item As System.Windows.Forms.ListViewItem = lvShelfList.Items.Add(oMatRelation.sOID)
                ' A new item takes the list view's bold font; masking out Bold keeps any other
                ' style while rows show in regular weight.
                Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                Item.SubItems.Add(oMatRelation.oShelf.sNumber)
                Item.SubItems.Add(oMatRelation.oShelf.sName)
                Item.SubItems.Add(oMatRelation.oShelf.pOuterGeometry.Length.ToString & " mm x " & oMatRelation.oShelf.pOuterGeometry.Width.ToString & " mm")
            End If
        Next

        'if shelves are in container, show containers which are nether in container areas nor in a shelf
        For Each oMatRelation As CD_MaterialRelation In oContainerArea.collMatRelation
            ' Only free containers are listed: those inside a shelf or flagged as not visible in
            ' the container area are skipped.
            If oMatRelation.bIsContainer And Not oMatRelation.bIsInShelf Then
                If oMatRelation.bIsVisibleInContainerArea Then
                    Dim Item As System.Windows.Forms.ListViewItem = lvContainer.Items.Add(oMatRelation.sOID)
                    Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                    ' A relation without material gets blank number and name cells, and one
                    ' without a container gets blank name and geometry cells, so every row keeps
                    ' six cells and index 5 stays the need column.
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sNumber, ""))
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sName, ""))
                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.sName)
                    Else
                        Item.SubItems.Add("")
                    End If

                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.pGeometry.Length.ToString & " mm x " & oMatRelation.oMaterial.oContainer.pGeometry.Width.ToString & " mm")
                    Else
                        Item.SubItems.Add("")
                    End If
                    ' Planned need comes from the relation's total size, e.g. a total length of
                    ' 1200 and width of 800 give "1200 mm x 800 mm".
                    Item.SubItems.Add(oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString.ToString & " mm")
                End If
            End If
        Next
        ' Lays out frames, lists and column widths for the current form size once the rows exist.
        dlgMaterialArea_Resize(Me, New System.EventArgs())

    End Sub


    ''' <summary>
    ''' Looks up the double-clicked container by the OID in the hidden first column and hands it to
    ''' the view controller as an edit action, then updates the planned-need cell, since the edit
    ''' may change the relation's total size.
    ''' </summary>
    Private Sub lvContainer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvContainer.DoubleClick
        Dim oMatRelation As CD_MaterialRelation
        Dim oAction As New CD_Action
        Dim oitem As System.Windows.Forms.ListViewItem
        oitem = lvContainer.SelectedItems(0)

        If IsSomething(oitem) Then
            If oitem.Text <> "" Then
                If IsSomething(oCViewController.GetObjectFromOID(oitem.Text)) Then
                    oAction.eAction = enumAction.A_EDIT
                    oAction.oObject = oCViewController.GetObjectFromOID(oitem.Text)
                    oCViewController.Modify(oAction)
                End If
            End If
        End If

        If oFeature.IsAdvMatPlan Then

            ' The caption tells which view is shown: "Outside Corner Information" means the area's
            ' own relations are listed, so the match is searched in collMatRelation.
            If OCorMAbtn.Text = TT("Outside Corner Information") Then

                For Each oMatRelation In oContainerArea.collMatRelation
                    If oMatRelation.bIsContainer Then
                        If oMatRelation.sOID = oitem.Text Then
                            lvContainer.SelectedItems(0).SubItems(5).Text = oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString & " mm"
                        End If
                    End If
                Next oMatRelation

                'Outside Corner Table Update
                lvContainer.Items.Clear()
                ' Both lists are rebuilt after the edit, so changes to which relations are
                ' shelves, free or visible show up, and the toggle is then enabled or disabled to
                ' match the outside corner's current relation count.
                lvShelfList.Items.Clear()
                LoadData(m_oContainerArea)

                If oContainerArea.oOutsideCorner.collMatRelation.Count > 0 Then
                    OCorMAbtn.Enabled = True
                Else
                    OCorMAbtn.Enabled = False
                End If

            ElseIf OCorMAbtn.Text = TT("Container Area Information") Then

                ' In the outside-corner view only the edited row's need cell is refreshed, from
                ' the outside corner's relations; LoadData is not called, because it would list
                ' the area's own relations under the outside-corner caption.
                For Each oMatRelation In oContainerArea.oOutsideCorner.collMatRelation
                    If oMatRelation.bIsContainer Then
                        If oMatRelation.sOID = oitem.Text Then
                            lvContainer.SelectedItems(0).SubItems(5).Text = oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString & " mm"
                        End If
                    End If
                Next oMatRelation

            End If
        Else

            'Arbeitsbereichsinhalt übernehmen
            For Each oMatRelation In oContainerArea.collMatRelation
                ' Without advanced material planning there is only the area's own view, so only
                ' the edited row's need cell is refreshed.
                If oMatRelation.bIsContainer Then
                    If oMatRelation.sOID = oitem.Text Then
                        lvContainer.SelectedItems(0).SubItems(5).Text = oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString & " mm"
                    End If
                End If
            Next oMatRelation

        End If


    End Sub

    ''' <summary>
    ''' Opens the double-clicked shelf for editing the same way; shelf rows show no derived need, so
    ''' nothing is refreshed afterwards.
    ''' </summary>
    Private Sub lvShelfList__DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvShelfList.DoubleClick
        Dim oitem As System.Windows.Forms.ListViewItem
        Dim oAction As New CD_Action
        oitem = Me.lvShelfList.SelectedItems(0)

        If IsSomething(oitem) Then
            If oitem.Text <> "" Then
                If IsSomething(oCViewController.GetObjectFromOID(oitem.Text)) Then
                    oAction.eAction = enumAction.A_EDIT
                    oAction.oObject = oCViewController.GetObjectFromOID(oitem.Text)
                    oCViewController.Modify(oAction)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Keeps the dialog at least 500 by 400 and then lays it out; the inner routine skips layout
    ''' for anything smaller than 499 by 399.
    ''' </summary>
    Private Sub dlgMaterialArea_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If IsInitializing Then Exit Sub
        If Me.Width < 500 Then Me.Width = 500
        If Me.Height < 400 Then Me.Height = 400
        dlgMaterialAreaResized(Me.WindowState)
    End Sub
    ''' <summary>
    ''' All positions derive from the form's size: the upper half holds the part frame and list, the
    ''' lower half the shelf frame and list, and the buttons sit a fixed distance above the bottom
    ''' edge. Halved heights are computed as Double and rounded to even on assignment, since Option
    ''' Strict is off; for example a height of 601 gives 230.5 for the part frame, stored as 230.
    ''' </summary>
    Private Sub dlgMaterialAreaResized(ByVal eWindowState As FormWindowState)
        Dim WidthSum, WidthTemp As Double
        If Me.Width < 499 Then
            Exit Sub
        ElseIf Me.Height < 399 Then
            Exit Sub
        End If

        '-------------------------PartInformation----------------------------
        Me.framePartInfo.Width = Me.Width - 25
        Me.framePartInfo.Height = Me.Height / 2 - 70

        '-------------------------lvContainer----------------------------
        Me.lvContainer.Width = Me.Width - 45
        ' For an 800 x 600 form the part frame becomes 775 x 230 and this list 755 x 200.
        Me.lvContainer.Height = Me.Height / 2 - 100

        ' Width 0 hides the OID column while its text stays available to the double-click lookup.
        Me.lvContainer.Columns(0).Width = 0
        Me.lvContainer.Columns(1).Width = 90
        Me.lvContainer.Columns(4).Width = 160
        Me.lvContainer.Columns(5).Width = 216
        WidthTemp = Me.lvContainer.Columns(1).Width + Me.lvContainer.Columns(4).Width + Me.lvContainer.Columns(5).Width

        ' The two name columns share what is left after the fixed 466 pixels and a 5-pixel margin:
        ' at a list width of 755 that is 284, so 142 each; an odd remainder such as 285 gives
        ' 142.5, which rounds to 142.
        WidthSum = Me.lvContainer.Width - WidthTemp
        WidthSum = WidthSum - 5

        Me.lvContainer.Columns(2).Width = WidthSum * 0.5
        Me.lvContainer.Columns(3).Width = WidthSum * 0.5

        '-------------------------ShelfInformation----------------------------
        Me.frameShelfInfo.Top = Me.Height / 2 - 50
        Me.frameShelfInfo.Width = Me.Width - 25
        Me.frameShelfInfo.Height = Me.Height / 2 - 60

        '-------------------------lvShelfInformation----------------------------
        Me.lvShelfList.Top = Me.Height / 2 - 30
        Me.lvShelfList.Width = Me.Width - 45
        Me.lvShelfList.Height = Me.Height / 2 - 90

        Me.lvShelfList.Columns(0).Width = 0
        Me.lvShelfList.Columns(1).Width = 150
        Me.lvShelfList.Columns(3).Width = 150
        WidthTemp = Me.lvShelfList.Columns(1).Width + Me.lvShelfList.Columns(3).Width

        ' The name column takes all width left after the two 150-pixel columns and the margin: 755
        ' - 300 - 5 = 450.
        WidthSum = Me.lvShelfList.Width - WidthTemp
        WidthSum = WidthSum - 5

        Me.lvShelfList.Columns(2).Width = WidthSum

        '-------------------------OK Button----------------------------
        Me.btnOK.Left = Me.Width - 180
        Me.btnOK.Top = Me.Height - 68

        '-------------------------Abbruch Button----------------------------
        Me.btnAbbruch.Left = Me.Width - 92
        Me.btnAbbruch.Top = Me.Height - 68

        '-------------------------OutsideCornerBtn----------------------------
        Me.OCorMAbtn.Left = 25
        Me.OCorMAbtn.Top = Me.Height - 74
    End Sub
    ''' <summary>
    ''' Swaps both lists between the area's own relations and its outside corner's. The caption
    ''' names the view a click switches to, so it is compared against the same TT results it was set
    ''' from and then set to the other one.
    ''' </summary>
    Private Sub OCorMAbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OCorMAbtn.Click
        Dim oMatRelation As CD_MaterialRelation

        'Clear ListView Items
        lvShelfList.Items.Clear()
        lvContainer.Items.Clear()

        If Me.OCorMAbtn.Text = TT("Container Area Information") Then

            'fill shelf information listview (Form Container Area Spalten)
            For Each oMatRelation In m_oContainerArea.collMatRelation
                If oMatRelation.bIsShelf Then
                    Dim Item As System.Windows.Forms.ListViewItem = lvShelfList.Items.Add(oMatRelation.sOID)
                    Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                    Item.SubItems.Add(oMatRelation.oShelf.sNumber)
                    Item.SubItems.Add(oMatRelation.oShelf.sName)
                    Item.SubItems.Add(oMatRelation.oShelf.pOuterGeometry.Length.ToString & " mm x " & oMatRelation.oShelf.pOuterGeometry.Width.ToString & " mm")
                End If
            Next

            ' Same filter as LoadData: free, visible containers only.
            For Each oMatRelation In m_oContainerArea.collMatRelation
                If oMatRelation.bIsContainer And Not oMatRelation.bIsInShelf And oMatRelation.bIsVisibleInContainerArea Then
                    Dim Item As System.Windows.Forms.ListViewItem = lvContainer.Items.Add(oMatRelation.sOID)
                    Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sNumber, ""))
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sName, ""))
                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.sName)
                    Else
                        Item.SubItems.Add("")
                    End If

                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.pGeometry.Length.ToString & " mm x " & oMatRelation.oMaterial.oContainer.pGeometry.Width.ToString & " mm")
                    Else
                        Item.SubItems.Add("")
                    End If

                    Item.SubItems.Add(oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString.ToString & " mm")

                End If
            Next
            ' The lists are back on the area's own relations, so the next click should offer the
            ' outside corner.
            Me.OCorMAbtn.Text = TT("Outside Corner Information")
        ElseIf Me.OCorMAbtn.Text = TT("Outside Corner Information") Then

            'Outside Corner Information Auswahl und Uebernahme

            'fill shelf information listview
            For Each oMatRelation In m_oContainerArea.oOutsideCorner.collMatRelation
                ' Shelves of the outside corner, formatted as in the area view.
                If oMatRelation.bIsShelf Then
                    Dim Item As System.Windows.Forms.ListViewItem = lvShelfList.Items.Add(oMatRelation.sOID)
                    Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                    Item.SubItems.Add(oMatRelation.oShelf.sNumber)
                    Item.SubItems.Add(oMatRelation.oShelf.sName)
                    Item.SubItems.Add(oMatRelation.oShelf.pOuterGeometry.Length.ToString & " mm x " & oMatRelation.oShelf.pOuterGeometry.Width.ToString & " mm")
                End If
            Next

            'if shelves are in container, show containers which are nether in container areas nor in a shelf
            For Each oMatRelation In m_oContainerArea.oOutsideCorner.collMatRelation
                ' Unlike the area view, outside-corner containers are listed whatever their
                ' bIsVisibleInContainerArea value.
                If oMatRelation.bIsContainer And Not oMatRelation.bIsInShelf Then
                    Dim Item As System.Windows.Forms.ListViewItem = lvContainer.Items.Add(oMatRelation.sOID)
                    Item.Font = New System.Drawing.Font(Item.Font, Item.Font.Style And Not FontStyle.Bold)
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sNumber, ""))
                    Item.SubItems.Add(If(IsSomething(oMatRelation.oMaterial), oMatRelation.oMaterial.sName, ""))
                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.sName)
                    Else
                        Item.SubItems.Add("")
                    End If

                    If oMatRelation.HasContainer Then
                        Item.SubItems.Add(oMatRelation.oMaterial.oContainer.pGeometry.Length.ToString & " mm x " & oMatRelation.oMaterial.oContainer.pGeometry.Width.ToString & " mm")
                    Else
                        Item.SubItems.Add("")
                    End If

                    Item.SubItems.Add(oMatRelation.GetTotalLength.ToString & " mm x " & oMatRelation.GetTotalWidth.ToString.ToString & " mm")
                End If
            Next
            ' The lists now show the outside corner, so the caption offers the way back; the
            ' double-click handler reads this caption to choose which collection to search.
            Me.OCorMAbtn.Text = TT("Container Area Information")
        End If
    End Sub
End Class
