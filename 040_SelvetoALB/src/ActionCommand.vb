Imports System.Windows.Forms

''' <summary>
''' Represents an CDData access specified by a specific operation.
''' </summary>
Friend Class ActionCommand
    Implements ICommand

    ''' <summary>
    ''' All fields are fixed at construction, so one instance always performs the same action
    ''' with the same data object, formats and effect.
    ''' </summary>
    Private ReadOnly m_oDataObject As _CDDataObject
    Private ReadOnly m_allowedParameterTypes As Type()
    ''' <summary>
    ''' Nothing means that CanExecute accepts any context, including Nothing.
    ''' </summary>
    Private ReadOnly m_allowedContextTypes As Type()
    Private ReadOnly m_eAction As enumAction
    Private ReadOnly m_eEffect As DragDropEffects

    ''' <summary>
    ''' Initializes a new action.
    ''' </summary>
    ''' <param name="oDataObject">Model data object to execute the action on.</param>
    ''' <param name="eAction">Action to be sent to ViewController.</param>
    ''' <param name="allowedParameterFormats">Expected transfer data.</param>
    ''' <param name="allowedContextFormats">Expected transfer data for the context.</param>
    ''' <param name="eEffect">Drop effect during the command execution.</param>
    Private Sub New(ByVal oDataObject As _CDDataObject, _
                   ByVal eAction As modMain.enumAction, _
                   ByVal allowedParameterFormats As Type(), _
                   ByVal allowedContextFormats As Type(), _
                   ByVal eEffect As DragDropEffects)
        If oDataObject Is Nothing Then
            Throw New ArgumentNullException("oDataObject")
        End If
        m_oDataObject = oDataObject
        If allowedParameterFormats Is Nothing Then
            Throw New ArgumentNullException("allowedParameterFormats")
        End If
        m_allowedParameterTypes = allowedParameterFormats
        If allowedContextFormats Is Nothing Then
            Throw New ArgumentNullException("allowedContextFormats")
        End If
        m_allowedContextTypes = allowedContextFormats
        ' A command with effect None would never match a drag whose allowed effect is not
        ' None.
        If eEffect = DragDropEffects.None Then
            Throw New ArgumentException("Effect can not be 'none'.")
        End If
        m_eEffect = eEffect
        m_eAction = eAction
    End Sub

    ' Allows commands without a specified context type.
    Private Sub New(ByVal oDataObject As _CDDataObject, _
                    ByVal eAction As modMain.enumAction, _
                    ByVal allowedParameterFormats As Type(), _
                    ByVal eEffect As DragDropEffects)
        If oDataObject Is Nothing Then
            Throw New ArgumentNullException("oDataObject")
        End If
        m_oDataObject = oDataObject
        If allowedParameterFormats Is Nothing Then
            Throw New ArgumentNullException("allowedParameterFormats")
        End If
        m_allowedParameterTypes = allowedParameterFormats
        ' M_allowedContextFormats = Nothing. Das erlaubt das droppen auf beliebige Elemente.
        If eEffect = DragDropEffects.None Then
            Throw New ArgumentException("Effect can not be 'none'.")
        End If
        m_eEffect = eEffect
        ' Nothing differs from an empty type array. An empty array rejects every context,
        ' while Nothing accepts every one.
        m_allowedContextTypes = Nothing
        m_eAction = eAction
    End Sub

    ''' <summary>
    ''' Factory command to be called in the host.
    ''' </summary>
    ''' <param name="eAction">Represented action.</param>
    ''' <returns>Represents an action executable on calling the execute.</returns>
    ''' <exception cref="NotSupportedException">This factory can not create a command with the specified action.</exception>
    Public Shared Function CreateCommand(ByVal eAction As modMain.enumAction) As ICommand
        'Setup action specific data object.
        Dim oDataObject As _CDDataObject = Nothing
        ' Each supported case sets all three values. Case Else throws before a Nothing data
        ' object or the None effect could reach a constructor.
        Dim allowedParameterTypes As Type() = Nothing
        Dim allowedContextTypes As Type() = Nothing
        Dim eEffect As DragDropEffects = DragDropEffects.None
        'Type of the action defines data object type and data formats.
        Select Case eAction
            Case enumAction.A_PROCESSESMOVE
                'Move processes 
                oDataObject = oCBalancing
                allowedParameterTypes = New Type() {GetType(CD_ProcessColl)}
                allowedContextTypes = New Type() {GetType(CD_Process), GetType(CD_Workplace)}
                eEffect = DragDropEffects.Move

            ' No context types are set, so processes can be removed by dropping them anywhere
            ' on the target, even where no object lies under the cursor.
            Case enumAction.A_REMOVE_PROCESSES
                'Remove processes 
                oDataObject = oCBalancing
                'Only process collections allowed to be executed.
                allowedParameterTypes = New Type() {GetType(CD_ProcessColl)}
                eEffect = DragDropEffects.Move

            Case enumAction.A_INSERT_STANDARD_PROCESSES
                'Add standard processes to workplace
                oDataObject = oCBalancing
                allowedParameterTypes = New Type() {GetType(List(Of CD_StandardProcess))}
                allowedContextTypes = New Type() {GetType(CD_Process), GetType(CD_Workplace)}
                ' Copy matches the effect that StandardProcessDragHandler offers. With Move,
                ' the extender's effect filter would reject a Copy-only drag.
                eEffect = DragDropEffects.Copy


            Case enumAction.A_CONTAINERMOVE
                'Move container to....
                oDataObject = oCBalancing
                allowedParameterTypes = New Type() {GetType(CD_MaterialRelation)}
                allowedContextTypes = New Type() {GetType(CD_MaterialRelation), GetType(CD_MaterialRelation)}
                eEffect = DragDropEffects.Move

            Case Else
                'Action not supported
                Throw New NotSupportedException(String.Format _
                    ("Action '{0}' is not yet supported to be represented by an command.", eAction))
        End Select

        'Creates the action command.
        Dim command As ICommand
        ' The constructor is chosen by whether context types were set, which keeps Nothing as
        ' the "any context" marker.
        If allowedContextTypes Is Nothing Then
            command = New ActionCommand(oDataObject, eAction, allowedParameterTypes, eEffect)
        Else
            command = New ActionCommand(oDataObject, eAction, allowedParameterTypes, allowedContextTypes, eEffect)
        End If
        Return command
    End Function

    ''' <summary>
    ''' Checks, if the data object contains data in the expected formats of the command.
    ''' </summary>
    ''' <param name="parameter">Provides information about the drag source object.</param>
    ''' <param name="context">Context of the drag source.</param>
    ''' <returns><c>true</c>, if the operation is valid; <c>false</c>, if not.</returns>
    Public Function CanExecute(ByVal parameter As System.Windows.Forms.IDataObject, ByVal context As Object) As Boolean Implements ICommand.CanExecute
        'Parameter is ALLOWED if any of allowed parameter types is contained in the provided data object.
        Dim parameterAllowed As Boolean = False
        For Each paramType As Type In m_allowedParameterTypes
            ' Data is looked up by type. A DataObject built from an object stores it under its
            ' type's full name, so the drag source must supply exactly one of the listed
            ' types.
            If Not parameter.GetData(paramType) Is Nothing Then
                parameterAllowed = True
                Exit For
            End If
        Next

        'Context is ALLOWED if this set is empty OR 
        'one of the context classes match with the passed context.
        Dim contextAllowed As Boolean = False
        If m_allowedContextTypes Is Nothing Then
            contextAllowed = True
        ElseIf Not context Is Nothing Then
            For Each contextType As Type In m_allowedContextTypes
                ' The match is on the exact type, so a subclass of an allowed type is
                ' rejected. A Nothing context is rejected whenever context types are set.
                If context.GetType.Equals(contextType) Then
                    contextAllowed = True
                    Exit For
                End If
            Next
        End If

        'Valid, if both sets have one or more allowed content-types for the event
        Return parameterAllowed And contextAllowed
    End Function

    ''' <summary>
    ''' Returns the DragDropEffects to be used on executing this command.
    ''' </summary>
    Public ReadOnly Property Effect() As System.Windows.Forms.DragDropEffects Implements ICommand.Effect
        Get
            Return m_eEffect
        End Get
    End Property

    ''' <summary>
    ''' Executes the command with the specified context.
    ''' </summary>
    ''' <param name="parameter">Provides information about the drag source object.</param>
    ''' <param name="context">Context of the drag source.</param>
    Public Sub Execute(ByVal parameter As System.Windows.Forms.IDataObject, ByVal context As Object) Implements ICommand.Execute
        Dim oModelAction As New CD_Action
        Dim listParam As New List(Of Object)

        ' Every allowed type present in the data adds one parameter. Only exactly one is
        ' supported, so zero or several matches end in NotImplementedException.
        For Each paramType As Type In m_allowedParameterTypes
            Dim value As Object = parameter.GetData(paramType)
            If Not value Is Nothing Then
                listParam.Add(value)
            End If
        Next

        'Checks if ViewController can handle a list as parameters.
        If listParam.Count = 1 Then
            'Execute the command.
            oModelAction.SetData(m_oDataObject, m_eAction, listParam(0), context, -1)
        Else
            Throw New NotImplementedException("Multiple Parameters.")
        End If

        ' The action is handed to the global view controller, which performs the model change.
        oCViewController.Modify(oModelAction)
    End Sub

End Class
