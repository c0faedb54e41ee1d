' Represents one process-to-workplace relation as a pair of database relation objects, one to a
' station process and one to a working-unit process. The pair is held only as OID strings, and
' each object is looked up through lGetRelation whenever it is needed, so either property can
' return Nothing once the object is gone. SetRelations accepts both objects or neither; with
' neither, the relation gets a temporary OID from oCDataMan. Lock, unlock and delete work on both
' objects, but only while the station relation still resolves. Clone copies the three OID strings
' without touching the database.
Option Strict On

Imports Selveto.ALB.DModel

Friend Class CE5_ProcessWorkplaceRelation_PMS
    Inherits C_ProcessWorkplaceRelation

    ''' <summary>
    ''' Once real objects are set, this holds the same value as m_sOID; it is Nothing for a
    ''' temporary relation.
    ''' </summary>
    Private m_sRelStationProcRealOid As String
    Private m_sRelWokingunitProcRealOid As String

    ''' <summary>
    ''' Only Clone uses this constructor, which copies the three OIDs as they are instead of going
    ''' through SetRelations, so no new temporary OID is drawn.
    ''' </summary>
    Private Sub New(ByVal sOID As String, ByVal sRelStationProcRealOid As String, ByVal sWokingunitProcRealOid As String)
        MyBase.New(sOID)
        Me.m_sRelStationProcRealOid = sRelStationProcRealOid
        Me.m_sRelWokingunitProcRealOid = sWokingunitProcRealOid
    End Sub

    ''' <summary>
    ''' An empty relation gets a fresh temporary OID through SetRelations(Nothing, Nothing).
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing)
        Me.SetRelations(Nothing, Nothing)
    End Sub
    Public Sub New(ByVal bdoRelStationProc As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal bdoRelWokingunitProc As ERGOPLANDOIMPLLib.DOProjectRoot)
        MyBase.New(Nothing)
        Me.SetRelations(bdoRelStationProc, bdoRelWokingunitProc)
    End Sub

    Public ReadOnly Property bdoRelStationProc() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Me.lGetRelation(Me.m_sRelStationProcRealOid)
        End Get
    End Property
    Public ReadOnly Property bdoRelWokingunitProc() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return Me.lGetRelation(Me.m_sRelWokingunitProcRealOid)
        End Get
    End Property

    Public Sub SetRelations(ByVal bdoRelStationProc As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal bdoRelWokingunitProc As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' Both Nothing means a new, unsaved relation; both present means a stored one; any mix is
        ' rejected below.
        If bdoRelStationProc Is Nothing And bdoRelWokingunitProc Is Nothing Then
            Me.m_sOID = oCDataMan.GetTempOID
            Me.m_sRelStationProcRealOid = Nothing
            Me.m_sRelWokingunitProcRealOid = Nothing
        ElseIf Not (bdoRelStationProc Is Nothing) And Not (bdoRelWokingunitProc Is Nothing) Then
            ' The relation's own OID is taken from the station relation, so two instances built
            ' from the same station relation report the same OID.
            Me.m_sOID = bdoRelStationProc.GetId
            Me.m_sRelStationProcRealOid = Me.m_sOID
            Me.m_sRelWokingunitProcRealOid = bdoRelWokingunitProc.GetId
        Else
            Throw New ArgumentException("Relations can't be set. Either both relation objects are something or both objects are nothing.")
        End If
    End Sub

    ''' <summary>
    ''' Nothing is deleted unless the station relation still resolves; after deletion all three OIDs
    ''' are cleared to Nothing rather than to a temporary OID.
    ''' </summary>
    Public Overrides Sub DeleteRelation()
        Dim bdoRelToProc As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelStationProc
        Dim bdoRelToWU As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelWokingunitProc
        If Not (bdoRelToProc Is Nothing) Then
            CE5_ProcessWorkplaceRelation_PMS.DeleteRelationExtracted(bdoRelToProc)
            ' The working-unit relation may already resolve to Nothing, and
            ' DeleteRelationExtracted then skips it.
            CE5_ProcessWorkplaceRelation_PMS.DeleteRelationExtracted(bdoRelToWU)
            Me.m_sRelStationProcRealOid = Nothing
            Me.m_sRelWokingunitProcRealOid = Nothing
            Me.m_sOID = Nothing
        End If
    End Sub
    Private Shared Sub DeleteRelationExtracted(ByVal bdoRelToProc As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' A relation that no longer exists (lGetRelation gave Nothing) is already gone.
        If bdoRelToProc Is Nothing Then Return
        Try
            bdoRelToProc.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_DP_CASCADE)
        Catch e As System.Runtime.InteropServices.COMException
            ' Only this one COM error code is tolerated during a cascading delete; any other
            ' COMException propagates to the caller.
            If e.ErrorCode <> CInt(&H8004082D) Then Throw e
        End Try
    End Sub

    ''' <summary>
    ''' Both objects are locked exclusively, station first; a failed lock raises an exception that
    ''' names the object's id.
    ''' </summary>
    Public Overrides Sub LockRelation()
        Dim bdoRelToProc As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelStationProc
        Dim bdoRelToWU As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelWokingunitProc
        If Not (bdoRelToProc Is Nothing) Then
            If Not modMain.oCDataMan.oCE5_Client.LockObject(bdoRelToProc, EPIPDCLIENTLib.EPLockMode.EP_LM_EXCLUSIVE, True) Then
                Throw New Exception(String.Format("Lock of database object '{0}' failed.", CType(bdoRelToProc, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetId))
            End If
            If Not modMain.oCDataMan.oCE5_Client.LockObject(bdoRelToWU, EPIPDCLIENTLib.EPLockMode.EP_LM_EXCLUSIVE, True) Then
                Throw New Exception(String.Format("Lock of database object '{0}' failed.", CType(bdoRelToWU, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetId))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Whether the relation exists is decided by the station relation alone; the working-unit OID
    ''' is not checked.
    ''' </summary>
    Public Overrides Function RelationExistsOnServer() As Boolean
        Dim bdoRelStationProc As ERGOPLANDOIMPLLib.DOProjectRoot = Me.lGetRelation(Me.m_sRelStationProcRealOid)
        If Not (bdoRelStationProc Is Nothing) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Only while the station relation still resolves is this instance reset to a new temporary OID
    ''' with both real OIDs cleared; a relation that already fails to resolve keeps its OIDs.
    ''' </summary>
    Public Overrides Sub SetAsNotExisting()
        Dim bdoRelStationProc As ERGOPLANDOIMPLLib.DOProjectRoot = Me.lGetRelation(Me.m_sRelStationProcRealOid)
        If Not (bdoRelStationProc Is Nothing) Then Me.SetRelations(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Unlocks in the same order as LockRelation and throws in the same way on failure.
    ''' </summary>
    Public Overrides Sub UnlockRelation()
        Dim bdoRelToProc As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelStationProc
        Dim bdoRelToWU As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelWokingunitProc
        If Not (bdoRelToProc Is Nothing) Then
            If Not modMain.oCDataMan.oCE5_Client.UnlockObject(bdoRelToProc, EPIPDCLIENTLib.EPLockMode.EP_LM_EXCLUSIVE) Then
                Throw New Exception(String.Format("Unlock of database object '{0}' failed.", CType(bdoRelToProc, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetId))
            End If
            If Not modMain.oCDataMan.oCE5_Client.UnlockObject(bdoRelToWU, EPIPDCLIENTLib.EPLockMode.EP_LM_EXCLUSIVE) Then
                Throw New Exception(String.Format("Unlock of database object '{0}' failed.", CType(bdoRelToWU, ERGOPLANDOIMPLLib.IEP_BaseDataObject).GetId))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The copy shares the OIDs but not any later changes, because SetRelations and DeleteRelation
    ''' only reassign fields on one instance.
    ''' </summary>
    Public Overrides Function Clone() As C_ProcessWorkplaceRelation
        Return New CE5_ProcessWorkplaceRelation_PMS(Me.m_sOID, Me.m_sRelStationProcRealOid, Me.m_sRelWokingunitProcRealOid)
    End Function

End Class
