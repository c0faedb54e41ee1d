Friend Class CD_WalkwayPoint
    ''Class to hold a Walkway-Point of one Workplace for later calculation of walktimes
    ''Definitions of walking points:
    ''   - WWP_PROCESS_START: Start point of Process inside station; just before first action station
    ''   - WWP_STATION_START: Start point of Process; first action point of any workplace that is right
    ''                        to this one OR first action point of next Process
    ''   - WWP_PROCESS_END:   End point of process inside station; last action point within a station
    ''   - WWP_STATION_END:   End point of a station;  last action point of a station that is left to any Process
    ''   - WWP_LOAD_START:    Start point for tool loading (optional)
    ''   - WWP_LOAD_END:      End point for tool loading (optional)

    Public X As Double
    Public Y As Double
    Public eWalkwayPoint As enumWalkwayPoint
    Public oProcess As CD_Process

	''' <summary>
	''' Copies coordinates and point type. The process is shared with the original, not cloned.
	''' </summary>
	Friend Function Clone() As CD_WalkwayPoint
		
		Dim oClone As New CD_WalkwayPoint

        oClone.X = Me.X
		oClone.Y = Me.Y
        oClone.eWalkwayPoint = Me.eWalkwayPoint
        oClone.oProcess = Me.oProcess
		
		Clone = oClone
		
	End Function
	
	
	''' <summary>
	''' Only releases the process reference. The process itself is not torn down.
	''' </summary>
	Public Function TearDown() As Boolean

        Dim bSucc As Boolean = True
		
        oProcess = Nothing
        TearDown = bSucc
	
	End Function
	
End Class
