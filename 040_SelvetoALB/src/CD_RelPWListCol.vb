' Keeps the relation lists of one workplace, each tied to a product variant and keyed by that
' variant's OID. Lists are either created here from an OID or added from outside. Both routes key
' by the same OID, so adding a second list for the same variant fails with the Collection's
' duplicate-key error.
Option Explicit On
Friend Class CD_RelPWListCol
	Implements IEnumerable
	
	Private mCol As Collection
	
	Public Function Add(ByRef sOID As String, ByRef oParent As CD_Workplace) As CD_RelPWList
		Dim oMyRelPWList As New CD_RelPWList
		oMyRelPWList.oWorkplace = oParent
		' The variant is looked up before the key check, so an empty sOID still triggers a lookup
		' but stores the list unkeyed.
		oMyRelPWList.oProductVariant = oCDAta.GetProductVariantFromsOID(sOID)
		
		If Len(sOID) = 0 Then
			mCol.Add(oMyRelPWList)
		Else            
            'add the object to the collection
			mCol.Add(oMyRelPWList, sOID)
		End If 
		
		'return the object created
		Add = oMyRelPWList
		oMyRelPWList = Nothing
	End Function
	
	Public Sub AddReference(ByRef oRelPWList As CD_RelPWList)
		
		'As RelPWLists may have no SID (yet) use the ProductVariant's OID for storing them
		mCol.Add(oRelPWList, oRelPWList.oProductVariant.sOID)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_RelPWList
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
	
	Private Sub Class_Initialize()
		mCol = New Collection
	End Sub
	
	Public Sub New()
		Class_Initialize()
	End Sub
	
	Private Sub Class_Terminate()
		mCol = Nothing
	End Sub
	
	Public Sub RemoveAll()
		Dim i As Short
		
		' Removes from the end because the Collection is 1-based and each removal shifts the later
		' items down.
		For i = mCol.Count To 1 Step - 1
			mCol.Remove(i)
		Next i
		
	End Sub
End Class
