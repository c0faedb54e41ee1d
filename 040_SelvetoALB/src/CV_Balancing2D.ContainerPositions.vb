Imports Lassalle.Flow

Partial Friend Class CV_Balancing2D
    Inherits CV_AbstractView


    ''' <summary>
    ''' Places and sizes the node of a material relation in the container area beside its station,
    ''' then redraws its sub-boxes. Returns True on success.
    ''' </summary>
    Private Function lContainerPosition(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation) As Boolean

        Dim oPrevSize As SizeF
        Dim lMaxNodeHeight As Double
        Dim oStation As CD_Station
        Dim oNodeCenter As PointF
        Dim oWorkplace As CD_Workplace
        Dim oNodeSize As SizeF

        ' A missing relation or container area leaves the function returning False and the node
        ' untouched.
        If IsSomething(oMatRelation) Then
            If IsSomething(oMatRelation.oContainerArea) Then
                oStation = oMatRelation.oContainerArea.oStation
            Else
                gDebugStop("lContainerPosition: oMatRelation.oContainerArea is nothing")
                GoTo ExitFunction
            End If
        Else
            gDebugStop("lContainerPosition: oMatRelation is nothing")
            GoTo ExitFunction
        End If

        ' In this view a material's width runs vertically and becomes the node height, while its
        ' length becomes the node width.
        lMaxNodeHeight = oMatRelation.GetTotalWidth
        '0508
        If oCV_Walkway2D.Visible Then
            ' With the walkway view shown, station X is rebuilt from its sequence number before
            ' scaling. For example, sequence 3 with a station length of 1000 gives 60 + 2 * 1000 =
            ' 2060.
            oStation.pGeometry.X = 60 + (oStation.GetSequenceNumber - 1) * (oCDAta.oCSettings.oProject.DefaultStationLength + 0)
        End If

        oNodeCenter = New PointF(oNode.Location.X, oNode.Location.Y)

        ' Sets the node on the right place
        If oMatRelation.eSide = enumSide.S_LEFT Then
            ' Uses strict <, so a relation exactly as wide as the default is placed at the area's
            ' top without its own Y offset, although the size check below does not mark it orange.
            If lMaxNodeHeight < oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                oNodeCenter.Y = lScaleViewYCoordinate(CInt(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oMatRelation.pGeometry.Y), oMatRelation)
            Else
                oNodeCenter.Y = lScaleViewYCoordinate(CInt(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y), oMatRelation)
            End If
        ElseIf oMatRelation.eSide = enumSide.S_RIGHT Then
            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Y + oMatRelation.pGeometry.Y), oMatRelation)
        End If

        oNodeCenter.X = lScaleViewXCoordinate(CInt(oStation.pGeometry.X + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.X + oMatRelation.pGeometry.X), oMatRelation)
        'UPGRADE_WARNING: View the properties of the updated object oNode.Location The properties on this control have changed at Upgrade. 
        oNode.Location = oNodeCenter
        'Changes the node layout
        'UPGRADE_WARNING: View the methods and properties that affect the previous object. Some methods and properties that may have affected the previous object have changed. Please view the documentation for more information. 
        oPrevSize = New SizeF(oNode.Size)
        With oNode
            'UPGRADE_WARNING: View the methods and properties that affect the updated object. Some methods and properties that may have affected the updated object have changed. Please view the documentation for more information. 
            oNodeSize = New SizeF(.Size)
            oNodeSize.Width = lScaleViewLength(CInt(oMatRelation.GetTotalLength), oMatRelation)
            ' Both sides are rounded to 5 decimals, so a width that differs from the default only
            ' by rounding noise still counts as fitting. For example, 600.0000001 and 600 both
            ' round to 600, so the node is not marked orange.
            If Math.Round(oMatRelation.GetTotalWidth, 5) <= Math.Round(CDec(oCDAta.oCSettings.oProject.DefaultMatAreaWidth), 5) Then
                oNodeSize.Height = lScaleViewWidth(CInt(oMatRelation.GetTotalWidth), oMatRelation)
            Else
                ' An oversized area is clamped to the default area width and filled orange. Here
                ' only the height is clamped; length is never limited.
                oNodeSize.Height = lScaleViewWidth(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, oMatRelation)
                .FillColor = ColorTranslator.FromWin32(ORANGE)
            End If
            'UPGRADE_WARNING: View the properties of the updated object oNode.Size The properties on this control have changed at Upgrade. 
            .Size = oNodeSize
            oPrevSize = oNodeSize
            'UPGRADE_WARNING: View the properties of the updated object .Hidden The properties on this control have changed at Upgrade. 
            .Hidden = False
        End With

        ' Passing the station lets the sub-box update reposition it when the walkway view is
        ' shown.
        lContainerVisuUpdate(oNode, oMatRelation, oStation)

        lContainerPosition = True
