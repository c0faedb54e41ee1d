#If ep_v20 = 0 Then
Option Strict On
Option Explicit On
Imports System.Drawing.Text

Public Class C_Font

    ' ensure one instance of font families and dictionary for all C_Font instances
    Private Shared dicFonts As Dictionary(Of String, FontFamily)
    ' caching to avoid several searches with the same unknown fontName
    Private Shared defaultFontFamily As FontFamily ' := "Microsoft Sans Serif"
    Private Shared problemAlreadyLogged As Boolean ' := false

    Shared Sub New()
        Initialize()
    End Sub

    ' preload available fonts for later lookup
    Public Shared Sub Initialize()
        ' Runs once, from the shared constructor. Later calls do nothing because dicFonts is
        ' already set.
        If dicFonts Is Nothing Then
            ' define default font family
            defaultFontFamily = New FontFamily("Microsoft Sans Serif")
            problemAlreadyLogged = False

            dicFonts = New Dictionary(Of String, FontFamily)()

            ' load available font families
            Dim installedFonts As InstalledFontCollection = New InstalledFontCollection()
            Dim fontFamilies As FontFamily() = installedFonts.Families()

            For i As Integer = 0 To fontFamilies.Length - 1
                ' insert to dictionary (Mono lists some names twice, e.g. for condensed faces: one entry per name)
                dicFonts(fontFamilies(i).Name) = fontFamilies(i)
            Next
        End If
    End Sub

    ' find font name in dictionary or fallback to default font
    Private Shared Function GetFontName(fontName As String) As String
        ' Exact lookup with the default string comparer, so the name must match the installed
        ' family's case.
        If dicFonts.ContainsKey(fontName) Then
            ' found in dictionary (no FontFamily constructor call)
            Return fontName
        Else
            ' log hint once
            LogProblem(fontName)

            ' fallback to default font
            Return defaultFontFamily.Name
        End If
    End Function

    ' log hint once
    Private Shared Sub LogProblem(fontName As String)
        If Not problemAlreadyLogged Then
            Dim sText As String = "Hint: " + "Missing Font: " + System.Environment.NewLine + fontName + System.Environment.NewLine + _
                                  "The default font " + defaultFontFamily.Name + " is used" + System.Environment.NewLine
            Dim sKey As String = "Missing Font"
            ' Without oCApp nothing is logged and the flag stays clear, so a later call can still
            ' write the hint.
            If Not oCApp Is Nothing Then
                oCApp.Log(sText, sKey)
                problemAlreadyLogged = True ' log still once per process
            End If
        End If
    End Sub

    Public Shared ReadOnly Property Arial() As String
        Get
            Return GetFontName("Arial")
        End Get
    End Property

    Public Shared ReadOnly Property ArialNarrow() As String
        Get
            Return GetFontName("Arial Narrow")
        End Get
    End Property

    Public Shared ReadOnly Property DefaultFont() As String
        Get
            ' Returns the fallback name directly, with no lookup and no logging.
            Return defaultFontFamily.Name
        End Get
    End Property

End Class
#End If
