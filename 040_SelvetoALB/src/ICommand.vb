' Drop action contract: CanExecute tests the dropped data and context, and Execute applies them.
#Region " ICommand "
Public Interface ICommand

    ReadOnly Property Effect() As DragDropEffects
    Sub Execute(ByVal parameter As IDataObject, ByVal context As Object)
    Function CanExecute(ByVal parameter As IDataObject, ByVal context As Object) As Boolean

End Interface
#End Region
