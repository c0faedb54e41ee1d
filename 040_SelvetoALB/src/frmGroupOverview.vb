' Shows an Excel chart in two stacked OLE areas with Close and Print buttons below, and keeps the
' form at least 2600 twips tall. The Excel helpers recolour a pair of chart series, scale and
' style the value axis from the model's default cycle time, and build a labelled, bordered table
' on sheet "Tabelle2". Printing needs the shared oExcelApp to be set and cmdprint.Tag to hold a
' key that the workbook's Charts collection accepts.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Office.Interop


Partial Friend Class frmGroupOverview
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
		Me.Close()
		
	End Sub
	
	Private Sub cmdprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdprint.Click
		'Summary:printet die graphik auf dem drucker
		
		If Not oExcelApp Is Nothing Then
			' FormatHeader runs before printout so its changes are already applied to the chart
			' that gets printed.
			FormatHeader(oExcelApp)
			' The chart is looked up by the value stored in cmdprint.Tag, so the Tag must be set
			' before Print is clicked.
			oExcelApp.Application.Charts.Item(Me.cmdprint.Tag).printout()
		End If
		
	End Sub
	
	Private Sub frmGroupOverview_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		oCApp.gCenterForm(Me)
        TW(Me, ToolTip1)
		Me.Icon = oCApp.frmmain.Icon
		
	End Sub

	''' <summary>
	''' Series i gets colour Farbe1 and series i+1 gets Farbe2, so a series numbered i+1 must exist
	''' on the active chart.
	''' </summary>
	Private Sub Faerben(ByRef oExcel As Object, ByRef i As Short, ByRef Farbe1 As Short, ByRef Farbe2 As Short)
		'Summary: Rahmt und färbt den punkt und balken neu ein
		'
		' Arguments:
		' i: Nummer des Balkens
		' Farbe1: Farbe des Balkens
		' Farbe2: Farbe des Punktes
		
		With oExcel
			' The formatting lines below act on the current selection, so each series is selected
			' before it is styled.
			.ActiveChart.SeriesCollection(i).Select()
			
			'Balken neu einfärben
			.Selection.Border.Weight = xlThin
			.Selection.Border.LineStyle = - 4105 'xlAutomatic
			.Selection.Shadow = False
			.Selection.invertifnegative = False
			.Selection.Interior.ColorIndex = Farbe1
			.Selection.Interior.Pattern = xlSolid
			
			.ActiveChart.SeriesCollection(i + 1).Select()
			.Selection.Border.Weight = xlThin
			.Selection.Border.LineStyle = - 4105 'xlAutomatic
			.Selection.Shadow = False
			.Selection.invertifnegative = False
			.Selection.Interior.ColorIndex = Farbe2
			.Selection.Interior.Pattern = xlSolid
		End With
		
		
	End Sub
	
	''' <summary>
	''' Returns the address "A1:&lt;col&gt;5", where &lt;col&gt; is column STAbelegt counted from A
	''' as zero. For example, 3 gives "A1:D5", and 30 gives a=1, Chr(65)="A" and Chr(30+65-26)="E",
	''' so "A1:AE5". A negative value fits neither branch and returns Nothing.
	''' </summary>
	Private Function STAbelegtFestlegen(ByRef STAbelegt As Short) As String
		'Summary: LEgt fest, in welche Spalte welche Statisionen geschrieben werden
		'Die Spalten A bis E sind genützt
		'
		'ItemHistory: 13.10.98 wenn mehr als 130 Stationen geht das Makro auf Fehler im Balkendiagramm
		
		Dim a As Short = Int(STAbelegt / 26)
		
		If a > 0 Then
			STAbelegtFestlegen = "A1:" & Chr(64 + a) & Chr(STAbelegt + 65 - a * 26) & "5"
			
		ElseIf a = 0 Then 
			STAbelegtFestlegen = "A1:" & Chr(STAbelegt + 65) & "5"
			
		End If
		
	End Function
	
	Private Sub DrawHilfslinien(ByRef oExcel As Object, ByVal MaxKap As Single, ByVal STAbelegt As Short)
		'Summary:zeichnet und formatiert die Hilfslinien
		'
		' Arguments:
		' oExcel: Referenz auf Excel Application
		' STABelegt: Anzahl bereits beschriebener Tabellen
		
		Dim sZelle As String
		'Wertebezeichnungen auf x-Achse schreiben
		
		'************ Hilfslinien ****************************************************
		Dim max As Single
        With oExcel.application
            ' The top value is MaxKap cycle times; MaxKap must be non-zero because the units below
            ' divide by it.
            max = oCDAta.GetActiveModel.dDefaultCylceTime * MaxKap

            'Hilfslinien hinzufügen
            .ActiveChart.Axes(2S).HasMajorGridlines = True
            .ActiveChart.Axes(2S).HasMinorGridlines = True
            .ActiveChart.Axes(2S).MajorGridlines.Select()
            .ActiveChart.Axes(2S).MinimumScale = 0
            ' This leaves 10% headroom; with cycle time 60 and MaxKap 3, max is 180 and the axis
            ' ends at 198.
            .ActiveChart.Axes(2S).MaximumScale = max * 1.1
            ' The minor unit is a tenth of one cycle time, 6 in that example.
            .ActiveChart.Axes(2S).MinorUnit = max / MaxKap / 10
            ' The major unit is one cycle time, so each major gridline marks a whole multiple of
            ' it (60, 120, 180).
            .ActiveChart.Axes(2S).MajorUnit = max / MaxKap
            .ActiveChart.Axes(2S).Crosses = xlAutomatic
            .ActiveChart.Axes(2S).ReversePlotOrder = False
            .ActiveChart.Axes(2S).ScaleType = -4132 'xlLinear

            .ActiveChart.Axes(2S).MinorGridlines.Select()
            .Selection.Border.ColorIndex = XLS_SCHWARZ
            .Selection.Border.Weight = xlThin
            .Selection.Border.LineStyle = xlContinuous

            .ActiveChart.Axes(2S).MajorGridlines.Select()
            ' Major gridlines are drawn red and thick so they stand out against the thin black
            ' minor lines.
            .Selection.Border.ColorIndex = 3
            .Selection.Border.Weight = 4
            .Selection.Border.LineStyle = xlContinuous

            .ActiveChart.Axes(2S).Select()
            .Selection.TickLabels.NumberFormat = "0.000"
            'Hilfslinien formatieren
            '*****************************************************************************

            sZelle = STAbelegtFestlegen(STAbelegt)

            .sheets("Tabelle2").Select()
            ' Rows 2 to 5 of column A hold the row labels; the range from STAbelegtFestlegen
            ' covers row 1 through row 5.
            .cells(2, 1).Value = TT("Walk Time")
            .cells(3, 1).Value = TT("NVA-portion")
            .cells(4, 1).Value = TT("VA-option rate")
            .cells(5, 1).Value = TT("VA-Percentage")
            .Range(sZelle).Select()

            ' Excel border indexes 7 to 12 are the left, top, bottom and right edges plus the
            ' inside vertical and horizontal lines, so the range gets a full grid.
            For i As Short = 7 To 12
                .Selection.Borders(i).LineStyle = xlContinuous
                .Selection.Borders(i).Weight = xlThin
            Next

            .Range(sZelle).Select()
            With .Selection
                .HorizontalAlignment = xlCenter
                .verticalAlignment = 1
                .WrapText = False
                .Orientation = 0
                .ShrinkToFit = False
                .MergeCells = False
            End With
            ' All columns of the range are narrowed first, and then column A is widened again to
            ' fit the labels, so this order matters.
            .Selection.ColumnWidth = 5.29

            'Spaltenbreite ändern
            .Columns("A:A").ColumnWidth = 11.29
            ' The header row gets bold white text on grey.
            .rows("1:1").Select()

            .Selection.Font.Bold = True
            .Selection.Font.ColorIndex = XLS_WEISS
            .Selection.Interior.ColorIndex = XLS_MITTELGRAU
            .Selection.Interior.Pattern = xlSolid
            .Selection.Interior.PatternColorIndex = xlAutomatic

            .cells(2, 1).Select()
            ' Each label cell in column A gets its own fill colour index.
            .Selection.Interior.ColorIndex = 6
            .Selection.Interior.Pattern = xlSolid
            .Selection.Interior.PatternColorIndex = xlAutomatic

            .cells(3, 1).Select()
            With .Selection.Interior
                .ColorIndex = 6
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With

            .cells(4, 1).Select()
            With .Selection.Interior
                .ColorIndex = 3
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With

            .cells(5, 1).Select()
            With .Selection.Interior
                .ColorIndex = 41
                .Pattern = xlSolid
                .PatternColorIndex = xlAutomatic
            End With
        End With
	End Sub
	
	Private Sub frmGroupOverview_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' Below 2600 twips the layout is skipped; setting the height raises Resize again, and the
		' layout then runs at the minimum size.
		If VB6.PixelsToTwipsY(Me.Height) >= 2600 Then
			'Positionen der Einzelnen Recktecke berechnen
			OLE1.SetBounds(CInt(VB6.TwipsToPixelsX(30)), CInt(VB6.TwipsToPixelsY(30)), CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 60)), CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - 30 - VB6.PixelsToTwipsY(OLE2.Height) - 30 - VB6.PixelsToTwipsY(cmdclose.Height) - 30)))
			' OLE2 keeps its own height and sits 30 twips below OLE1. OLE1 was sized first to
			' leave room for OLE2, the buttons and four 30-twip gaps.
			OLE2.SetBounds(CInt(VB6.TwipsToPixelsX(30)), CInt(VB6.TwipsToPixelsY(30 + VB6.PixelsToTwipsY(OLE1.Height) + 30)), OLE1.Width, 0, CType(BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width, BoundsSpecified))
			' Close is right-aligned 30 twips below OLE2, so it depends on OLE2 being placed
			' first.
			cmdclose.SetBounds(CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 30 - VB6.PixelsToTwipsX(cmdclose.Width))), CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(OLE2.Top) + VB6.PixelsToTwipsY(OLE2.Height) + 30)), 0, 0, CType(BoundsSpecified.X Or BoundsSpecified.Y, BoundsSpecified))
			' Print sits 60 twips left of Close on the same top.
			cmdprint.SetBounds(CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdclose.Left) - 60 - VB6.PixelsToTwipsX(cmdprint.Width))), cmdclose.Top, 0, 0, CType(BoundsSpecified.X Or BoundsSpecified.Y, BoundsSpecified))
		Else
			Me.Height = CInt(VB6.TwipsToPixelsY(2600))
		End If
	End Sub
	
	
	Private Sub frmGroupOverview_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		
	End Sub
End Class
