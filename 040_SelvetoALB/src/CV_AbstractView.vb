Imports Lassalle.Flow

#If (LICENSE_TOP = 1) Then

Friend Class CV_ScreenObject
    Private mvaroNode As Node
    Private mvaroNode_NET As Node
    Private mvarlLine As Integer
    Private mvarsOID As String
    Private mvaroDataObject As _CDDataObject
    Private mvareHint As enumHint
    Private mvareView As enumView
    Private mvarsKey As String
    Private mvarrLevel As Single

    ''' <summary>
    ''' Returns the cached data object if one was given; otherwise it looks the object up by OID
    ''' through the view controller on every read, without caching it, and returns Nothing when
    ''' there is no OID.
    ''' </summary>
    Public ReadOnly Property oDataObject() As _CDDataObject
        Get
            If Not mvaroDataObject Is Nothing Then
                oDataObject = mvaroDataObject
            Else
                If Len(sOID) > 0 Then
                    oDataObject = oCViewController.GetObjectFromOID(sOID)
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resolves the OID in order: the stored string, then the data object's OID, then the Tag of
    ''' the primary node. If none is available it returns Nothing, which Len treats as length 0.
    ''' </summary>
    Friend ReadOnly Property sOID() As String
        Get
            If Len(mvarsOID) > 0 Then
                sOID = mvarsOID
            Else
                If Not mvaroDataObject Is Nothing Then
                    sOID = mvaroDataObject.sOID
                Else
                    If Not mvaroNode Is Nothing Then
                        sOID = CStr(mvaroNode.Tag)
                    End If
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property eView() As enumView
        Get

            eView = mvareView

        End Get
    End Property

    Public ReadOnly Property sKey() As String
        Get
            sKey = mvarsKey
        End Get
    End Property

    Public ReadOnly Property rLevel() As Single
        Get
            rLevel = mvarrLevel
        End Get
    End Property

    Public ReadOnly Property eHint() As enumHint
        Get
            eHint = mvareHint
        End Get
    End Property

    Public ReadOnly Property lLine() As Integer
        Get
            lLine = mvarlLine
        End Get
    End Property

    Public ReadOnly Property oNode_NET() As Node
        Get
            oNode_NET = mvaroNode_NET
        End Get
    End Property

    Public ReadOnly Property oNode() As Node
        Get
            oNode = mvaroNode
        End Get
    End Property

    ''' <summary>
    ''' Only arguments that differ from their defaults overwrite fields, so repeated calls can fill
    ''' the record bit by bit. The hint is the exception and is always replaced, even by H_NOTHING.
    ''' </summary>
    Public Sub SetData(Optional ByRef oNode As Node = Nothing,
            Optional ByRef lLine As Integer = -1,
            Optional ByRef sOID As String = "",
            Optional ByRef oObject As _CDDataObject = Nothing,
            Optional ByRef eView As enumView = enumView.V_NOTHING,
            Optional ByRef eHint As enumHint = enumHint.H_NOTHING)

        If Not oNode Is Nothing Then
            mvaroNode = oNode
        End If

        If lLine > -1 Then
            mvarlLine = lLine
        End If

        If Len(sOID) > 0 Then
            mvarsOID = sOID
        End If

        If Not oObject Is Nothing Then
            mvaroDataObject = oObject
        End If

        If eView <> enumView.V_NOTHING Then
            mvareView = eView
        End If

        mvareHint = eHint

        ' The key is set only once, on the first call that finds it empty. Later calls keep it
        ' even if the OID changes. The key uses the eView argument rather than the stored view.
        If Len(sKey) = 0 Then
            If Len(CStr(eView)) = 0 Then
                gDebugStop("SetData: ViewType empty!")
            End If
            mvarsKey = buildKey(Me.sOID, eView, eHint)
        End If

    End Sub

    ''' <summary>
    ''' This mirrors SetData but stores the node in the second node field. The sOID fallback never
    ''' reads that field, so a node passed only here supplies no OID.
    ''' </summary>
    Public Sub SetData_NET(Optional ByRef oNode As Node = Nothing,
           Optional ByRef lLine As Integer = -1,
           Optional ByRef sOID As String = "",
           Optional ByRef oObject As _CDDataObject = Nothing,
           Optional ByRef eView As enumView = enumView.V_NOTHING,
           Optional ByRef eHint As enumHint = enumHint.H_NOTHING)

        If Not oNode Is Nothing Then
            mvaroNode_NET = oNode
        End If

        If lLine > -1 Then
            mvarlLine = lLine
        End If

        If Len(sOID) > 0 Then
            mvarsOID = sOID
        End If

        If Not oObject Is Nothing Then
            mvaroDataObject = oObject
        End If

        If eView <> enumView.V_NOTHING Then
            mvareView = eView
        End If

        mvareHint = eHint

        If Len(sKey) = 0 Then
            If Len(CStr(eView)) = 0 Then
                gDebugStop("SetData: ViewType empty!")
            End If
            mvarsKey = buildKey(Me.sOID, eView, eHint)
        End If

    End Sub

    ''' <summary>
    ''' CStr of an enum yields its numeric value, so OID "A1", view value 2 and hint 0 give
    ''' "A1_2_0".
    ''' </summary>
    Public Shared Function buildKey(ByVal sOID As String, ByVal eView As enumView, Optional ByVal eHint As enumHint = enumHint.H_NOTHING) As String
        buildKey = sOID & "_" & CStr(eView) & "_" & CStr(eHint)
    End Function


End Class


Friend MustInherit Class CV_AbstractView
    Protected m_dictScreenObjects As CV_ScreenObjectDict

    Public MustOverride ReadOnly Property eView() As enumView

    Public Sub New()
        MyBase.New()

        ' ScreenObjects returns this same instance and never a copy, so anything added through the
        ' property lands in the view's own dictionary.
        m_dictScreenObjects = New CV_ScreenObjectDict
    End Sub

    Public ReadOnly Property ScreenObjects() As CV_ScreenObjectDict
        Get
            ScreenObjects = m_dictScreenObjects
        End Get
    End Property


End Class
#End If
