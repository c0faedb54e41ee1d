' Draws the container areas of the 2D balancing view on the AddFlow diagram, together with their
' locked sub-areas, their outside corners, and the walking-direction nodes of those corners. Each
' diagram element is built by a create step that adds and sizes a node, then a format step that
' styles it. A position step recomputes location and size from the model geometry when the view
' changes. Every created node carries the model object's OID in Tag and in its "Key" property, and
' is registered as a CV_ScreenObject in m_dictScreenObjects. The position and remove steps later
' find the node again through that registration. When the walkway view is visible, the positioning
' methods first rewrite the station's X (and for advanced material planning also Y) in the model
' geometry, so the nodes are placed from the adjusted values.
Imports Lassalle.Flow

Partial Friend Class CV_Balancing2D
    Inherits CV_AbstractView


#Region "Create & Remove"
#Region "lLockedAreaCreateNew"
    ''' <summary>
    ''' Builds the node for one locked area under the newer locked-area feature. Screen X is the sum
    ''' of station X, container X and the area's own lStartX; screen Y is built the same way from
    ''' lStartY. Both are scaled relative to the father material relation rather than the container.
    ''' For example, station X 1000, container X 20 and lStartX 150 give a model X of 1170 before
    ''' scaling. The scaled length goes in the third argument of Nodes.Add and the scaled width in
    ''' the fourth. This matches the position methods, which set Size.Width from a length and
    ''' Size.Height from a width.
    ''' </summary>
    Private Sub lLockedAreaCreateNew(ByRef oLockedArea As CD_LockedArea)
        Dim oFlowNode As Node
        Dim oScreenObject As CV_ScreenObject
        Dim oContainerArea As CD_ContainerArea

        'Create a node and set the necessary properties for the node
        'The Tag property is used for storing the object OID (used for identifying the node)
        '2D Screen Coordinates of Geo
        Dim iWidthNode As Integer
        Dim iHeightNode As Integer
        Dim iXNode As Integer
        Dim iYNode As Integer
        Dim iXStation As Integer

        oContainerArea = oLockedArea.GetContainerArea

        iHeightNode = oLockedArea.lLength
        iWidthNode = oLockedArea.lWidth
        iXStation = oLockedArea.lStartX
        '================== NEW ====================
        iXNode = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X + iXStation, oLockedArea.oFatherMatRel)
        iYNode = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y _
                + oLockedArea.lStartY, oLockedArea.oFatherMatRel)
        iHeightNode = lScaleViewLength(iHeightNode, oContainerArea)
        iWidthNode = lScaleViewWidth(iWidthNode, oContainerArea)

        ' Tag and Key both hold the OID, so lLockedAreaFormat can find this node by scanning Tags.
        oFlowNode = oAddFlowALB.Nodes.Add(iXNode, iYNode, iHeightNode, iWidthNode)
        oFlowNode.Tag = oLockedArea.sOID
        oFlowNode.Properties("Key").Value = oLockedArea.sOID

        'Create a screenobject for each node and add a screen object to the collection
        'of Screen objects
        oScreenObject = New CV_ScreenObject
        ' Registering the screen object is what lets lLockedAreaPosition, lLockedAreaPositionNew
        ' and lLockedAreaRemove find this node again by OID.
        oScreenObject.SetData_NET(oFlowNode, -1, oLockedArea.sOID, oLockedArea)
        m_dictScreenObjects.Add(oScreenObject)
    End Sub

#End Region
#Region "lLockedAreaPosition"
    ''' <summary>
    ''' Repositions the node of a locked area under the older layout, scaling against the container
    ''' area. X is offset by the father material relation's X, but Y gets no per-area offset. Height
    ''' uses the whole container width, so the node spans the container's full depth, and width uses
    ''' the relation's total length.
    ''' </summary>
    Private Sub lLockedAreaPosition(ByRef oLockedArea As CD_LockedArea)
        On Error GoTo ErrorHandler

        Dim oContainerArea As CD_ContainerArea
        Dim oFlowNode As Node
        Dim oScreenObject As CV_ScreenObject
        Dim oNewPositionF As PointF
        Dim oNewSizeF As SizeF

        'Store the current container area
        oContainerArea = oLockedArea.GetContainerArea


        ' A failing lookup must not jump to the error report; it just leaves oScreenObject as
        ' Nothing, and the node is then not touched.
        On Error Resume Next
        'Get the screenobject
        oScreenObject = m_dictScreenObjects.ItemByOID(oLockedArea.sOID)

        If Err.Number <> 0 Then Err.Clear()
        On Error GoTo ErrorHandler

        If oScreenObject IsNot Nothing Then
            oFlowNode = oScreenObject.oNode_NET
            oNewPositionF = New PointF(oFlowNode.Location.X, oFlowNode.Location.Y)
            oNewPositionF.X = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X _
                + oLockedArea.oFatherMatRel.pGeometry.X, oContainerArea)
            oNewPositionF.Y = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y, oContainerArea)
            oFlowNode.Location = oNewPositionF

            oNewSizeF = New SizeF(oFlowNode.Size)
            oNewSizeF.Width = lScaleViewLength(oLockedArea.oFatherMatRel.GetTotalLength, oContainerArea)
            oNewSizeF.Height = lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)
            oFlowNode.Size = oNewSizeF
        End If


' Execution also falls through to this label on success, where Err.Number is 0 and nothing is
' reported.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CV_Balancing2D::lLockedAreaPosition", Err.Number, Err.Description)
        End If
    End Sub
#End Region
#Region "lLockedAreaPositionNew"
    ''' <summary>
    ''' Newer positioning of a locked area. Unlike lLockedAreaPosition, it adds the father
    ''' relation's Y offset, sizes the height from the locked area's own lWidth, and scales every
    ''' value relative to oFatherMatRel.
    ''' </summary>
    Private Sub lLockedAreaPositionNew(ByRef oLockedArea As CD_LockedArea)
        On Error GoTo ErrorHandler

        Dim oContainerArea As CD_ContainerArea
        Dim oFlowNode As Node
        Dim oScreenObject As CV_ScreenObject
        Dim oNewPositionF As PointF
        Dim oNewSizeF As SizeF

        'Store the current container area
        oContainerArea = oLockedArea.GetContainerArea

        On Error Resume Next
        'Get the screenobject
        oScreenObject = m_dictScreenObjects.ItemByOID(oLockedArea.sOID)

        If Err.Number <> 0 Then Err.Clear()
        On Error GoTo ErrorHandler

        ' This writes the station X in the model, not just on screen. The node position computed
        ' below therefore already uses the shifted value.
        If oCV_Walkway2D.Visible Then
            'Adjustment of x coordinate, because of added entry lines
            oContainerArea.oStation.pGeometry.X = 60 + (oContainerArea.oStation.GetSequenceNumber - 1) * _
                    (oCDAta.oCSettings.oProject.DefaultStationLength)
        End If

        If oScreenObject IsNot Nothing Then
            oFlowNode = oScreenObject.oNode_NET
            oNewPositionF = New PointF(oFlowNode.Location.X, oFlowNode.Location.Y)
            oNewPositionF.X = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X + oLockedArea.oFatherMatRel.pGeometry.X, oLockedArea.oFatherMatRel)
            oNewPositionF.Y = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y + oLockedArea.oFatherMatRel.pGeometry.Y, oLockedArea.oFatherMatRel)
            oFlowNode.Location = oNewPositionF

            oNewSizeF = New SizeF(oFlowNode.Size)
            oNewSizeF.Width = lScaleViewLength(oLockedArea.oFatherMatRel.GetTotalLength, oLockedArea.oFatherMatRel)
            oNewSizeF.Height = lScaleViewWidth(oLockedArea.lWidth, oLockedArea.oFatherMatRel)
            oFlowNode.Size = oNewSizeF
        End If


ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CV_Balancing2D::lLockedAreaPosition", Err.Number, Err.Description)
        End If
    End Sub
