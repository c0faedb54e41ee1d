' Links one tool to one workplace and keeps a total use count plus a per-reference count
' dictionary; Clone copies all three. Apart from rLevel, the _CDDataObject members have empty
' bodies, so they return their type's default values.
Option Strict Off
Option Explicit On
Friend Class CDR_ToolWorkplace
	
    Implements _CDDataObject

    Private Const m_rLevel As Single = 8!
    Private m_oWorkplace As CD_Workplace 'local copy
    Private m_oTool As CD_Tool
    Private m_iCountUse As Integer
    Private m_dictToolUsed As New Dictionary(Of String, Integer) ''key = sOID of reference, value = m_iCountUse


    ''' <summary>
    ''' The clone shares the tool and workplace objects but gets its own dictionary, so later adds
    ''' or removes of keys on either copy do not affect the other.
    ''' </summary>
    Friend Function Clone() As CDR_ToolWorkplace

        Dim oNewToolWP As New CDR_ToolWorkplace
		
        oNewToolWP.iCountUse = m_iCountUse
        oNewToolWP.oTool = m_oTool
        oNewToolWP.oWorkplace = m_oWorkplace
        For Each sk As String In m_dictToolUsed.Keys
            ' Add cannot hit a duplicate key here because the keys come from another dictionary
            ' and the clone's dictionary starts empty.
            oNewToolWP.dictToolUsed.Add(sk, m_dictToolUsed(sk))
        Next
		
        Clone = oNewToolWP
		
    End Function

    Friend Property oWorkplace() As CD_Workplace
        Get
            oWorkplace = m_oWorkplace
        End Get
        Set(ByVal Value As CD_Workplace)
            m_oWorkplace = Value
        End Set
    End Property

    Friend Property oTool() As CD_Tool
        Get
            oTool = m_oTool
        End Get
        Set(ByVal Value As CD_Tool)
            m_oTool = Value
        End Set
    End Property
	
	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = m_rLevel
		End Get
	End Property
	

	
    Friend Property iCountUse() As Integer
        Get
            iCountUse = m_iCountUse
        End Get
        Set(ByVal Value As Integer)
            m_iCountUse = Value
        End Set
    End Property

    Friend Property dictToolUsed() As Dictionary(Of String, Integer)
        Get
            dictToolUsed = m_dictToolUsed
        End Get
        Set(ByVal value As Dictionary(Of String, Integer))
            ' The passed dictionary is stored as is, not copied, so the caller and this object
            ' then share one instance.
            m_dictToolUsed = value
        End Set
    End Property

    Public Function eClass() As enumClassType Implements _CDDataObject.eClass

    End Function

    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify

    End Function

    Public Function sName() As String Implements _CDDataObject.sName

    End Function

    Public Function sOID() As String Implements _CDDataObject.sOID

    End Function

    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal

    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown

    End Function
End Class
