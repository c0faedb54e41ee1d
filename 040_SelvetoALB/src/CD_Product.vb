' Computes where a product body lies on the line for one process task and builds a
' distance-weighted graph of its body points. The constructor fixes the product position at the
' task's start time and builds a 3x3 homogeneous transform from the body length, width and
' direction. It then derives the occupied size and maps every allowed body point into global
' coordinates, storing each one by key and as a node of the occlusion graph. The target-point
' functions read these positions. All state is Shared, so each construction replaces what every
' instance returns.
Imports GeometryLibrary
Imports Graph

''' <summary>
''' A helper class that can produce information about the geometry of a product instance.
''' </summary>
''' <remarks></remarks>
Class CD_Product
  Private Shared m_productMeasure As Vector2D
  Private Shared m_transformation As modMatrixLib.Matrix
  Private Shared m_oPosOfBodyPoint As Dictionary(Of String, Vector2D)
  Private Shared m_oTask As CDR_ProcessWorkplace
  Private Shared m_oProductPosition As Vector2D
  Private Shared m_OcclusionGraph As UndirectedGraph(Of Vector2D) = Nothing
  ''' <summary>
  ''' Returns the occlusion graph.
  ''' </summary>
  Function getOcclusionGraph() As UndirectedGraph(Of Vector2D)
    Return m_OcclusionGraph
  End Function


  ''' <summary>
  ''' Body point coordinates count as percent of length and width, hence the /100; adding the
  ''' absolute value shifts the rotated box back into the positive quadrant. At angle 0, c13=-L/2
  ''' becomes 0, so (100,0) maps to (L,0). At π/2, c13=W/2 becomes W and c23 becomes 0, so (x,y)
  ''' maps to about (W-W·y/100, L·x/100).
  ''' </summary>
  Private Shared Sub GenerateTransformationMtx()
    Dim dOrientationAngle As Double = OrientationAngle

    Dim c11 As Double = Length / 100 * Math.Cos(dOrientationAngle)
    Dim c12 As Double = -Width / 100 * Math.Sin(dOrientationAngle)
    Dim c13 As Double = (-Length * Math.Cos(dOrientationAngle) _
                         + Width * Math.Sin(dOrientationAngle)) / 2
    c13 += Math.Abs(c13)
    Dim c21 As Double = Length / 100 * Math.Sin(dOrientationAngle)
    Dim c22 As Double = Width / 100 * Math.Cos(dOrientationAngle)
    Dim c23 As Double = (-Length * Math.Sin(dOrientationAngle) _
                         - Width * Math.Cos(dOrientationAngle)) / 2
    c23 += Math.Abs(c23)
    Dim c31 As Double = 0
    Dim c32 As Double = 0
    Dim c33 As Double = 1
    m_transformation = modMatrixLib.CreateMatrix(3, 3, _
                            New Double() {c11, c12, c13, _
                                          c21, c22, c23, _
                                          c31, c32, c33})
  End Sub

  Private Shared Sub initGraph(ByRef oOffset As Vector2D)
    fillGraph(oOffset)
    ' connectNodes looks positions up by key, so the nodes must exist first.
    connectNodes()
  End Sub

  Private Shared Sub fillGraph(ByRef oOffset As Vector2D)
    'Filling considers position of product and rotation angle.
    Dim m_x As Double = 0
    Dim m_y As Double = 0
    Dim m_w As Double = 1

    Dim vectorBodyPoint As modMatrixLib.Matrix = _
        CreateMatrix(3, 1, New Double() {m_x, m_y, m_w})
    Dim resultBP As modMatrixLib.Matrix
    Dim resultVec As Vector2D
    m_oPosOfBodyPoint = New Dictionary(Of String, Vector2D)

    Dim m_oBodyPointColl As CD_BodyPointColl = oCDAta.colAllowedBodyPoints
    m_OcclusionGraph = New UndirectedGraph(Of Vector2D)
    ' The third component stays 1 so the translation column applies. Dictionary.Add throws on a
    ' repeated sKey.
    For Each oBodyPoint As CD_BodyPoint In m_oBodyPointColl
      vectorBodyPoint.Element(0, 0) = oBodyPoint.Position.X
      vectorBodyPoint.Element(1, 0) = oBodyPoint.Position.Y
      resultBP = modMatrixLib.MultiplyMatrix(m_transformation, vectorBodyPoint)
      resultVec = (New Vector2D( _
        resultBP.Element(0, 0), _
        resultBP.Element(1, 0)))
      resultVec = resultVec + oOffset
      m_oPosOfBodyPoint.Add(oBodyPoint.sKey, resultVec)
      m_OcclusionGraph.AddNode(resultVec)
    Next oBodyPoint
  End Sub

  Private Shared Sub connectNodes()
    ' These ten edges form a closed ring, each weighted by its length.
    connectBodyPoints("ID_11", "ID_12")
    connectBodyPoints("ID_12", "ID_13")
    connectBodyPoints("ID_13", "ID_14")
    connectBodyPoints("ID_14", "ID_24")
    connectBodyPoints("ID_24", "ID_34")
    connectBodyPoints("ID_34", "ID_33")
    connectBodyPoints("ID_33", "ID_32")
    connectBodyPoints("ID_32", "ID_31")
    connectBodyPoints("ID_31", "ID_21")
    connectBodyPoints("ID_21", "ID_11")

    ' Edges through ID_22 and ID_23 cost five times their length, which makes crossing the body
    ' dearer than going around it.
    connectBodyPoints("ID_12", "ID_22", 5)
    connectBodyPoints("ID_22", "ID_32", 5)
    connectBodyPoints("ID_13", "ID_23", 5)
    connectBodyPoints("ID_23", "ID_33", 5)

  End Sub

  Private Shared Sub connectBodyPoints(ByVal id1 As String, ByVal id2 As String, Optional scale As Double = 1)
    Dim vec1 As GeometryLibrary.Vector2D = m_oPosOfBodyPoint.Item(id1)
    Dim vec2 As GeometryLibrary.Vector2D = m_oPosOfBodyPoint.Item(id2)
    Dim dist As Double = Solver.calculateDistance(vec1, vec2)
    dist *= scale
    m_OcclusionGraph.ConnectNodes(vec1, vec2, dist)
  End Sub


  Sub New(ByVal oTask As CDR_ProcessWorkplace)
    m_oTask = oTask

    Dim dStartTime As Double = m_oTask.dStartTime
    Dim oWorkplace As CD_Station = m_oTask.oWorkplace.oStation
    Dim oProductVariant As CD_ProductVariant = m_oTask.oProcess.oProductVariant
    ' The position is fillGraph's offset. The transform must precede DetermineMeasure and
    ' initGraph, and the measure must exist before CalcPositionBesideProduct reads OccupiedWidth.
    m_oProductPosition = oWorkplace.CalcPositionOfProduct(oProductVariant, dStartTime)

    'This defines the mapping from local coords to global ones.
    GenerateTransformationMtx()
    DetermineMeasure()

    initGraph(m_oProductPosition)
  End Sub

  Private Shared Function CalcPositionBesideProduct() As Vector2D
    Dim dProductLength As Double
    Dim eSide As enumSide
    Dim dStationWidth As Double
    Dim oTypePoint As typePoint

    With m_oTask.oWorkplace
      ' Any side other than right is treated as left.
      If .GetSide(oTypePoint) = enumSide.S_RIGHT Then eSide = enumSide.S_RIGHT Else eSide = enumSide.S_LEFT
      dStationWidth = .oStation.pGeometry.Width
      dProductLength = .oStation.oContainerArea(eSide).pGeometry.Width
    End With

    ' This is the midpoint between the product edge (station width/2 + OccupiedWidth/2) and the
    ' area's inner edge (station width − area width). For example, 2000, 6000 and 1000 give 1500,
    ' so Y is 4500 on the right and 1500 on the left.
    Dim dOffsetX As Double = (OccupiedWidth + dStationWidth - 2 * dProductLength) / 4
    If Not eSide = enumSide.S_RIGHT Then dOffsetX = dOffsetX * (-1)

    CalcPositionBesideProduct = New Vector2D
    CalcPositionBesideProduct.X = m_oProductPosition.X
    CalcPositionBesideProduct.Y = dStationWidth / 2 + dOffsetX
  End Function

  ''' <summary>
  ''' Returns the target point of the task.
  ''' </summary>
  ''' <remarks></remarks>
  Function getTargetPoint() As Vector2D
    Dim oBodyPoint As CD_BodyPoint
    With m_oTask.oProcess.oWorkArea
      oBodyPoint = .getFirstBodyPoint
    End With
    ' Without a body point the target lies beside the product; otherwise the key must be in the
    ' fillGraph map, or the lookup throws.
    If oBodyPoint Is Nothing Then
      Return CalcPositionBesideProduct()
    Else
      Return m_oPosOfBodyPoint(oBodyPoint.sKey)
    End If
  End Function

  Function getTargetPointAtEndOfTask() As Vector2D
    Dim oStation As CD_Station
    Dim dTime As Double
    With m_oTask
      oStation = .oWorkplace.oStation
      dTime = .oProcess.dTime
    End With
    Dim oProductVariant As CD_ProductVariant = m_oTask.oProcess.oProductVariant
    Dim vecDelta As New Vector2D(0, 0)
    ' The product moves only along X: speed 0.5 and time 40 shift the target by 20.
    vecDelta.X = oStation.dProductSpeed(oProductVariant) * dTime
    Return getTargetPoint() + vecDelta
  End Function


  ''' <summary>
  ''' Maps (100,0) and (0,100) and subtracts them, so the translation cancels. Angle 0 gives (L,−W),
  ''' and a quarter turn gives (W,L), which swaps OccupiedLength and OccupiedWidth.
  ''' </summary>
  Private Shared Sub DetermineMeasure()
    Dim m_x_o As Double = 100
    Dim m_y_o As Double = 0
    Dim m_w_o As Double = 1
    Dim pointO As modMatrixLib.Matrix = _
        CreateMatrix(3, 1, New Double() {m_x_o, m_y_o, m_w_o})

    Dim m_x_l As Double = 0
    Dim m_y_l As Double = 100
    Dim m_w_l As Double = 1
    Dim pointL As modMatrixLib.Matrix = _
        CreateMatrix(3, 1, New Double() {m_x_l, m_y_l, m_w_l})

    'Calculation in global coord system
    Dim resultO As modMatrixLib.Matrix
    Dim resultL As modMatrixLib.Matrix
    resultO = modMatrixLib.MultiplyMatrix(m_transformation, pointO)
    resultL = modMatrixLib.MultiplyMatrix(m_transformation, pointL)

    Dim resultVecO As New Vector2D(resultO.Element(0, 0), resultO.Element(1, 0))
    Dim resultVecL As New Vector2D(resultL.Element(0, 0), resultL.Element(1, 0))
    m_productMeasure = resultVecO - resultVecL
  End Sub
  ''' <summary>
  ''' Width
  ''' </summary>
  ''' <value></value>
  ''' <remarks>positive value</remarks>
  Public Shared ReadOnly Property OccupiedWidth() As Double
    Get
      Return (Math.Abs(m_productMeasure.Y))
    End Get
  End Property

  ''' <summary>
  ''' The length changes depending on the orientation.
  ''' </summary>
  ''' <value></value>
  ''' <remarks>positive value</remarks>
  Public Shared ReadOnly Property OccupiedLength() As Double
    Get
      Return (Math.Abs(m_productMeasure.X))
    End Get
  End Property

  ''' <summary>
  ''' The width of the workpiece without rotating it around its point.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property Width() As Double
    Get
      Return oCDAta.oCSettings.oWalkways.lBodyWidth
    End Get
  End Property

  ''' <summary>
  ''' The length of the workpiece without rotating it around its point.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property Length() As Double
    Get
      Return oCDAta.oCSettings.oWalkways.lBodyLength
    End Get
  End Property


  Private Shared ReadOnly Property OrientationAngle() As Double
    Get
      ' Each step of eBodyDirection is a quarter turn: 1 gives π/2, and 2 gives π.
      Return Math.PI * CInt(oCDAta.oLine.eBodyDirection) / 2
    End Get
  End Property

End Class
