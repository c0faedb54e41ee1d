Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Module modR_XlsStationAllocation
	''' <summary>
	''' Same workbook as xlBook in pShowStationAllocation; the helpers use it to reactivate the
	''' combined sheet.
	''' </summary>
	Dim xlBook1 As Microsoft.Office.Interop.Excel.Workbook 
	
	Private m_bExcelIsRunning As Boolean
	Private Declare Function FindWindow Lib "user32"  Alias "FindWindowA"(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
	''' <summary>
	''' Holds unique sheet names keyed by the variant's sOID. FillProdVarCollectionWithUniqueNames
	''' fills it before any sheet is named.
	''' </summary>
	Private collUniqueTableNames As New Collection ' global collection for unique product variant names
	
	''' <summary>
	''' Entry point. Writes one sheet per product variant and, when there is more than one variant,
	''' a combined sheet. It then saves to the temp folder and shows the file. It returns at once
	''' when today's report is already open.
	''' </summary>
	Public Sub pShowStationAllocation()
		collUniqueTableNames = New Collection
		Const cbString As String = "XLMAIN"
		' A window titled with today's report file means the file is open and saving over it would
		' fail, so the run stops after the message shown by IsExcelActiv.
		If IsExcelActiv(cbString) Then Exit Sub
		' This must run before the new Excel instance is created below, or GetObject would always
		' find one. The flag decides at the end whether Excel is left open or quit and reopened on
		' the saved file.
		Call oneExcelRun(cbString)
		
		On Error Resume Next
		Dim fNewThread As Threading.Thread
		Dim actCultureInfo As Globalization.CultureInfo
		fNewThread = Threading.Thread.CurrentThread
		actCultureInfo = fNewThread.CurrentCulture
		' Excel interop calls can fail when the thread culture differs from the installed Excel
		' language. en-US is used while the workbook is built, and the earlier culture is put back
		' after saving.
		fNewThread.CurrentCulture = New Globalization.CultureInfo("en-US")
		
		' This runs under Resume Next so that a failed creation reaches the Nothing check and
		' shows InitExcel_Error instead of going to the general handler.
		oExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
		If oExcelApp Is Nothing Then
			Call InitExcel_Error()
			Err.Clear()
			fNewThread.CurrentCulture = actCultureInfo
			Exit Sub
		Else
			If Err.Number Then Err.Clear()
		End If
		
		On Error GoTo ErrHandler ' Set up error handling.
		Dim xlBook As Microsoft.Office.Interop.Excel.Workbook
		xlBook = oExcelApp.Workbooks.Add
		' In the freshly created instance the added workbook is the only one, so this is the same
		' workbook as xlBook. The helper routines use this module-level reference to reactivate
		' the combined sheet by name.
		xlBook1 = oExcelApp.Workbooks(1)
		Dim xlSheet1 As Microsoft.Office.Interop.Excel.Worksheet
		
		Dim iSheetCount As Integer
		iSheetCount = 1
		' This must run before any sheet is named. GenerateExcelTableName looks up each variant by
		' sOID in collUniqueTableNames, and Collection.Item raises an error for a key that was
		' never added.
		FillProdVarCollectionWithUniqueNames()
		With oExcelApp
			' BTN-15314:begin
			Dim col As CD_ProductVariant
			' Sheets.Add inserts before the active sheet and activates the new one, so each sheet
			' is filled while active and the sheets the workbook started with stay at the end.
			' iSheetCount follows the order of colProductVariant and picks the relation list at
			' the same position in each workplace.
			For	Each col In oCDAta.colProductVariant
				xlBook.Sheets.Add()
				' Gets the unique sheet name prepared by FillProdVarCollectionWithUniqueNames.
				Dim objValue As String = GenerateExcelTableName(col)
				'UPGRADE_WARNING: Couldn't resolve default property of object xlBook.ActiveSheet.Name. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				xlBook.ActiveSheet.Name = objValue
				xlSheet1 = xlBook.ActiveSheet
				Call pShowStationAllocationPerVariant(xlSheet1, iSheetCount, col)
				iSheetCount = iSheetCount + 1
			Next col
			' BTN-15314:end
			
			If oCDAta.colProductVariant.Count > 1 Then
				' The combined sheet is built only for two or more variants. Every helper that
				' activates it looks it up by the same translated text, so the name given here and
				' those lookups must stay equal.
				xlBook.Sheets.Add()
				' BTN-15314:begin
				Dim objTableName As String = modS_Language.TT("All together")
				'UPGRADE_WARNING: Couldn't resolve default property of object xlBook.ActiveSheet.Name. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				xlBook.ActiveSheet.Name = objTableName
				' BTN-15314:end
				xlSheet1 = xlBook.ActiveSheet
				Dim bShowAllProductVariants As Boolean = True
				iSheetCount = iSheetCount + 1
				' iSheetCount is not used as an index here, because with bAllPV the relation lists
				' are walked one per variant.
				Call pShowStationAllocationPerVariant(xlSheet1, iSheetCount, Nothing, True)
			End If
		End With
		
		' This hides the last three sheets by position. Every sheet added above is inserted in
		' front, so these are the sheets the new workbook was created with. That holds only when
		' Excel starts new workbooks with three sheets.
		Dim wsCount As Short
		wsCount = xlBook.Sheets.Count
		Dim iLastStationSheet As Short
		iLastStationSheet = wsCount - 2 ' we have two extra sheets ( in which we print two blank lines ), which are useless in the xls printout.
		Dim iLastCapacityPartsSheet As Short
		iLastCapacityPartsSheet = wsCount - 1 ' we have a seconds extra sheet ( in which we print capacity and parts ), which are useless in the xls printout.
		Dim iLastCapacityAndPartsOverviewSheet As Short 'BTN-15295
		iLastCapacityAndPartsOverviewSheet = wsCount - 0 'BTN-15295
		Dim sWorkBook1Name As String
		Dim sWorkBook2Name As String
		Dim sWorkBook3Name As String
		sWorkBook1Name = xlBook.Sheets.Item(iLastStationSheet).Name
		sWorkBook2Name = xlBook.Sheets.Item(iLastCapacityPartsSheet).Name
		sWorkBook3Name = xlBook.Sheets.Item(iLastCapacityAndPartsOverviewSheet).Name 'BTN-15295
		xlBook.Sheets(sWorkBook1Name).Visible = False
		xlBook.Sheets(sWorkBook2Name).Visible = False
		xlBook.Sheets(sWorkBook3Name).Visible = False 'BTN-15295
		Dim sFilename As String
		' There is one file per day: the translated "Station Assignment", an underscore, and the
		' date as DD.MM.YYYY. A second run on the same day replaces the earlier file, and
		' IsExcelActiv looks for a window with this same name.
		sFilename = Environ("temp") & "\" & modS_Language.TT("Station Assignment") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"
		
		On Error Resume Next
		' bFileExists ignores its argument and checks this same dated path. The delete runs under
		' Resume Next; a failed save goes to the error handler, which reports it and quits Excel.
		If bFileExists("") Then Kill(sFilename)
		Err.Clear()
		On Error GoTo ErrHandler
		oExcelApp.ActiveWorkbook.SaveAs(sFilename)
		
		' If Excel was already running, this instance stays open and visible. Otherwise the
		' instance is quit after saving, the COM references are released, and StartExcel opens the
		' saved file.
		If m_bExcelIsRunning Then
			oExcelApp.Visible = True
			Call ReleaseComObject(oExcelApp)
			Call ReleaseComObject(xlSheet1)
			Call ReleaseComObject(xlBook)
			Call ReleaseComObject(xlBook1)
			Application.DoEvents()
			Sleep(400)
		Else
			oExcelApp.Quit() ' nach speichern beenden
			Call ReleaseComObject(oExcelApp)
			Call ReleaseComObject(xlSheet1)
			Call ReleaseComObject(xlBook)
			Call ReleaseComObject(xlBook1)
			Application.DoEvents()
			Sleep(400)
			Call StartExcel(sFilename)
		End If
		
		
		Threading.Thread.CurrentThread.CurrentCulture = actCultureInfo
		
		Dim iAnz As Integer
		' Items are removed from the end because removing by index renumbers the later items.
		For iAnz = collUniqueTableNames.Count To 1 Step -1
			collUniqueTableNames.Remove(iAnz)
		Next iAnz
		
' Normal completion also passes through here. Err.Number is then 0, so nothing is reported.
ErrHandler: ' Error-handling routine.
		If Err.Number Then
			Call gReportError("modR_XlsStationAllocation::pShowStationAllocation", Err.Number, Err.Description)
			If Not oExcelApp Is Nothing Then oExcelApp.Quit()
			Call ReleaseComObject(oExcelApp)
			Call ReleaseComObject(xlSheet1)
			Call ReleaseComObject(xlBook)
			Call ReleaseComObject(xlBook1)
			Threading.Thread.CurrentThread.CurrentCulture = actCultureInfo
		Else
		End If
	End Sub
	''' <summary>
	''' Fills one sheet. With bAllPV True, oPV is Nothing and every process of every variant is
	''' listed with the extra variant columns. Otherwise iSheetCount selects the variant's relation
	''' list in each workplace, so it must equal the variant's position in colProductVariant. The
	''' header and format helpers work on Excel's active sheet, which must be oXLSheet when they are
	''' called.
	''' </summary>
	Public Sub pShowStationAllocationPerVariant(ByRef oXLSheet As Object, ByRef iSheetCount As Integer, ByRef oPV As CD_ProductVariant, Optional ByRef bAllPV As Boolean = False)
		Dim sProcName As String = "modALB.pShowStationAllocation"
		
		Call oCApp.ShowProgress(True, 1, TT("Station Assignment"), 1, 2, TT("Excel is executed..."))
		
		'Progressbar aktualisieren
		Dim sZeilenAnzahl As Integer
		Dim iAnzSt As Integer
		Dim oWorkplace As CD_Workplace
		Dim oStation As CD_Station
		' The progress maximum is the number of workplaces on the line. The counter advances once
		' per workplace, including workplaces without a process.
		For	Each oStation In oCDAta.oLine.collStations
			sZeilenAnzahl = sZeilenAnzahl + oStation.collWorkPlace.Count
		Next oStation
		
		Call oCApp.ShowProgress(True, 0, TT("Station Assignment"), 1, sZeilenAnzahl, TT("Station allocation is generated"), TT("Processing Stations:"))
		
		Dim iZeile As Short
		' Rows 1 and 2 hold the headers, which are written at the end of this routine.
		iZeile = 3
		
		Dim iZeileStart As Short
		Dim dSum, dNComb, dMCar As Double
		Dim dTZeit As Double
		Dim dErgo As Double
		Dim iArbeiterContainer As Short
		Dim iToolsQuantity As Short
		For	Each oStation In oCDAta.oLine.collStations
			iZeileStart = iZeile
			' Station number and type go into the first row of the station block; columns A and B
			' are merged over the whole block below.
			oXLSheet.cells(iZeile, 1).Value = oStation.GetSequenceNumber
			oXLSheet.cells(iZeile, 2).Value = oStation.ProcesstypeString 'FSt.Typ
			For	Each oWorkplace In oStation.collWorkPlace ' Schleife ueber alle Arbeitsplaetze einer Station
				iAnzSt = iAnzSt + 1
				
				'Progressbar aktualisieren
				Call oCApp.ShowProgress(True, iAnzSt)
				
				'Wenn der AP einen Prozess hat...
				If oWorkplace.HasProcess Then
					
					'Wenn kein PVariante ausgewaehlt, Bruttokapazitaet in Stunden
					If (oPV Is Nothing) Then
						' Without a variant, the gross capacity of the active model is used.
						dSum = oWorkplace.GetCapacityTime(oCDAta.GetActiveModel, enumTimeType.TT_GROSS)
					Else
						dSum = oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_GROSS)
					End If
					
					If (oCDAta.GetActiveModel.dDefaultCylceTime <> 0) Then
						iArbeiterContainer = 0
						' The worker count is the gross capacity divided by the default cycle
						' time, rounded down, and is set only for stations whose type text is
						' "manual". For example, 150 over a cycle time of 60 gives 2. Other
						' stations get 0.
						If (oStation.ProcesstypeString = "manual") Then iArbeiterContainer = Int(dSum / oCDAta.GetActiveModel.dDefaultCylceTime)
					End If
					
					If (dSum <> 0) Then
						dNComb = oWorkplace.GetActiveRelWPList().GetErgomicValue() / dSum
					End If
					
					Dim iNeuZeile As Short
					iNeuZeile = iZeile
					' Workplace number and work area name share one cell on two lines.
					oXLSheet.cells(iZeile, 3).Value = CStr(oWorkplace.GetSequenceNumber) & vbLf & oWorkplace.oWorkArea.GetName
					oXLSheet.cells(iZeile, 4).Value = Str(iArbeiterContainer)
					
					If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then oXLSheet.cells(iZeile, 5).Value = oWorkplace.GetActiveRelWPList().GetErgoString
					' AnfangsBTN-15295
					If bAllPV Then
						Dim iloop As Integer
						' Writes one block of rows per variant, read from the workplace's relation
						' list at the same position as the variant in colProductVariant. Each row
						' carries the weight of its process's own variant.
						For iloop = 1 To oCDAta.colProductVariant.Count
							Dim oRelPWColl As CDR_ProcessWorkplaceCol
							oRelPWColl = oWorkplace.colRelRWList.Item(iloop).colProcessWorkPlace
							
							Dim oRLP As CDR_ProcessWorkplace
							For	Each oRLP In oRelPWColl
								Dim oProcess As CD_Process
								oProcess = oRLP.oProcess
								Call InsertAVOWerte(oExcelApp, iZeile, oProcess, dSum, oXLSheet, oProcess.oProductVariant.dWeight, Nothing, bAllPV)
								iZeile = iZeile + 1
							Next oRLP
						Next iloop
					Else
						Dim oRelPWColl As CDR_ProcessWorkplaceCol
						' A weight of 1 leaves process times unweighted on a variant sheet.
						oRelPWColl = oWorkplace.colRelRWList.Item(iSheetCount).colProcessWorkPlace
						Dim oRLP As CDR_ProcessWorkplace
						For	Each oRLP In oRelPWColl
							Dim oProcess As CD_Process
							oProcess = oRLP.oProcess
							Call InsertAVOWerte(oExcelApp, iZeile, oProcess, dSum, oXLSheet, 1, Nothing, bAllPV)
							iZeile = iZeile + 1
						Next oRLP
					End If
					' EndeBTN-15295
					
					InsertAVOWegezeit(oExcelApp, iZeile, oWorkplace, dSum, oXLSheet, bAllPV) 'BTN-15314
					' The total row follows the way-time row directly.
					iZeile = iZeile + 1
					InsertZusammenfassungStation(oExcelApp, iZeile, oWorkplace, oXLSheet, oPV, bAllPV) 'BTN-15314
					
					' Columns C to E are merged from the first process row through the total row,
					' so the workplace entries appear once per block.
					If iNeuZeile < iZeile Then
						' Verbindet die Zellen der bereits angelegen Zeile, je nach
						' VZ und Anzahl Zeilen:
						'
						Call ZellenVerbinden(oExcelApp, "C", iNeuZeile, iZeile)
						Call ZellenVerbinden(oExcelApp, "D", iNeuZeile, iZeile)
						Call ZellenVerbinden(oExcelApp, "E", iNeuZeile, iZeile)
					End If
					
					' The next workplace starts right below the total row.
					iZeile = iZeile + 1
				End If
				
				
			Next oWorkplace
			
			' Verbindungen der Spalten A und B
			If iZeileStart < iZeile - 1 Then
				' iZeile - 1 is the last total row of this station. A block of a single row is not
				' merged.
				Call ZellenVerbinden(oExcelApp, "A", iZeileStart, iZeile - 1)
				Call ZellenVerbinden(oExcelApp, "B", iZeileStart, iZeile - 1)
			End If
			
		Next oStation
		
		'Zeile 1
		BenenneErsteZeile(bAllPV)
		'Zeile 2
		BenenneZweiteZeile(bAllPV)
		'Spalten formatieren
		'Zeilen formatieren
		FormatSpaltenZeilen(bAllPV)
		'Spalten farbig hinterlegen
		FarbeSpalten(bAllPV)
		
		Call oCApp.ShowProgress(False, sZeilenAnzahl)
		
	End Sub
	
	''' <summary>
	''' Writes and merges the first header row on the active sheet. The combined sheet has two extra
	''' columns for variant name and weight, so its later headers sit two columns further right.
	''' </summary>
	Private Sub BenenneErsteZeile(Optional ByRef bAllPV As Boolean = False)
		
		oExcelApp.Range("A1:F1").Select()
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Selection.MergeCells = True
		
		If bAllPV Then
			'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			xlBook1.Sheets(TT("All together")).Activate()
			oExcelApp.Range("G1:H1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			' BTN-15314:begin
			oExcelApp.Range("J1:K1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			oExcelApp.Range("L1:M1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
		Else
			oExcelApp.Range("A1:F1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			oExcelApp.Range("G1:H1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'    'noch Formatierungen harcoded einstellen
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			oExcelApp.Range("J1:K1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'BTN-17258
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(1, 1).Value = TT("Station")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(1, 7).Value = TT("Process")
		' EndeBTN-15314
		Dim sPVText As String
		
		If bAllPV Then
			'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			xlBook1.Sheets(TT("All together")).Activate()
			sPVText = TT("Product variants")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 10).Value = VB.Left(sPVText, Len(sPVText) - 1)
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 12).Value = TT("Average process duration")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 13).Value = TT("Max. Process time")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 14).Value = TT("Max car")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 15).Value = TT("Max. Process time")
			' BTN-15314:end
			' BTN-15169:begin
			oExcelApp.Range("P1:Q1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 16).Value = TT("Part")
			oExcelApp.Range("R1:T1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 18).Value = TT("Parts bin")
			' BTN-15169:end
		Else
			oExcelApp.Range("N1:O1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			oExcelApp.Range("P1:R1").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.MergeCells. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.MergeCells = True
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			' BTN-15314:begin
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 10).Value = TT("Average process duration")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 12).Value = TT("Max car")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 13).Value = TT("Max. Process time")
			' BTN-15314:end
			' BTN-15169:begin
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 14).Value = TT("Part")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(1, 16).Value = TT("Parts bin")
			' BTN-15169:end
		End If
	End Sub
	
	''' <summary>
	''' Writes the second header row. Its column positions must match those written by
	''' InsertAVOWerteInExcel and InsertZusammenfassungStation.
	''' </summary>
	Private Sub BenenneZweiteZeile(Optional ByRef bAllPV As Boolean = False)
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 1).Value = TT("No.")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 2).Value = TT("Type")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 3).Value = TT("Area")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 4).Value = TT("Worker")
		
		If oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 5).Value = TT("Ergo")
		End If
		
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 6).Value = TT("Resources")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 7).Value = TT("No.")
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 8).Value = TT("Description")
		' BTN-15314:begin
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Cells(2, 9).Value = TT("ergonomics")
		If bAllPV Then
			'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			xlBook1.Sheets(TT("All together")).Activate()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 10).Value = TT("PV Name")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 11).Value = TT("PV %")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 12).Value = TT("Min")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 13).Value = TT("%")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 15).Value = TT("Min")
			' BTN-15314:end
			' BTN-15169:begin
			oExcelApp.Range("P2:T2").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 16).Value = TT("No.")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 17).Value = TT("Name")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 18).Value = TT("Name")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 19).Value = TT("Count")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 20).Value = TT("Supply Location")
			' BTN-15169:end
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 10).Value = TT("Min")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 11).Value = TT("%")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 13).Value = TT("Min")
			' BTN-15314:end
			' BTN-15169:begin
			oExcelApp.Range("N2:R2").Select()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Selection.verticalAlignment = xlTop
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 14).Value = TT("No.")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 15).Value = TT("Name")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 16).Value = TT("Name")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 17).Value = TT("Count")
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Cells(2, 18).Value = TT("Supply Location")
			' BTN-15169:end
		End If
	End Sub
	
	''' <summary>
	''' AutoFit must run after all values are written and before the fixed widths for J to M are
	''' set; running it later would overwrite those widths.
	''' </summary>
	Private Sub FormatSpaltenZeilen(Optional ByRef bAllPV As Boolean = False)
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("A:G").HorizontalAlignment = xlCenter
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("I:M").HorizontalAlignment = xlCenter
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().Font.size. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("A:M").Font.size = 8
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().Font.Bold. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("A:F").Font.Bold = True
		If bAllPV Then
			'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			xlBook1.Sheets(TT("All together")).Activate()
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("G:J").HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("H:J").HorizontalAlignment = xlLeft
			'BTN-17258
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("O:O").HorizontalAlignment = xlCenter
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("G:T").verticalAlignment = xlTop
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().verticalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("G:T").verticalAlignment = xlTop
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Rows.Font.size. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Rows.Font.size = 8
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Rows().Font.size. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Rows(1).Font.size = 10
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Rows().Font.Bold. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Rows(1).Font.Bold = True
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Rows().Font.Bold. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Rows(2).Font.Bold = True
		
		' Schaltet die AutoEinpassung für alle Spaten am ende ein !! sonst geht es nicht!!!
		oExcelApp.Columns.AutoFit()
		
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().ColumnWidth. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("J:M").ColumnWidth = 16
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().ColumnWidth. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("K").ColumnWidth = 10
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().ColumnWidth. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("M").ColumnWidth = 10
		' Schaltet die AutoEinpassung für alle Zeilen am ende ein !!
		oExcelApp.Rows.AutoFit()
		
		If Not oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().ColumnWidth. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Columns("I").ColumnWidth = 0
		End If
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Columns().ColumnWidth. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Columns("E").ColumnWidth = 0
	End Sub
	
	''' <summary>
	''' Header shading covers 20 columns on the combined sheet and 18 on variant sheets, matching
	''' the two layouts.
	''' </summary>
	Private Sub FarbeSpalten(Optional ByRef bAllPV As Boolean = False)
		If bAllPV Then
			'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Range().Select. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oExcelApp.Range("A1:T2").Select()
		Else
			oExcelApp.Range("A1:R2").Select()
		End If
		'UPGRADE_WARNING: Couldn't resolve default property of object oExcelApp.Selection.Interior.ColorIndex. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
		oExcelApp.Selection.Interior.ColorIndex = 15
	End Sub
	
	''' <summary>
	''' Collects the part, description, container, count and supply-location texts for one process
	''' and writes them with InsertAVOWerteInExcel. Advanced material planning goes through
	''' InsertAVOWerteNew.
	''' </summary>
	Private Sub InsertAVOWerte(ByRef oExcelApp As Object, ByVal iZeile As Short, ByRef oProcess As CD_Process, ByVal SAKapazitaet As Double, ByRef oXLSheet As Object, ByVal dPVWeight As Double, Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByRef bAllPV As Boolean = False)
		If oFeature.IsAdvMatPlan Then
			Call InsertAVOWerteNew(oExcelApp, iZeile, oProcess, SAKapazitaet, oXLSheet, dPVWeight, oProductVariant, bAllPV)
		Else ' old version standard material planning
			Dim ollMaterialRelation As New CD_MaterialRelationColl
			Dim strSide As String = ""
			Dim strParts As String = ""
			Dim strContainer As String = ""
			Dim strDescription As String = ""
			Dim strFixArea As String = ""
			Dim oMatRel As CD_MaterialRelation
			Dim oMaterialRel As CD_MaterialRelation
			' Only the first logistic part of a material opens an entry. The texts are joined with
			' line feeds so each cell holds one line per relation.
			For	Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
				If oMatRel.bIsFirstLogisticPart Then
					Call ollMaterialRelation.AddReference(oMatRel) ' keep a reference for later release
					strParts = strParts & IIf(VB.Len(strParts) > 0, vbLf, "") & oMatRel.oMaterial.sNumber
					strDescription = strDescription & IIf(VB.Len(strDescription) > 0, vbLf, "") & oMatRel.oMaterial.sName
					
					' BTN-9472
					If Not (oMatRel.collAllMatRelsForMaterial Is Nothing) And oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
						Dim oMatRelAll As CD_MaterialRelation
						For	Each oMatRelAll In oMatRel.collAllMatRelsForMaterial
							' The first logistic part itself was added above, so when the loop
							' reaches it this branch takes the Else path and uses its own
							' container without adding blank lines. Every other relation of the
							' material adds one container line plus an empty part line and an
							' empty description line.
							If Not ollMaterialRelation.IsItem(oMatRelAll.sOID) Then
								If Not (oMatRelAll.oMaterial.oContainer Is Nothing) Then
									strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRelAll.oMaterial.oContainer.sName
								Else
									strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
								End If
								strParts = strParts & IIf(VB.Len(strParts) > 0, vbLf, "")
								strDescription = strDescription & vbLf
								Call ollMaterialRelation.AddReference(oMatRelAll)
								
							Else
								If Not (oMatRel.oMaterial.oContainer Is Nothing) Then
									strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRel.oMaterial.oContainer.sName
								Else
									strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
								End If
							End If
							' Relations planned through a master take their supply location and
							' container count from the master's relation. Those counts and the
							' fixed-surface text appear in parentheses, while a relation's own
							' values appear without them.
							If oMatRelAll.bUseMasterForMaterialPlanning And Not oMatRelAll.bIsMasterForMaterialPlanning Then
								
								oMaterialRel = oMatRelAll.GetMaterialForMaterialPlanning(True)
								
								' Without a container area, no side or count line is added for
								' this relation.
								If IsSomething(oMaterialRel.oContainerArea) Then
									' A station that still has the default name "Station <number>"
									' is shown by name alone, and any other name gets its number
									' in front. Station 3 named "Station 3" gives "Station 3,
									' Left", and named "Paint" it gives "3/Paint, Left". Any side
									' other than S_LEFT is written as Right.
									If Not (oMaterialRel.oContainerArea.oStation.sName = "Station " & oMaterialRel.oContainerArea.oStation.GetStationNumber(False)) Then 'BTN-18597
										strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMaterialRel.oContainerArea.oStation.GetStationNumber(False) & "/" & oMaterialRel.oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
									Else
										strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMaterialRel.oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
									End If
									If oMatRelAll.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
										strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & TT("Fixed surface") & ")"
									Else
										strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & oMaterialRel.GetNumberOfContainers & ")"
									End If
								End If
							Else
								If Not (oMatRelAll.oContainerArea.oStation.sName = "Station " & oMatRelAll.oContainerArea.oStation.GetStationNumber(False)) Then 'BTN-18597
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMatRelAll.oContainerArea.oStation.GetStationNumber(False) & "/" & oMatRelAll.oContainerArea.oStation.sName & ", " & IIf(oMatRelAll.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								Else
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMatRelAll.oContainerArea.oStation.sName & ", " & IIf(oMatRelAll.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								End If
								If oMatRelAll.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & TT("Fixed surface")
								Else
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & oMatRelAll.GetNumberOfContainers
								End If
							End If
						Next oMatRelAll
					Else
						If Not (oMatRel.oMaterial.oContainer Is Nothing) Then
							strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRel.oMaterial.oContainer.sName
						Else
							strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
						End If
						If oMatRel.bUseMasterForMaterialPlanning And Not oMatRel.bIsMasterForMaterialPlanning Then
							oMaterialRel = oMatRel.GetMaterialForMaterialPlanning(True)
							If IsSomething(oMaterialRel.oContainerArea) Then
								If Not (oMaterialRel.oContainerArea.oStation.sName = "Station " & oMaterialRel.oContainerArea.oStation.GetStationNumber(False)) Then 'BTN-18597
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMaterialRel.oContainerArea.oStation.GetStationNumber(False) & "/" & oMaterialRel.oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								Else
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMaterialRel.oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								End If
								If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & TT("Fixed surface") & ")"
								Else
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & oMaterialRel.GetNumberOfContainers & ")"
								End If
							End If
						Else
							If Not (oMatRel.oContainerArea.oStation.sName = "Station " & oMatRel.oContainerArea.oStation.GetStationNumber(False)) Then 'BTN-18597
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMatRel.oContainerArea.oStation.GetStationNumber(False) & "/" & oMatRel.oContainerArea.oStation.sName & ", " & IIf(oMatRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							Else
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oMatRel.oContainerArea.oStation.sName & ", " & IIf(oMatRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							End If
							If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & TT("Fixed surface")
							Else
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & oMatRel.GetNumberOfContainers
							End If
						End If
					End If
				End If
			Next oMatRel
			ollMaterialRelation = Nothing
			Call InsertAVOWerteInExcel(oExcelApp, iZeile, oProcess, SAKapazitaet, oXLSheet, dPVWeight, strParts, strDescription, strContainer, strFixArea, strSide, oProductVariant, bAllPV)
		End If
	End Sub
	''' <summary>
	''' Produces the same output as the standard branch of InsertAVOWerte, except that container
	''' areas are also found through outside corners.
	''' </summary>
	Private Sub InsertAVOWerteNew(ByRef oExcelApp As Object, ByVal iZeile As Short, ByRef oProcess As CD_Process, ByVal SAKapazitaet As Double, ByRef oXLSheet As Object, ByVal dPVWeight As Double, Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByRef bAllPV As Boolean = False)
		Dim ollMaterialRelation As New CD_MaterialRelationColl
		Dim strSide As String = ""
		Dim strParts As String = ""
		Dim strContainer As String = ""
		Dim strDescription As String = ""
		Dim strFixArea  As String = ""
		Dim oMatRel As CD_MaterialRelation
		Dim oMaterialRel As CD_MaterialRelation
		Dim oContainerArea As CD_ContainerArea
		For	Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
			If oMatRel.bIsFirstLogisticPart Then
				Call ollMaterialRelation.AddReference(oMatRel) ' keep a reference for later release
				strParts = strParts & IIf(VB.Len(strParts) > 0, vbLf, "") & oMatRel.oMaterial.sNumber
				strDescription = strDescription & IIf(VB.Len(strDescription) > 0, vbLf, "") & oMatRel.oMaterial.sName
				If Not (oMatRel.collAllMatRelsForMaterial Is Nothing) And oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
					Dim oMatRelAll As CD_MaterialRelation
					For	Each oMatRelAll In oMatRel.collAllMatRelsForMaterial
						If Not ollMaterialRelation.IsItem(oMatRelAll.sOID) Then
							If Not (oMatRelAll.oMaterial.oContainer Is Nothing) Then
								strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRelAll.oMaterial.oContainer.sName
							Else
								strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
							End If
							strParts = strParts & IIf(VB.Len(strParts) > 0, vbLf, "")
							strDescription = strDescription & vbLf
							Call ollMaterialRelation.AddReference(oMatRelAll)
							
						Else
							If Not (oMatRel.oMaterial.oContainer Is Nothing) Then
								strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRel.oMaterial.oContainer.sName
							Else
								strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
							End If
						End If
						If oMatRelAll.bUseMasterForMaterialPlanning And Not oMatRelAll.bIsMasterForMaterialPlanning Then
							
							oMaterialRel = oMatRelAll.GetMaterialForMaterialPlanning(True)
							
							'BTN-17475
							oContainerArea = Nothing
							If Not (oMaterialRel.oContainerArea Is Nothing) Then
								oContainerArea = oMaterialRel.oContainerArea
							ElseIf Not (oMaterialRel.oOutsideCorner Is Nothing) Then
								oContainerArea = oMaterialRel.oOutsideCorner.oContainerArea
							End If
							
							
							If IsSomething(oContainerArea) Then
								If Not (oContainerArea.oStation.sName = "Station " & oContainerArea.oStation.GetStationNumber(False)) Then
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.GetStationNumber(False) & "/" & oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								Else
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								End If
								If oMatRelAll.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & TT("Fixed surface") & ")"
								Else
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & oMaterialRel.GetNumberOfContainers & ")"
								End If
							End If
						Else
							'BTN-17475
							oContainerArea = Nothing
							If Not (oMatRelAll.oContainerArea Is Nothing) Then
								oContainerArea = oMatRelAll.oContainerArea
							ElseIf Not (oMatRelAll.oOutsideCorner Is Nothing) Then
								oContainerArea = oMatRelAll.oOutsideCorner.oContainerArea
							End If
							
							If IsSomething(oContainerArea) Then
								If Not (oContainerArea.oStation.sName = "Station " & oContainerArea.oStation.GetStationNumber(False)) Then
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.GetStationNumber(False) & "/" & oContainerArea.oStation.sName & ", " & IIf(oMatRelAll.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								Else
									strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.sName & ", " & IIf(oMatRelAll.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
								End If
								If oMatRelAll.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & TT("Fixed surface")
								Else
									strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & oMatRelAll.GetNumberOfContainers
								End If
							End If
						End If
					Next oMatRelAll
				Else
					If Not (oMatRel.oMaterial.oContainer Is Nothing) Then
						strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "") & oMatRel.oMaterial.oContainer.sName
					Else
						strContainer = strContainer & IIf(VB.Len(strContainer) > 0, vbLf, "")
					End If
					If oMatRel.bUseMasterForMaterialPlanning And Not oMatRel.bIsMasterForMaterialPlanning Then
						oMaterialRel = oMatRel.GetMaterialForMaterialPlanning(True)
						
						'BTN-17475
						oContainerArea = Nothing
						If Not (oMaterialRel.oContainerArea Is Nothing) Then
							oContainerArea = oMaterialRel.oContainerArea
						ElseIf Not (oMaterialRel.oOutsideCorner Is Nothing) Then
							oContainerArea = oMaterialRel.oOutsideCorner.oContainerArea
						End If
						
						
						If IsSomething((oContainerArea)) Then
							If Not (oContainerArea.oStation.sName = "Station " & oContainerArea.oStation.GetStationNumber(False)) Then
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.GetStationNumber(False) & "/" & oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							Else
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.sName & ", " & IIf(oMaterialRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							End If
							If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & TT("Fixed surface") & ")"
							Else
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & "(" & oMaterialRel.GetNumberOfContainers & ")"
							End If
						End If
					Else
						'BTN-17475
						oContainerArea = Nothing
						If Not (oMatRel.oContainerArea Is Nothing) Then
							oContainerArea = oMatRel.oContainerArea
						ElseIf Not (oMatRel.oOutsideCorner Is Nothing) Then
							oContainerArea = oMatRel.oOutsideCorner.oContainerArea
						End If
						
						If IsSomething(oContainerArea) Then
							If Not (oContainerArea.oStation.sName = "Station " & oContainerArea.oStation.GetStationNumber(False)) Then
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.GetStationNumber(False) & "/" & oContainerArea.oStation.sName & ", " & IIf(oMatRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							Else
								strSide = strSide & IIf(VB.Len(strSide) > 0, vbLf, "") & oContainerArea.oStation.sName & ", " & IIf(oMatRel.eSide = enumSide.S_LEFT, TT("Left"), TT("Right"))
							End If
							If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & TT("Fixed surface")
							Else
								strFixArea = strFixArea & IIf(VB.Len(strFixArea) > 0, vbLf, "") & oMatRel.GetNumberOfContainers
							End If
						End If
					End If
				End If
			End If
		Next oMatRel
		ollMaterialRelation = Nothing
		Call InsertAVOWerteInExcel(oExcelApp, iZeile, oProcess, SAKapazitaet, oXLSheet, dPVWeight, strParts, strDescription, strContainer, strFixArea, strSide, oProductVariant, bAllPV)
	End Sub
	Private Sub InsertAVOWerteInExcel(ByRef oExcelApp As Object, ByVal iZeile As Short, ByRef oProcess As CD_Process, ByVal SAKapazitaet As Double, ByRef oXLSheet As Object, ByVal dPVWeight As Double, ByRef strParts As String, ByRef strDescription As String, ByRef strContainer As String, ByRef strFixedSurface As String, ByRef strSide As String, Optional ByRef oProductVariant As CD_ProductVariant = Nothing, Optional ByRef bAllPV As Boolean = False)
		With oExcelApp
			
			' toolsquantity
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(iZeile, 6).Value = IIf(oProcess.GetToolsQuantity > 0, oProcess.GetToolsQuantity, "")
			
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(iZeile, 7).Value = oProcess.sNR
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(iZeile, 8).Value = oProcess.sName
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(iZeile, 9).Value = oProcess.GetErgoWeight
			
			' On the combined sheet, dPVWeight is the weight of the process's own variant, so the
			' time column holds dTime weighted by it. For example, a dTime of 2.5 with weight 0.4
			' gives 1.0. The max-time column stays unweighted here. On variant sheets the caller
			' passes 1, so both times appear as recorded.
			If bAllPV Then
				'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				xlBook1.Sheets(TT("All together")).Activate()
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 10).Value = oProcess.oProductVariant.sName
				
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 11).Value = Round(oProcess.oProductVariant.dWeight, 1)
				
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 12).Value = Round(oProcess.dTime * dPVWeight, 6)
				' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 12).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				
				' The share is written only when the workplace's gross capacity is non-zero;
				' otherwise the cell stays empty. dCodeweight is divided by 100 because an Excel
				' percent format multiplies by 100 for display, so 25 is stored as 0.25 and shown
				' as 25 percent.
				If SAKapazitaet <> 0 Then
					'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
					oXLSheet.cells(iZeile, 13).Value = oProcess.dCodeweight / 100
					' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
					'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
					oXLSheet.cells(iZeile, 11).NumberFormat = modS_Language.TwoDecimalsPercentageFormat
					oXLSheet.cells(iZeile, 13).NumberFormat = modS_Language.TwoDecimalsPercentageFormat
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 14).Value = IIf(oProcess.bMaxCar, "x", "")
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 14).HorizontalAlignment = xlCenter
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells.Font. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 14).Font.Bold = True
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 15).Value = Round(oProcess.dMaxTime, 6)
				' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 15).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				
				'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				xlBook1.Sheets(TT("All together")).Activate()
				' BTN-15169:begin
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 16).Value = strParts
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 16).HorizontalAlignment = xlLeft
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 17).Value = strDescription
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 18).Value = strContainer
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 19).Value = strFixedSurface
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 19).HorizontalAlignment = xlCenter
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 20).Value = strSide
				' BTN-15169:end
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 10).Value = Round(oProcess.dTime * dPVWeight, 6)
				' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 10).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				
				' The same rule applies as on the combined sheet: no share is written without
				' gross capacity.
				If SAKapazitaet <> 0 Then
					'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
					oXLSheet.cells(iZeile, 11).Value = oProcess.dCodeweight / 100
					' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
					'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
					oXLSheet.cells(iZeile, 11).NumberFormat = modS_Language.TwoDecimalsPercentageFormat
				End If
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 12).Value = IIf(oProcess.bMaxCar, "x", "")
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 12).HorizontalAlignment = xlCenter
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells.Font. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 12).Font.Bold = True
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 13).Value = Round(oProcess.dMaxTime * dPVWeight, 6)
				' 09.09.05: wegen Report III: Vorgabe eines Zahlenformates
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 13).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 14).Value = strParts
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 14).HorizontalAlignment = xlLeft
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 15).Value = strDescription
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 16).Value = strContainer
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 17).Value = strFixedSurface
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().HorizontalAlignment. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 17).HorizontalAlignment = xlCenter
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(iZeile, 18).Value = strSide
			End If
		End With
	End Sub
	
	''' <summary>
	''' Writes the walk-time or idle-time row that follows a workplace's process rows, marked with
	''' "+" in the process-number column. The value is the workplace's weighted way time.
	''' </summary>
	Private Sub InsertAVOWegezeit(ByRef oExcel As Object, ByVal SaZeile As Integer, ByVal oWorkplace As CD_Workplace, ByVal SAKapazitaet As Double, ByRef oXLSheet As Object, Optional ByRef bAllPV As Boolean = False)
		With oExcel
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 7).Value = "+"
			
			Dim sName As String
			Dim sType As enumStationType
			Dim eTimeSumType As enumTimeSumType
			' With the PMS feature, the label depends on the workplace name, which must be exactly
			' "Werker" or "Maschine"; any other name leaves the label cell empty.
			If oFeature.IsPMS Then
				sName = oWorkplace.sName
				Select Case sName
					Case "Werker"
						'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
						oXLSheet.cells(SaZeile, 8).Value = TT("Walk Time")
					Case "Maschine"
						'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
						oXLSheet.cells(SaZeile, 8).Value = TT("Idle time")
				End Select
			Else
				' Process types other than manual and automatic get no label, only the time.
				Select Case oWorkplace.GetProcessType
					Case enumStationType.ST_MANU
						'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
						oXLSheet.cells(SaZeile, 8).Value = TT("Walk Time")
					Case enumStationType.ST_AUTO
						'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
						oXLSheet.cells(SaZeile, 8).Value = TT("Idle time")
				End Select
			End If
			
			' The combined sheet fills only column L. On variant sheets the way time goes into
			' both J and M, the time and max-time columns.
			If bAllPV Then
				'UPGRADE_WARNING: Couldn't resolve default property of object xlBook1.Sheets().Activate. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				xlBook1.Sheets(TT("All together")).Activate()
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 9).Value = ""
				' BTN-15314:begin
				' BTN-15169:begin
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 12).Value = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 12).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 9).Value = ""
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 10).Value = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 10).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 13).Value = oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED)
				'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
				oXLSheet.cells(SaZeile, 13).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
				' EndeBTN-15314
			End If
		End With
	End Sub
	
	''' <summary>
	''' Writes the bold total row of a workplace: weighted, max-car and unweighted net time.
	''' </summary>
	Private Sub InsertZusammenfassungStation(ByRef oExcelApp As Object, ByVal SaZeile As Integer, ByVal oWorkplace As CD_Workplace, ByRef oXLSheet As Object, ByRef oPV As CD_ProductVariant, ByRef bAllPV As Boolean)
		' oXLSheet as worksheet
		
		
		Dim dCapWeighted As Double
		If oPV Is Nothing Then
			dCapWeighted = oWorkplace.GetCapacityTime(oCDAta.GetActiveModel, enumTimeType.TT_NET)
		Else
			dCapWeighted = oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_NET)
		End If
		
		Dim dSuma As Double
		Dim dSumb As Double
		Dim dSumc As Double
		
		Dim oProcess As CD_Process
		Dim oPVRel As CD_ProductVariant
		' A variant sheet needs oPV. When it is Nothing the active model is used, and because oPV
		' is ByRef the caller's variable is replaced as well.
		If Not bAllPV Then
			If oPV Is Nothing Then
				Call gDebugStop("Function call invalid! if not bAllPV a product variant must be specified" & vbNewLine & "Use active Model instead...")
				oPV = oCDAta.GetActiveModel
			End If
			dSumb = oWorkplace.GetRWPListBysOID(oPV.sOID).GetNetTime(enumTimeSumType.TST_WEIGHTED)
			dSuma = oWorkplace.GetRWPListBysOID(oPV.sOID).GetNetTime(enumTimeSumType.TST_UNWEIGHTED)
			dSumc = oWorkplace.GetRWPListBysOID(oPV.sOID).GetNetTime(enumTimeSumType.TST_MAXCAR)
		Else
			' Across all variants, only the weighted sum is multiplied by each variant's weight;
			' unweighted and max-car times are plain sums. Weights 0.6 and 0.4 with weighted net
			' times 10 and 20 give 0.6*10 + 0.4*20 = 14.
			For	Each oPVRel In oCDAta.colProductVariant
				'hier nur die erste SpalteFrage: zweite nicht gewichtet ist Summe, dritte gewichtet ist Mittelwert
				dSumb = dSumb + (oWorkplace.GetRWPListBysOID(oPVRel.sOID).GetNetTime(enumTimeSumType.TST_WEIGHTED) * oPVRel.dWeight)
				dSuma = dSuma + oWorkplace.GetRWPListBysOID(oPVRel.sOID).GetNetTime(enumTimeSumType.TST_UNWEIGHTED)
				dSumc = dSumc + oWorkplace.GetRWPListBysOID(oPVRel.sOID).GetNetTime(enumTimeSumType.TST_MAXCAR)
			Next oPVRel
		End If
		
		Dim oExcelApp1 As Object
		oExcelApp1 = oExcelApp
		
		' The combined sheet puts the weighted time in L, max car in N and unweighted in O. A
		' variant sheet uses J, L and M.
		If bAllPV Then
			xlBook1.Sheets(TT("All together")).Activate()
			
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 8).Value = TT("total")
			' Begin BTN-18597 [Start]
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 12).Value = Round(dSumb, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 12).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 14).Value = Round(dSumc, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 14).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 15).Value = Round(dSuma, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 15).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			
			
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.Rows().Font.Bold. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.Rows(SaZeile).Font.Bold = True
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 8).Value = TT("total")
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 10).Value = Round(dSumb, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 10).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 12).Value = Round(dSumc, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 12).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().Value. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 13).Value = Round(dSuma, 6)
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.cells().NumberFormat. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.cells(SaZeile, 13).NumberFormat = modS_Language.ThreeDecimalDigitsFormat
			' Ende BTN-15169, begin BTN-15314
			'UPGRADE_WARNING: Couldn't resolve default property of object oXLSheet.rows().Font.Bold. Click for more: 'FD1C8D9A-AE30-45C9-98AA-DD17ED1DB358'
			oXLSheet.rows(SaZeile).Font.Bold = True
			' End BTN-15314
		End If
		oExcelApp1 = Nothing
	End Sub
	
	Public Sub InitExcel_Error()
		MsgBox(TT("Excel could not be initialized!") & vbNewLine & TT("Please check if excel is installed correctly."))
	End Sub
	' BTN-15314: begin
	Private Function GenerateExcelTableName(ByRef oProductVariant As CD_ProductVariant, Optional ByRef bDontSearchDuplicateNames As Boolean = False) As String
		Dim collIllChars As New Collection ' collection for invalid characters in excel tablenames
		collIllChars.Add(":", "1")
		collIllChars.Add("'", "2")
		collIllChars.Add("*", "3")
		collIllChars.Add("[", "4")
		collIllChars.Add("]", "5")
		collIllChars.Add("?", "6")
		collIllChars.Add("\", "7")
		collIllChars.Add("/", "8")
		
		Dim strProdVarName As String = oProductVariant.sName
		Dim strObjValue As String
		strObjValue = oProductVariant.sName
		
		Dim CharChk As Integer
		Dim loop1 As Integer
		' Each pass removes one listed character and restarts the scan, because setting loop1 to 0
		' makes Next resume at 1. "A/B:C" becomes "AB:C" and then "ABC". The loop ends only after
		' a full pass finds none of the characters.
		For loop1 = 1 To collIllChars.Count
			CharChk = InStr(1, strProdVarName, CStr(collIllChars.Item(loop1)))
			If CharChk Then
				Dim temp1, temp2 As String
				' temp1 keeps the CharChk - 1 characters before the match and temp2 keeps
				' everything after it, so only that one character is dropped.
				temp1 = Left(strProdVarName, Len(strProdVarName) - (Len(strProdVarName) - CharChk + 1))
				temp2 = Right(strProdVarName, Len(strProdVarName) - CharChk)
				strObjValue = temp1 & temp2
				' A name made only of listed characters would leave an empty sheet name, so the
				' variant's sequence number gives a fallback.
				If strObjValue = "" Then
					strObjValue = modS_Language.TT("Product variant") & " " & CStr(oProductVariant.lSequenceNumber)
				End If
				strProdVarName = strObjValue
				loop1 = 0
			End If
		Next loop1
		
		collIllChars = Nothing
		
		' Names longer than 19 characters are cut to 18. This leaves room for a "_n" suffix from
		' FillProdVarCollectionWithUniqueNames within Excel's 31-character sheet-name limit. A
		' 25-character name becomes 18 characters, while one of 19 is kept whole.
		If Len(strProdVarName) + 12 > 31 Then
			strProdVarName = Left(strProdVarName, 18)
		End If
		
		GenerateExcelTableName = strProdVarName
		' Every cleaned name was either stored for this variant or already stored for an earlier
		' one. The lookup by sOID then returns the suffixed name when two variants clean to the
		' same text.
		If Not bDontSearchDuplicateNames Then
			If IsProdVarNameInCollection(strProdVarName) Then
				GenerateExcelTableName = collUniqueTableNames.Item(oProductVariant.sOID)
			End If
		End If
	End Function
	
	''' <summary>
	''' Linear search over the stored names; returns True on the first match.
	''' </summary>
	Private Function IsProdVarNameInCollection(ByRef strProdVarName As String) As Boolean
		Dim bIsInColl As Boolean = False
		Dim iAnz As Integer
		For iAnz = 1 To collUniqueTableNames.Count
			If strProdVarName = collUniqueTableNames.Item(iAnz) Then
				bIsInColl = True
				Exit For
			End If
		Next iAnz
		Return bIsInColl
	End Function
	
	''' <summary>
	''' Gives every variant a sheet name that differs from all the names stored before it.
	''' </summary>
	Private Sub FillProdVarCollectionWithUniqueNames()
		Dim iLoop1 As Integer
		' Emptied first so that names from an earlier run cannot count as clashes.
		For	iLoop1 = collUniqueTableNames.Count To 1 Step -1
			collUniqueTableNames.Remove(iLoop1)
		Next iLoop1
		
		Dim oProdVar As CD_ProductVariant
		Dim strProdVarName As String
		Dim strHelpName As String
		Dim suffix As Integer
		suffix = 1
		
		For iLoop1 = 1 To oCDAta.colProductVariant.Count
			oProdVar = oCDAta.colProductVariant.Item(iLoop1)
			strProdVarName = GenerateExcelTableName(oProdVar, True)
			strHelpName = strProdVarName
			' The suffix counts variants, not clashes, so it matches the variant's position. Two
			' variants both named "Body" give "Body" and "Body_2". If "Body_2" is already taken,
			' the loop appends again and gives "Body_2_2", repeating until the name is unused.
			While IsProdVarNameInCollection(strProdVarName)
				strHelpName = ""
				strHelpName = strProdVarName & "_" & CStr(suffix)
				strProdVarName = strHelpName
			End While
			' The key is sOID, so every variant needs a distinct sOID, because Collection.Add
			' raises an error on a repeated key. When no clash occurred, strHelpName still holds
			' the cleaned name from above.
			collUniqueTableNames.Add(strHelpName, oProdVar.sOID)
			suffix = suffix + 1
			oProdVar = Nothing
		Next iLoop1
		
	End Sub
	' BTN-15314: end
	
		
	Public Function bFileExists(Optional ByRef sTestDatei As String = "") As Boolean
		' The argument is always replaced by today's report path, so callers get that path back
		' through the ByRef parameter. Dir returns an empty string when the file is missing.
		sTestDatei = Environ("temp") & "\" & modS_Language.TT("Station Assignment") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"
		On Error Resume Next 'disable error handling
		bFileExists = (Dir(sTestDatei) <> "") And (Err.Number = 0)
		If Err.Number <> 0 Then Err.Clear()
		On Error GoTo 0 'enable error handling
	End Function
	
	''' <summary>
	''' Returns True only when a top-level window of the given class has the exact title Excel uses
	''' for today's report file. Another Excel window, or a report from another day, is not
	''' detected.
	''' </summary>
	Private Function IsExcelActiv(Optional ByRef ClassName As String = "") As Boolean
		Dim TestObj As Object
		Dim WndName As String
		On Error Resume Next
		TestObj = GetObject(, "Excel.Application")
		If Err.Number <> 0 Then Err.Clear()
		On Error GoTo 0
		WndName = "Microsoft Excel - " & modS_Language.TT("Station Assignment") & "_" & VB6.Format(Now, "DD.MM.YYYY") & ".xls"
		' FindWindow returns a window handle, which is non-zero when a matching window is found.
		If FindWindow(ClassName, WndName) Then
			MsgBox(modS_Language.TT("The file for the station assignment could not be created. Evtl. another station assignment is already shown.") & vbCrLf & modS_Language.TT("Please close this group overview and try again."), MsgBoxStyle.Exclamation, modS_Language.TT("Show Station assignment"))
			IsExcelActiv = True
		End If
	End Function
	
	''' <summary>
	''' GetObject without a path raises an error when no Excel instance is running; the result is
	''' kept in m_bExcelIsRunning.
	''' </summary>
	Private Sub oneExcelRun(Optional ByRef ClassName As String = "")
		Dim ExcelObj As Object
		On Error Resume Next
		ExcelObj = GetObject(, "Excel.Application")
		If Err.Number = 0 Then
			m_bExcelIsRunning = True
		Else
			m_bExcelIsRunning = False
			Err.Clear()
		End If
		On Error GoTo 0
	End Sub
	
End Module