#End Region
#Region "lLockedAreaFormat"
    ''' <summary>
    ''' Styles the locked-area node and tags it with CT_LOCKED_AREA in UserData. It finds the node
    ''' by scanning every diagram node for a Tag equal to the OID; the loop does not stop early, so
    ''' the last match wins. If no node matches, oFlowNode stays Nothing and no formatting happens.
    ''' </summary>
    Private Sub lLockedAreaFormat(ByRef oLockedArea As CD_LockedArea)

        Dim oContainerArea As CD_ContainerArea
        Dim oFlowNode As Node
        Dim iIndex As Integer

        On Error GoTo ErrorHandler
        oContainerArea = oLockedArea.GetContainerArea()

        On Error Resume Next
        'Find node to format
        For iIndex = 1 To oForm.AddFlowALB.Nodes.Count
            ' Nodes is zero-based, hence iIndex - 1 for the 1-based loop counter.
            If oForm.AddFlowALB.Nodes(iIndex - 1).Tag = oLockedArea.sOID Then
                oFlowNode = oForm.AddFlowALB.Nodes(iIndex - 1)
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()
        On Error GoTo ErrorHandler
        If oFlowNode IsNot Nothing Then

            With oFlowNode
                .Properties("Key").Value = oLockedArea.sOID
                .Properties("UserData").Value = enumClassType.CT_LOCKED_AREA
                .FillColor = ColorTranslator.FromWin32(FARBE_STATION_GESPERRT)
                ' Under the newer feature the area shows its own name and can be selected;
                ' otherwise it shows the translated static "Locked" label and keeps the node's
                ' default selectability.
                If oFeature.IsNewLockedArea Then
                    .Text = oLockedArea.sName
                    .Tooltip = oLockedArea.sName.ToString
                    .Selectable = True
                Else
                    .Text = TT("Locked") 'static text
                End If
                ' Locked areas take the opposite text alignment to outside corners on the same
                ' side: bottom on the left side, top otherwise.
                If oContainerArea.eSide = enumSide.S_LEFT Then
                    .Alignment = Alignment.CenterBOTTOM
                Else
                    .Alignment = Alignment.CenterTOP
                End If
                .Font = New Font(New FontFamily("Arial"), 10, FontStyle.Bold)
                .Shape.Style = ShapeStyle.RoundBox
                .XMoveable = False
                .YMoveable = False
            End With
        End If

ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("CV_Balancing2D::lLockedAreaFormat", Err.Number, Err.Description)
        End If
    End Sub
#End Region
#Region "lLockedAreaRemove"
    ''' <summary>
    ''' Relies on a screen object being registered for the OID, since there is no error handling
    ''' here. The node is removed from the diagram before the screen object is dropped, because the
    ''' node is reached only through that screen object.
    ''' </summary>
    Private Sub lLockedAreaRemove(ByRef oLockedArea As CD_LockedArea)
        Dim oFlowNode As Node

        oFlowNode = m_dictScreenObjects.ItemByOID(oLockedArea.sOID).oNode_NET
        oForm.AddFlowALB.Nodes.Remove(oFlowNode)
        RemoveScreenObject(oLockedArea)
    End Sub
