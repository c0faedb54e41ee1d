' Helpers for driving Excel through late-bound COM objects: constants that mirror Excel
' enumeration values and palette colour indices, a column-number-to-letter conversion, opening a
' workbook file through the shell, merging one column's cells across a row range, and releasing
' COM references. Option Strict Off lets the Object-typed Excel calls compile late-bound.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices


Module modS_ExcelFunctions
	
	'Konstante für die Positionierung von Zellinhalten
    Public Const xlTop As Short = -4160
    Public Const xlCenter As Short = -4108
    Public Const xlLeft As Short = -4131

    Public Const xlSolid As Short = 1

    Public Const xlAutomatic As Short = -4105

    Public Const xlNone As Short = -4142
    Public Const xlContinuous As Short = 1
    Public Const xlThin As Short = 2

    Public Const xlDiagonalDown As Short = 5
    Public Const xlDiagonalUp As Short = 6

    Public Const xlValue As Short = 2

    '---- Signalfarben ---------
    Public Const XLS_SCHWARZ As Short = 1
    Public Const XLS_WEISS As Short = 2
    Public Const XLS_GRUEN As Short = 10
    Public Const XLS_MITTELGRAU As Short = 16
    Public Const XLS_GELB As Short = 27
    Public Const XLS_BLAU As Short = 32
    Public Const XLS_TUERKIS As Short = 42
    '---- Signalfarben ---------

    Public Function gGetSpaltenName(ByVal iBelegteStationen As Short) As String
        Dim sString As String

        ' Each branch covers one block of 26 columns: the prefix letter names the block, and Chr(n
        ' - offset + 64) maps the remainder 1 to 26 onto A to Z. Example: 30 is over 26, so the
        ' result is "A" & Chr(30 - 26 + 64) = "A" & Chr(68) = "AD". Proper names come out for 1
        ' through 390 (NZ).
        If iBelegteStationen > 364 Then
            sString = "N" & Chr(iBelegteStationen - 364 + 64)
        ElseIf iBelegteStationen > 338 Then
            sString = "M" & Chr(iBelegteStationen - 338 + 64)
        ElseIf iBelegteStationen > 312 Then
            sString = "L" & Chr(iBelegteStationen - 312 + 64)
        ElseIf iBelegteStationen > 286 Then
            sString = "K" & Chr(iBelegteStationen - 286 + 64)
        ElseIf iBelegteStationen > 260 Then
            sString = "J" & Chr(iBelegteStationen - 260 + 64)
        ElseIf iBelegteStationen > 234 Then
            sString = "I" & Chr(iBelegteStationen - 234 + 64)
        ElseIf iBelegteStationen > 208 Then
            sString = "H" & Chr(iBelegteStationen - 208 + 64)
        ElseIf iBelegteStationen > 182 Then
            sString = "G" & Chr(iBelegteStationen - 182 + 64)
        ElseIf iBelegteStationen > 156 Then
            sString = "F" & Chr(iBelegteStationen - 156 + 64)
        ElseIf iBelegteStationen > 130 Then
            sString = "E" & Chr(iBelegteStationen - 130 + 64)
        ElseIf iBelegteStationen > 104 Then
            sString = "D" & Chr(iBelegteStationen - 104 + 64)
        ElseIf iBelegteStationen > 78 Then
            sString = "C" & Chr(iBelegteStationen - 78 + 64)
        ElseIf iBelegteStationen > 52 Then
            sString = "B" & Chr(iBelegteStationen - 52 + 64)
        ElseIf iBelegteStationen > 26 Then
            sString = "A" & Chr(iBelegteStationen - 26 + 64)
        Else
            ' Example: 3 gives Chr(67) = "C".
            sString = Chr(iBelegteStationen + 64)
        End If
        gGetSpaltenName = sString
    End Function


    Public Sub StartExcel(ByVal sExcelDatei As String)
        Dim TaskId As Integer

        ' The main form's window handle becomes the parent window for ShellExecute.
        TaskId = oCApp.frmmain.Handle.ToInt32

        ' The "open" verb starts whatever application is associated with the file, and 5 is the
        ' Win32 show-window value SW_SHOW.
        ShellExecute(TaskId, "open", sExcelDatei, "", "", 5)

    End Sub

    Public Sub ZellenVerbinden(ByRef oExcelApp As Object, ByVal sSpalte As String, ByVal iVonZeile As Short, ByVal iBisZeile As Short)
        Dim sString As String

        With oExcelApp
            ' Builds an A1 address such as "B3:B7". The merge and alignment below act on
            ' Selection, so they depend on this Select happening first.
            sString = sSpalte & iVonZeile & ":" & sSpalte & iBisZeile
            .Range(sString).Select()
            .Selection.MergeCells = 2

            .Selection.HorizontalAlignment = xlCenter
            .Selection.verticalAlignment = xlCenter
        End With
    End Sub

    Public Sub ReleaseComObject(ByRef oExcelRef As Object)
        Try
            ' ReleaseComObject returns the remaining reference count, so the loop repeats until
            ' none are left. Any exception is swallowed, and Finally always clears the caller's
            ' variable through ByRef.
            While Marshal.ReleaseComObject(oExcelRef) > 0
            End While
        Catch
        Finally
            oExcelRef = Nothing
        End Try
    End Sub
End Module
