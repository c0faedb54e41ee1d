' Keeps CD_ProcessUserAttribute objects in a Visual Basic Collection, keyed by the configuration's
' sIntern when it is not empty. Add builds each member and fills it through SetData. Members can
' then be read or removed by 1-based position or by key, enumerated, or tested for a key with
' IsItem.
Option Strict Off
Option Explicit On
Friend Class CD_ProcessUserAttributeColl
	Implements System.Collections.IEnumerable
	
	Private mCol As Collection
	
	Public Function Add(ByRef oAttributeConfig As C_AttributeConfig, ByVal sValue As String, Optional ByRef sValueNonRTF As String = "") As CD_ProcessUserAttribute
		
		Dim objNewMember As CD_ProcessUserAttribute
		objNewMember = New CD_ProcessUserAttribute
		
		objNewMember.SetData(oAttributeConfig, sValue, sValueNonRTF)
		
		' Members with an empty sIntern are added without a key and can only be reached by index.
		' A repeated non-empty key makes Collection.Add throw after SetData has already run.
		If Len(oAttributeConfig.sIntern) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, oAttributeConfig.sIntern)
		End If
		
		Add = objNewMember
		objNewMember = Nothing
		
	End Function
	
	''' <summary>
	''' Collection indexes start at 1, so valid values run from 1 to Count.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal iIndex As Integer) As CD_ProcessUserAttribute
		Get
			
			Item = mCol.Item(iIndex)
			
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal sKey As String) As CD_ProcessUserAttribute
		Get
			
			Item = mCol.Item(sKey)
			
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			
			Count = mCol.Count()
			
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		
		GetEnumerator = mCol.GetEnumerator
		
	End Function
	
	Public Sub Remove(ByRef sKey As String)
		
		mCol.Remove(sKey)
		
	End Sub
	
	''' <summary>
	''' This Integer overload removes by position, while the String overload above removes by key.
	''' </summary>
	Public Sub Remove(ByRef iIndex As Integer)
		
		mCol.Remove(iIndex)
		
	End Sub
	
	Public Sub RemoveAll()
		
		mCol.Clear()
		
	End Sub
	
	Public Function IsItem(ByVal sKey As String) As Boolean
		
		If mCol.Contains(sKey) Then
			IsItem = True
		Else
			IsItem = False
		End If
		
	End Function
	
	Public Sub New()
		
		mCol = New Collection
		
	End Sub
End Class
