' Groups child process data under string keys. AddChildProcess throws on a repeated key, as
' Dictionary.Add does. GetAllChildProcesses returns a fresh list, so callers can change it without
' affecting the node.
Option Explicit On
Option Strict On

Friend Class CD_StandardProcessNode
	Inherits CD_ProcessData
	Protected m_collChildProcesses As Dictionary(Of String, CD_ProcessData) = New Dictionary(Of String, CD_ProcessData)

	Friend Sub Init()

	End Sub

	Friend Sub AddChildProcess(ByVal sKey As String, ByRef oObject As CD_ProcessData)
		m_collChildProcesses.Add(sKey, oObject)
	End Sub

	Public Function GetAllChildProcesses() As List(Of CD_ProcessData)
		Dim lstRet As List(Of CD_ProcessData) = New List(Of CD_ProcessData)

		For Each oProcess As CD_ProcessData In m_collChildProcesses.Values
			lstRet.Add(oProcess)
		Next

		Return lstRet
	End Function
End Class
