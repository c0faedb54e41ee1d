Imports System
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Drop target provider for a ListView. The context is the model object of the row under the
''' cursor.
''' </summary>
Public Class ListViewDragDrop
    Implements IDragDropProvider

    Private ReadOnly m_oListView As ListView
    Private ReadOnly m_oListCmds As New List(Of ICommand)

    ''' <summary>
    ''' Initializes a new instance of the dragdrop-performer.
    ''' </summary>
    ''' <param name="oListView">Listview used by the provider.</param>
    ''' <param name="oListCmds">List of commands for drop-operations.</param>
    Public Sub New(ByVal oListView As ListView, ByVal oListCmds As IList(Of ICommand))

        If oListView Is Nothing Then
            Throw New ArgumentNullException("oListView")
        End If
        m_oListView = oListView

        If Not oListCmds Is Nothing Then
            ' Commands are copied, so later changes to the caller's list have no effect here.
            ' A Nothing list leaves no commands.
            m_oListCmds.AddRange(oListCmds)
        End If

    End Sub

    ''' <summary>
    ''' Determines, if the provider can check the allowed effect
    ''' during dragEnter or the command has to be prepared to execute
    ''' on dragOver.
    ''' </summary>
    ''' <remarks>Listview control can handle the drag and dropping in dragEnter event.</remarks>
    Public ReadOnly Property CheckEffectOnDragEnter() As Boolean Implements IDragDropProvider.CheckEffectOnDragEnter
        Get
            ' False puts the effect check on DragOver, so it is rechecked on each move.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns a list of commands that are available for the specified dragEvent.
    ''' </summary>
    ''' <param name="e">DragEvent.</param>
    ''' <returns>Returns a list of commands that are available for the specified dragEvent.</returns>
    Public Function GetCommands(ByVal e As System.Windows.Forms.DragEventArgs) As System.Collections.Generic.IList(Of ICommand) Implements IDragDropProvider.GetCommands
        ' A read-only wrapper is returned, so a caller cannot change the command set.
        Return m_oListCmds.AsReadOnly
    End Function

    ''' <summary>
    ''' Returns the dragdrop context for the given location.
    ''' </summary>
    ''' <param name="x">Position on the XAxis.</param>
    ''' <param name="y">Position on the YAxis.</param>
    ''' <returns>CD_Workplace or null.</returns>
    Public Function GetCursorContext(ByVal x As Integer, ByVal y As Integer) As Object Implements IDragDropProvider.GetCursorContext
        Dim item As ListViewItem = m_oListView.GetItemAt _
               (m_oListView.PointToClient(New Point(x, y)).X, m_oListView.PointToClient(New Point(x, y)).Y)


        If Not item Is Nothing Then
            ' In the container list the OID sits in the column at index 7. Other lists keep it
            ' in the item text.
            If m_oListView.Name = "lvcontainers" Then
                Return oCDAta.GetObjFromOID(item.SubItems(7).Text)
            Else : Return oCDAta.GetObjFromOID(item.Text)
            End If

        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Scrolls listview content if it is not fully visible.
    ''' </summary>
    ''' <param name="x">Position on the XAxis.</param>
    ''' <param name="y">Position on the Yaxis.</param>
    Public Sub ScrollOnDrag(ByVal x As Integer, ByVal y As Integer) Implements IDragDropProvider.ScrollOnDrag
        Dim item As ListViewItem = m_oListView.GetItemAt _
                (m_oListView.PointToClient(New Point(x, y)).X, m_oListView.PointToClient(New Point(x, y)).Y)
        ' Scrolls only when the cursor is over an item. EnsureVisible then brings that row
        ' fully into view, so hovering a partly visible row at the edge scrolls the list.
        If item IsNot Nothing Then
            item.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Handles the Pack bin image drag event.
    ''' </summary>
    ''' <param name="sender">Provides the listview, which is the objects drag source.</param>
    ''' <param name="e">Includes the drag event parameter.</param>
    Public Shared Sub DefaultItemDragHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)

        Dim ProcessRefs As New CD_ProcessColl()
        Dim lvProcesses As ListView = DirectCast(sender, ListView)

        'Get workplace to drop.
        For Each oldListViewItem As ListViewItem In lvProcesses.SelectedItems

            Dim oObject As Object = oCDAta.GetObjFromOID(oldListViewItem.Text)

            If Not oObject Is Nothing Then
                If TypeOf oObject Is CD_Process Then
                    'Add Process to collection
                    ProcessRefs.AddReference(CType(oObject, CD_Process), -1, False)
                End If
            End If

        Next
        ' No drag starts unless at least one selected row resolves to a CD_Process.
        If ProcessRefs.Count > 0 Then
            lvProcesses.DoDragDrop(New System.Windows.Forms.DataObject(ProcessRefs), DragDropEffects.Move)
        End If


    End Sub


    Public Shared Sub StandardProcessDragHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)

        Dim ProcessRefs As New List(Of CD_StandardProcess)
        Dim lvStandardProcesses As ListView = CType(sender, ListView)

        'Get workplace to drop.
        For Each oldListViewItem As ListViewItem In lvStandardProcesses.SelectedItems

            ' Standard processes come from the template library, not from oCDAta. They are
            ' offered with Copy, so the library entries stay in place.
            Dim oStandardProcess As CD_ProcessData = oTemplateLibrary.GetStandardProcessesByOID(oldListViewItem.Text)
            If Not oStandardProcess Is Nothing Then
                If TypeOf (oStandardProcess) Is CD_StandardProcess Then
                    ProcessRefs.Add(CType(oStandardProcess, CD_StandardProcess))
                End If
            End If

        Next
        If ProcessRefs.Count > 0 Then
            lvStandardProcesses.DoDragDrop(New System.Windows.Forms.DataObject(ProcessRefs), DragDropEffects.Copy)

        End If


    End Sub
    ''' <summary>
    ''' Handles the containers image drag event of the processlistview.
    ''' </summary>
    ''' <param name="sender">Provides the listview, which is the objects drag source.</param>
    ''' <param name="e">Includes the drag event parameter.</param>
    Public Shared Sub ContainersDragHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)

        Dim lvProcesses As ListView = CType(sender, ListView)
        Dim MaterialColl As New CD_MaterialRelationColl
        Dim CDDataList As New List(Of CD_MaterialRelation)

        'Get workplace to drop.
        For Each oldListViewItem As ListViewItem In lvProcesses.SelectedItems

            ' Rows with one subitem or fewer, and the first row, are never dragged.
            If oldListViewItem.SubItems.Count > 1 Then
                If Not oldListViewItem.Index = 0 Then


                    Dim MatRelation As Object = _
                                oCDAta.GetMatRelFromOID(oldListViewItem.SubItems(7).Text)
                    Dim CDData As CD_MaterialRelation = _
                                oCDAta.GetMatRelFromOID(oldListViewItem.SubItems(7).Text)

                    If Not MatRelation Is Nothing And Not CDData Is Nothing Then 'Mat Rel sind immer oD, da sie nicht gelöscht werden können.
                        If TypeOf (MatRelation) Is CD_MaterialRelation Then

                            ''Add Process to collection
                            MaterialColl.AddReference(CType(MatRelation, CD_MaterialRelation), False, False)
                            CDDataList.Add(CDData)

                        End If
                    End If
                End If
            End If

        Next
        If MaterialColl.Count > 0 Then

            ' The drag carries CDDataList, not MaterialColl. In this handler, MaterialColl is
            ' used only for the count check.
            lvProcesses.DoDragDrop(New System.Windows.Forms.DataObject(CDDataList), DragDropEffects.Move)

        End If


    End Sub
End Class
