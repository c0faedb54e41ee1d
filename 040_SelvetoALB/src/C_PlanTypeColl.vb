Option Strict Off
Option Explicit On
''' <summary>
''' Wraps a VB Collection of C_PlanType, where positions are 1-based and keys are optional strings.
''' </summary>
Friend Class C_PlanTypeColl
    Implements System.Collections.IEnumerable
	
	Private mCol As Collection
	
	''' <summary>
	''' With an empty sKey the entry can be reached only by position. A key already in use makes
	''' Collection.Add throw, and nothing is added.
	''' </summary>
	Public Function Add(ByRef sName As String, ByRef iType As Short, Optional ByRef sKey As String = "") As C_PlanType
		
		Dim objNewMember As C_PlanType
		'create a new object
		objNewMember = New C_PlanType
		
		'set the properties passed into the method
		objNewMember.sName = sName
		objNewMember.iType = iType
		
		'add the object to the collection, with a key if one was given
		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If
		'return the object created
		Add = objNewMember
		objNewMember = Nothing
		
	End Function
	
	''' <summary>
	''' A number selects a 1-based position and a string selects a key. A missing key or an
	''' out-of-range position throws.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As C_PlanType
		Get
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	
	Public ReadOnly Property Count As Integer
		Get
			Count = mCol.Count()
		End Get
	End Property
	
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator()
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub
	
	Private Sub Class_Initialize()
		mCol = New Collection
	End Sub
	Public Sub New()
        MyBase.New()
		Class_Initialize()
	End Sub
	
	Private Sub Class_Terminate()
		mCol = Nothing
	End Sub
	''' <summary>
	''' Removes from the last position down to 1, so each index stays valid while the remaining
	''' items shift.
	''' </summary>
	Public Sub RemoveAll()
		Dim i As Short
		
		For i = mCol.Count To 1 Step -1
			mCol.Remove(i)
		Next 
	End Sub
End Class
