Option Strict Off
Option Explicit On
''' <summary>
''' Collection of CD_Tool keyed by sOID.
''' </summary>
Friend Class CD_ToolsColl
	Implements System.Collections.IEnumerable
	
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Always appends under oTool.sOID. A duplicate sOID raises an error.
	''' </summary>
	Public Function AddReference(ByRef oTool As CD_Tool, Optional ByRef lPosition As Integer = -1) As CD_Tool
	
	mCol.Add(oTool, oTool.sOID)
	AddReference = oTool
	
End Function

''' <summary>
''' Creates the tool with oFather already in its process dictionary.
''' </summary>
Public Function Add(ByVal sOID As String, ByVal sName As String, _
					ByVal sNumber As String, ByVal dQuantity As Double, _
                    ByRef oFather As CD_Process) As CD_Tool
    'create a new object
    Dim oNewTool, oTool As CD_Tool

    oNewTool = New CD_Tool

    'set the properties passed into the Function
    Call oNewTool.SetData(sOID, sName, sNumber, dQuantity, oFather)
    Call mCol.Add(oNewTool, sOID)

    oTool = oNewTool
    oNewTool = Nothing

    Add = oTool

End Function

''' <summary>
''' Passed straight to Collection: a 1-based Integer index or a String key. A missing entry raises
''' an error; it does not return Nothing.
''' </summary>
Public Default ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_Tool
	Get
		'used when referencing an element in the collection
		'vntIndexKey contains either the Index or Key to the collection,
		'this is why it iS declared as a Variant
		'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item("Key")
		
		Item = mCol.Item(vntIndexKey)
	End Get
End Property

Public ReadOnly Property Count() As Integer
	Get
		'used when retrieving number of elements in the
		'ColXY collection. Syntax: Debug.Print x.Count
		Count = mCol.Count()
	End Get
End Property
Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
	GetEnumerator = mCol.GetEnumerator
End Function

''' <summary>
''' No check first: a missing index or key raises an error.
''' </summary>
Public Sub Remove(ByRef vntIndexKey As Object)
	'used when removing an element from the collection
	'vntIndexKey contains either the Index or Key, which is why it iS declared as a Variant
	'Syntax: x.Remove(xyz)
	
	
	mCol.Remove(vntIndexKey)
	
End Sub

Private Sub Class_Initialize()
	'creates the collection when this class is created
	mCol = New Collection
End Sub
Public Sub New()
	MyBase.New()
	Class_Initialize()
End Sub
Private Sub Class_Terminate()
	'destroys collection when this class is terminated
	
	
	mCol = Nothing
	
End Sub
''' <summary>
''' Tears down every tool, then drops the collection. Any later call except TearDown's result fails.
''' </summary>
Public Function TearDown() As Boolean
	'destroy all individuals
	
	Dim oTool As CD_Tool
	
	For Each oTool In mCol
		Call oTool.TearDown()
	Next 
	
	mCol = Nothing
	
	TearDown = True

End Function
End Class
