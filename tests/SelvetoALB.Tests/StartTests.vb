Imports System.IO
Imports System.Reflection
Imports Xunit
Imports NPOI.HSSF.UserModel

''' <summary>
''' The program started as its users start it (command line, Path_V5_ALB_XMLFILE), in a child process that runs its
''' own Sub Main (ProgramRun): the start, Project > Exit, and the error paths that end the program with a message.
''' Each run gets its own HOME (registry store) and its own copy of the sample project.
''' </summary>
Public Class StartTests

    Private Class RunResult
        Public colLines As New List(Of String)
        Public sHome As String
        Public sXmlFile As String
    End Class

    ' sXmlFile Nothing: a copy of samples/AlbSample.xml
    Private Shared Function Run(ByVal sCommandLine As String, Optional ByVal sXmlFile As String = Nothing, Optional ByVal sMoves As String = "", Optional ByVal sClick As String = "") As RunResult
        Dim oResult As New RunResult
        oResult.sHome = Path.Combine(Path.GetTempPath(), "albstart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(oResult.sHome)
        Dim sExe As String = Assembly.GetExecutingAssembly().Location
        If sXmlFile Is Nothing Then
            sXmlFile = Path.Combine(oResult.sHome, "AlbSample.xml")
            File.Copy(Path.Combine(Path.GetDirectoryName(sExe), "AlbSample.xml"), sXmlFile)
        End If
        oResult.sXmlFile = sXmlFile

        Dim oStart As New ProcessStartInfo("mono", "--debug """ & sExe & """ " & sCommandLine)
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        oStart.WorkingDirectory = oResult.sHome
        oStart.EnvironmentVariables("HOME") = oResult.sHome
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oStart.EnvironmentVariables("Path_V5_ALB_XMLFILE") = sXmlFile
        oStart.EnvironmentVariables("temp") = oResult.sHome
        oStart.EnvironmentVariables("PROGRAMRUN_MOVES") = sMoves
        oStart.EnvironmentVariables("PROGRAMRUN_CLICK") = sClick
        Using oProcess As Process = Process.Start(oStart)
            ReadToEnd(oProcess, oResult.colLines)
            Assert.Equal(0, oProcess.ExitCode)
        End Using
        Return oResult
    End Function

    <Fact>
    Public Sub StartShowsTheBalancing2DViewOfTheSample()
        Dim oRun As RunResult = Run("/BDS:xml")
        ' no message on the way: the first thing is the main window with the view
        Assert.Equal("VIEW Balancing [L1]: 1    Station 1|Left|info|Right|info|2    Station 2|Left|info|Right|info", oRun.colLines(0))
        Assert.Equal("PROCESSLIST MyOwnCreatedPV - Process List (Unbalanced Processes): 8", oRun.colLines(1))
    End Sub

    ' Project > Exit: FormClosing asks (its default answer saves), the child windows' places go to the registry, ExitApp ends.
    <Fact>
    Public Sub ExitAsksToSaveStoresTheWindowsAndEnds()
        Dim oRun As RunResult = Run("/BDS:xml")
        Assert.Equal(3, oRun.colLines.Count)
        Assert.Equal("MSGBOX Do you want to save the changes in 'L1'?", oRun.colLines(2))
        Assert.True(File.Exists(Path.Combine(oRun.sHome, "AlbSample01.xml")))
        Dim sRegistry As String = File.ReadAllText(Path.Combine(oRun.sHome, ".winapi-registry"))
        Assert.Contains("balancingwindows\frmBalancing2D\storedPosition" & vbTab & "top", sRegistry)
    End Sub

    ' Tools > Excel Evaluation > Group overview, answered "summarize" (its default): a row per manual workplace
    <Fact>
    Public Sub GroupOverviewExportSumsTheTimesPerWorkplace()
        Dim oRun As RunResult = Run("/BDS:xml", Nothing, "P1=S1W1 P2=S1W1 P5=S2W2", "mnuExtrasExcelGruppe")
        Assert.Equal("MSGBOX Summarize the Group Overview?", oRun.colLines(2))
        Dim oBook As HSSFWorkbook
        Using oStream As New FileStream(Path.Combine(oRun.sHome, "Group overview_" & Now.ToString("dd.MM.yyyy") & ".xls"), FileMode.Open)
            oBook = New HSSFWorkbook(oStream)
        End Using
        ' the table: a column per workplace, station number over the value-adding time (P1 42 + P2 38, P5 48)
        Dim oTable = oBook.GetSheet("Table MyOwnCreatedPV")
        Assert.Equal({"1", "2"}, {oTable.GetRow(0).GetCell(1).ToString(), oTable.GetRow(0).GetCell(2).ToString()})
        Assert.Equal({80.0, 48.0}, {oTable.GetRow(3).GetCell(1).NumericCellValue, oTable.GetRow(3).GetCell(2).NumericCellValue})
        ' the chart's data sheet, hidden: a row per workplace
        Assert.True(oBook.IsSheetHidden(oBook.GetSheetIndex("MyOwnCreatedPV")))
        Assert.Equal(48.0, oBook.GetSheet("MyOwnCreatedPV").GetRow(1).GetCell(1).NumericCellValue)
    End Sub

    <Fact>
    Public Sub NoSourceParameterEndsWithMessage()
        Dim oRun As RunResult = Run("")
        Assert.Equal({"MSGBOX The Program can only be run from within SELVETO Process Engineer."}, oRun.colLines)
    End Sub

    <Fact>
    Public Sub UnknownSourceEndsWithMessage()
        Dim oRun As RunResult = Run("/BDS:database")
        Assert.Equal({"MSGBOX Program can not be started. BDS Unknown"}, oRun.colLines)
    End Sub

    ' InitApp reports the exception (gReportErrorEx) and ends through ExitApp
    <Theory>
    <InlineData("missing.xml", "", "System.IO.FileNotFoundException: Could not find file")>
    <InlineData("broken.xml", "<Project><ResourceSection>", "System.InvalidOperationException: There is an error in XML document")>
    Public Sub MissingOrUnreadableXmlFileEndsWithTheErrorReport(ByVal sName As String, ByVal sContent As String, ByVal sReport As String)
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "albxml_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sFile As String = Path.Combine(sDir, sName)
        If sContent <> "" Then File.WriteAllText(sFile, sContent)
        Dim oRun As RunResult = Run("/BDS:xml", sFile)
        Dim sLine As String = Assert.Single(oRun.colLines)
        Assert.StartsWith("MSGBOX " & sReport, sLine)
    End Sub

    ' the E5 source stays behind its licence check, which the stand-in refuses
    <Fact>
    Public Sub E5SourceWithoutLicenceEndsWithMessage()
        Dim oRun As RunResult = Run("/id:$id$4711")
        Assert.Equal({"MSGBOX There is no license available for module 'Automatic Line Balancing'.  The program cannot be started!"}, oRun.colLines)
    End Sub

End Class
