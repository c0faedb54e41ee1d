''' <summary>
''' CE5_ProcessWorkplaceRelation_FAL represents a ergoplandoimpl-relation proc_runningon_plant in FAL mode.
''' </summary>
Friend Class CE5_ProcessWorkplaceRelation_FAL
    Inherits C_ProcessWorkplaceRelation

    ''' <summary>
    ''' Used only by Clone, so that a copy takes both ids as they are without resolving the relation
    ''' on the server.
    ''' </summary>
    Private Sub New(ByVal sOID As String, ByVal sOIDReal As String)
        MyBase.New(sOID)
        m_sOIDReal = sOIDReal
    End Sub

    ''' <summary>
    ''' The base gets Nothing as its id, and the property setter below then sets both ids, using a
    ''' temporary OID when no relation is given.
    ''' </summary>
    Public Sub New(Optional ByVal bdoRel As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing)
        MyBase.New(Nothing)
        Me.bdoRelation = bdoRel
    End Sub

    ''' <summary>
    ''' Each read resolves the relation again from m_sOIDReal, so it gives Nothing after the ids are
    ''' cleared or swapped for a temporary OID.
    ''' </summary>
    Public Property bdoRelation() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            Return lGetRelation(m_sOIDReal)
        End Get
        Set(ByVal Value As ERGOPLANDOIMPLLib.DOProjectRoot)
            ' Nothing marks the relation as not yet on the server: it gets a temporary OID and no
            ' real OID. A server object sets both ids to its own id.
            If Value Is Nothing Then
                m_sOID = modMain.oCDataMan.GetTempOID()
                m_sOIDReal = Nothing
            Else
                m_sOID = Value.GetId()
                m_sOIDReal = m_sOID
            End If
        End Set
    End Property

    Public Overrides Sub DeleteRelation()
        Dim bdoRel As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelation

        If bdoRel IsNot Nothing Then
            Try
                bdoRel.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.epUseRetentionTime)
            Catch ex As System.Runtime.InteropServices.COMException
                ' This COM error code is taken to mean the object is already gone, so the delete
                ' counts as done; any other COM error is rethrown.
                If ex.ErrorCode = &H8004082D Then
                    'this error can occur if the object was already deleted, but ALB's cache 
                    'is not updated. In this case assume that the object is correctly deleted.
                    'Note: the influence of retention time is unknown in this case.
                Else
                    Throw
                End If
            End Try

            ' Ids are cleared only when a relation object was resolved; with no object the call
            ' changes nothing.
            m_sOID = Nothing
            m_sOIDReal = Nothing
        End If
    End Sub

    Public Overrides Sub LockRelation()
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelation

        If bdoRelation IsNot Nothing Then
            ' A failed lock returns False rather than throwing, so it is turned into an exception
            ' that names the object's id.
            If Not oCDataMan.oCE5_Client.LockObject(bdoRelation, EPIPDCLIENTLib.EPLockMode.e2PHASE_LOCK, True) Then
                Throw New Exception(String.Format("Lock of database object '{0}' failed.", bdoRelation.GetId))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Existence is judged by whether the relation can be resolved from the stored real OID.
    ''' </summary>
    Public Overrides Function RelationExistsOnServer() As Boolean
        If Me.bdoRelation IsNot Nothing Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only the local ids change, to a temporary OID and no real OID; nothing is deleted on the
    ''' server.
    ''' </summary>
    Public Overrides Sub SetAsNotExisting()
        If Me.bdoRelation IsNot Nothing Then
            m_sOID = oCDataMan.GetTempOID()
            m_sOIDReal = Nothing
        End If
    End Sub

    Public Overrides Sub UnlockRelation()
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = Me.bdoRelation

        If bdoRelation IsNot Nothing Then
            If Not oCDataMan.oCE5_Client.UnlockObject(bdoRelation, EPIPDCLIENTLib.EPLockMode.e2PHASE_LOCK) Then
                Throw New Exception(String.Format("Unlock of database object '{0}' failed.", bdoRelation.GetId))
            End If
        End If
    End Sub

    Public Overrides Function Clone() As C_ProcessWorkplaceRelation
        Return New CE5_ProcessWorkplaceRelation_FAL(Me.m_sOID, Me.m_sOIDReal)
    End Function


    ''' <summary>
    ''' The server id of the relation, or Nothing while the relation is only local; bdoRelation
    ''' resolves the object from it.
    ''' </summary>
    Private m_sOIDReal As String
End Class
