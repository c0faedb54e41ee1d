Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB

''' <summary>
''' Jobs of the Balancing 2D view's pop-up menus and the views they open (walkways, workplace list). A part of
''' XmlModeTests: they share its loaded project (P1 before P2 before P3, takt 60) and the module state of modMain.
''' </summary>
Partial Public Class XmlModeTests

    ' The 2D view's node of a class type for a data object, as the view draws it
    Private Shared Function Node2D(ByVal eClass As enumClassType, ByVal sOID As String) As Lassalle.Flow.Node
        oCV_Balancing.UpdateView(Nothing)
        Return oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().First(Function(n) CInt(n.Properties("UserData").Value) = eClass And CStr(n.Tag) = sOID)
    End Function

    ' Right-click the yellow station bar > Insert Station (the pointed node is the station's, not a workplace's)
    <Fact>
    Public Sub InsertStationFromTheStationBarAddsAStation()
        Load()
        Dim oStation2 As CD_Station = oCDAta.oLine.collStations(2)
        oCV_Balancing.SetPointedNode(Node2D(enumClassType.CT_WORKSTATIONTITLE, oStation2.sOID))
        oCV_Balancing.oForm.DoStationAction(enumStationAction.STA_INSERT)
        Assert.Equal(3, oCDAta.oLine.collStations.Count)
    End Sub

    ' Process pop-up > Highlight Process In All Windows: the mouse has left the view for the menu
    <Fact>
    Public Sub HighlightProcessSelectsItInTheProcessList()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        oCApp.frmmain.Show()
        Dim oNode As Lassalle.Flow.Node = Node2D(enumClassType.CT_PROCESS, Process("P1").sOID)
        oCV_ProcList.Show()
        oCV_ProcList.oForm.SetProcessPoolmode(enumProcessPoolMode.PPM_ALL)
        Dim oFlow As Control = oCV_Balancing.oAddFlowALB
        Dim oAt As Point = Point.Round(oNode.Location + New SizeF(oNode.Size.Width / 2, oNode.Size.Height / 2))
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFlow, {New MouseEventArgs(MouseButtons.None, 0, oAt.X, oAt.Y, 0)})
        GetType(Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFlow, {EventArgs.Empty})
        oCV_Balancing.oForm.mnuPopUpProcHighlightProcess.PerformClick()
        Dim oSelected As ListViewItem = Assert.Single(oCV_ProcList.oForm.lvProcesses.SelectedItems.Cast(Of ListViewItem))
        Assert.Contains("P1", oSelected.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
    End Sub

    ' Drags onto Station 1 Left and Right: P2 waits for P1 (35 min) and ends past the takt time; its multi-cycle
    ' takes the next Right workplace, not the Left one
    <Fact>
    Public Sub MultiCycleTakesTheNextWorkplaceOfItsOwnSide()
        Load()
        Process("P1").dMaxTime = 35
        Process("P2").dMaxTime = 28
        MoveProcess("P1", Workplace(1, 1))
        MoveProcess("P2", Workplace(1, 2))
        Assert.Equal(enumLockStatus.SS_MULTICYCLE, Workplace(1, 2).LockStatus)
        Assert.Equal(enumLockStatus.SS_LOCKED, Workplace(2, 2).LockStatus)
        Assert.Equal(enumLockStatus.SS_OPEN, Workplace(2, 1).LockStatus)
    End Sub

    ' Workplace pop-up > Show Walkways, Further Steps: the step after the last process is the walk back
    <Fact>
    Public Sub WalkwayStepsEndWithTheWalkBack()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        ' no moving cart: its pictures lie beside the program, not beside the test host
        CType(GetType(C_Feature).GetField("m_FeatureList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oFeature), C_FeatureColl).m_Col.Remove(enumFeature.F_SHOW_MOVING_CAR.ToString())
        oCApp.frmmain.Show()
        oCV_Walkway2D.SetWorkplace(Workplace(1, 1), -1)
        oCV_Walkway2D.Show()
        oCV_Walkway2D.oForm.cmdStep.PerformClick()
        Assert.Equal("1 / 2", oCV_Walkway2D.oForm.lblProcStepNum.Text)
        oCV_Walkway2D.oForm.cmdStep.PerformClick()
        Assert.Equal("2 / 2", oCV_Walkway2D.oForm.lblProcStepNum.Text)
        Assert.Equal("Walk back", oCV_Walkway2D.oForm.lblProcessName.Text)
        oCV_Walkway2D.oForm.Close()
    End Sub

    ' Show Walkways, Further Steps, then a double-click on the process: its dialog opens
    <Fact>
    Public Sub DoubleClickOnAWalkwayProcessOpensItsDialog()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        CType(GetType(C_Feature).GetField("m_FeatureList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oFeature), C_FeatureColl).m_Col.Remove(enumFeature.F_SHOW_MOVING_CAR.ToString())
        oCApp.frmmain.Show()
        oCV_Walkway2D.SetWorkplace(Workplace(1, 1), -1)
        oCV_Walkway2D.Show()
        oCV_Walkway2D.oForm.cmdStep.PerformClick()
        Dim oFlow As Lassalle.Flow.AddFlow = oCV_Walkway2D.oForm.AddFlow
        Dim oNode As Lassalle.Flow.Node = oFlow.Nodes.Cast(Of Lassalle.Flow.Node)().First(Function(n) CStr(n.Tag) = Process("P1").sOID)
        Dim x As Single = (oNode.Location.X + oNode.Size.Width / 2) * oFlow.Zoom.X - oFlow.ScrollPosition.X
        Dim y As Single = (oNode.Location.Y + oNode.Size.Height / 2) * oFlow.Zoom.Y - oFlow.ScrollPosition.Y
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFlow, {New MouseEventArgs(MouseButtons.None, 0, CInt(x), CInt(y), 0)})
        Dim sOpened As String = ""
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgProcess = Application.OpenForms.OfType(Of dlgProcess)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    sOpened = oDlg.txtName.Text
                                    oDlg.cmdAbbruch.PerformClick()
                                End Sub
        oTimer.Start()
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFlow, {EventArgs.Empty})
        oTimer.Dispose()
        oCV_Walkway2D.oForm.Close()
        Assert.Equal("Process 1", sOpened)
    End Sub

    ' View > Workplace list, Time [min] of a workplace in Station 2: from its start to the end of its last process
    <Fact>
    Public Sub WorkplaceListTimeRunsToTheEndOfTheLastProcess()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        MoveProcess("P2", Workplace(2, 1))
        MoveProcess("P3", Workplace(2, 1))
        oCApp.frmmain.Show()
        oCV_WalkwayList.Show()
        Dim oRow As ListViewItem = oCV_WalkwayList.oForm.lvWorkplaceList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "S2W1")
        Assert.Equal("50.00", oRow.SubItems(4).Text)
    End Sub

End Class
