' Lets the user assign working units to stations. The ListView holds every unit from WorkingUnits,
' and the TreeView shows each station from Stations, plus each of its direct child stations, as a
' root node with its unit slots beneath. Dragging a list item onto a station node fills that
' station's first unassigned slot (GroupIndex -1), appending a slot through a new workplace when
' none is free; dropping onto a unit node overwrites that slot; deleting an assignment puts a
' dummy back. The property setters keep the lists they receive, so every edit acts on the caller's
' objects. OK runs the parallel-pattern check, then the unassigned-unit warning, and only then
' sets Tag to "OK" and hides the form; Cancel sets "CANCEL" without checks.
Imports Selveto.ALB.WorkingUnitAssignment

Public Class DlgWorkingUnitAssignment
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Thrown by GetStationFromTreeNode when neither the node's Tag nor its parent's Tag is a
    ''' Station; DragDrop, UpdateStationChildren and UpdateStationChildrenAfterAddingWorkingUnit
    ''' catch it and do nothing.
    ''' </summary>
    Private Class DragDropException
        Inherits System.ApplicationException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Both lists start empty so the dialog can load without the properties being set; the setters
    ''' store the given reference rather than a copy, so additions and removals here change the
    ''' caller's lists.
    ''' </summary>
    Private m_Stations As New List(Of Station)
    Private m_WorkingUnits As New List(Of WorkingUnit)

    ''' <summary>
    ''' All Stations which get or sets to this property the Show-Function
    ''' would use to display itself in the tree View
    ''' </summary>
    Public Property Stations() As List(Of Station)
        Get
            Return m_Stations
        End Get
        Set(ByVal value As List(Of Station))
            m_Stations = value
        End Set
    End Property

    ''' <summary>
    ''' All WorkingUnits which get or set to this list, the Show Function
    ''' connects with the workingUnit Dialog(maybe to create or edit a working unit)
    ''' </summary>
    Public Property WorkingUnits() As List(Of WorkingUnit)
        Get
            Return m_WorkingUnits
        End Get
        Set(ByVal value As List(Of WorkingUnit))
            m_WorkingUnits = value
        End Set
    End Property

    ''' <summary>
    ''' Check before leaving that all assignments are correct
    ''' </summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' The pattern check runs first and shows its own message; only if it passes is the user
        ' asked about unassigned units, and a False from either leaves the dialog open.
        If Not Me.IsParallelCheckOK Then Exit Sub
        If Not Me.WarnedUserContinuesOK Then Exit Sub

        ' Hide keeps the form object and its Tag available after the dialog disappears.
        Me.Tag = "OK"
        Me.Hide()
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Tag = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub DlgWorkingUnitAssignment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TW(Me, Nothing)
        ' Both views are built from whatever Stations and WorkingUnits hold at load time, so the
        ' properties must be set before the form is shown.
        Me.LoadListView()
        Me.LoadTreeView()
    End Sub


    ''' <summary>
    ''' New Working Unit from Dialog
    ''' </summary>
    Private Sub buttonWUNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonWUNew.Click
        Dim dlg As New DlgWorkingUnit(Me.m_WorkingUnits)
        If gShowDialog(dlg) Then

            ' Use new procedure
            Dim neueWU As WorkingUnit

            ' The first option makes a Worker; any other choice makes a Machine.
            If dlg.RadioButton1.Checked Then
                neueWU = New Worker
            Else
                neueWU = New Machine
            End If

            neueWU.Name = dlg.TextBoxName.Text
            ' Every unit created here gets this same translated ID text; the check before closing
            ' matches units that share an ID by reference.
            neueWU.ID = String.Format(TT("new working unit"))
            ' The new unit sits at no station until it is dragged onto one, so only the list view
            ' needs rebuilding.
            Me.m_WorkingUnits.Add(neueWU)

            Me.UpdateListView()
        Else
            ' Nichts.
            dlg.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Edit the selected Working Unit
    ''' </summary>
    Private Sub buttonWUEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWUEdit.Click
        If Me.listViewWorkingUnit.SelectedItems.Count = 0 Then
            MessageBox.Show(TT("You must select a working unit first"), TT("Select Working Unit"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            ' Only the first selected item is edited; its Tag must hold the WorkingUnit, as the
            ' cast requires.
            Dim lvItem As ListViewItem = Me.listViewWorkingUnit.SelectedItems.Item(0)
            Dim wu As WorkingUnit = DirectCast(lvItem.Tag, WorkingUnit)

            Dim dlg As New DlgWorkingUnit(Me.m_WorkingUnits)
            dlg.Text = TT("Edit Working Unit")
            dlg.TextBoxName.Text = wu.Name
            ' GroupIndex 0 checks the first option and 1 the second; any other value, such as the
            ' -1 of unassigned slots, leaves the options as the dialog sets them.
            Select Case wu.GroupIndex
                Case 0
                    dlg.RadioButton1.Checked = True
                Case 1
                    dlg.RadioButton2.Checked = True
            End Select

            ' Both options are disabled, so the unit's kind stays fixed and only its name can
            ' change.
            dlg.RadioButton1.Enabled = False
            dlg.RadioButton2.Enabled = False

            If gShowDialog(dlg) Then
                wu.Name = dlg.TextBoxName.Text
            End If

            ' Both views are refreshed even after Cancel, since the unit's name also appears under
            ' every station node it occupies.
            Me.UpdateListView()
            Me.UpdateTreeView()

        End If
    End Sub

    Private Sub listViewWorkingUnit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listViewWorkingUnit.KeyDown
        ' Delete and Backspace both remove the selected unit, subject to DeleteWorkingUnit's check
        ' that no station still uses it.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            Me.DeleteWorkingUnit()
        End If
    End Sub

    Private Sub buttonWUDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWUDelete.Click
        Me.DeleteWorkingUnit()
    End Sub

    ''' <summary>
    ''' Delete station assignment
    ''' </summary>
    Private Sub treeViewStations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treeViewStations.KeyDown
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            Me.DeleteAssignment()
        End If
    End Sub

    ''' <summary>
    ''' Delete station assignment
    ''' </summary>
    Private Sub buttonDeleteStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDeleteStation.Click
        Me.DeleteAssignment()
    End Sub
#Region "Drag and Drop Listview"
    ''' <summary>
    ''' Enable Drag And DROP
    ''' </summary>
    Private Sub listViewWorkingUnit_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles listViewWorkingUnit.ItemDrag
        Dim listView1 As ListView = DirectCast(sender, ListView)
        ' The selected item becomes the drag data; its Tag carries the WorkingUnit that the tree's
        ' DragOver and DragDrop read back.
        Dim item As ListViewItem = listView1.SelectedItems(0)

        ' Start the drag-and-drop operation, with the item being dragged as the data.
        listView1.DoDragDrop(item, DragDropEffects.Link)
    End Sub

    ''' <summary>
    ''' Check if Escape was pressed 
    ''' </summary>
    Private Sub listViewWorkingUnit_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles listViewWorkingUnit.QueryContinueDrag

        ' Escape aborts the drag, so no DragDrop reaches the tree.
        If e.EscapePressed = True Then
            e.Action = DragAction.Cancel
        End If
    End Sub


#End Region

#Region "Drag and Drop TreeView"

#Region "DragDrop"

    ''' <summary>
    ''' Insert Working unit properly
    ''' </summary>
    Private Sub treeViewStations_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeViewStations.DragDrop
        Try
            Dim item As ListViewItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
            ' The drop point arrives in screen coordinates and must be mapped to the tree's client
            ' area before hit-testing.
            Dim node As TreeNode = treeViewStations.GetNodeAt(treeViewStations.PointToClient(New Point(e.X, e.Y)))
            Dim targetStation As Station = GetStationFromTreeNode(node)
            Dim wu As WorkingUnit = DirectCast(item.Tag, WorkingUnit)

            ' A station that already holds the unit gets nothing, matching DragOver, which shows
            ' no effect in that case.
            If (targetStation.ListWorkingUnits.Contains(wu)) Then
                Exit Sub
            End If

            ' A station node fills its first unassigned slot; a unit node gives its slot to the
            ' dragged unit, and the displaced unit stays in the list of working units.
            If TypeOf node.Tag Is Station Then
                InsertWUatStation(targetStation, wu)
            ElseIf TypeOf node.Tag Is WorkingUnit Then
                ReplaceTargetNode(node, targetStation, wu)
            Else
                Return
            End If

            ' For a unit node, GetStationFromTreeNode resolves the parent station, so the target
            ' station's unit nodes are redrawn either way.
            UpdateStationChildren(node)

        Catch ex As DragDropException
        End Try
    End Sub

    ''' <summary>
    ''' Test whether drop is allowed
    ''' </summary>
    Private Sub treeViewStations_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeViewStations.DragOver
        Try
            ' Only ListViewItem drags are judged; other data leaves e.Effect unchanged.
            If e.Data.GetDataPresent(GetType(ListViewItem)) Then
                'Hinweis: Hier wird testen, ob das aktuelle Objekt "unter" dem Mauszeiger was zur Aufnahme liegt.
                Dim node As TreeNode = treeViewStations.GetNodeAt(treeViewStations.PointToClient(New Point(e.X, e.Y)))
                If node Is Nothing Then
                    e.Effect = DragDropEffects.None
                    Return
                End If

                'Hinweis: Hier wird festgelegt, ob das Ablegen von dragd & dropped Objekt (feat. e.Effect = DragDropEffects.Move) erlaubt ist.
                Dim item As ListViewItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                ' A root node whose Tag is not a Station has no parent, so this lookup throws and
                ' the catch below sets the effect to None.
                Dim targetStation As Station = GetStationFromTreeNode(node)
                Dim wu As WorkingUnit = DirectCast(item.Tag, WorkingUnit)

                If targetStation.ListWorkingUnits.Contains(wu) Then
                    e.Effect = DragDropEffects.None
                    Return
                End If

                'Hinweis: Hier wird auch über e.Effect "gesteuert" was für ein spezielles Mous-Symbol angezeigt/aktiviert werden soll!!!
                e.Effect = DragDropEffects.Link
            End If

        Catch ex As Exception
            e.Effect = DragDropEffects.None
        End Try
    End Sub


#End Region


#Region "Delete"


    ''' <summary>
    ''' Delete selected Assignment from selected Station
    ''' (maybe only one node or all children if selected is a station)
    ''' When deleteAll, every Child should deleted
    ''' </summary>
    Private Sub DeleteAssignment()
        Dim node As TreeNode = treeViewStations.SelectedNode
        If node Is Nothing Then Return

        ' Station nodes are ignored, so a whole station is never cleared from here; only a single
        ' unit node under a station is handled.
        If TypeOf node.Tag Is Station Then
            Return
        End If

        Dim wu As WorkingUnit = DirectCast(node.Tag, WorkingUnit)
        ' Unit nodes sit directly under a station node, whose Tag supplies the owning station.
        Dim s As Station = DirectCast(node.Parent.Tag, Station)

        ' Find in working Unit list and replace with DummyWU
        Dim idx As Integer = s.ListWorkingUnits.IndexOf(wu)
        ' Writing a fresh dummy into the same index keeps the slot count and positions, which the
        ' parallel-pattern check compares across stations.
        s.ListWorkingUnits(idx) = DummyWU.Create

        ' Re-evaluates the station's pattern; the returned flag is discarded here.
        s.IsAssignmentPatternOK()

        Me.UpdateStationChildren(node)
    End Sub

    Private Function DeleteWorkingUnit(ByVal wu As WorkingUnit) As Boolean

        ' Find in working Unit list ID => TESTFUNKTION
        For Each s As Station In Me.m_Stations
            ' Any top-level station or direct child station that lists the unit blocks removal;
            ' deeper levels are not searched.
            If s.ListWorkingUnits.Contains(wu) Then
                Return False
            End If
            For Each child As Station In s.Stations
                If child.ListWorkingUnits.Contains(wu) Then
                    Return False
                End If
            Next
        Next

        ' Removes through the property, so the list the caller supplied loses the unit.
        Me.WorkingUnits.Remove(wu)
        Return True

    End Function

    Private Sub DeleteWorkingUnit()
        If Me.listViewWorkingUnit.SelectedItems.Count = 0 Then
            MessageBox.Show(TT("You must select a working unit first"), TT("Select Working Unit"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If

        Dim lvItem As ListViewItem = Me.listViewWorkingUnit.SelectedItems.Item(0)
        ' Group and index are taken before the rebuild so that UpdateListViewSelection can select
        ' a neighbour in the same group afterwards.
        Dim grp As ListViewGroup = lvItem.Group
        Dim idx As Integer = Me.listViewWorkingUnit.SelectedIndices.Item(0)

        Dim wu As WorkingUnit = DirectCast(lvItem.Tag, WorkingUnit)
        If Not Me.DeleteWorkingUnit(wu) Then
            ' MESSAGEBOX RETURN
            MessageBox.Show(TT("Delete not possible. Working unit is still connected to a station."), TT("Information"))
            Return
        End If

        Me.UpdateListView()
        Me.UpdateListViewSelection(idx, grp)

    End Sub

    Private Sub UpdateStationChildren(ByVal targetStation As TreeNode)

        Try
            Dim s As Station = Me.GetStationFromTreeNode(targetStation)
            s.UpdateChildrenGraphic()
        Catch ex As DragDropException
        End Try
    End Sub

    Private Sub UpdateListViewSelection(ByVal selectionIndex As Integer, ByVal group As ListViewGroup)
        If Me.listViewWorkingUnit.Items.Count > 0 Then
            ' After removal, the old index points at the following item. Example: deleting the
            ' last of three items leaves index 2 with a count of 2, so it steps back to 1. If the
            ' item now at that index belongs to another group, it also steps back, keeping the
            ' selection in the deleted unit's group where possible.
            If selectionIndex = Me.listViewWorkingUnit.Items.Count Then
                selectionIndex -= 1
            ElseIf Not Me.listViewWorkingUnit.Items.Item(selectionIndex).Group.Equals(group) Then
                selectionIndex -= 1
            End If
            ' Clamps at 0 for the case where the first item was removed.
            If selectionIndex < 0 Then selectionIndex = 0

            Me.listViewWorkingUnit.Items.Item(selectionIndex).Selected = True
        End If
    End Sub
#End Region

#Region "LoadListview"
    Private Sub LoadListView()
        Me.listViewWorkingUnit.SmallImageList = Me.localImages
        ' The image list and comparer are set once; each later rebuild adds its items with this
        ' comparer in place.
        Me.listViewWorkingUnit.ListViewItemSorter = New ListViewWorkingUnitComparer

        Me.UpdateListView()
    End Sub
    ''' <summary>
    ''' Fill Listview new with all working units
    ''' </summary>
    Private Sub UpdateListView()
        ' Clear removes columns as well as items, so the single column is re-added on every
        ' rebuild; BeginUpdate and EndUpdate hold off redrawing until the list is complete.
        Me.listViewWorkingUnit.BeginUpdate()

        ' Leeren 
        Me.listViewWorkingUnit.Clear()
        ' neu adden
        Me.listViewWorkingUnit.Columns.Add("1.Spalte", -2, HorizontalAlignment.Left)

        For Each wu As WorkingUnit In Me.m_WorkingUnits
            Dim lvi As ListViewItem = wu.GetListViewItem(Me.listViewWorkingUnit)
            ' Units for which GetListViewItem returns Nothing are left out of the view but stay in
            ' WorkingUnits.
            If Not (lvi Is Nothing) Then
                Me.listViewWorkingUnit.Items.Add(lvi)
            End If
        Next

        Me.listViewWorkingUnit.EndUpdate()
    End Sub
#End Region

#End Region

#Region "TreeView"
#Region "LoadTreeview"
    ''' <summary>
    ''' Initial Function
    ''' </summary>
    Private Sub LoadTreeView()

        Me.treeViewStations.ImageList = Me.localImages
        Me.InitializeTreeView()
    End Sub

    ''' <summary>
    ''' Fill Treeview with all Stations
    ''' </summary>
    Private Sub InitializeTreeView()
        Try
            Me.treeViewStations.BeginUpdate()
            ' Erst leeren
            Me.treeViewStations.Nodes.Clear()
            ' Each station and each of its direct child stations becomes a root node side by side;
            ' child stations are not nested under their parent.
            For Each s As Station In Me.m_Stations
                Dim sTN As TreeNode = s.GetTreeNode()
                Me.treeViewStations.Nodes.Add(sTN)
                For Each child As Station In s.Stations
                    Dim cTN As TreeNode = child.GetTreeNode()
                    Me.treeViewStations.Nodes.Add(cTN)
                Next
            Next


            Me.treeViewStations.ExpandAll()

            ' With no stations, Nodes.Item(0) throws ArgumentOutOfRangeException, which the catch
            ' below absorbs.
            Me.treeViewStations.Nodes.Item(0).EnsureVisible()
            Me.treeViewStations.EndUpdate()

        Catch ex As ArgumentOutOfRangeException
            'Nothing todo
        End Try


    End Sub

    ''' <summary>
    ''' Replace WorkingUnits with DummyWU
    ''' </summary>
    Private Sub UpdateTreeView()
        Me.treeViewStations.BeginUpdate()
        ' Refreshes the unit nodes of every root node, that is, of each station and child station.
        For Each node As TreeNode In Me.treeViewStations.Nodes
            Me.UpdateStationChildren(node)
        Next
        Me.treeViewStations.EndUpdate()
    End Sub
#End Region

#Region "Insert WU"
    Private Function GetStationFromTreeNode(ByVal node As TreeNode) As Station
        Dim s As Station = Nothing

        ' A station node yields its own station and a unit node its parent's; anything else raises
        ' DragDropException.
        If TypeOf node.Tag Is Station Then
            s = DirectCast(node.Tag, Station)
        ElseIf TypeOf node.Parent.Tag Is Station Then
            s = DirectCast(node.Parent.Tag, Station)
        Else
            Throw New DragDropException(TT("Don't get the station from the tree node"))
        End If

        Return s
    End Function

    Private Sub InsertWUatStation(ByVal s As Station, ByVal wu As WorkingUnit)

        ' Find Dummy
        Dim idx As Integer = s.ListWorkingUnits.FindIndex(AddressOf Me.UnassignedPredicate)
        ' With no unassigned slot left, CheckWorkplaceAmount may append a dummy, and the search is
        ' repeated to find it.
        If idx = -1 Then
            ' If Dummy not appending to List, then overwrite DummyManual too
            Me.CheckWorkplaceAmount(s)

            idx = s.ListWorkingUnits.FindIndex(AddressOf Me.UnassignedPredicate)
        End If

        s.ListWorkingUnits.Item(idx) = wu

        s.IsAssignmentPatternOK()

        ' Only when the slot index is above 4, e.g. the sixth slot at index 5, is the station's
        ' node rebuilt through UpdateChildrenGraphicAfterAddingWorkingUnit; the drop handler's
        ' UpdateStationChildren call redraws in every case.
        If idx > 4 Then
            Me.UpdateTreeViewAfterAddingworkingUnit(s)
        End If

    End Sub

    Private Sub UpdateTreeViewAfterAddingworkingUnit(ByVal s As Station)
        Me.treeViewStations.BeginUpdate()
        For Each node As TreeNode In Me.treeViewStations.Nodes
            ' Nodes are matched by their text against the station name, so every root node showing
            ' that name is refreshed.
            If node.Text = s.Name Then
                Me.UpdateStationChildrenAfterAddingWorkingUnit(node)
            End If
        Next
        Me.treeViewStations.EndUpdate()
    End Sub

    Private Sub UpdateStationChildrenAfterAddingWorkingUnit(ByVal targetStation As TreeNode)
        Try
            Dim s As Station = Me.GetStationFromTreeNode(targetStation)
            s.UpdateChildrenGraphicAfterAddingWorkingUnit()
        Catch ex As DragDropException
        End Try
    End Sub


    Private Function CheckWorkplaceAmount(ByVal s As Station)

        For Each o As CD_Station In oCDAta.oLine.collStations.IncludingParallelStations

            ' The dialog's station is matched by name to the line's station data, parallel
            ' stations included; each match gets its own new workplace.
            If s.Name = o.sName Then


                ' "!!! NO Manual Locked und andere, router sagt dann irgendwas!
                Dim manual_locked As enumLockStatus = enumLockStatus.SS_MANUALLYLOCKED
                Dim Ressourcen_Min As Integer = 1
                Dim Ressoures_Max As Integer = 0

                Dim Seite As enumSide = enumSide.S_RIGHT

                Dim configuration As enumConfiguration = enumConfiguration.PT_WORKER

                ' One temporary OID serves as both identifiers of the new workplace, which is
                ' built on a clone of the allowed work area for the worker configuration.
                Dim strWorkplaceOID As String = oCDataMan.GetTempOID
                Dim oWA As CD_WorkArea = oCDAta.colAllowedWorkAreas.GetItemByPT(configuration).Clone


                Dim oWP As New CD_Workplace

                oWP.Init(strWorkplaceOID, strWorkplaceOID, o, "", -1, -1, False)
                oWP.SetData(TT("Unassigned"), oWA, manual_locked, -1, -1, _
                            Ressourcen_Min, Ressoures_Max, Seite, True)

                o.collWorkPlace.AddReference(oWP, -1, False)

                ' A dummy is appended to the station's slots only when the new workplace has no
                ' working unit; with exactly one, nothing is appended, and with more,
                ' GetWorkingUnitPMS throws.
                Dim m_workingUnit As CD_WorkingUnit = Me.GetWorkingUnitPMS(oWP)
                Dim destinationWU As WorkingUnit = Nothing
                If m_workingUnit Is Nothing Then
                    destinationWU = DummyWU.Create
                    s.ListWorkingUnits.Add(destinationWU)
                End If

            End If

        Next

    End Function


    Private Shared Function GetWorkingUnitPMS(ByVal oWP As CD_Workplace) As CD_WorkingUnit

        Dim oWU As CD_WorkingUnit = Nothing

        ' More than one unit in a workplace throws NotInPMSmodeException; exactly one is returned
        ' from the collection at index 1; none returns Nothing.
        If oWP.collWorkers.Count > 1 Then
            Throw New NotInPMSmodeException(NotInPMSmodeException.GetTooManyWUinVirtualWPmessage())
        ElseIf oWP.collWorkers.Count = 1 Then
            oWU = oWP.collWorkers.Item(1)
        End If

        Return oWU

    End Function
    Private Shared Function UnassignedPredicate(ByVal wu As WorkingUnit) As Boolean
        ' GroupIndex -1 marks an unassigned slot; InsertWUatStation fills the first such slot.
        If wu.GroupIndex = -1 Then
            Return True
        End If
        Return False
    End Function
    Private Shared Sub ReplaceTargetNode(ByVal target As TreeNode, ByVal s As Station, ByVal wu As WorkingUnit)
        Dim targetwu As WorkingUnit = DirectCast(target.Tag, WorkingUnit)
        ' The target node's unit is located by IndexOf and overwritten in place, so the displaced
        ' unit loses this slot but remains in the dialog's list of working units.
        Dim idx As Integer = s.ListWorkingUnits.IndexOf(targetwu)
        s.ListWorkingUnits.Item(idx) = wu


        s.IsAssignmentPatternOK()
    End Sub

#End Region

#Region "Check Validation"
    Private Function IsParallelCheckOK() As Boolean
        Dim retval As Boolean = True

        'Check before leaving
        For Each s In Me.m_Stations
            If Not s.IsAssignmentPatternOK() Then
                retval = False
            End If
        Next


        If Not retval Then
            Dim title As String = TT("Please correct parallel stations")
            Dim msg As String = TT("There are parallel stations with a different number of assignments or assignments at different positions.")
            msg += vbCrLf
            msg += TT("These stations are marked. Please use the same assignment pattern for each parallel station.")

            MessageBox.Show(msg, title, MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Lists valid units that are not found at any station or direct child station, by ID, or by
    ''' reference where units share an ID. Cancel keeps the dialog open. This method only warns and
    ''' removes nothing.
    ''' </summary>
    Private Function WarnedUserContinuesOK() As Boolean
        Dim caption As String
        Dim message As String
        Dim dicIDtoWU As New Dictionary(Of String, WorkingUnit)
        Dim msg As String = ""

        ' Valid units from the stations and their direct children are collected by ID before the
        ' dialog's own units are tested against them.
        For Each s In Me.m_Stations
            InsertValidWorkingUnits(dicIDtoWU, s)

            For Each child As Station In s.Stations
                InsertValidWorkingUnits(dicIDtoWU, child)
            Next
        Next

        For Each wu In Me.m_WorkingUnits
            ' Invalid units are never listed, even when no station holds them.
            If wu.IsValid AndAlso Not Me.IsAssignedAtStation(wu, dicIDtoWU) Then
                msg += wu.Name + vbCrLf
            End If
        Next

        ' An empty name list means every valid unit was found, so the dialog may close without
        ' asking.
        If String.IsNullOrEmpty(msg) Then
            Return True
        End If

        message = TT("The following working units are not assigned to any station.") + vbCrLf
        message += TT("They will be deleted, when the Dialog is left.") + vbCrLf
        message += msg

        caption = TT("Working Units to be deleted")

        'MsgBox with Cancel
        If MessageBox.Show(message, caption, MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then

            ' Abbrechen und zurückkommen
            Return False

        End If

        Return True

    End Function

    Private Sub InsertValidWorkingUnits(ByRef dicIDtoWU As Dictionary(Of String, WorkingUnit), ByVal currentStation As Station)
        For Each wu In currentStation.ListWorkingUnits
            ' The first unit seen for an ID is kept and later ones with that ID are skipped, so
            ' the stored unit cannot be relied on when IDs repeat.
            If wu.IsValid AndAlso Not dicIDtoWU.ContainsKey(wu.ID) Then
                dicIDtoWU.Add(wu.ID, wu)
            End If
        Next

    End Sub

    ''' <summary>
    ''' An ID held by one unit only is matched by ID. Units sharing an ID are matched by reference.
    ''' </summary>
    Private Function IsAssignedAtStation(ByVal wu As WorkingUnit, ByVal dicIDtoWU As Dictionary(Of String, WorkingUnit)) As Boolean
        ' An ID found at no station means not assigned, whatever the count of units sharing it.
        If Not dicIDtoWU.ContainsKey(wu.ID) Then Return False
        Dim sameID As Integer = 0
        For Each other As WorkingUnit In Me.m_WorkingUnits
            If other.ID = wu.ID Then sameID += 1
        Next
        ' Example: two units created with the New button share the same ID text, and only one is
        ' placed at a station. The count is 2, so the reference scan below finds the placed unit
        ' and reports the other as unassigned.
        If sameID < 2 Then Return True
        For Each s As Station In Me.m_Stations
            For Each assigned As WorkingUnit In s.ListWorkingUnits
                If assigned Is wu Then Return True
            Next
            For Each child As Station In s.Stations
                For Each assigned As WorkingUnit In child.ListWorkingUnits
                    If assigned Is wu Then Return True
                Next
            Next
        Next
        Return False
    End Function
#End Region
#End Region


End Class
