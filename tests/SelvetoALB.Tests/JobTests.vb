Imports System.IO
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB
Imports NPOI.HSSF.UserModel

''' <summary>
''' The other jobs a user reaches in XML mode, each through the program's own code. A part of
''' XmlModeTests: they share its loaded project and the module state of modMain.
''' </summary>
Partial Public Class XmlModeTests

    ' The registry stand-in keeps its store under HOME: this run gets its own
    Shared Sub New()
        Dim sHome As String = Path.Combine(Path.GetTempPath(), "albhome_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sHome)
        Environment.SetEnvironmentVariable("HOME", sHome)
    End Sub

    ' Runs an Excel export with Environ("temp") set to a new folder and opens the .xls it saved
    Private Shared Function Export(ByVal oExport As Action, ByVal sName As String) As HSSFWorkbook
        Dim sTemp As String = Path.Combine(Path.GetTempPath(), "albxls_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sTemp)
        Environment.SetEnvironmentVariable("temp", sTemp)
        oExport()
        Using oStream As New FileStream(Path.Combine(sTemp, sName & "_" & Now.ToString("dd.MM.yyyy") & ".xls"), FileMode.Open)
            Return New HSSFWorkbook(oStream)
        End Using
    End Function

    ' Tools > Excel Evaluation > Process list
    <Fact>
    Public Sub ProcessListExportListsEachProcessWithItsTime()
        Load()
        Dim oSheet = Export(AddressOf gShowProcessList, "Process List").GetSheetAt(0)
        Assert.Equal("Process 2", oSheet.GetRow(2).GetCell(1).StringCellValue)
        Assert.Equal(20, oSheet.GetRow(2).GetCell(6).NumericCellValue)
    End Sub

    ' A second product variant PV2 with a copy of P3 (30 s) on workplace 1 of station 1
    Private Shared Sub AddVariantWithP3()
        Dim oPV2 As New CD_ProductVariant With {.sOID = "PV2", .sOIDReal = "PV2", .sName = "PV2", .dWeight = 1}
        oCDAta.colProductVariant.AddReference(oPV2)
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                oWorkplace.colRelRWList.Add("PV2", oWorkplace)
            Next
        Next
        Dim oCopy As CD_Process = Process("P3").Clone(Nothing)
        oCopy.oProductVariant = oPV2
        oCopy.sOID = "PV2P3"
        oPV2.collProcessGraph.AddReference(oCopy)
        Assert.True(Workplace(1, 1).AddProcess(oCopy, -1, 0))
    End Sub

    ' Tools > Excel Evaluation > Process list, user language German, two product variants: the sheet of all variants
    ' together lists the processes of both
    <Fact>
    Public Sub ProcessListOfAllVariantsListsTheProcessesOfEachInTheUserLanguage()
        Load()
        AddVariantWithP3()
        Dim colText As C_TranslatableTextColl = oCApp.colText
        oCApp.colText = New C_TranslatableTextColl
        oCApp.colText.Add("All together", "Alle zusammen")
        Try
            Dim oSheet = Export(AddressOf gShowProcessList, "Process List").GetSheet("Alle zusammen")
            Assert.Equal({"Process 1", "Process 2", "Process 3", "Process 3", "Sum:"}, Enumerable.Range(1, oSheet.LastRowNum).Select(Function(r) oSheet.GetRow(r)?.GetCell(1)?.ToString()))
        Finally
            oCApp.colText = colText
        End Try
    End Sub

    ' P2 (balanced in station 1) and an unbalanced process of PV2, selected in that order, dragged onto workplace 1 of
    ' station 2 that holds P3 and P3 of PV2: P2 goes before P3, the process of PV2 after P3 of PV2
    <Fact>
    Public Sub ProcessesOfTwoVariantsDraggedOntoAWorkplaceEachTakeTheirOwnVariantsPlace()
        Load()
        AddVariantWithP3()
        Dim oPV2P3 As CD_Process = Workplace(1, 1).colRelRWList.Item("PV2").colProcessWorkplace.Item(1).oProcess
        Dim oPV2P1 As CD_Process = Process("P1").Clone(Nothing)
        oPV2P1.oProductVariant = oPV2P3.oProductVariant
        oPV2P1.sOID = "PV2P1"
        oPV2P3.oProductVariant.collProcessGraph.AddReference(oPV2P1)
        MoveProcess("P2", Workplace(1, 2))
        MoveProcess("P3", Workplace(2, 1))
        Dim oAction As New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oPV2P3, Workplace(2, 1), -1)
        oCViewController.Modify(oAction)
        Dim colProcesses As New CD_ProcessColl
        colProcesses.AddReference(Process("P2"), -1, False)
        colProcesses.AddReference(oPV2P1, -1, False)
        oAction = New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSESMOVE, colProcesses, Workplace(2, 1), -1)
        oCViewController.Modify(oAction)
        Dim Sequence = Function(sVariant As String) Workplace(2, 1).colRelRWList.Item(sVariant).colProcessWorkplace.Cast(Of CDR_ProcessWorkplace)().Select(Function(r) r.oProcess.sOID)
        Assert.Equal({Process("P2").sOID, Process("P3").sOID}, Sequence(oCDAta.colProductVariant(1).sOID))
        Assert.Equal({"PV2P3", "PV2P1"}, Sequence("PV2"))
    End Sub

    ' Tools > Excel Evaluation > Group overview, not summarized, two product variants on one workplace: the chart data of
    ' all variants together holds the time of both (P1 10 s + P3 of PV2 30 s)
    <Fact>
    Public Sub GroupOverviewOfAllVariantsAddsTheTimesOfEach()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        AddVariantWithP3()
        ' "Summarize the Group Overview?" No
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                    oBox?.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()
                                End Sub
        oTimer.Start()
        Dim oBook As HSSFWorkbook = Export(Sub() ShowGroupOverview(False), "Group overview")
        oTimer.Dispose()
        Assert.Equal(40.0, oBook.GetSheet("All together").GetRow(0).GetCell(1).NumericCellValue)
    End Sub

    ' Tools > Excel Evaluation > Station Assignment
    <Fact>
    Public Sub StationAssignmentExportListsTheBalancedProcess()
        Load()
        MoveProcess("P3", Workplace(2, 1))
        Dim oSheet = Export(AddressOf pShowStationAllocation, "Station Assignment").GetSheetAt(0)
        Dim colNames As New List(Of String)
        For r As Integer = 2 To oSheet.LastRowNum
            If oSheet.GetRow(r)?.GetCell(7) IsNot Nothing Then colNames.Add(oSheet.GetRow(r).GetCell(7).ToString())
        Next
        Assert.Contains("Process 3", colNames)
        Assert.DoesNotContain("Process 1", colNames)
    End Sub

    ' Tools > Excel Evaluation > Station Assignment where the file cannot be saved (the temp folder is missing): the
    ' failed save is reported
    <Fact>
    Public Sub StationAssignmentExportReportsAFailedSave()
        Load()
        Environment.SetEnvironmentVariable("temp", Path.Combine(Path.GetTempPath(), "albxls_" & Guid.NewGuid().ToString("N")))
        Dim colMessages As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                    If oBox Is Nothing Then Return
                                    colMessages.Add(CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oBox)))
                                    oBox.AcceptButton.PerformClick()
                                End Sub
        oTimer.Start()
        pShowStationAllocation()
        oTimer.Dispose()
        Assert.Contains(colMessages, Function(s) s.Contains("pShowStationAllocation"))
    End Sub

    ' 2D process popup / Delete key "Unbalance"
    <Fact>
    Public Sub UnbalancedProcessLeavesItsWorkplace()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        Dim colProcesses As New CD_ProcessColl
        colProcesses.AddReference(Process("P1"), -1, False)
        oCBalancing.UnbalanceSelectedProcess(colProcesses)
        Assert.Null(Process("P1").oWorkplace)
    End Sub

    ' Edit > Redo after Edit > Undo
    <Fact>
    Public Sub RedoRepeatsTheUndoneMove()
        Load()
        oGlobalSettings.bUndo = True
        MoveProcess("P1", Workplace(1, 1))
        oActionStack.Undo()
        oActionStack.Redo()
        Assert.Same(Workplace(1, 1), Process("P1").oWorkplace)
    End Sub

    ' Project > Save: a saved project is no longer marked changed
    <Fact>
    Public Sub SavedProjectIsNoLongerChanged()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        Assert.True(oCDAta.IsDirty)
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
        Assert.False(oCDAta.IsDirty)
    End Sub

    ' Drag processes from another view and drop them on the unbalanced process list (DragDropExtender, ActionCommand)
    <Fact>
    Public Sub ProcessesDroppedOnTheUnbalancedListAreUnbalanced()
        Load()
        MoveProcess("P2", Workplace(2, 2))
        oCApp.frmmain.Show()
        oCV_ProcList.Show()
        oCV_ProcList.oForm.SetProcessPoolmode(enumProcessPoolMode.PPM_UNBALANCED)
        Dim colProcesses As New CD_ProcessColl
        colProcesses.AddReference(Process("P2"), -1, False)
        Dim oDrop As New DragEventArgs(New DataObject(colProcesses), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCV_ProcList.oForm.lvProcesses, {oDrop})
        Assert.Null(Process("P2").oWorkplace)
    End Sub

    ' View > Balancing list: each balanced process in the row of its workplace
    <Fact>
    Public Sub BalancingListShowsTheBalancedProcess()
        Load()
        MoveProcess("P2", Workplace(1, 2))
        oCApp.frmmain.Show()
        oCApp.frmmain.mnuListBalancing.Checked = False
        oCApp.frmmain.mnuListBalancing.PerformClick()
        Dim colTexts As List(Of String) = Texts(oCV_ListBalancing.oForm.lvWPList)
        Assert.Contains("Process 2", colTexts)
        Assert.DoesNotContain("Process 1", colTexts)
    End Sub

    ' 2D station popup "Edit Workplace" (DoStationAction 11): the Workplace view lists that workplace's processes
    <Fact>
    Public Sub WorkplaceViewListsTheProcessesOfTheWorkplace()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        MoveProcess("P3", Workplace(2, 1))
        oCApp.frmmain.Show()
        Assert.True(oCV_WPList.Show("", "", "", "", ""))
        oCV_WPList.SetWorkplace(Workplace(1, 1), -1, enumView.V_NOTHING)
        Dim colTexts As List(Of String) = Texts(oCV_WPList.oForm.lvWPList)
        Assert.Contains("Process 1", colTexts)
        Assert.DoesNotContain("Process 3", colTexts)
    End Sub

    ' Process list (balanced), a click on P1: the Workplace view selects P1's row
    <Fact>
    Public Sub ProcessSelectedInTheListIsSelectedInTheWorkplaceView()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        MoveProcess("P2", Workplace(1, 1))
        oCApp.frmmain.Show()
        oCV_ProcList.Show()
        oCV_ProcList.oForm.SetProcessPoolmode(enumProcessPoolMode.PPM_BALANCED)
        Assert.True(oCV_WPList.Show("", "", "", "", ""))
        oCV_WPList.SetWorkplace(Workplace(1, 1), -1, enumView.V_NOTHING)
        oCV_ProcList.oForm.lvProcesses.Items.Cast(Of ListViewItem).First(Function(i) i.Text = Process("P1").sOID).Selected = True
        Assert.Equal(Process("P1").sOID, Assert.Single(oCV_WPList.oForm.lvWPList.SelectedItems.Cast(Of ListViewItem)).Text)
    End Sub

    Friend Shared Function Texts(ByVal oList As ListView) As List(Of String)
        Dim colTexts As New List(Of String)
        For Each oItem As ListViewItem In oList.Items
            For Each oSub As ListViewItem.ListViewSubItem In oItem.SubItems
                colTexts.Add(oSub.Text)
            Next
        Next
        Return colTexts
    End Function

    ' View > Bar Chart: the bar of a balanced process stands inside the column of its workplace
    <Fact>
    Public Sub BarChartDrawsTheBarInsideItsWorkplaceColumn()
        Load()
        MoveProcess("P1", Workplace(1, 1))
        oCApp.frmmain.Show()
        oCApp.frmmain.mnuBarGraph.Checked = False
        oCApp.frmmain.mnuBarGraph.PerformClick()
        Dim colNodes = oCV_BarGraph.oForm.AddFlow_BarGraph.Nodes.Cast(Of Lassalle.Flow.Node)()
        Dim oBar As Lassalle.Flow.Node = colNodes.First(Function(n) CInt(n.Properties("UserData").Value) = enumClassType.CT_PROCESS And CStr(n.Tag) = Process("P1").sOID)
        Dim oColumn As Lassalle.Flow.Node = colNodes.First(Function(n) CInt(n.Properties("UserData").Value) = enumClassType.CT_WORKPLACE And CStr(n.Tag) = Workplace(1, 1).sOID)
        Assert.InRange(oBar.Location.X, oColumn.Location.X, oColumn.Location.X + oColumn.Size.Width - oBar.Size.Width)
        oCV_BarGraph.oForm.Close()
    End Sub

    ' A long job's progress dialog keeps the main window disabled until it is closed
    <Fact>
    Public Sub ProgressDialogKeepsTheMainWindowDisabledUntilClosed()
        Load()
        oCApp.frmmain.Show()
        Dim bVisible As Boolean = oCApp.IsfrmMainVisible()
        oCApp.SetfrmMainLoaded(True)
        Try
            oCApp.ShowProgress(True, 0, "Load progress", 0, 100)
            Assert.False(oCApp.frmmain.Enabled)
            oCApp.ShowProgress(False)
            Assert.True(oCApp.frmmain.Enabled)
        Finally
            oCApp.SetfrmMainLoaded(bVisible)
        End Try
    End Sub

    ' Edit > Search: processes found by their description
    <Fact>
    Public Sub SearchFindsTheProcessByDescription()
        Load()
        oCApp.frmmain.Show()
        oCViewController.ShowSearchProcessDialog()
        Dim oDlg As dlgSearchExt = Application.OpenForms.OfType(Of dlgSearchExt)().Last()
        oDlg.cmbAttribute.SelectedIndex = 1
        oDlg.searchTxt.Text = "Process 3"
        oDlg.cmdSearch.PerformClick()
        Assert.Equal("Process 3", Assert.Single(oDlg.lvResult.Items.Cast(Of ListViewItem)).SubItems(1).Text)
        Assert.True(Process("P3").bInSearchDialog)
        oDlg.Close()
    End Sub

    ' Tools > Consistency Check: a successor balanced before its predecessor is listed
    <Fact>
    Public Sub ConsistencyCheckListsThePrecedenceViolation()
        Load()
        oGlobalSettings.bShowRestrictionViolationDlg = False
        MoveProcess("P2", Workplace(1, 1))
        MoveProcess("P1", Workplace(2, 1))
        oCApp.frmmain.Show()
        dlgShowConsistencyErrors.ShowConsistencyCheckDlg(True)
        Dim oDlg As dlgShowConsistencyErrors = Application.OpenForms.OfType(Of dlgShowConsistencyErrors)().Last()
        Dim oProcess As TreeNode = Assert.Single(oDlg.tvwInconsistencies.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode))
        Assert.Equal("[P2] Process 2", oProcess.Text)
        Assert.StartsWith("Successor process", oProcess.Nodes(0).Text)
        oDlg.Close()
    End Sub

    ' Balancing > Automatic Balancing with a second product variant that has no processes yet: each dialog of the
    ' balancing closed by its OK or Run, message boxes by their default; the line's processes end up balanced
    <Fact>
    Public Sub AutomaticBalancingPassesAVariantWithoutProcesses()
        Load()
        oCDAta.colProductVariant.AddReference(New CD_ProductVariant With {.sOID = "PV2", .sOIDReal = "PV2", .sName = "PV2", .dWeight = 1, .bActive = True})
        oCApp.frmmain.Show()
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    For Each oDlg As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                        Dim oOk As Control = If(CType(oDlg.AcceptButton, Control), oDlg.Controls.Find("OKButton", True).Concat(oDlg.Controls.Find("cmdStarten", True)).Concat(oDlg.Controls.Find("cmdOk", True)).FirstOrDefault())
                                        If oDlg Is oCApp.frmmain Or oOk Is Nothing Then Continue For
                                        CType(oOk, IButtonControl).PerformClick()
                                        Return
                                    Next
                                End Sub
        oTimer.Start()
        oCApp.frmmain.mnuALBNeuBerechnen.PerformClick()
        oTimer.Dispose()
        Assert.NotNull(Process("P1").oWorkplace)
        Assert.NotNull(Process("P3").oWorkplace)
    End Sub

    ' The texts of the tree nodes and of all nodes below them
    Private Shared Function TreeTexts(ByVal colNodes As TreeNodeCollection) As List(Of String)
        Dim colTexts As New List(Of String)
        For Each oNode As TreeNode In colNodes
            colTexts.Add(oNode.Text)
            colTexts.AddRange(TreeTexts(oNode.Nodes))
        Next
        Return colTexts
    End Function

    ' Tools > Consistency Check: a process linked to station 2 and on (no upper station, 0) and balanced in station 2
    ' fulfils its station link
    <Fact>
    Public Sub ConsistencyCheckAcceptsAStationLinkWithoutUpperStation()
        Load()
        oGlobalSettings.bShowRestrictionViolationDlg = False
        ' stations numbered from 1, as in the balancings of E5 mode
        oCDAta.oCSettings.oBalancing.lNumberOffset = 1
        Process("P1").lStatFrom = 2
        MoveProcess("P1", Workplace(2, 1))
        oCApp.frmmain.Show()
        dlgShowConsistencyErrors.ShowConsistencyCheckDlg(True)
        Dim oDlg As dlgShowConsistencyErrors = Application.OpenForms.OfType(Of dlgShowConsistencyErrors)().Last()
        Dim colTexts As List(Of String) = TreeTexts(oDlg.tvwInconsistencies.Nodes)
        oDlg.Close()
        Assert.DoesNotContain(colTexts, Function(s) s.StartsWith("Station link"))
    End Sub

    ' Station pop-up > Properties (A_EDIT on the station): dlgStation gets sName and is confirmed with OK
    Private Shared Sub RenameStation(ByVal oStation As CD_Station, ByVal sName As String)
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgStation = Application.OpenForms.OfType(Of dlgStation)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    oDlg.Controls.Find("txtName", True)(0).Text = sName
                                    CType(oDlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oStation, enumAction.A_EDIT)
        oCViewController.Modify(oAction)
    End Sub

    ' The station dialog confirmed with the station's default name (stations numbered from 1): a station inserted
    ' before it gives it the name of its new number
    <Fact>
    Public Sub StationConfirmedWithItsDefaultNameIsRenumbered()
        Load()
        oCApp.frmmain.Show()
        oCDAta.oCSettings.oBalancing.lNumberOffset = 1
        Dim oStation As CD_Station = oCDAta.oLine.collStations(1)
        RenameStation(oStation, "Station 1")
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta.oLine, enumAction.A_INSERT, oStation, Nothing, -1)
        oCViewController.Modify(oAction)
        Assert.Equal("Station 2", oStation.sName)
    End Sub

    ' The main window's place: FormClosed stores it (SaveMDIWindowPosition), the next start's Load reads it
    <Fact>
    Public Sub MainWindowOpensWhereItWasClosed()
        Load()
        Dim oBounds As New Rectangle(40, 30, 700, 500)
        SaveMDIWindowPosition(New frmMDIMain With {.Bounds = oBounds})
        Dim oNext As New frmMDIMain
        GetType(frmMDIMain).GetMethod("MDIfrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oNext, {oNext, EventArgs.Empty})
        Assert.Equal(oBounds, oNext.Bounds)
    End Sub

End Class
