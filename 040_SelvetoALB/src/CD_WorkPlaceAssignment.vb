' Records one placement of a process on a workplace, with its start time, gap time and container
' area side. The time getters return values rounded to five decimals while the raw values are
' kept, so comparisons against the getters see the rounded figures.
Option Explicit On

Friend Class CD_WorkPlaceAssignment
	Private m_oWorkplace As CD_Workplace
	Private m_oProcess As CD_Process
	Private m_dGapTime As Double
	Private m_dStartTime As Double
	Private m_eContainerAreaSide As enumSide
    Friend Property oProcess() As CD_Process
        Get
            oProcess = m_oProcess
        End Get
        Set(ByVal Value As CD_Process)
            m_oProcess = Value
        End Set
    End Property

    Friend Property oWorkplace() As CD_Workplace
        Get
            oWorkplace = m_oWorkplace
        End Get
        Set(ByVal Value As CD_Workplace)
            m_oWorkplace = Value
        End Set
    End Property

    Friend Property dGapTime() As Double
        Get
            ' For example, a stored 1.234567 reads back as 1.23457, but the unrounded value stays
            ' stored.
            dGapTime = Math.Round(m_dGapTime, 5)
        End Get
        Set(ByVal Value As Double)
            m_dGapTime = Value
        End Set
    End Property

    Friend Property eContainerAreaSide() As enumSide
        Get
            eContainerAreaSide = m_eContainerAreaSide
        End Get
        Set(ByVal Value As enumSide)
            m_eContainerAreaSide = Value
        End Set
    End Property

    Friend Property dStartTime() As Double
        Get
            ' Rounded like dGapTime, so small floating differences in computed start times vanish
            ' on read.
            dStartTime = Math.Round(m_dStartTime, 5)
        End Get
        Set(ByVal Value As Double)
            m_dStartTime = Value
        End Set
    End Property
End Class
