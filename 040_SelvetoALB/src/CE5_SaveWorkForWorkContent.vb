' Abstract base for saving work content. It holds the client, save and TSA-save objects given at
' construction and exposes them to subclasses through read-only properties. Subclasses supply
' SaveWorkForWorkContent, which receives the save-as flag by reference.
Option Strict On
Option Explicit On

''' <summary>
''' This class saves the work content into pcs.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' Oct 03, 2013 	created
''' </history>
Friend MustInherit Class CE5_SaveWorkForWorkContent
    Private m_oClient As CE5_Client
    Private m_oSave As CE5_Save
    Private m_oTSASave As C_TSASave

    Friend Sub New(ByVal client As CE5_Client, ByVal save As CE5_Save, ByVal tsaSave As C_TSASave)
        m_oClient = client
        m_oSave = save
        m_oTSASave = tsaSave
    End Sub

    Protected ReadOnly Property Client() As CE5_Client
        Get
            Return m_oClient
        End Get
    End Property
    Protected ReadOnly Property Save() As CE5_Save
        Get
            Return m_oSave
        End Get
    End Property
    Protected ReadOnly Property TSASave() As C_TSASave
        Get
            Return m_oTSASave
        End Get
    End Property

    ''' <summary>
    ''' Swaps the TSA-save object that subclasses see through TSASave; the result is always True.
    ''' </summary>
    Friend Function UpdateCurrentTSASafeReference(ByVal oTSASave As C_TSASave) As Boolean
        m_oTSASave = oTSASave
        Return True
    End Function

    Friend MustOverride Function SaveWorkForWorkContent(ByRef bSaveAs As Boolean) As Boolean
End Class
