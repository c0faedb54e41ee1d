' Shows a dialog listing the shelf templates from oCDAta.collShelfTemplates that fit either a
' material to be placed on a new shelf or every material already on an existing shelf. InitDialog
' fills the list and m_collShelves in the same order. OK turns the selected row's 1-based position
' into an index into that collection, stores the chosen template in m_oSelectedShelf and hides the
' form. The caller then reads oSelectedShelf and Tag. FormClosed empties all of this state.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class dlgChangeShelf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds references to the listed templates in the same order their rows were added, so row n
    ''' (counted from 1) is Item(n). Sorting or removing rows without changing this collection the
    ''' same way breaks that mapping.
    ''' </summary>
    Private m_collShelves As New CD_ShelfColl
    Private m_oSelectedShelf As New CD_Shelf

    ''' <summary>
    ''' Nothing after Cancel; after OK it is the template behind the selected row.
    ''' </summary>
    Friend ReadOnly Property oSelectedShelf() As CD_Shelf
        Get
            oSelectedShelf = m_oSelectedShelf
        End Get
    End Property


    ''' <summary>
    ''' When bNewShelf is True, oMatRelToInsert must be set, and when it is False, oShelfMatRelation
    ''' must be set, because each branch uses its argument without a check. Columns are added on
    ''' every call and are removed only by lvShelves.Clear in FormClosed.
    ''' </summary>
    Public Sub InitDialog(Optional ByRef bNewShelf As Boolean = False, Optional ByRef oMatRelToInsert As CD_MaterialRelation = Nothing, Optional ByRef oShelfMatRelation As CD_MaterialRelation = Nothing)

        Dim oItem As System.Windows.Forms.ListViewItem
        Dim i As Integer
        Dim k As Integer
        Dim oFilteredRelItem As CD_MaterialRelation
        Dim j As Integer
        Dim oCurrentShelfTemplate As CD_Shelf

        With lvShelves
            .Tag = ""
            .FullRowSelect = True
            .View = System.Windows.Forms.View.Details
            .Items.Clear()
            .Columns.Add(TT("Name"), 150, System.Windows.Forms.HorizontalAlignment.Center)
            .Columns.Add(TT("No. of levels"), 75, System.Windows.Forms.HorizontalAlignment.Center)
            .Columns.Add(TT("Standard shelf"), 75, System.Windows.Forms.HorizontalAlignment.Center)
            .Columns.Add(TT("Inner measures"), 75, System.Windows.Forms.HorizontalAlignment.Center)
            ' Columns 1 to 3 are sized to their header text, and column 0 keeps its fixed width of
            ' 150.
            .AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.HeaderSize)
            .AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
            .AutoResizeColumn(3, ColumnHeaderAutoResizeStyle.HeaderSize)
        End With

        oCApp.gCenterForm(Me)
        Icon = oCApp.frmmain.Icon

        TW(Me, ToolTip1)

        m_collShelves = New CD_ShelfColl

        ' Tag 0 means no row was chosen, and OK replaces it with the 1-based row position.
        Me.Tag = 0
        ' No result of the last showing: under Mono a set result closes the form again when OK hides it, and
        ' FormClosed clears the choice before the caller reads it.
        Me.DialogResult = System.Windows.Forms.DialogResult.None

        If bNewShelf Then
            Me.Text = TT("New shelf")
            frmContainer.Visible = True

            If IsSomething(oMatRelToInsert.oMaterial) Then
                lblName.Text = oMatRelToInsert.oMaterial.sName
            End If
            ' Unlike the name above, this reads oMaterial through oMatRelToInsert with no
            ' IsSomething check.
            lblDefaultShelf.Text = oMatRelToInsert.lDefaultShelfLevel

            lblPossibleShelves.Text = ""
            ' Level counts 1 to 10 are tested, and each one the container accepts is appended with
            ' ", ". For example, counts 2 and 4 give "2, 4, ", which is trimmed below to "2, 4".
            ' Without a container the label stays empty.
            For i = 1 To 10
                If oMatRelToInsert.HasContainer Then
                    If oMatRelToInsert.oMaterial.oContainer.CanBePutIntoShelf(i) Then
                        lblPossibleShelves.Text = lblPossibleShelves.Text & i & ", "
                    End If
                End If
            Next

            If Strings.Right(lblPossibleShelves.Text, 2) = ", " Then
                lblPossibleShelves.Text = Strings.Left(lblPossibleShelves.Text, Len(lblPossibleShelves.Text) - 2)
            End If

            If oMatRelToInsert.HasContainer Then
                With oMatRelToInsert.oMaterial.oContainer.pGeometry
                    lblGeometry.Text = .Length & " x " & .Width & " x " & .Heigth
                End With
            End If

            ' The new-shelf layout is taller so the container frame fits above the list. Sizes are
            ' written in twips and converted to pixels.
            Me.Height = VB6.TwipsToPixelsY(5715)
            btnCancel.Top = VB6.TwipsToPixelsY(4680)
            btnOK.Top = VB6.TwipsToPixelsY(4680)
            lvShelves.Top = VB6.TwipsToPixelsY(2400)

        Else
            Label1.Top = VB6.TwipsToPixelsY(120)
            frmContainer.Visible = False
            Me.Text = TT("Change Shelf")
            Me.Height = VB6.TwipsToPixelsY(3750)
            btnCancel.Top = VB6.TwipsToPixelsY(2800)
            btnOK.Top = VB6.TwipsToPixelsY(2800)
            lvShelves.Top = VB6.TwipsToPixelsY(480)

        End If

        With oCDAta.collShelfTemplates
            If bNewShelf Then
                ' A template is listed only if the container accepts its level count and
                ' bPutIntoShelf with True returns SRV_OK. A material without a container therefore
                ' gets an empty list.
                For k = 1 To .Count
                    If oMatRelToInsert.HasContainer Then
                        If oMatRelToInsert.oMaterial.oContainer.CanBePutIntoShelf(.Item(k).lNumberOfLevels) And oMatRelToInsert.bPutIntoShelf(.Item(k), True) = enumShelfReturnValue.SRV_OK Then
                            oItem = lvShelves.Items.Add(.Item(k).sName)
                            ' A freshly added ListViewItem has one subitem, its own text, so the
                            ' Insert branches run here. The Text branches apply only if the item
                            ' already had more subitems.
                            If (oItem.SubItems.Count > 1) Then
                                oItem.SubItems(1).Text = .Item(k).lNumberOfLevels
                            Else
                                oItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Item(k).lNumberOfLevels))
                            End If
                            If (oItem.SubItems.Count > 2) Then
                                oItem.SubItems(2).Text = IIf(.Item(k).bIsStandardShelf, TT("yes"), TT("no"))
                            Else
                                oItem.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, IIf(.Item(k).bIsStandardShelf, TT("yes"), TT("no"))))
                            End If
                            If (oItem.SubItems.Count > 3) Then
                                oItem.SubItems(3).Text = .Item(k).pInnerGeometry.Length & " x " & .Item(k).pInnerGeometry.Width & " x " & .Item(k).pInnerGeometry.Heigth
                            Else
                                oItem.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Item(k).pInnerGeometry.Length & " x " & .Item(k).pInnerGeometry.Width & " x " & .Item(k).pInnerGeometry.Heigth))
                            End If
                            ' The reference is added right after its row so that list positions
                            ' and collection indices stay aligned.
                            m_collShelves.AddReference(oCDAta.collShelfTemplates.Item(k))
                        End If
                    End If
                Next k
            Else
                For k = 1 To .Count
                    ' A template is kept only if every material relation on every level of the
                    ' current shelf passes the same two checks as in new mode. Any relation
                    ' without a container rejects the template. A shelf holding no relations
                    ' leaves bOK True, so every template is listed.
                    Dim bOK As Boolean = True
                    For j = 1 To oShelfMatRelation.oShelf.lShelfLevelsCount
                        For Each oFilteredRelItem In oShelfMatRelation.oShelf(j)
                            If oFilteredRelItem.HasContainer Then
                                If Not (oFilteredRelItem.oMaterial.oContainer.CanBePutIntoShelf(.Item(k).lNumberOfLevels) And oFilteredRelItem.bPutIntoShelf(.Item(k), True) = enumShelfReturnValue.SRV_OK) Then
                                    bOK = False
                                End If
                            Else
                                bOK = False
                            End If
                        Next
                    Next

                    If bOK Then

                        oItem = lvShelves.Items.Add(.Item(k).sName)
                        If (oItem.SubItems.Count > 1) Then
                            oItem.SubItems(1).Text = .Item(k).lNumberOfLevels
                        Else
                            oItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Item(k).lNumberOfLevels))
                        End If
                        If (oItem.SubItems.Count > 2) Then
                            oItem.SubItems(2).Text = IIf(.Item(k).bIsStandardShelf, TT("yes"), TT("no"))
                        Else
                            oItem.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, IIf(.Item(k).bIsStandardShelf, TT("yes"), TT("no"))))
                        End If
                        If (oItem.SubItems.Count > 3) Then
                            oItem.SubItems(3).Text = .Item(k).pInnerGeometry.Length & " x " & .Item(k).pInnerGeometry.Width & " x " & .Item(k).pInnerGeometry.Heigth
                        Else
                            oItem.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Item(k).pInnerGeometry.Length & " x " & .Item(k).pInnerGeometry.Width & " x " & .Item(k).pInnerGeometry.Heigth))
                        End If
                        oCurrentShelfTemplate = .Item(k)
                        m_collShelves.AddReference(oCurrentShelfTemplate)

                    End If
                Next k
            End If
        End With

    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        ' FormClosed empties m_collShelves: under Mono the button's DialogResult (the form's CancelButton) closes
        ' the modal form before this handler runs.
        Me.Tag = 0
        ' Nothing tells the caller that the dialog was cancelled.
        m_oSelectedShelf = Nothing
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim lItemId As Integer = 0
        Dim bSelItem As Boolean
        Dim oItem As System.Windows.Forms.ListViewItem

        ' The loop counts rows up to and including the first selected one, so the first row gives
        ' 1, which matches the collection's first index. With no selection the count runs to the
        ' end and bSelItem stays False.
        For Each oItem In lvShelves.Items
            lItemId = lItemId + 1
            If oItem.Selected Then
                bSelItem = True
                Exit For
            End If
        Next

        If bSelItem Then
            Me.Tag = lItemId
            ' The reference is copied out before RemoveAll empties the collection.
            m_oSelectedShelf = m_collShelves.Item(lItemId)
            m_collShelves.RemoveAll()
            Me.Hide()
        Else
            ' The dialog stays open so the user can still pick a row or cancel.
            MsgBox(TT("No shelf selected!"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End If

        ' This runs whether or not a row was selected.
        labelGeom.Text = TT("Dimension")

    End Sub

    Private Sub dlgChangeShelf_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub dlgChangeShelf_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Tag ends up 0 unless OK stored a row position.
        If Me.Tag = Nothing Then
            Me.Tag = 0
        End If
        m_collShelves.RemoveAll()
        m_collShelves = Nothing
        m_oSelectedShelf = Nothing
        ' ListView.Clear removes columns as well as items, so the next InitDialog's Columns.Add
        ' does not duplicate headers.
        lvShelves.Clear()
    End Sub

    Private Sub lvShelves_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvShelves.DoubleClick
        ' A double-click goes through the same path as OK, including the no-selection message.
        btnOK_Click(btnOK, New System.EventArgs())
    End Sub

End Class
