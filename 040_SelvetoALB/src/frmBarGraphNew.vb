' Shows the bar graph as a read-only AddFlow diagram in an MDI child of the main form, with the
' picSTALeiste strip kept below it. Opening the form sets up the diagram and checks the bar-graph
' menu entry. Closing saves the window position, clears that menu check and sets
' oCV_BarGraph.Visible to False. A double-click on an item looks up its screen object in
' oCV_BarGraph by the item's Tag and sends an edit action to oCViewController. A left click on a
' process item makes it the selected object for the bar-graph view. IsInitializing stops resize
' layout while the designer builds the controls.
Option Strict Off
Option Explicit On

Imports Lassalle.Flow
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Partial Friend Class frmBarGraph
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' IsInitializing is True while InitializeComponent runs, so Resize events raised by the
    ''' designer's size settings leave frmBarGraph_Resize at once. MdiParent is set only after that.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
        Me.MdiParent = oCApp.frmmain
    End Sub
    Private IsInitializing As Boolean

    Private m_SumTime As Double
    Private m_CycleTime As Double
    Private RScale As Single
    Private IsFirstTime As Boolean
    ''' <summary>
    ''' ResetBarGraphManagement empties this collection.
    ''' </summary>
    Private m_collHighlightedNodes As New Collection
    Private m_pAVO_OID As String
    Private m_pAVOPos As typeLPoint
    Private m_pContainerPos As typeLPoint
    Private m_ZoomFaktor As Double
    Private m_WindowState As Integer

    ''' <summary>
    ''' This handler has no Handles clause. AddFlow_BarGraph_DoubleClick has the same body and is
    ''' the one bound to the control's DoubleClick event here.
    ''' </summary>
    Private Sub AddFlow_BarGraph_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim eClassType As enumClassType
        Dim oEventAction As CD_Action = New CD_Action
        Dim sKey As String
        Dim oScreenObject As CV_ScreenObject

        If AddFlow_BarGraph.PointedItem Is Nothing Then
            If IsSomething(AddFlow_BarGraph.SelectedItem) Then
            End If
        Else
            ' The item's UserData property holds its enumClassType. The Tag holds the OID used for
            ' the lookup in ScreenObjects.
            eClassType = AddFlow_BarGraph.PointedItem.Properties("UserData").Value
            sKey = AddFlow_BarGraph.PointedItem.Tag

            If eClassType = enumClassType.CT_NOTHING Then Exit Sub
            ' If no screen object matches the OID, the handler exits without building an action.
            oScreenObject = oCV_BarGraph.ScreenObjects.ItemByOID(sKey)
            If oScreenObject Is Nothing Then
                Exit Sub
            End If
            oEventAction.oObject = oScreenObject.oDataObject
            ' CT_PROCESS and CT_BARGRAPH have empty branches, so double-clicking them does
            ' nothing. The four other listed types each send an A_EDIT action for the item's data
            ' object.
            Select Case eClassType
                Case enumClassType.CT_PROCESS

                Case enumClassType.CT_STATION
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_MATERIALFLOW
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_AGENTGROUP
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_MATERIALCONTROL 'MaterialBin
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_BARGRAPH
            End Select

        End If
        oEventAction = Nothing
    End Sub
    Private Sub frmBarGraph_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Runs each time the form is activated, so the main menu switches to the "BARGRAPH" layout
        ' whenever this window comes to the front.
        oCViewController.UpdateMenu("BARGRAPH")
    End Sub
    Private Sub frmBarGraph_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        InitAddFlowBarGraph()
        Call TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon

        ' The menu check shows that the form is open. FormClosed clears it again.
        oCApp.frmmain.mnuBarGraph.Checked = True
    End Sub
    Private Sub frmBarGraph_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The position is saved in FormClosing, while the form still has its size and location.
        SaveMDIWindowPosition(Me, True, False)
    End Sub
    Private Sub frmBarGraph_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        oCApp.frmmain.mnuBarGraph.Checked = False
        oCV_BarGraph.Visible = False
    End Sub
    Private Sub frmBarGraph_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If IsInitializing Then Exit Sub
        ' Layout is skipped unless the client area is taller than picSTALeiste, which keeps the
        ' diagram height above zero.
        If (PixelsToTwipsY(Me.ClientRectangle.Height) <= PixelsToTwipsY(picSTALeiste.Height)) Then
            Exit Sub
        End If
        ' The diagram fills the client width and the height left above the strip. Example: a
        ' client of 300 px with a 40 px strip gives bounds 0, 0, width, 260 after the round trip
        ' through twips.
        AddFlow_BarGraph.SetBounds(0, 0, Me.ClientRectangle.Width, CInt(TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - PixelsToTwipsY(picSTALeiste.Height))))
        ' A chart left empty in a window too low for bars and table is drawn once the window is tall enough
        If AddFlow_BarGraph.Nodes.Count = 0 Then oCV_BarGraph.UpdateView(Nothing)
    End Sub
    Private Sub InitAddFlowBarGraph()
        With AddFlow_BarGraph
            ' Links keep their given end points instead of being adjusted to node edges, and only
            ' the destination end gets an arrow.
            .DefLinkProp.AdjustDst = False
            .DefLinkProp.AdjustOrg = False
            .DefNodeProp.Alignment = Alignment.CenterMIDDLE
            .DefLinkProp.ArrowDst.Style = ArrowStyle.astSharpFill
            .DefLinkProp.ArrowOrg.Style = ArrowStyle.astNone
            .AutoScroll = True
            ' With every Can… flag False, the user cannot draw, move, size or stretch anything.
            ' The diagram changes only from code.
            .CanDrawLink = False
            .CanDrawNode = False
            .CanMoveNode = False
            .CanMultiLink = False
            .CanReflexLink = False
            .CanSizeNode = False
            .CanStretchLink = False
            .Font = FontChangeName(.Font, C_Font.ArialNarrow)
            .Font = FontChangeSize(.Font, 8)
            .DefLinkProp.Line.Style = LineStyle.LineSolid
            ' With MultiSel off, SelectedItem is always a single item, which MouseDown relies on.
            .MultiSel = False
            .DefNodeProp.Shape.Style = ShapeStyle.shpEllipse
            .ShowTooltips = True
        End With
    End Sub
    Public Sub SetTimeVar(ByVal SumTime As Double, ByVal CycleTime As Double)
        m_SumTime = SumTime
        m_CycleTime = CycleTime
    End Sub
    Public Sub ResizeStatusBar()
        ' Runs the resize layout on demand, for example after picSTALeiste changes height. The
        ' IsInitializing and height checks still apply.
        Call frmBarGraph_Resize(Me, New System.EventArgs())
    End Sub
    Public Sub ResetBarGraphManagement()
        Dim i As Integer
        If m_collHighlightedNodes.Count > 0 Then
            ' Items are removed from the last index down, so the 1-based indices not yet visited
            ' stay valid.
            For i = m_collHighlightedNodes.Count To 1 Step -1
                m_collHighlightedNodes.Remove(i)
            Next i
        End If

    End Sub
    Public Property ZoomFaktor() As Double
        Get
            ZoomFaktor = m_ZoomFaktor
        End Get
        Set(ByVal Value As Double)
            m_ZoomFaktor = Value
        End Set
    End Property

    ''' <summary>
    ''' Bound to the control's DoubleClick event. It reads the item under the cursor through
    ''' PointedItem, not the current selection.
    ''' </summary>
    Private Sub AddFlow_BarGraph_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFlow_BarGraph.DoubleClick
        Dim eClassType As enumClassType
        Dim oEventAction As CD_Action = New CD_Action
        Dim sKey As String
        Dim oScreenObject As CV_ScreenObject

        If AddFlow_BarGraph.PointedItem Is Nothing Then
            If IsSomething(AddFlow_BarGraph.SelectedItem) Then
            End If
        Else
            eClassType = AddFlow_BarGraph.PointedItem.Properties("UserData").Value
            sKey = AddFlow_BarGraph.PointedItem.Tag

            ' Items typed CT_NOTHING end the handler before any lookup.
            If eClassType = enumClassType.CT_NOTHING Then Exit Sub
            oScreenObject = oCV_BarGraph.ScreenObjects.ItemByOID(sKey)
            If oScreenObject Is Nothing Then
                Exit Sub
            End If
            oEventAction.oObject = oScreenObject.oDataObject
            Select Case eClassType
                Case enumClassType.CT_PROCESS

                Case enumClassType.CT_STATION
                    oEventAction.eAction = enumAction.A_EDIT
                    ' The extra parentheses pass the action as an evaluated expression, so a ByRef
                    ' parameter cannot replace the local reference.
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_MATERIALFLOW
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_AGENTGROUP
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_MATERIALCONTROL 'MaterialBin
                    oEventAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify((oEventAction))

                Case enumClassType.CT_BARGRAPH
            End Select

        End If
        oEventAction = Nothing
    End Sub

    Private Sub AddFlow_BarGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AddFlow_BarGraph.MouseDown
        Dim eClassType As enumClassType
        Dim oScreenObject As New CV_ScreenObject
        Dim strKey As String
        Dim strOID As String

        ' Activation happens before the button check, so any mouse button brings this MDI child to
        ' the front.
        Call Me.Activate()


        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        If AddFlow_BarGraph.PointedItem Is Nothing Then Exit Sub

        ' Selection follows the click, so SelectedItem and PointedItem are the same item for the
        ' reads below.
        AddFlow_BarGraph.SelectedItem = AddFlow_BarGraph.PointedItem
        ' The "Key" property is a different value from the OID held in Tag. Only the key is passed
        ' on below.
        strKey = AddFlow_BarGraph.SelectedItem.Properties("Key").Value
        strOID = AddFlow_BarGraph.SelectedItem.Tag
        eClassType = CType(AddFlow_BarGraph.SelectedItem.Properties("UserData").Value, enumClassType)
        ' Only process items are forwarded. Clicks on other item types just select them in the
        ' diagram.
        Select Case eClassType
            Case enumClassType.CT_PROCESS
                ' A fresh screen object is filled from the clicked node, index -1 and the key,
                ' with no view or hint. It then becomes the selected object for V_BARGRAPH.
                Call oScreenObject.SetData_NET(CType(AddFlow_BarGraph.SelectedItem, Node), -1, strKey, Nothing, modMain.enumView.V_NOTHING, modMain.enumHint.H_NOTHING)
                Call oCViewController.SetSelectedObject(oScreenObject, modMain.enumView.V_BARGRAPH)
        End Select

    End Sub
End Class
