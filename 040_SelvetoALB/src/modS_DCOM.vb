' Sets up process-wide COM security for the program before it uses DCOM. gSetSecurityLevel puts
' the calling thread into a single-threaded apartment. When gIsRunningInIDE returns False, it then
' calls CoInitializeSecurity with connect-level authentication and impersonation. It returns False
' only when that call fails, after showing the error code. It has to run before the process
' creates or marshals any COM objects, because CoInitializeSecurity can be called only once per
' process.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Threading

Module modS_DCOM
Public Structure SOLE_AUTHENTICATION_SERVICE
    Dim dwAuthnSvc, dwAuthzSvc As Integer
    <MarshalAs(UnmanagedType.BStr)> Dim pPrincipalName As String
    Dim hr As Integer
End Structure
Private Const RPC_C_AUTHN_NONE As Integer = 0
Private Const RPC_C_AUTHN_WINNT As Integer = 10
Private Const RPC_C_AUTHN_DEFAULT As Integer = (-1)
Private Const RPC_C_AUTHN_LEVEL_DEFAULT As Integer = 0
Private Const RPC_C_AUTHN_LEVEL_NONE As Integer = 1
Private Const RPC_C_AUTHN_LEVEL_CONNECT As Integer = 2
Private Const RPC_C_AUTHN_LEVEL_CALL As Integer = 3
Private Const RPC_C_AUTHN_LEVEL_PKT As Integer = 4
Private Const RPC_C_AUTHN_LEVEL_PKT_INTEGRITY As Integer = 5
Private Const RPC_C_AUTHN_LEVEL_PKT_PRIVACY As Integer = 6
Private Const RPC_C_IMP_LEVEL_ANONYMOUS As Integer = 1
Private Const RPC_C_IMP_LEVEL_IDENTIFY As Integer = 2
Private Const RPC_C_IMP_LEVEL_IMPERSONATE As Integer = 3
Private Const RPC_C_IMP_LEVEL_DELEGATE As Integer = 4
Private Const API_NULL As Integer = 0
Private Const S_OK As Integer = 0
Private Const EOAC_NONE As Integer = 0
Private Const EOAC_MUTUAL_AUTH As Integer = 1
Private Const EOAC_CLOAKING As Integer = &H10
Private Const EOAC_SECURE_REFS As Integer = 2
Private Const EOAC_ACCESS_CONTROL As Integer = 4
Private Const EOAC_APPID As Integer = 8
''' <summary>
''' Declared with a managed array for asAuthSvc so that Nothing can be passed as a null service
''' list.
''' </summary>
Declare Function CoInitializeSecurity Lib "ole32.dll" (ByVal pVoid As IntPtr, _
ByVal cAuthSvc As Integer, _
ByVal asAuthSvc() As SOLE_AUTHENTICATION_SERVICE, _
ByVal pReserved1 As IntPtr, _
ByVal dwAuthnLevel As Integer, _
ByVal dwImpLevel As Integer, _
ByVal pAuthList As IntPtr, _
ByVal dwCapabilities As Integer, _
ByVal pReserved3 As IntPtr) As Integer

Public Function gSetSecurityLevel() As Boolean
    Thread.CurrentThread.ApartmentState = ApartmentState.STA
    Dim hr As Integer
    Dim strMsg As String
    If gIsRunningInIDE() = False Then
        ' Passing -1 with no service list lets COM choose the authentication services; callers
        ' must authenticate at connect time and may be impersonated.
        hr = CoInitializeSecurity( _
        IntPtr.Zero, _
        RPC_C_AUTHN_DEFAULT, _
        Nothing, _
        IntPtr.Zero, _
        RPC_C_AUTHN_LEVEL_CONNECT, _
        RPC_C_IMP_LEVEL_IMPERSONATE, _
        IntPtr.Zero, _
        EOAC_NONE, _
        IntPtr.Zero)
        If Not (hr = S_OK) Then
            ' Hex of a negative HRESULT gives its eight-digit two's-complement form, so
            ' -2147417831 shows as 0x80010119.
            MsgBox("CoInitializeSecurity failed with error code: 0x" & _
            Trim(Hex(hr)), MsgBoxStyle.Critical, "Application Initialization Failure")
            Return False
        Else
            strMsg = "Das ist der HRESULT von CoInitializeSecurity: " & CStr(hr)
            Call gDebugMsgBox(strMsg)
        End If
    End If
    Return True
End Function
End Module
