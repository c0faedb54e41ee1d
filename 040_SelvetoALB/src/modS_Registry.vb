''' <summary>
''' Reads and writes string and DWORD values in the Windows registry through the ANSI advapi32
''' functions declared here. gGetKeyValue opens a key and reads a value through lQueryValueEx,
''' falling back to a supplied default. In read-write mode, a missing key or value is created
''' holding that default, so later reads find it. gSetKeyValue opens the key, creating it through
''' gCreateNewKey when it does not exist, and writes through lSetValueEx. Each public call opens and
''' closes its own key handle, and runtime errors go to gReportError instead of the caller.
''' </summary>
Module modS_Registry

    ' Declare the Registry API functions used in this example.
    'Used by modAPI_PlaceWindow, modSave_Window_Position
    'Used by modPreventMultiRunning (function IsAppAlreadyRunning)

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    ''' <summary>
    ''' Creates the key, or opens it if it already exists. The handle is returned in phkResult, and
    ''' whether the key was created or opened is returned in lpdwDisposition.
    ''' </summary>
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer

    'Used by modAPI_PlaceWindow, modSave_Window_Position, FrmStatuseditor, collModelStat
    'Used by modPreventMultiRunning (function IsAppAlreadyRunning)
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' Three declarations share RegQueryValueExA and differ only in how lpData is marshalled: as a
    ''' string buffer the API fills, as an Integer received by reference, or as a plain Integer so
    ''' that 0 passes a null pointer and the call only reports type and size.
    ''' </summary>
    Public Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' These are the string and DWORD variants of RegSetValueExA; cbData is the byte count of the
    ''' data, including a string's terminating null.
    ''' </summary>
    Public Declare Function RegSetValueExString Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
    Public Declare Function RegSetValueExLong Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer
    Public Declare Function RegFlushKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer

    'Required by API Function
    Public Const REG_SZ As Integer = 1
    Public Const REG_DWORD As Integer = 4

    'Predefined Keys
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002

    'Return Code
    Public Const ERROR_NONE As Short = 0
    Public Const ERROR_BADKEY As Short = 2

    'Access
    Public Const KEY_ALL_ACCESS As Short = &H3F
    ''' <summary>
    ''' Read-only access, requested by gGetKeyValue when bReadonly is True.
    ''' </summary>
    Public Const KEY_QUERY_VALUE As Short = &H1
    Public Const REG_OPTION_NON_VOLATILE As Short = 0


    ''' <summary>
    ''' Reads one value from an open key. A first call with a null buffer yields the value's type
    ''' and its size in bytes. A REG_SZ value is then read into a buffer of that many null
    ''' characters, and a REG_DWORD value into an Integer. Other types, failed reads and errors
    ''' return Nothing, while a failed write of the default returns the default itself.
    ''' </summary>
    Private Function lQueryValueEx(ByVal lhKey As Integer, ByVal szValueName As String, ByRef vDefault As Object) As Object
        Dim lResult As Integer
        Dim vValue As Object
        Dim lValueType As Integer
        Dim lData As Integer

        Dim sFunctionName As String

        sFunctionName = "basDRegistry.lQueryValueEx"

        On Error GoTo Reg_lQueryValueEx

        'Determine the size and type of data to be read
        lResult = RegQueryValueExNULL(lhKey, szValueName, 0, lValueType, 0, lData)

        ' ERROR_BADKEY (2) is the Win32 not-found code here. Writing the default and querying
        ' again means the first read of a missing value seeds the registry.
        If lResult = ERROR_BADKEY Then
            lResult = lSetValueEx(lhKey, szValueName, REG_SZ, CStr(vDefault))
            If lResult <> ERROR_NONE Then
                vValue = vDefault
                GoTo Reg_lQueryValueEx_Exit
            End If
            lResult = RegQueryValueExNULL(lhKey, szValueName, 0, lValueType, 0, lData)
        End If

        If lResult <> ERROR_NONE Then
            ' Any other failure of the size query raises a runtime error, which the handler turns
            ' into a Nothing result.
            Err.Raise(5)
        End If

        Select Case lValueType
            Case REG_SZ
                Dim sValue As String
                'String registry key data type
                sValue = New String(Chr(0), lData)
                lResult = RegQueryValueExString(lhKey, szValueName, 0, lValueType, sValue, lData)
                If lResult = ERROR_NONE Then
                    ' The byte count includes the terminating null, which Left drops; "abc" gives
                    ' lData 4 and a result of "abc".
                    vValue = Left(sValue, lData - 1)
                Else
                    vValue = Nothing
                End If
            Case REG_DWORD
                Dim lValue As Integer
                'Dword registry key data type
                lResult = RegQueryValueExLong(lhKey, szValueName, 0, lValueType, lValue, lData)
                If lResult = ERROR_NONE Then vValue = lValue
            Case Else
                'Unsupported registry key data type
                vValue = Nothing
        End Select

