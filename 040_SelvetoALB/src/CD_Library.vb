' Keeps standard processes in a dictionary keyed by string, filled through AddStandardProcess and
' emptied by RemoveAllStandardProcesses. Lookup by key yields Nothing when absent, and
' GetAllStandardProcessesSortedForListView flattens the stored nodes and their children into one
' list.
Option Strict Off
Option Explicit On
Friend Class CD_Library
    Protected m_collStandardProcesses As Dictionary(Of String, CD_ProcessData) 'Bezug auf Standardprozess, der in der Library liegt. Dieser wird in einem Prozess referenziert

    Public Sub New()
        m_collStandardProcesses = New Dictionary(Of String, Selveto.ALB.CD_ProcessData)
    End Sub

    Friend Sub Init(ByRef oProcess As CD_Process)
    End Sub

    Friend Sub RemoveAllStandardProcesses()
        Me.m_collStandardProcesses.Clear()
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException for a key that is already present or is Nothing.
    ''' </summary>
    Friend Sub AddStandardProcess(ByVal sKey As String, ByRef oObject As CD_ProcessData)
        Me.m_collStandardProcesses.Add(sKey, oObject)
    End Sub

    ''' <summary>
    ''' Only values that are CD_StandardProcessNode are taken, in the dictionary's enumeration
    ''' order. Each node is followed directly by its GetAllChildProcesses result.
    ''' </summary>
    Public Function GetAllStandardProcessesSortedForListView() As List(Of CD_ProcessData)
        Dim Result As New List(Of CD_ProcessData)
        For Each item As CD_ProcessData In Me.m_collStandardProcesses.Values
            If TypeOf item Is CD_StandardProcessNode Then
                Result.Add(item)
                Dim oStandardProcessNode As CD_StandardProcessNode = CType(item, CD_StandardProcessNode)
                Dim ChildProcesses As List(Of CD_ProcessData) = oStandardProcessNode.GetAllChildProcesses()
                Result.AddRange(ChildProcesses)
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' The ContainsKey guard turns a missing key into Nothing instead of a KeyNotFoundException.
    ''' </summary>
    Public Function GetStandardProcessesByOID(ByVal sOID As String) As CD_ProcessData
        If Me.m_collStandardProcesses.ContainsKey(sOID) Then
            Return Me.m_collStandardProcesses.Item(sOID)
        End If
        Return Nothing
    End Function
End Class
