' Shows the resource bar graph as an MDI child window built on a Lassalle AddFlow diagram control,
' which is set up read-only when the form loads. The form keeps the main menu in step with its
' life: activation asks the view controller to update the menu for this view, loading checks the
' menu entry, and closing saves the window position, hides the bar graph view and unchecks the
' entry. Mouse input on the diagram goes to the view controller: a left click on a process item
' makes it the selected object, and a double click on a process, resource or control item starts
' an edit of its data object.
Option Strict Off
Option Explicit On

Imports Lassalle
Imports Lassalle.Flow
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Friend Class frmResourceBarGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collection of highlighted nodes, emptied by ResetBarGraphManagement.
    ''' </summary>
    Private m_collHighlightedNodes As New Collection
    ''' <summary>
    ''' Backing store for ZoomFaktor, 0 until a caller sets it.
    ''' </summary>
    Private m_ZoomFaktor As Double

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        ' IsInitializing stays True while InitializeComponent runs, so the Resize handler, which
        ' can fire while controls are being created, returns early instead of laying out a
        ' half-built form.
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
        ' Attaching to the main window makes this form an MDI child of it.
        Me.MdiParent = oCApp.frmmain
    End Sub

#Region "Cheking Form's Position at Loading"
    Private Sub frmResourceBarGraph_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Runs each time this window becomes active, so the main menu matches the bar graph view
        ' whenever the user switches to it.
        oCViewController.UpdateMenu("RESOURCEBARGRAPH")

    End Sub

    Private Sub frmResourceBarGraph_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Configures the diagram control before the form is first shown.
        InitAddFlowBarGraph()

        TW(Me, ToolTip1)

        Me.Icon = oCApp.frmmain.Icon
        ' Checked here and cleared again in FormClosed, so the menu entry shows whether this
        ' window is open.
        oCApp.frmmain.mnuAnsResourceBarChart.Checked = True

    End Sub

    Private Sub frmResourceBarGraph_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Saves the window position while the form still exists, before FormClosed runs.
        Call SaveMDIWindowPosition(Me, True, False)

    End Sub

    Private Sub frmResourceBarGraph_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Marks the bar graph view as no longer visible now that its window is gone.
        oCV_ResourceBarGraph.Visible = False

        oCApp.frmmain.mnuAnsResourceBarChart.Checked = False

    End Sub

