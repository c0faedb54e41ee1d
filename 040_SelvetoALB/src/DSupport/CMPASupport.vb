' Provides helpers for separator-delimited string lists and for reading and writing INI files
' through the kernel32 profile-string functions. gAddStringItem builds a list. gGetStringItem
' reads one item from a list and checks the requested position against the count from
' gGetStringItemNo. The profile wrappers choose between overloaded Declare statements: passing the
' Integer 0 where the API expects a string pointer sends a null pointer, which changes what the
' Win32 call does. gCenterForm always raises an error.
#Region "Imports"

Imports System.Runtime.InteropServices

#End Region ' Imports

Namespace DSupport
Public Class CMPASupport

    '----------------------------------------------------------------------------------------------------
    Sub New()
    End Sub
    '----------------------------------------------------------------------------------------------------
    Public Shared Sub gCenterForm(ByVal frmParent As System.Windows.Forms.Form, ByVal frmChild As System.Windows.Forms.Form)
        ' Every call ends here with error 9999, so callers get a runtime error rather than a
        ' centred form.
        Err.Raise(9999, , "please use oCApp.gCenterForm for now")
    End Sub
    '----------------------------------------------------------------------------------------------------
    Public Function gAddStringItem(ByVal sString As String, ByVal sSeparator As String, ByVal sItem As String) As String

        ' Hängt einen Substring an einen bestehenden String an
        '
        ' Usage : gAddStringItem("a;b;c",";", "d")   ergibt  "a;b;c;d"
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If sString = "" Then
            ' An empty list becomes just the item, with no leading separator.
            sString = sItem
        Else
            ' If the list already ends with the separator, nothing is added before the item, so
            ' "a;b;" plus "c" gives "a;b;c".
            If sString.EndsWith(sSeparator) Then
                ' no seperator in the beginning
                sString &= sItem
            Else
                ' seperate new items with separators
                sString &= sSeparator & sItem
            End If
        End If

        Return sString
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function gGetStringItem(ByVal sString As String, ByVal sSeparator As String, ByVal iItemNo As Integer) As String
        ' Any runtime error jumps to L0, and the function then returns Nothing.
        On Error GoTo L0

        Dim iL As Integer
        Dim iItems As Integer
        Dim iPos As Integer
        Dim iPos1 As Integer

        ' Items are counted as pieces between separators, so "a;;b" has 3 items and a trailing
        ' separator adds an empty last item.
        iItems = gGetStringItemNo(sString, sSeparator)

        If iItemNo = 0 Then
            ' This exit and the two error exits below return Nothing after the message box.
            MsgBox("Fehler (gGetStringItem): Es kann nicht nach dem NULLTEN Substring gesucht werden!")
            Exit Function
        End If

        If ((iItems = 0) And (iItemNo > 0)) Then
            MsgBox("Fehler (gGetStringItem): Keine Substrings im durchsuchten Gesamtstring!")
            Exit Function
        End If

        If iItems < iItemNo Then
            MsgBox("Fehler (gGetStringItem): Es existieren weniger Substrings als derjenige, nach dem gesucht wird!")
            Exit Function
        End If

        ' Nur ein Substring im Gesamtstring vorhanden
        If ((iItems = 1) And (iItemNo = 1)) Then
            gGetStringItem = sString
            Exit Function
        End If

        ' Mehr als ein Substring im Gesamtstring vorhanden
        iPos = 0
        ' Each pass moves iPos to the next separator, leaving it on the separator just before the
        ' wanted item. For "a;b;c" and item 3, iPos becomes 2 and then 4.
        For iL = 1 To iItemNo - 1
            iPos = InStr(iPos + 1, sString, sSeparator)
        Next iL
        ' Finds the separator that ends the wanted item. For item 2 of "a;b;c" this gives 4, so
        ' Mid(s, 3, 1) returns "b".
        iPos1 = InStr(iPos + 1, sString, sSeparator)
        If iPos1 = 0 Then
            ' No separator follows the wanted item, so it is the last one and runs to the end. For
            ' item 3, Right(s, 5 - 4) returns "c".
            gGetStringItem = Right(sString, Len(sString) - iPos)
        Else
            gGetStringItem = Mid(sString, iPos + 1, iPos1 - iPos - 1)
        End If

        Exit Function
L0:
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function gGetStringItemNo(ByVal sString As String, ByVal sSeparator As String) As Integer
        '  Sucht nach der Anzahl der Substrings in einem Gesamtstring und
        '  liefert die Anzahl zurueck, normalerweise ist die Anzahl 0
        '  wenn kein Substring im Gesamtstring gefunden wurde.
        '  Alle Substrings muessen durch den Separator voneinander getrennt sein.
        '  Der Separator selber stellt keinen Substring dar, sondern wird als
        '  Erkennungsmerkmal benoetigt.
        '
        '  Usage : gGetStringItemNo("a,b,c,d,e" , ",") ergibt Rueckgabewert = 5
        '          gGetStringItemNo("a b c d e" , " ") ergibt Rueckgabewert = 5
        If sString = "" Then Return 0
        ' For a one-character separator the count is the number of separators plus one.
        If sSeparator.Length = 1 Then Return sString.Split(sSeparator).Length
        ' A multi-character separator is matched as literal text here.
        If sSeparator.Length > 1 Then Return sString.Split(New String() {sSeparator}, StringSplitOptions.None).Length
        ' This line is reached only when the separator is empty.
        Throw New ArgumentException("sSeparator must not be String.Empty", "sSeparator")
    End Function
    '----------------------------------------------------------------------------------------------------
    Public Function gGetPrivProfString(ByVal sTopic As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sINIFile As String) As String
        Dim lRet As Long
        Dim sReturn As String

        ' The API writes the value into this 2500-character buffer, whose length is passed as
        ' nSize and limits how much can be returned.
        sReturn = New String(CType(" ", Char), 2500)
        If sKeyName = "" Then
            ' The literal 0 selects the Integer overload, which sends a null key name. Win32 then
            ' returns every key name in the section, separated by null characters.
            lRet = GetPrivateProfileString(sTopic, 0, sDefault, sReturn, Len(sReturn), sINIFile)
        Else
            lRet = GetPrivateProfileString(sTopic, sKeyName, sDefault, sReturn, Len(sReturn), sINIFile)
        End If
        ' The API returns the number of characters copied, so Left cuts off the unused padding.
        gGetPrivProfString = Left(sReturn, lRet)
    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function gWritePrivProfString(ByVal sTopic As String, ByVal sKeyName As String, ByVal sValue As String, ByVal sINIFile As String) As String
        Dim lRet As Long

        If sValue = "" Then
            ' Passing 0 sends a null value string, which makes Win32 delete the key instead of
            ' writing an empty value.
            lRet = WritePrivateProfileString(sTopic, sKeyName, 0, sINIFile)
        Else
            lRet = WritePrivateProfileString(sTopic, sKeyName, sValue, sINIFile)
        End If
        ' The API result is returned as text: "0" means failure and any other number means
        ' success.
        gWritePrivProfString = CStr(lRet)
    End Function

    ''' <summary>
    ''' These Declare overloads differ only in whether a string argument is declared as Integer,
    ''' which lets callers pass 0 as a null pointer.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "KERNEL32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Declare Ansi Function GetPrivateProfileString Lib "KERNEL32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As Integer, ByVal lpFileName As String) As Integer

    Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lpFileName As String) As Integer
End Class
End Namespace
