Option Strict Off
Option Explicit On
''' <summary>
''' Collection of CD_BodyPoint. Points with a non-empty sKey can be found by key; all points can be
''' found by 1-based index.
''' </summary>
Friend Class CD_BodyPointColl
	Implements System.Collections.IEnumerable

    'local variable to hold collection
    Private mCol As Collection
	
	''' <summary>
	''' An empty sKey stores the point without a key, so it is reachable only by index. A duplicate
	''' non-empty key raises an error.
	''' </summary>
	Friend Function Add(ByVal sKey As String, ByVal lNumber As Integer, ByRef uPosition As typePoint, ByVal sName As String, ByVal sShortName As String) As CD_BodyPoint
		''add a Body point with given (integer-) index
		
		Dim oNewBodyPoint As CD_BodyPoint
		
		'create a new object
        oNewBodyPoint = New CD_BodyPoint

		'set the properties passed into the method
		oNewBodyPoint.sKey = sKey
		oNewBodyPoint.lNumber = lNumber
		oNewBodyPoint.Position = uPosition
		oNewBodyPoint.sName = sName
		oNewBodyPoint.sShortName = sShortName
		
        'add to collection
        If Len(sKey) = 0 Then
            mCol.Add(oNewBodyPoint)
        Else
            mCol.Add(oNewBodyPoint, sKey)
        End If

		
		'return the object created
		Add = oNewBodyPoint
		
	End Function

	
	''' <summary>
	''' Unlike Add, this does not check for an empty sKey before using it as the key.
	''' </summary>
	Friend Function AddReference(ByRef oBP As CD_BodyPoint) As CD_BodyPoint
		''Add a Body point (given by reference) to the collection
        ''using oBP.sKey as key for the collection list.
        'add to collection
        mCol.Add(oBP, oBP.sKey)
		'return reference
		AddReference = oBP
		
	End Function

    ''' <summary>
    ''' An index outside 1..Count shows a debug message and returns Nothing instead of raising an
    ''' error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_BodyPoint
        Get
            If vntIndexKey >= (1) And vntIndexKey <= (mCol.Count()) Then ' is valid index
                Item = mCol.Item(vntIndexKey)
            Else
                Dim sMsg As String = "Item Not Found!"
                Call gDebugMsgBox(sMsg)
                Item = Nothing
            End If
        End Get
    End Property


    'xls DEBUG
    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_BodyPoint
        Get
            ' A missing key shows a debug message and returns Nothing.
            If mCol.Contains(vntIndexKey) Then
                Item = mCol.Item(vntIndexKey)
            Else
                Dim sMsg As String = "Item Not Found!"
                Call gDebugMsgBox(sMsg)
                Item = Nothing
            End If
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
	''' A missing key triggers gDebugStop and removes nothing.
	''' </summary>
	Public Sub Remove(ByRef vntIndexKey As String)
		''used when removing an element from the collection
		''vntIndexKey contains either the Index or Key, which is why it iS declared as a Variant
		''Syntax: x.Remove(xyz)
		
        If IsItem(vntIndexKey) Then
            mCol.Remove(vntIndexKey)
        Else
            Dim sMsg As String = "CD_ShelfColl:Remove: Objekt nicht in Liste!"
            Call gDebugStop(sMsg)
        End If
		
	End Sub
	
    Public Overloads Function IsItem(ByVal sKey As String) As Boolean
        'returns whether Items in c_StationColl with this OID exists
		
        IsItem = mCol.Contains(sKey)
	
	End Function
    Public Overloads Function IsItem(ByVal iIndex As Integer) As Boolean
        ''returns whether Items in c_StationColl with this OID exists
		
        If iIndex >= (1) And iIndex <= (mCol.Count()) Then ' is valid index
            IsItem = True
        Else
            IsItem = False
        End If
		
    End Function

	''' <summary>
	''' Drops the references only, removing from the end so the indices stay valid. The points
	''' themselves are unchanged.
	''' </summary>
	Public Sub RemoveAll()
		''destroy all individuals
		
		Dim cCount As Short
		
		For cCount = mCol.Count To 1 Step -1
            mCol.Remove(cCount)
        Next cCount
		
	End Sub
	Public Sub New()
		MyBase.New()
		'creates the collection when this class is created
        mCol = New Collection
	End Sub
	
    ''==================================================
    ''TearDown with destruction of the objects themselves
    Public Function TearDown() As Boolean
        ''destroy all individuals

        Return True

    End Function
	
End Class
