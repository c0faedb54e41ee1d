Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB
Imports Lassalle.Flow

''' <summary>
''' The jobs that hang on one enum member being set and read under the same name: process length
''' and colour modes, the selection rules of the automatic balancing, the pop-ups of the 2D view
''' and of the balancing list. A part of XmlModeTests (its loaded project and helpers).
''' </summary>
Partial Public Class XmlModeTests

    ' View > Balancing, as the start opens it on the loaded project; hidden again after the job, so
    ' that the next load does not update it
    Private Shared Sub InBalancingView(ByVal oJob As Action)
        oCApp.frmmain.Show()
        oCV_Balancing = New CV_Balancing2D
        oCV_Balancing.Show("", "", "", "", "")
        Try
            oJob()
        Finally
            oCV_Balancing.oForm.Hide()
        End Try
    End Sub

    Private Shared Function ProcessNode(ByVal sID As String) As Node
        Return oCV_Balancing.ScreenObjects.ItemByOID(Process(sID).sOID).oNode_NET
    End Function

    ' Right click at the middle of a node of the 2D view (frmBalancing2D.lShowALBKontextMenu)
    Friend Shared Sub RightClick(ByVal oNode As Node)
        Dim oFlow As AddFlow = oCV_Balancing.oForm.AddFlowALB
        Dim x As Single = (oNode.Location.X + oNode.Size.Width / 2) * oFlow.Zoom.X - oFlow.ScrollPosition.X
        Dim y As Single = (oNode.Location.Y + oNode.Size.Height / 2) * oFlow.Zoom.Y - oFlow.ScrollPosition.Y
        GetType(frmBalancing2D).GetMethod("lShowALBKontextMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCV_Balancing.oForm, {CInt(x), CInt(y)})
    End Sub

    ' Balancing > Process Length > Fix, Weighted Time, Max Time: the balanced process keeps a length in each
    <Fact>
    Public Sub BalancedProcessHasALengthInEachProcessLengthMode()
        Load()
        MoveProcess("P2", Workplace(1, 1))
        InBalancingView(Sub()
                            For Each oItem As ToolStripMenuItem In {oCApp.frmmain.mnuAnsALBVor, oCApp.frmmain.mnuAnsALBZeit, oCApp.frmmain.mnuAnsALBMaxZeit}
                                oCApp.frmmain.mnuALB_Click(Nothing, EventArgs.Empty)
                                Assert.True(oItem.Enabled)
                                oItem.PerformClick()
                                Assert.True(ProcessNode("P2").Size.Width > 0)
                            Next
                        End Sub)
    End Sub

    ' Balancing > Process Color > Height, then Work area
    <Fact>
    Public Sub ProcessColourModesAreChosenFromTheMenu()
        Load()
        InBalancingView(Sub()
                            oCApp.frmmain.mnuALB_Click(Nothing, EventArgs.Empty)
                            Assert.True(oCApp.frmmain.mnuAnsALBHeight.Enabled)
                            oCApp.frmmain.mnuAnsALBHeight.PerformClick()
                            Assert.Equal(enumProcessMode.PM_HEIGHT, oCV_Balancing.eProcessModeALBZeit)
                            oCApp.frmmain.mnuALB_Click(Nothing, EventArgs.Empty)
                            Assert.True(oCApp.frmmain.mnuAnsAlbWorkArea.Enabled)
                            oCApp.frmmain.mnuAnsAlbWorkArea.PerformClick()
                            Assert.Equal(enumProcessMode.PM_WORKAREA, oCV_Balancing.eProcessModeALBZeit)
                        End Sub)
    End Sub

    ' Balancing > Recalculate... with each selection rule of dlgBalancingSettings (SR_WEIGHT_SUM, SR_WEIGHT_MAX,
    ' SR_RANDOM); the body direction, Base Data and station management dialogs on the way answered by OK
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub RecalculateBalancesEveryProcessWithinTaktAndPrecedence(ByVal iRule As Integer)
        Load()
        oCApp.frmmain.Show()
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible And f.Name.StartsWith("dlg"))
                                    If oDlg Is Nothing Then Return
                                    ' the progress window of the balancing has no button: it closes itself
                                    Dim oOk As Control = oDlg.Controls.Find("OKButton", True).Concat(oDlg.Controls.Find("cmdStarten", True)).Concat(oDlg.Controls.Find("cmdOk", True)).FirstOrDefault()
                                    If oOk Is Nothing Then Return
                                    If TypeOf oDlg Is dlgBalancingSettings Then CType(oDlg, dlgBalancingSettings).optRangwertRegel(iRule - 1).Checked = True
                                    CType(oOk, Button).PerformClick()
                                End Sub
        oTimer.Start()
        oCApp.frmmain.mnuALBNeuBerechnen.PerformClick()
        oTimer.Dispose()
        Assert.Equal(CType(iRule, enumProcessSelection), oCDAta.oCSettings.oBalancing.eProcSelection)
        Dim dTakt As Double = oCDAta.oLine.collStations(1).dCycleTime(oCDAta.colProductVariant(1))
        For Each sID As String In {"P1", "P2", "P3"}
            Assert.NotNull(Process(sID).oWorkplace)
            Assert.True(Process(sID).oWorkplace.GetLastProcessEndTime(False, Nothing) <= dTakt)
        Next
        ' P1 before P2 before P3: a successor sits in the same or a later station
        Assert.True(Process("P1").oWorkplace.oStation.GetSequenceNumber() <= Process("P2").oWorkplace.oStation.GetSequenceNumber())
        Assert.True(Process("P2").oWorkplace.oStation.GetSequenceNumber() <= Process("P3").oWorkplace.oStation.GetSequenceNumber())
    End Sub

    ' Right click on the green container area of the 2D view opens the container area pop-up
    <Fact>
    Public Sub ContainerAreaOpensItsOwnPopup()
        Load()
        InBalancingView(Sub()
                            Dim oArea As CD_ContainerArea = oCDAta.oLine.collStations(1).oContainerArea(enumSide.S_LEFT)
                            RightClick(oCV_Balancing.ScreenObjects.ItemByOID(oArea.sOID).oNode_NET)
                            Assert.True(oCV_Balancing.oForm.mnuContainerAreaPopUp.Visible)
                            Assert.False(oCV_Balancing.oForm.mnuStationPopUp.Visible)
                            oCV_Balancing.oForm.mnuContainerAreaPopUp.Close()
                        End Sub)
    End Sub

    ' Right click on a row of the balancing list (frmBalancingList.lvWPList_MouseUp)
    Private Shared Function RightClickRow(ByVal sOID As String) As frmBalancingList
        oCApp.frmmain.Show()
        oCApp.frmmain.mnuListBalancing.Checked = False
        oCApp.frmmain.mnuListBalancing.PerformClick()
        Dim oForm As frmBalancingList = oCV_ListBalancing.oForm
        Dim oRow As ListViewItem = oForm.lvWPList.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = sOID)
        oRow.Selected = True
        Dim oArgs As New MouseEventArgs(MouseButtons.Right, 1, oRow.Bounds.X + 5, oRow.Bounds.Y + 2, 0)
        GetType(frmBalancingList).GetMethod("lvWPList_MouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {oForm.lvWPList, oArgs})
        oForm.mnuListALBPopUp.Close()
        Return oForm
    End Function

    ' Balancing list, pop-up on a balanced process: "Move Selected Processes To..." is offered
    <Fact>
    Public Sub BalancingListOffersMoveToForAProcess()
        Load()
        MoveProcess("P2", Workplace(1, 2))
        Assert.True(RightClickRow(Process("P2").sOID).mnuPopUpListALBMoveTo.Enabled)
    End Sub

    ' Balancing list, pop-up on an open workplace: Block Workplace and Insert Station are offered
    <Fact>
    Public Sub BalancingListOffersTheWorkplaceCommands()
        Load()
        Dim oForm As frmBalancingList = RightClickRow(Workplace(2, 1).sOID)
        Assert.True(oForm.mnuPopUpListALBLockArbeitsplatz.Enabled)
        Assert.True(oForm.mnuPopUpListAlbInsertStation.Enabled)
    End Sub

    ' View > Precedence Graph: a link between the same process in two variants is drawn as the dotted red
    ' relation, not as a precedence arrow
    <Fact>
    Public Sub SameProcessInVariantIsDrawnDottedInThePrecedenceGraph()
        Load()
        oCDAta.AddProcessRelation("REL_SAME", "", Process("P3"), Process("P1"), enumRelation.REL_SameProcessInVariant)
        oCApp.frmmain.Show()
        oCApp.frmmain.mnuAnsVRG.Checked = False
        oCApp.frmmain.mnuAnsVRG_Click(Nothing, EventArgs.Empty)
        Try
            Dim oLink As Link = oCV_ProcGraph.oForm.AddFlowVRG.Items.OfType(Of Link)().Single(Function(l) CStr(l.Tag) = CStr(enumRelation.REL_SameProcessInVariant))
            Assert.Equal(Drawing2D.DashStyle.Dot, oLink.DashStyle)
            Assert.Equal(Color.Red, oLink.DrawColor)
        Finally
            oCV_ProcGraph.oForm.Close()
        End Try
    End Sub

End Class

''' <summary>E5 jobs of the same kind, run in E5ModeTests' child process behind the licence check.</summary>
Partial Public Class E5ModeTests

    ' Balancing > Product variants > Add, then the main window's model box is drawn with both variants
    Private Shared Sub ModelBoxWithTwoVariants()
        AddVariant()
        Assert.True(oCApp.frmmain.cmbModel.Visible)
        oCApp.frmmain.cmbModel.Refresh()
        Assert.Equal(3, oCApp.frmmain.cmbModel.Items.Count)
    End Sub

    ' After Re-Arrange Material Area has put P1's bin SF-100 into the left material area of station 1: double-click
    ' on the body direction picture of the 2D view, Left, OK. P1's workplace now faces the right side; the bins are
    ' taken out of the areas and P1's bin goes to the outside corner of the right material area
    Private Shared Sub BodyDirectionLeft()
        StartBehindLicence()
        RightClick(LeftAreaS1, "mnuReArrangeMaterialArea")
        Assert.True(NodeRect("$id$(100)").Contains(NodeRect("SF-100")))
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgBodyDirection = Application.OpenForms.OfType(Of dlgBodyDirection)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    oDlg._OptBodyDirection_1.Checked = True
                                    oDlg.OKButton.PerformClick()
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_BODYDIRECTION, Nothing, Nothing, -1)
        oCViewController.Modify(oAction)
        Assert.True(NodeRect("$id$(101)_OTCORNER").Contains(NodeRect("SF-100")))
    End Sub

    <Fact>
    Public Sub BodyDirectionTakesTheBinsToTheNewSide()
        Run("BodyDirectionLeft")
    End Sub

    <Fact>
    Public Sub ModelBoxIsDrawnAfterAProductVariantIsAdded()
        Run("ModelBoxWithTwoVariants")
    End Sub

End Class
