' ******************************************************************************
' ******************************************************************************
' ******************************************************************************
Friend Class C_LoadMaterialState

    ' **********************************************
    ' Attributes
    ' **********************************************
    Public oProcess As CD_Process
    ''' <summary>
    ''' The fields below are public and are not reset by Init, except bIsSamePart.
    ''' </summary>
    Public bIsSameProc As Boolean
    ''' <summary>
    ''' Init clears this to False on every call, so a caller that needs it True must set it after
    ''' calling Init.
    ''' </summary>
    Public bIsSamePart As Boolean
    Public bContainerChanged As Boolean
    ''' <summary>
    ''' As a String field it starts as Nothing until a caller assigns it.
    ''' </summary>
    Public strContainerOID As String

    ''' <summary>
    ''' Init puts this back to MPTAB_FIXEDAREA on each call, so a tab chosen before Init is lost.
    ''' </summary>
    Public eSwitchToLogistics As enumMaterialPlaningTab

    ''' <summary>
    ''' Reached only through bMoreContainers, which reads and writes it with no check or side
    ''' effect.
    ''' </summary>
    Private m_bMoreContainers As Boolean
    Private m_bMoreThanOneRelation As Boolean

    ''' <summary>
    ''' Starts False; it changes only through the bToFixedArea setter, since Init leaves it as it
    ''' is.
    ''' </summary>
    Private m_bToFixedArea As Boolean
    Private m_bLogistikDataHasChanged As Boolean
    ''' <summary>
    ''' Only Init sets this, so it keeps the last Init value until Init is called again.
    ''' </summary>
    Private m_bLoadOnStartUp As Boolean    'Bei Doppelklick auf MatBelegen->laden, um das oProcess zu erkennen.


    ' **********************************************
    ' Properties
    ' **********************************************
    Friend Property bLogistikDataHasChanged() As Boolean
        Get
            Return m_bLogistikDataHasChanged
        End Get
        Set(ByVal bValue As Boolean)
            m_bLogistikDataHasChanged = bValue
        End Set
    End Property
    ''' <summary>
    ''' Read-only, so the start-up flag can change only by calling Init again.
    ''' </summary>
    Friend ReadOnly Property bLoadOnStartUp() As Boolean
        Get
            Return m_bLoadOnStartUp
        End Get
    End Property
    Friend Property bMoreContainers() As Boolean
        Set(ByVal bState As Boolean)
            m_bMoreContainers = bState
        End Set
        Get
            Return m_bMoreContainers
        End Get
    End Property
    Friend Property bToFixedArea() As Boolean
        Set(ByVal bState As Boolean)
            m_bToFixedArea = bState
        End Set
        Get
            Return m_bToFixedArea
        End Get
    End Property
    ''' <summary>
    ''' Plain getter and setter; nothing in this class reads the value itself.
    ''' </summary>
    Friend Property bMoreThanOneRelation() As Boolean
        Set(ByVal bValue As Boolean)
            m_bMoreThanOneRelation = bValue
        End Set
        Get
            Return m_bMoreThanOneRelation
        End Get
    End Property

    ' **********************************************
    ' Methods
    ' **********************************************
    Public Sub Init(ByVal bLoadOnStartUp As Boolean)

        ' The three assignments are independent of one another, so their order does not matter.
        m_bLoadOnStartUp = bLoadOnStartUp
        eSwitchToLogistics = enumMaterialPlaningTab.MPTAB_FIXEDAREA
        bIsSamePart = False

    End Sub

End Class

' ******************************************************************************