Reg_lQueryValueEx_Exit:
        On Error GoTo 0
        lQueryValueEx = vValue
        Exit Function

Reg_lQueryValueEx:
        ' Resume clears the pending error and continues at the exit label, returning whatever
        ' vValue holds, which is Nothing unless it was set before the error.
        Resume Reg_lQueryValueEx_Exit
    End Function

    ''' <summary>
    ''' Returns the value as a string. With bReadonly False, the key is opened with full access; if
    ''' that fails, the default is written through gSetKeyValue, which also creates the key, and the
    ''' default is returned. With bReadonly True, the key is opened for query only, and a failure
    ''' returns the default without writing. A missing value then also yields the default, because
    ''' the seeding write in lQueryValueEx cannot succeed through a query-only handle.
    ''' </summary>
    Public Function gGetKeyValue(ByRef sKeyName As String, ByRef sValueName As String, Optional ByRef lPredefinedKey As Integer = HKEY_CURRENT_USER, Optional ByVal vDefault As Object = Nothing, Optional ByRef bReadonly As Boolean = False) As String
        Dim lhKey As Integer
        Dim sTmpKeyName As String
        Dim lResult As Integer
        Dim vValue As Object
        Dim sTmpValue As String
        Dim bFlag As Boolean

        Dim sFunctionName As String

        sFunctionName = "basDRegistry.gGetKeyValue"

        bFlag = True
        On Error GoTo Reg_gGetKeyValue

        sTmpKeyName = sKeyName

        Select Case bReadonly
            Case False
                lResult = RegOpenKeyEx(lPredefinedKey, sKeyName, 0, KEY_ALL_ACCESS, lhKey)
                'KEY_ALL_ACCESS
                If lResult <> ERROR_NONE Then
                    sKeyName = sTmpKeyName
                    Call gSetKeyValue(sKeyName, sValueName, vDefault, REG_SZ, lPredefinedKey)
                    gGetKeyValue = CStr(vDefault)
                Else
                    vValue = lQueryValueEx(lhKey, sValueName, vDefault)
                    gGetKeyValue = CStr(vValue)
                    Call RegCloseKey(lhKey)
                End If
            Case True
                lResult = RegOpenKeyEx(lPredefinedKey, sKeyName, 0, KEY_QUERY_VALUE, lhKey)
                If lResult <> ERROR_NONE Then
                    gGetKeyValue = CStr(vDefault)
                Else
                    vValue = lQueryValueEx(lhKey, sValueName, vDefault)
                    gGetKeyValue = CStr(vValue)
                    Call RegCloseKey(lhKey)
                End If
        End Select


        sKeyName = sTmpKeyName

        Exit Function

' The error is reported without being rethrown, and the function returns whatever result was
' assigned before it.
Reg_gGetKeyValue:
        Call gReportError("Reg_gGetKeyValue", Err.Number, Err.Description, False, 16, "")
        Exit Function
    End Function

    ''' <summary>
    ''' Writes one value, creating the key first when it does not exist. Because this is a Sub,
    ''' failures reach no caller and are visible only through gReportError.
    ''' </summary>
    Public Sub gSetKeyValue(ByRef sKeyName As String, ByRef sValueName As String, ByRef vValueSetting As Object, ByRef lValueType As Integer, ByRef lPredefinedKey As Integer)
        Dim lhKey As Integer
        Dim lResult As Integer
        Dim sTmpKeyName As String

        Dim sFunctionName As String

        sFunctionName = "basDRegistry.gSetKeyValue"

        On Error GoTo Reg_gQueryValue

        sTmpKeyName = sKeyName
        lResult = RegOpenKeyEx(lPredefinedKey, sKeyName, 0, KEY_ALL_ACCESS, lhKey)
        'KEY_ALL_ACCESS

        If lResult = ERROR_BADKEY Then
            sKeyName = sTmpKeyName
            gCreateNewKey(sKeyName, lPredefinedKey)
            lResult = RegOpenKeyEx(lPredefinedKey, sKeyName, 0, KEY_ALL_ACCESS, lhKey)
            If lResult <> ERROR_NONE Then GoTo Reg_gQueryValue
        ElseIf lResult <> ERROR_NONE Then
            GoTo Reg_gQueryValue
        End If

        sKeyName = sTmpKeyName
        lResult = lSetValueEx(lhKey, sValueName, lValueType, vValueSetting)
        Call RegCloseKey(lhKey)

        Exit Sub
Reg_gQueryValue:
        Call gReportError("Reg_gQueryValue", Err.Number, Err.Description, False, 16, "")
        Exit Sub


    End Sub
    ''' <summary>
    ''' Writes a value in the format given by lType and returns the API result, ERROR_NONE on
    ''' success. A string gets a terminating null appended so that cbData counts it: "abc" is sent
    ''' with cbData 4. A DWORD is converted with CInt and sent as 4 bytes; a value CInt cannot
    ''' convert raises an error that the handler reports.
    ''' </summary>
    Private Function lSetValueEx(ByVal hKey As Integer, ByRef sValueName As String, ByRef lType As Integer, ByRef vValue As Object) As Integer
        Dim lValue As Integer
        Dim lResult As Integer
        Dim sValue As String

        Dim sFunctionName As String

        sFunctionName = "basDRegistry.lSetValueEx"

        On Error GoTo Reg_lSetValueEx

        Select Case lType
            Case REG_SZ
                sValue = CStr(vValue) + Chr(0)
                lSetValueEx = RegSetValueExString(hKey, sValueName, 0, lType, sValue, Len(sValue))
            Case REG_DWORD
                lValue = CInt(vValue)
                lSetValueEx = RegSetValueExLong(hKey, sValueName, 0, lType, lValue, 4)
        End Select

        Exit Function
Reg_lSetValueEx:
        Call gReportError("Reg_lSetValueEx", Err.Number, Err.Description, False, 16, "")
        Exit Function

    End Function

    ''' <summary>
    ''' RegCreateKeyEx also creates the missing keys along the path and opens a key that already
    ''' exists. The key is flushed so the new key is written to storage, then its handle is closed.
    ''' API return codes are not checked here; only runtime errors reach the handler.
    ''' </summary>
    Public Sub gCreateNewKey(ByRef sNewKeyName As String, ByRef lPredefinedKey As Integer)
        Dim lResult As Integer
        Dim lhKey As Integer
        Dim sFunctionName As String

        sFunctionName = "basDRegistry.gCreateNewKey"

        On Error GoTo Reg_gCreateNewKey

        lResult = RegCreateKeyEx(lPredefinedKey, sNewKeyName, 0, "", REG_OPTION_NON_VOLATILE, KEY_ALL_ACCESS, 0, lhKey, lResult)
        Call RegFlushKey(lhKey)
        Call RegCloseKey(lhKey)

        Exit Sub

Reg_gCreateNewKey:
        Call gReportError("Reg_gCreateNewKey", Err.Number, Err.Description, False, 16, "")
        Exit Sub


    End Sub

End Module
