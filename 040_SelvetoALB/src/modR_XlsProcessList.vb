' Builds an Excel workbook that lists the processes of each product variant, with one sheet per
' variant and an "All together" sheet when there are several, then saves it under a dated name in
' the temp folder and shows it. gShowProcessList drives the run. It stops if a window for today's
' list is already open, records whether Excel was already running, and fills collUniqueTableNames
' with one distinct sheet name per variant, keyed by its sOID. It then calls
' gShowProcessListPerVariant once for each sheet. The formatting helpers work through oExcelApp's
' current selection, so they reach the right sheet only because each newly added sheet is the
' active one.
Imports Microsoft.Office.Interop.Excel
Imports System.Threading
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module modR_XlsProcessList

  ''' <summary>
  ''' Set by oneExcelRun before the new instance is created. True leaves the new instance visible;
  ''' False quits it and reopens the saved file through StartExcel.
  ''' </summary>
  Private m_bExcelIsRunning As Boolean

  ''' <summary>
  ''' Returns a nonzero window handle when a top-level window matches both the class name and the
  ''' exact title; IsExcelActiv uses it to detect an open list.
  ''' </summary>
  Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
            (ByVal lpClassName As String, ByVal lpWindowName As String) _
            As Integer
  ''' <summary>
  ''' Maps each variant's sOID key to a sheet name that no other variant uses.
  ''' FillProdVarCollectionWithUniqueNames fills it, GenerateExcelTableName reads it, and L0 empties
  ''' it so the next run can add the same keys again.
  ''' </summary>
  Private collUniqueTableNames As New Collection

  ''' <summary>
  ''' Runs the whole export. Once the culture has been switched, it is restored on every exit: at
  ''' the early InitExcel_Error return, or at L0, which is reached on success as well as on error.
  ''' </summary>
  Sub gShowProcessList()

    'EXCEL initialisieren (Anwendung, Datei, Tabelle)
    Dim sExcelClassName As String = "XLMAIN"
    ' A window titled with today's file name means that path is already open in Excel, so saving
    ' over it would clash; the user is warned and nothing is created.
    If IsExcelActiv(sExcelClassName) = True Then 'welche Excel-Instanz darf da laufen
      Exit Sub
    End If
    'Liaison auf eine Excel-Instanz
    Call oneExcelRun(sExcelClassName) 'Welche Excel-Instanz darf da ablaufen?

    Dim oProdVar As CD_ProductVariant
    Dim oXlsSht As Worksheet
    Dim iRowExc, iAction As Short
    Dim sSheetName As String

    On Error Resume Next
    'Create new EXCEL Instanz
    Dim ctCurrent As System.Threading.Thread = Thread.CurrentThread
    Dim ciSave As System.Globalization.CultureInfo = ctCurrent.CurrentCulture
    ' Excel automation runs under the en-US culture, and ciSave keeps the caller's culture so it
    ' can be restored afterwards.
    ctCurrent.CurrentCulture = New System.Globalization.CultureInfo("en-US")

    oExcelApp = New Microsoft.Office.Interop.Excel.Application()

    If IsSomething(oExcelApp) = False Then
      Call InitExcel_Error()
      Thread.CurrentThread.CurrentCulture = ciSave
      Exit Sub
    End If
    On Error GoTo L0
    If oExcelApp Is Nothing Then
      MsgBox(TT("Error in gShowProcessList"), MsgBoxStyle.Critical, TT("Error!"))
    End If

    'EXCEL initialisieren (Anwendung, Datei, Tabelle)
    Dim oWkb As Microsoft.Office.Interop.Excel.Workbook = oExcelApp.Workbooks.Add
    Dim lVarNr As Integer = 1

    'Kollektion mit Namen für Arbeitsblattregister füllen, die nur einmal existieren
    'ansonsten werden die Namen aufgrund eines Fehlers überschrieben
    Call FillProdVarCollectionWithUniqueNames()

    With oExcelApp
      ' Sheets.Add with no arguments inserts the new sheet before the active one and activates it.
      ' ActiveSheet is therefore the sheet just added, and the variant sheets end up in reverse
      ' order, ahead of the sheets the workbook started with.
      For Each oProdVar In oCDAta.colProductVariant
        oWkb.Sheets.Add()
        Dim bDontSearchDupllicate As Boolean = False
        ' With duplicate search switched on, the name is taken from collUniqueTableNames, so two
        ' variants with the same name still get distinct sheet names, as Excel requires.
        sSheetName = GenerateExcelTableName(oProdVar, bDontSearchDupllicate)
        oWkb.ActiveSheet.Name = sSheetName
        oXlsSht = oWkb.ActiveSheet
        Call gShowProcessListPerVariant(oXlsSht, oProdVar)
      Next
      ' The combined sheet is only added when there are two or more variants.
      ' gShowProcessListPerVariant recognises it by its translated name, not by the variant that
      ' is passed in.
      If oCDAta.colProductVariant.Count > 1 Then
        oWkb.Sheets.Add()
        sSheetName = TT("All together")
        oWkb.ActiveSheet.Name = sSheetName
        oXlsSht = oWkb.ActiveSheet
        Call gShowProcessListPerVariant(oXlsSht, oProdVar)
      End If
    End With

    Call oCApp.ShowProgress(False, 0)

    'Hidden all Hilfssheets
    Dim iGesAnzTabs As Short = oWkb.Sheets.Count

    ' The last three positions are taken to be the workbook's starting sheets, pushed to the end
    ' by the inserts above. With N sheets in total, indexes N-2, N-1 and N are hidden.
    Dim iHelpSheet1 As Short = iGesAnzTabs - 2
    Dim iHelpSheet2 As Short = iGesAnzTabs - 1
    Dim iHelpSheet3 As Short = iGesAnzTabs - 0

    Dim Sheet5, Sheet6, Sheet7 As String
    Sheet5 = oWkb.Sheets(iHelpSheet1).Name
    Sheet6 = oWkb.Sheets(iHelpSheet2).Name
    Sheet7 = oWkb.Sheets(iHelpSheet3).Name

    oWkb.Sheets.Item(Sheet5).Visible = False
    oWkb.Sheets.Item(Sheet6).Visible = False
    oWkb.Sheets.Item(Sheet7).Visible = False

    ' The same dated path is rebuilt by bFileExists and matched by the window title in
    ' IsExcelActiv, so all three must stay in step.
    Dim sFileDatei As String = Environ("temp") & "\" & TT("Process List") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"

    On Error Resume Next
    oWkb.Application.DisplayAlerts = False
    Dim sDatei As String = ""
    ' bFileExists writes the same path into sDatei and reports whether the file exists. An earlier
    ' list from the same day is deleted so SaveAs can use the name, and any error from the delete
    ' is cleared and ignored.
    If bFileExists(sDatei) = True Then
      Kill(sFileDatei)
    End If
    oWkb.Application.DisplayAlerts = True
    If Err.Number <> 0 Then
      Err.Clear()
    End If

    On Error GoTo L0

    oExcelApp.ActiveWorkbook.SaveAs(sFileDatei, AccessMode:=XlSaveAsAccessMode.xlNoChange)

    ' If Excel was already running, the user's session is kept and the new instance is simply made
    ' visible. Otherwise the automation instance is closed and the saved file is opened again
    ' through StartExcel.
    If m_bExcelIsRunning = True Then
      oExcelApp.Visible = True
      ReleaseComObject(oExcelApp)
      ReleaseComObject(oWkb)
      ReleaseComObject(oXlsSht)
      System.Windows.Forms.Application.DoEvents()
      Call Sleep(400)
    Else
      'Gray Current Process List and show new
      oExcelApp.Quit()
      ReleaseComObject(oExcelApp)
      ReleaseComObject(oWkb)
      ReleaseComObject(oXlsSht)
      System.Windows.Forms.Application.DoEvents()
      Sleep(400)
      Call StartExcel(sFileDatei)
    End If

' Reached on success and on error. It restores the culture and empties collUniqueTableNames from
' the last index down, so each removal leaves the indexes still to be visited in place.
L0:
    Thread.CurrentThread.CurrentCulture = ciSave
    For iAction = collUniqueTableNames.Count To 1 Step -1
      collUniqueTableNames.Remove(iAction)
    Next
    If Err.Number <> 0 Then
      Call gReportError("modR_XlsProcessList::pShowProcessList", Err.Number, Err.Description, msgStyle:=(MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)) : Exit Sub
    End If

  End Sub

  ''' <summary>
  ''' Fills one sheet. Row 1 is the header; data rows start at row 2, with column A numbering them
  ''' 1, 2, 3. A Sum row below the last process holds the totals of max time and time. Nothing as
  ''' the variant lists all variants, a sheet named "All together" also lists all variants, and
  ''' otherwise only the given variant's processes are written. Colours and final formatting go
  ''' through oExcelApp's selection, so oXLSheet must be the active sheet.
  ''' </summary>
  Private Sub gShowProcessListPerVariant(ByRef oXLSheet As Object, ByRef oProductVariant As CD_ProductVariant)
    Dim iRowExc As Integer = 2, iIndex As Integer, iRow As Integer, iRowNeuSpalte As Integer = 0
    Dim oPro As CD_Process, oProdVar As CD_ProductVariant, oTool As CD_Tool
    Dim dTime, dMaxTime As Double
    Dim dGesamtTime As Double = 0
    Dim dGesamtMaxTime As Double = 0
    Dim i As Integer, strMaterial As String = "", sError As String
    Dim oMR As CD_MaterialRelation
    Dim oCont As CD_Container, sErgoValue As String


    With oExcelApp
      If oProductVariant Is Nothing Then
        iRowNeuSpalte = 0
        For Each oProductVariant In oCDAta.colProductVariant
          For Each oPro In oProductVariant.collProcessGraph
            'RefreshProgressBar
            Call oCApp.ShowProgress(True, iRowExc, TT("Process List"), , iRowNeuSpalte, TT("The Process list is generated in Microsoft Excel"), TT("Processing Precedence List:"))
            ' Banding: even rows get colour 15 in column A and colour 19 across B:K, while odd
            ' rows only colour column A.
            If iRowExc Mod 2 = 0 Then
              Call lZellenFaerben(15, "A" & iRowExc)
              Call lZellenFaerben(19, "B" & iRowExc & ":" & "K" & iRowExc)
            Else
              Call lZellenFaerben(15, "A" & iRowExc)
            End If

            ' Running totals for the Sum row, added up over every process written to this sheet.
            dGesamtTime += oPro.dTime
            dGesamtMaxTime += oPro.dMaxTime

            oXLSheet.cells(iRowExc, 1).Value = iRowExc - 1

            oXLSheet.cells(iRowExc, 2).Value = oPro.sName

            If oPro.bAuto = True Then
              oXLSheet.cells(iRowExc, 3).Value = TT("Auto")
            Else
              oXLSheet.cells(iRowExc, 3).Value = TT("Manu")
            End If
            oXLSheet.cells(iRowExc, 4).Value = oPro.dValueAdding
            oXLSheet.cells(iRowExc, 5).Value = oPro.dMaxTime
            oXLSheet.cells(iRowExc, 5).NumberFormat = ThreeDecimalDigitsFormat
            oXLSheet.cells(iRowExc, 6).Value = oPro.dCodeweight / 100
            oXLSheet.cells(iRowExc, 6).NumberFormat = "0%"
            oXLSheet.cells(iRowExc, 7).Value = oPro.dTime
            oXLSheet.cells(iRowExc, 7).NumberFormat = ThreeDecimalDigitsFormat

            oXLSheet.cells(iRowExc, 8).Value = oPro.oWorkArea.GetName()

            For Each oMR In oPro.oContainerBunch.collMaterialRelation
              If IsSomething(oMR.oMaterial) = True Then
                strMaterial = strMaterial & oMR.oMaterial.sName & vbCrLf
              End If
            Next

            oXLSheet.cells(iRowExc, 9).Value = strMaterial

            strMaterial = ""
            sError = ""

            For Each oTool In oPro.dictTools.Values()
              strMaterial = strMaterial & oTool.sName & vbCrLf
            Next

            oXLSheet.cells(iRowExc, 10).Value = strMaterial
            If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
              oXLSheet.cells(iRowExc, 11).Value = oPro.GetErgoString
            End If
            strMaterial = ""
            sError = ""
            iRowExc += 1
          Next
        Next
      Else
        iRowNeuSpalte = 0
        ' iRowNeuSpalte holds the number of data rows. It serves as the progress total and places
        ' the footer formatting ranges.
        iRowNeuSpalte = oProductVariant.collProcessGraph.Count

        If oXLSheet.Name.ToString = TT("All together") Then
          iRowNeuSpalte = 0
          For Each oProductVariant In oCDAta.colProductVariant
            ' For the combined sheet the row count is the sum over all variants, e.g. 4 and 3
            ' processes give 7 data rows.
            iRowNeuSpalte += oProductVariant.collProcessGraph.Count
          Next
          For Each oProductVariant In oCDAta.colProductVariant
            For Each oPro In oProductVariant.collProcessGraph

              'RefreshProgressBar
              Call oCApp.ShowProgress(True, iRowExc, TT("Process List"), , iRowNeuSpalte, TT("The Process list is generated in Microsoft Excel"), TT("Processing Precedence List:"))

              If iRowExc Mod 2 = 0 Then
                Call lZellenFaerben(15, "A" & iRowExc)
                Call lZellenFaerben(19, "B" & iRowExc & ":" & "K" & iRowExc)
              Else
                Call lZellenFaerben(15, "A" & iRowExc)
              End If

              dGesamtTime += oPro.dTime
              dGesamtMaxTime += oPro.dMaxTime

              oXLSheet.cells(iRowExc, 1).Value = iRowExc - 1

              oXLSheet.cells(iRowExc, 2).Value = oPro.sName
              If oPro.bAuto = True Then
                oXLSheet.cells(iRowExc, 3).Value = TT("Auto")
              Else
                oXLSheet.cells(iRowExc, 3).Value = TT("Manu")
              End If
              ' Value adding and code weight are stored as percent numbers, so they are divided by
              ' 100 for the 0% format; e.g. 35 becomes 0.35 and shows as 35%.
              oXLSheet.cells(iRowExc, 4).Value = oPro.dValueAdding / 100
              oXLSheet.cells(iRowExc, 4).NumberFormat = "0%"
              oXLSheet.cells(iRowExc, 5).Value = oPro.dMaxTime
              oXLSheet.cells(iRowExc, 5).NumberFormat = ThreeDecimalDigitsFormat
              oXLSheet.cells(iRowExc, 6).Value = oPro.dCodeweight / 100
              oXLSheet.cells(iRowExc, 6).NumberFormat = "0%"
              oXLSheet.cells(iRowExc, 7).Value = oPro.dTime
              oXLSheet.cells(iRowExc, 7).NumberFormat = ThreeDecimalDigitsFormat

              oXLSheet.cells(iRowExc, 8).Value = oPro.oWorkArea.GetName()

              'Schleife für Materialien
              iIndex = 1
              ' Only relations that have a material and are the first logistic part are listed,
              ' one per line. The trailing line feed is cut once the counter reaches the relation
              ' count; e.g. with three relations where the first and third qualify, "A" LF "C" LF
              ' becomes "A" LF "C".
              For Each oMR In oPro.oContainerBunch.collMaterialRelation
                If IsSomething(oMR.oMaterial) = True Then
                  If oMR.bIsFirstLogisticPart = True Then
                    strMaterial = strMaterial & oMR.oMaterial.sName & vbLf
                  End If
                  If iIndex = oPro.oContainerBunch.collMaterialRelation.Count And Right(strMaterial, 1) = vbLf Then
                    strMaterial = Left(strMaterial, Len(strMaterial) - 1)
                  End If
                  iIndex += 1
                End If
              Next

              oXLSheet.cells(iRowExc, 9).Value = strMaterial

              strMaterial = ""
              sError = ""
              'Schleife für Ressourcen
              i = 1
              ' Tool names are joined with line feeds, and the last one drops its trailing line
              ' feed; e.g. T1 and T2 give T1 LF T2.
              For Each oTool In oPro.dictTools.Values()
                strMaterial = strMaterial & oTool.sName & vbLf
                If i = oPro.dictTools.Count Then
                  strMaterial = Left(strMaterial, Len(strMaterial) - 1)
                End If
                i += 1
              Next

              oXLSheet.cells(iRowExc, 10).Value = strMaterial
              If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
                oXLSheet.cells(iRowExc, 11).Value = oPro.GetErgoString
              End If
              strMaterial = ""
              sError = ""
              iRowExc += 1
            Next
          Next
        Else
          For Each oPro In oProductVariant.collProcessGraph

            'RefreshProgressBar
            Call oCApp.ShowProgress(True, iRowExc, TT("Process List"), , iRowNeuSpalte, TT("The Process list is generated in Microsoft Excel"), TT("Processing Precedence List:"))

            If iRowExc Mod 2 = 0 Then
              Call lZellenFaerben(15, "A" & iRowExc)
              Call lZellenFaerben(19, "B" & iRowExc & ":" & "K" & iRowExc)
            Else
              Call lZellenFaerben(15, "A" & iRowExc)
            End If

            dGesamtTime += oPro.dTime
            dGesamtMaxTime += oPro.dMaxTime

            oXLSheet.cells(iRowExc, 1).Value = iRowExc - 1

            oXLSheet.cells(iRowExc, 2).Value = oPro.sName
            If oPro.bAuto = True Then
              oXLSheet.cells(iRowExc, 3).Value = TT("Auto")
            Else
              oXLSheet.cells(iRowExc, 3).Value = TT("Manu")
            End If
            oXLSheet.cells(iRowExc, 4).Value = oPro.dValueAdding / 100
            oXLSheet.cells(iRowExc, 4).NumberFormat = "0%"
            oXLSheet.cells(iRowExc, 5).Value = oPro.dMaxTime
            oXLSheet.cells(iRowExc, 5).NumberFormat = ThreeDecimalDigitsFormat
            oXLSheet.cells(iRowExc, 6).Value = oPro.dCodeweight / 100
            oXLSheet.cells(iRowExc, 6).NumberFormat = "0%"
            oXLSheet.cells(iRowExc, 7).Value = oPro.dTime
            oXLSheet.cells(iRowExc, 7).NumberFormat = ThreeDecimalDigitsFormat

            oXLSheet.cells(iRowExc, 8).Value = oPro.oWorkArea.GetName()

            'Schleife für Materialien
            iIndex = 1
            For Each oMR In oPro.oContainerBunch.collMaterialRelation
              If IsSomething(oMR.oMaterial) = True Then
                If oMR.bIsFirstLogisticPart = True Then
                  strMaterial = strMaterial & oMR.oMaterial.sName & vbLf
                End If
                If iIndex = oPro.oContainerBunch.collMaterialRelation.Count And Right(strMaterial, 1) = vbLf Then
                  strMaterial = Left(strMaterial, Len(strMaterial) - 1)
                End If
                iIndex += 1
              End If
            Next

            oXLSheet.cells(iRowExc, 9).Value = strMaterial

            strMaterial = ""
            sError = ""
            'Schleife für Ressourcen
            i = 1
            For Each oTool In oPro.dictTools.Values()
              strMaterial = strMaterial & oTool.sName & vbLf
              If i = oPro.dictTools.Count Then
                strMaterial = Left(strMaterial, Len(strMaterial) - 1)
              End If
              i += 1
            Next

            oXLSheet.cells(iRowExc, 10).Value = strMaterial
            If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
              oXLSheet.cells(iRowExc, 11).Value = oPro.GetErgoString
            End If
            strMaterial = ""
            sError = ""
            iRowExc += 1
          Next
        End If
      End If
      ' iRowExc now points one past the last data row, so the totals go directly below the list.
      oXLSheet.cells(iRowExc, 2).Value = TT("Sum:")
      oXLSheet.cells(iRowExc, 5).Value = dGesamtMaxTime
      oXLSheet.cells(iRowExc, 5).NumberFormat = ThreeDecimalDigitsFormat
      oXLSheet.cells(iRowExc, 7).Value = dGesamtTime
      oXLSheet.cells(iRowExc, 7).NumberFormat = ThreeDecimalDigitsFormat
      'Column Width
      strMaterial = "A" & iRowNeuSpalte + 2 & ":" & "K" & iRowNeuSpalte + 2
      .Range(strMaterial).Select()
      .Selection.Interior.Pattern = xlSolid
      strMaterial = "2:" & iRowNeuSpalte + 2
      .Rows(strMaterial).Select()
      .Selection.rows.AutoFit
      .Selection.verticalAlignment = xlCenter
      strMaterial = "A1:" & "K" & iRowNeuSpalte + 2
      .Range(strMaterial).Activate()
      Call Borders()
      Call lFormatiereSpalten()
      Call lFuelleKopfzeile()
      Call lTextformatKopfzeile()
      Call lZellenFaerben(15, "A1:K1")
    End With
  End Sub

  ''' <summary>
  ''' Draws thin automatic lines for every border index from 1 to 12 on columns A:K of the active
  ''' sheet. Both diagonals are reset to none in each pass, so after the loop they have no lines
  ''' even though their indexes are in the range.
  ''' </summary>
  Private Sub Borders()
    ' Horizontale Rahmen
    With oExcelApp
      .Columns("A:K").Select()
      For i As Short = 1 To 12
        .Selection.Borders(i).LineStyle = xlContinuous
        .Selection.Borders(i).Weight = xlThin
        .Selection.Borders(i).ColorIndex = xlAutomatic
        .Selection.Borders(xlDiagonalDown).LineStyle = xlNone
        .Selection.Borders(xlDiagonalUp).LineStyle = xlNone
      Next
    End With
  End Sub

  ''' <summary>
  ''' Sets alignment and widths for columns A:K of the active sheet. Autofit runs first and the
  ''' fixed widths that follow overwrite it for D to G, J and K.
  ''' </summary>
  Private Sub lFormatiereSpalten()
    Dim sEigenschaftOhne As String

    With oExcelApp
      ' Standardformatierung
      .Columns("A:K").HorizontalAlignment = xlCenter
      .Columns("B:B").HorizontalAlignment = xlLeft
      .Columns("I:J").HorizontalAlignment = xlLeft

      ' Spaltenbreiten
      .Columns("A:K").Columns.AutoFit ' Spalten buffen

      ' Spalte "Kapazitäten"
      .Columns("A:J").verticalAlignment = xlCenter
      .Columns("D:D").ColumnWidth = 7.9
      .Columns("E:E").ColumnWidth = 7.29
      .Columns("F:F").ColumnWidth = 7.9
      .Columns("G:G").ColumnWidth = 6
      .Columns("K:K").ColumnWidth = 4

      'Spalte "Ressource" ist von Eigenschaft EigenschaftOhne abhängig
      If sEigenschaftOhne = "" Then
        .Columns("J:J").ColumnWidth = 13.5
      Else
        .Cells(1, 26).Value = sEigenschaftOhne
        .Columns("Z:Z").Select()
        .Selection.Columns.AutoFit()
        .Columns("J:J").ColumnWidth = .Columns("Z:Z").ColumnWidth
      End If

      'Spalten "Gefordert" "Geplant" bei keinem Ergonomiemodul ausblenden
      If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) = False Then
        ' A width of 0 hides column K when ergonomics is off, which matches the header and data
        ' cells left empty in that case.
        .Columns("K").ColumnWidth = 0.0
      End If
    End With
  End Sub

  ''' <summary>
  ''' Writes the translated header texts into row 1 of the active sheet; column 11 only gets its
  ''' header when ergonomics is on.
  ''' </summary>
  Private Sub lFuelleKopfzeile()
    With oExcelApp
      .Cells(1, 1).Value = TT("No.")
      .Cells(1, 2).Value = TT("Description")
      .Cells(1, 3).Value = TT("Type")
      .Cells(1, 4).Value = TT("Value Adding Percen-tage")
      .Cells(1, 5).Value = TT("Max. pro-cess-time")
      .Cells(1, 6).Value = TT("Option weight")
      .Cells(1, 7).Value = TT("Pro-cess duration")
      .Cells(1, 8).Value = TT("Area")
      .Cells(1, 9).Value = TT("Material")
      .Cells(1, 10).Value = TT("Resources")
      If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
        .Cells(1, 11).Value = "Ergo"
      End If
    End With
  End Sub

  ''' <summary>
  ''' Makes the header row bold and wraps its text, so the longer labels span several lines in the
  ''' narrow fixed-width columns.
  ''' </summary>
  Private Sub lTextformatKopfzeile()
    With oExcelApp
      .Range("A1:K1").Select()
      .Selection.Font.Bold = True
      .Selection.WrapText = True
      .Selection.Orientation = 0
      .Selection.ShrinkToFit = False
      .Selection.MergeCells = False
    End With
  End Sub

  ''' <summary>
  ''' Colours a range given in A1 notation on the active sheet with an Excel palette colour index
  ''' and a solid pattern. Because it selects the range, it changes the current selection.
  ''' </summary>
  Private Sub lZellenFaerben(ByRef iFarbe As Short, ByRef sText As String)
    With oExcelApp
      .Range(sText).Select()
      .Selection.Interior.ColorIndex = iFarbe
      .Selection.Interior.Pattern = xlSolid
      .Selection.Interior.PatternColorIndex = xlAutomatic
    End With
  End Sub

  ''' <summary>
  ''' Makes a sheet name from the variant name. It removes the characters listed in uebung and
  ''' shortens long names; unless bDontSearchDuplicateNames is True, it then swaps in the name
  ''' stored for the variant's sOID in collUniqueTableNames.
  ''' </summary>
  Private Function GenerateExcelTableName(ByRef oProductVariant As CD_ProductVariant _
                                          , Optional ByRef bDontSearchDuplicateNames As Boolean = False) As String
    Dim uebung As New Collection
    'String aufbereiten für Tabellenblattnamen
    'Sonderzeichen müssen in EXCEL Tabellenblattnamen vermieden werden
    '31 ist die maximale Zeichenanzahl für EXCEL-Tabellenblattnamen
    uebung.Add(":", "1")
    uebung.Add("'", "2")
    uebung.Add("*", "3")
    uebung.Add("[", "4")
    uebung.Add("]", "5")
    uebung.Add("?", "6")
    uebung.Add("\", "7")
    uebung.Add("/", "8")

    Dim iIndex, iFound As Integer, ProdVarName, ProdVarNameNeu, Sonderzeichen As String
    ProdVarName = oProductVariant.sName
    ProdVarNameNeu = oProductVariant.sName
    For iIndex = 1 To uebung.Count
      iFound = InStr(1, ProdVarName, uebung.Item(iIndex))
      If iFound <> 0 Then
        ' Left keeps the iFound - 1 characters before the hit and Right keeps the characters after
        ' it, so exactly one occurrence is dropped; e.g. "A/B:C" loses ':' and becomes "A/BC",
        ' then loses '/' and becomes "ABC".
        Sonderzeichen = Left(ProdVarName, Len(ProdVarName) - (Len(ProdVarName) - iFound + 1))
        ProdVarName = Right(ProdVarName, Len(ProdVarName) - iFound)
        ProdVarNameNeu = Sonderzeichen & ProdVarName
        ' If stripping leaves nothing, e.g. a name that was only "?", the translated "Product
        ' variant" plus the sequence number is used instead.
        If ProdVarNameNeu = "" Then
          ProdVarNameNeu = TT("Product variant") & " " & oProductVariant.lSequenceNumber
        End If
        ProdVarName = ProdVarNameNeu
        ' Setting the index to 0 makes Next restart at the first listed character, so every
        ' occurrence of every listed character is gone before the loop ends.
        iIndex = 0
      End If
    Next
    uebung = Nothing
    ' Names longer than 19 characters are cut to 18; e.g. a 25-character name keeps its first 18.
    If Len(ProdVarName) + 12 > 31 Then ProdVarName = Left(ProdVarName, 18)
    GenerateExcelTableName = ProdVarName
    If bDontSearchDuplicateNames = False Then
      ' When some variant produced this stripped name, the lookup returns the entry stored under
      ' this variant's own sOID, e.g. "Line_2" for the second variant named "Line".
      If IsProdVarNameInCollection(ProdVarName) = True Then
        GenerateExcelTableName = collUniqueTableNames.Item(oProductVariant.sOID)
        Exit Function
      End If
    End If
  End Function

  ''' <summary>
  ''' Searches the stored sheet names by value rather than by key, returning at the first match.
  ''' </summary>
  Private Function IsProdVarNameInCollection(ByRef strProdVarName As String) As Boolean
    Dim iIndex As Integer

    IsProdVarNameInCollection = False

    For iIndex = 1 To collUniqueTableNames.Count
      If strProdVarName = collUniqueTableNames.Item(iIndex) Then
        IsProdVarNameInCollection = True
        Exit Function
      End If
    Next

  End Function

  ''' <summary>
  ''' Gives each variant a sheet name that no earlier variant uses. lName counts variants, not
  ''' clashes, so a clashing name gets the variant's position as a suffix: A, B, A become A, B, A_3.
  ''' A suffixed name that clashes again gets another suffix. The collection must be empty at the
  ''' start, since keys are sOIDs and adding an existing key raises an error.
  ''' </summary>
  Private Sub FillProdVarCollectionWithUniqueNames()
    Dim i As Integer, lName As Integer = 1
    Dim temp As CD_ProductVariant
    Dim sName1st As String
    Dim sName As String

    For i = 1 To oCDAta.colProductVariant.Count
      temp = oCDAta.colProductVariant.Item(i)
      sName1st = GenerateExcelTableName(temp, True)
      sName = sName1st
      Do While IsProdVarNameInCollection(sName1st) = True
        sName = ""
        sName = sName1st & "_" & lName
        sName1st = sName
      Loop
      collUniqueTableNames.Add(sName, temp.sOID)
      lName += 1
      temp = Nothing
    Next
  End Sub

  ''' <summary>
  ''' Ignores whatever is passed in and overwrites sTestDatei with the temp path of today's list.
  ''' Returns True only when Dir finds that file without raising an error.
  ''' </summary>
  Public Function bFileExists(Optional ByRef sTestDatei As String = "") As Boolean

    sTestDatei = Environ("temp") & "\" & TT("Process List") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"

    On Error Resume Next
    bFileExists = (Dir(sTestDatei) <> "") And (Err.Number = 0)

    If Err.Number <> 0 Then
      Err.Clear()
    End If
    On Error GoTo 0 ' Standardfehlerprogramm
  End Function

  ''' <summary>
  ''' Returns True, after warning the user, when a window of the given class carries the title Excel
  ''' shows for today's list file; otherwise it returns False.
  ''' </summary>
  Private Function IsExcelActiv(Optional ByRef ClassName As String = "") As Boolean
    'Die Prozeduren zum Überprüfen ob ProzessList im Modul ProcessList schon erzeugt
    'und EXCEL-Applikation öffnet!!
    Dim e As Object, App As String
    ' Wenn kein Objekt da ist, kein Beinbruch!
    On Error Resume Next
    e = GetObject(Class:="Excel.Application")
    If Err.Number <> 0 Then Err.Clear()
    On Error GoTo 0 ' Standardfehlerprogramm

    App = "Microsoft Excel - " & TT("Process List") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"
    If FindWindow(ClassName, App) <> 0 Then
      MsgBox(TT("The file for the process list could not be created. Evtl. another process list is already shown.") & vbCrLf & _
             TT("Please close this group overview and try again."), _
             vbOKOnly Or vbExclamation, _
              TT("Show Process List"))
      IsExcelActiv = True
    End If
  End Function

  ''' <summary>
  ''' GetObject with only a class succeeds only when an Excel instance is already running, so its
  ''' outcome sets m_bExcelIsRunning; a failure is cleared and not reported.
  ''' </summary>
  Private Sub oneExcelRun(Optional ByRef ClassName As String = "")
    'Die Prozeduren zum Überprüfen ob ProzessList im Modul ProcessList schon erzeugt
    'und EXCEL-Applikation öffnet!!
    Dim e As Object
    ' Wenn kein Objekt da ist, kein Beinbruch!
    On Error Resume Next
    e = GetObject(Class:="Excel.Application")
    If Err.Number = 0 Then
      m_bExcelIsRunning = True
    Else
      Err.Clear()
      m_bExcelIsRunning = False
    End If
    On Error GoTo 0 ' Standardfehlerprogramm
  End Sub

End Module
