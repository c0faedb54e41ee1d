' Drop-target helper that supplies commands for a drag event, the context at cursor coordinates,
' and scrolling during a drag.
#Region " IDragDropProvider "
Public Interface IDragDropProvider

    ReadOnly Property CheckEffectOnDragEnter() As Boolean
    Function GetCommands(ByVal e As DragEventArgs) As IList(Of ICommand)
    Function GetCursorContext(ByVal x As Integer, ByVal y As Integer) As Object
    Sub ScrollOnDrag(ByVal x As Integer, ByVal y As Integer)

End Interface
#End Region
