' Holds application-wide state for the balancing module and runs its startup and shutdown. InitApp
' drives a fixed order: it loads the language and global settings, reads the command line to
' choose the data source, checks out a license for the client source, shows the main form,
' connects the data manager, loads the project and workplace configuration, optionally starts a
' new balancing, and then restores the child windows saved in the registry. ShowProgress disables
' the main form while the shared progress dialog is up, and hiding the dialog re-enables it
' through SetHourglass. Log appends numbered entries to one INI-style section per run and rotates
' the file once it passes 1,000,000 bytes. Every startup failure ends in ExitApp, which saves
' settings, terminates the data manager, checks the license back in and ends the process.
Option Strict Off
Option Explicit On

Imports System.IO
Imports E5ClientAuthentication.BDSInteraction
Imports E5ClientAuthentication
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class C_App

    ''' <summary>
    ''' Replaced with a new, initialised collection on every InitLanguage call, so it stays Nothing
    ''' until InitApp has run that step.
    ''' </summary>
    Public colText As C_TranslatableTextColl '- Sprachenhandling

    ''' <summary>
    ''' Created together with this object; ShowProgress, SetHourglass, gCenterForm and
    ''' ShowMDIChildWindows all work on this one instance.
    ''' </summary>
    Public frmmain As frmMDIMain = New frmMDIMain

    '__Member variables
    Private m_LogDatei As String
    ''' <summary>
    ''' Filled from the registry by InitLanguage.
    ''' </summary>
    Private m_lLanguageID As Integer

    ''' <summary>
    ''' Set only by CheckForProcessGraphLicense and exposed through IsProcGraphLicenseAvailable; it
    ''' stays False when that check never runs or the source is not the client.
    ''' </summary>
    Private m_bProcessGraphLicense As Boolean = False


    ''' <summary>
    ''' Native license entry points. The code treats a False checkout result as "no license". A
    ''' successful checkout of the main feature is checked in by ExitApp, while the process-planning
    ''' feature is checked in right after it is probed.
    ''' </summary>
    Private Declare Sub CoCheckInLicense Lib "COLICENSE.DLL" Alias "COCHECKINLICENSE" (ByVal sFeature As String)
    Private Declare Function CoCheckOutLicense Lib "COLICENSE.DLL" Alias "COCHECKOUTLICENSE" (ByVal sFeature As String, ByVal sVersion As String) As Boolean

    Public Property lLanguageID() As Integer
        Get
            lLanguageID = m_lLanguageID
        End Get
        Set(ByVal Value As Integer)
            m_lLanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Set from the command line by AnalyseCmdParameter through eBDSourceType; it decides license
    ''' handling, settings saving on exit and whether the workplace dialog is forced.
    ''' </summary>
    Private m_eSourceType As enumBDSSource
    ''' <summary>
    ''' Becomes True only after a successful checkout, so ExitApp checks in nothing for IDE runs,
    ''' XML sources or failed checkouts.
    ''' </summary>
    Private m_bLicenseCheckedOut As Boolean
    ''' <summary>
    ''' Changed only through SetfrmMainLoaded, not by showing frmmain; ShowProgress and
    ''' SetActualProgress disable the main form only while it is True.
    ''' </summary>
    Private m_bfrmMainVisible As Boolean
    ''' <summary>
    ''' Assigned in InitGlobalVars; RegKey and the window-state lookups in ShowMDIChildWindows
    ''' depend on it being set first.
    ''' </summary>
    Private m_sRegPath As String

    '__Member functions

    Public ReadOnly Property sRegPath() As String
        '-------------------------------------------
        Get
            sRegPath = m_sRegPath
        End Get
    End Property


    Public Function GetVersion() As String

        GetVersion = gFPrint("%1.%2.%3", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, VB6.Format(My.Application.Info.Version.Revision, "000"))

    End Function


    Public Function IsfrmMainVisible() As Boolean
        IsfrmMainVisible = m_bfrmMainVisible
    End Function


    Public Sub SetHourglass(ByVal bOn As Boolean)
        ' Switching the hourglass on leaves the main form as it is, so a form disabled by
        ' ShowProgress stays disabled; switching it off enables the main form.
        If Not bOn Then oCApp.frmmain.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns the text after "/name:" up to the next "/" or the end of the line, trimmed. Because
    ''' the next slash ends the value, a value cannot contain "/". Under the IDE the command line is
    ''' read from the first line of a parameter file in the parent folder instead of Command().
    ''' </summary>
    Public Function GetCmdLineParameter(ByVal sName As String) As String
        'Function liefert die Position des lesenden Zeigers auf die Kommandozeile, den Befehl und
        'die Kommandozeile
        'hier kein "On Error"

        Dim iStart As Short
        Dim iEnd As Short
        Dim iCommandLinePosStart As Short
        Dim sCommandline As String

        If gIsRunningInIDE() = True Then
            Try
                Using sr As StreamReader = New StreamReader("..\EPBalancing.param")
                    sCommandline = sr.ReadLine()
                    sr.Close()
                End Using
            Catch ex As System.Exception
                ' Without the parameter file there is no command line to parse; ExitApp then ends
                ' the process.
                MessageBox.Show("The file 'EPBalancing.param' could not be opened. The application has to be terminated!", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ExitApp(False)
            End Try
        Else
            sCommandline = Command()
        End If

        'Wert-Postition des gefragten Switches suchen

        iStart = 2 + Len(sName)
        ' iStart (2 + name length) is the offset from the slash to the first value character, e.g.
        ' "/id:" has length 4 for the name "id", so the value starts at position + 4.
        iCommandLinePosStart = InStr(1, sCommandline, "/" & sName & ":")
        ' An absent switch returns an empty string, which AnalyseCmdParameter treats as a missing
        ' parameter.
        If iCommandLinePosStart = 0 Then
            GetCmdLineParameter = ""
            Exit Function
        Else
            If sName.Equals("currentfiltersettings") Then
                iEnd = InStr(iCommandLinePosStart + 2, sCommandline, "/")
            Else
                iEnd = InStr(iCommandLinePosStart + 2, sCommandline, "/")
            End If

            ' Worked example: line "/id:abc /BDS:x.xml", name "id": position 1, next "/" at 9,
            ' length 9 - 1 - 4 = 4 gives "abc ", trimmed to "abc". With no later slash the rest of
            ' the line is taken.
            If iEnd = 0 Then
                GetCmdLineParameter = Trim(Mid(sCommandline, iCommandLinePosStart + iStart))
            Else
                GetCmdLineParameter = Trim(Mid(sCommandline, iCommandLinePosStart + iStart, iEnd - iCommandLinePosStart - iStart))
            End If
        End If

    End Function


    ''' <summary>
    ''' Reopens the child windows whose positions were stored under RegKey\balancingwindows\&lt;form
    ''' name&gt;\storedPosition. A form reopens only when top, left, height and width are all
    ''' present, and its stored state string is passed to the view's Show. The form flagged with
    ''' focus is remembered so that it can be activated and given its window state once all forms
    ''' are open.
    ''' </summary>
    Private Sub ShowMDIChildWindows()
        Dim sPrevForm As String
        Dim sPrevFormWindowState As String
        Dim sPrevFormState As String
        Dim bShowedOneWindow As Boolean = False


        Dim sStatesStartString As String

        sStatesStartString = oCApp.RegKey() & "\balancingwindows\"

        Dim bProcListVisible As Boolean = False

        ' Evaluated before restoring, so the process list can be forced open afterwards even
        ' without a stored position.
        bProcListVisible = oCDAta.IsAnyProccesUnBalanced()

        sPrevForm = ""
        sPrevFormWindowState = ""
        sPrevFormState = ""

        Dim [sTop] As String
        Dim sLeft As String
        Dim sHeight As String
        Dim sWidth As String
        Dim sFormState As String
        Dim sItem As String
        For Each sItem In formCollection
            ' Skips an entry only when it equals the entry just before it, so repeats of a name
            ' are ignored only when they are adjacent in formCollection.
            If sPrevForm <> sItem Then
                sPrevForm = sItem

                sFormState = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "state", , "")

                Dim bHasFocus As String = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "hasfocus", , "")

                [sTop] = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "top", , "")
                sLeft = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "left", , "")
                sHeight = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "height", , "")
                sWidth = gGetKeyValue(sStatesStartString & sItem & "\storedPosition", "width", , "")

                ' A missing coordinate leaves the form closed and does not count it as restored.
                Dim bFormPositionWasFound As Boolean = [sTop] <> "" And sLeft <> "" And sHeight <> "" And sWidth <> ""
                If bFormPositionWasFound Then

                    Select Case sItem
                        Case "frmBalancing2D"
                            oCV_Balancing.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmBalancingList"
                            oCV_ListBalancing.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmProcessList"
                            oCV_ProcList.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmStatistik"
                            oCV_Statistics.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmProcessGraph"
                            oCV_ProcGraph.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmWalkway2D"
                        Case "frmWalkwayList"
                            oCV_WalkwayList.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmWorkplaceList"
                            oCV_WPList.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmBarGraph"
                            oCV_BarGraph.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmResourceBarGraph"
                            ' a view of PMS balancings, as its menu item
                            If oFeature.IsPMS Then oCV_ResourceBarGraph.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmRessourceList"
                            oCV_RessourceList.Show(sFormState, [sTop], sLeft, sHeight, sWidth)
                        Case "frmWorkplaceToolList"
                            If oGlobalSettings.bMergeToolsAutomatically Then
                                oCV_WorkplaceToolList.Show("", sFormState, [sTop], sLeft, sHeight, sWidth)
                            End If
                    End Select

                    ' The stored value "-1" marks the window that had focus; when several carry
                    ' it, the last one in formCollection wins.
                    If bHasFocus = "-1" Then
                        sPrevFormWindowState = sItem
                        sPrevFormState = sFormState
                    End If

                    ' Set for every form with a complete position, even when its case opens
                    ' nothing because a feature or setting is off; the default view below is then
                    ' skipped.
                    bShowedOneWindow = True
                End If
            End If

        Next
        ' Unbalanced processes force the process list open even without a stored position; it is no
        ' restored window, so the default view below still opens.
        If bProcListVisible And Not oCV_ProcList.Visible Then
            oCV_ProcList.Show("", "", "", "", "")
        End If

        If Not bShowedOneWindow Then
            'Kein sichtbares Fenster gefunden (z. B. noch keine Positionskoordinaten in Reg vorhanden), 
            'das Balancing zeigen (oder List. wenn Rohbau)
            If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) = True Then
                oCV_ListBalancing.Show("", "", "", "", "")
            Else
                oCV_Balancing.Show("", "", "", "", "")
            End If
        Else
            'Das neue Zeugs in Reg. abarbeiten und Fenster, die vorher geöffnet waren, wieder aufmachen

            'Offene Fenster bestimmen
            Dim frm As Form
            ' Stops at the first MDI child that is either the process list (when unbalanced
            ' processes exist) or the remembered focused form, so the order of MdiChildren decides
            ' which of the two gets activated.
            For Each frm In frmmain.MdiChildren
                If frm.Name = "frmProcessList" And bProcListVisible = True Then
                    frm.Activate()
                    Exit For
                    'Prüfen, ob das bereits offene Fenster auch in der Windows-State-Liste ist
                ElseIf frm.Name = sPrevFormWindowState And sPrevFormWindowState <> "" Then
                    frm.Activate()
                    ' The stored state must be the numeric FormWindowState value, e.g. "2"
                    ' restores Maximized.
                    frm.WindowState = CInt(sPrevFormState)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes each line of sMessage as a key "EventNNN" into one section of the log file. Only the
    ''' first line carries sTitle; later lines are indented by spaces of the same width. Example on
    ''' the first call: Log("a" &amp; vbCrLf &amp; "b", "Init") writes Event001 = "Init   a" and
    ''' Event002 = four spaces plus "   b".
    ''' </summary>
    Public Sub Log(ByVal sMessage As String, ByVal sTitle As String)
        ' A Nothing message triggers a debugger break before anything is written.
        If sMessage Is Nothing Then Debugger.Break()

        ' Errors while logging never reach the caller; Err is checked once after the write loop.
        On Error Resume Next

        Dim iInsert As Short
        Dim aString() As String
        Dim sanothermessage As String
        Dim sLineTitle As String
        Dim sLogError As String

        ' Ensures at most one application-log entry about logging failures per process.
        Static bLogExceptionWasWritten As Boolean
        ' Keeps counting across calls, so key numbers stay unique within the run's section; past
        ' 999 the "000" format simply yields four digits.
        Static lLineNum As Integer ' = 0


        ' Created on the first call and reused afterwards, so every entry of a run lands in one
        ' section named after the start time and the version.
        Static sSection As String
        If Len(m_LogDatei) = 0 Then
            Dim PathToLogDir As String
            Dim sKey As String
            Dim sValue As String

            Const sDefValue As String = ""

            sKey = "SOFTWARE\SELVETO\ERGOPLAN\common"
            sValue = "loggingpath"
            ' GetDirectoryName treats the stored value as a file
            ' path, so "C:\logs\x.log" yields "C:\logs". With no value the temp folder is used.
            PathToLogDir = gGetKeyValue(sKey, sValue, HKEY_LOCAL_MACHINE, sDefValue, True)
            If Len(PathToLogDir) > 0 Then
                PathToLogDir = Path.GetDirectoryName(PathToLogDir)
            Else
                PathToLogDir = Path.GetTempPath
            End If

            ' GetTempPath already ends with "\" while GetDirectoryName does not, so the separator
            ' is added only when missing, e.g. "C:\logs" becomes "C:\logs\<assembly name>.LOG".
            m_LogDatei = PathToLogDir & IIf(Right(PathToLogDir, 1) = "\", "", "\") & My.Application.Info.AssemblyName & ".LOG"
        End If

        If File.Exists(m_LogDatei) Then
            ' Above 1,000,000 bytes the file is copied to a timestamp-suffixed name and deleted,
            ' so the next write starts a new file.
            If FileLen(m_LogDatei) > 1000000 Then
                FileCopy(m_LogDatei, m_LogDatei & "_" & VB6.Format(Now, "yyyy.mm.dd_hhmmss"))
                Kill(m_LogDatei)
                ' Clears errors from the copy or delete, so rotation problems are not reported as
                ' logging failures below.
                Err.Clear()
            End If
        End If

        If Len(sSection) = 0 Then sSection = "Start_" & VB6.Format(Now, "General Date") & "_V_" & gFPrint("%1.%2.%3", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision)

        'auch "\r"-character interprete 
        sMessage = gReplaceAllSubStrings(sMessage, vbCrLf, vbCr)

        ' CRLF was first reduced to CR, so both CRLF and a lone CR split lines; a lone LF does
        ' not.
        aString = sMessage.Split(New String() {vbCr}, StringSplitOptions.None)

        iInsert = 0
        Dim sLine As String
        For Each sLine In aString
            lLineNum = lLineNum + 1
            sanothermessage = sLine
            ' sTitle is used only for the first line; later lines get blanks of the same length so
            ' the text columns line up.
            sLineTitle = IIf(iInsert = 0, sTitle, New String(" "c, Len(sTitle)))
            iInsert = 1

            oCMPASupport.gWritePrivProfString(sSection, "Event" & VB6.Format(lLineNum, "000"), sLineTitle & "   " & sanothermessage, m_LogDatei)

        Next sLine


        ' Reports the last remaining error, with a stack trace, to the application log, but only
        ' the first time in the process.
        If Err.Number <> 0 Then
            If bLogExceptionWasWritten = False Then
                sLogError = "CApp::Log (line " & Err.Erl.ToString() & ") " & Err.Description
                My.Application.Log.WriteEntry(sLogError, TraceEventType.Error)
                My.Application.Log.WriteEntry(Environment.StackTrace)
                bLogExceptionWasWritten = True
            End If
            Err.Clear()
            On Error GoTo 0
        End If

    End Sub

    Public Function GetLogDatei() As String
        GetLogDatei = m_LogDatei
    End Function


    ''' <summary>
    ''' Same value as sRegPath, empty until InitGlobalVars has run.
    ''' </summary>
    Public Function RegKey() As String
        RegKey = sRegPath
    End Function

    ''' <summary>
    ''' Only records the flag; it neither shows nor hides frmmain.
    ''' </summary>
    Friend Sub SetfrmMainLoaded(ByVal bLoaded As Boolean)
        m_bfrmMainVisible = bLoaded
    End Sub

    ''' <summary>
    ''' Shows, updates or hides the shared progress dialog. On show it disables the visible main
    ''' form, sizes the dialog, opens it once, applies only the non-empty or positive arguments and
    ''' pumps messages so the dialog repaints. Hiding re-enables the main form through SetHourglass
    ''' and closes the dialog. iStep records how far the call got for the error report.
    ''' </summary>
    Public Sub ShowProgress(ByVal bShow As Boolean,
                            Optional ByVal lActual As Integer = 0,
                            Optional ByRef sTitle As String = "",
                            Optional ByRef lMin As Integer = Nothing,
                            Optional ByRef lMax As Integer = Nothing,
                            Optional ByRef sSubTitle As String = "",
                            Optional ByRef sSubSubTitle As String = "",
                            Optional ByRef lTotal As Integer = -10)
        ' Any error jumps to L0 and is reported as e.g. "CApp.ShowProgress, Step 40"; the normal
        ' path also reaches L0, but with Err.Number 0 it reports nothing.
        On Error GoTo L0

        Dim iStep As Integer

        Const sProcedureName As String = "CApp.ShowProgress"

        iStep = 10

        If bShow = True Then
            If IsfrmMainVisible() Then
                iStep = 15
                frmmain.Enabled = False
            End If
            With dlgProgress
                iStep = 20
                .WindowState = FormWindowState.Normal

                iStep = 25
                ' The taller 2850-twip layout is used only when lTotal is zero or more; the
                ' default of -10 gives the 2000-twip height.
                If lTotal > -1 Then
                    .Height = VB6.TwipsToPixelsY(2850)
                Else
                    .Height = VB6.TwipsToPixelsY(2000)
                End If

                iStep = 30
                ' Opened only when not yet visible: modeless and owned by frmmain while the main
                ' form is visible, otherwise as a standalone window. Later calls just update it.
                If .Visible = False Then
                    If oCApp.IsfrmMainVisible() = True Then
                        Call oCApp.SetHourglass(True)
                        VB6.ShowForm(dlgProgress, 0, frmmain)
                    Else
                        .Show()
                    End If
                    .Cursor = Cursors.WaitCursor
                End If

                iStep = 40
                If Len(sTitle) > 0 Then .Text = sTitle
                If lMin > 0 Then .prbAVOs.Minimum = 0
                ' The maximum and its label change only for a positive lMax, so passing 0 keeps
                ' the previous range.
                If lMax > 0 Then
                    .prbAVOs.Maximum = lMax
                    .lblAnzAVOs.Text = CStr(lMax)
                End If

                iStep = 50
                ' -1 advances by one but never past Maximum, e.g. Max 100, Value 99 becomes 100
                ' and stays at 100. Other values are applied only when they do not exceed Maximum.
                If lActual = -1 Then
                    .prbAVOs.Value = Minimum(dlgProgress.prbAVOs.Maximum, dlgProgress.prbAVOs.Value + 1)
                Else
                    If lActual <= .prbAVOs.Maximum Then .prbAVOs.Value = lActual
                End If

                iStep = 60
                If Len(sSubTitle) > 0 Then
                    .Label1.Text = sSubTitle
                End If

                iStep = 70
                If Len(sSubSubTitle) > 0 Then
                    .Label2.Text = sSubSubTitle
                End If

            End With
            iStep = 75
            ' Lets the dialog repaint while the caller continues long synchronous work.
            Call Application.DoEvents()
        Else
            'Fortschrittsbalken deaktivieren
            iStep = 80
            ' SetHourglass(False) re-enables frmmain, undoing the disable done on show.
            If oCApp.IsfrmMainVisible() Then
                Call oCApp.SetHourglass(False)
            End If
            iStep = 85
            dlgProgress.Hide()
            dlgProgress.Close()
        End If

L0:
        If Err.Number > 0 Then
            Call gReportError(gFPrint("%1, Step %2", sProcedureName, iStep), Err.Number, Err.Description)
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' A lighter update than ShowProgress: it neither shows nor resizes the dialog and does not
    ''' pump messages, so it relies on a prior ShowProgress(True). Unlike ShowProgress, any lActual
    ''' of zero or more is applied without comparing it to Maximum.
    ''' </summary>
    Public Sub SetActualProgress(ByVal lActual As Integer, ByVal lMin As Integer, ByVal lMax As Integer, ByRef sSubSubTitle As String)
        If IsfrmMainVisible() Then frmmain.Enabled = False

        If lMin > 0 Then dlgProgress.prbAVOs.Minimum = 0
        If lMax > 0 Then
            dlgProgress.prbAVOs.Maximum = lMax
            dlgProgress.lblAnzAVOs.Text = CStr(lMax)
        End If

        If lActual >= 0 Then dlgProgress.prbAVOs.Value = lActual
        If Len(sSubSubTitle) > 0 Then dlgProgress.Label2.Text = sSubSubTitle

    End Sub

    ''' <summary>
    ''' Shows one icon and label per restriction that oError flags, placed left to right in
    ''' 1300-twip slots, and returns True when the dialog's Tag reads "TRUE" afterwards. It also
    ''' returns True without a dialog when the setting is off or when a fixed layout has only a
    ''' material violation; otherwise it returns False.
    ''' </summary>
    Public Function ReportError(ByRef oError As C_Error) As Boolean

        Dim iError As Short
        Dim sProcessNr As String = ""
        Dim sProcess As String = ""

        If oGlobalSettings.bShowRestrictionViolationDlg Then
            With dlgRestrictionViolation
                ' All eight slots are hidden first, so only the flags of this call show.
                For iError = 1 To 8
                    .imgerror(iError).Visible = False
                    .lblerror(iError).Visible = False
                Next
                ' bSequenceOut and bSequenceInside are not part of this test, so they do not
                ' prevent the shortcut.
                If oCDAta.bFixLayout Then
                    If oError.bTyp = False And oError.bWorkarea = False And oError.bStationLinkeage = False And oError.bSequenceIn = False And oError.bWorkplaceLock = False And oError.bHeight = False And oError.bMaterial = True Then
                        .Tag = "TRUE"
                        ReportError = True
                        Exit Function
                    End If
                End If

                iError = 0
                If oError.bTyp = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 1)
                End If
                If oError.bWorkarea = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 2)
                End If
                If oError.bStationLinkeage = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 3)
                End If

                ' Sequence-in and sequence-out share one icon, control 4.
                If oError.bSequenceIn = True Or oError.bSequenceOut = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 4)
                End If

                If oError.bSequenceInside = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 5)
                End If

                ' With a fixed layout a material violation is never shown.
                If oError.bMaterial = True And oCDAta.bFixLayout = False Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 6)
                End If

                If oError.bWorkplaceLock = True Then
                    iError = iError + 1
                    Call ReportError_ShowControl(iError, 7)
                End If
                If oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) = True Then
                    If oError.bHeight = True Then
                        iError = iError + 1
                        Call ReportError_ShowControl(iError, 8)
                    End If
                End If
                Dim oneCol As Integer = VB6.TwipsToPixelsX(120)
                ' Width is 120 + violations × 1300 + 120 twips, but at least 3400, e.g. 3
                ' violations give 4140 twips, while 1 violation gives 1540, raised to 3400.
                .Width = Math.Max(VB6.TwipsToPixelsX(3400), oneCol + VB6.TwipsToPixelsX(iError * 1300) + oneCol)

                ' Without a process the number and name stay empty, giving "<> - <>" in the text.
                If Not oError.oProcess Is Nothing Then
                    sProcessNr = oError.oProcess.sNR
                    sProcess = oError.oProcess.sName
                End If
                Dim strErrDescr As String
                strErrDescr = TT("Moving of process <") & sProcessNr
                strErrDescr = strErrDescr & TT("> - <")
                strErrDescr = strErrDescr & sProcess
                strErrDescr = strErrDescr & TT("> leads to the following restriction violations:")
                .SetDescription(strErrDescr)

            End With

            Call gShowDialog(dlgRestrictionViolation) '- Meldung ausgeben

            '--- In das Konzept eingreifen??? ---
            With dlgRestrictionViolation
                ' The result depends only on the Tag the dialog holds after gShowDialog returns;
                ' any other value keeps the default False.
                If Len(.Tag) > 0 Then
                    If .Tag = "TRUE" Then ReportError = True
                End If

                .Close()
            End With
        Else
            ReportError = True
        End If
    End Function

    ''' <summary>
    ''' Centers frmChild over frmmain, then pulls it back inside the primary screen's working-area
    ''' width and height; an edge past the right or bottom is corrected before a negative position
    ''' would be.
    ''' </summary>
    Public Sub gCenterForm(ByVal frmChild As System.Windows.Forms.Form)

        '--- Centers a form onto the Main Form ---

        Dim screenLeft, screenTop, screenRight, screenBottom As Long
        Dim xparent As Form = Me.frmmain

        ' "/" divides in floating point and CLng rounds, e.g. parent Left 0, Width 1000, child 401
        ' gives 299.5, rounded to 300.
        screenLeft = CLng(xparent.Left + (xparent.Width - frmChild.Width) / 2)
        screenRight = screenLeft + frmChild.Width
        If screenRight > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
            screenLeft = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width
        ElseIf screenLeft < 0 Then
            screenLeft = 0
        End If

        screenTop = CLng(xparent.Top + (xparent.Height - frmChild.Height) / 2)
        screenBottom = screenTop + frmChild.Height
        If screenBottom > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
            screenTop = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height
        ElseIf screenTop < 0 Then
            screenTop = 0
        End If
        frmChild.Location = New System.Drawing.Point(screenLeft, screenTop)
    End Sub

    ''' <summary>
    ''' InitApp calls this right after InitLanguage; it sets the registry path that RegKey and the
    ''' window restoring read, marks the data as unchanged and sets the main form title.
    ''' </summary>
    Private Sub InitGlobalVars()
        'Variables for access to registry
        m_sRegPath = "Software\SELVETO\Ergoplan\E5Balancing"

        Call gColor_Init()

        oCDAta.SetDirty(False)

        ' -- initialize random functions
        Randomize()
        RetrievePixelsPerInch()

        Dim dApp_Title As Double
        Dim sApp_Title As String
        'Use Standard-AppName
        If oFeature.GetFeatureValues(enumFeature.F_APPLICATION_TITLE, dApp_Title, sApp_Title) Then
            frmmain.Text = sApp_Title
        Else
            frmmain.Text = TT("Automatic Line Balancing")
        End If

    End Sub

    ''' <summary>
    ''' Runs the startup order described at the top of the file. A ProblemException or other
    ''' exception is reported, while a CE_InitAppException is not, because its message was already
    ''' chosen at the throw site. Every failure path calls ExitApp(True), which ends the process.
    ''' </summary>
    Public Function InitApp() As Boolean
        Dim sProjectName As String = ""
        Dim oPex As ProblemException

        Try

            DoDebugActions()

            ' Shown before frmmain is visible, so the progress dialog opens without an owner and
            ' the main form is not disabled.
            oCApp.ShowProgress(True, 0, TT("Initializing Module"), 0, 100, TT("Initializing global elements..."))

            ' all global CApp variables
            InitLanguage()
            InitGlobalVars()
            ' Ends the process when neither "/id:" nor "/BDS:" is given or the source type is
            ' unknown.
            sProjectName = AnalyseCmdParameter()
            ' using DOI?
            CheckOutLicense()

            DoTestversionActions()

            oCApp.ShowProgress(False, 0)

            'MDIForm anzeigen
            frmmain.Show()
            frmmain.WindowState = FormWindowState.Maximized

            oCApp.ShowProgress(True, 0, TT("Initializing Module"), 0, 100, TT("Initialising DPE Connection..."))

            'Check Dialog and Connect to BDS
            Call oCDataMan.Init(m_eSourceType)

            oCV_ProcGraph.Init(oGlobalSettings.lNodeHeightProcessGraph, oGlobalSettings.lNodeWidthProcessGraph, oGlobalSettings.bShowAVONummer, oGlobalSettings.bShowAVOName)


            If oCDataMan.oCE5_Client.LoadProjectData(True) = False Then Throw New CE_InitAppException(TT("Project data could not be loaded."))
            oCApp.ShowProgress(False, 0)

            'Init Workplace configuration
            If Not InitWorkplaceConfiguration() Then Throw New CE_InitAppException(TT("InitWorkplaceConfiguration not successful."))

            'Load Project
            If oCDataMan.ProjectLoad() = False Then Throw New CE_InitAppException(TT("The project could not be loaded"))

            'detect resource type
            oCDataMan.DetectCreateResType()

            ' Called both before and after the windows are restored.
            oCViewController.ResetSubmitList()

            '- Initialise new Balancing
            '= 0: Programm wurde frisch gestartet
            If oCDAta.oLine.collStations.Count = 0 Or oCDAta.IsNewBalancing() Then
                ' A line without stations, or data flagged as new, e.g. by
                ' InitWorkplaceConfiguration for an undetected balancing type, leads into the
                ' new-balancing dialogs.
                If Not InitNewBalancing() Then Throw New CE_InitAppException(TT("New balancing could not be initialized."))
            End If

            ' Runs after the project is loaded, because the forced process list depends on the
            ' loaded processes being unbalanced.
            ShowMDIChildWindows()

            oCViewController.ResetSubmitList()

            oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_WITH_MATERIAL_AREA)
            InitApp = True

        Catch exProblem As ProblemException
            oPex = exProblem
            gReportProblem(oPex)
            GoTo ERR_InitApp
        Catch ex As CE_InitAppException
            GoTo ERR_InitApp
        Catch ex As Exception
            gReportErrorEx(ex)
            GoTo ERR_InitApp
        End Try
        Exit Function

ERR_InitApp:
        ExitApp(True)
        InitApp = False

    End Function

    ''' <summary>
    ''' Saves settings only for the client source when the user opted in, then terminates the data
    ''' manager and checks the license back in if it was checked out. bForced only decides whether
    ''' Application.Exit runs first; End terminates the process in both cases.
    ''' </summary>
    Public Sub ExitApp(Optional ByVal bForced As Boolean = False)
        Dim sFeat As String


        '- gesamt Konfiguration sichern
        If oCDAta.oCSettings.oBalancing.bSaveUserData = True And eBDSourceType = enumBDSSource.BDS_E5Client Then
            oConfig.SettingsSave()
        End If

        oCDataMan.Term()

        If eBDSourceType = enumBDSSource.BDS_E5Client Then
            If m_bLicenseCheckedOut Then
                sFeat = "ALB"

                CoCheckInLicense(sFeat)
            End If
        End If

        If bForced = False Then Call System.Windows.Forms.Application.Exit()

        End
    End Sub

    Private Property eBDSourceType() As enumBDSSource
        Get
            Return m_eSourceType
        End Get
        Set(ByVal value As enumBDSSource)
            m_eSourceType = value
        End Set
    End Property

    ''' <summary>
    ''' "$id$" (case-sensitive) is tested before "xml" (any case), so a value containing both counts
    ''' as client, and e.g. "C:\p\line.XML" counts as an XML file.
    ''' </summary>
    Private Shared Function GetBDSSourceByCmdParameter(ByVal sComdParameter As String) As enumBDSSource
        If sComdParameter.Contains("$id$") Then Return enumBDSSource.BDS_E5Client

        If sComdParameter.ToLower.Contains("xml") Then Return enumBDSSource.BDS_XMLFile

        Return enumBDSSource.BDS_Unknown
    End Function

    ''' <summary>
    ''' Fallback used by InitLanguage when the stored id is zero or negative.
    ''' </summary>
    Private Function DEFAULT_LANGUAGE() As Integer
        Return 1033
    End Function

    Private Sub InitLanguage()

        Dim sLanguageID As String

        ' A numeric id above 0 is taken as is and a numeric id of 0 or less falls back to the
        ' default, e.g. "0" gives 1033; a non-numeric value leaves lLanguageID unchanged.
        sLanguageID = gGetKeyValue("Software\selveto\ergoplan\common", "languageid", , 0)
        If (IsNumeric(sLanguageID)) Then
            If (CInt(sLanguageID) > 0) Then
                lLanguageID = CInt(sLanguageID)
            Else
                lLanguageID = DEFAULT_LANGUAGE()
            End If
        End If

        colText = New C_TranslatableTextColl

        Call colText.Init()
    End Sub

    ''' <summary>
    ''' Prefers the "/id:" switch and falls back to "/BDS:". An empty value or an unrecognised
    ''' source ends the process after a message; otherwise the source type is stored and the raw
    ''' value is returned.
    ''' </summary>
    Private Function AnalyseCmdParameter() As String

        AnalyseCmdParameter = GetCmdLineParameter("id")

        If AnalyseCmdParameter = "" Then AnalyseCmdParameter = GetCmdLineParameter("BDS")

        If Len(AnalyseCmdParameter) = 0 Then
            MsgBox(TT("The Program can only be run from within SELVETO Process Engineer."))
            End
        End If

        eBDSourceType = GetBDSSourceByCmdParameter(AnalyseCmdParameter)

        If eBDSourceType = enumBDSSource.BDS_Unknown Then
            MsgBox(TT("Program can not be started. BDS Unknown"))
            End
        End If

    End Function

    ''' <summary>
    ''' Checks out the main feature only for the client source outside the IDE. A refusal ends the
    ''' process after a message; success sets the flag that ExitApp uses for the check-in.
    ''' </summary>
    Private Sub CheckOutLicense()
        Dim sFeature As String
        Dim sVersion As String
        If eBDSourceType = enumBDSSource.BDS_E5Client Then
            If gIsRunningInIDE() = False Then
                sFeature = "ALB"
                sVersion = "5.18"

                If CoCheckOutLicense(sFeature, sVersion) = False Then
                    MsgBox(TT("There is no license available for module 'Automatic Line Balancing'.") & vbCrLf & TT("The program cannot be started!"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, TT("Automatic Line Balancing"))
                    End
                Else
                    m_bLicenseCheckedOut = True
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Probes the process-planning license: it checks the feature out and immediately checks it
    ''' back in whatever the result, so the flag records availability at this moment without holding
    ''' a seat.
    ''' </summary>
    Private Sub CheckForProcessGraphLicense()
        Dim sFeature As String
        Dim sVersion As String

        If eBDSourceType = enumBDSSource.BDS_E5Client Then
            sFeature = "PROCESS-PLANNING"
            sVersion = "5.21"

            If CoCheckOutLicense(sFeature, sVersion) Then
                m_bProcessGraphLicense = True
            Else
                m_bProcessGraphLicense = False

            End If
            sVersion = "PROCESS-PLANNING"
            CoCheckInLicense(sVersion)  'check in Process-Planning license which is not again needed

        End If

    End Sub

    Public ReadOnly Property IsProcGraphLicenseAvailable() As Boolean
        Get
            Return m_bProcessGraphLicense
        End Get
    End Property


    ''' <summary>
    ''' Supplier mode always uses free workplaces with 5 work areas and flags a new balancing when
    ''' the stored version text is shorter than 3 characters. Otherwise the detected balancing type
    ''' chooses the setup. An undetected type forces a new balancing plus either the dialog (feature
    ''' set or XML source) or a default area count. A False return or a throw makes InitApp stop
    ''' startup.
    ''' </summary>
    Private Function InitWorkplaceConfiguration() As Boolean

        Dim eBalancingType As enumBalancingType
        Dim iAllowedWorkareaCount As Integer

        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) = True Then
            Call oCDAta.WPCFillAllowedBodyPoints(enumBalancingType.BT_FREE_WORKPLACES)
            Call oCDAta.WPCFillAllowedWorkAreas(enumBalancingType.BT_FREE_WORKPLACES, 5)

            If Len(oCDataMan.GetVialeVersionFromDB()) < 3 Then
                Call oCDAta.SetNewBalancing(True)
            End If
        Else

            eBalancingType = oCDataMan.DetectBalancingType(iAllowedWorkareaCount)

            Select Case eBalancingType
                Case enumBalancingType.BT_NOTHING
                    oCDAta.SetNewBalancing(True)

                    oCDAta.WPCFillAllowedBodyPoints(eBalancingType)

                    'Fitlern von WorkAreaAllowed und BodyPointAllowed
                    If oFeature.IsFeatureSet(enumFeature.F_WORKPLACE_CONFIGURATION) Or eBDSourceType = enumBDSSource.BDS_XMLFile Then
                        If oCDAta.WPCShowWPCDialog() = False Then Throw New CE_InitAppException(TT("Dialog cancelled."))
                    Else
                        ' A count of 0 becomes 3, e.g. nothing stored gives three work areas.
                        If iAllowedWorkareaCount = 0 Then iAllowedWorkareaCount = 3
                        oCDAta.WPCFillAllowedWorkAreas(enumBalancingType.BT_FREE_WORKPLACES, iAllowedWorkareaCount)
                    End If

                Case enumBalancingType.BT_THREE_WORKPLACES
                    oCDAta.WPCFillAllowedBodyPoints(eBalancingType)
                    oCDAta.WPCFillAllowedWorkAreas(eBalancingType, 4)
                Case enumBalancingType.BT_FREE_WORKPLACES
                    oCDAta.WPCFillAllowedBodyPoints(eBalancingType)
                    ' A failed load returns False, which InitApp turns into a CE_InitAppException.
                    If oCDataMan.LoadAllowedWorkAreas(iAllowedWorkareaCount) = False Then Return False
                Case enumBalancingType.BT_ERROR
                    Throw New CE_InitAppException(TT("Detection of the balancing type failed."))
                Case Else
                    ' Not a CE_InitAppException, so InitApp's general handler reports it before
                    ' exiting.
                    Throw New ApplicationException(TT("Unknown eBalancingType"))
            End Select
        End If

        Return True

    End Function


