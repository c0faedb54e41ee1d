' Measures elapsed time in milliseconds with the Windows performance counter, but only while the
' registry value balancingperformance under HKEY_LOCAL_MACHINE is "-1". Every public method
' rereads that value and does nothing when it is anything else. Start records a label and the
' start count. Intermediate appends split times to the label, and Stopp or Tell take the end count
' and report the run time to the log or in a message box. Each result subtracts the counter
' overhead that Calibrieren measured.
Option Strict Off
Option Explicit On
Friend Class C_Timer

    Private Declare Function QueryPerformanceCounter Lib "KERNEL32" (ByRef lpPerformanceCount As LARGE_INTEGER) As Integer
    Private Declare Function QueryPerformanceFrequency Lib "KERNEL32" (ByRef lpFrequency As LARGE_INTEGER) As Integer

    Private oTime As C_Timer
    Private dblCalibrieren As Double
    Private liudtStart As LARGE_INTEGER
    Private liudtEnde As LARGE_INTEGER
    Private liudtFreq As LARGE_INTEGER
    Private m_sText As String

    ''' <summary>
    ''' Lo comes before Hi so that the 64-bit count written by the API splits into its low and high
    ''' 32-bit halves.
    ''' </summary>
    Private Structure LARGE_INTEGER
        Dim Lo As Integer
        Dim Hi As Integer
    End Structure

    '----------------------------------------------------------------------
    ' Private Class Sub routines
    '----------------------------------------------------------------------

    Private Sub Class_Initialize()

        Dim sWert As String

        sWert = gGetKeyValue("Software\selveto\ergoplan\common", "balancingperformance", _
                             HKEY_LOCAL_MACHINE, 0, False)

        If sWert = "-1" Then
            ' The frequency is read only here, so the flag must already be "-1" when the timer is
            ' created for any result to be meaningful.
            QueryPerformanceFrequency(liudtFreq)
        End If

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    ' ---------------------------------------------------------------------

    Private Sub Calibrieren()

        ' Reads the start count again, so the effective start is this read; it also sets
        ' liudtEnde, which becomes the reference for the first Intermediate.
        QueryPerformanceCounter(liudtStart)
        QueryPerformanceCounter(liudtEnde)

        ' Two back-to-back reads give the overhead of one call in ms; for example, 3 ticks at a
        ' frequency of 10,000,000 give 0.0003 ms.
        dblCalibrieren = ((D(liudtEnde) - D(liudtStart)) _
                             / D(liudtFreq)) * 1000

    End Sub

    ' ---------------------------------------------------------------------

    Private Sub Halt()
        QueryPerformanceCounter(liudtEnde)
    End Sub


    '----------------------------------------------------------------------
    ' Public Subs
    '----------------------------------------------------------------------

    Public Sub Start(Optional ByRef sText As String = "")

        Dim sWert As String
        sWert = gGetKeyValue("Software\selveto\ergoplan\common", "balancingperformance", _
                               HKEY_LOCAL_MACHINE, 0, False)

        If sWert = "-1" Then
            m_sText = sText

            QueryPerformanceCounter(liudtStart)
            Calibrieren()
        End If


    End Sub


    Public Sub Stopp()
        Dim sWert As String
        Dim sText As String
        sWert = gGetKeyValue("Software\selveto\ergoplan\common", "balancingperformance", _
                               HKEY_LOCAL_MACHINE, 0, False)

        If sWert = "-1" Then
            Halt()
            oCApp.Log(m_sText + vbTab + vbTab + sText + vbTab + "Time: " & Format(RunTime, "0.00 ms"), "TimerLog")
        End If

    End Sub


    ' Laufzeit in ms
    Private ReadOnly Property RunTime() As Double

        Get
            ' For example, 25,000 ticks at a frequency of 10,000,000 give 2.5 ms minus the
            ' calibration; Intermediate moves liudtEnde too, so this value always runs from the
            ' start to the latest stop.
            RunTime = ((D(liudtEnde) - D(liudtStart)) / _
                         D(liudtFreq)) * 1000 - dblCalibrieren
        End Get

    End Property

    Public Sub Tell(Optional ByRef bInFile As Boolean = False)

        Dim sWert As String

        sWert = gGetKeyValue("Software\selveto\ergoplan\common", "balancingperformance", _
                               HKEY_LOCAL_MACHINE, 0, False)

        If sWert = "-1" Then
            Halt()
            If Not bInFile Then
                MsgBox(m_sText & vbCrLf & vbCrLf & _
                    "Zeitmessung: " & Format(RunTime, "0.00 ms"))
            Else
                oCApp.Log(m_sText & vbCrLf & vbCrLf & _
                    "Zeitmessung: " & Format(RunTime, "0.00 ms"), "TimerLog")
            End If

        End If

    End Sub


    ' Laufzeit in ms
    Public Function Intermediate(ByVal sText As String) As Double
        Dim sWert As String
        Dim dblProt As Double
        Dim udtProt As LARGE_INTEGER
        sWert = gGetKeyValue("Software\selveto\ergoplan\common", "balancingperformance", _
                               HKEY_LOCAL_MACHINE, 0, False)

        If sWert = "-1" Then
            ' Keeps the previous stop so that the split covers only the time since the last
            ' Intermediate, or since Start's calibration.
            udtProt = liudtEnde
            Halt()

            dblProt = ((D(liudtEnde) - D(udtProt)) / _
                         D(liudtFreq)) * 1000 - dblCalibrieren

            m_sText = m_sText + vbCrLf + vbTab + sText + vbTab + "Time: " & Format(dblProt, "0.00 ms")
            ' When the flag is not "-1", the function returns 0.
            Intermediate = dblProt
        End If
    End Function

    Private Function D(ByRef udtX As LARGE_INTEGER) As Double

        Dim dblLo As Double
        Dim dblHi As Double

        dblLo = udtX.Lo
        dblHi = udtX.Hi

        ' The halves are signed, so adding 2^32 to a negative half restores its unsigned value; Lo
        ' = -1 becomes 4294967295, and with Hi = 1, D returns 8589934591.
        If dblLo < 0 Then dblLo = 2 ^ 32 + dblLo
        If dblHi < 0 Then dblHi = 2 ^ 32 + dblHi

        D = dblLo + dblHi * 2 ^ 32

    End Function
End Class
