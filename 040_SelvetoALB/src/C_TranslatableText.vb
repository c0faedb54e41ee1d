Option Strict Off
Option Explicit On
''' <summary>
''' Pairs an original text with its translation. The collection keys each entry by the original.
''' </summary>
Friend Class C_TranslatableText

    Private mvarsOriginal As String 'lokale Kopie
    Private mvarsTranslated As String 'lokale Kopie

    '--> Vertrag: übersetzter Text muss immer vorhanden sein
    '--> Setzen des translated-texts immer durchführen, da er im Ctor erstellt wird

    Friend Property sTranslated() As String
        Get
            sTranslated = mvarsTranslated
        End Get
        Set(ByVal vData As String)

            ' Init replaces this value when the customized language file has a line for the same
            ' original.
            mvarsTranslated = vData
        End Set
    End Property


    Friend Property sOriginal() As String
        Get
            sOriginal = mvarsOriginal
        End Get
        Set(ByVal vData As String)

            mvarsOriginal = vData
        End Set
    End Property


End Class
