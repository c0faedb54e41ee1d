Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Translation table keyed by original text. Lookups here return entries and do not translate.
''' </summary>
Friend Class C_TranslatableTextColl
    Implements System.Collections.IEnumerable

    'lokale Variable, um Auflistung zu halten
    Private mCol As Collection

    'Diese Funktion übersetzt nicht !!!
    '--> keine Übersetzung in der Collklasse
    Public Function IsText(ByVal sText As String) As Boolean

        ' Collection keys ignore case, so originals that differ only in case share one entry.
        IsText = mCol.Contains(sText)

    End Function

    Public Function Add(ByVal sOriginal As String, ByVal sTranslated As String) As C_TranslatableText

        'neues Element erzeugen
        Dim objNewMember As C_TranslatableText

        'Hinzufügen der Eigenschaften zur Auflistung
        If Len(sOriginal) = 0 Then
            Exit Function
        End If

        If IsText(sOriginal) Then
            Exit Function
        End If

        objNewMember = New C_TranslatableText
        objNewMember.sOriginal = sOriginal
        objNewMember.sTranslated = sTranslated

        mCol.Add(objNewMember, sOriginal)

        'Rückgabewert festlegen
        Add = objNewMember
        objNewMember = Nothing
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As C_TranslatableText
        Get
            'wird verwendet, um einen Member der Auflistung zu beziehen
            'der Parameter vntIndexKey enthält entweder einen Zahlenwert oder
            'eine Sortierzeichenfolge.
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        'Um die Verwendung der Prozedur Next in der for-each-Ansage zu ermöglichen
        GetEnumerator = mCol.GetEnumerator()
    End Function

    Private Sub Class_Initialize()

        mCol = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()

        mCol = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate()
        MyBase.Finalize()
    End Sub


    'Wird bei Programmstart aufgerufen.Anschliessend was im alten Code in modMain geschah
    Public Function Init() As Boolean
        ' Must stay paired with the RemoveLast at Exit_Function.
        oCCallStack.Add("CTTColl.Init")

        Dim objLanguageFile As IO.StreamReader
        Dim strKorrFile As String
        Dim strFileName As String
        Dim strFile As String
        Dim strOrig As String
        Dim strTrans As String
        Dim strActPath As String

        Init = False

        'dauerhafte Abhaengigkeit der Dateiinstallation im Debugmodus von Pfad zum RXX4-Verzeichnis
        'sowohl die Sprachdateien als auch die ErrorFiles werden beim Install im RXX4-Verzeichnis abgelegt
        If gIsRunningInIDE() Then
            ' In the IDE the files are taken from RLG beside the application folder; otherwise
            ' from the RLG_Path setting.
            strActPath = (My.Application.Info.DirectoryPath & "\..\RLG")
        Else
            strActPath = gGetKeyValue("Software\selveto\ergoplan\common", "RLG_Path", _
                                 HKEY_LOCAL_MACHINE, My.Application.Info.DirectoryPath, True)
        End If
        ' The language ID is inserted in hex. Example: 1033 is &H409, giving epbalancing0409.rlg;
        ' 1031 gives epbalancing0407.rlg.
        strFileName = gFPrint("epbalancing0%1.rlg", _
                              Hex(oCApp.lLanguageID))

        strKorrFile = gAddDirSep(strActPath) & strFileName

        If Not IO.File.Exists(strKorrFile) Then

            ' For 1031 and 1033 a missing file is not replaced by the English one. Other IDs fall
            ' back to English or stop with a message.
            Select Case oCApp.lLanguageID
                Case 1031  'Deutsch
                Case 1033  'englisch
                Case Else
                    'Kein File geladen -> englisches File versuchen
                    strKorrFile = gAddDirSep(strActPath) & "epbalancing0409.rlg"
                    If Not IO.File.Exists(strKorrFile) Then

                        Dim tstr As String
                        tstr = "Sprachumschaltung wegen fehlender Sprachdatei nicht moeglich!" & vbCrLf & vbCrLf
                        tstr = tstr & "Language switching not possible because of missing language file!" & vbCrLf & vbCrLf
                        tstr = tstr & "(" & strKorrFile & ")"
                        MsgBox(tstr)

                        GoTo Exit_Function
                    End If
            End Select
        End If

        ' From here on a failing statement does not stop Init; execution continues with the next
        ' statement.
        On Error Resume Next

        'Originale Sprachdatei öffnen
        objLanguageFile = New System.IO.StreamReader(strKorrFile, System.Text.Encoding.Default)

        'Kopfdaten einlesen
        'System-Labels werden erzeugt
        strTrans = objLanguageFile.ReadLine()
        strOrig = objLanguageFile.ReadLine()

        If Not IsNumeric(Right(strTrans, 4)) Then
            strTrans = "Sprachumschaltung wegen falschem Format der Sprachdatei nicht moeglich!" & vbCrLf
            strTrans = strTrans & "Language switching not possible because of wrong format of language file!"
            MsgBox(strTrans)
            objLanguageFile.Close()
            GoTo Exit_Function
        End If

        ' The remaining lines come in pairs: the first line of each pair is passed as the key and
        ' the second as the translation. The loop ends when ReadLine returns Nothing.
        Do
            strTrans = objLanguageFile.ReadLine()
            strOrig = objLanguageFile.ReadLine()

            oCApp.colText.Add(strTrans, strOrig)

        Loop Until strTrans Is Nothing

        objLanguageFile.Close()

        'Korrektur-Sprachdatei öffnen (wenn vorhanden)

        strFileName = gFPrint("customized%1.rlg", _
                              VB6.Format(Hex(oCApp.lLanguageID), "0000"))
        ' The customized name pads the ID to four digits; for example, 1031 gives
        ' customized0407.rlg. If the file is missing, only the base file applies.
        strFile = gAddDirSep(strActPath) & strFileName
        If Not IO.File.Exists(strFile) Then
            Init = True
            GoTo Exit_Function
        End If

        objLanguageFile = New System.IO.StreamReader(strFile, System.Text.Encoding.Default)

        'Kopfdaten einlesen
        strTrans = objLanguageFile.ReadLine()
        strOrig = objLanguageFile.ReadLine()

        If Not IsNumeric(Right(strTrans, 4)) Then
            'Fehler
            strTrans = "Sprachumschaltung wegen falschem Format der Sprachdatei nicht moeglich!" & vbCrLf
            strTrans = strTrans & "Language switching not possible because of wrong format of language file!"
            MsgBox(strTrans)
            objLanguageFile.Close()
            GoTo Exit_Function
        End If

        Do
            strTrans = objLanguageFile.ReadLine()
            strOrig = objLanguageFile.ReadLine()

            ' Only complete pairs whose key already exists overwrite a translation. Unknown keys
            ' are dropped, so this file cannot add new texts.
            If strTrans <> vbNullString And strOrig <> vbNullString Then 'Korrekturdatei!
                If oCApp.colText.IsText(strTrans) Then
                    oCApp.colText.Item(strTrans).sTranslated = strOrig
                Else
                    'Fehler wie z.B. Sprachprobleme beim Abspeichern des Textes !!
                End If
            End If
        Loop Until strTrans Is Nothing

        objLanguageFile.Close()
        Init = True

Exit_Function:
        On Error GoTo 0
        oCCallStack.RemoveLast()
    End Function
End Class