#End Region

    Private Sub InitAddFlowBarGraph()
        ' Turns off drawing, moving, sizing and stretching of items, reflexive and multiple links,
        ' and multi-selection, so users can only point at and click items; the default node and
        ' link properties apply to items added later, giving centred rectangles and polyline links
        ' with an open arrow at the destination end only.
        With AddFlow_BarGraph
            'Global link settings
            .DefLinkProp.AdjustDst = False
            .DefLinkProp.AdjustOrg = False
            .DefNodeProp.Alignment = Lassalle.Flow.Alignment.CenterMIDDLE
            .DefLinkProp.ArrowDst.Style = Lassalle.Flow.ArrowStyle.OpenArrow
            .DefLinkProp.ArrowOrg.Style = Lassalle.Flow.ArrowStyle.None
            .AutoScroll = True
            .CanDrawLink = False
            .CanDrawNode = False
            .CanMoveNode = False
            .CanMultiLink = False
            .CanReflexLink = False
            .CanSizeNode = False
            .CanStretchLink = False
            ' The font is changed in two steps, name and then size, giving Arial Narrow at 8
            ' points.
            .Font = VB6.FontChangeName(.Font, C_Font.ArialNarrow)
            .Font = VB6.FontChangeSize(.Font, 8)
            .DefLinkProp.Line.Style = Lassalle.Flow.LineStyle.Polyline
            .MultiSel = False
            .DefNodeProp.Shape.Style = Lassalle.Flow.ShapeStyle.Rectangle
            .ShowTooltips = True
        End With
    End Sub

    Private Sub frmResourceBarGraph_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        Dim ClientRect As System.Drawing.Rectangle

        ' Skipped during construction; see the constructor.
        If IsInitializing Then Exit Sub

        ClientRect = Me.ClientRectangle
        ' When the client area is no taller than the status strip picSTALeiste, the graph would
        ' get zero or negative height, so the layout is left unchanged.
        If VB6.PixelsToTwipsY(ClientRect.Height) <= VB6.PixelsToTwipsY(picSTALeiste.Height) Then Exit Sub

        ' The graph fills the full width from the top-left corner, and its height is the client
        ' height minus the strip height, worked out in twips and converted back: a 400-pixel
        ' client area with a 30-pixel strip gives a graph about 370 pixels high.
        AddFlow_BarGraph.SetBounds(0, 0, ClientRectangle.Width, CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ClientRectangle.Height) - VB6.PixelsToTwipsY(picSTALeiste.Height))))
    End Sub

    Public Sub ResizeStatusBar()

        ' Calls the Resize handler directly, so other code can re-run the layout on demand.
        frmResourceBarGraph_Resize(Me, New System.EventArgs())

    End Sub


    Public Sub ResetBarGraphManagement()

        Dim i As Integer

        If m_collHighlightedNodes.Count > 0 Then

            ' VB Collection indices run from 1 to Count; removing from the top down keeps the
            ' remaining indices valid, so with 3 items it removes 3, then 2, then 1.
            For i = m_collHighlightedNodes.Count To 1 Step -1
                m_collHighlightedNodes.Remove(i)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Stored zoom factor; this form keeps the value but does not apply it to the diagram itself.
    ''' </summary>
    Public Property ZoomFaktor() As Double
        Get
            ZoomFaktor = m_ZoomFaktor
        End Get
        Set(ByVal Value As Double)
            m_ZoomFaktor = Value
        End Set
    End Property


    Private Sub AddFlow_BarGraph_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim eClassType As enumClassType
        Dim oAction As CD_Action
        Dim oScreenObject As CV_ScreenObject
        Dim sOldKey As String

        If (AddFlow_BarGraph.PointedItem Is Nothing) Then

            If (Not AddFlow_BarGraph.SelectedItem Is Nothing) Then

            End If

        Else

            ' Test if the item isn't cluster
            eClassType = AddFlow_BarGraph.PointedItem.Properties("UserData").Value
            sOldKey = AddFlow_BarGraph.PointedItem.Tag
            If eClassType = enumClassType.CT_NOTHING Then Exit Sub

            ' We get the corresponding Object
            oScreenObject = oCV_ResourceBarGraph.ScreenObjects.ItemByOID(sOldKey)

            If (oScreenObject Is Nothing) Then Exit Sub

            oAction = New CD_Action
            oAction.oObject = oScreenObject.oDataObject

            ' We modify this Object
            Select Case eClassType

                Case enumClassType.CT_PROCESS

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_INCOMING

                Case enumClassType.CT_RESOURCE

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_OUTGOING

                Case enumClassType.CT_CONTROL

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_CONNECTION

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Edits the item under the pointer: its UserData property holds the class type, and its Tag
    ''' holds the OID used to find the matching screen object in the bar graph view. Items typed
    ''' CT_NOTHING, or with no matching screen object, are ignored; for process, resource and
    ''' control items an A_EDIT action wrapping the screen object's data object goes to the view
    ''' controller's Modify, and the other types do nothing.
    ''' </summary>
    Private Sub AddFlow_BarGraph_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFlow_BarGraph.DoubleClick

        Dim eClassType As enumClassType
        Dim oAction As CD_Action
        Dim oScreenObject As CV_ScreenObject
        Dim sOldKey As String

        If (AddFlow_BarGraph.PointedItem Is Nothing) Then

            If (Not AddFlow_BarGraph.SelectedItem Is Nothing) Then

            End If


        Else

            ' Test if the item isn't cluster
            eClassType = AddFlow_BarGraph.PointedItem.Properties("UserData").Value
            sOldKey = AddFlow_BarGraph.PointedItem.Tag
            If eClassType = enumClassType.CT_NOTHING Then Exit Sub

            ' We get the corresponding Object
            oScreenObject = oCV_ResourceBarGraph.ScreenObjects.ItemByOID(sOldKey)

            If (oScreenObject Is Nothing) Then Exit Sub

            oAction = New CD_Action
            oAction.oObject = oScreenObject.oDataObject



            ' We modify this Object
            Select Case eClassType

                Case enumClassType.CT_PROCESS

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_INCOMING

                Case enumClassType.CT_RESOURCE

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_OUTGOING

                Case enumClassType.CT_CONTROL

                    oAction.eAction = enumAction.A_EDIT
                    Call oCViewController.Modify(oAction)

                Case enumClassType.CT_CONNECTION

            End Select

        End If


    End Sub

    Private Sub AddFlow_BarGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AddFlow_BarGraph.MouseDown

        Dim oScreenObject As New CV_ScreenObject
        Dim eClassType As enumClassType

        ' Activates the form first, even for clicks that are ignored below, so a click on the
        ' graph brings this window forward and raises Activated, which updates the menu.
        Activate()

        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub

        If AddFlow_BarGraph.PointedItem Is Nothing Then Exit Sub


        ' Selects the item under the pointer, so the selection follows the click.
        AddFlow_BarGraph.SelectedItem = AddFlow_BarGraph.PointedItem

        ' We get the DaughterValues to choose the good menu
        Dim sOldKey As String = AddFlow_BarGraph.SelectedItem.Properties("Key").Value
        Dim sTag As String = AddFlow_BarGraph.SelectedItem.Tag

        eClassType = AddFlow_BarGraph.SelectedItem.Properties("UserData").Value

        ' Only process items become the selected object: SetData_NET fills the new screen object
        ' from the node and its key, with -1, Nothing, V_NOTHING and H_NOTHING as the remaining
        ' arguments, and SetSelectedObject records it for the resource bar graph view.
        Select Case eClassType

            Case enumClassType.CT_PROCESS

                Call oScreenObject.SetData_NET(CType(AddFlow_BarGraph.SelectedItem, Lassalle.Flow.Node), -1, sOldKey, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
                Call oCViewController.SetSelectedObject(oScreenObject, enumView.V_RESOURCEBARGRAPH)

        End Select

    End Sub

End Class
