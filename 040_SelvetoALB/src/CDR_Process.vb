' Connects two CD_Process objects as the in and out ends of a relation of a given type, and makes
' each end aware of it. Build adds the relation to both ends' collProcessRelations, while
' BuildAssembly adds it to their collAssemblyProcessRelations. RemoveFromAll and
' RemoveAllAssemblyRelation take it out of those same collections and then drop it from the global
' oCDAta store by OID, so a relation is removed by the counterpart of the method that built it.
' GetRelatedObject lets code walking from one process reach the process at the other end.
Option Explicit On
Option Strict On


Friend Class CDR_Process
    Implements _CDDataObject
    ''' <summary>
    ''' Build sets this together with mvarsOIDReal, but SetOID later changes only this one, so
    ''' sOIDReal keeps the OID given at build time.
    ''' </summary>
    Private mvarsOID As String 'lokale Kopie
    Private mvarsOIDReal As String 'lokale Kopie
    Private Const m_rLevel As Single = 1
    Private m_sOIDRealForTSA As String
    Property sOIDRealForTSA() As String
        Get
            Return m_sOIDRealForTSA
        End Get
        Set(ByVal Value As String)
            m_sOIDRealForTSA = Value
        End Set
    End Property

    Private mvareRelationType As enumRelation
    Private mvaroIn As CD_Process
    Private mvaroOut As CD_Process
#Region "_CDDataObject Implementation"
    ''' <summary>
    ''' Returns RV_FALSE for every action, so no action edits a relation through this interface.
    ''' </summary>
    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Modify = enumReturnValue.RV_FALSE
    End Function

    Private Function sName() As String Implements _CDDataObject.sName

    End Function

    Public Function sOID() As String Implements _CDDataObject.sOID
        sOID = mvarsOID
    End Function

    Friend Sub SetOID(ByVal vData As String)
        mvarsOID = vData
    End Sub

    Private Function eClass() As enumClassType Implements _CDDataObject.eClass
        eClass = enumClassType.CT_PROCESSRELATION
    End Function

    Friend ReadOnly Property oOut() As CD_Process
        Get
            oOut = mvaroOut
        End Get
    End Property

    Friend ReadOnly Property oIn() As CD_Process
        Get
            oIn = mvaroIn
        End Get
    End Property

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property
#End Region
    Friend ReadOnly Property eRelationType() As enumRelation
        Get
            eRelationType = mvareRelationType
        End Get
    End Property

    ''' <summary>
    ''' Compares by reference with Is and returns the opposite end, or Nothing when the argument is
    ''' neither end. A Nothing argument matches a missing end, and if both ends are the same process
    ''' the out end is returned.
    ''' </summary>
    Public Function GetRelatedObject(ByRef oProcess As CD_Process) As CD_Process
        If oProcess Is oIn Then
            GetRelatedObject = oOut
        ElseIf oProcess Is oOut Then
            GetRelatedObject = oIn
        Else
            GetRelatedObject = Nothing
            Exit Function
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Either link may be Nothing; that end is then left empty and is not told about the relation.
    ''' </summary>
    Public Sub Build(ByVal sOID As String, ByVal sOIDForTSA As String, ByRef oInlink As CD_Process, ByRef oOutlink As CD_Process, ByRef eRelationType As enumRelation)
        mvarsOID = sOID
        mvarsOIDReal = sOID
        m_sOIDRealForTSA = sOIDForTSA
        mvaroIn = oInlink
        mvaroOut = oOutlink
        mvareRelationType = eRelationType
        If Not mvaroIn Is Nothing Then
            mvaroIn.collProcessRelations.Add((Me))
        End If
        If Not mvaroOut Is Nothing Then
            mvaroOut.collProcessRelations.Add((Me))
        End If
    End Sub

    Public Sub BuildAssembly(ByVal sOID As String, ByVal sOIDForTSA As String, ByRef oInlink As CD_Process, ByRef oOutlink As CD_Process, ByRef eRelationType As enumRelation)
        mvarsOID = sOID
        mvarsOIDReal = sOID
        m_sOIDRealForTSA = sOIDForTSA
        mvaroIn = oInlink
        mvaroOut = oOutlink
        mvareRelationType = eRelationType
        If Not mvaroIn Is Nothing Then
            mvaroIn.collAssemblyProcessRelations.Add((Me))
        End If
        If Not mvaroOut Is Nothing Then
            mvaroOut.collAssemblyProcessRelations.Add((Me))
        End If
    End Sub

    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        sOIDReal = mvarsOIDReal
    End Function

    ''' <summary>
    ''' Only clears the two end references and reports True; unlike RemoveFromAll, it leaves the
    ''' relation in the processes' collections and in oCDAta.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        TearDown = True
        mvaroIn = Nothing
        mvaroOut = Nothing
    End Function
    ''' <summary>
    ''' Unregisters from the ends first, then from the global store, using the current sOID, which
    ''' SetOID may have changed since Build.
    ''' </summary>
    Public Sub RemoveFromAll()
        If Not mvaroOut Is Nothing Then
            mvaroOut.RemoveProcRel(Me)
        End If
        If Not mvaroIn Is Nothing Then
            mvaroIn.RemoveProcRel(Me)
        End If
        oCDAta.RemoveProcessRelation(mvarsOID)
    End Sub

    Public Sub RemoveAllAssemblyRelation()
        If Not mvaroOut Is Nothing Then
            mvaroOut.RemoveProcAssemblyRel(Me)
        End If
        If Not mvaroIn Is Nothing Then
            mvaroIn.RemoveProcAssemblyRel(Me)
        End If
        oCDAta.RemoveAssemblyProcessRelation(mvarsOID)
    End Sub


    ''' <summary>
    ''' The copy shares the ends and the TSA OID but is always typed REL_SameProcessInVariant and
    ''' has no OIDs set. Neither Build method runs, so the copy is not added to either end's
    ''' relation collections.
    ''' </summary>
    Public Function Clone() As CDR_Process
        Dim oCDR_Process As New CDR_Process
        oCDR_Process.mvareRelationType = enumRelation.REL_SameProcessInVariant
        oCDR_Process.mvaroIn = Me.mvaroIn
        oCDR_Process.mvaroOut = Me.mvaroOut
        oCDR_Process.m_sOIDRealForTSA = Me.m_sOIDRealForTSA
        Return oCDR_Process
    End Function
End Class
