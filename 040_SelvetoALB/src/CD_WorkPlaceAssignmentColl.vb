' Keeps workplace assignments in insertion order, optionally under a string key. Assignments can
' be created here from a gap time and workplace or added as existing objects. RemoveReference
' matches by the process and workplace OIDs, while IsItem checks object identity, so an equal but
' separate assignment counts as present only for RemoveReference.
Option Explicit On
Friend Class CD_WorkPlaceAssignmentColl
	Implements IEnumerable
	
	Private mCol As Collection
	
	Public Function AddReference(ByRef oWorkPlaceAssignment As CD_WorkPlaceAssignment) As CD_WorkPlaceAssignment
		
		mCol.Add(oWorkPlaceAssignment)
		
		AddReference = oWorkPlaceAssignment
	End Function
	
	Public Function Add(ByRef dGapTime As Double, ByRef oWorkplace As CD_Workplace, Optional ByRef sKey As String = "") As CD_WorkPlaceAssignment
		Dim oMyWorkPlaceAssignment As New CD_WorkPlaceAssignment
		
		'set the properties passed into the method
		oMyWorkPlaceAssignment.dGapTime = dGapTime
		
		oMyWorkPlaceAssignment.oWorkplace = oWorkplace
		
		If Len(sKey) = 0 Then
			mCol.Add(oMyWorkPlaceAssignment)
		Else
			mCol.Add(oMyWorkPlaceAssignment, sKey)
		End If 
		
		'return the object created
		Add = oMyWorkPlaceAssignment
		oMyWorkPlaceAssignment = Nothing
		
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_WorkPlaceAssignment
		Get
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub
	
	Public Sub RemoveAll()
		Dim i As Short
		
		For i = mCol.Count To 1 Step -1
			mCol.Remove(i)
		Next i
		
	End Sub
	
	Private Sub Class_Initialize()
		mCol = New Collection
	End Sub
	
	Public Sub New()
		Class_Initialize()
	End Sub
	
	Private Sub Class_Terminate()
		mCol = Nothing
	End Sub
	
	Public Sub RemoveReference(ByRef oWPA As CD_WorkPlaceAssignment)
		Dim i As Short
		' Every item scanned, and oWPA itself, must have both oProcess and oWorkplace set, since
		' their OIDs are compared.
		For i = 1 To Count
			With Item(i)
				If .oProcess.sOID = oWPA.oProcess.sOID And .oWorkplace.sOID = oWPA.oWorkplace.sOID Then
					' Leaving right after the first removal keeps the shifted indices from
					' mattering. Any further matching entries stay.
					Remove(i)
					Exit Sub
				End If
			End With
		Next
	End Sub
	Public Function IsItem(ByVal oWPA As CD_WorkPlaceAssignment) As Boolean
		For Each oItem As CD_WorkPlaceAssignment In mCol
			' Uses reference identity with Is. When no item is the same object, the function ends
			' with the default False.
			If oItem Is oWPA Then
				Return True
			End If
		Next
	End Function
End Class
