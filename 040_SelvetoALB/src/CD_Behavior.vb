' Holds a behavior's identity, the OID of its relation to the previous behavior, and the workplace
' it belongs to. Init gives it a fresh temporary OID, used for both sOID and sOIDReal.
' CopyAttributes instead takes all three identifiers from another behavior but attaches the copy
' to a different workplace.
Option Explicit On
Option Strict On

Friend Class CD_Behavior
    Private m_sOID As String
    Private m_sOIDReal As String
    Private m_sRelationPrevBehaviorOID As String
    Private m_oWorkplace As CD_Workplace
    Friend Property sRelationPrevBehaviorOID() As String
        Get
            Return m_sRelationPrevBehaviorOID
        End Get
        Set(ByVal oVal As String)
            m_sRelationPrevBehaviorOID = oVal
        End Set
    End Property

    Friend Property oWorkplace() As CD_Workplace
        Get
            Return m_oWorkplace
        End Get
        Set(ByVal Value As CD_Workplace)
            m_oWorkplace = Value
        End Set
    End Property


    Public Property sOID() As String
        Get
            Return m_sOID
        End Get
        Set(ByVal oVal As String)
            m_sOID = oVal
        End Set
    End Property

    Public Property sOIDReal() As String
        Get
            Return m_sOIDReal
        End Get
        Set(ByVal oVal As String)
            m_sOIDReal = oVal
        End Set
    End Property

    ''' <summary>
    ''' The workplace is the one passed in, not oFromBehavior's, so the copy can be moved under a
    ''' new workplace while keeping its OIDs.
    ''' </summary>
    Friend Sub CopyAttributes(ByRef oFromBehavior As CD_Behavior, ByRef oNewWorkplace As CD_Workplace)

        Me.m_sOID = oFromBehavior.sOID
        Me.m_sOIDReal = oFromBehavior.sOIDReal
        Me.m_sRelationPrevBehaviorOID = oFromBehavior.sRelationPrevBehaviorOID
        Me.m_oWorkplace = oNewWorkplace
      
    End Sub

    Friend Sub Init(ByVal oWorkplace As CD_Workplace)
        m_sOID = oCDataMan.GetTempOID
        m_sOIDReal = m_sOID
        m_oWorkplace = oWorkplace
    End Sub

    ''' <summary>
    ''' Reports a change every time, whatever the content.
    ''' </summary>
    Friend Function DataHasChanged() As Boolean
        Return True
    End Function


End Class