ExitFunction:
    End Function

    ''' <summary>
    ''' Same as lContainerPosition, but for a relation placed at an outside corner; positions are
    ''' taken from the corner's geometry.
    ''' </summary>
    Private Function lContainerPositionInOC(ByRef oNode As Node, ByRef oMatRelation As CD_MaterialRelation) As Boolean

        Dim lMaxNodeHeight As Double
        Dim oNodeCenter As PointF
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oNodeSize As SizeF

        If IsSomething(oMatRelation) Then
            If IsSomething(oMatRelation.oOutsideCorner) Then
                oStation = oMatRelation.oOutsideCorner.oContainerArea.oStation
                ' The direction markers are deselected only when both exist.
                If Not oMatRelation.oOutsideCorner.oLeftDirection Is Nothing And Not oMatRelation.oOutsideCorner.oRightDirection Is Nothing Then
                    oMatRelation.oOutsideCorner.oLeftDirection.Selected = False
                    oMatRelation.oOutsideCorner.oRightDirection.Selected = False
                End If
            Else
                gDebugStop("lContainerPosition: oMatRelation.oContainerArea is nothing")
                GoTo ExitFunction
            End If
        Else
            gDebugStop("lContainerPosition: oMatRelation is nothing")
            GoTo ExitFunction
        End If

        lMaxNodeHeight = oMatRelation.GetTotalWidth
        '0508

        oNodeCenter = New PointF(oNode.Location.X, oNode.Location.Y)

        ' Sets the node on the right place
        If oMatRelation.eSide = enumSide.S_LEFT Then
            If lMaxNodeHeight < oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                oNodeCenter.Y = lScaleViewYCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.Y + oMatRelation.pGeometry.Y), oMatRelation)
            Else
                oNodeCenter.Y = lScaleViewYCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.Y), oMatRelation)
            End If
        ElseIf oMatRelation.eSide = enumSide.S_RIGHT Then
            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.Y + oMatRelation.pGeometry.Y), oMatRelation)
        End If

        oNodeCenter.X = lScaleViewXCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.X + oMatRelation.pGeometry.X), oMatRelation)
        'UPGRADE_WARNING: View the properties of the updated object oNode.Location The properties on this control have changed at Upgrade. 
        oNode.Location = oNodeCenter
        'Changes the node layout
        With oNode
            'UPGRADE_WARNING: View the methods and properties that affect the updated object. Some methods and properties that may have affected the updated object have changed. Please view the documentation for more information. 
            oNodeSize = New SizeF(.Size)
            ' Unlike areas beside a station, an outside-corner node is also clamped in length to
            ' the station length and turns orange when that length is exceeded.
            If Math.Round(oMatRelation.GetTotalLength, 5) <= Math.Round(CDec(oCDAta.oCSettings.oProject.DefaultStationLength), 5) Then
                oNodeSize.Width = lScaleViewLength(CInt(oMatRelation.GetTotalLength), oMatRelation)
            Else
                oNodeSize.Width = lScaleViewLength(oCDAta.oCSettings.oProject.DefaultStationLength, oMatRelation)
                .FillColor = ColorTranslator.FromWin32(ORANGE)
            End If
            If Math.Round(oMatRelation.GetTotalWidth, 5) <= Math.Round(CDec(oCDAta.oCSettings.oProject.DefaultMatAreaWidth), 5) Then
                oNodeSize.Height = lScaleViewWidth(CInt(oMatRelation.GetTotalWidth), oMatRelation)
            Else
                oNodeSize.Height = lScaleViewWidth(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, oMatRelation)
                .FillColor = ColorTranslator.FromWin32(ORANGE)
            End If
            'UPGRADE_WARNING: View the properties of the updated object oNode.Size The properties on this control have changed at Upgrade. 
            .Size = oNodeSize
            'UPGRADE_WARNING: View the properties of the updated object .Hidden The properties on this control have changed at Upgrade. 
            .Hidden = False
        End With

        ' Sends the outside-corner node to the back, so its dotted sub-boxes stay visible on top.
        oNode.ZOrder = 0

        ' No station is passed, so the station geometry is left alone and only the outside-corner
        ' branches position the sub-boxes.
        lContainerVisuUpdate(oNode, oMatRelation)

        lContainerPositionInOC = True