#Region "TestVersion"
    ''' <summary>
    ''' Empty hooks; InitApp calls the first before the first progress display and the second after
    ''' the license checkout.
    ''' </summary>
    Private Sub DoDebugActions()
    End Sub

    Private Sub DoTestversionActions()
    End Sub

#End Region


    ' - Neuer Ablauf 
    Private Function InitNewBalancing() As Boolean

        ' In supplier mode the function needs existing stations and a takt time from the variant
        ' dialog. Otherwise it asks whether to balance automatically; choosing no can lead to the
        ' body-direction dialog, inserts one empty station and opens the project settings. Each
        ' refusal throws a CE_InitAppException for InitApp to handle.
        Dim sQuestion As String

        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) = True Then
            '- For dnc no use of template

            If oCDAta.oLine.collStations.Count = 0 Then
                MsgBox(TT("You need to create one or more stations using the SME Standard script before you run ALB!"))
                Throw New CE_InitAppException(TT("No stations available."))
            End If

            If oCDAta.ShowProductVariantDataDlg(False) <> enumReturnValue.RV_TRUE Then Throw New CE_InitAppException(TT("User did not enter a takt time."))
        End If

        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) = True Then
        Else
            '+++ Rohbau
            sQuestion = TT("Shall the processes be balanced automatically?")

            ' Brings the main form to the front before the question is shown.
            frmmain.Activate()

            'Werden die Prozesse automatisch zugewiesen
            If MsgBox(sQuestion, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TT("Balance processes")) = MsgBoxResult.Yes Then
                '- ja --> automatisch balancieren

                If oCBalancing.DoAutomaticBalancing(True, Nothing, False, False) <> enumReturnValue.RV_TRUE Then Throw New CE_InitAppException(TT("Balancing failed."))
            Else
                '- nein

                If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) = True Then
                    If oCDAta.ShowBodyDirectionDialog() <> enumReturnValue.RV_TRUE Then Throw New CE_InitAppException(TT("User did not select a direction for the body."))
                End If  '- F_BODY_DIRECTION

                '- neuen erzeugen
                oCDAta.oLine.InsertStation("", "", Nothing, -1, True, False)


                ' Declining the project settings calls ExitApp without force, which ends the
                ' process immediately.
                If oCDAta.ShowProjectSettingDialog() = enumReturnValue.RV_FALSE Then Call oCApp.ExitApp()
            End If
        End If

        Return True

    End Function

    ' - Prüfungs routine
    Private Sub ReportError_ShowControl(ByVal iPos As Short, ByVal iCtrl As Short)
        ' Slot iPos is placed at 120 + (iPos - 1) × 1300 twips from the left, e.g. slot 3 at 2720
        ' twips, independent of which control iCtrl fills it.
        With dlgRestrictionViolation
            .imgerror(iCtrl).Left = VB6.TwipsToPixelsX(120 + (iPos - 1) * 1300)
            .imgerror(iCtrl).Top = 150
            .imgerror(iCtrl).Visible = True
            .lblerror(iCtrl).Left = VB6.TwipsToPixelsX(120 + (iPos - 1) * 1300)
            .lblerror(iCtrl).Top = 234
            .lblerror(iCtrl).Visible = True
        End With
    End Sub

End Class
