' Wraps a VB Collection of CD_Shelf objects, each keyed by its sOID and reachable by 1-based index
' or by that key. Misses in Item, Remove and GetObjFromOID are reported through gDebugMsgBox or
' gDebugStop and yield Nothing instead of raising. TearDown calls TearDown on each shelf and then
' drops the collection, so it must be the last call made on an instance.
Option Strict Off
Option Explicit On
Friend Class CD_ShelfColl
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_Shelf
		Get
			' Valid indices run from 1 to Count. With three shelves, 0 or 4 is reported and
			' returns Nothing.
			If vntIndexKey < 1 Or vntIndexKey > mCol.Count Then
				gDebugMsgBox("Item Not Found!")
				Item = Nothing
			Else
				Item = mCol.Item(vntIndexKey)
			End If
		End Get
	End Property
	Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_Shelf
		Get
			If mCol.Contains(vntIndexKey) Then
				Item = mCol.Item(vntIndexKey)
			Else
				gDebugMsgBox("Item Not Found!")
				Item = Nothing
			End If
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
	
	Public Sub Remove(ByRef vntIndexKey As String)
		If IsItem(vntIndexKey) = True Then
			mCol.Remove(vntIndexKey)
		Else
			gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
		End If
	End Sub
	Public Sub Remove(ByRef vntIndexKey As Integer)
		If IsItem(vntIndexKey) = True Then
			mCol.Remove(vntIndexKey)
		Else
			gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
		End If
	End Sub
	
	Public Sub RemoveAll()
		Dim n As Integer
		' Removing from the last index down keeps every remaining index valid as the collection
		' shrinks.
		For n = mCol.Count To 1 Step -1
			mCol.Remove(n)
		Next 
	End Sub
	
	Public Function GetObjFromOID(ByVal sOID As String) As Object
		If IsItem(sOID) = True Then
			GetObjFromOID = mCol.Item(sOID)
		Else
			gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
		End If
	End Function
	
	
	Public Sub New()
		MyBase.New()
		mCol = New Collection
	End Sub
	
	Friend Function AddReference(ByRef oShelf As CD_Shelf) As CD_Shelf
		If IsItem(oShelf.sOID) = True Then
			gDebugStop("Element is already in collection!!")
		End If
		If mCol.Count > 0 Then
			' After:=Count places the new shelf behind the current last one, so shelves keep
			' insertion order. The empty case uses the plain form because After must name an
			' existing position.
			mCol.Add(oShelf, oShelf.sOID, , mCol.Count)
		Else
			mCol.Add(oShelf, oShelf.sOID)
		End If
		AddReference = oShelf
	End Function
	
	Public Function TearDown() As Boolean
		'diese Funktion dient dazu, alle Objekte, die von CD_MODUL ableiten,
		'am Ende der Applikation zu "zerschiessen"
		Dim obj As CD_Shelf
		TearDown = True
		For	Each obj In mCol
			obj.TearDown()
		Next obj
		' From here mCol is Nothing, so any later member call throws NullReferenceException.
		mCol = Nothing
	End Function
	
	Public Function IsItem(ByVal sKey As String) As Boolean
		IsItem = mCol.Contains(sKey)
	End Function
	
	Public Function IsItem(ByVal iIndex As Integer) As Boolean
		If iIndex < 1 Or iIndex > mCol.Count Then
			IsItem = False
		Else
			IsItem = True
		End If
	End Function
End Class
