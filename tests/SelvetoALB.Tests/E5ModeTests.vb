Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB

''' <summary>
''' E5 mode on the PLM stand-in's sample database (stubs/ERGOPLANDOIMPLLib/data/e5sample.xml). The licence check of
''' InitApp stays in force, so each job starts right behind it: a child process (ProgramRun) with the E5 command line
''' runs what InitApp runs after a successful checkout, then the job, here in the child.
''' </summary>
Public Class E5ModeTests

    Private Const CommandLine As String = "/id:{0} /username:admin /userpwd:admin"

    ' Runs the job in a child process on a copy of the sample database, changed first by oEdit (or on the database
    ' file sDb), started on the balancing sId; its output lines
    Private Shared Function Run(ByVal sJob As String, Optional ByVal oEdit As Action(Of XElement) = Nothing, Optional ByRef sDb As String = Nothing, Optional ByVal sAnswer As String = "", Optional ByVal sId As String = "$id$(20)") As List(Of String)
        Dim sHome As String = Path.Combine(Path.GetTempPath(), "albe5_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sHome)
        Dim sExe As String = Assembly.GetExecutingAssembly().Location
        If sDb Is Nothing Then
            sDb = Path.Combine(sHome, "e5sample.xml")
            Dim oDb As XElement = XElement.Load(Path.Combine(Path.GetDirectoryName(sExe), "e5sample.xml"))
            If oEdit IsNot Nothing Then oEdit(oDb)
            oDb.Save(sDb)
        End If

        Dim oStart As New ProcessStartInfo("mono", "--debug """ & sExe & """ " & String.Format(CommandLine, sId))
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        ' in the repository root, where the README starts the program: the sample's picture folder is named from there
        oStart.WorkingDirectory = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(sExe), "..", "..", "..", "..", ".."))
        oStart.EnvironmentVariables("HOME") = sHome
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oStart.EnvironmentVariables("PLM_STUB_DB") = sDb
        oStart.EnvironmentVariables("temp") = sHome
        oStart.EnvironmentVariables("PROGRAMRUN_E5JOB") = sJob
        oStart.EnvironmentVariables("PROGRAMRUN_ANSWER") = sAnswer
        Dim colLines As New List(Of String)
        Using oProcess As Process = Process.Start(oStart)
            ReadToEnd(oProcess, colLines)
        End Using
        Assert.True(colLines.Contains("JOB PASSED"), String.Join(vbLf, colLines))
        Return colLines
    End Function

    ''' <summary>In the child: the start behind the licence, then the job (a Shared Sub of this class).</summary>
    Friend Shared Sub RunJob(ByVal sJob As String)
        Try
            GetType(E5ModeTests).GetMethod(sJob, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
            Console.WriteLine("JOB PASSED")
            Console.Out.Flush()
            Environment.Exit(0)
        Catch ex As Exception
            Console.WriteLine("JOB FAILED " & If(ex.InnerException, ex).ToString())
            Console.Out.Flush()
            Environment.Exit(1)
        End Try
    End Sub

    Private Shared Function CallAppMethod(ByVal sName As String) As Object
        Return GetType(C_App).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCApp, Nothing)
    End Function

    ' The E5 client's loader
    Private Shared Function E5Loader() As CE5_Load
        Return CType(GetType(CE5_Client).GetField("m_oLoad", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oCDataMan.oCE5_Client), CE5_Load)
    End Function

    ' C_App.InitApp: the steps before the licence checkout, then those after a successful one; oBeforeLoad runs once
    ' the client has its features, before the balancing is loaded
    Private Shared Sub StartBehindLicence(Optional ByVal oBeforeLoad As Action = Nothing)
        CallAppMethod("InitLanguage")
        CallAppMethod("InitGlobalVars")
        CallAppMethod("AnalyseCmdParameter")
        oCApp.frmmain.Show()
        oCApp.frmmain.WindowState = FormWindowState.Maximized
        oCDataMan.Init(enumBDSSource.BDS_E5Client)
        If oBeforeLoad IsNot Nothing Then oBeforeLoad()
        oCV_ProcGraph.Init(oGlobalSettings.lNodeHeightProcessGraph, oGlobalSettings.lNodeWidthProcessGraph, oGlobalSettings.bShowAVONummer, oGlobalSettings.bShowAVOName)
        Assert.True(oCDataMan.oCE5_Client.LoadProjectData(True))
        Assert.True(CBool(CallAppMethod("InitWorkplaceConfiguration")))
        Assert.True(oCDataMan.ProjectLoad())
        oCDataMan.DetectCreateResType()
        oCViewController.ResetSubmitList()
        If oCDAta.oLine.collStations.Count = 0 Or oCDAta.IsNewBalancing() Then Assert.True(CBool(CallAppMethod("InitNewBalancing")))
        CallAppMethod("ShowMDIChildWindows")
        oCViewController.ResetSubmitList()
        oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_WITH_MATERIAL_AREA)
    End Sub

    ' The database's line in the Balancing 2D view, P1 on its workplace; the others in the unbalanced process list
    Private Shared Sub Load()
        StartBehindLicence()
        Assert.Equal({"1    Station 1", "1/1", "1/1", "Workplace 1.1 - 0.700 min - 1 WP", "info", "Workplace 1.2", "info", "2    Station 2", "1/1", "1/1", "Workplace 2.1", "info", "Workplace 2.2", "info", "P1", "SF-100", "Shelf S1"}, ViewTexts())
        Dim colUnbalanced As List(Of String) = XmlModeTests.Texts(oCV_ProcList.oForm.lvProcesses)
        Assert.Equal(3, oCV_ProcList.oForm.lvProcesses.Items.Count)
        Assert.Contains("Mount doors", colUnbalanced)
        Assert.DoesNotContain("Weld side frame", colUnbalanced)
        ' the Workplace view of workplace 1 of station 1 lists P1
        Assert.True(oCV_WPList.Show("", "", "", "", ""))
        oCV_WPList.SetWorkplace(oCDAta.oLine.GetWorkplaceFromRealOID("$id$(46)"), -1, enumView.V_NOTHING)
        Assert.Contains("Weld side frame", XmlModeTests.Texts(oCV_WPList.oForm.lvWPList))
    End Sub

    <Fact>
    Public Sub LoadShowsTheLineTheProcessesAndTheAssignment()
        Run("Load")
    End Sub

    ' The process attributes as a stored balancing configuration gives them that makes Time searchable without naming
    ' an attribute (so the standard one, "time") and Work height searchable: a process loaded holds both, with their values
    Private Shared Sub SearchableProcessAttributes()
        StartBehindLicence()
        Dim collConfig As C_AttributeConfigColl = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS)
        collConfig.Item("time").SetData("time", "", "Time", False, False, 3, enumPageMode.PG_USERDEFINED, 0.016667, enumDataType.TYPE_FLOAT, True, enumAlignment.AL_LEFT, 0)
        collConfig.Item("workheight").SetData("workheight", "workheight", "Work height", False, False, 3, enumPageMode.PG_USERDEFINED, 0, enumDataType.TYPE_FLOAT, True, enumAlignment.AL_LEFT, 0)
        Dim oProcess As New CD_Process
        Assert.True(E5Loader().CreateProcessGetAttributes(oProcess, oCDataMan.oCE5_Client.oQueryMachine.GetObjectById("$id$(0-70#0, 5)"), enumProcessType.PT_PROCESS_TYPE))
        Assert.Equal({"Time 0.700", "Work height 0.000"}, oProcess.collProcessAttributes.Cast(Of CD_ProcessUserAttribute)().Select(Function(a) a.sUiName & " " & a.sValue))
    End Sub

    <Fact>
    Public Sub LoadKeepsTheValuesOfSearchableProcessAttributes()
        Run("SearchableProcessAttributes")
    End Sub

    ' An object attribute read as an object: P1's plan type, Operation
    Private Shared Sub ObjectAttribute()
        StartBehindLicence()
        Dim oType As ERGOPLANDOIMPLLib.DOProjectRoot = GetAttrib(oCDataMan.oCE5_Client.oQueryMachine.GetObjectById("$id$(0-70#0, 5)"), "ergoplantype", Nothing, enumDataType.TYPE_OBJECT)
        Assert.Equal("Operation", oType.GetAttribute("name"))
    End Sub

    <Fact>
    Public Sub ObjectAttributeIsReadAsTheObject()
        Run("ObjectAttribute")
    End Sub

    ' A user-defined process attribute shown in the dialogs, P1's value "Spot welder": the Workplace view of workplace 1
    ' of station 1 shows it in the attribute's column
    Private Shared Sub WorkplaceViewAttribute()
        StartBehindLicence()
        Dim oAttr As C_AttributeConfig = oConfig.GetPTAttributes(enumConfiguration.PT_PROCESS).Add("attribute_udf1", "attribute_udf1", "", "Tool", True, True)
        oCDAta.colProductVariant(1).GetProcessFromRealOID("$id$(0-70#0, 5)").collProcessAttributes.Add(oAttr, "Spot welder")
        Assert.True(oCV_WPList.Show("", "", "", "", ""))
        oCV_WPList.SetWorkplace(oCDAta.oLine.GetWorkplaceFromRealOID("$id$(46)"), -1, enumView.V_NOTHING)
        Dim oList As ListView = oCV_WPList.oForm.lvWPList
        Dim iColumn As Integer = oList.Columns.Cast(Of ColumnHeader)().Single(Function(c) c.Text = "Tool").Index
        Assert.Equal("Spot welder", oList.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(3).Text = "Weld side frame").SubItems(iColumn).Text)
    End Sub

    <Fact>
    Public Sub WorkplaceViewShowsAUserDefinedAttributeOfAProcess()
        Run("WorkplaceViewAttribute")
    End Sub

    ' Another client links P3 by an active begin-begin link to P5 of the work plan PV2, which is not in the balancing;
    ' Project > Reload processes passes over that link and keeps the link from P2 to P3
    Private Shared Sub ReloadBeginBeginLinkToAnotherWorkPlan()
        StartBehindLicence()
        Dim sDb As String = Environment.GetEnvironmentVariable("PLM_STUB_DB")
        Dim oDb As XElement = XElement.Load(sDb)
        oDb.Elements("object").Single(Function(o) o.@id = "$id$(0-72#0, 5)").Add(<list name="process_mustprecede_process"><child id="$id$(93)"/></list>)
        oDb.Add(<object id="$id$(93)" table="relationship">
                    <attribute name="relationname" type="string">process_mustprecede_process</attribute>
                    <attribute name="relationobject1" type="object">$id$(0-72#0, 5)</attribute>
                    <attribute name="relationobject2" type="object">$id$(0-74#0, 5)</attribute>
                    <attribute name="isactive" type="bool">1</attribute>
                    <attribute name="connectionpointsource" type="int">1</attribute>
                    <attribute name="connectionpointtarget" type="int">1</attribute>
                </object>)
        oDb.Save(sDb)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgLoadedProcessses = Application.OpenForms.OfType(Of dlgLoadedProcessses)().FirstOrDefault()
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    oDlg.cmdOk.PerformClick()
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_UPDATE_FROM_E5)
        oCViewController.Modify(oAction)
        oTimer.Stop()
        Assert.Equal(1, oCDAta.colProductVariant(1).GetProcessFromRealOID("$id$(0-72#0, 5)").collProcessRelations.Count)
        Assert.DoesNotContain(colMessages, Function(m) m.Contains("have not been reloaded"))
    End Sub

    <Fact>
    Public Sub ReloadPassesOverABeginBeginLinkToAProcessOutsideTheWorkPlan()
        Run("ReloadBeginBeginLinkToAnotherWorkPlan")
    End Sub

    ' Another client holds the balancing (the manufacturing concept) locked: the load stops with the lock message
    Private Shared Sub LockedLoad()
        Assert.ThrowsAny(Of Exception)(Sub() StartBehindLicence())
        Assert.StartsWith("The object 'Balancing Line 1' was already locked by another user." & vbCrLf & "User: planner2", colMessages(0))
    End Sub

    <Fact>
    Public Sub LoadOfALockedBalancingIsRefused()
        Run("LockedLoad", Sub(oDb) oDb.Add(<lock object="$id$(20)" user="planner2" computer="PC2" date="2026-12-01 08:00:00" mode="2"/>), Nothing, "Abort")
    End Sub

    ' Another client holds the work plan of the balancing (its process plan) locked: the load stops with the lock
    ' message
    Private Shared Sub LockedPlanLoad()
        Assert.ThrowsAny(Of Exception)(Sub() StartBehindLicence())
        Assert.StartsWith("The object 'Work plan PV1' was already locked by another user." & vbCrLf & "User: planner2", colMessages(0))
    End Sub

    <Fact>
    Public Sub LoadOfALockedWorkPlanIsRefused()
        Run("LockedPlanLoad", Sub(oDb) oDb.Add(<lock object="$id$(31)" user="planner2" computer="PC2" date="2026-12-01 08:00:00" mode="2"/>), Nothing, "Abort")
    End Sub

    ' Another client holds P2 locked: the load stops with the lock message, the last message shown
    Private Shared Sub LockedProcessLoad()
        Assert.ThrowsAny(Of Exception)(Sub() StartBehindLicence())
        Assert.StartsWith("The object 'Fit roof' was already locked by another user." & vbCrLf & "User: planner2", colMessages.Last())
    End Sub

    <Fact>
    Public Sub LoadOfALockedProcessIsRefused()
        Run("LockedProcessLoad", Sub(oDb) oDb.Add(<lock object="$id$(0-71#0, 5)" user="planner2" computer="PC2" date="2026-12-01 08:00:00" mode="2"/>), Nothing, "Abort")
    End Sub

    ' The start, each dlgMsgBox on the way answered with its first button: the texts of those messages
    Private Shared Function StartMessages() As List(Of String)
        Dim colTexts As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgMsgBox = Application.OpenForms.OfType(Of dlgMsgBox)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg Is Nothing Then Return
                                    colTexts.Add(oDlg.MsgLabel.Text)
                                    oDlg._ButtonField_0.PerformClick()
                                End Sub
        oTimer.Start()
        StartBehindLicence()
        oTimer.Stop()
        Return colTexts
    End Function

    ' P2's part RF-200 with the plan type of a parts bin, the bin BR-300 of P1's second part with that of a part, and a
    ' tool SW-1 of P1 with that of a machine: the start passes over each with a message that names it
    Private Shared Sub ObjectsOfAnotherPlanType()
        Dim colTexts As List(Of String) = StartMessages()
        Assert.Contains(colTexts, Function(t) t.StartsWith("The part '<RF-200> - <Roof>' could not be loaded"))
        Assert.Contains(colTexts, Function(t) t.StartsWith("The parts bin '<BR-300> - <Bin BR-300>' could not be loaded"))
        Assert.Contains(colTexts, Function(t) t.StartsWith("Tool '<SW-1> - <Spot welder>' could not be loaded"))
    End Sub

    <Fact>
    Public Sub ObjectsOfAnotherPlanTypeAreNamedInTheirMessages()
        Run("ObjectsOfAnotherPlanType", Sub(oDb)
                                            For Each oPair In {({"$id$(160)", "$id$(13)"}), ({"$id$(193)", "$id$(16)"})}
                                                oDb.Elements("object").Single(Function(o) o.@id = oPair(0)).Elements("attribute").Single(Function(a) a.@name = "ergoplantype").Value = oPair(1)
                                            Next
                                            oDb.Elements("object").Single(Function(o) o.@id = "$id$(0-70#0, 5)").Add(<list name="proc_uses_plant"><child id="$id$(198)"/></list>)
                                            oDb.Add(<object id="$id$(198)" table="relationship">
                                                        <attribute name="relationname" type="string">proc_uses_plant</attribute>
                                                        <attribute name="relationobject1" type="object">$id$(0-70#0, 5)</attribute>
                                                        <attribute name="relationobject2" type="object">$id$(199)</attribute>
                                                    </object>,
                                                    <object id="$id$(199)" table="ergocompplantstation">
                                                        <attribute name="name" type="string">Spot welder</attribute>
                                                        <attribute name="nameshort" type="string">SW-1</attribute>
                                                        <attribute name="ergoplantype" type="object">$id$(6)</attribute>
                                                    </object>)
                                        End Sub)
    End Sub

    ' A work plan without identifier: InitApp reports the problem in dlgProblemReport; shown, its text and its buttons
    ' lie inside the form with the details collapsed, and Details shows them
    Private Shared Sub EmptyIdentifier()
        Dim oProblem As ProblemException = Assert.ThrowsAny(Of ProblemException)(Sub() StartBehindLicence())
        Dim colSeen As New List(Of Boolean)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgProblemReport = Application.OpenForms.OfType(Of dlgProblemReport)().FirstOrDefault()
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    Dim Inside = Function(sName As String) oDlg.Controls.Find(sName, True)(0).Visible And oDlg.RectangleToClient(oDlg.Controls.Find(sName, True)(0).RectangleToScreen(oDlg.Controls.Find(sName, True)(0).ClientRectangle)).Bottom <= oDlg.ClientSize.Height
                                    colSeen.AddRange({Inside("lblMessage"), Inside("ButtonsFlowPanel"), Not Inside("txtDetails")})
                                    CType(oDlg.Controls.Find("btnDetails", True)(0), Button).PerformClick()
                                    colSeen.AddRange({Inside("txtDetails"), Inside("ButtonsFlowPanel")})
                                    CType(oDlg.Controls.Find("btnOk", True)(0), Button).PerformClick()
                                End Sub
        oTimer.Start()
        gReportProblem(oProblem)
        Assert.Equal({True, True, True, True, True}, colSeen)
    End Sub

    <Fact>
    Public Sub WorkPlanWithoutIdentifierShowsTheProblemReport()
        Run("EmptyIdentifier", Sub(oDb) oDb.Elements("object").Single(Function(o) o.@id = "$id$(31)").Elements("attribute").Single(Function(a) a.@name = "nameshort").Value = "")
    End Sub

    ' Project > Reload processes after another client changed the time of P3 in the database file (20 s to 50 s):
    ' dlgLoadedProcessses lists P3 as updated, and the process list shows the new time
    Private Shared Sub ReloadChangedTime()
        StartBehindLicence()
        Dim sDb As String = Environment.GetEnvironmentVariable("PLM_STUB_DB")
        Dim oDb As XElement = XElement.Load(sDb)
        oDb.Elements("object").Single(Function(o) o.@id = "$id$(0-72#0, 5)").Elements("attribute").Single(Function(a) a.@name = "time").Value = "50"
        oDb.Save(sDb)
        Dim colListed As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgLoadedProcessses = Application.OpenForms.OfType(Of dlgLoadedProcessses)().FirstOrDefault()
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    colListed.AddRange(XmlModeTests.Texts(CType(oDlg.Controls.Find("lvNewProc", True)(0), ListView)))
                                    oDlg.cmdOk.PerformClick()
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_UPDATE_FROM_E5)
        oCViewController.Modify(oAction)
        Assert.Contains("updated", colListed)
        Assert.Contains("Seal roof", colListed)
        Assert.Contains("0.833", XmlModeTests.Texts(oCV_ProcList.oForm.lvProcesses))
    End Sub

    <Fact>
    Public Sub ReloadTakesTheChangedProcessTime()
        Run("ReloadChangedTime")
    End Sub

    ' Balancing > Product variants > Add: the project's second work plan, chosen in dlgLoadProductVariant, joins
    ' the balancing with its processes; P1's bin SF-100 stays in the 2D view where it was
    Private Shared Sub AddVariant()
        StartBehindLicence()
        Dim rBin = NodeRect("SF-100")
        Dim colOffered As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    ' then the product variant properties: OK
                                    Dim oProps As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "dlgChangeActivePV")
                                    If oProps IsNot Nothing Then
                                        oTimer.Stop()
                                        CType(oProps.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                    End If
                                    Dim oDlg As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "dlgLoadProductVariant" And f.Visible)
                                    If oDlg Is Nothing Or colOffered.Count > 0 Then Return
                                    Dim lvNew As ListView = CType(oDlg.Controls.Find("lvListViewNewPV", True)(0), ListView)
                                    colOffered.AddRange(XmlModeTests.Texts(lvNew))
                                    lvNew.Items(0).Selected = True
                                    lvNew.Items(0).Focused = True
                                    ' after this tick: the properties dialog it opens needs the timer
                                    oDlg.BeginInvoke(New MethodInvoker(AddressOf CType(oDlg.Controls.Find("_btnOK_0", True)(0), Button).PerformClick))
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_ADDPROCESSGRAPH)
        oCViewController.Modify(oAction)
        Assert.Equal({"Work plan PV2"}, colOffered)
        Assert.Equal(2, oCDAta.colProductVariant.Count)
        Assert.Equal(2, oCDAta.colProductVariant(2).collProcessGraph.Count)
        Assert.Equal(rBin, NodeRect("SF-100"))
    End Sub

    <Fact>
    Public Sub AddedProductVariantBringsItsProcesses()
        Run("AddVariant")
    End Sub

    ' Tools > Excel Evaluation > Station Assignment with the added variant: on the sheet "All together", P1's variant
    ' weight (PV %) and its share of the workplace (%) are percentages
    Private Shared Sub StationAssignmentOfTwoVariants()
        AddVariant()
        pShowStationAllocation()
        Using oStream As New FileStream(Directory.GetFiles(Environment.GetEnvironmentVariable("temp"), "Station Assignment_*.xls").Single(), FileMode.Open)
            Dim oRow = New NPOI.HSSF.UserModel.HSSFWorkbook(oStream).GetSheet("All together").GetRow(2)
            Assert.Equal("Weld side frame", oRow.GetCell(7).StringCellValue)
            Assert.Equal({"0.00%", "0.00%"}, {oRow.GetCell(10).CellStyle.GetDataFormatString(), oRow.GetCell(12).CellStyle.GetDataFormatString()})
        End Using
    End Sub

    <Fact>
    Public Sub StationAssignmentOfTwoVariantsShowsWeightAndShareAsPercent()
        Run("StationAssignmentOfTwoVariants")
    End Sub

    ' A new balancing (a line without stations and balancing version): Yes to automatic balancing, then the new
    ' balancing's dialogs (workplaces, body direction, Base Data, the balancing parameters) each closed by its OK or
    ' Run; the balancing ends with every process on a new station
    Private Shared Sub NewBalancing()
        Dim colDialogs As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    For Each oDlg As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible And f.Name.StartsWith("dlg")).ToList()
                                        Dim oOk As Control = oDlg.Controls.Find("OKButton", True).Concat(oDlg.Controls.Find("cmdStarten", True)).Concat(oDlg.Controls.Find("cmdOk", True)).FirstOrDefault()
                                        If oOk Is Nothing Then Continue For
                                        colDialogs.Add(oDlg.Text)
                                        ' the new line has no takt time yet: the user enters one
                                        If TypeOf oDlg Is dlgProjectSettings Then CType(oDlg, dlgProjectSettings).nudCycleTime.Value = 1
                                        CType(oOk, Button).PerformClick()
                                        Return
                                    Next
                                End Sub
        oTimer.Start()
        StartBehindLicence()
        Assert.Equal({"Define number of workplaces", "Body Alignment", "Parameter for Automatic Balancing", "Parameter for Automatic Balancing"}, colDialogs)
        Assert.Equal(0, oCV_ProcList.oForm.lvProcesses.Items.Count)
        Assert.Contains("P4", ViewTexts())
    End Sub

    <Fact>
    Public Sub NewBalancingRunsToItsEnd()
        Run("NewBalancing", Sub(oDb)
                                 Dim oLine As XElement = oDb.Elements("object").Single(Function(o) o.@id = "$id$(11)")
                                 oLine.Elements("attribute").Single(Function(a) a.@name = "viale_version").Remove()
                                 oLine.Elements("list").Remove()
                             End Sub)
    End Sub

    Private Const P2 As String = "$id$(0-71#0, 5)"
    Private Const WorkplaceS2W1 As String = "$id$(48)"

    ' Drag P2 onto workplace 1 of station 2
    Private Shared Sub MoveP2()
        Dim oAction As New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCDAta.colProductVariant(1).GetProcessFromRealOID(P2), oCDAta.oLine.GetWorkplaceFromRealOID(WorkplaceS2W1), -1)
        oCViewController.Modify(oAction)
    End Sub

    ' Drag P2 onto workplace 1 of station 2, then Project > Save
    Private Shared Sub MoveAndSave()
        StartBehindLicence()
        MoveP2()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
        Assert.False(oCDAta.IsDirty)
    End Sub

    ' The next start shows P2 in station 2
    Private Shared Sub LoadAfterSave()
        StartBehindLicence()
        Assert.Contains("P2", ViewTexts())
        Assert.Equal(2, oCV_ProcList.oForm.lvProcesses.Items.Count)
    End Sub

    <Fact>
    Public Sub MovedProcessIsSavedAndLoadedAgain()
        Dim sDb As String = Nothing
        Run("MoveAndSave", Nothing, sDb)
        Dim oRelation As XElement = XElement.Load(sDb).Elements("object").Single(Function(o) o.Elements("attribute").Any(Function(a) a.Value = "proc_runningon_plant") And o.Elements("attribute").Any(Function(a) a.Value = P2))
        Assert.Contains(oRelation.Elements("attribute"), Function(a) CStr(a.@name) = "relationobjecttarget" And a.Value = WorkplaceS2W1)
        Run("LoadAfterSave", Nothing, sDb)
    End Sub

    ' A balancing with a calculation period of 90 s: Edit > Undo of a move keeps it in the status bar
    Private Shared Sub UndoKeepsCalculationPeriod()
        StartBehindLicence()
        oGlobalSettings.bUndo = True
        MoveP2()
        oCApp.frmmain.mnuB_Undo.PerformClick()
        Assert.Equal("1.500", oCV_Balancing.oForm.lblCalcPeriod.Text)
    End Sub

    <Fact>
    Public Sub UndoKeepsTheCalculationPeriod()
        Run("UndoKeepsCalculationPeriod", Sub(oDb) oDb.Elements("object").Single(Function(o) o.@id = "$id$(20)").Add(<attribute name="calculationperiod_alb" type="int">90</attribute>))
    End Sub

    ' View > Precedence Graph, a click on P2: P2 is selected in the graph and in the process list
    Private Shared Sub ClickGraphNode()
        StartBehindLicence()
        oCApp.frmmain.mnuAnsVRG.PerformClick()
        oCV_ProcList.oForm.SetProcessPoolmode(enumProcessPoolMode.PPM_ALL)
        Dim oFlow As Lassalle.Flow.AddFlow = oCV_ProcGraph.oForm.AddFlowVRG
        Dim oNode As Lassalle.Flow.Node = oFlow.Nodes.Cast(Of Lassalle.Flow.Node)().First(Function(n) CStr(n.Tag) = oCDAta.colProductVariant(1).GetProcessFromRealOID(P2).sOID)
        Dim x As Single = (oNode.Location.X + oNode.Size.Width / 2) * oFlow.Zoom.X - oFlow.ScrollPosition.X
        Dim y As Single = (oNode.Location.Y + oNode.Size.Height / 2) * oFlow.Zoom.Y - oFlow.ScrollPosition.Y
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFlow, {New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0)})
        Assert.Same(oNode, oFlow.SelectedItem)
        Assert.Equal(CStr(oNode.Tag), Assert.Single(oCV_ProcList.oForm.lvProcesses.SelectedItems.Cast(Of ListViewItem)).Text)
    End Sub

    <Fact>
    Public Sub ClickOnAGraphNodeSelectsItInTheViews()
        Run("ClickGraphNode")
    End Sub

    ' Workplace pop-up > Show Walkways, Start: the body pictures lie in the folder of the session data entry bitmaps
    Private Shared Sub WalkwayStart()
        StartBehindLicence()
        oCV_Walkway2D.SetWorkplace(oCDAta.oLine.GetWorkplaceFromRealOID("$id$(46)"), -1)
        oCV_Walkway2D.Show()
        oCV_Walkway2D.oForm.cmdStart.PerformClick()
        Assert.DoesNotContain(colMessages, Function(m) m.Contains("to show the body"))
    End Sub

    <Fact>
    Public Sub WalkwayStartFindsTheBodyPictures()
        Run("WalkwayStart")
    End Sub

    ' Project > Save right after the start: nothing has changed, before or after
    Private Shared Sub SaveUnchanged()
        StartBehindLicence()
        Assert.False(oCDAta.IsDirty)
        oCApp.frmmain.mnuProjekt_speichern.PerformClick()
        Assert.False(oCDAta.IsDirty)
    End Sub

    <Fact>
    Public Sub SaveRightAfterTheLoadLeavesTheDataAsItWas()
        Dim sDb As String = Nothing
        Run("SaveUnchanged", Nothing, sDb)
        Dim oSaved As XElement = XElement.Load(sDb)
        For Each oAttribute As XElement In XElement.Load(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "e5sample.xml")).Elements("object").Elements("attribute")
            Assert.Equal(oAttribute.ToString(), oSaved.Elements("object").Single(Function(o) o.@id = oAttribute.Parent.@id).Elements("attribute").Single(Function(a) a.@name = oAttribute.@name).ToString())
        Next
    End Sub

    ' Project > Save As: dlgProjectOpen lists the plant's line; a new name and OK save the balancing as a new one
    Private Shared Sub SaveAs()
        SaveAsLine2(False)
    End Sub

    ' Project > Save As with "Create Copy of Process Graph"
    Private Shared Sub SaveAsWithCopy()
        SaveAsLine2(True)
    End Sub

    Private Shared Sub SaveAsLine2(ByVal bCopyProcessGraph As Boolean)
        StartBehindLicence()
        Dim colLines As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        ' the dialog's Load lists the lines behind a progress display, whose DoEvents ticks the timer: OK waits for the list
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgProjectOpen = Application.OpenForms.OfType(Of dlgProjectOpen)().FirstOrDefault(Function(f) f.Visible And f.lvListView.Items.Count > 0)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    colLines.AddRange(XmlModeTests.Texts(oDlg.lvListView))
                                    oDlg.txtName.Text = "Line 2"
                                    oDlg.chkCopyProcessgraph.Checked = bCopyProcessGraph
                                    oDlg.cmdClose.PerformClick()
                                End Sub
        oTimer.Start()
        oCApp.frmmain.mnuProjekt_speichern_unter.PerformClick()
        Assert.Contains("Line 1", colLines)
        Assert.False(oCDAta.IsDirty)
        ' unlocking what is no longer locked is the server's "not locked", which the program passes over
        Assert.DoesNotContain(colMessages, Function(m) m.Contains("UnlockObject"))
        Console.WriteLine("SAVED AS " & oCDataMan.oCE5_Client.sManuConceptOID)
    End Sub

    ' The start on the new balancing shows the line under its new name, with P1 on its workplace
    Private Shared Sub LoadSavedAs()
        StartBehindLicence()
        Assert.Equal("Line 2", oCDAta.oLine.sName)
        Assert.Equal(4, oCDAta.oLine.collStations.Cast(Of CD_Station)().Sum(Function(s) s.collWorkPlace.Count))
        Assert.Contains("P1", ViewTexts())
        Assert.Equal(3, oCV_ProcList.oForm.lvProcesses.Items.Count)
    End Sub

    <Fact>
    Public Sub SavedAsBalancingIsLoaded()
        Dim sDb As String = Nothing
        Dim sId As String = Run("SaveAs", Nothing, sDb).Single(Function(l) l.StartsWith("SAVED AS ")).Substring(9)
        Assert.NotEqual("$id$(20)", sId)
        Run("LoadSavedAs", Nothing, sDb, "", sId)
    End Sub

    ' The start on the new balancing of a Save As with a copy of the process graph: the copied work plan with P1 on its
    ' workplace, its processes copies in their places of the precedence graph
    Private Shared Sub LoadSavedAsCopy()
        LoadSavedAs()
        Assert.Equal("Copy of Work plan PV1", oCDAta.colProductVariant(1).sName)
        Dim colProcesses As List(Of CD_Process) = oCDAta.colProductVariant(1).collProcessGraph.Cast(Of CD_Process)().ToList()
        Assert.DoesNotContain(colProcesses, Function(p) p.sOIDReal = P2)
        Assert.Equal(4, colProcesses.Select(Function(p) p.pProcessGraphPosition.X & "/" & p.pProcessGraphPosition.Y).Distinct().Count())
    End Sub

    <Fact>
    Public Sub SaveAsWithACopyOfTheProcessGraphLoadsTheCopyAndLeavesTheOriginal()
        Dim sDb As String = Nothing
        Dim sId As String = Run("SaveAsWithCopy", Nothing, sDb).Single(Function(l) l.StartsWith("SAVED AS ")).Substring(9)
        Run("LoadSavedAsCopy", Nothing, sDb, "", sId)
        Run("Load", Nothing, sDb)
    End Sub

    ' The start on the original balancing after its Save As: it keeps the material relations of its unbalanced processes
    ' (no parts bin counts as new, a question of dlgMsgBox) and counts as unchanged
    Private Shared Sub LoadOriginal()
        Assert.Empty(StartMessages())
        Assert.False(oCDAta.IsDirty)
    End Sub

    <Fact>
    Public Sub SaveAsLeavesTheOriginal()
        Dim sDb As String = Nothing
        Run("SaveAs", Nothing, sDb)
        Run("LoadOriginal", Nothing, sDb)
    End Sub

End Class
