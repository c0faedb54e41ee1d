' Abstract base for process–workplace relations. The shared CreateRelation factory picks the FAL
' or PMS subclass from oFeature.IsPMS, subclasses pass their OID through the protected
' constructor, and lGetRelation fetches the matching server object for them. The existence check,
' delete, lock, unlock and clone are left to each subclass.
Imports ERGOPLANDOIMPLLib
Friend MustInherit Class C_ProcessWorkplaceRelation
    Protected m_sOID As String
    Public ReadOnly Property sOID() As String
        Get
            sOID = m_sOID
        End Get
    End Property

    Public Shared Function CreateRelation() As C_ProcessWorkplaceRelation


        If Not oFeature.IsPMS Then
            ' The FAL relation starts with a Nothing OID, while the PMS constructor takes no OID
            ' argument.
            Return New CE5_ProcessWorkplaceRelation_FAL(Nothing)
        Else
            Return New CE5_ProcessWorkplaceRelation_PMS()
        End If
    End Function
    Protected Sub New(ByVal sOid As String)
        MyBase.New()
        m_sOID = sOid
    End Sub

    ''' <param name="sOidReal">Real OID of relation.</param>
    ''' <remarks></remarks>
    Protected Function lGetRelation(ByVal sOidReal As String) As DOProjectRoot
        Dim oRelationRoot As DOProjectRoot = Nothing
        Dim oqueryMachine As IEP_Query

        ' When m_sOID is Nothing, as for a FAL relation fresh from CreateRelation, this throws.
        If m_sOID Is Nothing Then
            Throw New InvalidOperationException("Operation is invalid for deleted object.")
        End If

        ' Suche das physische Objekt und gebe es zurueck
        If Not oCDataMan.IsTempID(m_sOID) Then
            ' Temporary OIDs skip the query, so the result stays Nothing; the temp check looks at
            ' m_sOID, while the query uses sOidReal.
            Try
                oqueryMachine = oCDataMan.oCE5_Client.oQueryMachine
                oRelationRoot = CType(oqueryMachine.GetObjectById(sOidReal), DOProjectRoot)
            Catch ex As System.Runtime.InteropServices.COMException
                'if access rights parameter passed by is higher then current access right of object -> object not returned but exception
                If ex.ErrorCode = -2147219411 Then

                Else
                    ' Any other COM error propagates; for the one code tested above, the method
                    ' returns Nothing.
                    Throw
                End If
            End Try
        End If


        lGetRelation = oRelationRoot
    End Function

    Public MustOverride Function RelationExistsOnServer() As Boolean

    Public MustOverride Sub SetAsNotExisting()

    Public MustOverride Sub DeleteRelation()

    Public MustOverride Sub LockRelation()

    Public MustOverride Sub UnlockRelation()

    Public MustOverride Function Clone() As C_ProcessWorkplaceRelation
End Class