ExitFunction:
    End Function

    '     Description : Updates the information (shape/size...) of the AdvMatContainer corresponding to the materialrelation
    '     Parameters  : oNode : the AdvMatContainer Node,
    '                   oMatRelation : the materialrelation corresponding to the advMatContainer,
    '                   oStation : the corresponding station,
    '                   bForceUpdate : true of false  (see New >> function v5.0),
    '     Returns     : True/False
    '     Remarks     :
    '============================================================================================================

    Public Function lContainerVisuUpdate(ByVal oNode As Node, Optional ByRef oMatRelation As CD_MaterialRelation = Nothing, Optional ByRef oStation As CD_Station = Nothing, Optional ByVal bForceUpdate As Boolean = False) As Boolean

        Dim oNodeChildren As Item.ChildrenCollection
        Dim lNodeIndex As Integer
        Dim bOK As Boolean
        Dim bDelegate As Boolean
        Dim oNodeCenter As PointF
        Dim oNodeSize As SizeF
        Dim oGraphicInfo As CD_GraphicInfo

        bDelegate = oNode.RemoveChildren
        'children initialization
        oNodeCenter = New PointF(oNode.Location.X, oNode.Location.Y)
        oNodeSize = New SizeF(oNode.Size)
        bOK = False
        oNodeChildren = oNode.Children
        If IsSomething(oNodeChildren) Then
            oNodeChildren.Clear()
        End If

        ' If the container is multi-containers or multiworkplace
        If (oMatRelation.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth) Or (oMatRelation.GetTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength And oNode.FillColor = ColorTranslator.FromWin32(ORANGE)) Then
            If Not bForceUpdate Then GoTo ExitFunction
        End If
        ' A fixed-area relation gets no sub-boxes but still returns True.
        If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then

        Else
            'updates to a new version the encoded infos of the oMatrelation object. This function is called when the materialrelation is created.
            oMatRelation.UpdateGraphicInfo()
            ' The collection is indexed from 1, and entries that are not a CD_GraphicInfo are
            ' skipped.
            For lNodeIndex = 1 To oMatRelation.collGraphicRelationOIDs.Count
                oGraphicInfo = CType(oMatRelation.collGraphicRelationOIDs(lNodeIndex), CD_GraphicInfo)
                If IsSomething(oGraphicInfo) Then
                    oGraphicInfo.oMatRelation.UpdateGraphicInfo()

                    Dim oContainerBox As Node
                    ' The 10 x 10 size is only a placeholder; size and location are set below.
                    oContainerBox = New Node(10, 10, 10, 10)
                    '0412
                    oNodeSize.Height = lScaleViewWidth(oGraphicInfo.oMatRelation.GetOneContainerWidth, oGraphicInfo.oMatRelation)
                    oNodeSize.Width = lScaleViewLength(oGraphicInfo.oMatRelation.GetOneContainerLength, oGraphicInfo.oMatRelation)
                    'UPGRADE_WARNING: View the methods and properties that affect the updated object oContainerBox.Size Bounds have changed from 'True' to 'False'. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    oContainerBox.Size = oNodeSize

                    If oCV_Walkway2D.Visible And IsSomething(oStation) Then oStation.pGeometry.X = 60 + (oStation.GetSequenceNumber - 1) * (oCDAta.oCSettings.oProject.DefaultStationLength + 0)
                    '0508
                    If oFeature.IsAdvMatPlan Then
                        If oCV_Walkway2D.Visible Then
                            If IsSomething(oStation) Then
                                ' Puts the station below the left container area plus 70. The
                                ' outside corners are calculated only after this, so they see the
                                ' new station Y.
                                oStation.pGeometry.Y = oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + 60 + 10  '0803
                                oStation.oContainerArea(enumSide.S_LEFT).CalcOutsideCornerPosition()
                                oStation.oContainerArea(enumSide.S_RIGHT).CalcOutsideCornerPosition()
                            End If
                        End If
                    End If

                    If oMatRelation.eSide = enumSide.S_LEFT Then
                        If Not oMatRelation.oOutsideCorner Is Nothing Then
                            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.Y + oGraphicInfo.pGeometry.Y), oGraphicInfo.oMatRelation)
                            oNodeCenter.X = lScaleViewXCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.X + oGraphicInfo.pGeometry.X), oGraphicInfo.oMatRelation)
                        End If
                        If Not oMatRelation.oContainerArea Is Nothing AndAlso IsSomething(oStation) Then
                            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oGraphicInfo.pGeometry.Y), oGraphicInfo.oMatRelation)
                            oNodeCenter.X = lScaleViewXCoordinate(CInt(oStation.pGeometry.X + oStation.oContainerArea(enumSide.S_LEFT).pGeometry.X + oGraphicInfo.pGeometry.X), oGraphicInfo.oMatRelation)
                        End If
                    ElseIf oMatRelation.eSide = enumSide.S_RIGHT Then
                        If Not oMatRelation.oOutsideCorner Is Nothing Then
                            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.Y + oGraphicInfo.pGeometry.Y), oGraphicInfo.oMatRelation)
                            oNodeCenter.X = lScaleViewXCoordinate(CInt(oMatRelation.oOutsideCorner.pGeometry.X + oGraphicInfo.pGeometry.X), oGraphicInfo.oMatRelation)
                        End If
                        ' This runs after the outside-corner branch, so when a relation has both
                        ' an outside corner and a container area with a station, the station-based
                        ' position wins.
                        If Not oMatRelation.oContainerArea Is Nothing AndAlso IsSomething(oStation) Then
                            oNodeCenter.Y = lScaleViewYCoordinate(CInt(oStation.pGeometry.Y + oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Y + oGraphicInfo.pGeometry.Y), oGraphicInfo.oMatRelation)
                            oNodeCenter.X = lScaleViewXCoordinate(CInt(oStation.pGeometry.X + oStation.oContainerArea(enumSide.S_RIGHT).pGeometry.X + oGraphicInfo.pGeometry.X), oGraphicInfo.oMatRelation)
                        End If
                    End If
                    'UPGRADE_WARNING: View the properties of the updated object oContainerBox.Location The properties on this control have changed at Upgrade. 
                    oContainerBox.Location = oNodeCenter

                    ' Moves the box by 5 and shrinks it by 10 in view units, after scaling, so
                    ' each dotted box sits inset inside the container's footprint. For example, a
                    ' 100 x 60 box at (200, 300) becomes 90 x 50 at (205, 305).
                    oNodeCenter.X = oNodeCenter.X + 5
                    oNodeCenter.Y = oNodeCenter.Y + 5
                    oNodeSize.Width = oNodeSize.Width - 10
                    oNodeSize.Height = oNodeSize.Height - 10
                    'UPGRADE_WARNING: View the properties of the updated object oContainerBox.Location The properties on this control have changed at Upgrade. 
                    oContainerBox.Location = oNodeCenter
                    'UPGRADE_WARNING: View the properties of the updated object oContainerBox.Size The properties on this control have changed at Upgrade. 
                    oContainerBox.Size = oNodeSize
                    With oContainerBox
                        .Shape.Style = CType(31, ShapeStyle)
                        .DrawColor = Color.Black
                        .Selectable = False
                        .DrawWidth = 1
                        .DashStyle = Drawing2D.DashStyle.Dash
                        oForm.AddFlowALB.Nodes.Add(oContainerBox)
                        ' Parenting the box to oNode makes it part of oNode.Children, which is
                        ' cleared at the start of the next update, so the boxes do not pile up.
                        .Parent = oNode
                        .Transparent = True
                        ' Count - 1 is the highest z-order, so each dotted box is drawn above its
                        ' parent node.
                        .ZOrder = oForm.AddFlowALB.Items.Count - 1
                    End With
                End If
            Next lNodeIndex
        End If

        bOK = True

ExitFunction:
        lContainerVisuUpdate = bOK
    End Function

End Class
