Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB

''' <summary>
''' E5 mode on the PMS sample database (stubs/ERGOPLANDOIMPLLib/data/e5pms.xml): a balancing type with "ispms",
''' stations holding workers and machines, station 1 with its parallel station 1.2. A part of E5ModeTests: the jobs
''' run in its child process, right behind the licence check.
''' </summary>
Partial Public Class E5ModeTests

    ' A copy of the PMS sample for a run (the database file that Run's jobs change)
    Private Shared Function PmsDb() As String
        Dim sDb As String = Path.Combine(Path.GetTempPath(), "albpms_" & Guid.NewGuid().ToString("N") & ".xml")
        File.Copy(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "e5pms.xml"), sDb)
        Return sDb
    End Function

    ' Each station (parallel ones after their master): its name, then the worker or machine of each workplace with
    ' the processes on it
    Private Shared Function PmsLine() As List(Of String)
        Dim colLine As New List(Of String)
        For Each oStation As CD_Station In oCDAta.oLine.collStations.IncludingParallelStations
            colLine.Add(oStation.sName)
            For Each oWorkplace As CD_Workplace In oStation.collWorkPlace
                If oWorkplace.collWorkers.Count = 0 Then Continue For
                colLine.Add(oWorkplace.collWorkers.Item(1).Name & String.Concat(oCDAta.colProductVariant(1).collProcessGraph.Cast(Of CD_Process)().Where(Function(p) p.oWorkplace Is oWorkplace).Select(Function(p) " " & p.sNR)))
            Next
        Next
        Return colLine
    End Function

    Private Shared Sub SaveFromMenu()
        oCApp.frmmain.mnuProjekt_speichern.PerformClick()
        Assert.False(oCDAta.IsDirty)
    End Sub

    ' The PMS line in the Balancing 2D view: station 1 with its parallel station, each workplace named after its
    ' worker or machine; P1 on W1 and P2 on M1, the others unbalanced
    Private Shared Sub PmsLoad()
        StartBehindLicence()
        Assert.Equal({"Station 1", "Machine M1 P2", "Worker W1 P1", "Station 1.2", "Machine M1", "Worker W1", "Station 2", "Worker W2"}, PmsLine())
        oCApp.frmmain.mnuAnsAlb.PerformClick()
        Assert.Contains("1    [2]   Station 1", ViewTexts())
        Assert.Contains("Werker - 0.700 min - Worker W1", ViewTexts())
        Assert.Equal(2, oCV_ProcList.oForm.lvProcesses.Items.Count)
    End Sub

    <Fact>
    Public Sub PmsLineLoadsWithItsWorkersMachinesAndParallelStation()
        Run("PmsLoad", Nothing, PmsDb())
    End Sub

    ' View > Resource Bar Chart: a bar for each worker and machine, with the processes it runs
    Private Shared Sub PmsResourceBarChart()
        StartBehindLicence()
        oCApp.frmmain.mnuAnsResourceBarChart.PerformClick()
        Assert.True(oCV_ResourceBarGraph.Visible)
        Dim colTexts As List(Of String) = oCV_ResourceBarGraph.oForm.AddFlow_BarGraph.Nodes.Cast(Of Lassalle.Flow.Node)().Select(Function(n) If(n.Text, "")).ToList()
        Assert.Equal({"Machine M1", "Worker W1", "Worker W2"}, colTexts.Where(Function(s) s.StartsWith("Machine") Or s.StartsWith("Worker")))
        Assert.Equal({"P1", "P2"}, colTexts.Where(Function(s) s.StartsWith("P")).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub PmsResourceBarChartShowsTheWorkersAndMachines()
        Run("PmsResourceBarChart", Nothing, PmsDb())
    End Sub

    ' A drag with the real mouse, queued at once: the drag holds the program in its own loop until the button is up
    Private Shared Sub DragWithMouse(ByVal pFrom As Point, ByVal pTo As Point)
        MouseEvent(Sub(d)
                       XTestFakeMotionEvent(d, -1, pFrom.X, pFrom.Y, 0)
                       XTestFakeButtonEvent(d, 1, True, 100)
                       For i As Integer = 1 To 10
                           XTestFakeMotionEvent(d, -1, pFrom.X + (pTo.X - pFrom.X) * i \ 10, pFrom.Y + (pTo.Y - pFrom.Y) * i \ 10, 50)
                       Next
                       XTestFakeButtonEvent(d, 1, False, 300)
                   End Sub, 100)
    End Sub

    ' Balancing > Worker/Machine Assignment: worker W2 dragged with the mouse onto station 1 and onto its parallel
    ' station (the same pattern in both), OK; W2 joins both. Project > Save
    Private Shared Sub PmsWorkerMachineAssignment()
        StartBehindLicence()
        OnDialog("DlgWorkingUnitAssignment", Sub(oDlg)
                                                  Dim oList As ListView = CType(oDlg.Controls.Find("listViewWorkingUnit", True)(0), ListView)
                                                  Dim oTree As TreeView = CType(oDlg.Controls.Find("treeViewStations", True)(0), TreeView)
                                                  Dim r As Rectangle = oList.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Worker W2").Bounds
                                                  Dim pFrom As Point = oList.PointToScreen(New Point(r.Left + 20, r.Top + r.Height \ 2))
                                                  For Each oStation As TreeNode In {oTree.Nodes(0), oTree.Nodes(1)}
                                                      Dim pTo As Point = oTree.PointToScreen(New Point(oStation.Bounds.Left + 10, oStation.Bounds.Top + oStation.Bounds.Height \ 2))
                                                      DragWithMouse(pFrom, pTo)
                                                  Next
                                                  CType(oDlg.Controls.Find("buttonOK", True)(0), Button).PerformClick()
                                              End Sub)
        oCApp.frmmain.tsmiWorkerMachineAssignment.PerformClick()
        Assert.Equal(WithW2, PmsLine())
        SaveFromMenu()
    End Sub

    Private Shared ReadOnly WithW2 As String() = {"Station 1", "Machine M1 P2", "Worker W1 P1", "Worker W2", "Station 1.2", "Machine M1", "Worker W1", "Worker W2", "Station 2", "Worker W2"}

    ' The next start: W2 in station 1 and its parallel station
    Private Shared Sub PmsLoadAfterAssignment()
        StartBehindLicence()
        Assert.Equal(WithW2, PmsLine())
    End Sub

    <Fact>
    Public Sub PmsWorkerAddedToAStationIsSavedAndLoadedAgain()
        Dim sDb As String = PmsDb()
        Run("PmsWorkerMachineAssignment", Nothing, sDb)
        Run("PmsLoadAfterAssignment", Nothing, sDb)
    End Sub

    ' Balancing > Worker/Machine Assignment: New... twice (workers W3 and W4, each given the dialog's ID for a new unit),
    ' W3 dragged onto station 2, OK: the warning before closing names W4, which no station holds
    Private Shared Sub PmsNewWorkerLeftUnassigned()
        StartBehindLicence()
        OnDialog("DlgWorkingUnitAssignment", Sub(oDlg)
                                                  For Each sName As String In {"Worker W3", "Worker W4"}
                                                      OnDialog("DlgWorkingUnit", Sub(oNew)
                                                                                     oNew.Controls.Find("TextBoxName", True)(0).Text = sName
                                                                                     CType(oNew.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                                                                 End Sub)
                                                      CType(oDlg.Controls.Find("buttonWUNew", True)(0), Button).PerformClick()
                                                  Next
                                                  ' the main window, brought to the front when a New dialog closed, back behind this dialog, and the screen settled
                                                  oDlg.BringToFront()
                                                  MouseEvent(Sub(d) XTestFakeMotionEvent(d, -1, 0, 0, 0), 50)
                                                  Dim oList As ListView = CType(oDlg.Controls.Find("listViewWorkingUnit", True)(0), ListView)
                                                  Dim oTree As TreeView = CType(oDlg.Controls.Find("treeViewStations", True)(0), TreeView)
                                                  Dim r As Rectangle = oList.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Worker W3").Bounds
                                                  Dim pFrom As Point = oList.PointToScreen(New Point(r.Left + 20, r.Top + r.Height \ 2))
                                                  ' station 2: the node after station 1 and its parallel station
                                                  Dim oStation As TreeNode = oTree.Nodes(2)
                                                  Dim pTo As Point = oTree.PointToScreen(New Point(oStation.Bounds.Left + 10, oStation.Bounds.Top + oStation.Bounds.Height \ 2))
                                                  DragWithMouse(pFrom, pTo)
                                                  CType(oDlg.Controls.Find("buttonOK", True)(0), Button).PerformClick()
                                              End Sub)
        oCApp.frmmain.tsmiWorkerMachineAssignment.PerformClick()
        Dim sWarning As String = ProgramRun.colMessages.Single(Function(m) m.StartsWith(TT("The following working units are not assigned to any station.")))
        Assert.Contains("Worker W4", sWarning)
        Assert.DoesNotContain("Worker W3", sWarning)
    End Sub

    <Fact>
    Public Sub PmsNewWorkerLeftUnassignedIsNamedInTheWarning()
        Run("PmsNewWorkerLeftUnassigned", Nothing, PmsDb())
    End Sub

    ' 2D pop-up of W1's workplace in station 1 > Parallel station: dlgParallel_Station counts 2 stations; 3 adds the
    ' parallel station 1.3 with the same machine and worker, and the station's title counts 3. Project > Save
    Private Shared Sub PmsParallelStation()
        StartBehindLicence()
        oCApp.frmmain.mnuAnsAlb.PerformClick()
        Dim sShown As String = Nothing
        OnDialog("dlgParallel_Station", Sub(oDlg)
                                             sShown = oDlg.Controls.Find("noOfParallelStation", True)(0).Text
                                             oDlg.Controls.Find("noOfParallelStation", True)(0).Text = "3"
                                             CType(oDlg.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                         End Sub)
        XmlModeTests.RightClick(oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().Single(Function(n) n.Text = "Werker - 0.700 min - Worker W1"))
        Dim oItem As ToolStripMenuItem = oCV_Balancing.oForm.ToolStripMenuItem1
        Assert.True(oItem.Enabled And oItem.Visible)
        oItem.Owner.Hide()
        oItem.PerformClick()
        Assert.Equal("2", sShown)
        Assert.Equal(WithStation13, PmsLine())
        Assert.Contains("1    [3]   Station 1", ViewTexts())
        SaveFromMenu()
    End Sub

    Private Shared ReadOnly WithStation13 As String() = {"Station 1", "Machine M1 P2", "Worker W1 P1", "Station 1.2", "Machine M1", "Worker W1", "Station 1.3", "Machine M1", "Worker W1", "Station 2", "Worker W2"}

    ' The next start: station 1 with its parallel stations 1.2 and 1.3
    Private Shared Sub PmsLoadAfterParallelStation()
        StartBehindLicence()
        Assert.Equal(WithStation13, PmsLine())
    End Sub

    <Fact>
    Public Sub PmsParallelStationCountIsSavedAndLoadedAgain()
        Dim sDb As String = PmsDb()
        Run("PmsParallelStation", Nothing, sDb)
        Run("PmsLoadAfterParallelStation", Nothing, sDb)
    End Sub

    ' Double-click on station 1 in the Balancing List: dlgNewStation shows it; a new name and the height "high",
    ' then Project > Save
    Private Shared Sub PmsStationDialog()
        StartBehindLicence()
        Dim colShown As New List(Of String)
        OnDialog("dlgNewStation", Sub(oDlg)
                                       colShown.AddRange({"txtName", "noOfStations"}.Select(Function(sName) oDlg.Controls.Find(sName, True)(0).Text))
                                       oDlg.Controls.Find("txtName", True)(0).Text = "Press line"
                                       CType(oDlg.Controls.Find("chkHeiHigh", True)(0), CheckBox).Checked = True
                                       CType(oDlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                   End Sub)
        Dim oList As ListView = oCV_ListBalancing.oForm.lvWPList
        oCV_ListBalancing.oForm.BringToFront()
        Dim oRow As Rectangle = oList.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems.Count > 2 AndAlso i.SubItems(2).Text = "Station 1 - Worker W1").Bounds
        Dim p As Point = oList.PointToScreen(New Point(oRow.Left + 80, oRow.Top + oRow.Height \ 2))
        MouseEvent(Sub(d) XTestFakeMotionEvent(d, -1, p.X, p.Y, 0))
        For i As Integer = 1 To 4
            MouseEvent(Sub(d) XTestFakeButtonEvent(d, 1, i Mod 2 = 1, 0), 3)
        Next
        Assert.Equal({"Station 1", "2"}, colShown)
        Assert.Equal("Press line", oCDAta.oLine.collStations(1).sName)
        SaveFromMenu()
    End Sub

    ' The next start: the station's new name and height
    Private Shared Sub PmsLoadAfterStationDialog()
        StartBehindLicence()
        Assert.Equal("Press line", oCDAta.oLine.collStations(1).sName)
        Assert.True(oCDAta.oLine.collStations(1).oHeight.MatchesExact(enumStationHeight.SH_HIGH))
    End Sub

    <Fact>
    Public Sub PmsStationDialogChangesAreSavedAndLoadedAgain()
        Dim sDb As String = PmsDb()
        Run("PmsStationDialog", Nothing, sDb)
        Run("PmsLoadAfterStationDialog", Nothing, sDb)
    End Sub

    ' Balancing > Product variants > Properties: dlgNewChangeActivePV, the takt time of PV1 from 1 to 1.5 min, then
    ' Project > Save
    Private Shared Sub PmsProductVariantProperties()
        StartBehindLicence()
        OnDialog("dlgNewChangeActivePV", Sub(oDlg)
                                              oDlg.Controls.Find("_texttaktTime", True)(0).Text = "1.5"
                                              CType(oDlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                          End Sub)
        oCApp.frmmain.mnuProcessGraphData.PerformClick()
        Assert.Equal(1.5, oCDAta.colProductVariant(1).dDefaultCylceTime)
        SaveFromMenu()
    End Sub

    ' The next start: PV1's takt time
    Private Shared Sub PmsLoadAfterProductVariantProperties()
        StartBehindLicence()
        Assert.Equal(1.5, oCDAta.colProductVariant(1).dDefaultCylceTime)
    End Sub

    <Fact>
    Public Sub PmsProductVariantTaktTimeIsSavedAndLoadedAgain()
        Dim sDb As String = PmsDb()
        Run("PmsProductVariantProperties", Nothing, sDb)
        ' station 1 with its parallel station: twice the takt time, in seconds
        Assert.Equal("180", XElement.Load(sDb).Elements("object").Single(Function(o) o.@id = "$id$(42)").Elements("attribute").Single(Function(a) a.@name = "cycletime").Value)
        Run("PmsLoadAfterProductVariantProperties", Nothing, sDb)
    End Sub

    ' P3 moved onto W2's workplace in station 2, then Project > Save
    Private Shared Sub PmsMoveAndSave()
        StartBehindLicence()
        Dim oAction As New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCDAta.colProductVariant(1).GetProcessFromRealOID("$id$(0-72#0, 5)"), oCDAta.oLine.collStations(2).collWorkPlace(1), -1)
        oCViewController.Modify(oAction)
        SaveFromMenu()
    End Sub

    ' The next start: P3 on W2
    Private Shared Sub PmsLoadAfterMove()
        StartBehindLicence()
        Assert.Equal({"Station 2", "Worker W2 P3"}, PmsLine().Skip(6))
    End Sub

    <Fact>
    Public Sub PmsMovedProcessIsSavedAndLoadedAgain()
        Dim sDb As String = PmsDb()
        Run("PmsMoveAndSave", Nothing, sDb)
        ' one relation to the station and one to the worker, with the same pair id
        Dim colPairs = XElement.Load(sDb).Elements("object").Where(Function(o) o.Elements("attribute").Any(Function(a) a.Value = "proc_runningon_plant") And o.Elements("attribute").Any(Function(a) a.@name = "relationobject1" And a.Value = "$id$(0-72#0, 5)")).Select(Function(o) o.Elements("attribute").Single(Function(a) a.@name = "relationobject2").Value & " " & o.Elements("attribute").Single(Function(a) a.@name = "internalbalancingdata").Value.Split("|"c)(4)).ToList()
        Assert.Equal({"$id$(43)", "$id$(52)"}, colPairs.Select(Function(s) s.Split(" "c)(0)).OrderBy(Function(s) s))
        Assert.Single(colPairs.Select(Function(s) s.Split(" "c)(1)).Distinct())
        Run("PmsLoadAfterMove", Nothing, sDb)
    End Sub

End Class
