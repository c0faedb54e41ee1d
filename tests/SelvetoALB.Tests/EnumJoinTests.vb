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
    Private Shared Sub RightClick(ByVal oNode As Node)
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

    ' Balancing > Recalculate... with each selection rule of dlgBalancingSettings
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub RecalculateBalancesEveryProcessWithinTaktAndPrecedence(ByVal iRule As Integer)
        Load()
        ' SR_WEIGHT_SUM, SR_WEIGHT_MAX, SR_RANDOM
        oCDAta.oCSettings.oBalancing.eProcSelection = CType(iRule, enumProcessSelection)
        Dim tBalance As Type = oCBalancing.GetType()
        Dim oStation As Object = tBalance.GetMethod("lCreateOrSelectActualStation", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCBalancing, {True, True})
        Dim eRet As Object = tBalance.GetMethod("lDoAutomaticBalancing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCBalancing, {oStation, oCDAta.colProductVariant(1)})
        Assert.Equal(enumReturnValue.RV_TRUE, CType(eRet, enumReturnValue))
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

End Class
