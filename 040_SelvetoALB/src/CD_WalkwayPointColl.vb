Option Strict Off
Option Explicit On
''' <summary>
''' Walkway points in the order they were added, plus a running walkway sum. Each step from one
''' point to the next adds distance/1000, except a step starting at a WWP_PROCESS_START point.
''' </summary>
Friend Class CD_WalkwayPointColl
	Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Private m_dWalkwaySum As Double = 0.0
    ''' <summary>
    ''' Only while this is True does each new segment append the running sum to
    ''' mCollectionOfWalkwayLength.
    ''' </summary>
    Private m_currentStation As Boolean = False

    ''Collection sums of the walkway length
    Public mCollectionOfWalkwayLength As New ArrayList

    ''' <summary>
    ''' Stores copies of X and Y, not the vector.
    ''' </summary>
    Public Function Add(ByRef oPosition As GeometryLibrary.Vector2D, ByRef eWalkwayPoint As enumWalkwayPoint, ByRef oProcess As CD_Process) As CD_WalkwayPoint

        Dim oNewWalkwayPoint As New CD_WalkwayPoint

		oNewWalkwayPoint.X = oPosition.X
		oNewWalkwayPoint.Y = oPosition.Y
        oNewWalkwayPoint.eWalkwayPoint = eWalkwayPoint
        oNewWalkwayPoint.oProcess = oProcess
		
		AddReference(oNewWalkwayPoint)

		Add = oNewWalkwayPoint	'return new object

	End Function

    ''' <summary>
    ''' Counts WWP_PROCESS_START points among the first iIdxLimit points (all points if iIdxLimit
    ''' &lt; 1) and adds one. Example: starts at points 1 and 4 of 5, iIdxLimit 3, gives 2; no limit
    ''' gives 3; an empty collection gives 1.
    ''' </summary>
    Public Function CountProcesses(Optional ByVal iIdxLimit As Integer = 0) As Integer
        ''Count the processes in the collection.
        ''iIdxLimit is the location until which the processes should be counted!

        Dim iNumProcesses As Integer = 0

        Dim iNumToLoop As Integer = Math.Min(mCol.Count, iIdxLimit)

        ''if iIdxLimit is set to "0" count the amount of processes until the end!
        If iIdxLimit < 1 Then
            iNumToLoop = mCol.Count
        End If

        For i As Integer = 1 To iNumToLoop
            If mCol.Item(i).eWalkwayPoint = enumWalkwayPoint.WWP_PROCESS_START Then
                iNumProcesses += 1
            End If
        Next

        '' Add +1 to iliNumProcesses, because counting starts with 0
        iNumProcesses = iNumProcesses + 1


        Return iNumProcesses

    End Function

''' <summary>
''' Points are stored without keys, so only an Integer index 1..Count works. Anything else raises an
''' error.
''' </summary>
Public Default ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_WalkwayPoint
    Get
        'used when referencing an element in the collection
        'vntIndexKey contains either the Index or Key to the collection,
        'this is why it iS declared as a Variant
        'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item("Key")
        
        Item = mCol.Item(vntIndexKey)
    End Get
End Property

Public ReadOnly Property Count() As Integer
    Get
        'used when retrieving number of elements in the
        'ColXY collection. Syntax: Debug.Print x.Count
        Count = mCol.Count()
    End Get
End Property
Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
	GetEnumerator = mCol.GetEnumerator
End Function


Public ReadOnly Property dWalkWaySum() As Double
Get
	
	dWalkWaySum = m_dWalkwaySum

End Get
End Property

Public Sub New()
	MyBase.New()
	
End Sub

	
''' <summary>
''' Clears the points and the sum, but not mCollectionOfWalkwayLength. The points are not torn down.
''' </summary>
Public Sub RemoveAll()

    mCol.Clear()

    m_dWalkwaySum = 0

End Sub

'Destroy all individuals and set collection to nothing
Public Function TearDown() As Boolean
    Dim bSucc As Boolean = True
    Dim oWalkwayPoint As CD_WalkwayPoint

    For Each oWalkwayPoint In mCol
        oWalkwayPoint.TearDown()
    Next

    mCol = Nothing

    TearDown = bSucc

End Function
	
	
	''' <summary>
	''' The first point adds nothing. Later points add the distance from the previous point divided
	''' by 1000, unless the previous point is WWP_PROCESS_START. Example: a distance of 2500 adds
	''' 2.5.
	''' </summary>
	Private Sub AddReference(ByRef oWalkwayPoint As CD_WalkwayPoint)
		''Add a walkway point object whose reference is specified to the collection
		
        Dim iNumOfObjects As Integer

        Dim bAddToWalkwayLength As Boolean
        Dim oWalkwayPointPrevious As CD_WalkwayPoint
        Dim dDistance As Double
        Dim v2D_StandardWalkwayPoint, v2D_AddWalkwayPoint As GeometryLibrary.Vector2D
        iNumOfObjects = mCol.Count

        If iNumOfObjects > 0 Then
            ''This is a real walkway between two points.
            ''change in walkway length if:
            ''   - point added is not the start of the process
            ''   - old point NOT exists OR old point is not start of the process
            
           
            oWalkwayPointPrevious = CType(mCol.Item(iNumOfObjects), CD_WalkwayPoint)
            bAddToWalkwayLength = (oWalkwayPointPrevious.eWalkwayPoint <> enumWalkwayPoint.WWP_PROCESS_START)
            If bAddToWalkwayLength Then
                v2D_StandardWalkwayPoint = New GeometryLibrary.Vector2D(oWalkwayPointPrevious.X, oWalkwayPointPrevious.Y)
                v2D_AddWalkwayPoint = New GeometryLibrary.Vector2D(oWalkwayPoint.X, oWalkwayPoint.Y)
                dDistance = GeometryLibrary.Solver.calculateDistance(v2D_StandardWalkwayPoint, v2D_AddWalkwayPoint)

                ''calculate distance in meter
                m_dWalkwaySum += (dDistance / 1000)

                ''add to collection!

                If m_currentStation Then

                    ' Appends the running total, not the segment length. Example: segments 2.0 and
                    ' 1.5 append 2.0, then 3.5.
                    mCollectionOfWalkwayLength.Add(m_dWalkwaySum)

                End If

            End If
        End If

        mCol.Add(oWalkwayPoint)


    End Sub
	
	''' <summary>
	''' Re-adding through AddReference recomputes the sum. The clone's bIsCurrentStation is False,
	''' so its length list stays empty. The sum is then overwritten with the original's; an empty
	''' source leaves it 0.
	''' </summary>
	Public Function Clone() As CD_WalkwayPointColl
		
		Dim oClone As New CD_WalkwayPointColl
		
        Dim oWalkwayPoint As CD_WalkwayPoint
		''make a new object and give back reference
        For Each oWalkwayPoint In mCol
            oClone.AddReference(oWalkwayPoint.Clone())
            oClone.m_dWalkwaySum = Me.m_dWalkwaySum
        Next
		
		Clone = oClone
		
	End Function
	
    Public Property bIsCurrentStation() As Boolean

        Get
            ''return true if the current workplace has to be calculated. During the calculation of the optimization,
            ''the walkway is padly adapted. To suppress this calculation bIsCurrentStation has to be set to false
            ''otherwise the calculation will be correct.
            Return m_currentStation
        End Get

        Set(ByVal value As Boolean)
            ''set current workplace given by a sort function (Gantt chart) for calculation of the walkway. If the current workplace
            ''doesn't calculate the walk way, the optimization doesn't produce the correct results.
            m_currentStation = value
        End Set

    End Property

End Class
