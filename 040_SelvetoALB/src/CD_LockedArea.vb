' Holds one locked area of a material relation, described either by a start and end pair or, when
' oFeature.IsNewLockedArea is on, by a start point, length, width and name. Clone and GetLength
' use that same feature check to decide which set of values counts. The father relation links the
' area to its container area. Through that link, Modify removes the area on an unlock action,
' recalculates container positions and sends delete and update hints to the view controller.
' TearDown drops the father link.
Option Strict Off
Option Explicit On
Friend Class CD_LockedArea
    Implements _CDDataObject

    'feature properties ---------------------------------------------------------
    Private Const m_rLevel As Single = 4
    Private m_sOID As String 'set object id
    ''' <summary>
    ''' GetContainerArea and Modify reach the container area through this relation, so both fail
    ''' while it is Nothing, for example after TearDown.
    ''' </summary>
    Private m_oFatherMatRel As CD_MaterialRelation


    ''' <summary>
    ''' In the old representation GetLength measures from lStart to lEnd, and
    ''' CD_LockedAreaColl.AddReference sorts areas by lStart.
    ''' </summary>
    Private m_lStart As Integer
    Public Property lStart() As Integer
        Get
            lStart = m_lStart
        End Get
        Set(ByVal Value As Integer)
            m_lStart = Value
        End Set
    End Property

    Private m_lEnd As Integer
    Public Property lEnd() As Integer
        Get
            lEnd = m_lEnd
        End Get
        Set(ByVal Value As Integer)
            m_lEnd = Value
        End Set
    End Property

    ''' <summary>
    ''' lStartX, lStartY, lLength, lWidth and sName make up the new representation, and
    ''' CD_LockedAreaColl.HasItem compares exactly these five values.
    ''' </summary>
    Private m_lStartX As Integer
    Public Property lStartX As Integer
        Get
            lStartX = m_lStartX
        End Get
        Set(ByVal Value As Integer)
            m_lStartX = Value
        End Set
    End Property

    Private m_lStartY As Integer
    Public Property lStartY As Integer
        Get
            lStartY = m_lStartY
        End Get
        Set(ByVal Value As Integer)
            m_lStartY = Value
        End Set
    End Property

    Private m_lLength As Integer
    Public Property lLength As Integer
        Get
            lLength = m_lLength
        End Get
        Set(ByVal Value As Integer)
            m_lLength = Value
        End Set
    End Property

    Private m_sName As String
    Public Property sName As String
        Get
            sName = m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property

    Private m_lWidth As Integer
    Public Property lWidth As Integer
        Get
            lWidth = m_lWidth
        End Get
        Set(ByVal Value As Integer)
            m_lWidth = Value
        End Set
    End Property

    Public Property sOID() As String
        Get
            sOID = m_sOID
        End Get
        Set(ByVal Value As String)
            m_sOID = Value
        End Set
    End Property

    Public Property oFatherMatRel() As CD_MaterialRelation
        Get
            oFatherMatRel = m_oFatherMatRel
        End Get
        Set(ByVal Value As CD_MaterialRelation)
            m_oFatherMatRel = Value
        End Set
    End Property


    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    ''' <summary>
    ''' sOID, lStart and lEnd are always copied, but the new-representation fields only when the
    ''' feature is on; otherwise the copy keeps 0 and Nothing for them. The copy gets the given
    ''' relation as its father, not this object's father.
    ''' </summary>
    Public Function Clone(ByRef oMatRelation As CD_MaterialRelation) As CD_LockedArea

        Dim oNewObject As New CD_LockedArea
        oNewObject.sOID = Me.sOID
        oNewObject.lStart = Me.lStart
        oNewObject.lEnd = Me.lEnd

        If oFeature.IsNewLockedArea Then
            oNewObject.lStartX = Me.lStartX
            oNewObject.lStartY = Me.lStartY
            oNewObject.lLength = Me.lLength
            oNewObject.lWidth = Me.lWidth
            oNewObject.sName = Me.sName
        End If

        oNewObject.oFatherMatRel = oMatRelation
        Clone = oNewObject

        ' Clearing the local variable does not affect the result, which already holds the
        ' reference.
        oNewObject = Nothing

    End Function

    ''' <summary>
    ''' In the old representation the length is the difference, e.g. lStart 100 and lEnd 250 give
    ''' 150.
    ''' </summary>
    Public Function GetLength() As Integer
        If oFeature.IsNewLockedArea Then
            GetLength = Me.lLength
        Else
            GetLength = Me.lEnd - Me.lStart
        End If
    End Function

    ''' <summary>
    ''' Returns lLength whatever the feature flag says, so in the old representation it is 0 unless
    ''' lLength was set.
    ''' </summary>
    Public Function GetLengthNew() As Integer
        GetLengthNew = Me.lLength
    End Function

    Public Function GetWidthNew() As Integer
        GetWidthNew = Me.lWidth

    End Function

    Public Function GetContainerArea() As CD_ContainerArea
        GetContainerArea = Me.oFatherMatRel.oContainerArea
    End Function

    'implementation of internal functions ---------------------------------------
    Private Function _CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
        _CDDataObject_eClass = enumClassType.CT_LOCKED_AREA
    End Function

    ''' <summary>
    ''' Returns RV_FALSE unless an A_UN_LOCK action finds its area in the container area. The area
    ''' removed is oAction.oObject, but the container area comes from this object's father relation.
    ''' </summary>
    Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Dim oCurParentContainerArea As CD_ContainerArea
        Dim oCurLockedArea As CD_LockedArea
        _CDDataObject_Modify = enumReturnValue.RV_FALSE
        Select Case oAction.eAction
            Case enumAction.A_UN_LOCK
                oCurParentContainerArea = GetContainerArea()
                oCurLockedArea = oAction.oObject
                If oCurParentContainerArea.collLockedAreas.IsItem(oCurLockedArea.sOID) Then
                    oCurParentContainerArea.RemoveLockedArea(oCurLockedArea)
                    _CDDataObject_Modify = enumReturnValue.RV_TRUE
                    ' Without the locked-areas feature the container area's lock length is reset
                    ' to 0.
                    If Not oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
                        oCurParentContainerArea.dLockLength = 0
                    End If
                    ' The delete hint goes out before the positions are recalculated, and the
                    ' container update hint goes out after, so the view sees the final positions.
                    oCViewController.Submit(oCurLockedArea, enumHint.H_DELETE)
                    oCurParentContainerArea.CalcContainerPositions(False, Nothing)
                    oCViewController.Submit(oCurParentContainerArea, enumHint.H_UPDATE)
                End If
            Case Else
                'not spezified
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing because no value is assigned.
    ''' </summary>
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        'only for coding
    End Function

    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        _CDDataObject_sOID = Me.sOID
    End Function

    Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        'only for coding
    End Function

    'terminate all assignments
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        'not part of a class
        Me.oFatherMatRel = Nothing
    End Function


End Class
