#Region "Imports"

Imports System.Windows.Forms
Imports System.Drawing
Imports WeakReference = System.WeakReference

#End Region ' Imports

''' <summary>
''' CancelEventArgs class for WindowBoundsPersistency component
''' </summary>
''' <remarks></remarks>
Public Class WindowBoundsCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    ''' <summary>
    ''' Holds the forms current WindowBounds
    ''' </summary>
    Private internWindowBounds As Rectangle

    ''' <summary>
    ''' The current WindowBounds for the sender form
    ''' </summary>
    Public Property WindowBounds() As Rectangle
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' This holds the form's bounds alongside the inherited Cancel flag.
            Return Me.internWindowBounds
        End Get
        Set(ByVal value As Rectangle)
            Me.internWindowBounds = value
        End Set
    End Property
End Class

''' <summary>
''' Component to save and restore form bounds
''' </summary>
<System.ComponentModel.ProvideProperty("PersistBounds", GetType(Form)), _
 System.ComponentModel.ProvideProperty("PersistenceKey", GetType(Form))> _
Public Class WindowBoundsPersistency
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.IExtenderProvider

#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' Adding the component to the form's container disposes it along with the form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose, not from a finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region ' Windows Form Designer Generated Code

#Region "Private Variables"

    ''' <summary>
    ''' True, if the sender form's bounds should be controlled
    ''' </summary>
    Private m_PersistForm As Boolean = True


    ''' <summary>
    ''' The key in WindowBounds dictionary of the sender form
    ''' </summary>
    Private m_PersistenceKey As String

    ''' <summary>
    ''' Holds the WindowBounds
    ''' </summary>
    Private Shared internWindowBounds As New Dictionary(Of String, Rectangle)

#End Region ' Private Variables

#Region "Public Methods"

    ''' <summary>
    ''' Normally, items of this type are registered for every Form object created and are auto-defined to an Extender property of
    ''' the container's form thus giving any type of Component the opportunity to change any type of property.
    ''' </summary>
    ''' <param name="extendee"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements System.ComponentModel.IExtenderProvider.CanExtend
        'Take care of the class that one accept to extend.
        Return (TypeOf extendee Is Form)
    End Function

#End Region ' Public Methods

#Region "Public Properties"

    ''' <summary>
    ''' This shared property will be shared among all instances of this class
    ''' </summary>
    Public Shared ReadOnly Property WindowBounds() As Dictionary(Of String, Rectangle)
        Get
            ' This returns the live shared dictionary, not a copy. Every instance reads and
            ' writes the same entries, so a form closed and reopened in the same process gets
            ' its last bounds back.
            Return internWindowBounds
        End Get
    End Property


    ''' <summary>
    ''' Defines the Property in the Property window.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPersistBounds(ByVal frm As Form) As Boolean
        If frm Is Nothing Then Throw New ArgumentNullException("frm")

        ' The component holds one flag and one key, whatever form is passed. Every form it
        ' extends shares them and therefore shares one dictionary entry.
        Return m_PersistForm
    End Function

    ''' <summary>
    '''Stores the property value.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetPersistBounds(ByVal frm As Form, ByVal value As Boolean)
        If (frm Is Nothing) Then Throw New ArgumentNullException("frm")

        ' Each call with True attaches another Load and FormClosing pair. Each call with False
        ' removes one pair.
        If (value = True) Then
            ' this aspect is handled through an Event which can be raised anywhere in the code
            ' the delegate is set here when the property is activated
            registerForm(frm)
        Else
            unregisterForm(frm)
        End If
        ' The field starts as True, but the handlers are attached only through this setter. A
        ' form is tracked only after SetPersistBounds(form, True) has run.
        m_PersistForm = value
    End Sub

    ''' <summary>
    ''' Defines the Property in the Property window.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPersistenceKey(ByVal frm As Form) As String
        If (frm Is Nothing) Then Throw New ArgumentNullException("frm")

        ' If no key was set, a GUID is created on first read and kept from then on. The same
        ' component then returns the same key for its lifetime.
        If (Me.m_PersistenceKey Is Nothing) OrElse (Me.m_PersistenceKey = String.Empty) Then
            Me.m_PersistenceKey = System.Guid.NewGuid().ToString()
        End If

        Return Me.m_PersistenceKey
    End Function

    ''' <summary>
    '''Stores the property value.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetPersistenceKey(ByVal frm As Form, ByVal value As String)
        If (frm Is Nothing) Then Throw New ArgumentNullException("frm")
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' After this check the key is never Nothing or empty, so it is always usable as a
        ' dictionary key.
        If (value = String.Empty) Then Throw New ArgumentException( _
        "The parameter 'value' must not be an empty String.", "value")

        Me.m_PersistenceKey = value
    End Sub

#End Region ' Public Properties

#Region "Private Methods"

    ''' <summary>
    ''' Registering the events
    ''' </summary>
    ''' <param name="frm">The form whose Load and Close events are to be registered.</param>
    ''' <remarks>You must register a method to respond to this event.</remarks>
    Private Sub registerForm(ByVal frm As Form)
        ' FormClosing saves the bounds and Load restores them. Restoring in Load applies them
        ' before the form is first shown.
        AddHandler frm.FormClosing, AddressOf FormClosing
        AddHandler frm.Load, AddressOf FormLoad
    End Sub

    ''' <summary>
    ''' un-registering the events
    ''' </summary>
    ''' <param name="frm">The form whose Load and Close events are to be un-registered.</param>
    ''' <remarks>You must register a method to respond to this event.</remarks>
    Private Sub unregisterForm(ByVal frm As Form)
        ' RemoveHandler matches on the same method of this instance, so only this component's
        ' handlers are detached.
        RemoveHandler frm.FormClosing, AddressOf FormClosing
        RemoveHandler frm.Load, AddressOf FormLoad
    End Sub


    ''' <summary>
    ''' Checking the form closing event
    ''' </summary>
    ''' <param name="sender">An object representing the form that closes.</param>
    ''' <param name="e">The System.Windows.Forms.FormClosingEventArgs that represents the event details.</param>
    ''' <remarks>The current bounds of the closing form are stored in internWindowBounds under the m_PersistenceKey name.</remarks>
    Private Sub FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' This reads the key through GetPersistenceKey, so a key always exists, because the
        ' dictionary rejects Nothing as a key.
        Dim frm As Form = DirectCast(sender, Form)

        ' save the current bounds
        internWindowBounds(GetPersistenceKey(frm)) = frm.Bounds
    End Sub

    ''' <summary>
    ''' Checking the form load event
    ''' </summary>
    ''' <param name="sender">An object representing the form that loads.</param>
    ''' <param name="e">The System.EventArgs that represents the event details.</param>
    ''' <remarks>If you reference the Form that loads you have to convert this object as object of type Form.
    ''' To set the bounds of the specific form you can use the convert object, for instance you use form1 as form name
    ''' you can set the form1.bounds with the value stored in internWindowBounds from the m_PersistenceKey name.</remarks>
    Private Sub FormLoad(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As Form = DirectCast(sender, Form)

        ' attempt to get the saved bounds
        If internWindowBounds.ContainsKey(GetPersistenceKey(frm)) Then
            ' A stored entry replaces the designer size and location completely. With no
            ' entry, the form keeps its own bounds.
            frm.Bounds = internWindowBounds(GetPersistenceKey(frm))
        End If
    End Sub

#End Region ' Private Methods

End Class
