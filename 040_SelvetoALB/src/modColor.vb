''' <summary>
''' Holds the global colour values. Until gColor_Init runs, every value is 0, which is black.
''' </summary>
Module modColor

    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hdc As Integer) As Integer
    ''' <summary>
    ''' Index 12 for GetDeviceCaps is BITSPIXEL, the bits per pixel of the device.
    ''' </summary>
    Private Const BIT As Short = 12

    Public GREY As Integer
    Public HELLGELB As Integer
    Public HELLGRUEN As Integer
    Public HELLBLAU As Integer
    Public HELLGRAU As Integer
    Public LIGHT_GREEN As Integer
    Public DARK_LIGHT_GREEN As Integer
    Public MILD_GREEN As Integer
    Public TUERKIS As Integer
    Public DARK_YELLOW As Integer
    Public LIGHT_ORANGE As Integer
    Public DARK_BLUE As Integer
    Public RED As Integer
    Public GREEN As Integer
    Public VERY_LIGHT_GREY As Integer
    Public LIGHT_GREY As Integer
    Public DARK_GREY As Integer
    Public LIGHT_YELLOW As Integer
    Public LIGHT_BLUE As Integer
    Public MAGENTA As Integer
    Public WHITE As Integer
    Public BLACK As Integer
    Public BRIGHT_WHITE As Integer
    Public YELLOW As Integer
    Public ORANGE As Integer
    Public BLUE As Integer
    Public BROWN As Integer
    Public FARBE_STATION As Integer
    Public FARBE_STATION_GESPERRT As Integer
    Public FARBE_ERGO_A As Integer
    Public FARBE_ERGO_B As Integer
    Public FARBE_ERGO_C As Integer
    Public lFarbeLinks As Integer
    Public lFarbeMitte As Integer
    Public lFarbeRechts As Integer
    Public lFarbeDefault As Integer
    Public BALLIST_WP_HEADER As Integer
    Public BALLIST_WP_SUM As Integer
    Public BALLIST_WP_LOCKED As Integer
    Public BALLIST_WP_BACKROUND As Integer

    ''' <summary>
    ''' Fills every colour in one of two palettes: strong colours for 8-bit screens or the
    ''' 256-colour setting, and softer colours otherwise. Both branches assign the same set of
    ''' variables, so a new colour must be added to both.
    ''' </summary>
    Public Sub gColor_Init()
        '''''''''''''''''''''''''''''''''''''''''''''''
        '''
        '''    Color Bereich:
        '''       hier werden alle Farberekurrenzen (siehe unten) als 
        '''       Oberflächenoberflächeglobale Variable gesetzt und der Farbbereich initialisiert
        '''
        '''   Parameter: keine
        '''   Rückgabe:  keine
        '''
        '''''''''''''''''''''''''''''''''''''''''''''''

        'Farbe im XOR Mode macht dieses: alte VB Farben (256 Farbmodus!!)
        'Xor 16 = 56   hellgrau
        'Xor 44 = 4     Rot
        'Xor 39 = 3     grün
        'Xor  128 = 65424 ???    gelb ??
        'Auch bei 16bit modi sind diese farben nicht richtig. XOR produziert Farben die keiner kennt.

        '--- falls also 256 Farbausgabe oder 256 Farbmodus eingestellt ist, dann
        '    zu VB Farbcodes wechseln.
        If Colordepth() = 8 Or oGlobalSettings.b256ColorMode Then
            'VB Farbcodes jetzt denn mein Rechner TUT das nicht anders !!

            '--- Grautöne
            GREY = &HC0C0C0
            ' Values use the Win32 COLORREF order &H00BBGGRR, the same order RGB() builds. For
            ' example, RGB(255, 128, 0) = 255 + 128*256 = &H80FF. &HFF& is red and &HFF0000 is
            ' blue.
            HELLGELB = &H80FFFF
            HELLGRUEN = RGB(102, 255, 0)
            HELLBLAU = RGB(0, 191, 191)
            HELLGRAU = RGB(191, 191, 191)
            LIGHT_GREEN = RGB(102, 255, 0)
            DARK_LIGHT_GREEN = RGB(0, 255, 0)
            MILD_GREEN = RGB(102, 255, 0)
            TUERKIS = RGB(150, 0, 255)
            DARK_YELLOW = RGB(191, 191, 0)
            LIGHT_ORANGE = RGB(255, 128, 0)
            DARK_BLUE = RGB(0, 0, 191)
            RED = RGB(255, 0, 0)
            GREEN = RGB(0, 128, 0)
            DARK_GREY = RGB(63, 63, 63)
            VERY_LIGHT_GREY = RGB(191, 191, 191)        '--- ungesperrte Station
            LIGHT_GREY = RGB(191, 191, 191)             '--- gesperrte Station
            LIGHT_BLUE = RGB(0, 0, 255)                 '--- aktive Direktverbindung
            LIGHT_YELLOW = &H80FFFF                     '--- aktive Gruppe
            MAGENTA = &HFF00FF
            WHITE = RGB(255, 255, 255)
            BLACK = RGB(0, 0, 0)

            YELLOW = RGB(255, 255, 0)
            ORANGE = RGB(255, 128, 0)
            BLUE = RGB(0, 0, 255)
            BROWN = RGB(70, 30, 20)
            BRIGHT_WHITE = RGB(255, 255, 255)

            FARBE_STATION = RGB(255, 0, 0)
            ' Copies GREY, so it must come after GREY is set. Integers are copied, so a later
            ' change to GREY does not carry over.
            FARBE_STATION_GESPERRT = GREY
            FARBE_ERGO_A = RGB(100, 240, 100)
            ' Copies HELLGELB, so it depends on HELLGELB being assigned above.
            FARBE_ERGO_B = HELLGELB
            FARBE_ERGO_C = RGB(240, 50, 50)


            '--- Farbbereich diverser Grafik
            lFarbeLinks = HELLGELB
            ' The lFarbe values copy the HELL colours set earlier in this branch, so the order of
            ' assignments matters.
            lFarbeMitte = HELLGRUEN
            lFarbeRechts = HELLBLAU
            lFarbeDefault = HELLGRAU

            '--- Build List Colors
            BALLIST_WP_HEADER = &HFFFF00
            BALLIST_WP_SUM = RGB(255, 0, 0)
            BALLIST_WP_LOCKED = &HC0C0C0
            BALLIST_WP_BACKROUND = RGB(255, 255, 255)
        Else
            '--- Grautöne
            GREY = &HC0C0C0             '--- ungesperrte Station
            HELLGELB = &H80FFFF         '--- gesperrte Station
            HELLGRUEN = &H80FF00        '--- ungesperrte Station
            HELLBLAU = &HFF8080         '--- gesperrte Station
            HELLGRAU = &HE0E0E0         '--- Progressbar
            LIGHT_GREEN = &H99CC99
            DARK_LIGHT_GREEN = &H669966
            MILD_GREEN = &H99FFCC ' was sanftes
            TUERKIS = &HCCCC99
            DARK_YELLOW = &H66CCFF
            LIGHT_ORANGE = &H3399FF
            DARK_BLUE = &H660000
            RED = &HFF&
            GREEN = &HC800&
            DARK_GREY = &H323232

            VERY_LIGHT_GREY = &HE0E0E0        '--- ungesperrte Station
            LIGHT_GREY = &HDCDCDC             '--- gesperrte Station
            LIGHT_BLUE = &HFFC8C8             '--- aktive Direktverbindung
            ' QBColor returns a COLORREF from the 16-entry QBasic palette, so these values use the
            ' same byte order as RGB().
            LIGHT_YELLOW = QBColor(14)        '--- aktive Gruppe
            MAGENTA = QBColor(5)
            WHITE = QBColor(7)
            BLACK = &H0&

            YELLOW = &HFFFF&
            ORANGE = RGB(255, 128, 0)
            BLUE = &HFF0000
            BROWN = RGB(128, 64, 0)
            BRIGHT_WHITE = &HFFFFFF


            '--- für Station
            FARBE_STATION = RGB(255, 180, 180)
            ' Copies GREY, so it must stay after GREY is set in this branch.
            FARBE_STATION_GESPERRT = GREY

            FARBE_ERGO_A = RGB(100, 240, 100)
            FARBE_ERGO_B = HELLGELB
            FARBE_ERGO_C = RGB(240, 50, 50)

            '--- Farbbereich diverser Grafik
            lFarbeLinks = HELLGELB
            lFarbeMitte = HELLGRUEN
            lFarbeRechts = HELLBLAU
            lFarbeDefault = HELLGRAU

            '--- Build List Colors
            BALLIST_WP_HEADER = &HFFC8C8
            BALLIST_WP_SUM = &HF0F0FF
            BALLIST_WP_LOCKED = &H8000000A
            BALLIST_WP_BACKROUND = &HFFF8F8
        End If
    End Sub

    ''' <summary>
    ''' Reads the bits per pixel of the screen device context (GetDC(0)). A result of 8 selects the
    ''' 256-colour palette in gColor_Init.
    ''' </summary>
    Public Function Colordepth() As Short
        'jetzt sind wir im gesamten Dialog
        Dim hScreenDC As Integer = GetDC(0)
        Colordepth = GetDeviceCaps(hScreenDC, BIT)
        ReleaseDC(0, hScreenDC)
    End Function

End Module
