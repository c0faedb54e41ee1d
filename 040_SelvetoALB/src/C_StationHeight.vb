' Stores a station's allowed heights as a bit set in m_iVal, one bit per enumStationHeight value,
' where each bit is 2 raised to that value. Heights that are unset or all set count as not defined
' and match anything. Otherwise Matches also accepts the level one above or below, and
' MatchesHeights compares two stations level by level through Matches. A new instance starts with
' only the SH_UNDEFINED bit set and five levels.
Option Explicit On

Friend Class C_StationHeight

    Private m_bCanBeModifiedByAutoBalancing As Boolean
    Private m_iVal As Integer
    ''' <summary>
    ''' Used only by bMatchesAll, to fix the all-set threshold.
    ''' </summary>
    Private m_lNumLevel As Integer
    Private m_lNumChanged As Integer
    ''' <summary>
    ''' Example: a value of 3 gives 2^3 = 8, which is bit 3.
    ''' </summary>
    Private Function lGetEnumBitValue(ByRef eVal As enumStationHeight) As Short
        Return CShort(2 ^ eVal)
    End Function

    Public Function Clone() As C_StationHeight
        Dim oHeight As New C_StationHeight
        With oHeight
            .lNumLevel = lNumLevel
            .iAllHeights = Me.m_iVal
            .bCanBeModifiedByAutoBalancing = Me.m_bCanBeModifiedByAutoBalancing
            .lNumChanged = Me.m_lNumChanged
        End With
        Clone = oHeight
    End Function

    ''' <summary>
    ''' An undefined or all-set height on either side, or identical bit sets, match at once.
    ''' Otherwise each level set in Me is tried from very high down to very low. The first level
    ''' that oComp matches, exactly or one level off, returns True, and the result is False only
    ''' when none does.
    ''' </summary>
    Public Function MatchesHeights(ByVal oComp As C_StationHeight) As Boolean
        If bNotDefined() Or oComp.bNotDefined Then
            MatchesHeights = True
        ElseIf oComp.iAllHeights = m_iVal Then
            MatchesHeights = True
        Else
            MatchesHeights = True

            If Me.MatchesExact(enumStationHeight.SH_VERYHIGH) Then
                'station is SC
                If oComp.Matches(enumStationHeight.SH_VERYHIGH) Then
                    Exit Function
                End If
            End If


            If Me.MatchesExact(enumStationHeight.SH_HIGH) Then
                'station is H2
                If oComp.Matches(enumStationHeight.SH_HIGH) Then
                    Exit Function
                End If
            End If

            If Me.MatchesExact(enumStationHeight.SH_MEDIUM) Then
                'station is HI
                If oComp.Matches(enumStationHeight.SH_MEDIUM) Then
                    Exit Function
                End If
            End If

            If Me.MatchesExact(enumStationHeight.SH_LOW) Then
                'station is LO
                If oComp.Matches(enumStationHeight.SH_LOW) Then
                    Exit Function
                End If

            End If

            If Me.MatchesExact(enumStationHeight.SH_VERYLOW) Then
                'station is L2
                If oComp.Matches(enumStationHeight.SH_VERYLOW) Then
                    Exit Function
                End If
            End If

            MatchesHeights = False
        End If

    End Function

    ''' <summary>
    ''' True when a high bit is set and no low bit is; a station with both high and low bits set is
    ''' neither high nor low.
    ''' </summary>
    Public Function bIsHigh() As Boolean
        bIsHigh = (Me.MatchesExact(enumStationHeight.SH_VERYHIGH) Or Me.MatchesExact(enumStationHeight.SH_HIGH)) _
                        And Not (Me.MatchesExact(enumStationHeight.SH_VERYLOW) Or Me.MatchesExact(enumStationHeight.SH_LOW))
    End Function

    Public Function bIsLow() As Boolean
        bIsLow = (Me.MatchesExact(enumStationHeight.SH_VERYLOW) Or Me.MatchesExact(enumStationHeight.SH_LOW)) _
      And Not (Me.MatchesExact(enumStationHeight.SH_VERYHIGH) Or Me.MatchesExact(enumStationHeight.SH_HIGH))
    End Function

    ''' <summary>
    ''' Replaces all bits with the single bit for eData, whereas AddHeight ORs that bit in.
    ''' </summary>
    Public Sub SetHeight(ByVal eData As enumStationHeight)
        m_iVal = lGetEnumBitValue(eData)
    End Sub

    Public Sub AddHeight(ByVal eData As enumStationHeight)
        m_iVal = m_iVal Or lGetEnumBitValue(eData)
    End Sub

    Public Function bNotDefined() As Boolean
        bNotDefined = (lIsUndefined() Or (Me.bMatchesAll))
    End Function

    Private Function lIsUndefined() As Boolean
        lIsUndefined = CBool(IIf((Me.MatchesExact(enumStationHeight.SH_UNDEFINED) Or m_iVal = 0), True, False))
    End Function

    ''' <summary>
    ''' With five levels the threshold is 2^6 - 2 = 62, the sum of bits 1 to 5, so the test holds
    ''' once those five bits are all set or m_iVal is larger.
    ''' </summary>
    Public Function bMatchesAll() As Boolean

        bMatchesAll = CBool(IIf(m_iVal >= (2 ^ (m_lNumLevel + 1) - 2), True, False))
    End Function

    Private Sub Class_Initialize()
        Me.SetHeight(enumStationHeight.SH_UNDEFINED)
        Me.lNumLevel = 5
        m_bCanBeModifiedByAutoBalancing = True
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    ''' <summary>
    ''' The And leaves either the height's bit or zero, and the implicit conversion to Boolean turns
    ''' any nonzero result into True.
    ''' </summary>
    Public Function MatchesExact(ByRef lHeight As Integer) As Boolean

        MatchesExact = m_iVal And lGetEnumBitValue(CType(lHeight, enumStationHeight))
    End Function

    ''' <summary>
    ''' Heights outside the range above SH_UNDEFINED up to 5 always match. Inside that range, the
    ''' exact bit or the bit one level up or down is enough, and the checks against SH_VERYHIGH and
    ''' SH_VERYLOW keep the neighbour inside the range. Example: with only bit k set, heights k - 1,
    ''' k and k + 1 match wherever they lie in the range.
    ''' </summary>
    Public Function Matches(ByRef lHeight As Integer) As Boolean
        Matches = False
        If bNotDefined() Then
            Matches = True
        ElseIf MatchesExact(lHeight) Then
            Matches = True
        ElseIf lHeight <= enumStationHeight.SH_UNDEFINED Or lHeight > 5 Then
            Matches = True
        Else
            If lHeight < enumStationHeight.SH_VERYHIGH Then
                If MatchesExact(lHeight + 1) Then
                    Matches = True
                End If
            End If
            If lHeight > enumStationHeight.SH_VERYLOW Then
                If MatchesExact(lHeight - 1) Then
                    Matches = True
                End If
            End If
        End If
    End Function

    Property lNumLevel() As Integer
        Get
            Return Me.m_lNumLevel
        End Get
        Set(ByVal Value As Integer)
            Me.m_lNumLevel = Value

        End Set
    End Property

    Property bCanBeModifiedByAutoBalancing() As Boolean
        Get
            bCanBeModifiedByAutoBalancing = Me.m_bCanBeModifiedByAutoBalancing
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCanBeModifiedByAutoBalancing = Value
        End Set
    End Property

    Property lNumChanged() As Integer
        Get
            Return Me.m_lNumChanged
        End Get
        Set(ByVal Value As Integer)
            Me.m_lNumChanged = Value
        End Set
    End Property

    Public Property iAllHeights() As Integer
        Get
            Return Me.m_iVal
        End Get
        Set(ByVal Value As Integer)
            Me.m_iVal = Value
        End Set
    End Property


    Public Sub ResetHeight()
        Me.m_iVal = enumStationHeight.SH_UNDEFINED
    End Sub
End Class