#End Region

#Region "lContainerAreaPosition"
    ''' <summary>
    ''' Moves and resizes an already created container node, then repositions every locked area in
    ''' it with the variant matching the feature flag. The station geometry is adjusted first, so
    ''' the container and its locked areas are all placed from the same updated station coordinates.
    ''' </summary>
    Private Sub lContainerAreaPosition(ByRef oUnlockedNode As Node, ByRef oContainerArea As CD_ContainerArea)
        Dim oNewPoint As PointF
        Dim oNewSize As SizeF
        Dim oLockedArea As CD_LockedArea

        'Adjustment of x coordinate, because of added entry lines
        If oCV_Walkway2D.Visible Then
            ' The first station starts at 60 and each next one is DefaultStationLength further on.
            ' For example, sequence number 3 with a default length of 500 gives 60 + 2 * 500 =
            ' 1060.
            oContainerArea.oStation.pGeometry.X = 60 + (oContainerArea.oStation.GetSequenceNumber - 1) * _
                    (oCDAta.oCSettings.oProject.DefaultStationLength)
        End If
        '=============================== NEW ==========================================
        If oFeature.IsAdvMatPlan AndAlso oCV_Walkway2D.Visible Then
            ' Station Y becomes the left container's width plus 70. Both outside corners are then
            ' recalculated so that lOutsideCornerPosition picks up the new station placement.
            oContainerArea.oStation.pGeometry.Y = oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + 60 _
                    + 10
            oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).CalcOutsideCornerPosition()
            oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).CalcOutsideCornerPosition()
        End If
        '==============================================================================
        'Positionate container area
        oNewPoint = New PointF(oUnlockedNode.Location.X, oUnlockedNode.Location.Y)
        oNewPoint.X = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X, oContainerArea)
        oNewPoint.Y = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y, oContainerArea)
        oUnlockedNode.Location = oNewPoint
        oNewSize = New SizeF(oUnlockedNode.Size)
        oNewSize.Width = lScaleViewLength(oContainerArea.pGeometry.Length, oContainerArea)
        oNewSize.Height = lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)
        oUnlockedNode.Size = oNewSize

        'And its locked subareas
        For Each oLockedArea In oContainerArea.collLockedAreas
            If oFeature.IsNewLockedArea Then
                '=================================== NEW ========================================
                lLockedAreaPositionNew(oLockedArea)
                '================================================================================
            Else
                lLockedAreaPosition(oLockedArea)
            End If
        Next
    End Sub

#End Region

#Region "lOutsideCornerPosition"
    ''' <summary>
    ''' Places an outside-corner node from the corner's own geometry, which is used as an absolute
    ''' position without adding station offsets. The node is sized like its container area.
    ''' </summary>
    Private Sub lOutsideCornerPosition(ByRef oNode As Node, ByRef oOutsideCorner As CD_OutsideCorner)

        'local
        Dim oNewPoint As PointF
        Dim oNewSize As SizeF

        'Adjustment of x coordinate, because of added entry lines
        If oCV_Walkway2D.Visible Then
            ' The station X is rewritten before the corner is placed, but the corner's pGeometry
            ' itself is not recalculated here.
            oOutsideCorner.oContainerArea.oStation.pGeometry.X = 60 + (oOutsideCorner.oContainerArea.oStation.GetSequenceNumber - 1) * _
                    (oCDAta.oCSettings.oProject.DefaultStationLength)
        End If

        ''''CALCULATE NODE POSITION

        oNewPoint = New PointF(oNode.Location.X, oNode.Location.Y)
        oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner)
        oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner)
        oNode.Location = oNewPoint

        oNewSize = New SizeF(oNode.Size)

        oNewSize.Height = lScaleViewWidth(oOutsideCorner.oContainerArea.pGeometry.Width, oOutsideCorner.oContainerArea)
        oNewSize.Width = lScaleViewLength(oOutsideCorner.oContainerArea.pGeometry.Length, oOutsideCorner.oContainerArea)
        oNode.Size = oNewSize

        'Set position for direction triangle too
        If (oOutsideCorner.oLeftDirection IsNot Nothing) And (oOutsideCorner.oRightDirection IsNot Nothing) Then
            lDirectionPosition(oOutsideCorner.oLeftDirection, oOutsideCorner, enumDirection.DT_LEFT)
            lDirectionPosition(oOutsideCorner.oRightDirection, oOutsideCorner, enumDirection.DT_RIGHT)
        End If

    End Sub

