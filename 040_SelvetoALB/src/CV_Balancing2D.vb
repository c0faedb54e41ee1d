' Acts as the 2D line-balancing view: it owns a lazily created frmBalancing2D whose AddFlow
' diagram holds one node per displayed data object. It also keeps the view's display modes and
' converts model geometry from twips into pixel positions and sizes, stretched by
' dBalancing2DScaleFactor according to eBalancing2DScaleMode. The lScaleView* functions are the
' common path for placing nodes, as lLockedAreaCreate shows, and each new node is registered as a
' CV_ScreenObject in m_dictScreenObjects so that it can later be found by OID. SWitchMultiViewmode
' uses that lookup to hide or show nodes per product variant. AdjustViewForZoom and ScrollNode
' move and zoom the diagram, and several of these routines read their modes through the shared
' modMain.oCV_Balancing instance rather than through Me.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Lassalle.Flow

Partial Friend Class CV_Balancing2D
	Inherits CV_AbstractView

	''' <summary>
	''' View identifier for this class; eView returns the same V_ALB value directly.
	''' </summary>
	Private Const E_VIEW As Selveto.ALB.modMain.enumView = Selveto.ALB.modMain.enumView.V_ALB

	Private m_bLoading As Boolean

	Private m_dictChanges As CV_DataObjectDict
	Private m_eDisplayedWPValue As modMain.enumDisplayWPValue

	''' <summary>
	''' Node last pointed at in the diagram; SetPointedNode updates it only while the form is
	''' visible.
	''' </summary>
	Public m_oPointedNode As Lassalle.Flow.Node
	''' <summary>
	''' Display modes read by SWitchMultiViewmode and other callers; the constructor sets defaults
	''' for the mix, time and process modes, and AdjustViewMultimode sets eViewModeMult.
	''' </summary>
	Public eViewModeALBMixmode As Selveto.ALB.modMain.enumViewModeMixMode
	Public eViewModeALBZeit As Selveto.ALB.modMain.enumViewMode
	Public eViewModeMult As Selveto.ALB.modMain.enumViewMultMode
	Public eProcessModeALBZeit As Selveto.ALB.modMain.enumProcessMode
	''' <summary>
	''' Stretch factor for the scaled modes; every scale function ignores it unless it is greater
	''' than 1.
	''' </summary>
	Private m_d2DViewScaleFactor As Double
	Private m_enumBalancing2DScaleMode As Selveto.ALB.modMain.enumBalancing2DScaleModes
	''change 6.9
	Private m_bDoNotShowHugeContMessage As Boolean = False
	''' <summary>
	''' Backing field for oForm; it is replaced with a new form whenever it is missing or disposed.
	''' </summary>
	Private internForm As frmBalancing2D
	''' <summary>
	''' Returns a live form in every case, so callers never need a null check, but a form recreated
	''' after disposal starts without the previous form's state.
	''' </summary>
	Friend ReadOnly Property oForm() As frmBalancing2D

		Get
			' Für komplexe Views, die eine eigene Form verwenden.
			If internForm Is Nothing OrElse internForm.IsDisposed Then

				internForm = New frmBalancing2D

			End If

            Return internForm

		End Get

	End Property
	''' <summary>
	''' The getter goes through oForm, so reading Visible can itself create the form.
	''' </summary>
	Public Property Visible() As Boolean

		Get
			Return oForm.Visible
		End Get
		Set(ByVal Value As Boolean)
			' Hiding the view first clears it through lClear, then hides the form; showing only
			' sets the form's Visible flag.
			If Not Value Then
				lClear()
            End If
			oForm.Visible = Value
		End Set
	End Property
	''change 6.9
	Private Property bDoNotShowHugeContMessage() As Boolean
		Get
			Return m_bDoNotShowHugeContMessage
		End Get
		Set(ByVal Value As Boolean)
			m_bDoNotShowHugeContMessage = Value
		End Set
	End Property
	Public Property dBalancing2DScaleFactor() As Double
		Get
			dBalancing2DScaleFactor = m_d2DViewScaleFactor
		End Get
		Set(ByVal Value As Double)
			m_d2DViewScaleFactor = Value
		End Set
	End Property
	Public Property eBalancing2DScaleMode() As Selveto.ALB.modMain.enumBalancing2DScaleModes

		Get

			Return m_enumBalancing2DScaleMode

		End Get

		Set(ByVal Value As Selveto.ALB.modMain.enumBalancing2DScaleModes)

			m_enumBalancing2DScaleMode = Value

		End Set

	End Property
	''' <summary>
	''' Shortcut to the form's AddFlow diagram control, where all nodes of this view live.
	''' </summary>
	Public ReadOnly Property oAddFlowALB() As AddFlow

		Get

			Return oForm.AddFlowALB

		End Get

	End Property

	Public Overrides ReadOnly Property eView() As Selveto.ALB.modMain.enumView

		Get
			Return modMain.enumView.V_ALB
		End Get

	End Property

	''' <summary>
	''' Registers the form name in modMain.formCollection and sets the default modes: time display,
	''' averaged mix mode, work-area process mode and no scaling.
	''' </summary>
	Public Sub New()
		MyBase.New()

		modMain.formCollection.Add("frmBalancing2D")
		eViewModeALBZeit = modMain.enumViewMode.VM_TIME
		eViewModeALBMixmode = modMain.enumViewModeMixMode.VG_AVERAGE
		eProcessModeALBZeit = modMain.enumProcessMode.PM_WORKAREA
		eBalancing2DScaleMode = modMain.enumBalancing2DScaleModes.SB_NONE

	End Sub

	''' <summary>
	''' Assignments made while the form is hidden are ignored, so m_oPointedNode keeps its previous
	''' node; checking oForm.Visible creates the form if it does not exist yet.
	''' </summary>
	Public Sub SetPointedNode(ByRef oNode As Node)

		If oForm.Visible = False Then

		Else
			m_oPointedNode = oNode
		End If

	End Sub


	''' <summary>
	''' Scrolls the diagram so that oKnoten becomes visible, first with a centering guess, then with
	''' a zoom-dependent second pass if the node is still out of view.
	''' </summary>
	Public Sub ScrollNode(ByRef oKnoten As Node)
		Dim sSah_PROC As String = "modMain.ScrollNode"
		Dim lScrollX As Single
		Dim lScrollY As Single
		Dim iZoom As Single

		lScrollX = oForm.AddFlowALB.ScrollPosition.X
		lScrollY = oForm.AddFlowALB.ScrollPosition.Y
		' Only the vertical zoom is read, and it is applied to both axes below.
		iZoom = oForm.AddFlowALB.Zoom.Y
		' Centers the node horizontally; e.g. Location.X 500, control width 800, node width 100
		' gives 500 - 700/2 = 150.
		lScrollX = oKnoten.Location.X - (oForm.AddFlowALB.Width - oKnoten.Size.Width) / 2
		' If the node is wider than the control, the centering offset turns negative and would
		' scroll past the node, so the scroll falls back to the left edge.
		If lScrollX > oKnoten.Location.X Then lScrollX = 0

		' The node's zoomed bottom edge lies below the visible bottom (control height minus a
		' fixed 90, plus the current scroll), so the view is scrolled down by the node's zoomed
		' top minus the control height and node height.
		If iZoom * (oKnoten.Location.Y + oKnoten.Size.Height) > oForm.AddFlowALB.Height - 90 + oForm.AddFlowALB.ScrollPosition.Y Then

			lScrollY = iZoom * oKnoten.Location.Y - (oForm.AddFlowALB.Height - 70 + oKnoten.Rect.Height)

		Else

            ' Otherwise, when the node starts above the current scroll position, the view scrolls
            ' up to the node's top.
            If oKnoten.Location.Y < oForm.AddFlowALB.ScrollPosition.Y Then

				lScrollY = oKnoten.Location.Y

				If lScrollY > oKnoten.Location.Y Then
					lScrollY = 0
				End If


            End If

        End If

        Dim NewScrolls As Point

        ' CInt rounds the Single values to the nearest integer for the Point.
        NewScrolls = New Point(CInt(lScrollX), CInt(lScrollY))

        oForm.AddFlowALB.ScrollPosition = NewScrolls

        ' IsInView is checked after the first scroll, so the second computation runs only when the
        ' first one did not bring the node on screen.
        If Not oKnoten.IsInView Then

            ' The centering offset is multiplied by the zoom at or below 1 and divided by it above
            ' 1; e.g. X 1000, node width 100, control width 800: zoom 0.5 gives 0.5*950 - 350*0.5
            ' = 300, zoom 2 gives 2*950 - 350/2 = 1725.
            If iZoom <= 1 Then

                lScrollX = iZoom * Math.Abs(oKnoten.Location.X - oKnoten.Size.Width / 2) - (oForm.AddFlowALB.Width - oKnoten.Size.Width) / 2 * iZoom

            Else

                lScrollX = iZoom * Math.Abs(oKnoten.Location.X - oKnoten.Size.Width / 2) - (oForm.AddFlowALB.Width - oKnoten.Size.Width) / 2 / iZoom

            End If

            ' When the current scroll is at or below the node's top, the target is the node's top
            ' minus half its height, otherwise the top plus half its height, each scaled by the
            ' zoom.
            If oForm.AddFlowALB.ScrollPosition.Y >= oKnoten.Location.Y Then
                lScrollY = iZoom * Math.Abs(oKnoten.Location.Y - oKnoten.Size.Height / 2)

            ElseIf oForm.AddFlowALB.ScrollPosition.Y < oKnoten.Location.Y Then

                lScrollY = iZoom * Math.Abs(oKnoten.Location.Y + oKnoten.Size.Height / 2)

            End If

            NewScrolls.X = CInt(lScrollX)
            NewScrolls.Y = CInt(lScrollY)
            oForm.AddFlowALB.ScrollPosition = NewScrolls

        End If

        With oForm.AddFlowALB

            ' Repaints the diagram with the new scroll position.
            .Refresh()

        End With

    End Sub

    ''' <summary>
    ''' Applies product-variant visibility to process nodes; it does nothing while the view is
    ''' hidden.
    ''' </summary>
    Public Sub SWitchMultiViewmode()

        Dim oProcess As CD_Process
        Dim oProductVariant As CD_ProductVariant
        Dim collProcesses As CDR_ProcessWorkplace
        Dim oScreenObject As CV_ScreenObject
        Dim oNET_Node As Node
        Dim oStation As CD_Station
        Dim oWP As CD_Workplace


		'set visibility of objects, according to active productvariant
        If Visible Then
            ' Nodes are shown or hidden only in the separated mix mode; other mix modes leave node
            ' visibility unchanged here.
            If modMain.oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED Then

                For Each oProductVariant In modMain.oCDAta.colProductVariant

                    If oProductVariant.bVisible Then

                        For Each oProcess In oProductVariant.collProcessGraph

                            ' Processes without a workplace have no node in this view and are
                            ' skipped.
                            If IsSomething(oProcess.oWorkplace) Then

                                ' Nodes are found through the screen-object dictionary keyed by
                                ' the process OID, the same key lLockedAreaCreate registers;
                                ' processes without a screen object are skipped.
                                oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)

								If IsSomething(oScreenObject) Then

									oNET_Node = oScreenObject.oNode_NET

                                    ' In show-all mode every process node of a visible variant is
                                    ' shown and selectable; otherwise only processes of the active
                                    ' variant stay visible, and the others are hidden and made
                                    ' non-selectable.
                                    If eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE Then

                                        oNET_Node.Hidden = False
                                        oNET_Node.Selectable = True

                                    ElseIf oProcess.oProductVariant.bActive Then

                                        oNET_Node.Hidden = False
                                        oNET_Node.Selectable = True

                                    Else
                                        oNET_Node.Hidden = True
                                        oNET_Node.Selectable = False
                                    End If


                                End If

                            End If

                        Next oProcess


                    End If

                Next

            End If

			' In fixed-length time mode the process display is rebuilt after the visibility
			' changes.
			If modMain.oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_FIXEDLENGTH Then
                SwitchProcessDisplay(True)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Maps a model Y coordinate (twips) to a pixel position, shifting objects so that stretched
    ''' workplaces do not overlap their neighbours. With the advanced material planning feature the
    ''' separate lScaleViewYCoordinateNew is used instead. Negative results are clamped to 0.
    ''' </summary>
    Public Function lScaleViewYCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer

        Dim lHelp As Integer
        Dim lNewCoordinate As Integer
        Dim lRestBreadth As Double
        Dim lRestOfWP As Integer
        Dim lVisibleWPsWidth As Integer
        Dim lVisibleWPsWidthAfterScale As Integer
        Dim oContainerArea As CD_ContainerArea
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace

        If modMain.oFeature.IsAdvMatPlan Then
            Return lScaleViewYCoordinateNew(lCoordinate, oObjectType)
        End If

        lNewCoordinate = lCoordinate

        ' SB_NONE and any unlisted mode leave the coordinate unchanged, apart from the
        ' twips-to-pixels conversion at the end.
        Select Case eBalancing2DScaleMode

            Case enumBalancing2DScaleModes.SB_NONE

                'Keine Skalierung

            Case enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW


                If dBalancing2DScaleFactor > 1 Then
                    If oObjectType.eClass = enumClassType.CT_PROCESS Then

                        oProcess = CType(oObjectType, CD_Process)

                        ' For a process the passed coordinate is ignored and the position is
                        ' rebuilt from its workplace: scaled left container width + scaled
                        ' workplace width per preceding workplace + sequence times (workplace
                        ' count * 10) + scaled station Y; e.g. 200, 300, factor 2, sequence 2, 3
                        ' workplaces, station Y 100 gives 400 + 600 + 60 + 200 = 1260.
                        lHelp = (oProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * dBalancing2DScaleFactor + oProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oProcess.oWorkplace.lSequenceNumber - 1) + oProcess.oWorkplace.lSequenceNumber * (oProcess.oWorkplace.oStation.collWorkPlace.Count * 10) + oProcess.oWorkplace.oStation.pGeometry.Y * dBalancing2DScaleFactor)
                        lNewCoordinate = lHelp
                        oProcess = Nothing


                    ElseIf oObjectType.eClass = enumClassType.CT_WORKPLACE Then
                        oWorkplace = CType(oObjectType, CD_Workplace)

                        ' Workplaces are scaled and pulled back by 10 per maximum visible
                        ' workplace; e.g. 500 * 1.5 - 4 * 10 = 710.
                        lNewCoordinate = lCoordinate * dBalancing2DScaleFactor - (modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs * 10)
                        oWorkplace = Nothing

                    ElseIf oObjectType.eClass = enumClassType.CT_CONTAINER_AREA Then

                        oContainerArea = CType(oObjectType, CD_ContainerArea)

                        lNewCoordinate = lCoordinate * dBalancing2DScaleFactor

                        ' Only right-side container areas are pulled back like workplaces;
                        ' left-side ones are just scaled.
                        If oContainerArea.eSide = enumSide.S_RIGHT Then

                            lNewCoordinate = lCoordinate * dBalancing2DScaleFactor - (modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs * 10)

                        End If
                        oContainerArea = Nothing

                    ElseIf oObjectType.eClass = enumClassType.CT_MATERIALRELATION Then

                        oMaterialRelation = CType(oObjectType, CD_MaterialRelation)
                        If oMaterialRelation.eSide = enumSide.S_RIGHT Then
                            ' Right-side material relations are pulled back by 10 per visible
                            ' workplace minus one, so by 10 less than right-side container areas.
                            lNewCoordinate = lCoordinate * dBalancing2DScaleFactor - ((modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs - 1) * 10)
                        Else
                            lNewCoordinate = lCoordinate * dBalancing2DScaleFactor
                        End If

                    Else


                        lNewCoordinate = lCoordinate * dBalancing2DScaleFactor


                    End If

                End If

            ' Here only workplace widths are stretched, so each object is shifted by the extra
            ' width its preceding workplaces gained.
            Case enumBalancing2DScaleModes.SB_WORKPLACES_ONLY

                If dBalancing2DScaleFactor > 1 Then

                    Select Case oObjectType.eClass

                        Case enumClassType.CT_CONTAINER_AREA

                            oContainerArea = CType(oObjectType, CD_ContainerArea)

                            If oContainerArea.eSide = enumSide.S_RIGHT Then

                                ' A right container area is placed after its own width plus the
                                ' stretched widths of the maximum visible workplaces plus 10 per
                                ' workplace; Item(1) requires the station to hold at least one
                                ' workplace.
                                lNewCoordinate = oContainerArea.pGeometry.Width + oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs + oContainerArea.oStation.collWorkPlace.Count * 10

                            End If


                            oContainerArea = Nothing

                        Case enumClassType.CT_MATERIALRELATION

                            oMaterialRelation = CType(oObjectType, CD_MaterialRelation)

                            If oMaterialRelation.eSide = enumSide.S_RIGHT Then

                                ' With the PMS feature, workplace widths are counted over the
                                ' line-wide maximum number of visible workplaces; otherwise over
                                ' this station's workplace count. Both use the first workplace's
                                ' width for all of them.
                                If modMain.oFeature.IsPMS Then

                                    lVisibleWPsWidth = oMaterialRelation.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs
                                    lVisibleWPsWidthAfterScale = oMaterialRelation.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs

                                Else

                                    lVisibleWPsWidth = oMaterialRelation.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * oMaterialRelation.oContainerArea.oStation.collWorkPlace.Count
                                    lVisibleWPsWidthAfterScale = oMaterialRelation.oContainerArea.oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * oMaterialRelation.oContainerArea.oStation.collWorkPlace.Count

                                End If

                                ' Space left in the station after subtracting the left container
                                ' width twice.
                                lRestBreadth = oMaterialRelation.oContainerArea.oStation.pGeometry.Width - (oMaterialRelation.oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2)
                                    If modMain.oFeature.IsPMS Then
                                        ' Per-workplace share of that space after 10 for each of
                                        ' the (visible maximum + 1) gaps.
                                        lRestOfWP = (CInt((lRestBreadth - (modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10) / modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs))
                                    Else
                                        lRestOfWP = (CInt((lRestBreadth - (modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs + 1) * 10) / oMaterialRelation.oContainerArea.oStation.collWorkPlace.Count))
                                    End If

                                ' When the remaining share is under 10, the unscaled width is
                                ' taken as 100 and 30 per workplace is added; otherwise the shift
                                ' is the width gained by scaling minus 30 per visible workplace
                                ' (PMS) or minus 10 per workplace.
                                If lRestOfWP < 10 Then

                                    lVisibleWPsWidth = 100

                                    If modMain.oFeature.IsPMS Then
                                        lNewCoordinate = lCoordinate + (lVisibleWPsWidthAfterScale - lVisibleWPsWidth) + (10 * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs * 3)
                                    Else
                                        lNewCoordinate = lCoordinate + (lVisibleWPsWidthAfterScale - lVisibleWPsWidth) + (10 * oMaterialRelation.oContainerArea.oStation.collWorkPlace.Count * 3)
                                    End If

                                Else
                                    If modMain.oFeature.IsPMS Then
                                        lNewCoordinate = lCoordinate + (lVisibleWPsWidthAfterScale - lVisibleWPsWidth - (10 * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs * 3))
                                    Else
                                        ' E.g. width 300, factor 2, 3 workplaces: 1800 - 900 - 30,
                                        ' so the relation moves by 870.
                                        lNewCoordinate = lCoordinate + (lVisibleWPsWidthAfterScale - lVisibleWPsWidth - (10 * oMaterialRelation.oContainerArea.oStation.collWorkPlace.Count))
                                    End If

                                End If

                            End If

                            oMaterialRelation = Nothing

                        Case enumClassType.CT_PROCESS

                            oProcess = CType(oObjectType, CD_Process)

                            ' Process positions use the unscaled left container width plus the
                            ' stretched widths of the preceding workplaces, without the
                            ' per-workplace gap used in whole-view mode.
                            lHelp = (oProcess.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oProcess.oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oProcess.oWorkplace.lSequenceNumber - 1))
                            lNewCoordinate = lHelp
                            oProcess = Nothing

                        Case enumClassType.CT_STATION

                            oStation = CType(oObjectType, CD_Station)

                            ' Station extent: left container width counted twice, plus the
                            ' stretched workplaces, plus 10 per workplace.
                            lNewCoordinate = oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width * 2 + oStation.collWorkPlace.Item(1).pGeometry.Width * dBalancing2DScaleFactor * modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs + oStation.collWorkPlace.Count * 10

                            oStation = Nothing

                        Case enumClassType.CT_WORKPLACE

                            oWorkplace = CType(oObjectType, CD_Workplace)

                            ' Workplaces after the first are placed after the stretched preceding
                            ' workplaces plus 10 per sequence number; the first only moves by 10,
                            ' and a sequence number below 1 leaves the coordinate unchanged.
                            If oWorkplace.lSequenceNumber > 1 Then

                                lNewCoordinate = oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width + oWorkplace.pGeometry.Width * dBalancing2DScaleFactor * (oWorkplace.lSequenceNumber - 1) + oWorkplace.lSequenceNumber * 10

                            ElseIf oWorkplace.lSequenceNumber = 1 Then

                                lNewCoordinate = lCoordinate + 10

                            End If

							oWorkplace = Nothing

					End Select
				End If
            Case Else
            End Select

            ' Negative shifts are clamped to 0 so that no node starts above the diagram origin.
            If lNewCoordinate >= 0 Then

                Return CInt(VB6.TwipsToPixelsY(lNewCoordinate))
            Else
                Return 0
            End If
    End Function

    ''' <summary>
    ''' Maps a model X coordinate to pixels; only whole-view mode with a factor above 1 stretches
    ''' it, and workplaces-only mode leaves X unscaled.
    ''' </summary>
    Public Function lScaleViewXCoordinate(ByVal lCoordinate As Integer, ByRef oObjectType As _CDDataObject) As Integer

        Dim lNewCoordinate As Integer

        lNewCoordinate = lCoordinate

        Select Case eBalancing2DScaleMode

			Case enumBalancing2DScaleModes.SB_NONE

            Case enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW


                If dBalancing2DScaleFactor > 1 Then
                    lNewCoordinate = lCoordinate * dBalancing2DScaleFactor


                End If

            Case enumBalancing2DScaleModes.SB_WORKPLACES_ONLY


		End Select

		Return CInt(VB6.TwipsToPixelsX(lNewCoordinate))

	End Function

	''' <summary>
	''' Maps a model width to pixels. In whole-view mode a workplace gains 10 per maximum visible
	''' workplace (e.g. 300 * 2 + 4 * 10 = 640), processes keep their width and everything else is
	''' scaled. In workplaces-only mode only workplaces are stretched.
	''' </summary>
	Public Function lScaleViewWidth(ByVal iWidth As Integer, ByRef oObjectType As _CDDataObject) As Integer

		Dim lNewWidth As Integer
		Dim oStation As CD_Station
		Dim oWorkplace As CD_Workplace

		lNewWidth = iWidth

		If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then

			If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then

				If dBalancing2DScaleFactor > 1 Then

					If oObjectType.eClass = enumClassType.CT_WORKPLACE Then

						oWorkplace = CType(oObjectType, CD_Workplace)

						lNewWidth = iWidth * dBalancing2DScaleFactor + modMain.oCDAta.oLine.GetMaxNumberofVisibleWPs * 10

                        oWorkplace = Nothing

                    ElseIf oObjectType.eClass = enumClassType.CT_PROCESS Then

                        lNewWidth = iWidth

                    Else
						lNewWidth = iWidth * dBalancing2DScaleFactor

					End If

				End If
			Else


				If dBalancing2DScaleFactor > 1 Then
					Select Case oObjectType.eClass
						Case enumClassType.CT_WORKPLACE

							lNewWidth = iWidth * dBalancing2DScaleFactor

					End Select

				End If


			End If


		End If

		Return CInt(VB6.TwipsToPixelsX(lNewWidth))

	End Function

	''' <summary>
	''' Maps a model length to pixels; only whole-view mode with a factor above 1 changes it.
	''' </summary>
	Public Function lScaleViewLength(ByVal iLength As Integer, ByRef oObjectType As _CDDataObject) As Integer

		Dim lNewLength As Integer
		Dim oContainerArea As CD_ContainerArea
		Dim oStation As CD_Station
		Dim oWorkplace As CD_Workplace

		lNewLength = iLength

		If eBalancing2DScaleMode <> enumBalancing2DScaleModes.SB_NONE Then

			If eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
                If dBalancing2DScaleFactor > 1 Then
                    ' Non-station objects take the first branch and stations the second, which
                    ' applies the same factor.
                    If oObjectType.eClass <> enumClassType.CT_STATION Then

                        lNewLength = (iLength - 0) * dBalancing2DScaleFactor

                    ElseIf oObjectType.eClass <> enumClassType.CT_NOTHING Then

                        lNewLength = iLength * dBalancing2DScaleFactor

                    End If

                End If

            End If

        End If

        Return CInt(VB6.TwipsToPixelsX(lNewLength))

    End Function
	''' <summary>
	''' Sets scroll and zoom so that a chosen part of the line fits the window, measured against the
	''' last station in the collection; with no stations nothing happens.
	''' </summary>
	Public Sub AdjustViewForZoom(ByVal eZoomMode As enumBalancing2DZoomModes)

		Dim sSah_PROC As String = "CV_Balancing2D.AdjustViewForZoom"
		Dim xFactor As Double
		Dim lHeight As Integer
		Dim lHorizontalDifference As Integer
		Dim lLastStationRightWorkplaceUpperCornerPosY As Integer
		Dim lLastStationRightWorkplaceUpperCornerPosX As Integer
		Dim yFactor As Double
		Dim oLastStation As CD_Station
		Dim lHelpHeight As Integer


		If modMain.oCDAta.oLine.collStations.Count = 0 Then

		Else

			' The station collection is indexed from 1, so Count addresses the last station.
			oLastStation = modMain.oCDAta.oLine.collStations.Item(modMain.oCDAta.oLine.collStations.Count)

			lHelpHeight = 0


			' In workplaces-only mode the extra extent from stretching the last station's
			' workplaces is added to every fit; e.g. width 300, factor 2, 3 workplaces gives 1800
			' - 900 = 900.
			If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY Then
				lHelpHeight = (oLastStation.collWorkPlace.Item(1).pGeometry.Width * modMain.oCV_Balancing.dBalancing2DScaleFactor * oLastStation.collWorkPlace.Count) - (oLastStation.collWorkPlace.Item(1).pGeometry.Width * oLastStation.collWorkPlace.Count)

			End If

			Select Case eZoomMode

				Case enumBalancing2DZoomModes.ZM_STANDARD

					' Standard mode resets the scroll to the origin at zoom 1.
					modMain.oCV_Balancing.SetScrollZoom(0, 0, 1, 0)

				Case enumBalancing2DZoomModes.ZM_INDIVIDUAL

					' Individual zoom is not computed here; it only shows a message box and leaves
					' the zoom unchanged.
					MsgBox("Should never come here!")

				Case enumBalancing2DZoomModes.ZM_WITH_MATERIAL_AREA

					If modMain.oFeature.IsAdvMatPlan Then
						lHeight = oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Y + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + oLastStation.pGeometry.Width + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + 10 + 60
					Else
						lHeight = oLastStation.pGeometry.Y + oLastStation.pGeometry.Width + 10 + 500 + 60
					End If

					' Fit factor is available height minus a fixed 265 divided by the extent; e.g.
					' height 1265 and extent 4000 give 0.25.
					xFactor = (modMain.oCV_Balancing.GetHeight - 265) / (lHeight + lHelpHeight)

					If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
						' In whole-view mode the extent is measured from the last station's Y plus
						' 70 and stretched by the scale factor, and lHelpHeight is not used.
						xFactor = (modMain.oCV_Balancing.GetHeight - 265) / ((lHeight - (70 + oLastStation.pGeometry.Y)) * dBalancing2DScaleFactor)

					End If

					modMain.oCV_Balancing.SetScrollZoom(-10000, 0, xFactor, 1)

				Case enumBalancing2DZoomModes.ZM_WITHOUT_MATERIAL_AREA

					lLastStationRightWorkplaceUpperCornerPosY = oLastStation.pGeometry.Y + oLastStation.collWorkPlace.Item(1).pGeometry.Y

					lHorizontalDifference = oLastStation.oContainerArea(enumSide.S_RIGHT).pGeometry.Y - (oLastStation.oContainerArea(enumSide.S_LEFT).pGeometry.Y + oLastStation.oContainerArea(enumSide.S_LEFT).pGeometry.Width)

					' A zero gap between the left and right container areas is replaced by 1000,
					' so the fit does not divide by zero, and gDebugStop is called.
					If lHorizontalDifference = 0 Then

						lHorizontalDifference = 1000

                        Dim sDebugProc As String = ""
                        gDebugStop(sDebugProc)
                    End If

					xFactor = (modMain.oCV_Balancing.GetHeight - 265) / (lHorizontalDifference + lHelpHeight)
                    'change 53.04
                    If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
                        xFactor = (modMain.oCV_Balancing.GetHeight - 265) / (lHorizontalDifference * dBalancing2DScaleFactor)
                    End If

					If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
						' The scroll target is the top of the last station's first workplace,
						' scaled like the view and converted to pixels.
						lLastStationRightWorkplaceUpperCornerPosY = CInt(VB6.TwipsToPixelsX(lLastStationRightWorkplaceUpperCornerPosY * dBalancing2DScaleFactor * xFactor))
					Else
						lLastStationRightWorkplaceUpperCornerPosY = CInt(VB6.TwipsToPixelsX(lLastStationRightWorkplaceUpperCornerPosY * xFactor))
					End If

					modMain.oCV_Balancing.SetScrollZoom(-10000, lLastStationRightWorkplaceUpperCornerPosY, xFactor, 2)

				Case enumBalancing2DZoomModes.ZM_WHOLE_WIDTH

					lLastStationRightWorkplaceUpperCornerPosX = oLastStation.pGeometry.X + oLastStation.pGeometry.Length + 60
					lHeight = lLastStationRightWorkplaceUpperCornerPosX
					If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
						lHeight = CInt(lLastStationRightWorkplaceUpperCornerPosX * dBalancing2DScaleFactor)
					End If

					' Fits the whole line length to the window width minus 265, stretched in
					' whole-view mode.
					xFactor = (modMain.oCV_Balancing.GetWidth - 265) / lHeight
                    modMain.oCV_Balancing.SetScrollZoom(0, 0, xFactor, 4)

				Case enumBalancing2DZoomModes.ZM_ALL

                    If modMain.oFeature.IsAdvMatPlan Then
                        lLastStationRightWorkplaceUpperCornerPosX = oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.X + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + oLastStation.pGeometry.Length + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + 60
                    Else
                        lLastStationRightWorkplaceUpperCornerPosX = oLastStation.pGeometry.X + oLastStation.pGeometry.Length + 60
                    End If

					lHeight = lLastStationRightWorkplaceUpperCornerPosX

					If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
						lHeight = CInt(lLastStationRightWorkplaceUpperCornerPosX * dBalancing2DScaleFactor)
					End If

					xFactor = (modMain.oCV_Balancing.GetWidth - 265) / lHeight

                    If modMain.oFeature.IsAdvMatPlan Then
                        lHorizontalDifference = oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Y + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + oLastStation.pGeometry.Width + oLastStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.pGeometry.Width + 10 + 500 + 60
                    Else
                        lHorizontalDifference = oLastStation.pGeometry.Y + oLastStation.pGeometry.Width + 10 + 500 + 60
                    End If

					' The vertical fit covers the material area as in ZM_WITH_MATERIAL_AREA, so
					' that both fits can be compared.
					yFactor = (modMain.oCV_Balancing.GetHeight - 265) / (lHorizontalDifference + lHelpHeight)

					If modMain.oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW Then
						yFactor = (modMain.oCV_Balancing.GetHeight - 265) / ((lHorizontalDifference - (70 + oLastStation.pGeometry.Y)) * dBalancing2DScaleFactor)
					End If

					' The smaller factor wins so that both directions fit; e.g. xFactor 0.3 and
					' yFactor 0.2 give zoom 0.2 with the vertical-fit setting.
					If yFactor <= xFactor Then
							modMain.oCV_Balancing.SetScrollZoom(-10000, 0, yFactor, 1)
					Else
							modMain.oCV_Balancing.SetScrollZoom(-10000, 0, xFactor, 4)

						End If

					End Select


			End If

	End Sub


	''' <summary>
	''' Derives eViewModeMult from the product-variant model mode OID: "0" or Nothing selects
	''' show-all, any other value shows only the active variant; SWitchMultiViewmode acts on the
	''' result.
	''' </summary>
	Public Sub AdjustViewMultimode()

		If oCDAta.sPVModelModeOID = "0" Or oCDAta.sPVModelModeOID Is Nothing Then

			eViewModeMult = modMain.enumViewMultMode.VMM_SHOWALLMODE

		Else

			eViewModeMult = modMain.enumViewMultMode.VMM_SHOWACTIVEMODE

		End If

	End Sub

