' Holds move records in order on a VB Collection, keyed by the OID of each record's process.
' Records can be inserted after or before another record, looked up by key or by 1-based position,
' and sorted by process start time. An anchor's position is found by scanning for the same
' reference. Sorting swaps by removing and re-adding items, so positions shift while it runs.
Option Explicit On
Option Strict Off

Imports System.Runtime.InteropServices

Friend Class C_MoveProcessColl
	Implements System.Collections.IEnumerable
	Private mCol As Collection

	''' <summary>
	''' When both anchors are given, the after-anchor wins. A second record for an OID already
	''' present makes Collection.Add throw on the duplicate key.
	''' </summary>
	Sub AddReference(ByRef oMovedProcess As C_MoveProcess, Optional ByRef oAfterProcess As C_MoveProcess = Nothing, Optional ByRef oBeforeProcess As C_MoveProcess = Nothing)

		If IsSomething(oAfterProcess) = True Then
			Call mCol.Add(oMovedProcess, oMovedProcess.oProcess.sOID, , lGetSequenceNumber(oAfterProcess))

		ElseIf IsSomething(oBeforeProcess) = True Then
			Call mCol.Add(oMovedProcess, oMovedProcess.oProcess.sOID, lGetSequenceNumber(oBeforeProcess))

		Else
			Call mCol.Add(oMovedProcess, oMovedProcess.oProcess.sOID)

		End If

	End Sub
	'access keys as strings instead.
	Default Public ReadOnly Property Item(ByVal sKey As String) As C_MoveProcess
		Get
			If mCol.Contains(sKey) = True Then
				Item = CType(mCol.Item(sKey), C_MoveProcess)
			Else
				Item = Nothing
			End If
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal iIndex As Integer) As C_MoveProcess
		Get
			' An index above Count gives Nothing instead of an error.
			If mCol.Count > 0 And mCol.Count >= iIndex Then
				Item = CType(mCol.Item(iIndex), C_MoveProcess)
			Else
				Item = Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property

	'UPGRADE_NOTE: Neue Enum-Funktion wurde hinzugefügt. Für die korrekte Funktionalität muss dieser Code geändert werden. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A3E756BE-A07D-4ACE-9E8A-90E32AFC112C"'
	Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function

	Public Function IsItem(ByRef oProcess As CD_Process) As Boolean
		If mCol.Contains(oProcess.sOID) = True Then
			IsItem = True
		Else
			IsItem = False
		End If
	End Function

	Public Sub Remove(ByRef vntIndexKey As Object)
		Call mCol.Remove(vntIndexKey)
	End Sub

    Public Sub RemoveAll()
        Do While mCol.Count > 0
            Call mCol.Remove(1)
        Loop
    End Sub

	Public Sub New()
		mCol = New Collection
	End Sub

	''' <summary>
	''' Bubble sort: each pass carries the latest start time (the earliest when descending) to
	''' position N, then shrinks N, and it stops after a pass without swaps. Example, ascending
	''' 5,3,4: pass one gives 3,4,5, and pass two swaps nothing.
	''' </summary>
	Public Sub Sort(Optional ByVal bAscending As Boolean = True)
		Dim i As Integer
		Dim N As Integer
		Dim bContinue As Boolean

		N = mCol.Count()
		Do
			bContinue = False
			'Nach Greatest Called (Grösste Zahl, wenn Descending)
			For i = 1 To N - 1
				'Ascending order by dStartTime
				If bAscending = True Then
					If Me.Item(i).oProcess.GetStartTime(True) > Me.Item(i + 1).oProcess.GetStartTime(True) Then
						Call lSwapItems(i, i + 1)
						bContinue = True
					End If
				Else
					If Me.Item(i).oProcess.GetStartTime(True) < Me.Item(i + 1).oProcess.GetStartTime(True) Then
						Call lSwapItems(i, i + 1)
						bContinue = True
					End If
				End If
			Next
			N = N - 1
		Loop While bContinue And N >= 1

	End Sub

	''' <summary>
	''' Removing i shifts the next item down to i, and re-adding the removed item after position i
	''' puts it at i+1 under its same key. Example: A,B,C with i=1 gives B,A,C.
	''' </summary>
	Private Sub lSwapItems(ByVal i As Integer, ByVal j As Integer)
		Dim oTmp As C_MoveProcess
		oTmp = Me.Item(i)
		mCol.Remove(i)
		mCol.Add(oTmp, oTmp.oProcess.sOID,  , i)
	End Sub

	Private Function lGetSequenceNumber(ByRef oProcess As C_MoveProcess) As Integer
		Dim i As Integer
		Dim N As Integer
		Dim oP As C_MoveProcess

		N = mCol.Count
		For i = 1 To N
			oP = CType(mCol.Item(i), C_MoveProcess)
			If oP Is oProcess = True Then
				lGetSequenceNumber = i
				Exit Function
			End If
		Next
		' An anchor not in the list yields 1, so AddReference then inserts after the first item or
		' at the front.
		lGetSequenceNumber = 1
	End Function

End Class
