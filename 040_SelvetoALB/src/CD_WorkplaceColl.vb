Option Strict Off
Option Explicit On
''' <summary>
''' Collection of CD_Workplace keyed by sOID. AddReference and Sort keep it in left-to-right order
''' (by IsLeftOf), and lSequenceNumber then matches the 1-based position.
''' </summary>
Friend Class CD_WorkplaceColl
	Implements System.Collections.IEnumerable
	
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Appends under sOID and leaves the order and every lSequenceNumber as they are. A duplicate
	''' sOID makes Collection.Add raise an error.
	''' </summary>
	Public Function AddRefUnsorted(ByRef oNewWorkplace As CD_Workplace) As CD_Workplace
	    ''copy of AddReference, but without sorting etc.
	    ''to be used if order of loading from EPData must be kept.
	    
	    Call mCol.Add(oNewWorkplace, oNewWorkplace.sOID)
	    AddRefUnsorted = oNewWorkplace    'return new object
	    
	End Function
	
    ''' <summary>
    ''' Without lSequenceNumberAbsolute the item is appended and then Sort places it. With it, the
    ''' item goes to that position and Sort is skipped.
    ''' </summary>
    Public Function AddReference(ByRef oNewWorkplace As CD_Workplace, Optional ByVal lSequenceNumberAbsolute As Integer = -1, Optional ByRef bDoNotUpdateWPSequenceNumber As Boolean = False) As CD_Workplace
	
        Dim lNewWorkplaceIndex As Integer
        Dim oWorkplace As CD_Workplace
        Dim cWorkplace, id As Integer
        Dim dTimeSeg As Double
	
        ''if lSequenceNumberAbsolute is explicitly set by call: use this as WPSequenceNumber and new index
        ''for newly added object. Be sure to consider the fact that function sosRemoveStation uses
        ''non-consecutive WPSequenceNumbers! => Don't call Sort() if lSequenceNumberAbsolute is set, because
        ''Sort() reindexes everything with consecutive numbers!
        
        If lSequenceNumberAbsolute <> -1 Then
            ''if lSequenceNumberAbsolute is explicitly set by call: use this as WPSequenceNumber and new index
            ''for newly added object. Be sure to consider the fact that function sosRemoveStation uses
            ''non-consecutive WPSequenceNumbers!
            If mCol.Count > 0 Then
                ' A position beyond Count, or any position on an empty collection, leaves the
                ' index at 0, so the item is appended. Example: Count 3, position 5 appends as
                ' item 4; position 2 inserts before the current item 2.
                If lSequenceNumberAbsolute <= mCol.Count Then lNewWorkplaceIndex = lSequenceNumberAbsolute
            End If
        End If

        If lNewWorkplaceIndex = 0 Then
            'just appended at end
            Call mCol.Add(oNewWorkplace, oNewWorkplace.sOID)
        Else
            ' The Before argument shifts the item at this position, and all later ones, up by one.
            Call mCol.Add(oNewWorkplace, oNewWorkplace.sOID, lNewWorkplaceIndex)
        End If
	
        ' Sort runs only when no position was given. It would otherwise undo the caller's explicit
        ' placement.
        If lSequenceNumberAbsolute = -1 Then Call Sort()
	
        'and set new sequence numbers:
        'New Sequence Numbers are set on position of their new Station
        ' ''Exception: This function is called by function CreateSingleStationFromStation,
        ' '' and there the value given back in Parameter bDoNotUpdateWPSequenceNumber = True.
        If Not bDoNotUpdateWPSequenceNumber Then
            ' Numbers every item 1..Count, closing gaps. This includes locked workplaces that Sort
            ' skipped under PMS.
            For cWorkplace = 1 To mCol.Count
                oWorkplace = mCol.Item(cWorkplace)
                oWorkplace.lSequenceNumber = cWorkplace
                oWorkplace = Nothing
            Next
        End If
	
        AddReference = oNewWorkplace ' return same object
	
    End Function
	
    ''' <summary>
    ''' Insertion sort on IsLeftOf, O(n²). Each item goes in front of the first already-placed item
    ''' it is left of, or at the end if there is none.
    ''' </summary>
    Public Function Sort() As Boolean
	
        Dim colTmp As Collection
        Dim i, n As Short    'index of element to be inserted
        Dim oWorkplace1, oWorkplace2 As CD_Workplace
        Dim bWasItemInserted As Boolean
	
        ' Every exit from Sort must reach RemoveLast, or the call stack keeps this entry.
        oCCallStack.Add("CD_WorkplaceColl::Sort")
	
        ''sort the collection according to the left value of stations:
	
        colTmp = New Collection
	
        'forward
        'copy to tmp collection
        For Each oWorkplace1 In mCol
            ' The temporary copy needs no keys. Each item is re-added to mCol under its sOID
            ' below.
            colTmp.Add(oWorkplace1)
        Next oWorkplace1
	
        'remove from main collection
        For i = mCol.Count To 1 Step -1
            ' Removing from the end keeps the indices of the remaining items valid.
            mCol.Remove(i)
        Next i
	
        'forward
        For Each oWorkplace1 In colTmp
            n = mCol.Count
            If n > 0 Then
                bWasItemInserted = False
                For i = 1 To n
                    oWorkplace2 = mCol.Item(i)
                    If oWorkplace1.IsLeftOf(oWorkplace2) Then
                        'insert in main collection and set flag
                        Call mCol.Add(oWorkplace1, oWorkplace1.sOID, i)
                        bWasItemInserted = True
                        Exit For
                    End If
                Next i
                If Not bWasItemInserted Then
                    'is largest of left values: append
                    Call mCol.Add(oWorkplace1, oWorkplace1.sOID)
                End If
            Else
                'add first item
                Call mCol.Add(oWorkplace1, oWorkplace1.sOID)
            End If
        Next oWorkplace1
	
        ''now sort again to get the actual serial sequence numbers labeled:
	
        colTmp = Nothing
	
        i = 1
        For Each oWorkplace2 In mCol
            ' With PMS active, locked workplaces keep their old lSequenceNumber and use no number.
            ' Example: A, B (locked), C gives A=1, C=2, B unchanged. And does not short-circuit,
            ' so IsLockedSomehow is always called.
            If Not (oWorkplace2.IsLockedSomehow() And oFeature.IsPMS) Then
                oWorkplace2.lSequenceNumber = i
                i = i + 1
            End If
        Next oWorkplace2
	
		oCCallStack.RemoveLast()

    End Function
	
    ''' <summary>
    ''' Uses sOID both as the object key and as the collection key. A duplicate sOID raises an
    ''' error.
    ''' </summary>
    Friend Function Add(ByVal sOID As String, ByRef oStation As CD_Station, Optional ByRef sName As String = "") As CD_Workplace
	
	Dim oNewMember As CD_Workplace
	'create a new object
	oNewMember = New CD_Workplace
	
	'set the properties passed into the method
	
    Call oNewMember.Init(sOID, sOID, oStation, sName, -1, -1, False)
    Call mCol.Add(oNewMember, sOID)
	
	'return the object created
    Add = oNewMember
	