#End Region

#Region "lContainerAreaCreate"
    ''' <summary>
    ''' Creates the container node and registers it. Then, for each locked area, it runs the create
    ''' variant chosen by the feature flag followed by lLockedAreaFormat. Formatting must follow
    ''' creation because it finds the node by its Tag. With advanced material planning the outside
    ''' corner is also created and formatted. Only the container node is returned to the caller.
    ''' </summary>
    Private Function lContainerAreaCreate(ByRef oContainerArea As CD_ContainerArea) As Node

        Dim oFlowNode As Node
        Dim oOutsideCornerNode As Node
        Dim oScreenObject As CV_ScreenObject
        Dim oLockedArea As CD_LockedArea
        Dim iHeightNode As Integer
        Dim iWidthNode As Integer
        '2D Screen Coordinates of Geo
        Dim iXNode As Integer
        Dim iYNode As Integer

        'Create a node and set the necessary properties for the node
        'The Tag property is used for storing the object OID (used for identifying the node)

        iXNode = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X, oContainerArea)
        iYNode = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y, oContainerArea)
        ' Here too the scaled length is passed third and the scaled width fourth to Nodes.Add.
        iWidthNode = lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)
        iHeightNode = lScaleViewLength(oContainerArea.pGeometry.Length, oContainerArea)

        oFlowNode = oAddFlowALB.Nodes.Add(iXNode, iYNode, iHeightNode, iWidthNode)
        oFlowNode.Tag = oContainerArea.sOID
        oFlowNode.Properties("Key").Value = oContainerArea.sOID

        'Create a screen object for each node and add the screen object to the collection 
        'of screen objects
        oScreenObject = New CV_ScreenObject
        oScreenObject.SetData_NET(oFlowNode, -1, oContainerArea.sOID, oContainerArea)
        m_dictScreenObjects.Add(oScreenObject)

        'create locked areas
        'Draw all the locked areas contained in the container area
        For Each oLockedArea In oContainerArea.collLockedAreas
            If oFeature.IsNewLockedArea Then
                '=================================== NEW =============================                    
                lLockedAreaCreateNew(oLockedArea)
                '====================================================================
            Else
                lLockedAreaCreate(oLockedArea)
            End If
            lLockedAreaFormat(oLockedArea)
        Next oLockedArea

        If oFeature.IsAdvMatPlan Then
            oOutsideCornerNode = lOutsideCornerCreate(oContainerArea.oOutsideCorner)
            lOutsideCornerFormat(oOutsideCornerNode, oContainerArea.oOutsideCorner)
        End If

        Return oFlowNode


    End Function
