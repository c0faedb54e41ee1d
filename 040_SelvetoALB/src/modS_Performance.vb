Option Explicit On
Option Strict Off

''' <summary>
''' Tallies how often each calling site runs, using "MethodName   Line N" keys in shared sorted
''' lists. glGetAttr_Count keeps a per-site hit count and also raises the shared total glGetAttr.
''' glGetAttrs_Count raises glGetAttrs and records that total against the site.
''' </summary>
Module modS_Performance


    Public Sub glGetAttr_Count(ByVal MethodName As String, ByVal sLineNr As String)
        Dim sKey As String
        Dim i As Integer

        ' Raised on every call for any key, so it equals the sum of all per-key counts.
        glGetAttr = glGetAttr + 1

        sKey = MethodName & "   Line " & sLineNr

        If sortListGetAttr.ContainsKey(sKey) Then
            i = sortListGetAttr.IndexOfKey(sKey)
            Dim o As Object
            ' Reads the stored count at the index found by IndexOfKey, then writes it back through
            ' the key. A site hit three times holds 3.
            o = sortListGetAttr.GetByIndex(i)
            i = CType(o, Integer)
            i = i + 1

            sortListGetAttr.Item(sKey) = i
        Else
            ' A key's first hit starts its count at 1.
            sortListGetAttr.Add(sKey, 1)
        End If
    End Sub

    ''' <summary>
    ''' Unlike glGetAttr_Count, this stores the global running total at the latest call, not a
    ''' per-site count. A site last hit on the fifth call overall holds 5.
    ''' </summary>
    Public Sub glGetAttrs_Count(ByVal MethodName As String, ByVal sLineNr As String)
        Dim sKey As String

        glGetAttrs = glGetAttrs + 1

        sKey = MethodName & "   Line " & sLineNr

        If sortListGetAttrs.ContainsKey(sKey) Then
            sortListGetAttrs.Item(sKey) = glGetAttrs
        Else
            sortListGetAttrs.Add(sKey, glGetAttrs)
        End If
    End Sub

    Public Sub glGetAttr_Display()
    End Sub
    Public Sub glGetAttrs_Display()
    End Sub

    Public Sub InitElapsedTimeTotal()
    End Sub

    Public Sub StartElapsedTime(ByVal sFunctionName As String, ByVal sFunction As String)
    End Sub

    Public Sub StopElapsedTime(ByVal sFunctionName As String, ByVal sFunctionTrigger As String)
    End Sub

    Public Sub ElapsedTime_Display()
    End Sub


End Module
