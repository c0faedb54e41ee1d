' Holds application-wide settings as public fields and simple properties that other code reads and
' writes directly. Clone produces a detached copy, and bDeleteEmptyStations combines a stored
' choice with the current layout state. A few fields start with non-default values:
' bIndicateSAAttribut is True and the default node size is 500 by 300.
Option Strict Off
Option Explicit On
Friend Class C_GlobalSettings
	Public b256ColorMode As Boolean
	Public bShowConsistencyCheckDlg As Boolean
	Public bShowRestrictionViolationDlg As Boolean
	Public bUndo As Boolean
	''' <summary>
	''' Raw stored choice; the effective answer comes from bDeleteEmptyStations, which also consults
	''' the fixed-layout flag.
	''' </summary>
	Public bDeleteEmptyStationsValue As Boolean
	Public bIndicateSAAttribut As Boolean = True
	Public bLoadPartsPerInstanceModel As Boolean
	Public bShowPartsName As Boolean

    ''' <summary>
    ''' These defaults are Double, while the process-graph node size properties below hold Integer
    ''' values. Clone copies both pairs separately.
    ''' </summary>
    Public dDefaultNodeWidth As Double = 500
    Public dDefaultNodeHeight As Double = 300

	Public sLastSearchedAttr As String
	Public eTsaOption As enumTSAOptions
	Public ePartLoadOption As enumPartLoadOptions
	Public bMoveIdenticalProcess As Boolean
	''' <summary>
	''' Clone copies neither this field nor eTsaOption, so a clone starts with the default value of
	''' each enum.
	''' </summary>
	Public ePlanningMode As enumPlanningMode
	
	Private m_bRotateContainers As Boolean
	Private m_bAutomaticHeightHandling As Boolean
	Private m_bAutomaticShelfHandling As Boolean
	Private m_bLockProcesses As Boolean
	Private m_bShowAVOName As Boolean
	Private m_bShowAVONummer As Boolean
    Private m_lNodeHeightProcessGraph As Integer
    Private m_lNodeWidthProcessGraph As Integer
    Private m_bDoNotShowShelfIsFullHint As Boolean
    ''' <summary>
    ''' Clone skips this flag and m_bRotateContainers, so a clone starts with both False.
    ''' </summary>
    Private m_bIsDragDrop As Boolean = False
    Private m_bMergeToolsAutomatically As Boolean
    Private m_bShowStandardProcess As Boolean

    ''' <summary>
    ''' Assigns through the property, which leaves the field at False, the value it already had.
    ''' </summary>
    Public Sub New()
        bDoNotShowShelfIsFullHint = False
    End Sub

    Friend Property bDoNotShowShelfIsFullHint() As Boolean
        Get
            bDoNotShowShelfIsFullHint = m_bDoNotShowShelfIsFullHint
        End Get
        Set(ByVal Value As Boolean)
            m_bDoNotShowShelfIsFullHint = Value
        End Set
    End Property


    Friend Property bIsDragDrop() As Boolean
        Get
            bIsDragDrop = m_bIsDragDrop
        End Get
        Set(ByVal Value As Boolean)
            m_bIsDragDrop = Value
        End Set
    End Property


    Friend Property bMergeToolsAutomatically() As Boolean
        Get
            bMergeToolsAutomatically = m_bMergeToolsAutomatically
        End Get
        Set(ByVal Value As Boolean)
            m_bMergeToolsAutomatically = Value
        End Set
    End Property


    Friend Property bShowStandardProcesses() As Boolean
        Get
            bShowStandardProcesses = m_bShowStandardProcess
        End Get
        Set(ByVal Value As Boolean)
            m_bShowStandardProcess = Value
        End Set
    End Property

	
    Friend Property bShowAVONummer() As Boolean
		Get
			bShowAVONummer = m_bShowAVONummer
		End Get
		Set(ByVal Value As Boolean)
			m_bShowAVONummer = Value
		End Set
	End Property
	
	
	Friend Property bShowAVOName() As Boolean
		Get
			bShowAVOName = m_bShowAVOName
		End Get
		Set(ByVal Value As Boolean)
			m_bShowAVOName = Value
		End Set
	End Property
	

    Friend Property bAutomaticShelfHandling() As Boolean
		Get
			bAutomaticShelfHandling = m_bAutomaticShelfHandling
		End Get
		Set(ByVal Value As Boolean)
			m_bAutomaticShelfHandling = Value
		End Set
	End Property
	
	
    Friend Property lNodeWidthProcessGraph() As Integer
		Get
			lNodeWidthProcessGraph = m_lNodeWidthProcessGraph
		End Get
        Set(ByVal Value As Integer)
            m_lNodeWidthProcessGraph = Value
        End Set
	End Property
	
	
    Friend Property lNodeHeightProcessGraph() As Integer
		Get
			lNodeHeightProcessGraph = m_lNodeHeightProcessGraph
		End Get
        Set(ByVal Value As Integer)
            m_lNodeHeightProcessGraph = Value
        End Set
	End Property
	
	
    Friend Property bLockProcesses() As Boolean
		Get
			bLockProcesses = m_bLockProcesses
		End Get
		Set(ByVal Value As Boolean)
			m_bLockProcesses = Value
		End Set
	End Property
	
	
    Public Property bAutomaticHeightHandling() As Boolean
		Get
			bAutomaticHeightHandling = m_bAutomaticHeightHandling
		End Get
		Set(ByVal Value As Boolean)
			m_bAutomaticHeightHandling = Value
		End Set
	End Property


    Public Property bRotateContainers() As Boolean
        Get
            bRotateContainers = m_bRotateContainers
        End Get
        Set(ByVal Value As Boolean)
            m_bRotateContainers = Value
        End Set
    End Property
	
	
    ''' <summary>
    ''' Returns True only when the stored choice is on and oCDAta.bFixLayout is off. Stored True
    ''' with bFixLayout True gives False; stored True with bFixLayout False gives True. And does not
    ''' short-circuit, so oCDAta is read even when the stored choice is off.
    ''' </summary>
    Public Function bDeleteEmptyStations() As Boolean
        
        If (bDeleteEmptyStationsValue) And (Not oCDAta.bFixLayout) Then bDeleteEmptyStations = True Else bDeleteEmptyStations = False

    End Function

    ''' <summary>
    ''' Copies settings one at a time into a new instance. The copied values are Boolean, numeric,
    ''' enum or String, so the copy shares no mutable object with the original. A newly added
    ''' setting must be assigned here as well, or the clone keeps its initial value.
    ''' </summary>
    Public Function Clone() As C_GlobalSettings

        Dim oResult As C_GlobalSettings

        oResult = New C_GlobalSettings
        oResult.bUndo = Me.bUndo
        oResult.bShowRestrictionViolationDlg = Me.bShowRestrictionViolationDlg
        oResult.bShowConsistencyCheckDlg = Me.bShowConsistencyCheckDlg
        oResult.sLastSearchedAttr = Me.sLastSearchedAttr
        oResult.b256ColorMode = Me.b256ColorMode

        oResult.bDeleteEmptyStationsValue = Me.bDeleteEmptyStationsValue
        oResult.bIndicateSAAttribut = Me.bIndicateSAAttribut
        oResult.ePartLoadOption = Me.ePartLoadOption
        oResult.bLoadPartsPerInstanceModel = Me.bLoadPartsPerInstanceModel
        oResult.bShowPartsName = Me.bShowPartsName
        oResult.dDefaultNodeWidth = Me.dDefaultNodeWidth
        oResult.dDefaultNodeHeight = Me.dDefaultNodeHeight
        oResult.bAutomaticHeightHandling = Me.bAutomaticHeightHandling
        oResult.bAutomaticShelfHandling = Me.bAutomaticShelfHandling
        oResult.bLockProcesses = Me.bLockProcesses
        oResult.bShowAVOName = Me.bShowAVOName
        oResult.bShowAVONummer = Me.bShowAVONummer
        oResult.lNodeHeightProcessGraph = Me.lNodeHeightProcessGraph
        oResult.lNodeWidthProcessGraph = Me.lNodeWidthProcessGraph
        oResult.bDoNotShowShelfIsFullHint = Me.bDoNotShowShelfIsFullHint

        oResult.bMoveIdenticalProcess = Me.bMoveIdenticalProcess
        oResult.bShowStandardProcesses = Me.bShowStandardProcesses
        oResult.bMergeToolsAutomatically = Me.bMergeToolsAutomatically
        Clone = oResult
    End Function
    
End Class