#End Region

#Region "lOutsideCornerFormat"

    ''' <summary>
    ''' Styles an outside-corner node as a transparent, fixed, non-selectable orange box. Its text
    ''' comes from GetPageInfoFormat.
    ''' </summary>
    Private Sub lOutsideCornerFormat(ByRef oNode As Node, ByRef oOutsideCorner As CD_OutsideCorner)
        With oNode

            ' This replaces the "_OTCORNER" key set in lOutsideCornerCreate with the corner's own
            ' OID. That OID is the one its screen object was registered under.
            .Properties("Key").Value = oOutsideCorner.sOID
            .Tag = oOutsideCorner.sOID
            .Properties("UserData").Value = enumClassType.CT_OUTSIDECORNER
            .FillColor = ColorTranslator.FromWin32(ORANGE)
            .Text = oOutsideCorner.GetPageInfoFormat

            ' Outside corners on the left side put their text at the top, and all others at the
            ' bottom.
            If oOutsideCorner.oContainerArea.eSide = enumSide.S_LEFT Then
                .Alignment = Alignment.CenterTOP
            Else
                .Alignment = Alignment.CenterBOTTOM
            End If

            .Font = New Font(New FontFamily("Arial"), 8, FontStyle.Regular)
            .Shape.Style = ShapeStyle.RoundBox
            .XMoveable = False
            .YMoveable = False
            .Selectable = False

            .Transparent = True

        End With
    End Sub

#End Region

