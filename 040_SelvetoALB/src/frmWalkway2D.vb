' Plays back a workplace's walkway points one at a time on an AddFlow diagram. Each step passes
' the next point position and a running process step number to oCV_Walkway2D.lCreateOneProcess.
' Start replays the remaining steps by calling the Step handler with a one-second pause and
' DoEvents between calls, and shows the accumulated walkway length as it goes. Start, Step, Stop
' and UpdateWalkways all share m_lStarter, m_lStepCounter and m_bStart. Pause and Stop set
' oCV_Walkway2D.bCanceled, which the Start loop reads after DoEvents. UpdateWalkways steps with
' its own position counter through lUpdateOneProcess.
Option Strict On
Option Explicit On
Imports Selveto.Preface.Interfaces.Model
Imports Selveto.Preface.Tools.Guids
Imports Selveto.Preface.Tools.Exceptions
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmWalkway2D
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When True, changing the cmbWP selection no longer forwards the workplace to oCV_Walkway2D;
    ''' the end of Load resets it to False.
    ''' </summary>
    Public WriteOnly Property bDoNotCallUpdate() As Boolean
        Set(ByVal Value As Boolean)
            m_bDoNotCallUpdate = Value
        End Set
    End Property
#Region "Declarations"
	
	''' <summary>
	''' A VB Collection, so its indexes are 1-based; ResetALBManagement empties it.
	''' </summary>
	Private m_collHighlightedNodes As New Collection
    Dim m_ZoomFaktor As Double
	''' <summary>
	''' 1-based position of the next walkway point in the active list; 0 means the next step starts
	''' a new pass from point 1.
	''' </summary>
	Dim m_lStarter As Integer
	Dim m_bPause As Boolean
	Dim m_bStart As Boolean
	Dim m_sContainerX, m_sContainerY As Single
    ''' <summary>
    ''' Running process step number passed to lCreateOneProcess; the step logic wraps it back to 1
    ''' once it would pass CountProcesses(0).
    ''' </summary>
    Dim m_lStepCounter As Integer
    ''' <summary>
    ''' Position counter for UpdateWalkways, kept apart from m_lStarter so updates do not disturb
    ''' manual playback; exposed as lUpdateStarter.
    ''' </summary>
    Public m_lUpdateWalkwayStep As Integer
    Dim m_bDoNotCallUpdate As Boolean
#End Region
#Region "Properties"
    Public Property ZoomFaktor() As Double
        Get
            ZoomFaktor = m_ZoomFaktor
        End Get
        Set(ByVal Value As Double)
            m_ZoomFaktor = Value
        End Set
    End Property
    Public Property lStarter() As Integer
        Get
            lStarter = m_lStarter
        End Get
        Set(ByVal Value As Integer)
            m_lStarter = Value
        End Set
    End Property
    Public Property lUpdateStarter() As Integer
        Get
            lUpdateStarter = m_lUpdateWalkwayStep
        End Get
        Set(ByVal Value As Integer)
            m_lUpdateWalkwayStep = Value
        End Set
    End Property
    Public ReadOnly Property lStepCounter() As Integer
        Get
            lStepCounter = m_lStepCounter
        End Get
    End Property
#End Region
#Region "Procedures"
    ''' <summary>
    ''' Re-runs the Resize layout on demand, for example after the status bar's height changes.
    ''' </summary>
    Public Sub ResizeStatusBar()
        Call frmWalkway2D_Resize(Me, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Clicking into the diagram brings this window in front of its sibling windows.
    ''' </summary>
    Private Sub addflow_afGotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlow.GotFocus
        Me.BringToFront()
    End Sub
	
    ''' <summary>
    ''' SelectedIndex is zero-based and the workplace numbers start at 1, so the first entry passes
    ''' workplace 1.
    ''' </summary>
    Private Sub cmbWP_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWP.SelectedIndexChanged
		
        If IsInitializing Then Exit Sub
        If Not m_bDoNotCallUpdate Then
            oCV_Walkway2D.SetWorkplace(Nothing, cmbWP.SelectedIndex + 1)
            oCV_Walkway2D.UpdateView(Nothing)
        End If
	End Sub
	
	''' <summary>
	''' Sets the enabled state of the playback controls. The combo defaults to disabled, so callers
	''' that omit it lock workplace changes while playback runs.
	''' </summary>
	Private Sub SetButtons(ByRef bStart As Boolean, ByRef bPause As Boolean, ByRef bStop As Boolean, Optional ByRef bcmbWP As Boolean = False)
		
		cmdStart.Enabled = bStart
		cmdPause.Enabled = bPause
		cmdStop.Enabled = bStop
		cmbWP.Enabled = bcmbWP
		
	End Sub
	Private Sub cmdPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPause.Click
		
		' Only sets flags, so the running Start loop sees bCanceled after its DoEvents and
		' returns. m_lStarter and m_lStepCounter are kept, so the next Start resumes at the same
		' step.
		oCV_Walkway2D.bCanceled = True
		m_bPause = True
		m_bStart = False
		Call SetButtons(True, False, True, True)
		
	End Sub
	
	Private Sub cmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
		
		Dim iStationCount As Integer
		Dim lOld As Integer
		Dim dSum As Double
		Dim sumIndex As Integer
		Dim dSumProcess As Double
		Dim oStation As CD_Station
        Dim collWalkwayPoints As CD_WalkwayPointColl
		Dim oWP As CD_Workplace
		Dim sMessage As String
        Dim iCount As Integer
        Dim iSeq As Integer
		
		
		' Resuming after Pause has to clear the cancel flag first, or the loop would stop again
		' after its first step.
		If m_bPause Then
			oCV_Walkway2D.bCanceled = False
			m_bPause = False
		End If
		' Image 8 marks the running state; each exit path below restores image 0.
		cmdStart.Image = CType(imgWalkwayButtons.Images.Item(8), System.Drawing.Image)
		
		oStation = oCV_Walkway2D.oStation
        ' Take up a pending workplace sequence number before reading the workplace, so playback
        ' uses the workplace that is currently chosen.
        iSeq = oCV_Walkway2D.lUpdateSequenceNumber
        If oCV_Walkway2D.lSequenceNumber <> iSeq Then
            oCV_Walkway2D.lSequenceNumber = iSeq
        End If
		oWP = oStation.collWorkPlace(oCV_Walkway2D.lSequenceNumber)
        collWalkwayPoints = oWP.GetActiveRelWPList.collWalkwayPoints
		
		If collWalkwayPoints.Count > 0 Then
			' The loop runs lOld - m_lStepCounter times. With 5 process steps and a counter of 0,
			' lOld is 5 and there are 5 iterations. After a pause at counter 2 there are 3. At
			' counter 5, lOld is 10, which still gives 5 iterations.
			iCount = collWalkwayPoints.CountProcesses(0)
			lOld = iCount - 1
			If m_lStepCounter >= iCount Then
				lOld = iCount + m_lStepCounter
			Else
				lOld = lOld + 1
			End If
            Call SetButtons(False, True, True, False)
            sumIndex = 0
            ' The loop variable only counts iterations. The actual position is held in m_lStarter
            ' and m_lStepCounter, which cmdStep_Click advances.
            For iCount = m_lStepCounter To lOld - 1
                If Not m_bPause Then
                    ' m_bStart tells cmdStep_Click to keep Pause and Stop enabled instead of
                    ' restoring the idle buttons.
                    m_bStart = True
                    Call cmdStep_Click(cmdStep, New System.EventArgs())
                    ' On the first iteration the total label is reset to "0" before any partial
                    ' lengths are shown.
                    If sumIndex = 0 Then
                        lblGesamtzeit.Text = CStr(System.Math.Round(CDbl(0), 3))
                    End If
                    ' sumIndex walks mCollectionOfWalkwayLength in step with the iterations.
                    ' Positive entries replace the label rounded to 3 decimals. Zero or negative
                    ' entries, or an exhausted list, leave the previous value.
                    If sumIndex < oWP.GetActiveRelWPList.collWalkwayPoints.mCollectionOfWalkwayLength.Count Then
                        dSumProcess = CDbl(oWP.GetActiveRelWPList.collWalkwayPoints.mCollectionOfWalkwayLength.Item(sumIndex))
                        If dSumProcess > 0 Then
                            lblGesamtzeit.Text = CStr(System.Math.Round(dSumProcess, 3))
                        End If
                        sumIndex += 1
                    End If
                    ' This call blocks the UI thread. The DoEvents after it is what lets queued
                    ' Pause and Stop clicks run inside this loop.
                    Call Sleep(1000)
                    Application.DoEvents()
                    ' A Pause or Stop handled during DoEvents sets bCanceled. Playback ends here,
                    ' and the buttons are left as that handler set them.
                    If oCV_Walkway2D.bCanceled And Not imgWalkwayButtons.Images.Empty Then
                        cmdStart.Image = CType(imgWalkwayButtons.Images.Item(0), System.Drawing.Image)
                        Exit Sub
                    End If
                Else
                    cmdStart.Image = CType(imgWalkwayButtons.Images.Item(0), System.Drawing.Image)
                    Exit Sub
                End If

            Next
            ' After a complete run the label shows the whole walkway sum, not the last partial
            ' length.
            dSum = oWP.GetActiveRelWPList.collWalkwayPoints.dWalkWaySum()
            lblGesamtzeit.Text = CStr(System.Math.Round(dSum, 3))
            If Not imgWalkwayButtons.Images.Empty Then cmdStart.Image = CType(imgWalkwayButtons.Images.Item(0), System.Drawing.Image)
            m_bStart = False
            ' If playback was cancelled, the button state set by Pause or Stop is kept.
            If Not oCV_Walkway2D.bCanceled Then
                Call SetButtons(True, False, False, True)
            End If
        End If
        If Not imgWalkwayButtons.Images.Empty Then
            cmdStart.Image = CType(imgWalkwayButtons.Images.Item(0), System.Drawing.Image)
        End If
		
	End Sub
	
    Private Sub cmdStep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStep.Click
		
        Dim iCount As Integer
        Dim iStation As Integer
        Dim oStation As CD_Station
        Dim collWalkwayPoints As CD_WalkwayPointColl
        Dim oWP As CD_Workplace
        Dim sMessage As String
        Dim iSeq As Integer
        ' While it runs, the Step button follows the view's visibility; at the end it is enabled
        ' again unconditionally.
        If oCV_Walkway2D.Visible Then
            cmdStep.Enabled = True
        Else
            cmdStep.Enabled = False
        End If
        ' Each manual or automatic step clears the cancel flag. This means Start only notices a
        ' cancel raised during its own Sleep and DoEvents.
        oCV_Walkway2D.bCanceled = False
		
		oStation = oCV_Walkway2D.oStation
        iSeq = oCV_Walkway2D.lUpdateSequenceNumber
        If oCV_Walkway2D.lSequenceNumber <> iSeq Then
            oCV_Walkway2D.lSequenceNumber = iSeq
        End If
		oWP = oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber)
        collWalkwayPoints = oWP.GetActiveRelWPList.collWalkwayPoints
		If collWalkwayPoints.Count > 0 Then
			iCount = collWalkwayPoints.CountProcesses(0)
            ' Position equal to the point count means this is the last point of the pass. The
            ' process is created for it and m_lStarter drops to 0, so the next step starts a new
            ' pass. For example, with 3 points and 3 process steps, three clicks create (1,1),
            ' (2,2) and (3,3).
            If m_lStarter = oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList.collWalkwayPoints.Count Then
                m_lStepCounter = m_lStepCounter + 1
                oCV_Walkway2D.lCreateOneProcess(m_lStarter, oStation, m_lStepCounter)
				m_lStarter = 0
                If Not m_bStart Then
                    Call SetButtons(True, False, False, True)
                End If
            Else
                ' A position past the end, for example after switching to a workplace with fewer
                ' points, restarts the pass.
                If m_lStarter > (oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList.collWalkwayPoints.Count) Then m_lStarter = 0
                ' At the start of a pass the moving cart is switched on, the position becomes 1
                ' and the step counter becomes 0.
                If m_lStarter = 0 Then
                    oCV_Walkway2D.bShowMovingCar = True
                    m_lStarter = 1
                    m_lStepCounter = 0
                End If
                If m_bStart Then
                    Call SetButtons(False, True, True, False)
                Else
                    Call SetButtons(True, False, False, True)
                End If
                iStation = m_lStarter
                ' The view is redrawn only for the first point of a pass, not on every step.
                If m_lStarter = 1 Then
                    Call oCV_Walkway2D.UpdateView(Nothing)
                End If


                ' Wraps the step number. With 3 process steps, a counter of 3 becomes 0 and is
                ' then incremented to 1.
                If m_lStepCounter + 1 > iCount Then
                    m_lStepCounter = 0
                End If
                m_lStepCounter = m_lStepCounter + 1
                oCV_Walkway2D.lCreateOneProcess(iStation, oStation, m_lStepCounter)
                m_lStarter = m_lStarter + 1
            End If
        End If
        cmdStep.Enabled = True
    End Sub
	
	Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click
		
		' Cancels a running Start loop and zeroes both counters, so the next Start or Step begins
		' a fresh pass.
		oCV_Walkway2D.bCanceled = True
		m_bPause = False
		Call SetButtons(True, False, False, True)
		
		m_lStarter = 0
		m_lStepCounter = 0
		m_bStart = False
		
	End Sub
	
	Private Sub frmWalkway2D_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' Switches the main menu to the entries registered under "WW2D" each time this window is
        ' activated.
        oCViewController.UpdateMenu("WW2D")

	End Sub
	Private Sub frmWalkway2D_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        oCV_Walkway2D.bCanceled = False
        m_bPause = False
		' Images 0 to 3 are the idle images of Start, Pause, Stop and Step; Start uses image 8
		' while running.
		cmdStart.Image = CType(imgWalkwayButtons.Images.Item(0), System.Drawing.Image)
		cmdPause.Image = CType(imgWalkwayButtons.Images.Item(1), System.Drawing.Image)
		cmdStop.Image = CType(imgWalkwayButtons.Images.Item(2), System.Drawing.Image)
		cmdStep.Image = CType(imgWalkwayButtons.Images.Item(3), System.Drawing.Image)
        Dim oWP As CD_Workplace
        Dim collWalkwayPoints As CD_WalkwayPointColl
        Dim lNumberCounter, lCount As Integer

        oWP = oCV_Walkway2D.oStation.collWorkPlace(oCV_Walkway2D.lSequenceNumber)
        collWalkwayPoints = oWP.GetActiveRelWPList.collWalkwayPoints
        Call SetButtons(True, False, False, True)
        InitAddFLow()
        If collWalkwayPoints.Count > 0 Then
            lCount = collWalkwayPoints.CountProcesses(0)
            ' Shows "0 / n", where n is the number of process steps in the active walkway list.
            lblProcStepNum.Text = CStr(("0" + " / ") & CStr(lCount))
            ToolTip1.SetToolTip(lblProcStepNum, gFPrint(TT("Step 0 of %1"), lCount))
            m_lStepCounter = 0
            lCount = collWalkwayPoints.CountProcesses(0)
            lNumberCounter = lCount - 1
            If m_lStepCounter >= lCount Then
                lNumberCounter = lCount + m_lStepCounter
            Else
                lNumberCounter = lNumberCounter + 1
            End If
            For lCount = m_lStepCounter To lNumberCounter - 1

            Next
        End If
        


        m_bStart = False
        ' Picks the cart image that matches the line's body direction; any other direction keeps
        ' the default file.
        Dim sFile1 As String = "balancing_cart.gif"
        Select Case oCDAta.oLine.eBodyDirection
            Case enumBodyDirection.BD_RIGHT
                sFile1 = "balancing_cart.gif"
            Case enumBodyDirection.BD_UP
                sFile1 = "balancing_cart360.gif"
            Case enumBodyDirection.BD_LEFT
                sFile1 = "balancing_cart180.gif"
            Case enumBodyDirection.BD_DOWN
                sFile1 = "balancing_cart90.gif"
        End Select
        Dim sFilePath1 As String = oCDataMan.oCE5_Client.GetDirectoryPathForPictures
        sFilePath1 = sFilePath1 + sFile1
        ' The image is added only if the file exists in the client's picture directory; otherwise
        ' the diagram has no cart image.
        If System.IO.File.Exists(sFilePath1) Then
            AddFlow.Images.Add(sFilePath1)
        End If
        ' The path-distance display starts hidden with "0.0"; AddFlow_ClickEvent updates its text.
        lblProcesssPath.Text = "0.0"
        ProcessPathDistance.Visible = False
        lblProcesssPath.Visible = False
        Call TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon
        ' Cleared last, so combo selection changes forward updates from now on.
        m_bDoNotCallUpdate = False
    End Sub
    Public Sub ResetALBManagement()
        If m_collHighlightedNodes.Count > 0 Then
            ' Removes from the end toward the front, so each remaining index stays valid while
            ' items are taken out.
            For index As Integer = m_collHighlightedNodes.Count To 1 Step -1
                Call m_collHighlightedNodes.Remove(index)
            Next
        End If
	End Sub
	
	Private Sub frmWalkway2D_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		If IsInitializing Then Exit Sub
        ' Skips the layout when the client area is no taller than the status bar, because the
        ' diagram height would be zero or negative.
        If PixelsToTwipsY(Me.ClientRectangle.Height) <= PixelsToTwipsY(picSTALeiste.Height) Then Exit Sub
        ' The diagram fills the client area below picSTALeiste.
        AddFlow.SetBounds(0, picSTALeiste.Height, Me.ClientRectangle.Width, CInt(TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - PixelsToTwipsY(picSTALeiste.Height))))
        ' Enforces a minimum width of 9000 twips. Setting Width raises Resize again, and that
        ' second pass does the layout at the new width.
        If PixelsToTwipsX(Me.Width) <= CDbl(9000) Then
            Me.Width = CInt(TwipsToPixelsX(9000))
        End If

	End Sub
	
	
	Private Sub addflow_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddFlow.DoubleClick
		
		Dim oClassType As enumClassType
		Dim oAction As New CD_Action
		Dim oNode As Lassalle.Flow.Node
		Dim sTag As String
		
		' A double-click selects the node under the cursor. Its UserData holds the class type, and
		' its Key is the OID its screen object is kept under (for a process node the process OID
		' with a running number). Station and machine nodes are ignored, and other types are
		' reported.
		If AddFlow.PointedItem Is Nothing Then
            If IsSomething(AddFlow.SelectedItem) Then

            End If
        Else
            AddFlow.SelectedItem = AddFlow.PointedItem
            oNode = CType(AddFlow.SelectedItem, Lassalle.Flow.Node)
            oClassType = CType(oNode.Properties.Item("UserData").Value, enumClassType)
            sTag = CStr(oNode.Properties.Item("Key").Value)
            ' The screen object is looked up before the type switch, so it happens for every node
            ' type, including the ones that are then ignored.
            oAction.oObject = CType(oCV_Walkway2D.ScreenObjects.ItemByOID(sTag), CV_ScreenObject).oDataObject
            Select Case oClassType
                Case enumClassType.CT_WORKPLACE
                    oAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify(oAction)
                Case enumClassType.CT_STATION
                   
                Case enumClassType.CT_WORKER
                    oAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify(oAction)
                Case enumClassType.CT_MACHINE
                   
                Case enumClassType.CT_PROCESS
                    oAction.eAction = enumAction.A_EDIT
                    oCViewController.Modify(oAction)
                Case Else
                    Call gReportError("addflow_DblClick", 9999, "Unbekanntes Knotenobjekt")
            End Select
        End If
		
		oAction = Nothing
		
	End Sub
    Sub ShowLinks(ByRef oNode As Lassalle.Flow.Node, ByVal bHiden As Boolean)
        ' Blende die Kanten zu aktiven Knoten ein oder aus (visible contra hidden)
        Dim oLink As Lassalle.Flow.Link
        For Each oLink In oNode.InLinks
            oLink.Hidden = bHiden
        Next
        For Each oLink In oNode.OutLinks
            oLink.Hidden = bHiden
        Next
    End Sub
	''' <summary>
	''' Sets the diagram defaults before any nodes are added. Users may move nodes but cannot draw,
	''' resize or link them, and only one item can be selected at a time.
	''' </summary>
	Private Sub InitAddFLow()
		With AddFlow
			
			.DefLinkProp.AdjustDst = False
			.DefLinkProp.AdjustOrg = False
			.DefNodeProp.Alignment = CType(7, Lassalle.Flow.Alignment)
			.DefLinkProp.ArrowDst.Style = CType(2, Lassalle.Flow.ArrowStyle)
			.DefLinkProp.ArrowDst.Filled = True
			.DefLinkProp.ArrowDst.Size = CType(1, Lassalle.Flow.ArrowSize)
			.DefLinkProp.ArrowOrg.Style = CType(0, Lassalle.Flow.ArrowStyle)
			
			.AutoScroll = True
			.CanDrawLink = False
			.CanDrawNode = False
			.CanMoveNode = True
			.CanMultiLink = False
			.CanReflexLink = False
			.CanSizeNode = False
			.CanStretchLink = False

			.Font = FontChangeName(.Font, C_Font.ArialNarrow)
			.Font = FontChangeSize(.Font, 8.0!)
			
			.DefLinkProp.Line.Style = CType(0, Lassalle.Flow.LineStyle)
			.MultiSel = False
			.DefNodeProp.Shape.Style = CType(34, Lassalle.Flow.ShapeStyle)
			.ShowTooltips = True
		End With
	End Sub
	
	Private Sub frmWalkway2D_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		
		' Stores the window's MDI position while closing.
		Call SaveMDIWindowPosition(Me, True, False)
		
	End Sub
	
	Private Sub frmWalkway2D_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		
		m_lStarter = 0
		' Only m_lStarter is reset here. The view is marked invisible, and cmdStep_Click reads
		' that flag when setting the Step button.
		oCV_Walkway2D.Visible = False
		
	End Sub
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

    End Sub


    ''' <summary>
    ''' Does the same stepping as cmdStep_Click, but with lUpdateStarter and lUpdateOneProcess and
    ''' without a view redraw at the start of a pass. It shares m_lStepCounter and m_bStart with
    ''' playback, so it also moves the step number that playback uses.
    ''' </summary>
    Public Sub UpdateWalkways()
        Dim lCount As Integer
        Dim iStation As Integer
        Dim oStation As CD_Station
        Dim collWalkwayPoints As CD_WalkwayPointColl
        Dim oWP As CD_Workplace
        Dim sMessage As String
        cmdStep.Enabled = False
        oCV_Walkway2D.bCanceled = False

        oStation = oCV_Walkway2D.oStation
        oWP = oStation.collWorkPlace(oCV_Walkway2D.lSequenceNumber)
        collWalkwayPoints = oWP.GetActiveRelWPList.collWalkwayPoints
        If collWalkwayPoints.Count > 0 Then
            lCount = collWalkwayPoints.CountProcesses(0)
            ' Reaching the point count finishes the pass, and the next call starts again at point
            ' 1.
            If Me.lUpdateStarter = collWalkwayPoints.Count Then
                m_lStepCounter = m_lStepCounter + 1
                oCV_Walkway2D.lUpdateOneProcess(Me.lUpdateStarter, oStation, m_lStepCounter)
                Me.lUpdateStarter = 0
                If Not m_bStart Then
                    Call SetButtons(True, False, False, True)
                End If
            Else
                If Me.lUpdateStarter > (oStation.collWorkPlace.Item(oCV_Walkway2D.lSequenceNumber).GetActiveRelWPList.collWalkwayPoints.Count) Then Me.lUpdateStarter = 0
                If Me.lUpdateStarter = 0 Then
                    oCV_Walkway2D.bShowMovingCar = True
                    Me.lUpdateStarter = 1
                    m_lStepCounter = 0
                End If
                If m_bStart Then
                    Call SetButtons(False, True, True, False)
                Else
                    Call SetButtons(True, False, False, True)
                End If
                iStation = Me.lUpdateStarter

                ' The step number wraps at CountProcesses(0) in the same way as in cmdStep_Click.
                If m_lStepCounter + 1 > lCount Then
                    m_lStepCounter = 0
                End If
                m_lStepCounter = m_lStepCounter + 1
                oCV_Walkway2D.lUpdateOneProcess(iStation, oStation, m_lStepCounter)
                Me.lUpdateStarter = (Me.lUpdateStarter + 1)
            End If
        End If
        cmdStep.Enabled = True
    End Sub
    Private Sub AddFlow_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFlow.Click
        ' Only a click on empty canvas updates the label, using the item that is still selected.
        ' Trim('m') drops leading and trailing "m" characters, so a tooltip of "12.5m" shows as
        ' "12.5". With nothing selected the label returns to "0.0".
        If AddFlow.PointedItem Is Nothing Then
            Dim oObject As Object
            oObject = AddFlow.SelectedItem
            If IsSomething(oObject) Then
                lblProcesssPath.Text = (AddFlow.SelectedItem.Tooltip.Trim("m"c))
            Else
                If AddFlow.SelectedItem Is Nothing Then
                    lblProcesssPath.Text = "0.0"
                End If
            End If
        End If
    End Sub
#End Region
End Class
