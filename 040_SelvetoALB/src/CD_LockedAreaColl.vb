' Keeps CD_LockedArea objects in a VB Collection, normally keyed by sOID. AddReference inserts
' areas in ascending lStart order. IsItem finds an entry by key, whereas HasItem finds one by its
' geometry and name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class CD_LockedAreaColl
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    ''' <summary>
    ''' With an empty key the area is stored unkeyed and can then be reached only by index or
    ''' enumeration; a duplicate key raises the Collection error.
    ''' </summary>
    Public Function Add(Optional ByRef sKey As String = "") As CD_LockedArea
        'create a new object
        Dim objNewMember As CD_LockedArea
        objNewMember = New CD_LockedArea
        'set the properties passed into the method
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
    ''' Counts the leading entries whose lStart is not greater than the new one, then inserts after
    ''' that many, which keeps ascending order only if the list is already sorted. Example: starts
    ''' 10, 30, 50 and a new 30 give i = 2, so it lands between 30 and 50, after equal starts. A
    ''' duplicate sOID raises.
    ''' </summary>
    Public Sub AddReference(ByRef oNewLA As CD_LockedArea)
        Dim i As Integer = 0
        For Each oLA As CD_LockedArea In mCol
            If oLA.lStart > oNewLA.lStart Then Exit For
            i = i + 1
        Next
        ' An empty collection has no position 1 to insert before, so the area is added plainly.
        If mCol.Count = 0 Then
            mCol.Add(oNewLA, oNewLA.sOID)
        Else
            If i = 0 Then
                mCol.Add(oNewLA, oNewLA.sOID, 1)
            Else
                mCol.Add(oNewLA, oNewLA.sOID, , i)
            End If
        End If

    End Sub
    'properties -----------------------------------------------------------------
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_LockedArea
        Get
            Item = CType(mCol.Item(vntIndexKey), CD_LockedArea)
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


    'methods --------------------------------------------------------------------
    Public Function IsItem(ByVal sKey As String) As Boolean
        Dim objObject As CD_LockedArea

        ' Any lookup error is taken to mean the key is absent.
        On Error Resume Next

        objObject = mCol.Item(sKey)
        If Err.Number <> 0 Then
            Err.Clear()
            IsItem = False 'an error has occurred, so I'll assume the object is not in the collection
        Else
            IsItem = True 'no error, the object seems to be in the collection
        End If
        On Error GoTo 0

    End Function

    Public Function HasItem(ByRef oLockedAreaToChk As CD_LockedArea) As Boolean


        Dim bRet As Boolean
        bRet = False
        For Each oLockedArea As CD_LockedArea In mCol
            ' Two areas match when start point, length, width and name agree; sOID, lStart and
            ' lEnd are ignored. Because this uses And, every comparison is evaluated, and the
            ' names are compared case-sensitively.
            If oLockedAreaToChk.lStartX = oLockedArea.lStartX And oLockedAreaToChk.lStartY = oLockedArea.lStartY And oLockedAreaToChk.lLength = oLockedArea.lLength And oLockedAreaToChk.lWidth = oLockedArea.lWidth And String.Compare(oLockedAreaToChk.sName, oLockedArea.sName) = 0 Then
                bRet = True
                Exit For
            End If
        Next
        Return bRet


    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)
        'remove the item from the collection
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Removes from the last index down so the remaining indices stay valid.
    ''' </summary>
    Public Sub RemoveAll()
        Dim i As Short

        For i = mCol.Count To 1 Step -1
            mCol.Remove(i)
        Next i

    End Sub

    'initialize collection on new
    Private Sub Class_Initialize()
        mCol = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    'destroy collection when class is unloaded
    Private Sub Class_Terminate()
        mCol = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate()
        MyBase.Finalize()
    End Sub
End Class
