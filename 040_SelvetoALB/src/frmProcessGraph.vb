' An MDI child form that draws a process graph in a Lassalle.Flow AddFlow control and links it to
' the shared view controller. The constructor places the form inside the main window. Load formats
' the control and checks mnuAnsVRG, and FormClosed unchecks it and hides oCV_ProcGraph, which is
' the state mnuAnsVRG_Click reads to choose between showing and closing. Moving the mouse over an
' item pushes its process into the main window's status bar, a mouse press reports the selected
' item to the view controller, and a double-click on a process node sends an edit action. Each
' item's Tag holds an OID that oCViewController resolves back to a data object.
Option Strict Off
Option Explicit On
Imports Lassalle.Flow

Friend Class frmProcessGraph

   ''' <summary>
   ''' True only while InitializeComponent runs in the constructor.
   ''' </summary>
   Private IsInitializing As Boolean

   Private m_oHighlightedNode As Node
   ''' <summary>
   ''' Backing field for ZoomFaktor, stored as given with no range check.
   ''' </summary>
   Private m_ZoomFaktor As Double

   <System.Diagnostics.DebuggerNonUserCode()> _
   Public Sub New()
       MyBase.New()
       IsInitializing = True
       InitializeComponent()
       IsInitializing = False
       ' Set after InitializeComponent, so the form opens as a child of the main window.
       MdiParent = oCApp.frmmain
   End Sub

   Private Sub AddFlowVRG_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlowVRG.GotFocus
       ' Focus on the graph control raises this window above its MDI siblings.
       Me.BringToFront()
   End Sub
   Public Property ZoomFaktor() As Double
       Get
           Return m_ZoomFaktor
       End Get
       Set(ByVal value As Double)
           m_ZoomFaktor = value
       End Set
   End Property

   Private Sub AddFlowVRG_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles AddFlowVRG.MouseMove
       ' Prozedur wird durchlaufen beim Bewegen der Maus im Bereich AddFlowVRG
       Dim sFunctionName As String
       Dim oProcess As CD_Process

       sFunctionName = "frmVRG.AddFlowVRG_MouseMove"

       ' When the pointer is over empty space, only the variant label is refreshed and the process
       ' labels keep their last values.
       If AddFlowVRG.PointedItem Is Nothing Then
           oCApp.frmmain.UpdateActiveProductVariantLabel()
           Exit Sub
       End If

       ' The pointed item's Tag is an OID, and the object it resolves to goes straight to
       ' SetStatusBar.
       oProcess = oCViewController.GetObjectFromOID(AddFlowVRG.PointedItem.Tag)
       oCApp.frmmain.SetStatusBar(oProcess)

   End Sub
   Private Sub AddFlowVRG_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AddFlowVRG.KeyDown
       Dim sFunctionName As String
       sFunctionName = "frmVRG.AddFlowVRG_KeyDown"
   End Sub

   Private Sub lSelectNextNode(ByVal iSelectedNode As Integer, ByRef iDirection As Short)

   End Sub

   ''' <summary>
   ''' Has no Handles clause. AddFlowVRG_MouseDown below does the same selection step through
   ''' SetData_NET.
   ''' </summary>
   Private Sub AddFlowVRG_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
       ' Prozedur wird durchlaufen beim Anklicken eines Objekts in AddFlowVRG

       Dim sFunctionName = "frmVRG.AddFlowVRG_Click"
       Dim oScreenObject As New CV_ScreenObject

       If Not AddFlowVRG.SelectedItem Is Nothing Then
           oScreenObject.SetData(AddFlowVRG.SelectedItem, -1, AddFlowVRG.SelectedItem.Tag, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
           oCViewController.SetSelectedObject(oScreenObject, enumView.V_VRG)
       End If
   End Sub
   Private Sub AddFlowVRG_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlowVRG.DoubleClick
       ' Prozedur wird durchlaufen beim Doppelklick auf ein Objekt im Bereich AddFlowVRG

       Dim oActionLoc As New CD_Action
       Dim iClassType As enumClassType
       Dim sOID As String
       Dim sFunctionName As String


       ' Without an item under the pointer the double-click does nothing, even when an item is
       ' selected.
       If AddFlowVRG.PointedItem Is Nothing Then
           If Not AddFlowVRG.SelectedItem Is Nothing Then
           End If
           Exit Sub
       End If

       ' The class type is stored in the item's "UserData" property, and the OID is stored in its
       ' Tag.
       iClassType = AddFlowVRG.PointedItem.Properties("UserData").Value
       sOID = AddFlowVRG.PointedItem.Tag

       ' VB Select Case does not fall through, so the product variant, line, station and workplace
       ' cases do nothing. Only process nodes open the editor, and any other type is reported with
       ' error 9999.
       Select Case iClassType
           Case Is = enumClassType.CT_PRODUCTVARIANT
           Case Is = enumClassType.CT_LINE
           Case Is = enumClassType.CT_STATION
           Case Is = enumClassType.CT_WORKPLACE
           Case Is = enumClassType.CT_PROCESS
               oActionLoc.eAction = enumAction.A_EDIT
               oActionLoc.oObject = oCViewController.GetObjectFromOID(sOID)
               oCViewController.Modify(oActionLoc)
           Case Else
               sFunctionName = "AddFlowALB_DblClick"
               gReportError(sFunctionName, 9999, "Unbekanntes Knotenobjekt", False, 16, "")
       End Select
   End Sub

   ''' <summary>
   ''' Sets the graph up for display only: the user cannot draw, move or resize nodes or links.
   ''' Nodes are single-select ellipses, links carry an arrow at the destination only, and tooltips
   ''' and grid snapping are on.
   ''' </summary>
   Private Sub InitAddFLowVRG()
       ' Standard Formatierung des AddFlowVRG
       With Me.AddFlowVRG
           .DefNodeProp.Selectable = True
           .DefLinkProp.AdjustDst = False
           .DefLinkProp.AdjustOrg = False
           .DefNodeProp.Alignment = Lassalle.Flow.Alignment.CenterMIDDLE
           .DefLinkProp.ArrowDst.Style = Lassalle.Flow.ArrowStyle.Simple
           .DefLinkProp.ArrowOrg.Style = Lassalle.Flow.ArrowStyle.None
           .AutoScroll = True
           .CanDrawLink = False
           .CanDrawNode = False
           .CanMoveNode = False
           .CanMultiLink = False
           .CanReflexLink = False
           .CanSizeNode = False
           .CanStretchLink = False
           .Font = New System.Drawing.Font("Arial Narrow", 10, System.Drawing.FontStyle.Regular)
           .DefLinkProp.Line.Style = Lassalle.Flow.LineStyle.Solid
           .MultiSel = False
           .DefNodeProp.Shape.Style = Lassalle.Flow.ShapeStyle.Ellipse
           .ShowTooltips = True
           .Grid.Snap = True
           .Grid.Style = Lassalle.Flow.GridStyle.Lines
       End With
   End Sub

   Private Sub frmVRG_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
       ' Each time this window becomes active, the main menu is switched to the "VRG" set.
       oCViewController.UpdateMenu("VRG")
   End Sub

   Private Sub frmVRG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
       ' Prozedur wird durchlaufen beim Laden von frmVRG
       InitAddFLowVRG()
       TW(Me, ToolTip1)
       Me.Icon = oCApp.frmmain.Icon
       ' Paired with FormClosed, this keeps mnuAnsVRG checked exactly while the form is open.
       oCApp.frmmain.mnuAnsVRG.Checked = True
   End Sub


   Private Sub frmVRG_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
       ' The window position is saved during FormClosing, before the form is gone.
       SaveMDIWindowPosition(Me, True, False)
   End Sub

   Private Sub frmVRG_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
       ' Prozedur wird durchlaufen beim Entladen von frmVRG

       oCApp.frmmain.mnuAnsVRG.Checked = False
       ' Clearing the controller's Visible flag lets the next menu click show the view again.
       oCV_ProcGraph.Visible = False

   End Sub

   ''' <summary>
   ''' The graph control is resized to fill the whole client area on every resize.
   ''' </summary>
   Private Sub frmVRG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
       ' Prozedur wird durchlaufen, wenn frmVRG seine GröSSe verändert

       Me.AddFlowVRG.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

   End Sub

   ''' <summary>
   '''   RWAC-6916: Propagate the selection status to all the other screen objects - RWAC-9912: No..
   ''' </summary>
   Private Sub AddFlowVRG_MouseDown(sender As Object, e As MouseEventArgs) Handles AddFlowVRG.MouseDown
       Dim sFunctionName = "frmVRG.AddFlowVRG_Click"
       Dim oScreenObject As New CV_ScreenObject

       If Not AddFlowVRG.SelectedItem Is Nothing Then
           ' The selected item is passed with index -1 and its Tag as the OID, then reported to
           ' the controller as the selection from the V_VRG view.
           oScreenObject.SetData_NET(AddFlowVRG.SelectedItem, -1, AddFlowVRG.SelectedItem.Tag, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
           oCViewController.SetSelectedObject(oScreenObject, enumView.V_VRG)
       End If
   End Sub
End Class