#Region "lOutsideCornerCreate"
    ''' <summary>
    ''' Creates the outside-corner node from the corner's geometry and registers it under the
    ''' corner's OID. It then creates the left and right direction nodes. Each direction node is
    ''' created, formatted, positioned, stored on the corner, and registered as a screen object, in
    ''' that order.
    ''' </summary>
    Private Function lOutsideCornerCreate(ByRef oOutsideCorner As CD_OutsideCorner) As Node

        Dim oFlowNode As Node
        Dim oScreenObject As CV_ScreenObject
        Dim iHeightNode As Integer
        Dim iWidthNode As Integer
        Dim iXNode As Integer
        Dim iYNode As Integer

        '4) Create FlowNode
        iXNode = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner)
        iYNode = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner)
        iWidthNode = lScaleViewWidth(oOutsideCorner.oContainerArea.pGeometry.Width, oOutsideCorner.oContainerArea)
        iHeightNode = lScaleViewLength((oOutsideCorner.oContainerArea.pGeometry.Length), oOutsideCorner.oContainerArea)

        oFlowNode = oAddFlowALB.Nodes.Add(iXNode, iYNode, iHeightNode, iWidthNode)
        ' The initial Tag and Key combine the container OID with a suffix. lOutsideCornerFormat
        ' later overwrites both.
        oFlowNode.Tag = oOutsideCorner.oContainerArea.sOID & "_OTCORNER"
        oFlowNode.Properties("Key").Value = oOutsideCorner.oContainerArea.sOID & "_OTCORNER"

        '6) Create ScreenObject and push it into the collection
        oScreenObject = New CV_ScreenObject
        oScreenObject.SetData_NET(oFlowNode, -1, oOutsideCorner.sOID, oOutsideCorner)
        m_dictScreenObjects.Add(oScreenObject)

        ''''Create directions to show walking direction


        Dim oLeftDirection As Node
        Dim oRightDirection As Node

        oLeftDirection = lDirectionCreate(oOutsideCorner)
        lDirectionFormat(oLeftDirection, oOutsideCorner, enumDirection.DT_LEFT)
        lDirectionPosition(oLeftDirection, oOutsideCorner, enumDirection.DT_LEFT)
        ' Storing the node on the corner is what lets lOutsideCornerPosition move it later.
        oOutsideCorner.oLeftDirection = oLeftDirection
        oScreenObject = New CV_ScreenObject
        ' The screen object is keyed by the Tag the node carries after lDirectionFormat has run,
        ' so registration has to come after formatting.
        oScreenObject.SetData_NET(oLeftDirection, -1, oLeftDirection.Tag)
        m_dictScreenObjects.Add(oScreenObject)

        oRightDirection = lDirectionCreate(oOutsideCorner)
        lDirectionFormat(oRightDirection, oOutsideCorner, enumDirection.DT_RIGHT)
        lDirectionPosition(oRightDirection, oOutsideCorner, enumDirection.DT_RIGHT)
        oOutsideCorner.oRightDirection = oRightDirection
        oScreenObject = New CV_ScreenObject
        oScreenObject.SetData_NET(oRightDirection, -1, oRightDirection.Tag)
        m_dictScreenObjects.Add(oScreenObject)


        Return oFlowNode

    End Function
#End Region

#Region "lPageInfoCreate"
    ''' <summary>
    ''' Adds a page-info node at the origin with a fixed initial size. lPageInfoPosition sets its
    ''' real place and size.
    ''' </summary>
    Private Function lPageInfoCreate(ByVal oOutsideCorner As Object) As Node
        Return oForm.AddFlowALB.Nodes.Add(0, 0, 100, 50)
    End Function

    Public Sub lPageInfoFormat(ByRef oNode As Node, ByRef oOutsideCorner As CD_OutsideCorner)
        With oNode

            ' The "PageInfo_" prefix keeps this node's Key and Tag distinct from the
            ' outside-corner node, which uses the bare corner OID.
            .Properties("Key").Value = "PageInfo_" & oOutsideCorner.sOID()
            .Tag = "PageInfo_" & oOutsideCorner.sOID()
            .Properties("UserData").Value = enumClassType.CT_PAGEINFO
            .FillColor = ColorTranslator.FromWin32(ORANGE)
            .Text = "3/5"
            .Alignment = Alignment.CenterTOP
            .Font = New Font(New FontFamily("Arial"), 7, FontStyle.Italic)
            .Shape.Style = ShapeStyle.RoundBox
            .XMoveable = False
            .YMoveable = False
            .Selectable = False

            .Transparent = True
            .DashStyle = Drawing2D.DashStyle.Custom

        End With
    End Sub


    ''' <summary>
    ''' Sizes a page-info label to the scaled width of 300 and a fixed height of 13, and centres it
    ''' horizontally over the corner. For example, a corner screen X of 100, a scaled container
    ''' length of 200 and a label width of 60 give 100 + 100 - 30 = 170. Left-side labels sit at the
    ''' corner's top edge. Right-side labels sit at the bottom edge, at corner Y plus the scaled
    ''' container width minus 13. For any other side, the current size and location are written back
    ''' unchanged.
    ''' </summary>
    Private Sub lPageInfoPosition(ByRef oNode As Node, ByRef oOutsideCorner As CD_OutsideCorner)
        Dim oNewSize As SizeF
        Dim oNewPoint As PointF

        With oNode
            oNewSize = New SizeF(.Size)
            oNewPoint = New PointF(.Location.X, .Location.Y)

            'position
            Select Case oOutsideCorner.oContainerArea.eSide
                Case enumSide.S_LEFT
                    oNewSize.Width = lScaleViewLength(300, oOutsideCorner)
                    oNewSize.Height = 13
                    oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner) + lScaleViewLength((oOutsideCorner.oContainerArea.pGeometry.Length), oOutsideCorner.oContainerArea) / 2 - oNewSize.Width / 2
                    oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner)

                Case enumSide.S_RIGHT
                    oNewSize.Width = lScaleViewLength(300, oOutsideCorner)
                    oNewSize.Height = 13
                    oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner) + lScaleViewLength((oOutsideCorner.oContainerArea.pGeometry.Length), oOutsideCorner.oContainerArea) / 2 - oNewSize.Width / 2
                    oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner) + lScaleViewWidth((oOutsideCorner.oContainerArea.pGeometry.Width), oOutsideCorner.oContainerArea) - oNewSize.Height
            End Select

            .Size = oNewSize
            .Location = oNewPoint

        End With
    End Sub

#End Region


#Region "lDirectionCreate"
    ''' <summary>
    ''' Adds a direction node at the origin with a placeholder size. lDirectionFormat and
    ''' lDirectionPosition then give it its real appearance and place.
    ''' </summary>
    Private Function lDirectionCreate(ByRef oOutsideCorner As CD_OutsideCorner) As Node

        Return oForm.AddFlowALB.Nodes.Add(0, 0, 1000, 100)

    End Function

#End Region

#End Region


End Class
