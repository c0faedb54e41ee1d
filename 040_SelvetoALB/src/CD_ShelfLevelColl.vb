' Holds a shelf's CD_ShelfLevel objects in a VB Collection. Add stores levels without a key, so
' they are reached by 1-based index or by enumeration, and the string overloads only find keyed
' entries. InitShelfLevels appends a given number of levels and spaces their floor heights evenly
' over the shelf's height.
Option Strict Off
Option Explicit On
Friend Class CD_ShelfLevelColl
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	Public Function Add() As CD_ShelfLevel
		Dim oObject As New CD_ShelfLevel
		
		mCol.Add(oObject)
		
		Add = oObject
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_ShelfLevel
		Get
			If vntIndexKey < 1 Or vntIndexKey > mCol.Count Then
				gDebugMsgBox("Item Not Found!")
				Item = Nothing
			Else
				Item = mCol.Item(vntIndexKey)
			End If
		End Get
	End Property
	Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_ShelfLevel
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
	
	Public Sub New()
		MyBase.New()
		mCol = New Collection
	End Sub
	
	
	Private Sub Class_Terminate()
		mCol = Nothing
	End Sub
	Protected Overrides Sub Finalize()
		Class_Terminate()
		MyBase.Finalize()
	End Sub
	
	
	''' <summary>
	''' Appends lLevels new levels without clearing any existing ones. Level i sits at floor + (i -
	''' 1) * (Heigth - floor) / lLevels, so with floor 0, Heigth 3000 and three levels the heights
	''' are 0, 1000 and 2000, and the top level stays one step below Heigth. A zero or negative
	''' lLevels skips the loop, so no division by zero occurs.
	''' </summary>
	Public Sub InitShelfLevels(ByRef lLevels As Integer, ByRef oShelf As CD_Shelf)
		Dim i As Integer
		Dim oShelfLevel As CD_ShelfLevel
		For i = 1 To lLevels
			oShelfLevel = Add()
			oShelfLevel.dFloorHeight = oShelf.dFloorHeight + (i - 1) * (oShelf.pOuterGeometry.Heigth - oShelf.dFloorHeight) / lLevels
		Next 
	End Sub
	
End Class
