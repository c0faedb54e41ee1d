#Region "Imports"

Imports System

#End Region ' Imports

Namespace WinForms
    ''' <summary>
    ''' A Generic Type Combobox-Dataitem
    ''' </summary>
    ''' <typeparam name="T">Generic Type Parameter</typeparam>
    ''' <remarks></remarks>
    Public Class ComboBoxDataItem(Of T)

#Region "Constructors"

        ''' <summary>
        ''' Normal Constructor
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor, setting the display text
        ''' </summary>
        ''' <param name="displayText">The text which should be displayed in combobox</param>
        Public Sub New(ByVal displayText As String)
            Me.internDisplayText = displayText
        End Sub

        ''' <summary>
        ''' Constructor, setting display text and data value at same time
        ''' </summary>
        ''' <param name="displayText">The text which should be displayed in combobox</param>
        ''' <param name="data">The value which will be used by users code</param>
        Public Sub New(ByVal displayText As String, ByVal data As T)
            Me.internDisplayText = displayText
            ' The parameterless and text-only constructors leave DataValue at the default of T:
            ' Nothing for reference types, zero for numbers.
            Me.DataValue = data
        End Sub

#End Region ' Constructors

#Region "Public Methods"

        ''' <summary>
        ''' Returns the text which should be displayed in combobox
        ''' </summary>
        ''' <returns>The display text</returns>
        Public Overrides Function ToString() As String
            ' ComboBox shows this text for each item when no DisplayMember is set. It is Nothing
            ' after the parameterless constructor until DisplayText is assigned.
            Return Me.DisplayText
        End Function

#End Region ' Public Mehtods

#Region "Public Properties"

        ''' <summary>
        ''' The text which should be displayed in combobox
        ''' </summary>
        Private internDisplayText As String

        ''' <summary>
        ''' The display text and the value are independent, so two items may show the same text and
        ''' carry different values.
        ''' </summary>
        Public Property DisplayText() As String
            Get
                Return Me.internDisplayText
            End Get
            Set(ByVal value As String)
                Me.internDisplayText = value
            End Set
        End Property


        ''' <summary>
        ''' The value which should be used by users code
        ''' </summary>
        Private internDataValue As T

        Public Property DataValue() As T
            Get
                Return Me.internDataValue
            End Get
            Set(ByVal value As T)
                Me.internDataValue = value
            End Set
        End Property

#End Region ' Public Properties

    End Class
End Namespace
