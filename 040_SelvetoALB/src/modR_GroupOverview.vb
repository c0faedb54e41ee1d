' Builds an Excel workbook that charts, for each manual workplace, value-adding, non-value-adding
' and walk times for each product variant, plus a combined set weighted by variant weight when
' there is more than one variant. ShowGroupOverview runs the checks, starts Excel and fills
' collUniqueTableNames. Then, for each variant, it adds a data sheet and a "Table" sheet and hands
' them to ShowGroupOverviewPerVariant, which writes the figures and calls lCreateChart,
' lFormatChart, FormatTabelle and FormatHeader in turn. Every sheet and chart name comes from
' GenerateExcelTableName, which needs collUniqueTableNames filled first. The shared oExcelApp
' carries the Excel instance through all methods, and m_bExcelIsRunning, set before Excel is
' created, decides whether the finished workbook stays open or is saved to the temp folder and
' reopened.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Excel = Microsoft.Office.Interop.Excel

Friend Module modR_GroupOverview

    ''' <summary>
    ''' True when oneExcelRun found an Excel instance already running before this module created its
    ''' own. ShowGroupOverview then makes its own Excel visible and leaves the workbook open there.
    ''' When False, it closes the workbook, quits its Excel and reopens the saved file, and the
    ''' error handler quits Excel only in this case.
    ''' </summary>
    Private m_bExcelIsRunning As Boolean
    ''' <summary>
    ''' Win32 lookup of a top-level window by class name and exact title. It returns a non-zero
    ''' handle when a window matches and zero otherwise. IsExcelActiv uses it to find an Excel
    ''' window that already shows today's group overview file.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    ''' <summary>
    ''' Maps each product variant's sOID (the key) to the sheet base name it gets in this run: the
    ''' sanitized name, with a "_n" suffix when an earlier variant already took it.
    ''' FillProdVarCollectionWithUniqueNames fills it once, GenerateExcelTableName reads it, and
    ''' ShowGroupOverview recreates it at the start and empties it at the end.
    ''' </summary>
    Private collUniqueTableNames As New Collection


    ''' <summary>
    ''' Sets landscape orientation and the header and footer on every chart. It is called
    ''' after every variant chart, so earlier charts are restyled each time.
    ''' </summary>
    Public Sub FormatHeader(ByRef oExcelApp As Object)
        For Each oChart As Object In oExcelApp.charts
        With oChart.pagesetup
            .Orientation = 2
            .CenterHeader = TT("Project: ") & Trim(oCDAta.oCSettings.oProject.sName) & TT("     Balancing:") & Trim(oCDAta.oCSettings.oBalancing.sName)
            ' DateValue keeps only the date part of Now. Its text follows the thread culture,
            ' which ShowGroupOverview sets to en-US while the workbook is built, so the footer
            ' date has that format whatever the user's regional settings.
            .CenterFooter = TT("Printing date: ") & DateValue(Now)
        End With
        Next
    End Sub 'gFormatOverviewHeader

    ''' <summary>
    ''' Entry point for the whole overview. It stops early, before any workbook exists, when no
    ''' printer is installed, the user cancels, today's file is already open in an Excel window, or
    ''' no workplace is manual. Otherwise it creates Excel and builds two sheets per variant, plus
    ''' the combined pair when there are several variants. It then hides the raw data sheets, saves
    ''' the workbook to the temp folder and shows it. The thread culture is en-US during the Excel
    ''' work and is restored on each exit after that switch.
    ''' </summary>
    Public Sub ShowGroupOverview(ByVal bEmbedded As Boolean)
        ' Parameter: bEmbedded: True = Ausgabe eingebettet in Ergoplan, sonst Ausgabe nach Excel

        Dim iCharts As Short
        Dim DataRange As String
        'Der zu verändernde Bereich
        Dim bNewSheets As Boolean
        Dim oWorkplace As CD_Workplace
        Dim j As Short
        'Zähler
        Dim sFahrplan As String
        'enthält den Namen des Fahrplans, der gerade bearbeitet wird
        Dim lSheets As Short
        'Gesamtanzahl der Sheets
        Dim oProdVar As CD_ProductVariant
        Dim thCurrent As System.Threading.Thread
        Dim ciStored As System.Globalization.CultureInfo
        Dim iSheetCount As Integer
        Dim sFileName As String

        ' A fresh collection on each run: names left from an earlier run would otherwise count as
        ' taken, and adding the same sOID key twice raises an error.
        collUniqueTableNames = New Collection
        ' Errors from here on jump to CatchIt, which reports them and closes the workbook once one
        ' exists.
        On Error GoTo CatchIt
        'C_batch is only archiving not embedding
        'this function should not be called anymore from C_batch
        bEmbedded = False
        ' With no installed printer the run ends here with a message, before the user is asked
        ' anything and before Excel is started.
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox(TT("There is no printer installed!") & vbNewLine & TT("Graphic can not be correctly generated!") & vbNewLine & TT("Please install a printer first."), MsgBoxStyle.Critical)
            Exit Sub
        End If
        'Show user question how you want to output the overview:
        ' - summarized (several product variants -> one worksheet)
        ' - not summarized (prod variant should be allocated on own worksheet)
        Dim iAnswer As Short = MsgBox(TT("Summarize the Group Overview?"), MsgBoxStyle.YesNoCancel)
        'If the user presses the Cancel button -> leave this function
        If iAnswer = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' Yes gives the summarized layout: one data row per workplace, with columns for rWS,
        ' rSA_WS, non-value-adding and walk time. No gives the detailed layout, with a
        ' value-adding/non-value-adding column pair for each process position. The choice is
        ' passed unchanged to every ShowGroupOverviewPerVariant call.
        Dim bZusammengefasst As Boolean = IIf(iAnswer = MsgBoxResult.Yes, True, False)

        ' XLMAIN is the Excel main window class. If a window titled with today's file name is
        ' open, that file cannot be replaced, so the run stops after IsExcelActiv has shown its
        ' message.
        If IsExcelActiv("XLMAIN") = True Then
            Exit Sub
        End If
        ' Must run before New Excel.Application below. Called afterwards, GetObject would find the
        ' instance this method just created, and m_bExcelIsRunning would always be True.
        oneExcelRun("XLMAIN")
        'If the user wants to make one Group Overview WITHOUT summarizing, the user needs to know that the table contains ProductVariants only.
        'This means, that stations without the process type "Manu" like Rail, Skillet or any other automatic Station will be out filtered.
        'Therefore, we need to check, if there are manu stations, and if not for the Group Overview function leave this sub
        Dim allStations As CD_Station
        Dim Station As Boolean = False
        ' One manual workplace anywhere on the line is enough to continue. The flag is never
        ' reset, so later stations without manual workplaces do not undo it. The inner Exit For
        ' only leaves the current station's workplace loop.
        For Each allStations In oCDAta.oLine.collStations
            For Each oWorkplace In allStations.collWorkPlace
                If oWorkplace.GetProcessType = enumStationType.ST_MANU Then
                    Station = True
                    Exit For
                End If
                If Station Then
                    Exit For
                End If
            Next
        Next
        If Station = False Then
            MsgBox(TT("There were only found automatic stations in the balancing!") & vbNewLine & TT("The group overview can only be shown for manual stations"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        ' Shown with no range yet. Each ShowGroupOverviewPerVariant call shows it again, with the
        ' total workplace count as its maximum.
        oCApp.ShowProgress(True, 0, TT("Group overview"), 0, 0, TT("A Group Overview is generated"), TT("Processing Workplaces:"))
        ' Resume Next lets a failed Excel start leave oExcelApp as Nothing, which is handled just
        ' below, instead of jumping to CatchIt. The culture is saved first so that every later
        ' exit can put the user's culture back. It is then set to en-US so the values and formats
        ' sent to Excel do not depend on the user's regional settings.
        On Error Resume Next
        thCurrent = System.Threading.Thread.CurrentThread
        ciStored = thCurrent.CurrentCulture
        thCurrent.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        oExcelApp = New Excel.Application
        If oExcelApp Is Nothing Then
            oCApp.ShowProgress(False)
            InitExcel_Error()
            thCurrent.CurrentCulture = ciStored
            Exit Sub
        End If
        ' From here on every error jumps to CatchIt again, which closes the half-built workbook.
        On Error GoTo CatchIt

        Dim oSheet As Excel.Worksheet

        'Create a new workbook and show it on the screen
        Dim WB As Excel.Workbook
        ' iSheetCount follows each variant's 1-based position in colProductVariant.
        ' ShowGroupOverviewPerVariant uses it both as the colRelRWList index and as the Charts
        ' index of the chart it creates.
        WB = oExcelApp.Workbooks.Add()
        iSheetCount = 1

        ' Must come before every GenerateExcelTableName call that looks for duplicates, which is
        ' every call below; those calls read the unique names stored here under each sOID.
        FillProdVarCollectionWithUniqueNames()

        ' Sheets.Add inserts a new sheet before the active one and makes it active, so ActiveSheet
        ' is always the sheet just added. The first gets the "Table" prefix and receives the
        ' transposed summary. The second is named with the bare unique name, receives the chart
        ' source data and is passed on as oSheet.
        For Each oProdVar In oCDAta.colProductVariant
            'add tabs
            WB.Sheets.Add()
            sFahrplan = TT("Table") & " " & GenerateExcelTableName(oProdVar)
            DataRange = GenerateExcelTableName(oProdVar)
            WB.ActiveSheet.Name = sFahrplan
            oSheet = WB.ActiveSheet
            'Ausdruck als Tabelle
            WB.Sheets.Add()
            WB.ActiveSheet.Name = DataRange
            oSheet = WB.ActiveSheet
            'Gruppenübersicht anzeigen
            ShowGroupOverviewPerVariant(bEmbedded, oSheet, iSheetCount, bZusammengefasst, oProdVar.bActive, oProdVar)
            iSheetCount = iSheetCount + 1
        Next 'Sheet

        ' After the loop, iSheetCount equals the variant count plus one, which is the Charts index
        ' lCreateChart uses for the combined chart. Example: with three variants the combined call
        ' gets iSheetCount 4, and lCreateChart addresses Charts(4). With one variant there is no
        ' combined set, and later steps check the count again before touching "All together".
        If oCDAta.colProductVariant.Count > 1 Then
            'Tabelle und Chart für alle Produktvarianten zusammen
            WB.Sheets.Add()
            sFahrplan = TT("Table All together")
            DataRange = TT("All together")
            WB.ActiveSheet.Name = sFahrplan
            oSheet = WB.ActiveSheet
            'Chart
            WB.Sheets.Add()
            WB.ActiveSheet.Name = DataRange
            oSheet = WB.ActiveSheet
            ' bActive False, no variant and bAllPV True make the callee sum every variant's
            ' processes, each weighted by its variant's dWeight.
            ShowGroupOverviewPerVariant(bEmbedded, oSheet, iSheetCount, bZusammengefasst, False, Nothing, True)
        End If


        ' Hides each variant's bare-name data sheet, leaving the Table sheets and the charts
        ' visible; the charts keep their source ranges on those sheets. Only Worksheets are
        ' scanned, so chart sheets are never matched here.
        For Each oProdVar In oCDAta.colProductVariant
            lSheets = WB.Worksheets.Count
            For j = 1 To lSheets
                If WB.Worksheets(j).Name = GenerateExcelTableName(oProdVar, False) Then
                    WB.Worksheets(j).Visible = False
                End If
            Next
        Next
        ' Selects the first variant's chart so the saved file opens on it.
        WB.Sheets(TT("Chart ") & GenerateExcelTableName(oCDAta.colProductVariant.Item(1), False)).Select()
        If bEmbedded = True Then
            bNewSheets = False
        Else

            If oCDAta.colProductVariant.Count > 1 Then
                ' Hides the combined data sheet, which only exists when there are several
                ' variants.
                WB.Sheets(TT("All together")).Visible = False
            End If
            'save as excel file for archiving
            iCharts = WB.Sheets.Count
            Dim iCharts1 As Short = iCharts - 2
            Dim iCharts2 As Short = iCharts - 1
            Dim iCharts3 As Short = iCharts - 0
            Dim sName1 As String = WB.Sheets.Item(iCharts1).Name
            Dim sName2 As String = WB.Sheets.Item(iCharts2).Name
            Dim sName3 As String = WB.Sheets.Item(iCharts3).Name
            WB.Sheets(sName1).Visible = False
            WB.Sheets(sName2).Visible = False
            WB.Sheets(sName3).Visible = False

            ' Temp folder plus a name that holds today's date in DD.MM.YYYY form. bFileExists and
            ' IsExcelActiv build the same name themselves, so a change here must be made in all
            ' three places.
            sFileName = Environ("temp") & "\" & TT("Group overview") & "_" & VB6.Format(Now(), "DD.MM.YYYY") & ".xls"

            ' With Resume Next, a failure to delete an existing file is left in Err and checked
            ' below instead of jumping to CatchIt. That failure is error 70, permission denied, as
            ' when the file is open elsewhere.
            On Error Resume Next

            WB.Application.DisplayAlerts = False
            If bFileExists() Then
                Kill(sFileName)
            End If
            WB.Application.DisplayAlerts = True
            ' On error 70 the save is skipped and the read-only message follows. Any other
            ' leftover error is cleared and SaveAs runs under CatchIt, so a failed save goes there
            ' and not to the check below.
            If Err.Number = 70 Then
            Else
                If Err.Number <> 0 Then
                    Err.Clear()
                End If
                On Error GoTo CatchIt
                oExcelApp.ActiveWorkbook.SaveAs(sFileName)
            End If
            ' bNewSheets records whether the file was written; only then is it opened after this
            ' run's Excel has quit.
            If Err.Number <> 0 Then
                If Err.Number = 70 Then
                    MsgBox(gFPrint(TT("The file %1 is read-only. Eventually the group overview is already opened."), sFileName) & vbNewLine & TT("You should close the group overview first and then try again."), MsgBoxStyle.Critical)
                Else
                    gReportError("modR_GroupOverview::Gruppenuebersicht_Anzeigen", Err.Number, Err.Description, False, MsgBoxStyle.Critical)
                End If
                bNewSheets = False
            Else
                bNewSheets = True
            End If
        End If

        j = 1
        oCApp.ShowProgress(False)
        ' If an Excel was already running, this run's Excel is made visible with the workbook
        ' still open, and only the COM references are released. Otherwise the workbook is closed
        ' without saving again and its Excel quits. When the save succeeded, the file is then
        ' opened through StartExcel.
        If m_bExcelIsRunning Then
            oExcelApp.Visible = True
            ReleaseComObject(oExcelApp)
            ReleaseComObject(WB)
            ReleaseComObject(oSheet)
            Application.DoEvents()
            Sleep(400)
        Else
            ReleaseComObject(oSheet)
            WB.Close(False)
            ReleaseComObject(WB)
            oExcelApp.Quit()
            ReleaseComObject(oExcelApp)
            Application.DoEvents()
            Sleep(400)
            If bNewSheets Then
                StartExcel(sFileName)
            End If
        End If
        ' Restores the culture saved before Excel was created.
        System.Threading.Thread.CurrentThread.CurrentCulture = ciStored

        ' Removing from the last index down keeps the indices still to be removed valid, and
        ' leaves the collection empty for the next run.
        For j = collUniqueTableNames.Count To 1 Step -1
            collUniqueTableNames.Remove(j)
        Next


' Also reached on success, by falling through with Err 0, in which case nothing happens.
CatchIt:    'Fehlerbehandlung

        If Err.Number <> 0 Then
            gReportError("modR_GroupOverview::pShowExcelGroupOverview", Err.Number, Err.Description)
            oCApp.ShowProgress(False)
            thCurrent.CurrentCulture = ciStored
            ' The unfinished workbook is closed unsaved, and an Excel started by this run is quit.
            If Not WB Is Nothing Then
                WB.Close(False)
                If Not m_bExcelIsRunning Then oExcelApp.Quit()
            End If
        Else
        End If

    End Sub


    ''' <summary>
    ''' Adds a chart sheet for one data sheet and styles its series. Location 1 places the chart on
    ''' its own sheet. ChartWizard then takes sRange with PlotBy 2, so each sheet column becomes a
    ''' series, the first column gives the workplace labels, and no row is used for series names.
    ''' Type 52, a stacked column chart, stacks each workplace's times into one bar.
    ''' Charts(iSheetCount), or Charts(count + 1) for the combined set, must be the chart just
    ''' added.
    ''' </summary>
    Private Sub lCreateChart(ByRef oExcelApp As Object, ByVal bZusammengefasst As Boolean, ByVal sRange As String, ByVal lAnzAVOs As Integer, ByRef iSheetCount As Integer, ByRef bActive As Boolean, ByRef oProductVariant As CD_ProductVariant, Optional ByRef bAllPV As Boolean = False)

        'Erzeugt das Chart auf der Capacity Sheet

        Dim i As Short

        With oExcelApp
            'neues Chart anfügen
            .charts.Add()
            ' The bActive branch and the plain single-variant branch build the same name; only the
            ' combined set gets "All together".
            If bActive = True Then
                .ActiveChart.Name = TT("Chart ") & GenerateExcelTableName(oProductVariant, False)
            ElseIf bAllPV = False Then
                .ActiveChart.Name = TT("Chart ") & GenerateExcelTableName(oProductVariant, False)
            Else
                .ActiveChart.Name = TT("Chart ") & TT("All together")
            End If
            .ActiveChart.location(Where:=1)
            If bActive = True Then
                .charts(iSheetCount).chartwizard(.Worksheets(GenerateExcelTableName(oProductVariant, False)).Range(sRange), -4100, 4, 2, 1, 0, 2, "", TT("Station Areas"), TT("Time"), TT("Group overview"))
            ElseIf bAllPV = False Then
                .charts(iSheetCount).chartwizard(.Worksheets(GenerateExcelTableName(oProductVariant, False)).Range(sRange), -4100, 4, 2, 1, 0, 2, "", TT("Station Areas"), TT("Time"), TT("Group overview"))
            Else
                .charts(oCDAta.colProductVariant.Count + 1).chartwizard(.Worksheets(TT("All together")).Range(sRange), -4100, 4, 2, 1, 0, 2, "", TT("Station Areas"), TT("Time"), TT("Group overview"))
            End If
            .ActiveChart.charttype = 52
            .ActiveChart.hasdatatable = False
            ' Detailed layout: the source range has 4 × lAnzAVOs + 2 columns, so there are 4 ×
            ' lAnzAVOs + 1 series, with series n coming from column n + 1. Series 1 to 2 ×
            ' lAnzAVOs are the process pairs, styled 32 and 27; the next 2 × lAnzAVOs get 42 and
            ' 27; the last is walk time, in green. Example: lAnzAVOs 2 gives 9 series: pairs 1–2
            ' and 3–4, then 5–6 and 7–8, and walk time as series 9.
            If bZusammengefasst = False Then
                For i = 1 To 2 * lAnzAVOs Step 2
                    lSetStyle(oExcelApp, i, 32, 27)
                Next i
                For i = 2 * lAnzAVOs + 1 To 4 * lAnzAVOs Step 2
                    lSetStyle(oExcelApp, i, 42, 27)
                    lSetStyle(oExcelApp, i, 42, 27)
                Next i
                .ActiveChart.SeriesCollection(4 * lAnzAVOs + 1).Select()
                .Selection.Border.Weight = xlThin
                .Selection.Border.LineStyle = xlAutomatic
                .Selection.Shadow = False
                .Selection.invertifnegative = False
                .Selection.Interior.ColorIndex = XLS_GRUEN
                .Selection.Interior.Pattern = xlSolid
                .ActiveChart.SeriesCollection(4 * lAnzAVOs + 1).Select()
                .Selection.Border.Weight = xlThin
                .Selection.Border.LineStyle = xlAutomatic
                .Selection.Shadow = False
                .Selection.invertifnegative = False
                .Selection.Interior.ColorIndex = XLS_GRUEN
                .Selection.Interior.Pattern = xlSolid

                ' Data labels of type 2 show each value on every series, formatted with
                ' ThreeDecimalDigitsFormat.
                For i = 1 To CShort(.ActiveChart.SeriesCollection.Count)
                    .ActiveChart.SeriesCollection(i).ApplyDataLabels(Type:=2, AutoText:=True, LegendKey:=False)
                    .ActiveChart.SeriesCollection(i).DataLabels.Select()
                    .Selection.NumberFormat = ThreeDecimalDigitsFormat
                Next
            Else
                ' Summarized layout: columns B to E give four series. Series 1 is rWS in blue, 2
                ' is rSA_WS in turquoise, 3 is rNWS plus rSA_NWS in yellow, and 4 is walk time in
                ' green, each labelled with its value.
                If bZusammengefasst = True Then
                    For i = 1 To 4
                        .ActiveChart.SeriesCollection(i).Select()
                        .Selection.Border.Weight = xlThin
                        .Selection.Border.LineStyle = xlAutomatic
                        .Selection.Shadow = False
                        .Selection.invertifnegative = False
                        Select Case i - 1
                            Case 0
                                .Selection.Interior.ColorIndex = XLS_BLAU
                            Case 1
                                .Selection.Interior.ColorIndex = XLS_TUERKIS
                            Case 2
                                .Selection.Interior.ColorIndex = XLS_GELB
                            Case 3
                                .Selection.Interior.ColorIndex = XLS_GRUEN
                            Case Else
                                MsgBox("falscher Fall in Form::Load Case i !")
                        End Select
                        .ActiveChart.SeriesCollection(i).ApplyDataLabels(Type:=2, AutoText:=True, LegendKey:=False)
                        .ActiveChart.SeriesCollection(i).DataLabels.Select()
                        .Selection.NumberFormat = ThreeDecimalDigitsFormat
                    Next
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills the data and Table sheets for one variant, or for all variants together when bAllPV is
    ''' set, then creates and formats its chart. A first pass over all workplaces counts them for
    ''' the progress bar and finds xlMaxKap for the value axis. It also finds iMaxAVsPerWP, the
    ''' largest process count of any workplace, which fixes the detailed layout's width. A second
    ''' pass writes one row and one Table column per qualifying workplace: one that has processes
    ''' for the variant and is either manual outside PMS or named "Werker" under PMS.
    ''' </summary>
    Private Sub ShowGroupOverviewPerVariant(ByVal bEmbedded As Boolean, ByRef xlSheet As Object, ByVal iSheetCount As Integer, ByVal bZusammengefasst As Boolean, Optional ByRef bActive As Boolean = False, Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByRef bAllPV As Boolean = False)

        Dim xlMaxKap As Short
        Dim iRow As Short, iCol As Integer
        Dim iArbeitsplatz As Integer
        Dim iMaxAVsPerWP As Short
        'Wieviele Platzübersichten haben die einzelnen Arbeitsplätze maximal
        Dim DataRange As String
        'Der zu verändernde Bereich
        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oColum As CD_Process
        Dim i As Integer
        Dim j As Integer
        'Zähler
        Dim oProdVar As CD_ProductVariant
        Dim NumberOfNextCell As Integer 'Nummer bzw. Index der nächsten zu beschreibenden Zelle
        Dim fTimeVar As Integer
        Dim lMultiCycles As Integer
        Dim dWayTime As Double
        Dim bSelectedPV As Boolean
        Dim bSelectedWS As Boolean
        Dim lWPCount As Integer
        Dim lProgressCount As Integer
        Dim chart As Excel.Chart
        ' Accumulates one workplace's times. It is Reset at each qualifying workplace and gets
        ' AddWS and AddNWS per process. LastWS and LastNWS are read back per process, and rWS,
        ' rNWS, rSA_WS and rSA_NWS are read for the workplace.
        Dim AVOsOfOnePos As New CAPlatzGruppenSumme
        'ein Exemplar dieser Klasse

        On Error GoTo ErrExit

        ' Combined pass: i follows the variant position, so colRelRWList(i) is that variant's list
        ' for the workplace. The checks run once per process of the variant that is linked to this
        ' workplace, and iMaxAVsPerWP becomes the largest list over all variants.
        If bAllPV Then
            For Each oStation In oCDAta.oLine.collStations
                lWPCount += oStation.collWorkPlace.Count
                For Each oWorkplace In oStation.collWorkPlace
                    i = 1
                    For Each oProdVar In oCDAta.colProductVariant
                        For Each oColum In oProdVar.collProcessGraph
                            If Not (oColum.oWorkplaceRelation Is Nothing OrElse oColum.oWorkplaceRelation.oWorkplace Is Nothing) AndAlso oColum.oWorkplaceRelation.oWorkplace.sOID = oWorkplace.sOID Then
                                oWorkplace.GetMultiCycleData(fTimeVar, lMultiCycles)
                                ' The test compares this workplace's fTimeVar, but it stores
                                ' lCalcMaxCycleFactor's result over the whole line. So the factor
                                ' is recomputed only when some fTimeVar exceeds the value held so
                                ' far. Starting from 0, the first positive fTimeVar triggers it;
                                ' with a factor of 3 held, a later fTimeVar of 2 leaves it
                                ' unchanged.
                                If fTimeVar > xlMaxKap Then
                                    xlMaxKap = lCalcMaxCycleFactor(Nothing)
                                End If
                                If oWorkplace.colRelRWList(i).colProcessWorkplace.Count > 0 And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then
                                    lProgressCount += 1
                                End If
                                If oWorkplace.colRelRWList(i).colProcessWorkplace.Count > iMaxAVsPerWP Then
                                    iMaxAVsPerWP = oWorkplace.colRelRWList(i).colProcessWorkplace.Count
                                End If
                            End If
                        Next
                        i = i + 1
                    Next
                Next
            Next
        Else
            ' Single-variant pass: iSheetCount is the variant's position, so
            ' colRelRWList(iSheetCount) holds this variant's processes at the workplace.
            For Each oStation In oCDAta.oLine.collStations
                lWPCount += oStation.collWorkPlace.Count
                For Each oWorkplace In oStation.collWorkPlace
                    oWorkplace.GetMultiCycleData(fTimeVar, lMultiCycles)
                    If fTimeVar > xlMaxKap Then
                        xlMaxKap = lCalcMaxCycleFactor(oProductVariant)
                    End If
                    If oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count > 0 And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then
                        lProgressCount += 1
                    End If
                    If oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count > iMaxAVsPerWP Then
                        iMaxAVsPerWP = oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count
                    End If
                Next
            Next
        End If
        ' The maximum counts every workplace, qualifying or not, which matches j: it advances for
        ' each workplace in the loops below.
        oCApp.ShowProgress(True, 0, TT("Group overview"), 0, lWPCount, TT("A Group Overview is generated"), TT("Processing Workplaces:"))

        With oExcelApp
            ' Detailed layout. On the data sheet, row n is the n-th qualifying workplace. Column A
            ' holds a label, columns 2k and 2k + 1 the value-adding and non-value-adding time of
            ' its k-th process, and column 4 × iMaxAVsPerWP + 2 the walk time. On the Table sheet,
            ' the same workplace is column n + 1, with sequence number, walk time,
            ' non-value-adding total and value-adding total in rows 1 to 4.
            If bZusammengefasst = False Then
                bSelectedWS = False
                For Each oStation In oCDAta.oLine.collStations
                    For Each oWorkplace In oStation.collWorkPlace
                        j = j + 1 'Arbeitsplatz hochzählen (Außen)
                        oCApp.ShowProgress(True, j)
                        If bActive = True Then
                            ' The .Cells writes below go to whichever sheet is active, so the
                            ' sheet is selected by name each time round. Writes through xlSheet
                            ' address the data sheet directly.
                            .Sheets(GenerateExcelTableName(oProductVariant, False)).Select()
                        ElseIf bAllPV = False Then
                            .Sheets(GenerateExcelTableName(oProductVariant, False)).Select()
                        Else
                            .Sheets(TT("All together")).Select()
                        End If
                        If bAllPV = True Then
                            bSelectedPV = False
                            If oWorkplace.HasProcess(True) And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then

                                AVOsOfOnePos.Reset()
                                NumberOfNextCell = NumberOfNextCell + 1
                                bSelectedPV = True
                                For i = 1 To oCDAta.colProductVariant.Count
                                    ' iRow stays 0, so iCol is 2 × iArbeitsplatz: process 3 goes
                                    ' to columns 6 and 7.
                                    iRow = 0 'Anzahl belegte Zeilen in der Tabelle(?)
                                    For iArbeitsplatz = 1 To oWorkplace.colRelRWList(i).colProcessWorkplace.Count
                                        oColum = oWorkplace.colRelRWList(i).colProcessWorkplace.Item(iArbeitsplatz).oProcess
                                        iCol = 2 * (iArbeitsplatz - iRow)
                                        ' dValueAdding is a percentage of dTime, and the combined
                                        ' set scales both parts by the variant's dWeight. Example:
                                        ' dValueAdding 60, dTime 10 and dWeight 0.5 give 3
                                        ' value-adding and 2 non-value-adding.
                                        AVOsOfOnePos.AddWS(oColum.dValueAdding / 100 * oColum.dTime * oColum.oProductVariant.dWeight)
                                        AVOsOfOnePos.AddNWS(((100 - oColum.dValueAdding) / 100) * oColum.dTime * oColum.oProductVariant.dWeight)
                                        ' The k-th processes of all variants add into the same
                                        ' pair of cells, and an empty cell reads as 0 through
                                        ' CDbl. Example: 3 from the first variant and 4 from the
                                        ' second leave 7.
                                        xlSheet.cells(NumberOfNextCell, iCol).Value = CDbl(xlSheet.cells(NumberOfNextCell, iCol).Value) + AVOsOfOnePos.LastWS
                                        xlSheet.cells(NumberOfNextCell, iCol + 1).Value = CDbl(xlSheet.cells(NumberOfNextCell, iCol + 1).Value) + AVOsOfOnePos.LastNWS
                                    Next iArbeitsplatz
                                Next i
                                xlSheet.cells(NumberOfNextCell, 4 * iMaxAVsPerWP + 2).Value = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
                                ' The label is the station's sequence number and the first five
                                ' characters of the work area of the last process read in the loop
                                ' above.
                                xlSheet.cells(NumberOfNextCell, 1).Value = CStr(oStation.GetSequenceNumber) & " " & Mid(oColum.oWorkplace.oWorkArea.GetName, 1, 5)
                            End If
                        Else
                            bSelectedPV = False

                            If oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count > 0 And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then

                                iRow = 0 'Anzahl belegte Zeilen in der Tabelle(?)
                                AVOsOfOnePos.Reset()
                                NumberOfNextCell = NumberOfNextCell + 1
                                bSelectedPV = True
                                For iArbeitsplatz = 1 To oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count
                                    oColum = oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Item(iArbeitsplatz).oProcess
                                    iCol = 2 * (iArbeitsplatz - iRow)
                                    ' No weighting in the single-variant case: dValueAdding 25 of
                                    ' dTime 8 writes 2 and 6.
                                    AVOsOfOnePos.AddWS(oColum.dValueAdding / 100 * oColum.dTime)
                                    AVOsOfOnePos.AddNWS(((100 - oColum.dValueAdding) / 100) * oColum.dTime)
                                    xlSheet.cells(NumberOfNextCell, iCol).Value = AVOsOfOnePos.LastWS
                                    xlSheet.cells(NumberOfNextCell, iCol + 1).Value = AVOsOfOnePos.LastNWS
                                Next iArbeitsplatz
                                xlSheet.cells(NumberOfNextCell, 4 * iMaxAVsPerWP + 2).Value = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
                                xlSheet.cells(NumberOfNextCell, 1).Value = CStr(oStation.GetSequenceNumber) & " " & Mid(oColum.oWorkplace.oWorkArea.GetName, 1, 5)
                            End If
                        End If
                        If bAllPV = False Then
                            .Sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
                        Else
                            .Sheets(TT("Table All together")).Select()
                        End If
                        ' Table column NumberOfNextCell + 1 keeps column A free for the row titles
                        ' that FormatTabelle writes. The third qualifying workplace goes to column
                        ' D.
                        If bSelectedPV Then
                            dWayTime = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
                            .Cells(4, NumberOfNextCell + 1).Value = AVOsOfOnePos.rWS
                            .Cells(3, NumberOfNextCell + 1).Value = AVOsOfOnePos.rNWS
                            .Cells(2, NumberOfNextCell + 1).Value = dWayTime
                            .Cells(1, NumberOfNextCell + 1).Value = CStr(oStation.GetSequenceNumber)
                        End If
                    Next


                Next
                'Reset the Range Values
                DataRange = "A1:" & gGetSpaltenName(CShort(4 * iMaxAVsPerWP + 2)) & CStr(IIf(NumberOfNextCell = 0, 1, NumberOfNextCell))
                ' The range runs from A1 to the walk-time column, down to the last written row, or
                ' row 1 when no workplace qualified. Five rows with iMaxAVsPerWP 2 end at row 5 of
                ' column 10. lCreateChart takes its Excel object ByRef as Object, so it is passed
                ' through a local variable and copied back afterwards.
                Dim oXLObject As Object = oExcelApp
                lCreateChart(oXLObject, bZusammengefasst, DataRange, iMaxAVsPerWP, iSheetCount, bActive, oProductVariant, bAllPV)
                oExcelApp = oXLObject

            Else
                ' Summarized layout: row n of the data sheet holds the label in A, rWS in B,
                ' rSA_WS in C, rNWS plus rSA_NWS in D and walk time in E. The Table sheet gets the
                ' same transposed columns as in the detailed layout.
                If bZusammengefasst = True Then
                    For Each oStation In oCDAta.oLine.collStations
                        For Each oWorkplace In oStation.collWorkPlace
                            j = j + 1 'Arbeitsplatz hochzählen (Außen)
                            bSelectedPV = False
                            oCApp.ShowProgress(True, j)

                            If bAllPV = False Then
                                .Sheets(GenerateExcelTableName(oProductVariant, False)).Select()
                            Else
                                .Sheets(TT("All together")).Select()
                            End If

                            If bAllPV Then
                                If oWorkplace.HasProcess(True) And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then
                                    bSelectedPV = True
                                    AVOsOfOnePos.Reset()
                                    NumberOfNextCell = NumberOfNextCell + 1
                                    For i = 1 To oCDAta.colProductVariant.Count
                                        For iArbeitsplatz = 1 To oWorkplace.colRelRWList(i).colProcessWorkplace.Count
                                            oColum = oWorkplace.colRelRWList(i).colProcessWorkplace.Item(iArbeitsplatz).oProcess
                                            AVOsOfOnePos.AddWS(oColum.dValueAdding / 100 * oColum.dTime * oColum.oProductVariant.dWeight)
                                            AVOsOfOnePos.AddNWS(((100 - oColum.dValueAdding) / 100) * oColum.dTime * oColum.oProductVariant.dWeight)
                                        Next iArbeitsplatz
                                    Next i
                                End If
                            Else
                                If oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count > 0 And (Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker") Then
                                    AVOsOfOnePos.Reset()
                                    bSelectedPV = True
                                    NumberOfNextCell = NumberOfNextCell + 1
                                    For iArbeitsplatz = 1 To oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count
                                        oColum = oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Item(iArbeitsplatz).oProcess
                                        AVOsOfOnePos.AddWS(oColum.dValueAdding / 100 * oColum.dTime)
                                        AVOsOfOnePos.AddNWS(((100 - oColum.dValueAdding) / 100) * oColum.dTime)
                                    Next iArbeitsplatz
                                End If
                            End If

                            ' This write test repeats the manual/PMS check but not the process
                            ' check. The inner tests supply that: colRelRWList(iSheetCount) for
                            ' one variant, and the HasProcess(True) test for the combined set,
                            ' where oProductVariant is Nothing.
                            If Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker" Then
                                If Not oProductVariant Is Nothing Then
                                    If oWorkplace.colRelRWList(iSheetCount).colProcessWorkplace.Count > 0 Then
                                        .Cells(NumberOfNextCell, 2).Value = AVOsOfOnePos.rWS
                                        .Cells(NumberOfNextCell, 3).Value = AVOsOfOnePos.rSA_WS
                                        .Cells(NumberOfNextCell, 4).Value = AVOsOfOnePos.rNWS + AVOsOfOnePos.rSA_NWS
                                        dWayTime = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
                                        .Cells(NumberOfNextCell, 5).Value = dWayTime
                                        ' Unlike the detailed layout, the label carries the full
                                        ' work area name, taken from the last process read for
                                        ' this workplace.
                                        .Cells(NumberOfNextCell, 1).Value = CStr(oStation.GetSequenceNumber) & " " & oColum.oWorkArea.GetName
                                    End If
                                Else
                                    If oWorkplace.HasProcess(True) Then
                                        .Cells(NumberOfNextCell, 2).Value = AVOsOfOnePos.rWS
                                        .Cells(NumberOfNextCell, 3).Value = AVOsOfOnePos.rSA_WS
                                        .Cells(NumberOfNextCell, 4).Value = AVOsOfOnePos.rNWS + AVOsOfOnePos.rSA_NWS
                                        dWayTime = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
                                        .Cells(NumberOfNextCell, 5).Value = dWayTime
                                        .Cells(NumberOfNextCell, 1).Value = CStr(oStation.GetSequenceNumber) & " " & oColum.oWorkArea.GetName
                                    End If
                                End If
                            End If

                            If bActive = True Then
                                .Sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
                            Else
                                If bAllPV = False Then
                                    .Sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
                                Else
                                    .Sheets(TT("Table All together")).Select()
                                End If
                            End If

                            ' dWayTime here is the walk time just read for this same workplace,
                            ' since bSelectedPV and that read follow the same condition.
                            If bSelectedPV Then
                                .Cells(4, NumberOfNextCell + 1).Value = AVOsOfOnePos.rWS
                                .Cells(3, NumberOfNextCell + 1).Value = AVOsOfOnePos.rNWS
                                .Cells(2, NumberOfNextCell + 1).Value = dWayTime
                                .Cells(1, NumberOfNextCell + 1).Value = CStr(oStation.GetSequenceNumber)
                            End If


                        Next

                    Next

                    ' Summarized data always spans columns A to E, from row 1 to the last written
                    ' row, or only row 1 when no workplace qualified.
                    DataRange = "A1:E" & CStr(IIf(NumberOfNextCell = 0, 1, NumberOfNextCell))
                    Dim oXLObject As Object = oExcelApp
                    lCreateChart(oXLObject, bZusammengefasst, DataRange, iMaxAVsPerWP, iSheetCount, bActive, oProductVariant, bAllPV)
                    oExcelApp = oXLObject
                End If
            End If
        End With

        ' Works on the chart that lCreateChart left active, scaling its value axis by xlMaxKap.
        lFormatChart(oExcelApp, xlMaxKap, NumberOfNextCell)

        ' FormatTabelle styles this variant's Table sheet, whose width NumberOfNextCell sets.
        FormatTabelle(oExcelApp, xlMaxKap, NumberOfNextCell, xlSheet, iSheetCount, oProductVariant, bAllPV)
        FormatHeader(oExcelApp)

        Dim DlgGruppenuebersicht As New frmGroupOverview
        ' Embedded display in frmGroupOverview. The dialog title names the layout and either the
        ' variant or the combined set. The Table range from A1 to row 5 of column NumberOfNextCell
        ' + 1 is copied.
        If bEmbedded Then
            If bZusammengefasst = False Then
                If bAllPV = False Then
                    DlgGruppenuebersicht.Text = TT("Group overview (not summarized): ") & GenerateExcelTableName(oProductVariant, False)
                Else
                    DlgGruppenuebersicht.Text = TT("Group overview (not summarized): All together")
                End If
            Else
                If bZusammengefasst = True Then
                    If bAllPV = False Then
                        DlgGruppenuebersicht.Text = TT("Group overview (summarized): ") & GenerateExcelTableName(oProductVariant, False)
                    Else
                        DlgGruppenuebersicht.Text = TT("Group overview (summarized): All together")
                    End If
                End If
            End If
            If bActive = True Then
                oExcelApp.Sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
            Else
                If bAllPV = False Then
                    oExcelApp.Sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
                Else
                    oExcelApp.Sheets(TT("Table All together")).Select()
                End If
            End If
            DataRange = "A1:" & gGetSpaltenName(CShort(NumberOfNextCell + 1)) & "5"
            oExcelApp.Range(DataRange).Activate()

            'copy the range values and paste it in the destination
            oExcelApp.Selection.Copy()
            DlgGruppenuebersicht.cmdprint.Tag = iSheetCount
            chart.Paste(oExcelApp.Application.Charts(iSheetCount).ChartArea.Copy())
            oCApp.ShowProgress(False)
            oCApp.gCenterForm(DlgGruppenuebersicht)
            gShowDialog(DlgGruppenuebersicht)
            DlgGruppenuebersicht.Close()
            On Error GoTo ErrGroupOverview

' Raising again inside the active handler passes the error to the caller, ShowGroupOverview, whose
' CatchIt reports it and closes the workbook.
ErrExit:
            'Fehlerbehandlung

            If Err.Number <> 0 Then
                Err.Raise(Err.Number, Err.Source, Err.Description)
            End If
            oCApp.ShowProgress(False)
        End If

' Reached by falling through after a normal run with Err 0, so nothing is reported then.
ErrGroupOverview:
        'Fehlerbehandlung

        If Err.Number <> 0 Then
            gReportError("modR_GroupOverview::Gruppenuebersicht_Anzeigen", Err.Number, Err.Description)
        End If

    End Sub

    ''' <summary>
    ''' Styles a Table sheet: number format for rows 2 to 4 from column B to column STAbelegt + 1,
    ''' row titles in A2:A4, borders, widths and colors. oProductVariant Nothing selects the
    ''' combined Table sheet. Example: STAbelegt 5 formats columns B through 6.
    ''' </summary>
    Private Sub FormatTabelle(ByRef oExcelApp As Object, ByVal MaxKap As Single, ByVal STAbelegt As Short, ByRef xlSheet As Object, ByRef iSheetCount As Integer, ByRef oProductVariant As CD_ProductVariant, Optional ByRef bAllPV As Boolean = False)
        Dim oZelle As Object, SpaltenNr As Short

        With oExcelApp.application
            If oProductVariant Is Nothing Then
                .sheets(TT("Table All together")).Select()
            Else
                .sheets(TT("Table") & " " & GenerateExcelTableName(oProductVariant, False)).Select()
            End If
            .Range("B2:" & gGetSpaltenName(CShort(STAbelegt + 1)) & "4").Select()
            .Selection.NumberFormat = ThreeDecimalDigitsFormat
            .Selection.Font.size = 9
            .cells(2, 1).Value = TT("Walk Time")
            .cells(3, 1).Value = TT("NVA-portion")
            .cells(4, 1).Value = TT("VA-Percentage")
            Dim DataRange As String = "A1:" & gGetSpaltenName(CShort(STAbelegt + 1)) & "4"
            .Range(DataRange).Select()

            ' Border indexes 7 to 12 are the left, top, bottom and right edges plus the inner
            ' vertical and horizontal lines, so every cell of the range is outlined.
            For SpaltenNr = 7 To 12
                .Selection.Borders(SpaltenNr).LineStyle = xlContinuous
                .Selection.Borders(SpaltenNr).Weight = xlThin
            Next SpaltenNr
            With .Selection
                .HorizontalAlignment = xlCenter
                .verticalAlignment = 1
                .WrapText = False
                .Orientation = 0
                .ShrinkToFit = False
                .MergeCells = False
            End With
            .Selection.ColumnWidth = 5.29
            .Columns("A:A").ColumnWidth = 11.29
            .rows("1:1").Select()
            .Selection.Font.Bold = True
            .Selection.Font.ColorIndex = XLS_WEISS
            .Selection.Interior.ColorIndex = XLS_MITTELGRAU
            .Selection.Interior.Pattern = xlSolid
            .Selection.Interior.PatternColorIndex = xlAutomatic
            .cells(2, 1).Select()
            With .Selection.Interior
                .ColorIndex = XLS_GRUEN
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With
            .cells(3, 1).Select()
            With .Selection.Interior
                .ColorIndex = XLS_GELB
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With

            .cells(4, 1).Select()
            With .Selection.Interior
                .ColorIndex = XLS_BLAU
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With

            ' In the combined table, a cell with no value comes back as Nothing, and its whole
            ' column is hidden.
            If bAllPV Then
                For Each oZelle In .Range("B2:" & gGetSpaltenName(STAbelegt) & "4")
                    If IsNothing(oZelle.Value) Then
                        oZelle.Entirecolumn.Hidden = True
                    End If
                Next

            End If
        End With
    End Sub

    ''' <summary>
    ''' Scales the active chart's value axis (axis 2) in cycle times. The top is the active model's
    ''' default cycle time times MaxKap, plus 10 percent; the major unit is one cycle time and the
    ''' minor unit a tenth of it. Example: cycle time 60 and MaxKap 3 give a maximum of 198, a major
    ''' unit of 60 and a minor unit of 6. ScaleType -4132 keeps the axis linear.
    ''' </summary>
    Private Sub lFormatChart(ByRef oExcelApp As Object, ByVal MaxKap As Single, ByVal STAbelegt As Short)

        Dim xlMaxKap As Single

        With oExcelApp.Application
            xlMaxKap = oCDAta.GetActiveModel.dDefaultCylceTime * MaxKap
            .ActiveChart.Axes(2S).HasMajorGridlines = True
            .ActiveChart.Axes(2S).HasMinorGridlines = True
            .ActiveChart.Axes(2S).MajorGridlines.Select()
            .ActiveChart.Axes(2S).MinimumScale = 0
            .ActiveChart.Axes(2S).MaximumScale = xlMaxKap * 1.1
            .ActiveChart.Axes(2S).MinorUnit = xlMaxKap / MaxKap / 10
            .ActiveChart.Axes(2S).MajorUnit = xlMaxKap / MaxKap
            .ActiveChart.Axes(2S).Crosses = xlAutomatic
            .ActiveChart.Axes(2S).ReversePlotOrder = False
            .ActiveChart.Axes(2S).ScaleType = -4132

            .ActiveChart.Axes(2S).MinorGridlines.Select()
            .Selection.Border.ColorIndex = XLS_SCHWARZ
            .Selection.Border.Weight = xlThin
            .Selection.Border.LineStyle = xlContinuous
            ' Major gridlines, one per cycle time, are drawn with color index 3 and weight 4,
            ' heavier than the thin minor lines.
            .ActiveChart.Axes(2S).MajorGridlines.Select()
            .Selection.Border.ColorIndex = 3
            .Selection.Border.Weight = 4
            .Selection.Border.LineStyle = xlContinuous
            .ActiveChart.Axes(2S).Select()
            .Selection.TickLabels.NumberFormat = ThreeDecimalDigitsFormat
        End With

    End Sub


    ''' <summary>
    ''' Styles series i and i + 1 of the active chart with the two given colors; i is only read.
    ''' </summary>
    Private Sub lSetStyle(ByRef oExcelApp As Object, ByRef i As Short, ByRef iFarbe1 As Short, ByRef iFarbe2 As Short)

        With (oExcelApp)
            'Blue for Used, Yellow for Unused
            .ActiveChart.SeriesCollection(i).Select()
            .Selection.Border.Weight = xlThin
            .Selection.Border.LineStyle = xlAutomatic
            .Selection.Shadow = False
            .Selection.invertifnegative = False
            .Selection.Interior.ColorIndex = iFarbe1
            .Selection.Interior.Pattern = xlSolid
            .ActiveChart.SeriesCollection(i + 1).Select()
            .Selection.Border.Weight = xlThin
            .Selection.Border.LineStyle = xlAutomatic
            .Selection.Shadow = False
            .Selection.invertifnegative = False
            .Selection.Interior.ColorIndex = iFarbe2
            .Selection.Interior.Pattern = xlSolid

        End With

    End Sub

    ''' <summary>
    ''' Removes the characters Excel forbids in sheet names, one occurrence at a time. After each
    ''' removal the scan restarts from the first character, since iChars 0 becomes 1 at Next.
    ''' Example: "A/B:C" loses ":" first, giving "A/BC", then "/", giving "ABC". A name emptied this
    ''' way falls back to text built with lSequenceNumber.
    ''' </summary>
    Private Function GenerateExcelTableName(ByRef oProductVariant As CD_ProductVariant, Optional ByRef bDontSearchDuplicateNames As Boolean = False) As String
        'Purpose: generates the table name (title of the group overview table and group overview graph)
        'Return value: table name (title of the group overview table and group overview graph)
        'Input: Obj oProductVariant

        Dim chars As New Collection

        chars.Add(":", "1")
        chars.Add("'", "2")
        chars.Add("*", "3")
        chars.Add("[", "4")
        chars.Add("]", "5")
        chars.Add("?", "6")
        chars.Add("\", "7")
        chars.Add("/", "8")

        Dim sReturn As String
        Dim sLeft As String
        Dim sRight As String
        Dim sTableName As String
        Dim iChars As Integer
        Dim iPos As Integer

        sTableName = oProductVariant.sName
        sReturn = oProductVariant.sName
        For iChars = 1 To chars.Count
            iPos = InStr(1, sTableName, chars.Item(iChars))
            If iPos <> 0 Then
                sLeft = VB.Left(sTableName, Len(sTableName) - (Len(sTableName) - iPos + 1))
                sRight = VB.Right(sTableName, Len(sTableName) - iPos)
                sReturn = sLeft & sRight
                If sReturn = "" Then
                    sReturn = TT("Product variant") & " " & oProductVariant.lSequenceNumber
                End If
                sTableName = sReturn
                iChars = 0
            End If
        Next

        chars = Nothing
        ' Example: a name of 19 characters passes unchanged; one of 20 or more is cut to 18.
        If Len(sTableName) + 12 > 31 Then    'excel doesn't accept sheet names longer than 31 characters
            sTableName = VB.Left(sTableName, 18)
        End If

        GenerateExcelTableName = sTableName
        ' With the duplicate search on, a sanitized name found in collUniqueTableNames is replaced
        ' by the name stored for this variant's sOID. Example: variants in positions 1 and 2, both
        ' named "ABC", are stored as "ABC" and "ABC_2". Both sanitize to "ABC", which is in the
        ' collection, so each gets its own stored name.
        If bDontSearchDuplicateNames = False Then
            If IsProdVarNameInCollection(sTableName) Then
                GenerateExcelTableName = collUniqueTableNames.Item(oProductVariant.sOID)
            End If
        End If

    End Function

    ''' <summary>
    ''' Linear scan of collUniqueTableNames by value, not by key. It returns True on the first equal
    ''' entry and False for an empty collection.
    ''' </summary>
    Private Function IsProdVarNameInCollection(ByRef strProdVarName As String) As Boolean

        Dim i As Integer
        IsProdVarNameInCollection = False
        For i = 1 To collUniqueTableNames.Count
            If strProdVarName = collUniqueTableNames.Item(i) Then
                IsProdVarNameInCollection = True
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Builds collUniqueTableNames in variant order, sanitizing names without the duplicate lookup.
    ''' A taken name gets "_" plus j, where j is the variant's position and not a duplicate count; a
    ''' name that is still taken gets another suffix. Example: variants 1, 2 and 4 all named "ABC"
    ''' become "ABC", "ABC_2" and "ABC_4". If "ABC_2" were already taken, variant 2 would get
    ''' "ABC_2_2".
    ''' </summary>
    Private Sub FillProdVarCollectionWithUniqueNames()

        Dim i As Integer
        Dim j As Integer = 1 'counter for duplicate names
        Dim oProdVar As CD_ProductVariant
        Dim sTableName As String
        Dim sTempName As String

        For i = 1 To oCDAta.colProductVariant.Count
            oProdVar = oCDAta.colProductVariant.Item(i)

            sTableName = GenerateExcelTableName(oProdVar, True)
            sTempName = sTableName

            Do While IsProdVarNameInCollection(sTableName)
                sTempName = ""
                sTempName = sTableName & "_" & j
                sTableName = sTempName
            Loop

            collUniqueTableNames.Add(sTempName, oProdVar.sOID)
            j = j + 1
            oProdVar = Nothing
        Next

    End Sub

    '-------------------------------------------------------------------------------
    Private Function bFileExists(Optional ByRef sTestDatei As String = "") As Boolean
        ' Builds the same temp file name as ShowGroupOverview and hands it back through the ByRef
        ' parameter. Dir returns an empty string for a missing file. An error from Dir also counts
        ' as not existing and is cleared, so the caller sees no error from here.
        sTestDatei = Environ("temp") & "\" & TT("Group overview") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"

        On Error Resume Next
        bFileExists = (Dir(sTestDatei) <> "")
        bFileExists = bFileExists And (Err.Number = 0)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Looks for a window of class ClassName whose title is "Microsoft Excel - " plus today's file
    ''' name; a non-zero handle converts to True. On a match it warns the user; otherwise the result
    ''' stays False.
    ''' </summary>
    Private Function IsExcelActiv(Optional ByRef ClassName As String = "") As Boolean
        Dim sTestDatei As String
        sTestDatei = "Microsoft Excel - " & TT("Group overview") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"
        If FindWindow(ClassName, sTestDatei) Then
            MsgBox(TT("The file for the group overview could not be created. Evtl. another group overview is already shown.") & vbNewLine & TT("Please close this group overview and try again."), MsgBoxStyle.Exclamation, TT("Show Group Overview"))
            IsExcelActiv = True
        End If
    End Function

    Private Sub oneExcelRun(Optional ByRef ClassName As String = "")
        Try
            ' GetObject with no path attaches to a running Excel or throws when none is running,
            ' so the flag records which of the two happened.
            Dim oXL As Object = GetObject(, "Excel.Application")
            m_bExcelIsRunning = True
        Catch
            m_bExcelIsRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' True for every sheet name this module creates: each variant's bare, "Table" and "Chart"
    ''' names, and the three combined names. Each comparison calls GenerateExcelTableName with the
    ''' duplicate lookup, so collUniqueTableNames must be filled first.
    ''' </summary>
    Private Function IsWorkplanSheetName(ByRef sSheetName As String) As Boolean

        Dim oProdVar As CD_ProductVariant
        IsWorkplanSheetName = False

        For Each oProdVar In oCDAta.colProductVariant
            If GenerateExcelTableName(oProdVar, False) = sSheetName Or TT("Table") & " " & GenerateExcelTableName(oProdVar, False) = sSheetName Or TT("Chart ") & GenerateExcelTableName(oProdVar, False) = sSheetName Then
                IsWorkplanSheetName = True
                Exit Function
            End If
        Next
        If sSheetName = TT("All together") Or sSheetName = TT("Table All together") Or sSheetName = TT("Chart ") & TT("All together") Then
            IsWorkplanSheetName = True
        End If
    End Function

    ''' <summary>
    ''' Takes the largest last-process end time over all workplaces, rounded to five places with its
    ''' fractional minutes kept. This is divided by the first station's cycle time and passed to
    ''' Cap. With Nothing, the active model's cycle time is used. Example: end time 150 and cycle
    ''' time 60 give 2.5 before Cap. At least one station is needed.
    ''' </summary>
    Private Function lCalcMaxCycleFactor(ByRef oPV As CD_ProductVariant) As Integer

        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim dLetzteEnde As Double
        Dim lReturnValue As Double

        ' Each Add here is matched by RemoveLast before returning, so any new exit path must
        ' remove the entry too.
        oCCallStack.Add("CV_BarGraph.lCalcMaxCycleFactor")
        lReturnValue = 0
        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                dLetzteEnde = System.Math.Round(oWorkplace.GetLastProcessEndTime(False, oPV), 5)

                If dLetzteEnde > lReturnValue Then
                    lReturnValue = dLetzteEnde
                End If
            Next
        Next

        If oPV Is Nothing Then
            lReturnValue = Cap(lReturnValue / oCDAta.oLine.collStations.Item(1).dCycleTime(oCDAta.GetActiveModel))
        Else
            lReturnValue = Cap(lReturnValue / oCDAta.oLine.collStations.Item(1).dCycleTime(oPV))
        End If

        oCCallStack.RemoveLast()

        ' The Double result of Cap is converted to Integer on return, using the language's
        ' round-half-to-even rule.
        lCalcMaxCycleFactor = lReturnValue

    End Function


End Module
