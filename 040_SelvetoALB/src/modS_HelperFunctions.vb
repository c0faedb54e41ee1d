' Shared helper routines for the application's forms and data objects. They convert and check
' attribute values read from or written to project-root data objects, and move decimal numbers
' between the "." form and the current culture's separator. They also report errors and problems
' to the application log and message boxes, check plan types with warnings the user can switch
' off, start documents, URLs and command lines through shell associations, and keep window and
' list-view column layout in the registry. GetAttrib reads a value and passes it to
' GetAttribFromVar for typed conversion, falling back to the caller's default and reporting
' failures through GetAttrib_Warn or gReportError. gStartDatei chooses how to launch with
' GetExecutable, which may create a throwaway file through gCreateTempFile to ask for a file-type
' association. Messages are built with gFPrint's numbered %n placeholders, and the plan-type
' reporters share on/off flags on oConfig that a dialog checkbox can clear.
Imports System.Reflection
Imports System.ComponentModel

Module modS_HelperFunctions

    ''' <summary>
    ''' GetDC, GetDeviceCaps and ReleaseDC work as a set in RetrievePixelsPerInch: a device context
    ''' taken with GetDC(0) is read and then handed back with ReleaseDC.
    ''' </summary>
    Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
    Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hdc As Integer) As Integer
    Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
    Const LOGPIXELSX = 88    ' Logical pixels/inch in X
    Const LOGPIXELSY = 90    ' Logical pixels/inch in Y
    Public Declare Sub Sleep Lib "KERNEL32" (ByVal dwMilliseconds As Integer)

    ' function for Shell32-ShellExecute (history exe)
    Public Declare Function GetTempPath Lib "KERNEL32" Alias "GetTempPathA" (ByVal nSize As Integer, ByVal lpReturnedString As String) As Integer
    ''' <summary>
    ''' ANSI shell entry points used by gStartDatei and GetExecutable; both return a value above 32
    ''' on success and a code of 32 or below on failure, and FindExecutable writes a null-terminated
    ''' program path into the lpResult buffer.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer
    Public Declare Function GetModuleFileName Lib "KERNEL32" Alias "GetModuleFileNameA" (ByVal hModule As Integer, ByVal lpFileName As String, ByVal nSize As Integer) As Integer

    ' return values of findexecutable
    ' success
    Const ST_SHELLEXECUTE_CAN_BE_USED As Short = 1
    ' an error ocurred
    Const ST_SHELL_MUST_BE_USED As Short = 2
    ' no association found
    Const NO_ASSOCIATION_FOUND As Short = 31
    ''' <summary>
    ''' Codes compared against FindExecutable's result in GetExecutable; any other result of 32 or
    ''' below is also treated as no program found.
    ''' </summary>
    Const FILE_NOT_FOUND As Short = 2

    ' listview constants
    Public Const LVM_FIRST As Short = &H1000
    ''' <summary>
    ''' Messages are offsets from LVM_FIRST, e.g. &amp;H1000 + 54 = &amp;H1036; gSetFullRowSelect
    ''' uses the GET and SET pair together.
    ''' </summary>
    Public Const LVM_SETEXTENDEDLISTVIEWSTYLE As Integer = (LVM_FIRST + 54)
    Public Const LVM_GETEXTENDEDLISTVIEWSTYLE As Integer = (LVM_FIRST + 55)

    Public Const LVM_SETCOLUMNWIDTH As Integer = (LVM_FIRST + 30)
    Public Const LVSCW_AUTOSIZE As Short = -1

    ''' <summary>
    ''' Bit flag ORed into the list view's extended style, so bits already set stay set.
    ''' </summary>
    Public Const LVS_EX_FULLROWSELECT As Short = &H20

    ' get messages to listview
    Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private cr As C_TranslatableTextColl


    Private cs As Boolean

    ''' <summary>
    ''' Target type for the conversions in GetAttrib, GetAttribFromVar and SetAttributeVal.
    ''' TYPE_OBJECT is handled only in GetAttrib, which then skips conversion; TYPE_ANY and
    ''' TYPE_FLOAT have no case of their own, so their values pass through unchanged.
    ''' </summary>
    Public Enum enumDataType
        TYPE_ANY
        TYPE_NUMBER
        TYPE_STRING
        TYPE_BOOL
        TYPE_NUMBER_FROM_STRING
        TYPE_OBJECT
        TYPE_FLOAT
    End Enum


    Public Enum enumShowMode
        SM_READONLY = 0
        SM_NEW = 1
        SM_E5 = 2
    End Enum

    ''' <summary>
    ''' Shows a form modally and returns True only when it ends with OK or Yes; any other
    ''' DialogResult gives False, and a Load exception is rethrown instead of returning. The main
    ''' form is used as owner whenever oCApp.frmMain is set.
    ''' </summary>
    Public Function gShowDialog(ByVal dlgDialog As System.Windows.Forms.Form) As Boolean
        Dim iValue As System.Windows.Forms.DialogResult

        ' Mono's ShowDialog disables the other windows and enables them again only when the dialog
        ' closes, not when it ends with Me.Hide(), as most dialogs here do: the windows enabled
        ' before are enabled again.
        Dim colEnabled As New List(Of System.Windows.Forms.Form)
        ' The snapshot is taken before ShowDialog, so afterwards only forms that were enabled at
        ' this moment are switched back on, and forms disabled for other reasons stay disabled.
        For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If oForm.Enabled Then colEnabled.Add(oForm)
        Next

        ' An exception of the dialog's Load reaches the caller, as ShowDialog gives it: Mono hands it to
        ' Application.ThreadException (without a handler it ends the application), here the dialog is closed.
        Dim exLoad As Exception = Nothing
        Dim oLoadError As System.Threading.ThreadExceptionEventHandler = Sub(sender, e)
                                                                             exLoad = e.Exception
                                                                             dlgDialog.Close()
                                                                         End Sub
        AddHandler System.Windows.Forms.Application.ThreadException, oLoadError
        ' Once the dialog's Load event reaches this handler, the ThreadException hook is dropped.
        ' Only exceptions raised up to that point are captured and closed, and later ones take the
        ' application's normal route.
        AddHandler dlgDialog.Load, Sub(sender, e) RemoveHandler System.Windows.Forms.Application.ThreadException, oLoadError

        If Not oCApp.frmMain Is Nothing Then
            ' With the main form as owner the dialog stays above it; BringToFront then puts the
            ' main window back on top once the dialog is hidden or closed.
            iValue = dlgDialog.ShowDialog(oCApp.frmMain)
            oCApp.frmMain.BringToFront()
        Else
            iValue = dlgDialog.ShowDialog()
        End If
        ' Removed again in case Load never reached the handler above; removing a delegate that is
        ' no longer attached has no effect.
        RemoveHandler System.Windows.Forms.Application.ThreadException, oLoadError

        ' Each form recorded before the dialog opened is re-enabled, unless it was disposed while
        ' the dialog was up.
        For Each oForm As System.Windows.Forms.Form In colEnabled
            If Not oForm.IsDisposed Then oForm.Enabled = True
        Next
        ' ExceptionDispatchInfo rethrows the captured exception with its original stack trace,
        ' after the other forms are usable again.
        If Not exLoad Is Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exLoad).Throw()

        If iValue = System.Windows.Forms.DialogResult.OK Or iValue = System.Windows.Forms.DialogResult.Yes Then gShowDialog = True
    End Function

    ''' <summary>
    ''' Gives the lower-case words "true" or "false"; the ByRef parameter is only read.
    ''' </summary>
    Public Function gCBoolToString(ByRef bValue As Boolean) As String
        Select Case bValue
            Case False
                gCBoolToString = "false"
            Case True
                gCBoolToString = "true"
            Case Else
                gCBoolToString = "false"
        End Select

    End Function

    ''' <summary>
    ''' The Double is turned into text in the current culture, then the culture's separator is
    ''' swapped for ".": with "," as separator, 2.5 becomes "2,5" and then "2.5".
    ''' </summary>
    Public Function gCDblToE5Str(ByVal dNumber As Double) As String
        gCDblToE5Str = Replace(dNumber, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
    End Function


    Public Sub gDebugDumpStationsPos(ByRef oLine As CD_Line)
        Dim oStat As CD_Station
        Dim sIDs() As String
        Dim s As String

        For Each oStat In oLine.collStations

        Next oStat
        s = "gDebugDumpStationsPos" & vbNewLine & "See Debug Window..."
        gDebugStop(s)
    End Sub

    ''' <summary>
    ''' Both "," and "." are turned into the culture's separator before the implicit conversion to
    ''' Double. With "," as separator, "2.5" becomes "2,5" and then 2.5. The input should therefore
    ''' hold at most one of the two characters.
    ''' </summary>
    Public Function gE5StrToCDbl(ByVal sNumber As String) As Double
        Dim s1 As String

        s1 = Replace(sNumber, ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        gE5StrToCDbl = Replace(s1, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Function

    ''' <summary>
    ''' Reports a failed attribute read only once per "table.attribute" key: the key is built from
    ''' the object's tablename, and while cr does not hold it yet an error box is shown and the key
    ''' is added, so later calls with the same pair stay silent. cr is created on first use and
    ''' lives as long as the module.
    ''' </summary>
    Private Sub GetAttrib_Warn(ByRef oObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal sAttrib As String, ByRef oErr As ErrObject)
        Dim iMsgStyle As Integer, bSilent As Boolean
        Dim sError As String, sText As String
        Dim vArgs(1) As Object, vAttrib As String

        If cr Is Nothing Then cr = New C_TranslatableTextColl

        vArgs(0) = oObject.GetAttribute("tablename")
        vArgs(1) = sAttrib
        vAttrib = gFPrint("%1.%2", vArgs)

        ' if the message was not displayed
        If Not cr.IsText(vAttrib) Then
            ' %1= GetAttrib(...)
            ReDim vArgs(0)
            ' %1 receives the key built above, so the message reads like "GetAttrib( tbl.attr )".
            vArgs(0) = vAttrib

            sError = gFPrint("GetAttrib( %1 )", vArgs)

            ' show message
            bSilent = False
            iMsgStyle = MsgBoxStyle.Critical
            sText = ""
            ' Err.Number is read here from the global Err object; it still holds the caller's
            ' error because GetAttrib calls this from its error handler.
            gReportError(sError, Err.Number, TT("Attribute was not configured. Please configure the abovementioned attribute!"), bSilent, iMsgStyle, sText)

            ' add attrib to text collection to avoid annoying messages
            cr.Add(vAttrib, sAttrib)
        Else

        End If

    End Sub

    ''' <summary>
    ''' True whenever any debugger is attached to the process.
    ''' </summary>
    Public Function gIsRunningInIDE() As Boolean
        If System.Diagnostics.Debugger.IsAttached Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Checks that the object's tablename equals the table configured for eConfigType and that the
    ''' configured attribute on its "ergoplantype" object has the configured value. On a mismatch it
    ''' calls the matching reporter unless bDontWarn is set. Kinds without a Case, such as stations,
    ''' are rejected without any report.
    ''' </summary>
    Public Function gIsTypeOk(ByRef bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef eConfigType As enumConfiguration, Optional ByRef bDontWarn As Boolean = False) As Boolean
        Dim oType As ERGOPLANDOIMPLLib.DOProjectRoot

        oType = bdoObject.GetAttribute("ergoplantype")

        ' And does not short-circuit, so the type object's attribute is read even when the table
        ' names already differ; oType must therefore hold an object every time this runs.
        If (bdoObject.GetAttribute("tablename") = oConfig.GetPTType(eConfigType)) And _
                (oType.GetAttribute(oConfig.GetPTAtt(eConfigType)) = oConfig.GetPTValue(eConfigType)) Then
            gIsTypeOk = True
        Else
            gIsTypeOk = False
            If Not bDontWarn Then
                ' Each reporter may show a dialog and always writes a log entry. The process
                ' reporter takes the type object first, and the others take it second.
                Select Case eConfigType
                    Case enumConfiguration.PT_PROCESS
                        lProcessDoesNotMatch(oType, bdoObject)
                    Case enumConfiguration.PT_PART
                        lMaterialDoesNotMatch(bdoObject, oType)
                    Case enumConfiguration.PT_CONTAINER
                        lContainerDoesNotMatch(bdoObject, oType)
                    Case enumConfiguration.PT_TOOL
                        lToolDoesNotMatch(bdoObject, oType)
                    Case Else

                End Select
            End If
        End If
    End Function

    ' Das Material entspricht nicht dem erwarteten Typ
    Private Sub lMaterialDoesNotMatch(ByRef oBDOPart As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oBDOType As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' Reports a part whose plan type does not match, as detected by gIsTypeOk.
        Dim sText As String, vArgs() As Object

        ' The dialog appears only while bShowErrMsgPart is set. Ticking its checkbox clears the
        ' flag, so later parts skip the dialog, while the log entry below is still written every
        ' time.
        If oConfig.bShowErrMsgPart Then
            sText = TT("The part '<%1> - <%2>' could not be loaded because it does not match the balancing configuration!") _
                    & vbNewLine _
                    & TT("Details will be written in the logfile.")
            ReDim vArgs(1)
            vArgs(0) = oBDOPart.GetAttribute("nameshort")
            vArgs(1) = oBDOPart.GetAttribute("name")
            sText = gFPrint(sText, vArgs)
            dlgMsgBox.ShowDialog_Renamed(sText, TT("Error in plantype"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message anymore for other parts "), TT("OK"), "", "", "", "")
            ' eMsgBoxResult is a set of bits; And with MBR_CHECKBOX1 is non-zero when the checkbox
            ' was ticked, whichever button closed the dialog.
            If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then oConfig.bShowErrMsgPart = False
        End If
        ' Six placeholders: the part's short name and name, its table name, the configured
        ' plan-type attribute read from its type object, and the configured table and value
        ' gIsTypeOk compared against.
        oCApp.Log(gFPrint(TT("Plantype of part <%1> - <%2> does not match.") _
                            & vbNewLine _
                            & TT("Plantype of part: <%3>, <%4>") _
                            & vbNewLine _
                            & TT("expected planttype: <%5>, <%6>") _
                  , oBDOPart.GetAttribute("nameshort"), oBDOPart.GetAttribute("name"), oBDOPart.GetAttribute("tablename"), oBDOType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_PART)), oConfig.GetPTType(enumConfiguration.PT_PART), oConfig.GetPTValue(enumConfiguration.PT_PART)) _
                  , TT("Balancing configuration - "))
    End Sub

    ' Der Parts-Bin entspricht nicht dem erwarteten Typ
    Private Sub lContainerDoesNotMatch(ByRef oBDOContainer As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oBDOType As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Same pattern as the part reporter, for parts bins, with its own flag bShowErrMsgCont and
        ' the PT_CONTAINER configuration.
        Dim sText As String, vArgs() As Object

        If oConfig.bShowErrMsgCont Then
            sText = TT("The parts bin '<%1> - <%2>' could not be loaded because it does not match the balancing configuration!") _
                    & vbNewLine _
                    & TT("Details will be written in the logfile.")
            ReDim vArgs(1)
            vArgs(0) = oBDOContainer.GetAttribute("nameshort")
            vArgs(1) = oBDOContainer.GetAttribute("name")
            sText = gFPrint(sText, vArgs)
            dlgMsgBox.ShowDialog_Renamed(sText, TT("Error in plantype"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message for other parts bins anymore"), TT("OK"), "", "", "", "")
            If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then oConfig.bShowErrMsgCont = False
        End If
        oCApp.Log(gFPrint(TT("Plantype of parts bin <%1> - <%2> doesn't match!") _
                        & vbNewLine _
                        & TT("Plantype of parts bin <%3>, <%4>") _
                        & vbNewLine _
                        & TT("expected plantype <%5>, <%6>") _
             , oBDOContainer.GetAttribute("nameshort"), oBDOContainer.GetAttribute("name"), oBDOContainer.GetAttribute("tablename"), oBDOType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_CONTAINER)), oConfig.GetPTType(enumConfiguration.PT_CONTAINER), oConfig.GetPTValue(enumConfiguration.PT_CONTAINER)) _
             , TT("Balancing configuration - "))
    End Sub

    ' der Prozess entspricht nicht dem erwarteten Typ
    Private Sub lProcessDoesNotMatch(ByRef bdoType As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Same pattern for processes with flag bShowErrMsgProc; the parameters arrive with the
        ' type object first, matching the call in gIsTypeOk.
        Dim sText As String, vArgs() As Object

        If oConfig.bShowErrMsgProc Then
            sText = TT("The process '<%1> - <%2>' could not be loaded because it does not match the balancing configuration!") _
                    & vbNewLine _
                    & TT("Details will be written in the logfile.")
            ReDim vArgs(1)
            vArgs(0) = bdoProcess.GetAttribute("nameshort")
            vArgs(1) = bdoProcess.GetAttribute("name")
            sText = gFPrint(sText, vArgs)
            dlgMsgBox.ShowDialog_Renamed(sText, TT("Error in plantype"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message for other processes anymore"), TT("OK"), "", "", "", "")
            If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then oConfig.bShowErrMsgProc = False
        End If
        ' Unlike the other reporters, %4 here is the type object's "name" attribute rather than
        ' the configured plan-type attribute.
        oCApp.Log(gFPrint(TT("Plantype of process <%1> - <%2> does not match!") _
                        & vbNewLine _
                        & TT("Plantype of process <%3>, <%4>") _
                        & vbNewLine _
                        & TT("expected plantype <%5>, <%6>") _
             , bdoProcess.GetAttribute("nameshort"), bdoProcess.GetAttribute("name"), bdoProcess.GetAttribute("tablename"), bdoType.GetAttribute("name"), oConfig.GetPTType(enumConfiguration.PT_PROCESS), oConfig.GetPTValue(enumConfiguration.PT_PROCESS)) _
             , TT("Balancing configuration - "))
    End Sub

    ''' <summary>
    ''' Locks or unlocks one control by its exact runtime type name. A text box becomes read-only
    ''' and gets the GREY background, or gets the other colour back when unlocked; buttons, check
    ''' boxes and radio buttons are disabled instead. A control of a derived class has a different
    ''' type name, so it falls into Case Else and is left alone.
    ''' </summary>
    Public Sub gSetControlLocked(ByRef oCtrl As System.Windows.Forms.Control, ByVal bLocked As Boolean)
        Dim sTypeName As String

        sTypeName = oCtrl.GetType.ToString

        Select Case sTypeName
            ' if textbox then lock and set grey background
            Case "System.Windows.Forms.TextBox"
                CType(oCtrl, System.Windows.Forms.TextBox).ReadOnly = bLocked
                ' IIf evaluates both colour values and then picks one; the text box stays enabled,
                ' so its text can still be selected.
                oCtrl.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(bLocked, GREY, &H80000005))
            Case "System.Windows.Forms.Button"
                oCtrl.Enabled = Not bLocked
            Case "System.Windows.Forms.CheckBox"
                oCtrl.Enabled = Not bLocked
            Case "System.Windows.Forms.RadioButton"
                oCtrl.Enabled = Not bLocked
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Applies the same locking to the form's direct Controls collection only, so controls inside
    ''' containers such as panels are not reached. With sType given, only controls of that type are
    ''' changed.
    ''' </summary>
    Public Sub gSetAllTextsLocked(ByRef oForm As System.Windows.Forms.Form, ByVal bLocked As Boolean, Optional ByRef sType As String = "")
        Dim oCtrl As System.Windows.Forms.Control
        Dim sTypeName As String
        Dim bTypeIsRight As Boolean

        For Each oCtrl In oForm.Controls
            sTypeName = oCtrl.GetType.ToString
            Select Case sTypeName
                ' if textbox then lock and set grey background
                Case "System.Windows.Forms.TextBox"

                    ' The filter compares sType with TypeName, the short class name such as
                    ' "TextBox", while the check box and radio button cases compare with the full
                    ' name such as "System.Windows.Forms.CheckBox".
                    bTypeIsRight = Len(sType) > 0 And sType <> TypeName(oCtrl)
                    If bTypeIsRight Then Continue For

                    If bLocked Then
                        CType(oCtrl, System.Windows.Forms.TextBox).ReadOnly = True
                        oCtrl.BackColor = System.Drawing.ColorTranslator.FromOle(GREY)
                    Else
                        CType(oCtrl, System.Windows.Forms.TextBox).ReadOnly = False
                        oCtrl.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    End If
                ' Buttons are matched so they reach no other case, and they keep their state.
                Case "System.Windows.Forms.Button"

                Case "System.Windows.Forms.CheckBox"
                    bTypeIsRight = Len(sType) > 0 And sType <> sTypeName
                    If bTypeIsRight Then Continue For
                    oCtrl.Enabled = Not bLocked
                Case "System.Windows.Forms.RadioButton"
                    bTypeIsRight = Len(sType) > 0 And sType <> sTypeName
                    If bTypeIsRight Then Continue For
                    oCtrl.Enabled = Not bLocked
                Case Else

            End Select
        Next oCtrl

    End Sub

    Public Function IsSomething(ByVal oObj As Object) As Boolean
        If oObj Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' True for even numbers, using Mod: 4 and 0 give True; -3 Mod 2 is -1, so -3 gives False.
    ''' </summary>
    Public Function gIsGerade(ByRef lNumber As Integer) As Boolean
        If ((lNumber Mod 2) = 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Logs an error with call stack and action stack and, unless bSilent is set, beeps and shows
    ''' it in a message box titled sErrorTitel. On Error Resume Next keeps a failure while reporting
    ''' from raising a new error into the caller. msgStyle 16 is MsgBoxStyle.Critical.
    ''' </summary>
    Public Sub gReportError(ByVal sFunction As String, ByVal iError_Number As Integer, ByVal sError_Description As String, Optional ByRef bSilent As Boolean = False, Optional ByRef msgStyle As Integer = 16, Optional ByRef sErrorTitel As String = "")
        Const Function_Name As String = "modHilfsfunktionen.gReportError"
        Dim s As String, sEMsg As String

        Const UNICODE_ERROR As Integer = -2147467259
        Const SQL_ERROR As Integer = -2147417851

        On Error Resume Next

        ' build error text
        s = gFPrint(TT("The following error(s) occurred in: %1 :"), sFunction) & vbNewLine
        ' Two specific values of the pending Err.Number put a database heading in front of the
        ' text; every other value leaves the text as it is.
        Select Case Err.Number
            Case UNICODE_ERROR
                s = TT("Fatal error in DB objects:") & vbNewLine & s
            Case SQL_ERROR
                s = TT("Fatal error in database") & vbNewLine & s
            Case Else

        End Select
        ' The text ends with the number and description passed in, which may differ from the
        ' pending Err values used just above.
        s = s & ".Error Number :" & iError_Number & ". Error : " & sError_Description

        ' Cleared so the caller's error handler finds no pending error after the report.
        Err.Clear()

        ' The message goes into the log together with oCCallStack's path, followed by the action
        ' stack as a second entry; both are written even when bSilent is True.
        oCApp.Log(s & vbNewLine & oCCallStack.GetPath(), "CALL STACK")
        oCApp.Log(oActionStack.GetActionStackText(), "ACTION STACK")

        ' The log file name is added so the user can pass the file on; the extra parentheses pass
        ' the value of GetLogDatei as an expression.
        sEMsg = gFPrint(TT("Please send the file '%1' to your system administrator!"), (oCApp.GetLogDatei()))


        s = s & vbNewLine & vbNewLine & sEMsg

        If bSilent = False Then
            Beep()
            MsgBox(s, msgStyle, sErrorTitel)
            If Not cs Then
                cs = True
            End If
        End If
        gDebugStop("")
    End Sub

    ' Zeigt eine MessageBox mit der übergebenen Exception und schreibt sie ins Log.
    Public Sub gReportErrorEx(ex As Exception, Optional ByRef bSilent As Boolean = False, Optional ByRef msgStyle As Integer = 16)
        ' Variant of gReportError for a .NET exception: ex.ToString gives type, message and stack
        ' trace for the log and the box, and Err is cleared as in gReportError.
        Dim sError As String = ex.ToString
        Err.Clear()

        oCApp.Log(sError, "CALL STACK")
        oCApp.Log(oActionStack.GetActionStackText(), "ACTION STACK")

        Dim sEMsg As String = gFPrint(TT("Please send the file '%1' to your system administrator!"), (oCApp.GetLogDatei()))
        sError = sError & vbNewLine & vbNewLine & sEMsg

        If bSilent = False Then
            Beep()
            MsgBox(sError, msgStyle)
        End If
        gDebugStop("")
    End Sub


    ''' <summary>
    ''' Logs a problem under sTitle with message, optional hint and details, then shows them in a
    ''' dlgProblemReport dialog. The dialog text names the log file, and the details are passed to
    ''' the dialog separately.
    ''' </summary>
    Private Sub gReportProblem(ByVal sTitle As String, ByVal sMessage As String, ByVal sHint As String, ByVal sDetails As String)
        ' build up error message

        ' handle hint:
        Dim sHintText As String = String.Empty
        ' The hint block, with a blank line around it, appears only when a hint is given, so an
        ' empty or Nothing hint leaves no empty "Hint:" heading.
        If Not String.IsNullOrEmpty(sHint) Then
            sHintText = System.Environment.NewLine & TT("Hint:") & System.Environment.NewLine & sHint & System.Environment.NewLine
        End If
        Dim sMsg As String = sMessage & System.Environment.NewLine _
                 & sHintText & System.Environment.NewLine _
                 & "Details:" & System.Environment.NewLine _
                 & sDetails
        oCApp.Log(sMsg, sTitle)

        Dim info As String = TT("A problem has occured:") & System.Environment.NewLine _
                             & sMessage & System.Environment.NewLine _
                             & System.Environment.NewLine _
                             & gFPrint(TT("Problem logged into file '%1'."), oCApp.GetLogDatei()) & System.Environment.NewLine _
                             & sHintText

        Err.Clear()

        ' gShowDialog returns when the dialog is hidden or closed, and Close then ends it in both
        ' cases.
        Dim form As New dlgProblemReport(sTitle, info, sDetails)
        gShowDialog(form)
        form.Close()

    End Sub

    ''' <summary>
    ''' Writes the full exception to the log silently through gReportErrorEx, then writes the
    ''' problem entry and shows the dialog. Overload resolution picks this version for a
    ''' ProblemException and the private one for four strings.
    ''' </summary>
    Public Sub gReportProblem(ex As ProblemException)
        gReportErrorEx(ex, True)
        gReportProblem(ex.Title, ex.Message, ex.Hint, ex.Details)
    End Sub

    Public Function gReplaceAllSubStrings( _
                    ByVal sString As String, _
                    ByVal sSubString As String, _
                    ByVal sReplaceString As String _
                ) As String

        Dim res As String = ""

        ' Replacing a substring with itself gives the string unchanged.
        If sSubString = sReplaceString Then
            res = sString
        Else
            Dim iPos As Integer = InStr(sString, sSubString)
            If iPos = 0 Then
                res = sString
            ElseIf iPos > 0 Then
                Dim new_sString As String = sString
                Dim iStart As Integer = 1

                ' Each pass searches the already-rewritten string from the first character behind the
                ' last inserted replacement and replaces the leftmost match there, so a replacement
                ' that holds the substring is not searched again. Example: "a-b-c" with "-" and "+"
                ' becomes "a+b-c" and then "a+b+c".
                While InStr(iStart, sString, sSubString) <> 0
                    iPos = InStr(iStart, sString, sSubString)
                    Dim lStr As Integer = Len(sString)
                    Dim iSubStr As Integer = Len(sSubString)

                    ' Left keeps everything before the match and Right everything after it. For
                    ' "a-b-c", iPos = 2, lStr = 5 and iSubStr = 1, so Right takes 5 - 1 - 2 + 1 =
                    ' 3 characters, "b-c", giving "a+b-c".
                    new_sString = Left(sString, (iPos - 1)) & sReplaceString & Right(sString, lStr - iSubStr - iPos + 1)
                    sString = new_sString
                    ' In the same example iStart becomes 2 + 1 = 3, so the next search starts at
                    ' "b" and finds the second "-" at 4.
                    iStart = iPos + Len(sReplaceString)
                End While
                res = sString
            End If
        End If

        gReplaceAllSubStrings = res
    End Function


    ''' <summary>
    ''' Reads an attribute and converts it to eType, returning vDefault when the value is Nothing,
    ''' of the wrong kind, or the read fails. For TYPE_NUMBER the result is still text with the
    ''' culture's separator, not a Double: "2.5" comes back as "2,5" when "," is the separator.
    ''' </summary>
    Public Function GetAttrib(ByRef oObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal sAttrib As String, Optional ByRef vDefault As Object = Nothing, Optional ByRef eType As enumDataType = enumDataType.TYPE_ANY) As Object
        Dim vRes As Object
        Dim vValue As Object

        On Error GoTo cleaner
        If eType = enumDataType.TYPE_OBJECT Then
            vValue = oObject.GetAttribute(sAttrib)
        Else
            vValue = oObject.GetAttribute(sAttrib)
        End If

        ' A missing value is replaced by the default before conversion, so GetAttribFromVar sees
        ' the default's text form.
        If IsNothing(vValue) Then
            vValue = vDefault
        Else
            ' TYPE_NUMBER_FROM_STRING is checked with IsNumeric before any separator change;
            ' TYPE_NUMBER has both "," and "." made into the culture's separator.
            If eType = enumDataType.TYPE_NUMBER_FROM_STRING And Not IsNumeric(vValue) Then
                vValue = vDefault
            ElseIf eType = enumDataType.TYPE_NUMBER Then
                ' replace comma by decimalseparator and replace point by decimal separator
                vValue = Replace(vValue, ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                vValue = Replace(vValue, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If
        End If
        ' GetAttribFromVar takes a String, so vValue is converted to text on the way in. An object
        ' value is returned as it is.
        If eType = enumDataType.TYPE_OBJECT Then vRes = vValue Else vRes = GetAttribFromVar(vValue, vDefault, eType)

' The normal path also runs through this label; Err.Number is then 0, and vRes keeps its value.
cleaner:
        If Err.Number Then
            ' This one error code goes to GetAttrib_Warn, which reports each table and attribute
            ' pair once; every other error is reported with object name, table and attribute.
            If Err.Number = -2147220642 Then
                GetAttrib_Warn(oObject, sAttrib, Err)
            Else
                gReportError(gFPrint("GetAttrib( %1 %2.%3 )", oObject.GetAttribute("name"), oObject.GetAttribute("tablename"), sAttrib), Err.Number, Err.Description)
            End If
            vRes = vDefault
        End If

        GetAttrib = vRes
    End Function

    ''' <summary>
    ''' Empty or Nothing gives False, and a numeric value converts as a number, so "0" gives False
    ''' and "-1" or "2" give True. "WAHR" or "TRUE" in any case give True, and all other text gives
    ''' False.
    ''' </summary>
    Public Function gCBool(ByRef vValue As Object) As Boolean

        If Len(vValue) = 0 Then
            gCBool = False
        ElseIf IsNumeric(vValue) Then
            gCBool = vValue
        ElseIf UCase(vValue) = "WAHR" Or UCase(vValue) = "TRUE" Then
            gCBool = True
        ElseIf UCase(vValue) = "FALSCH" Or UCase(vValue) = "FALSE" Then
            gCBool = False
        Else
            gCBool = False
        End If
    End Function



    ''' <summary>
    ''' Fills numbered placeholders: argument 1 replaces every "%1", argument 2 every "%2", and so
    ''' on, so gFPrint("%1.%2", "tbl", "attr") gives "tbl.attr". An Object() array passed as the
    ''' only argument is taken as the ParamArray itself.
    ''' </summary>
    Public Function gFPrint(ByVal sString As String, ByVal ParamArray vArgs() As Object) As String
        Const Function_Name As String = "modHilfsfunktionen.gFPrint"
        Dim i As Short, iArg As Short

        iArg = 1


        For i = LBound(vArgs) To UBound(vArgs)

            ' Placeholders are replaced in order, so a "%2" inside the first argument's text is
            ' itself replaced by the second argument. An argument that is Nothing removes its
            ' placeholder.
            sString = sString.Replace("%" & iArg, vArgs(i))

            iArg = iArg + 1
        Next i

        gFPrint = sString


    End Function

    Public Sub gDebugMsgBox(Optional ByRef sText As String = "")

    End Sub

    Public Sub gDebugStop(Optional ByRef sText As String = "")

    End Sub

    Public Function IsSomethingBDO(ByRef oObj As ERGOPLANDOIMPLLib.DOProjectRoot) As Boolean
        If oObj Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the list view's current extended style, ORs in full-row selection, and writes the
    ''' result back, so other extended styles survive. The value returned by the SET message is
    ''' stored but not read.
    ''' </summary>
    Public Sub gSetFullRowSelect(ByRef lvwX As System.Windows.Forms.ListView)
        Dim lNewExtendedStyleFlag As Integer

        lNewExtendedStyleFlag = SendMessageLong(lvwX.Handle.ToInt32(), LVM_GETEXTENDEDLISTVIEWSTYLE, 0, 0)
        lNewExtendedStyleFlag = lNewExtendedStyleFlag Or LVS_EX_FULLROWSELECT
        lNewExtendedStyleFlag = SendMessageLong(lvwX.Handle.ToInt32(), LVM_SETEXTENDEDLISTVIEWSTYLE, 0, lNewExtendedStyleFlag)
    End Sub

    Public Structure typePoint
        Dim X As Double
        Dim Y As Double
    End Structure

    Public Structure typeLPoint
        Dim X As Integer
        Dim Y As Integer
    End Structure

    ''' <summary>
    ''' Rounds up for positive values: 2.0 equals CInt(2.0) and gives 2, while 2.3 gives Fix(2.3) +
    ''' 1 = 3. Values outside the Integer range raise an overflow in CInt.
    ''' </summary>
    Public Function Cap(ByRef a As Double) As Integer
        If a = CInt(a) Then
            Return CInt(a)
        Else
            Return CInt(Fix(a) + 1)
        End If
    End Function

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    ''' <summary>
    ''' Same reporting pattern for tools, with flag bShowErrMsgTool and the PT_TOOL configuration.
    ''' </summary>
    Private Sub lToolDoesNotMatch(ByRef bdoTool As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oBDOType As ERGOPLANDOIMPLLib.DOProjectRoot)

        Dim sText As String, vArgs() As Object

        If oConfig.bShowErrMsgTool Then
            sText = TT("Tool '<%1> - <%2>' could not be loaded because it does not match the balancing configuration!") _
                    & vbNewLine _
                    & TT("Details will be written in the logfile.")
            ReDim vArgs(1)
            vArgs(0) = bdoTool.GetAttribute("nameshort")
            vArgs(1) = bdoTool.GetAttribute("name")
            sText = gFPrint(sText, vArgs)
            dlgMsgBox.ShowDialog_Renamed(sText, TT("Error in plantype"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message for other tools anymore"), TT("OK"), "", "", "", "")
            If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then oConfig.bShowErrMsgTool = False
        End If
        oCApp.Log(gFPrint(TT("Plantype of tool <%1> - <%2> does not match!") _
                        & vbNewLine _
                        & TT("Plantype of tool <%3>, <%4>") _
                        & vbNewLine _
                        & TT("expected plantype <%5>, <%6>") _
             , bdoTool.GetAttribute("nameshort"), bdoTool.GetAttribute("name"), bdoTool.GetAttribute("tablename"), oBDOType.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_TOOL)), oConfig.GetPTType(enumConfiguration.PT_TOOL), oConfig.GetPTValue(enumConfiguration.PT_TOOL)) _
             , TT("Balancing configuration - "))
    End Sub

    ''' <summary>
    ''' On a tie b is returned; any comparison with NaN is False, so Maximum(NaN, 1) gives 1.
    ''' </summary>
    Public Function Maximum(ByVal a As Double, ByVal b As Double) As Double
        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' On a tie b is returned, as in Maximum.
    ''' </summary>
    Public Function Minimum(ByVal a As Double, ByVal b As Double) As Double
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' Returns an Object: a Double for numeric text and the Integer 0 otherwise. Empty text and
    ''' Nothing, which equals "" in a VB string comparison, give 0 silently, and any other text
    ''' shows a message box first.
    ''' </summary>
    Public Function gCNum(ByVal sText As String)
        If IsNumeric(sText) Then
            gCNum = CDbl(sText)
        ElseIf sText = "" Then
            gCNum = 0
        Else
            MsgBox("gCNum: Wert nicht numerisch! 0 wird verwendet!", vbCritical)
            gCNum = 0
        End If

    End Function


    ' ***************************************************************************************
    ' 
    ' Function    : gStartDatei (Dateioperation)
    '
    ' Aufgabe     : Datei mit Winword Excel AcrobatWriter usw starten
    '
    ' Idee        : Autostartdateien werden vom InternetExplorer gestartet
    '
    ' Einschränkungen: Ist alles so Verschachtelt daß es EXTREM Anfällig ist wegen der input Variable (Tippfehler > Desaster)
    ' ***************************************************************************************
    Function gStartDatei(ByVal hWndHandle As Integer, ByVal sDatei As String, Optional ByRef hInstance As Object = Nothing) As Boolean

        ' Opens a document, URL or command line and returns True unless an error was reported. A
        ' URL is handed to the program registered for HTM files, and an existing file goes to
        ' ShellExecute when an association is found. A file with no association is reported, and
        ' any other string is run with Shell, then with ShellExecute if Shell fails. Error 30 is
        ' raised internally to report the prepared message in sErrMsg.
        Const Function_Name As String = "gStartDatei()"


        Dim sFile As String
        Dim bFileExists As Boolean
        Dim iStartType As Short
        Dim sErrMsg As String
        Dim bAutostart As Boolean
        Dim i As Short
        Dim bError As Boolean
        Dim sKeyWords(1) As String
        Dim bInit As Boolean

        ' initialize local variables
        sErrMsg = ""
        sFile = ""

        ' 2 means launch with Shell; GetExecutable changes it to 1, meaning ShellExecute, only
        ' when it finds an association.
        iStartType = 2

        ' initialize autostart keywords
        On Error GoTo error_handler
        If Not bInit Then
            sKeyWords(0) = "HTTP://"
            sKeyWords(1) = "FTP://"
            bInit = True
        End If

        ' check if the string is autostart
        For i = LBound(sKeyWords) To UBound(sKeyWords)
            If UCase(Left(sDatei, Len(sKeyWords(i)))) = sKeyWords(i) Then
                bAutostart = True
                Exit For
            End If
        Next i

        If bAutostart Then
            ' clean datei
            sDatei = sDatei.Replace(" ", "%20")
            ' Spaces and quotes are percent-encoded and backslashes made forward slashes, so the
            ' URL survives as one quoted command-line argument.
            sDatei = sDatei.Replace("""", "%22")
            sDatei = sDatei.Replace("\", "/")


            ' The URL's own extension is ignored; the program registered for HTM is looked up and
            ' then forced to the Shell route, even if the lookup returned 1.
            sFile = GetExecutable("HTM", iStartType)

            iStartType = 2

        Else
            ' Test if the file is available
            bFileExists = System.IO.File.Exists(sDatei)

            ' Only an existing file is looked up; for anything else sFile stays empty, which sends
            ' the code to the command-line branch of case 2.
            If bFileExists Then
                sFile = GetExecutable(sDatei, iStartType)
            Else
                iStartType = 2
            End If
        End If

        Select Case iStartType
            Case 1
                ' handle shellexecute
                hInstance = ShellExecute(hWndHandle, "open", sDatei, "", System.IO.Path.GetDirectoryName(sDatei), 5)

                sErrMsg = gFPrint(TT("The application registered for documents like '%1' could not be started."), sDatei)

            Case 2
                If sDatei <> "" And sFile <> "" Then

                    sErrMsg = gFPrint(TT("The application '%1' with document '%2' could not be started."), sFile, sDatei)

                    ' Quotes inside the path are removed before it is wrapped in quotes, so the
                    ' program receives one argument, e.g. viewer.exe "C:\x\a b.htm".
                    hInstance = Shell(sFile & " """ & sDatei.Replace("""", "") & """", AppWinStyle.NormalFocus)

                ElseIf sFile <> "" Then

                    sErrMsg = gFPrint(TT("The application '%1' could not be started."), sFile)

                    hInstance = Shell(sDatei, AppWinStyle.NormalFocus)

                Else
                    ' An existing file without an association gets a message asking to install
                    ' software; Err.Raise(30) jumps to error_handler.
                    If bFileExists And sFile = "" Then
                        sErrMsg = gFPrint(TT("No application was found to start the file '%1'."), sDatei)
                        sErrMsg = sErrMsg & vbNewLine & TT("Please install the corresponding software!")
                        Err.Raise(30)
                    Else
                        ' Keine File, no Association found, no file

                        On Error Resume Next

                        'shell
                        hInstance = Shell(sDatei, AppWinStyle.NormalFocus)

                        ' From here errors no longer jump to error_handler; a failing Shell only
                        ' leaves an error number, which is cleared so the ShellExecute fallback
                        ' can run.
                        If Err.Number Then Err.Clear()

                        ' Shell gives a process ID; Nothing or 0 is taken as failure.
                        If IsNothing(hInstance) Then
                            bError = True
                        ElseIf hInstance = 0 Then
                            bError = True
                        End If

                        If bError Then
                            'shellExecute
                            hInstance = ShellExecute(hWndHandle, "open", sDatei, vbNullString, "", 5)

                            ' ShellExecute returns a value greater than 32 on success and an error
                            ' code up to 32 on failure.
                            If CBool(hInstance <= 32) Then
                                sErrMsg = gFPrint(TT("The external file '%1' could not be opened."), sDatei)
                                sErrMsg = sErrMsg & vbNewLine & TT("Please check the link to this file!")

                                ' Under Resume Next this raise does not jump; the code falls
                                ' through to error_handler with Err.Number 30 still set, which
                                ' reports sErrMsg.
                                Err.Raise(30)

                            End If
                        End If
                    End If
                End If
            ' Any start type other than 1 or 2 is reported and gives False without passing the
            ' error handler.
            Case Else
                gReportError(Function_Name, 4444, "Undefined case")
                gStartDatei = False
                Exit Function
        End Select

' Reached by a jump or by falling through. Code 30 shows the prepared sErrMsg with number 4444,
' other errors show the runtime's number and description, and no pending error means success.
error_handler:
        If Err.Number Then
            If Err.Number = 30 Then
                gReportError(Function_Name, 4444, sErrMsg)
            Else
                gReportError(Function_Name, Err.Number, Err.Description)
            End If
            gStartDatei = False
        Else
            gStartDatei = True
        End If

    End Function

    ' ***************************************************************************************
    ' 
    ' Function    : GetExecutable (Dateioperation)
    '
    ' Aufgabe     : Zur Datei assoziierte Anwendung (Programm) ermitteln
    '
    ' Idee        : Wenn es eine Datei gibt, kann es auch Anwendung geben die mit diesem Datenmodell umgehen kann.
    '               Diese Anwendung wird ermitteln indem das Betriebsystem Window gefragt wird.
    '               Das kann man herausfinden in dem man eine temporaere Datei mit derselben Endung erstellt und an 
    '               eine Shellfunktion übergibt (FindExecutable).
    Function GetExecutable(ByVal sInput As String, ByRef iStartupType As Short) As String

        ' this function uses the windows api to obtain the executable
        ' assigned to a specified file

        Dim sStr As String, i As Integer

        ' uebergabe der Dateiendung für die Ermittlung der Programmverknuepfung (Object file)
        Dim sExt As String
        ' Finds the program registered for the file's extension with FindExecutable and returns
        ' its path, setting iStartupType to 1. If nothing is found it returns "" and leaves
        ' iStartupType as the caller set it. For a path that does not exist, a temporary file with
        ' the same extension is created for the query and deleted afterwards.
        Dim sFile As String
        Dim sDirectory As String
        Dim lLen As Long
        Dim hInstance As Integer        ' Instance handle
        Dim sName As String

        ' functieresultaat code
        sFile = ""
        sDirectory = ""
        sStr = ""
        hInstance = 0
        ' The result buffer: the path FindExecutable writes into it ends at the first Chr(0),
        ' which is cut off below.
        sName = New String(" "c, 355)
        ' Accepts a full file name or a bare extension; "HTM" alone yields "HTM".
        sExt = GetExtension(sInput)

        GetExecutable = ""
        ' ohne Dateiendung: Verzeichnis mit dem Explorer oeffnen
        If sExt = "" Then
            ' Input without an extension is checked with a trailing backslash added; on success
            ' explorer.exe and the Shell route are returned.
            If System.IO.File.Exists(gAddDirSep(sInput)) Then
                GetExecutable = "explorer.exe"
                iStartupType = 2
            End If
        End If

        If sDirectory = "" Then
            If System.IO.File.Exists(sInput) Then
                ' "c:\" is passed as the default directory for the lookup.
                hInstance = FindExecutable(sInput, "c:\", sName)
            Else
                ' calling the function with a nonexistent file finds the executable
                ' for the specified extension (strExt)

                ' the api needs a valid file so we'll create a
                ' zero length temporary file
                sFile = gCreateTempFile(sExt)
                ' if success the file was created
                If sFile <> vbNullString Then
                    ' The temporary file only gives FindExecutable a real file with the wanted
                    ' extension; Kill removes it once the answer is in sName.
                    hInstance = FindExecutable(sFile, "c:\", sName)
                    ' erase the temporary file
                    Kill(sFile)
                Else
                    GetExecutable = ""
                    Exit Function
                End If
            End If
            ' get the name of the executable
            ' only returns a useful value if there
            ' is an association for the file type specified

            If hInstance = NO_ASSOCIATION_FOUND Then
                ' no association found for the extension
                ' function already set to return an empty string
            ElseIf hInstance = FILE_NOT_FOUND Then
                ' error ocurred
                ' likely the filetype is invalid
                ' function already set to return an empty string
            ElseIf hInstance <= 32 Then
                ' error ocurred
                ' function already set to return an empty string
            Else
                ' found the executable
                ' will return the name of the executable
                lLen = InStr(sName, Chr(0)) - 1
                ' Left keeps the characters before the first Chr(0): if it sits at position 20,
                ' lLen is 19.
                sStr = Left(sName, lLen)
                GetExecutable = sStr
                ' 1 tells gStartDatei to use ShellExecute.
                iStartupType = 1
            End If
        End If
    End Function

    ' ***************************************************************************************
    ' 
    ' Function    : gCreateTempFile (Dateioperation)
    '
    ' Aufgabe     : Die Aufgabe dieser Funktion besteht im erstellen einer temporaeren Datei
    '
    ' Idee        : Die function speichert die Datei im temporären Verzeichnis von Windows
    '
    ' Einschränkungen:  Wird für die Funktion GetExecutable (Dateioperation) benötigt 
    ' ***************************************************************************************
    Public Function gCreateTempFile(ByVal sExtension As String) As String

        ' Creates a small file in the system temp folder with a fixed name per extension, e.g.
        ' "<temp>\<AssemblyName>EFHC.HTM" for "HTM", and returns its path, or "" on any failure. A
        ' second call with the same extension overwrites that file.
        Dim sTempFilename As String
        Dim sTempPath As String
        Dim iLen As Short
        Dim iFileNum As Short

        On Error Resume Next

        'Windows TEMP-Verzeichnis ermitteln
        sTempPath = New String(Chr(0), 255)
        ' GetTempPath fills the buffer and returns the length of the path, so Left cuts off the
        ' unused Chr(0) padding.
        iLen = GetTempPath(255, sTempPath)
        sTempPath = Left(sTempPath, iLen)

        'Temporären Namen ermitteln
        sTempFilename = sTempPath & My.Application.Info.AssemblyName & "EFHC." & sExtension

        'Temporäre Datei erstellen
        iFileNum = FreeFile()
        ' The file is written with one line so that it exists on disk; its content does not matter
        ' to the lookup.
        FileOpen(iFileNum, sTempFilename, OpenMode.Output, OpenAccess.Write)
        WriteLine(iFileNum, "hlgl;ykg")    'Inhalt (wird nicht benoetigt)
        FileClose(iFileNum)

        ' fehlerbehandlung
        If Err.Number = 0 Then
            ' On Error Resume Next lets every step run, so one check of Err.Number at the end
            ' covers the whole sequence.
            gCreateTempFile = sTempFilename
        Else
            gCreateTempFile = ""
            Err.Clear()
        End If

    End Function

    ' Die function fügt in den Character String ein Separator ein (Directoy Separator)
    Public Function gAddDirSep(ByVal sPathName As String) As String
        Const sDirSep_bck = "\"
        Const sDirSep_fwd = "/"

        ' check http address
        If UCase(Left(sPathName, 6)) = UCase("http:/") Or UCase(Left(sPathName, 6)) = UCase("ftp://") Then
            ' only add separator if missing
            If Right(RTrim(sPathName), Len(sDirSep_bck)) = sDirSep_bck Or _
                    Right(RTrim(sPathName), Len(sDirSep_fwd)) = sDirSep_fwd Then
                gAddDirSep = Trim(sPathName)
            Else
                gAddDirSep = Trim(sPathName) & sDirSep_fwd
            End If
        Else
            ' only add separator if missing
            If Right(RTrim(sPathName), Len(sDirSep_bck)) <> sDirSep_bck Then
                gAddDirSep = RTrim(sPathName) & sDirSep_bck
            Else
                gAddDirSep = sPathName
            End If
        End If
    End Function

    ' --------------------------------------------------------------------------------
    ' Prozedur      : GetExtension
    ' --------------------------------------------------------------------------------
    '
    ' Beschreibung  : funktioniert nur fuer dateien mit extensionen die aus max. 4
    '                 zeichen bestehen. z.B.thtm
    '                 es muss ein einzelner punkt vorhanden sein (file.exe)
    '
    '                  
    ' Parameter     : sDatei = filename (x.y)
    Private Function GetExtension(ByVal sDatei As String) As String

        ' Takes a 3- or 4-character extension from a fixed position. "file.exe" has "." at
        ' position 8 - 3 = 5 and gives "exe", and "page.html" has it at 9 - 4 = 5 and gives
        ' "html". A name without a dot of up to 4 characters counts as the extension itself;
        ' anything else gives "".
        If InStr(sDatei, ".") <> 0 Then
            If Mid(sDatei, Len(sDatei) - 3, 1) = "." Then
                GetExtension = Right(sDatei, 3)
            ElseIf Mid(sDatei, Len(sDatei) - 4, 1) = "." Then
                GetExtension = Right(sDatei, 4)
            Else
                GetExtension = ""
            End If
        Else
            ' check if the value is only a extension
            If Len(sDatei) <= 4 Then
                GetExtension = sDatei
            Else
                GetExtension = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes a value to a text box, showing a numeric 0 only when bShowNull is set, so 0 displays
    ''' as an empty box by default. Non-numeric values are shown as they are.
    ''' </summary>
    Public Sub gCVarToTextBox(ByRef vWert As Object, ByRef oTextBox As System.Windows.Forms.TextBox, Optional ByRef bShowNull As Boolean = False)
        If IsNumeric(vWert) Then
            If vWert <> 0 Then
                oTextBox.Text = vWert
            Else
                If bShowNull Then
                    oTextBox.Text = vWert
                Else
                    oTextBox.Text = ""
                End If
            End If
        Else
            oTextBox.Text = vWert
        End If
    End Sub

    ''' <summary>
    ''' Formats 0.5 in the current culture and takes its second character: "0,5" gives ",", "0.5"
    ''' gives ".".
    ''' </summary>
    Public Function gsDec_Sep() As Char
        Dim dSep As Double = 0.5
        gsDec_Sep = CChar(Mid(dSep, 2, 1))
    End Function

    ''' <summary>
    ''' Plays the exclamation sound and selects the whole text, so the user's next typing replaces
    ''' the rejected input.
    ''' </summary>
    Public Sub gMarkiereFalscheEingabe(ByRef oText As System.Windows.Forms.TextBox)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        oText.Focus()
        oText.SelectionStart = 0
        oText.SelectionLength = Len(oText.Text)
    End Sub

    ''' <summary>
    ''' Key filter for numeric text boxes. It sets MaxLength, cancels the key by setting it to 0
    ''' when the box is full, then lets IsValueNumber check the character. Selected text counts as
    ''' free space because typing replaces it: with MaxLength 5, "12345" and 2 characters selected
    ''' gives 5 - 2 = 3, so the key passes. Backspace always passes.
    ''' </summary>
    Public Sub gKeyCheckOK(ByRef ctrl As System.Windows.Forms.TextBox, ByRef sOK As String, ByRef iMaxLen As Integer, ByRef KeyAsciiValue As Short)
        Dim sValue As String
        ctrl.MaxLength = iMaxLen
        If Len(ctrl.Text) - ctrl.SelectionLength >= iMaxLen And KeyAsciiValue <> System.Windows.Forms.Keys.Back Then
            KeyAsciiValue = 0
        End If
        sValue = ctrl.Text & Chr(KeyAsciiValue)
        ' KeyAsciiValue is a Short while IsValueNumber takes an Integer ByRef, so VB passes a
        ' temporary and copies the new value back, and a cancelled key reaches the caller as 0.
        IsValueNumber(KeyAsciiValue, sValue)
    End Sub

    ''' <summary>
    ''' Combo box version: the limit counts the full text without selection, and MaxLength is not
    ''' set.
    ''' </summary>
    Public Sub gKeyCheckOK(ByRef ctrl As System.Windows.Forms.ComboBox, ByRef sOK As String, ByRef iMaxLen As Integer, ByRef KeyAsciiValue As Short)
        Dim sValue As String
        If Len(ctrl.Text) >= iMaxLen And KeyAsciiValue <> System.Windows.Forms.Keys.Back Then
            KeyAsciiValue = 0
        End If
        sValue = ctrl.Text & Chr(KeyAsciiValue)

        IsValueNumber(KeyAsciiValue, sValue)
    End Sub

    ''' <summary>
    ''' Converts attribute text to eType, returning vDefault for empty, Nothing or unsuitable text.
    ''' Numbers stay text, with "," and "." made into the culture's separator only for
    ''' TYPE_NUMBER_FROM_STRING. Booleans become True or False, and any other type returns the text
    ''' unchanged.
    ''' </summary>
    Public Function GetAttribFromVar(ByVal sAttrib As String, Optional ByRef vDefault As Object = Nothing, Optional ByRef eType As enumDataType = enumDataType.TYPE_ANY) As Object
        Dim vRes As Object
        Dim vValue As Object

        vValue = sAttrib

        ' Nothing is replaced by the default; an empty string is not, so for TYPE_STRING and
        ' TYPE_ANY "" comes back as "".
        If IsNothing(sAttrib) Then
            vValue = vDefault
        End If

        Select Case eType
            Case enumDataType.TYPE_NUMBER
                If UCase(sAttrib) = "OID" Then
                    gDebugStop()
                End If
                ' TYPE_NUMBER returns the text only when IsNumeric accepts it; "abc" gives
                ' vDefault.
                If Len(vValue) = 0 Then
                    vRes = vDefault
                ElseIf IsNumeric(CStr(vValue)) Then
                    vRes = vValue
                Else
                    vRes = vDefault
                End If
            Case enumDataType.TYPE_NUMBER_FROM_STRING
                If Len(vValue) = 0 Then
                    vRes = vDefault
                Else
                    vValue = Replace(vValue, ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    ' With "," as separator, "3.75" becomes "3,75" before the IsNumeric check and
                    ' is returned as that text.
                    vValue = Replace(vValue, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    If IsNumeric(vValue) Then
                        vRes = vValue
                    Else
                        vRes = vDefault
                    End If
                End If
            Case enumDataType.TYPE_STRING
                vRes = vValue
            Case enumDataType.TYPE_BOOL
                If Len(vValue) = 0 Then
                    vRes = vDefault
                Else
                    ' Numeric text uses CBool, so "0" gives False and any other number True.
                    ' "WAHR"/"TRUE" and "FALSCH"/"FALSE" match in any case, and other words give
                    ' the default.
                    If IsNumeric(vValue) Then
                        vRes = CBool(vValue)
                    ElseIf UCase(vValue) = "WAHR" Or UCase(vValue) = "TRUE" Then
                        vRes = True
                    ElseIf UCase(vValue) = "FALSCH" Or UCase(vValue) = "FALSE" Then
                        vRes = False
                    Else
                        vRes = vDefault
                    End If
                End If
            Case Else
                vRes = vValue
        End Select


        On Error GoTo 0
        GetAttribFromVar = vRes

    End Function

    ' Dient zum Pruefen eines Attributwertes eines DO, so dass der korrekte Datentyp verwendet wird. Wird dieser nicht eingehalten,
    ' wird die Eingabe auf einen Defaultwert festgesetzt, z.B. für Eingabefelder.
    ' oObject: Das Objekt, zu welchem das Attribut gehoert.
    ' vValue: Der Wert, welcher in das Attribut geschrieben werden soll.
    ' sAttrib: für die Fehlerbehandlung, welches Attribut hier geschrieben werden soll.
    ' vDefault: Der Defaultwert, der gesetzt wird, falls der eingebene Wert nicht dem definierten Type entspricht
    ' eType: Den vom Attribut erwarteten Datentyp der gesetzt werden muss 
    Public Function SetAttributeVal(ByRef oObject As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal vValue As Object, ByVal sAttrib As String, Optional ByRef vDefault As Object = Nothing, Optional ByRef eType As enumDataType = enumDataType.TYPE_ANY) As Object
        ' Checks a value against eType with the same rules as GetAttribFromVar and returns the
        ' value or vDefault. Nothing is written to oObject; its "name" attribute is only used in
        ' the error texts. Unlike GetAttribFromVar, unsuitable numbers and booleans are reported
        ' through gReportError with number 8888.
        Dim eValtype As enumDataType
        Dim vRes As Object

        Select Case eType   ' Den Datentyp verwenden, um den als Default definierten String zu verwenden wenn notwendig.
            Case enumDataType.TYPE_NUMBER
                If UCase(sAttrib) = "OID" Then
                    gDebugStop()
                End If
                ' Empty or Nothing gives the default without a report.
                If Len(vValue) = 0 Then
                    vRes = vDefault
                ElseIf IsNumeric(CStr(vValue)) Then
                    vRes = vValue
                Else
                    ' Non-numeric input such as "12x" is reported with object name, attribute,
                    ' rejected text and default, then replaced by the default.
                    gReportError("SetAttributeVal", 8888, gFPrint(TT("Wrong data type configured in Attribute (%1::%2 = '%3'). Default ('%4') will be used."), oObject.GetAttribute("name"), sAttrib, CStr(vValue), CStr(vDefault)))
                    vRes = vDefault
                End If
            Case enumDataType.TYPE_NUMBER_FROM_STRING
                If Len(vValue) = 0 Then
                    vRes = vDefault
                Else
                    vValue = Replace(vValue, ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    vValue = Replace(vValue, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    If IsNumeric(vValue) Then
                        vRes = vValue
                    Else
                        vRes = vDefault
                        gReportError("SetAttributeVal", 8888, gFPrint(TT("Wrong data type in attribute '%1::%2'"), oObject.GetAttribute("name"), sAttrib))
                    End If
                End If
            Case enumDataType.TYPE_STRING
                vRes = vValue
            Case enumDataType.TYPE_BOOL
                If Len(vValue) = 0 Then
                    vRes = vDefault
                Else
                    If IsNumeric(vValue) Then
                        vRes = CBool(vValue)
                    ElseIf UCase(vValue) = "WAHR" Or UCase(vValue) = "TRUE" Then
                        vRes = True
                    ElseIf UCase(vValue) = "FALSCH" Or UCase(vValue) = "FALSE" Then
                        vRes = False
                    Else
                        vRes = vDefault
                        'Fehlermeldung das Wert nicht akzeptabel ist
                        gReportError("SetAttributeVal", 8888, gFPrint(TT("Wrong value or data type  in attribute  '%1::%2'"), oObject.GetAttribute("name"), sAttrib))
                    End If
                End If
            Case Else 'Geht davon aus, dass vValue schon im korrekten Datentyp eingegeben wird
                vRes = vValue
        End Select

        SetAttributeVal = vRes

    End Function

    ''' <summary>
    ''' Same reporting pattern for stations, with flag bShowErrMsgStat; the configured plan-type
    ''' attribute is read from the station itself instead of a separate type object.
    ''' </summary>
    Private Sub lStationDoesNotMatch(ByRef bdoStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot)
        Dim sText As String, vArgs() As Object

        If oConfig.bShowErrMsgStat Then
            sText = TT("The station '<%1> - <%2>' does not match the balancing configuration!") _
                    & vbNewLine _
                    & TT("Details will be written in the logfile.")

            ReDim vArgs(1)
            vArgs(0) = bdoStation.GetAttribute("nameshort")
            vArgs(1) = bdoStation.GetAttribute("name")
            sText = gFPrint(sText, vArgs)
            dlgMsgBox.ShowDialog_Renamed(sText, TT("Error in plantype"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message for other stations anymore"), TT("OK"), "", "", "", "")
            If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then oConfig.bShowErrMsgStat = False
        End If
        oCApp.Log(gFPrint(TT("plantype of station <%1> - <%2> does not match!") _
                        & vbNewLine _
                        & TT("Plantype of station <%3>, <%4>") _
                        & vbNewLine _
                        & TT("expected plantype <%5>, <%6>") _
                  , bdoStation.GetAttribute("nameshort"), bdoStation.GetAttribute("name"), bdoStation.GetAttribute("tablename"), bdoStation.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_STATION)), oConfig.GetPTType(enumConfiguration.PT_STATION), oConfig.GetPTValue(enumConfiguration.PT_STATION)) _
                  , TT("Balancing configuration - "))
    End Sub

    ''' <summary>
    ''' Runs a fixed batch file with the given document as its argument. The batch folder comes from
    ''' a registry value, or the system temp folder when that value is empty; without the batch file
    ''' only an information box is shown.
    ''' </summary>
    Public Sub StartCATIAWithCATProduct(ByVal sE5Datei As String)
        Dim bBatchExists As Boolean, sBatchName As String, sBatchPath As String

        sBatchPath = gGetKeyValue("Software\selveto\ergoplan", "ergomas_temp", HKEY_LOCAL_MACHINE, "", True)
        If Len(sBatchPath) > 0 Then
            ' The registry folder gets a backslash added, while GetTempPath already ends with one.
            sBatchPath = sBatchPath & "\"
        Else
            sBatchPath = System.IO.Path.GetTempPath()
        End If
        sBatchName = sBatchPath & "DMUNavStart.bat"

        If System.IO.File.Exists(sBatchName) Then
            bBatchExists = True
        Else
            MsgBox(gFPrint(TT("Batch file '%1' was not found!"), sBatchName), MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The batch path plus the quoted document is neither a URL nor an existing file, so
        ' gStartDatei leaves sFile empty and runs the whole string with Shell, falling back to
        ' ShellExecute.
        gStartDatei(oCApp.frmMain.Handle.ToInt32, sBatchName & " """ & sE5Datei.Replace("""", "") & """")

        If Not bBatchExists Then Kill(sBatchName)
    End Sub

    ''' <summary>
    ''' Pulls digits out of an ID string and returns them as an Integer, or -1 when they are not
    ''' numeric. The OID lies between the first "-" and the first "#", and the class part runs from
    ''' two characters after the first "," to the last character but one. sPoetID is ByRef, so the
    ''' caller's variable is trimmed too.
    ''' </summary>
    Public Function lUniqueOIDFromPoetID(ByRef sPoetID As String, Optional ByRef bWithClassID As Boolean = False) As Integer
        Dim sOID As String, sClassIDTemp As String, lStartOID As Integer, lEndOID As Integer, lStartClassID As Integer, lEndClassID As Integer

        sPoetID = Trim(sPoetID)
        lStartOID = InStr(sPoetID, "-") + 1
        lEndOID = InStr(sPoetID, "#") - 1
        lStartClassID = InStr(sPoetID, ",") + 2
        lEndClassID = Len(sPoetID) - 1

        ' For "A-123#B, 45)": "-" at 2 and "#" at 6 give "123"; "," at 8 gives start 10 and end
        ' 11, so the class part is "45". With bWithClassID the result is 45123. Digits beyond the
        ' Integer range raise an overflow in CInt.
        sOID = Mid(sPoetID, lStartOID, lEndOID - lStartOID + 1)
        sClassIDTemp = Mid(sPoetID, lStartClassID, lEndClassID - lStartClassID + 1)
        If bWithClassID Then sOID = CStr(sClassIDTemp & sOID)
        If IsNumeric(sOID) Then
            lUniqueOIDFromPoetID = CInt(sOID)
        Else
            lUniqueOIDFromPoetID = -1
        End If

    End Function

    ''' <summary>
    ''' Reads the screen's logical pixels per inch into the global X and Y values; the DC is
    ''' released right after the two queries.
    ''' </summary>
    Public Sub RetrievePixelsPerInch()
        Dim hDc As Integer
        hDc = GetDC(0)
        g_lPixelsPerInchX = GetDeviceCaps(hDc, LOGPIXELSX)
        g_lPixelsPerInchY = GetDeviceCaps(hDc, LOGPIXELSY)
        hDc = ReleaseDC(0, hDc)
    End Sub

    ''' <summary>
    ''' Stores a form's window state, position, size and a focus flag under
    ''' RegKey\balancingwindows\&lt;form name&gt;, in either the default or the stored-position key.
    ''' ResetMDIWindowPosition clears the same values.
    ''' </summary>
    Public Sub SaveMDIWindowPosition(ByVal oFormCtrl As Form, Optional ByVal bdefaultPos As Boolean = False, Optional bFocused As Boolean = False)
        Dim sPath As String

        If bdefaultPos Then
            sPath = oCApp.RegKey & "\balancingwindows\" & oFormCtrl.Name & "\defaultPosition"
        Else
            sPath = oCApp.RegKey & "\balancingwindows\" & oFormCtrl.Name & "\storedPosition"
        End If

        ' save window state
        gSetKeyValue(sPath, "State", oFormCtrl.WindowState, REG_SZ, HKEY_CURRENT_USER)

        ' window state has to be be normal to store position
        If oFormCtrl.WindowState = FormWindowState.Normal Then
            ' A normal window stores its current bounds.
            gSetKeyValue(sPath, "left", oFormCtrl.Left, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "top", oFormCtrl.Top, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "width", oFormCtrl.Width, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "height", oFormCtrl.Height, REG_SZ, HKEY_CURRENT_USER)
            ' CInt(True) is -1, so the flag is stored as "-1" or "0".
            gSetKeyValue(sPath, "hasFocus", CStr(CInt(bFocused)), REG_SZ, HKEY_CURRENT_USER)
        Else
            ' A maximized or minimized window stores RestoreBounds, the bounds it returns to when
            ' restored, so its normal size and place are kept.
            gSetKeyValue(sPath, "left", oFormCtrl.RestoreBounds.Left, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "top", oFormCtrl.RestoreBounds.Top, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "width", oFormCtrl.RestoreBounds.Width, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "height", oFormCtrl.RestoreBounds.Height, REG_SZ, HKEY_CURRENT_USER)
            gSetKeyValue(sPath, "hasFocus", CStr(CInt(bFocused)), REG_SZ, HKEY_CURRENT_USER)
        End If
    End Sub


    ''' <summary>
    ''' Clears the values SaveMDIWindowPosition writes, using the same key path, by storing empty
    ''' text and a focus flag of "0".
    ''' </summary>
    Public Sub ResetMDIWindowPosition(ByVal sFormName As String, Optional ByVal bdefaultPos As Boolean = False)
        Dim sPath As String

        If bdefaultPos Then
            sPath = oCApp.RegKey & "\balancingwindows\" & sFormName & "\defaultPosition"
        Else
            sPath = oCApp.RegKey & "\balancingwindows\" & sFormName & "\storedPosition"
        End If


        gSetKeyValue(sPath, "State", "", REG_SZ, HKEY_CURRENT_USER)


        gSetKeyValue(sPath, "left", "", REG_SZ, HKEY_CURRENT_USER)

        gSetKeyValue(sPath, "top", "", REG_SZ, HKEY_CURRENT_USER)

        gSetKeyValue(sPath, "width", "", REG_SZ, HKEY_CURRENT_USER)

        gSetKeyValue(sPath, "height", "", REG_SZ, HKEY_CURRENT_USER)

        gSetKeyValue(sPath, "hasFocus", "0", REG_SZ, HKEY_CURRENT_USER)

    End Sub

    Public Sub LoadWindowPosition(ByVal oFormCtrl As Form, Optional ByVal bdefaultPos As Boolean = False)

    End Sub

    ''' <summary>
    ''' Stores each column's width under the form and list view key, and its display position under
    ''' the form's "columnindex" key. Both are named by the column's header text, so two columns
    ''' with the same text share one entry.
    ''' </summary>
    Public Sub SaveColumnsForListview(ByVal oForm As Form, ByVal lView As ListView)
        Dim sPath As String, sColName As String
        Dim oCol As ColumnHeader

        sPath = oCApp.RegKey & "\balancingwindows\" & oForm.Name & "\" & lView.Name

        For Each oCol In lView.Columns
            sColName = oCol.Text
            gSetKeyValue(sPath, sColName, oCol.Width, REG_SZ, HKEY_CURRENT_USER)
            oCol.Text = sColName
        Next oCol

        sPath = oCApp.RegKey & "\balancingwindows\" & oForm.Name & "\columnindex"

        For Each oCol In lView.Columns
            sColName = oCol.Text
            gSetKeyValue(sPath, sColName, oCol.DisplayIndex, REG_SZ, HKEY_CURRENT_USER)
            oCol.Text = sColName
        Next oCol

    End Sub

    ''' <summary>
    ''' Reads a width from the key path SaveColumnsForListview uses, named by the column text, and
    ''' converts it with CInt.
    ''' </summary>
    Public Function LoadColumnWidth(ByVal sFormName As String, ByVal sListViewName As String, ByVal sColumnText As String) As Integer
        Dim sPath As String

        sPath = oCApp.RegKey & "\balancingwindows\" & sFormName & "\" & sListViewName

        LoadColumnWidth = CInt(gGetKeyValue(sPath, sColumnText, -2147483647, CInt(-1), False))
    End Function

    ''' <summary>
    ''' Lets digits, Backspace (8) and Enter (13) pass. The culture's decimal separator passes only
    ''' while sValue, the text with the new key appended, holds it at most once. Any other key is
    ''' set to 0 and the Hand sound plays, which also happens for a key already cancelled to 0 by
    ''' the caller.
    ''' </summary>
    Private Sub IsValueNumber(ByRef KeyAscii As Integer, ByRef sValue As String)

        Select Case KeyAscii
            Case 48 To 57
            Case 8 ' = backspace
            Case 13 ' = Enter
            Case Else ' andere keys nur:
                ' wenn es das dezimaltrennzeichen ist, darf es nur einmal vorhanden sein!
                If Chr(KeyAscii) = gsDec_Sep() Then
                    ' Typing "," after "1,5" gives sValue "1,5," with two separators, so the key
                    ' is cancelled; after "15" the count is 1 and the key passes.
                    If StrCount(sValue, gsDec_Sep(), CompareMethod.Binary) > 1 Then
                        KeyAscii = 0
                        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
                    Else
                        Exit Sub
                    End If
                Else
                    KeyAscii = 0
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Counts occurrences of sFind in sText, returning -1 for an empty search text.
    ''' </summary>
    Private Function StrCount(ByVal sText As String, ByVal sFind As String, Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) As Long

        Dim lCount As Long, lSearchPos As Long

        If Len(sFind) = 0 Then
            StrCount = -1
            Exit Function
        End If
        Do
            ' Each search starts one character after the last match, so overlapping matches count:
            ' "aa" in "aaa" is found at 1 and 2, giving 2.
            lSearchPos = InStr(lSearchPos + 1, sText, sFind, CompareMethod)
            If lSearchPos > 0 Then lCount = lCount + 1
        Loop Until lSearchPos = 0
        StrCount = lCount

    End Function
End Module
