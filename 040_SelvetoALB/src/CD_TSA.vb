' Holds a TSA's data for one process: its own OIDs, the OIDs of its relations to process, behavior
' and predecessor, the worker-TSA relations, and its workplace OID. Init creates it for a process
' and sets that process's oTSA back to it, so the two point at each other. GetPredecessorTSA and
' GetSuccessorTSA find neighbours by collecting the balanced processes of the same product variant
' on the same workplace. They order those TSAs with CompareTo, which compares the sequence numbers
' of the processes' workplace relations.
Option Explicit On

Friend Class CD_TSA
    Inherits CD_ProcessData
    Implements IComparable(Of CD_TSA)
    Private m_sRelProcOID As String
    Private m_sRelProcOIDReal As String
    Private m_sRelBehaviorOID As String
    Private m_sRelBehaviorOIDReal As String
    Private m_sRelPredecessorOID As String
    Private m_sRelPredecessorOIDReal As String
    Private m_collRelWorkerTSAs As New CDR_WorkerTSAColl
    Private m_sWorkplaceOID As String = ""
    Private m_oProcess As CD_Process
    Friend Property oProcess() As CD_Process
        Get
            Return m_oProcess
        End Get
        Set(ByVal Value As CD_Process)
            m_oProcess = Value
        End Set
    End Property

    Public Property sWorkplaceOID() As String
        Get
            Return m_sWorkplaceOID
        End Get
        Set(ByVal Value As String)
            m_sWorkplaceOID = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks the workplace up by OID in oCDAta's line on each call, so the result follows the
    ''' line's current contents rather than a stored reference.
    ''' </summary>
    Friend Function GetWorkplace() As CD_Workplace
        Return oCDAta.oLine.GetWorkplaceFromOID(Me.m_sWorkplaceOID)
    End Function

    Friend Property collRelWorkerTSAOIDs() As CDR_WorkerTSAColl
        Get
            Return m_collRelWorkerTSAs
        End Get
        Set(ByVal Value As CDR_WorkerTSAColl)
            m_collRelWorkerTSAs = Value
        End Set
    End Property

    Public Property sRelPredecessorOID() As String
        Get
            Return m_sRelPredecessorOID
        End Get
        Set(ByVal Value As String)
            m_sRelPredecessorOID = Value
        End Set
    End Property

    Public Property sRelPredecessorOIDReal() As String
        Get
            Return m_sRelPredecessorOIDReal
        End Get
        Set(ByVal Value As String)
            m_sRelPredecessorOIDReal = Value
        End Set
    End Property

    Public Property sRelProcOID() As String
        Get
            Return m_sRelProcOID
        End Get
        Set(ByVal Value As String)
            m_sRelProcOID = Value
        End Set
    End Property

    Public Property sRelProcOIDReal() As String
        Get
            Return m_sRelProcOIDReal
        End Get
        Set(ByVal Value As String)
            m_sRelProcOIDReal = Value
        End Set
    End Property

    Public Property sRelBehaviorOID() As String
        Get
            Return m_sRelBehaviorOID
        End Get
        Set(ByVal Value As String)
            m_sRelBehaviorOID = Value
        End Set
    End Property

    Public Property sRelBehaviorOIDReal() As String
        Get
            Return m_sRelBehaviorOIDReal
        End Get
        Set(ByVal Value As String)
            m_sRelBehaviorOIDReal = Value
        End Set
    End Property

    ''' <summary>
    ''' The copy keeps the original's OIDs rather than getting new ones, and gets its own clone of
    ''' the worker-TSA relations instead of sharing them. It points at oProcClone, but it is not set
    ''' as oProcClone's oTSA here.
    ''' </summary>
    Friend Function Clone(ByRef oProcClone As CD_Process) As CD_TSA

        Dim oTSAClone As New CD_TSA
        CopyAttributesTo(oTSAClone)
        With oTSAClone
            .sRelProcOID = m_sRelProcOID
            .sRelProcOIDReal = m_sRelProcOIDReal
            .sRelBehaviorOID = m_sRelBehaviorOID
            .sRelBehaviorOIDReal = m_sRelBehaviorOIDReal
            .sRelPredecessorOID = m_sRelPredecessorOID
            .sRelPredecessorOIDReal = m_sRelPredecessorOIDReal
            .collRelWorkerTSAOIDs = m_collRelWorkerTSAs.Clone
            .sWorkplaceOID = m_sWorkplaceOID
            .oProcess = oProcClone
        End With

        Return oTSAClone
    End Function

    ''' <summary>
    ''' The TSA's own OID and each relation OID get a separate fresh temporary value, and each real
    ''' OID starts equal to it. A missing workplace leaves sWorkplaceOID as the empty string.
    ''' </summary>
    Friend Sub Init(ByRef oWorkplace As CD_Workplace, ByRef oProcess As CD_Process)
        m_sOID = oCDataMan.GetTempOID
        m_sOIDReal = m_sOID
        m_sRelBehaviorOID = oCDataMan.GetTempOID
        m_sRelBehaviorOIDReal = m_sRelBehaviorOID
        m_sRelPredecessorOID = oCDataMan.GetTempOID
        m_sRelPredecessorOIDReal = m_sRelPredecessorOID
        m_sRelProcOID = oCDataMan.GetTempOID
        m_sRelProcOIDReal = m_sRelProcOID

        If IsSomething(oWorkplace) Then
            m_sWorkplaceOID = oWorkplace.sOID
        End If
        m_oProcess = oProcess
        ' oProcess must not be Nothing, because it is dereferenced here to make the back link.
        oProcess.oTSA = Me
    End Sub

    ''' <summary>
    ''' Only a balanced process has a predecessor. The sorted list compares keys with CompareTo, so
    ''' two TSAs with equal sequence numbers count as the same key and the method returns Nothing.
    ''' Me is located by the same comparison. Example: with sequence numbers 10, 20, 30 and Me at
    ''' 20, the index is 1 and the TSA at 10 is returned; with Me at 10, the index is 0 and the
    ''' result is Nothing.
    ''' </summary>
    Friend Function GetPredecessorTSA() As CD_TSA
        Dim slistTSAs As New SortedList(Of CD_TSA, CD_TSA)
        Dim oDataInLine As CD_Data
        Dim oProcess As CD_Process
        Dim iIndex As Integer

        If Not m_oProcess.IsBalanced Then
            Return Nothing 'A TSA is only not balanced after a process was created(and deleted) or modified but not yet balanced.
        End If
        oDataInLine = m_oProcess.oWorkplace.oStation.oLine.oCDataInLine
        For Each oProcess In oDataInLine.colProductVariant(m_oProcess.oProductVariant.sOID).collProcessGraph
            If oProcess.IsBalanced Then
                If oProcess.oWorkplace.sOID = sWorkplaceOID Then
                    If Not slistTSAs.ContainsKey(oProcess.oTSA) Then
                        slistTSAs.Add(oProcess.oTSA, oProcess.oTSA)
                    Else
                        Return Nothing 'This situation must not be possible, a workplace should never have two processes
                    End If
                End If
            End If
        Next

        If slistTSAs.ContainsKey(Me) Then
            iIndex = slistTSAs.IndexOfKey(Me)
            If iIndex = 0 Then
                Return Nothing
            Else
                Return slistTSAs.Values(iIndex - 1)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds the same ordered list as GetPredecessorTSA and returns the entry after Me. When Me is
    ''' last, for example index 2 of three, the result is Nothing.
    ''' </summary>
    Friend Function GetSuccessorTSA() As CD_TSA
        Dim slistTSAs As New SortedList(Of CD_TSA, CD_TSA)
        Dim oDataInLine As CD_Data
        Dim oProcess As CD_Process
        Dim iIndex As Integer

        oDataInLine = m_oProcess.oWorkplace.oStation.oLine.oCDataInLine
        For Each oProcess In oDataInLine.colProductVariant(m_oProcess.oProductVariant.sOID).collProcessGraph
            If oProcess.IsBalanced Then
                If oProcess.oWorkplace.sOID = sWorkplaceOID Then
                    If Not slistTSAs.ContainsKey(oProcess.oTSA) Then
                        slistTSAs.Add(oProcess.oTSA, oProcess.oTSA)
                    Else
                        Return Nothing 'This situation must not be possible, a workplace should never have two processes
                    End If
                End If
            End If
        Next

        If slistTSAs.ContainsKey(Me) Then
            iIndex = slistTSAs.IndexOfKey(Me)
            If iIndex + 1 >= slistTSAs.Count Or slistTSAs.Count = 0 Then
                Return Nothing
            Else
                Return slistTSAs.Values(iIndex + 1)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts as changed without comparing data when oCDataMan still reports the real OID as
    ''' temporary or when there is no old TSA; otherwise IsDataEqualTo decides.
    ''' </summary>
    Friend Function DataHasChanged(ByVal oOldTSA As CD_TSA) As Boolean
        If oCDataMan.IsTempID(Me.m_sOIDReal) Or oOldTSA Is Nothing Then
            Return True
        End If

        If Not IsDataEqualTo(oOldTSA) Then
            Return True
        End If
        Return False
    End Function

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Orders by the difference of the workplace relations' lE5SequenceNumberTSA values: 30 against
    ''' 10 gives 20, so Me sorts after the other. If either process or its workplace relation is
    ''' missing, the result is 0 and the two TSAs compare as equal keys in the neighbour lookups'
    ''' sorted lists.
    ''' </summary>
    Friend Function CompareTo(ByVal other As CD_TSA) As Integer Implements IComparable(Of CD_TSA).CompareTo
        If Me.m_oProcess IsNot Nothing AndAlso Me.m_oProcess.oWorkplaceRelation IsNot Nothing AndAlso _
           other.oProcess IsNot Nothing AndAlso other.oProcess.oWorkplaceRelation IsNot Nothing Then

            Return Me.m_oProcess.oWorkplaceRelation.lE5SequenceNumberTSA - other.oProcess.oWorkplaceRelation.lE5SequenceNumberTSA
        Else
            Return 0
        End If
    End Function
End Class
