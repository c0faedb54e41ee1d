Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports Lassalle.Flow

''' <summary>
''' Drop target provider for an AddFlow diagram. It resolves the node under the cursor to a
''' model object through the OID stored in the node's Tag.
''' </summary>
Public Class AddFlowDragDrop
    Implements IDragDropProvider

    Private ReadOnly m_oAddFlow As Lassalle.Flow.AddFlow
    Private ReadOnly m_oListCmds As New List(Of ICommand)

    ''' <summary>
    ''' Initializes a new instance of the dragdrop-performer.
    ''' </summary>
    ''' <param name="oAddFlow">AddFlow control used by the provider.</param>
    ''' <param name="oListCmds">List of commands for drop-operations.</param>
    Public Sub New(ByVal oAddFlow As Lassalle.Flow.AddFlow, ByVal oListCmds As IList(Of ICommand))

        If oAddFlow Is Nothing Then
            Throw New ArgumentNullException("oForm")
        End If
        m_oAddFlow = oAddFlow

        If Not oListCmds Is Nothing Then
            ' The commands are copied into a private list, so later changes to the caller's
            ' list do not alter this provider. A Nothing list leaves the provider with no
            ' commands.
            m_oListCmds.AddRange(oListCmds)
        End If

    End Sub

    ''' <summary>
    ''' Determines, if the provider can check the allowed effect
    ''' during dragEnter or the command has to be prepared to execute
    ''' on dragOver.
    ''' </summary>
    ''' <remarks>Add flow control can handle the drag and dropping in dragEnter event.</remarks>
    Public ReadOnly Property CheckEffectOnDragEnter() As Boolean Implements IDragDropProvider.CheckEffectOnDragEnter
        Get
            ' False makes DragDropExtender attach the effect check to DragOver, so the effect
            ' is recomputed on every mouse move over the diagram.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns a list of commands that are available for the specified dragEvent.
    ''' </summary>
    ''' <param name="e">DragEvent.</param>
    ''' <returns>Returns a list of commands that are available for the specified dragEvent.</returns>
    Public Function GetCommands(ByVal e As System.Windows.Forms.DragEventArgs) As System.Collections.Generic.IList(Of ICommand) Implements IDragDropProvider.GetCommands
        ' Every command is offered regardless of the drag data. The effect filter in the
        ' extender and CanExecute narrow the choice later.
        Return m_oListCmds
    End Function

    ''' <summary>
    ''' Returns the dragdrop context for the given location.
    ''' </summary>
    ''' <param name="x">Position on the XAxis.</param>
    ''' <param name="y">Position on the YAxis.</param>
    ''' <returns>CD_Workplace or null.</returns>
    ''' <remarks>Coordinates have to be translated into screen coordinates.
    ''' This prevents MoveToScreen and ScaleX-/Y-function calls. Drawing Node 1:1 to the screen.</remarks>
    Public Function GetCursorContext(ByVal x As Integer, ByVal y As Integer) As Object Implements IDragDropProvider.GetCursorContext
        Try
            Dim oItem As Lassalle.Flow.Item = Nothing
            Dim oNode As Lassalle.Flow.Node = Nothing
            'Get Context for drop operations

            Dim DragCursorPosition As New Point(x, y)
            ' x and y arrive in screen coordinates. They are converted to client space and
            ' then into AddFlow's own coordinate space before any hit test.
            Dim pointClientSpace As Point = m_oAddFlow.PointToClient(DragCursorPosition)
            'holt die aktuelle cursor position. 
            Dim newLocation As Point = m_oAddFlow.PointToAddFlow(pointClientSpace)

            oItem = m_oAddFlow.GetItemAt(newLocation, Lassalle.Flow.ItemSet.All)
            ' The hit test can return a link or nothing at all. Both cases fall back to the
            ' manual bounds search over all nodes.
            If oItem Is Nothing Or Not TypeOf oItem Is Lassalle.Flow.Node Then
                'Punkt entspricht keinem Node. Eigenen Node aufnehmen.
                oNode = GetNodeAtPointSelf(newLocation)
            ElseIf Not (oItem Is Nothing) And TypeOf oItem Is Node Then
                oNode = CType(oItem, Node)
            End If

            If Not oNode Is Nothing Then
                ' The node Tag must hold the model OID. A node without a Tag throws here, and
                ' the exception is reported below.
                Dim strOID As String = oNode.Tag.ToString()
                Return oCDAta.GetObjFromOID(strOID)
            Else : Return Nothing
            End If

        Catch ex As Exception

            ' After the error is reported, the function returns Nothing because no value was
            ' assigned.
            Call gReportErrorEx(ex, False, 16)

        End Try

    End Function

    ''' <summary>
    ''' Scrolls the AddFlow content.
    ''' </summary>
    ''' <param name="x">Added for extenders context-menu on drag & drop.</param>
    ''' <param name="y">Added for extenders context-menu on drag & drop.</param>
    Public Sub ScrollOnDrag(ByVal x As Integer, ByVal y As Integer) Implements IDragDropProvider.ScrollOnDrag
        'Do nothing.
    End Sub

    ''' <summary>
    ''' Handles the Pack bin image drag event.
    ''' </summary>
    ''' <param name="sender">Provides the AddFlow control, which is the objects drag source.</param>
    ''' <param name="e">Includes the drag event parameter.</param>
    Public Shared Sub DefaultItemDragHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        Dim ProcessRefs As New CD_ProcessColl()
        ' Only valid with an AddFlow as sender; any other sender throws InvalidCastException.
        Dim oLFlow As Lassalle.Flow.AddFlow = DirectCast(sender, Lassalle.Flow.AddFlow)

        'Get workplace to drop.
        For Each oldFlowItem As Lassalle.Flow.Item In oLFlow.SelectedItems

            ' Selected items whose OID does not resolve to a CD_Process are skipped. The drag
            ' still starts when none resolves, carrying an empty collection.
            Dim oObject As Object = oCDAta.GetObjFromOID(oldFlowItem.Tag.ToString())

            If Not oObject Is Nothing Then
                If TypeOf oObject Is CD_Process Then
                    'Add Process to collection
                    ProcessRefs.AddReference(CType(oObject, CD_Process), -1, False)
                End If
            End If
        Next
        '###########################################################################################
        ' Originaler Event Aufruf - Hebeln den aktuellen Vorgang aus und geht zur ViewController Klasse
        '###########################################################################################
        oLFlow.DoDragDrop(New System.Windows.Forms.DataObject(ProcessRefs), DragDropEffects.Move)
    End Sub

    Private Function GetNodeAtPointSelf(ByVal location As Point) As Node
        Dim oResultNode As Node = Nothing
        Try
            Dim oItem As Item = Nothing
            Dim oNode As Node = Nothing

            For i As Integer = 0 To m_oAddFlow.Items.Count - 1

                oItem = m_oAddFlow.Items.Item(i)

                If Not TypeOf (oItem) Is Node Then
                    Continue For
                End If

                oNode = CType(oItem, Node)

                ' Bounds are inclusive on all edges. A node at X 10 with width 50 matches
                ' every X from 10 to 60.
                If oNode.Location.X <= location.X Then
                    If ((oNode.Location.X + oNode.Size.Width) >= location.X) Then
                        If oNode.Location.Y <= location.Y Then
                            If ((oNode.Location.Y + oNode.Size.Height) >= location.Y) Then

                                ' Workplace and container-area nodes are only remembered while
                                ' the search continues, so any other node type containing the
                                ' point is returned at once. Among several containing
                                ' workplace or container-area nodes, the last one in Items
                                ' order wins.
                                If oNode.Properties.Item("UserData").Value.Equals(enumClassType.CT_WORKPLACE) Or _
                                      oNode.Properties.Item("UserData").Value.Equals(enumClassType.CT_CONTAINER_AREA) Then
                                    oResultNode = oNode
                                Else : Return oNode
                                End If
                            End If
                        End If
                    End If
                End If

            Next
            Return oResultNode
        Catch ex As Exception
            ' After the error is reported, Nothing is returned.
            Call gReportErrorEx(ex, False, 16)
        End Try
    End Function


End Class
