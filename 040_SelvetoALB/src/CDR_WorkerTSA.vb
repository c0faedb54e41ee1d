''' <summary>
''' Links one worker to one TSA by storing their OIDs beside the relation's own sOID and sOIDReal.
''' The constructor that takes a worker and a TSA creates a fresh relation and registers it with
''' that TSA. Init instead fills all four fields directly, and Clone copies them into a new instance
''' that is not registered anywhere.
''' </summary>
Public Class CDR_WorkerTSA
    Private m_sOID As String
    Private m_sOIDReal As String
    Private m_sWorkerOID As String
    Private m_sTSAOID As String

    Public Property sOID() As String
        Get
            sOID = m_sOID
        End Get
        Set(ByVal value As String)
            m_sOID = value
        End Set
    End Property

    Public Property sOIDReal() As String
        Get
            sOIDReal = m_sOIDReal
        End Get
        Set(ByVal value As String)
            m_sOIDReal = value
        End Set
    End Property

    Public Property sWorkerOID() As String
        Get
            sWorkerOID = m_sWorkerOID
        End Get
        Set(ByVal value As String)
            m_sWorkerOID = value
        End Set
    End Property

    Public Property sTSAOID() As String
        Get
            sTSAOID = m_sTSAOID
        End Get
        Set(ByVal value As String)
            m_sTSAOID = value
        End Set
    End Property

    Friend Function Clone() As CDR_WorkerTSA
        ' Uses the parameterless constructor, so the copy gets no new OID and is not added to any
        ' TSA.
        Dim oWorkerTSA As CDR_WorkerTSA = New CDR_WorkerTSA
        oWorkerTSA.sOID = Me.m_sOID
        oWorkerTSA.sOIDReal = Me.m_sOIDReal
        oWorkerTSA.sTSAOID = Me.m_sTSAOID
        oWorkerTSA.sWorkerOID = Me.m_sWorkerOID
        Clone = oWorkerTSA
    End Function
	
    Friend Sub New()
        MyBase.New()
    End Sub
	
    Friend Sub New(ByVal oWorker As CD_Worker, ByVal oTSA As CD_TSA)
        MyBase.New()
        'Initializes with data passed
		
        m_sOID = oCDataMan.GetTempOID
        ' A new relation starts with sOIDReal equal to the temporary OID it got from oCDataMan.
        m_sOIDReal = m_sOID
		
        m_sTSAOID = oTSA.sOID
        m_sWorkerOID = oWorker.sOID

        ' Runs after the OIDs are set, so the relation already carries its sOID when the TSA's
        ' collRelWorkerTSAOIDs receives it.
        oTSA.collRelWorkerTSAOIDs.AddReference(Me)
    End Sub
	
    Friend Sub Init(ByVal sOID As String, ByVal sOIDReal As String, ByVal sWorkerOID As String, ByVal sTSAOID As String)
        m_sOID = sOID
        m_sOIDReal = sOIDReal
        m_sWorkerOID = sWorkerOID
        m_sTSAOID = sTSAOID
    End Sub
End Class