End Function

''' <summary>
''' An index outside 1..Count shows a debug message and returns Nothing instead of raising an error.
''' Callers must check for Nothing.
''' </summary>
Public Default ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_Workplace
    Get
        'used when referencing an element in the collection
        'vntIndexKey contains either the Index or Key to the collection,
        'this is why it iS declared as a Variant
        'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item("Key")
        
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
Public Default ReadOnly Property Item(ByVal vntIndexKey As String) As CD_Workplace
    Get
        'used when referencing an element in the collection
        'vntIndexKey contains either the Index or Key to the collection,
        'this is why it iS declared as a Variant
        'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item("Key")
        
        If mCol.Contains(vntIndexKey) Then
            ' A missing key behaves like a bad index: debug message, then Nothing.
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
	'used when removing an element from the collection
	'vntIndexKey contains either the Index or Key, which is why it iS declared as a Variant
    'Syntax: x.Remove(xyz)
	
    If IsItem(vntIndexKey) Then
        mCol.Remove(vntIndexKey)
    Else
        Dim sMsg As String = "CD_ShelfColl:Remove: Objekt nicht in Liste!"
        Call gDebugStop(sMsg)
    End If
	
End Sub

''overload for delete with index
Public Sub Remove(ByRef vntIndexKey As Integer)
	''used when removing an element from the collection
	''vntIndexKey contains index
    ''Syntax: x.Remove(xyz)
	
    If IsItem(vntIndexKey) Then
        ' Only indices 1..Count are removed. Later items move down by one.
        mCol.Remove(vntIndexKey)
    Else
        Dim sMsg As String = "CD_ShelfColl:Remove: Objekt nicht in Liste!"
        Call gDebugStop(sMsg)
    End If
	
End Sub

''' <summary>
''' Drops the references only. The workplaces are not torn down. Does nothing once TearDown has set
''' mCol to Nothing.
''' </summary>
Public Sub RemoveAll()
	''destroy all individuals
	
    Dim cCount As Short

    If Not mCol Is Nothing Then

        ' Removing backwards keeps the remaining indices valid.
        For cCount = mCol.Count To 1 Step -1
            If Not (mCol.Item(cCount) Is Nothing) Then
                mCol.Remove(cCount)
            End If
        Next cCount
    End If
End Sub
Public Sub New()
    MyBase.New()
    'creates the collection when this class is created
    mCol = New Collection
End Sub
Private Sub Class_Terminate()
    'destroys collection when this class is terminated
    
    mCol = Nothing
    
End Sub
''' <summary>
''' Tears down every workplace, then drops the collection. After this only RemoveAll still works.
''' Always returns True.
''' </summary>
Public Function TearDown() As Boolean
    ''destroy all individuals
	
    Dim oWorkplace As CD_Workplace
	Dim bSucc As Boolean
	
	
    bSucc = True

    For Each oWorkplace In mCol
        Call oWorkplace.TearDown()
    Next


    mCol = Nothing

    TearDown = bSucc
	
End Function

''' <summary>
''' True only for an existing key.
''' </summary>
Public Overloads Function IsItem(ByVal sKey As String) As Boolean
    'returns whether Items in c_StationColl with this OID exists
	
    IsItem = mCol.Contains(sKey)
	
End Function
''' <summary>
''' True only for 1 &lt;= iIndex &lt;= Count.
''' </summary>
Public Overloads Function IsItem(ByVal iIndex As Integer) As Boolean
    ''returns whether Items in c_StationColl with this OID exists
	
    If iIndex >= (1) And iIndex <= (mCol.Count()) Then ' is valid index
        IsItem = True
    Else
        IsItem = False
    End If
	
End Function

End Class