#Region "Containerbereiche"

	''' <summary>
	''' Creates the diagram node for a locked area along its container area and registers its screen
	''' object. The area's start and end offsets become the node's X position and length, and the
	''' container's width becomes the node's height.
	''' </summary>
	Private Sub lLockedAreaCreate(ByRef oLockedArea As CD_LockedArea)

		Dim oContainerArea As CD_ContainerArea
        Dim lWidth As Integer
        Dim lHeight As Integer
		Dim lXCoordinate As Integer
		Dim lYCoordinate As Integer
		Dim oScreenObject As CV_ScreenObject
        Dim oNode As Node

        oContainerArea = oLockedArea.GetContainerArea

		'Breite
		lWidth = oLockedArea.lEnd - oLockedArea.lStart
		' lHeight temporarily holds the start offset used for the X position, and is overwritten
		' with the scaled width below.
		lHeight = oLockedArea.lStart

		'X-Koordinate
		lXCoordinate = lScaleViewXCoordinate(oContainerArea.oStation.pGeometry.X + oContainerArea.pGeometry.X + lHeight, oContainerArea)

		'Y-Koordinate
		lYCoordinate = lScaleViewYCoordinate(oContainerArea.oStation.pGeometry.Y + oContainerArea.pGeometry.Y, CType(oContainerArea, _CDDataObject))

		'Höhe
		lWidth = lScaleViewLength(lWidth, oContainerArea)

		'Breite
		lHeight = lScaleViewWidth(oContainerArea.pGeometry.Width, oContainerArea)

        ' Node position and size come from the scale functions, so the locked area follows the
        ' same stretching as its container area.
        oNode = oAddFlowALB.Nodes.Add(lXCoordinate, lYCoordinate, lWidth, lHeight)

        ' Tag and the Key property both carry the locked area's OID, so that the node can be
        ' mapped back to its data object.
        oNode.Tag = oLockedArea.sOID
        oNode.Properties("Key").Value = oLockedArea.sOID

		'Screenobject für das Verbinden mit Datenobjekt erstellen
		oScreenObject = New CV_ScreenObject

        ' Links node, OID and data object in a screen object with index -1, this view's identifier
        ' and no hint.
        Call oScreenObject.SetData_NET(oNode, -1, oLockedArea.sOID, oLockedArea, modMain.enumView.V_ALB, modMain.enumHint.H_NOTHING)


        ' Registration makes the node findable through m_dictScreenObjects.ItemByOID, as used by
        ' SWitchMultiViewmode.
        m_dictScreenObjects.Add(oScreenObject)

	End Sub

#End Region

End Class
