Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Provides a drag and drop extender and helper method extension to simply add behaviour to controls.
''' </summary>
<ProvideProperty("DragDropProvider", GetType(Control))> _
Public Class DragDropExtender : Inherits Component : Implements IExtenderProvider

    Private components As IContainer
    ''' <summary>
    ''' One provider per control. Registration sets AllowDrop and wires the control's drag
    ''' events to this extender.
    ''' </summary>
    Private ReadOnly m_ddProviderRegistry As New Dictionary(Of Control, IDragDropProvider)

#Region " Component Designer generierter Code "
    ''' <summary>
    ''' Initialisierungen werden innerhalb erzeugt.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        MyClass.New()
        'Unterstützung für die Verwendung von Container.Add in Windows Forms.
        Container.Add(Me)
    End Sub
    ''' <summary>
    ''' Initialisierungen ohne Parameter.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
        InitializeComponent()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    ''' <summary>
    ''' Bereinigt alle verwendeten Ressourcen.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Unregister Controls core events.
            For Each ctrl As Control In New List(Of Control)(Me.m_ddProviderRegistry.Keys)
                ' Keys are copied first because unregistering removes entries, and changing a
                ' Dictionary while enumerating it throws InvalidOperationException. This runs
                ' only when disposing is True.
                lUnregisterControl(ctrl)
            Next
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Erforderliche Methode für die Designer-Unterstützung.
    ''' Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    ''' </summary>
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

#Region "GetDragDropProvider"
    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        If TypeOf (extendee) Is Control And _
            Not (TypeOf (extendee) Is DragDropExtender) Then
            Return True
        End If
        Return False
    End Function

    Public Function GetDragDropProvider(ByVal ctrl As Control) As IDragDropProvider
        If ctrl Is Nothing Then
            Throw New ArgumentNullException("ctrl")
        End If

        Dim provider As IDragDropProvider = Nothing
        ' An unregistered control yields Nothing rather than an exception.
        If Me.m_ddProviderRegistry.TryGetValue(ctrl, provider) Then
            Return provider
        Else
            Return Nothing
        End If

    End Function
#End Region

#Region "SetDragDropProvider"
    Public Sub SetDragDropProvider(ByVal ctrl As Control, ByVal value As IDragDropProvider)
        If ctrl Is Nothing Then
            Throw New ArgumentNullException("ctrl")
        End If

        'Register or update control provider.
        If value Is Nothing Then
            ' Passing Nothing is how a control is unregistered.
            lUnregisterControl(ctrl)
        Else
            lRegisterControl(ctrl, value)
        End If

    End Sub
#End Region

#Region "Event handlers"
    Private Sub ActivateForm(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'Make control or it's form the active form on a dragEnter event
        If TypeOf (sender) Is Control Then
            Dim form As Form = DirectCast(sender, Control).FindForm
            If Not form Is Nothing Then
                form.Activate()
            End If
        End If
    End Sub

    Private Sub CheckEffect(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'Set the default effect.
        e.Effect = DragDropEffects.None
        Dim provider As IDragDropProvider = Nothing
        'write possible effect to the event.
        If Me.m_ddProviderRegistry.TryGetValue(DirectCast(sender, Control), provider) Then
            Dim softwareDragDrop As System.Collections.Generic.IEnumerable(Of ICommand) = provider.GetCommands(e)
            If Not softwareDragDrop Is Nothing Then
                For Each part As ICommand In softwareDragDrop
                    ' A command counts only if its effect covers every effect the source
                    ' allows. For example, a source allowing Copy or Move rejects a Move-only
                    ' command. The resulting effect is the union of all matching commands.
                    If (e.AllowedEffect And part.Effect) = e.AllowedEffect Then
                        e.Effect = e.Effect Or part.Effect
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub Drop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        ' CheckEffect leaves Effect at None when no command matches, so such drops are ignored
        ' here.
        If Not e.Effect = DragDropEffects.None Then

            'Original workflow
            Dim registry As IDragDropProvider = Me.m_ddProviderRegistry.Item(DirectCast(sender, Control))
            ' Item throws for an unregistered sender. Drop is wired only for registered
            ' controls.
            Dim interactions As IList(Of ICommand) = registry.GetCommands(e)
            Dim executableCommands As New List(Of ICommand)

            If Not interactions Is Nothing Then
                For Each part As ICommand In interactions
                    ' Selection uses only the effect filter, as in CheckEffect. CanExecute is
                    ' not called before executing.
                    If Not part Is Nothing AndAlso (part.Effect And e.AllowedEffect) = e.AllowedEffect Then
                        executableCommands.Add(part)
                    End If
                Next
            End If

            'Allow multiple actions to be executed during one drag and drop operation.
            If executableCommands.Count = 1 Then
                ' # # # SAMPLE 1 # # #
                'There is only one command allowed to be executed for this drop behavior
                'This is the default case for most drop targets, which allows to react to only one kind of data and operation.

                'Global Variable to determine if ViewController is already working and recursive actions have to be blocked
                oGlobalSettings.bIsDragDrop = True

                Try
                    'Execute drop operation.
                    executableCommands(0).Execute(e.Data, registry.GetCursorContext(e.X, e.Y))
                Finally
                    'Global Variable to determine if ViewController is already working and recursive actions have to be blocked
                    oGlobalSettings.bIsDragDrop = False
                End Try

            ElseIf executableCommands.Count > 1 Then
                ' # # # SAMPLE 2 # # #
                'Multiple commands are allowed to be executed for this drop behavior
                'This is the case for e.g. move and copy-operations. Depending on the keys pressed during the drag, the user want`s
                'to choose from multiple selected operations.

                Throw New NotImplementedException("Choose command")

            Else
                ' # # # SAMPLE 3 # # #
                'If no executable commands are found, then there was an inconsistency during the drop event.

                Throw New ApplicationException("Drop error.")
            End If

        End If
    End Sub

    Private Sub RemoveControl(ByVal sender As Object, ByVal e As EventArgs)
        'Remove a disposed control if registered. 
        If TypeOf (sender) Is Control Then
            ' Keeps the dictionary from holding disposed controls as keys.
            Me.m_ddProviderRegistry.Remove(DirectCast(sender, Control))
        End If
    End Sub

    Private Sub Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'On Drag over event, scroll in provided direction if provides support this.
        Dim provider As IDragDropProvider = Nothing
        If Me.m_ddProviderRegistry.TryGetValue(DirectCast(sender, Control), provider) Then
            provider.ScrollOnDrag(e.X, e.Y)
        End If
    End Sub
#End Region

#Region "lrRegister/Unregister"
    Private Sub lUnregisterControl(ByVal ctrl As Control)
        If ctrl Is Nothing Then
            Throw New ArgumentNullException("ctrl")
        End If

        ' Unknown controls are ignored, so unregistering twice has no further effect.
        If Me.m_ddProviderRegistry.ContainsKey(ctrl) Then
            'Remove from registry
            Me.m_ddProviderRegistry.Remove(ctrl)
            'Reset control.
            ctrl.AllowDrop = False
            'Remove event handler
            RemoveHandler ctrl.DragDrop, AddressOf Drop
            RemoveHandler ctrl.DragDrop, AddressOf ActivateForm
            RemoveHandler ctrl.DragEnter, AddressOf CheckEffect
            RemoveHandler ctrl.DragOver, AddressOf CheckEffect
            RemoveHandler ctrl.DragOver, AddressOf Scroll
            RemoveHandler ctrl.DragEnter, AddressOf ActivateForm
            RemoveHandler ctrl.Disposed, AddressOf Me.RemoveControl
        End If

    End Sub

    Private Sub lRegisterControl(ByVal ctrl As Control, ByVal value As IDragDropProvider)
        If ctrl Is Nothing Then
            Throw New ArgumentNullException("ctrl")
        End If
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If

        ' On a provider change, both CheckEffect subscriptions are removed before one is added
        ' again below. This ensures a control never carries the check twice or on both events.
        ' Removing a handler that is not attached does nothing.
        If Me.m_ddProviderRegistry.ContainsKey(ctrl) Then
            'Update registry
            Dim oldprovider As IDragDropProvider = Me.m_ddProviderRegistry.Item(ctrl)
            Me.m_ddProviderRegistry.Item(ctrl) = value
            'Remove old provider event handler.
            RemoveHandler ctrl.DragEnter, AddressOf CheckEffect
            RemoveHandler ctrl.DragOver, AddressOf CheckEffect
        Else
            'Register control and provider.
            Me.m_ddProviderRegistry.Add(ctrl, value)
            'Activate control.
            ctrl.AllowDrop = True
            'Add event handler
            AddHandler ctrl.DragDrop, AddressOf Drop
            AddHandler ctrl.DragDrop, AddressOf ActivateForm
            ' ActivateForm runs on DragEnter and DragDrop, so the target's form is activated
            ' when a drag enters it and again on drop.
            AddHandler ctrl.DragEnter, AddressOf ActivateForm
            AddHandler ctrl.DragOver, AddressOf Scroll
            AddHandler ctrl.Disposed, AddressOf Me.RemoveControl
        End If
        'Add DragEnter handler if value support CheckEffectOnDragEnter
        If value.CheckEffectOnDragEnter Then
            AddHandler ctrl.DragEnter, AddressOf CheckEffect
        Else
            AddHandler ctrl.DragOver, AddressOf CheckEffect
        End If
    End Sub
#End Region

End Class
