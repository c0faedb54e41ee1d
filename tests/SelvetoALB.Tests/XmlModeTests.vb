Imports System.IO
Imports System.Reflection
Imports Xunit
Imports Selveto.ALB
Imports V6_XMLTypeModel_xp3

''' <summary>
''' The XML data source, driven as the program drives it: C_App.InitApp's load steps, then the
''' menu commands through CV_ViewController.Modify, all on the module state of modMain.
''' </summary>
Public Class XmlModeTests

    ' A line of two stations with two workplaces each, three processes, P1 before P2 before P3.
    Private Shared Function WriteProject() As String
        ' The project is built in memory as the typed model, with all three sections created first
        ' because the loops below add to their collections.
        Dim oProject As New Project
        oProject.resourceSection = New ResourceSection
        oProject.processSection = New ProcessSection
        oProject.relationSection = New RelationSection
        Dim oLine As New Line With {.ID = "L1", .Name = "Line 1"}
        ' Workplace IDs follow the pattern S, station, W, workplace: s = 2 and w = 1 give S2W1,
        ' the ID the save test expects back in the written change file.
        For s As Integer = 1 To 2
            Dim oStation As New Station With {.ID = "S" & s, .Name = "Station " & s}
            For w As Integer = 1 To 2
                oStation.CollectionOfWorkplaces.Add(New Workplace With {.ID = "S" & s & "W" & w, .Name = "Workplace " & w})
            Next
            oLine.CollectionOfStations.Add(oStation)
        Next
        oProject.resourceSection.CollectionOfLines.Add(oLine)
        For p As Integer = 1 To 3
            ' Time is stored as a string: p * 10 gives "10", "20" and "30" for P1 to P3, so a text
            ' replace of <Time>20</Time> in a test changes P2 only.
            oProject.processSection.CollectionOfProcesses.Add(New Process With {.ID = "P" & p, .Name = "Process " & p, .Time = CStr(p * 10)})
        Next
        ' The two precedence relations are the ones the start test counts:
        ' oCDAta.colProcessRelations holds 2 after a load.
        oProject.relationSection.CollectionOf_process_mustprecede_process.Add(New Process_mustprecede_process With {.IDPred = "P1", .IDSucc = "P2"})
        oProject.relationSection.CollectionOf_process_mustprecede_process.Add(New Process_mustprecede_process With {.IDPred = "P2", .IDSucc = "P3"})

        ' A new GUID-named directory per call keeps the tests' files apart; the save writes
        ' line01.xml next to line.xml in this directory.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "albtests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sFile As String = Path.Combine(sDir, "line.xml")
        Call New V6_XMLSerialization.V6_XMLSerializer().WriteType(Of Project)(oProject, sFile)
        Return sFile
    End Function

    ' The load steps of C_App.InitApp for the XML source.
    Private Shared Function Load() As String
        Dim sFile As String = WriteProject()
        ' The variable is set in this test process, so each Load points the XML source at the file
        ' just written rather than at an earlier test's file.
        Environment.SetEnvironmentVariable("Path_V5_ALB_XMLFILE", sFile)
        ' One load per run in the program: the module state a load fills starts anew
        oCDAta = New CD_Data
        oFeature = New C_Feature
        oActionStack = New C_ActStack
        ' Each load step is asserted true, so a failing step stops the test there instead of
        ' surfacing as a confusing assertion later.
        oCDataMan.Init(enumBDSSource.BDS_XMLFile)
        Assert.True(oCDataMan.oCE5_Client.LoadProjectData(True))
        ' InitWorkplaceConfiguration is a non-public instance method of C_App, so it is reached by
        ' reflection on oCApp, and its boxed result is unboxed with CBool.
        Dim mInit As MethodInfo = GetType(C_App).GetMethod("InitWorkplaceConfiguration", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.True(CBool(mInit.Invoke(oCApp, Nothing)))
        Assert.True(oCDataMan.ProjectLoad())
        Return sFile
    End Function

    Private Shared Function Workplace(ByVal iStation As Integer, ByVal iWorkplace As Integer) As CD_Workplace
        ' Both indexes are 1-based as the tests use them: Workplace(2, 1) is Station 2's first
        ' workplace, S2W1 in the file.
        Return oCDAta.oLine.collStations(iStation).collWorkPlace(iWorkplace)
    End Function

    Private Shared Function Process(ByVal sID As String) As CD_Process
        ' Processes are looked up by their file ID in the first product variant only.
        Return oCDAta.colProductVariant(1).GetProcessFromRealOID(sID)
    End Function

    ' Drag a process onto a workplace (frmBalancing2D.AddFlowALB_MouseUpEvent)
    Private Shared Sub MoveProcess(ByVal sID As String, ByVal oTarget As CD_Workplace)
        Dim oAction As New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, Process(sID), oTarget, -1)
        ' The move goes through oCViewController.Modify, the same path as the tests' other
        ' actions, rather than by setting oWorkplace directly.
        oCViewController.Modify(oAction)
    End Sub

    <Fact>
    Public Sub StartLoadsLineProcessesAndPrecedence()
        Load()
        Assert.Equal(2, oCDAta.oLine.collStations.Count)
        Assert.Equal(2, oCDAta.oLine.collStations(2).collWorkPlace.Count)
        Assert.Equal(3, oCDAta.colProductVariant(1).collProcessGraph.Count)
        Assert.Equal(2, oCDAta.colProcessRelations.Count)
        ' Straight after a load no process is balanced yet, so P1 has no workplace.
        Assert.Null(Process("P1").oWorkplace)
    End Sub

    <Fact>
    Public Sub DraggedProcessIsBalancedOntoTheWorkplace()
        Load()
        MoveProcess("P1", Workplace(1, 2))
        Assert.Same(Workplace(1, 2), Process("P1").oWorkplace)
    End Sub

    <Fact>
    Public Sub UndoGivesBackTheStateBeforeTheMove()
        Load()
        ' bUndo is set before the move, so the move is made with undo enabled and
        ' oActionStack.Undo has something to take back.
        oGlobalSettings.bUndo = True
        MoveProcess("P1", Workplace(1, 1))
        oActionStack.Undo()
        Assert.Null(Process("P1").oWorkplace)
    End Sub

    <Fact>
    Public Sub SaveWritesEachBalancedProcessWithItsWorkplace()
        Dim sFile As String = Load()
        MoveProcess("P1", Workplace(2, 1))
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)

        ' The save writes a change file beside the source, named after it with 01 added: line.xml
        ' gives line01.xml.
        Dim sSaved As String = Path.Combine(Path.GetDirectoryName(sFile), "line01.xml")
        Dim oChange As ProjectChange = New V6_XMLSerialization.V6_XMLSerializer().ReadType(Of ProjectChange)(sSaved)
        ' Only P1 was moved, so exactly one running-on relation is expected, linking P1 to S2W1.
        Dim oRel As Proc_runningon_plant = Assert.Single(oChange.relationSectionChange.CollectionOf_proc_runningon_plant)
        Assert.Equal("P1", oRel.IDProcess)
        Assert.Equal("S2W1", oRel.IDPlant)
    End Sub

    ' Station popup Insert/Delete (frmBalancing2D.DoStationAction 1 and 2) reach CD_Line's cases
    <Fact>
    Public Sub StationPopupInsertsAndDeletesAStation()
        Load()
        Dim oAction As New CD_Action
        ' The insert, with station 2 as its reference, takes the line from 2 to 3 stations; the
        ' delete of station 3 then brings it back to 2.
        oAction.SetData(oCDAta.oLine, enumAction.A_INSERT, oCDAta.oLine.collStations(2), Nothing, -1)
        oCViewController.Modify(oAction)
        Assert.Equal(3, oCDAta.oLine.collStations.Count)

        oAction = New CD_Action
        oAction.SetData(oCDAta.oLine, enumAction.A_DELETE, oCDAta.oLine.collStations(3), Nothing, -1)
        oCViewController.Modify(oAction)
        Assert.Equal(2, oCDAta.oLine.collStations.Count)
    End Sub

    ' Block and release a workplace (station popup, balancing list) reach CD_Workplace's cases
    <Fact>
    Public Sub BlockedWorkplaceIsLockedUntilReleased()
        Load()
        Dim oAction As New CD_Action
        ' The lock and unlock actions pass 8 and 1 as their last argument; the test checks only
        ' the resulting LockStatus.
        oAction.SetData(Workplace(1, 1), enumAction.A_LOCK, Nothing, Nothing, 8)
        oCViewController.Modify(oAction)
        Assert.Equal(enumLockStatus.SS_MANUALLYLOCKED, Workplace(1, 1).LockStatus)

        oAction = New CD_Action
        oAction.SetData(Workplace(1, 1), enumAction.A_UN_LOCK, Nothing, Nothing, 1)
        oCViewController.Modify(oAction)
        Assert.Equal(enumLockStatus.SS_OPEN, Workplace(1, 1).LockStatus)
    End Sub

End Class
