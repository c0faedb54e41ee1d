' Keeps CD_Material objects in a VB Collection keyed by OID or by a caller-supplied unique ID. Add
' builds a new material through SetData, while AddReference and AddUniqueReference store existing
' ones. Lookups work by key, by 1-based index or by material number, the last as a
' case-insensitive linear scan. TearDown tears down each material and then drops the collection,
' which leaves the object unusable.
Option Strict Off
Option Explicit On

Friend Class CD_MaterialColl
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    Public Function Add(ByVal sOID As String, ByVal sName As String, ByVal sNumber As String, ByVal dQuantity As Double, ByRef oMatRelation As CD_MaterialRelation) As CD_Material
        'create a new object
        Dim objNewMember As CD_Material

        objNewMember = New CD_Material
        'set the properties passed into the method
        objNewMember.SetData(sOID, sOID, sName, sNumber, dQuantity, oMatRelation)
        ' An empty OID triggers the debug stop and stores the material without a key, so it can
        ' then be reached only by index, by number or by enumeration.
        If Len(sOID) = 0 Then
            gDebugStop("error!!!")
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sOID)
        End If

        Add = objNewMember
        objNewMember = Nothing

    End Function

    Public Function AddReference(ByRef oMaterial As CD_Material) As CD_Material

        ' A second material with the same sOID raises the Collection error.
        Call mCol.Add(oMaterial, oMaterial.sOID)
        AddReference = oMaterial
    End Function
    Public Function AddUniqueReference(ByRef oMaterial As CD_Material, ByRef sUnqID As String) As CD_Material
        'nur für die Liste, die alle Materialien im Top-Level enthält.
        Call mCol.Add(oMaterial, sUnqID)
        AddUniqueReference = oMaterial
    End Function

    'properties -----------------------------------------------------------------
    Default Public ReadOnly Property ItemByMaterialNumber(ByVal sNumber As String) As CD_Material
        Get
            Dim oMaterial As CD_Material

            For Each oMaterial In mCol
                If UCase(sNumber) = UCase(oMaterial.sNumber) Then
                    ItemByMaterialNumber = oMaterial
                    Exit Property
                End If
            Next

            ItemByMaterialNumber = Nothing
        End Get
    End Property
    Public ReadOnly Property ItemByUniqueMaterialNumber(ByVal sUnqNumber As String) As CD_Material
        Get
            ' An absent key leaves the result Nothing.
            If mCol.Contains(sUnqNumber) Then
                ItemByUniqueMaterialNumber = mCol.Item(sUnqNumber)
            End If
        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_Material
        Get
            ' Indices are 1-based. An out-of-range index shows a debug message and returns Nothing
            ' instead of raising.
            If vntIndexKey >= 1 AndAlso vntIndexKey <= mCol.Count Then
                Item = mCol.Item(vntIndexKey)
            Else
                gDebugMsgBox("Item Not Found!")
                Item = Nothing
                Exit Property
            End If
        End Get
    End Property
    Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_Material
        Get
            If mCol.Contains(vntIndexKey) Then
                Item = mCol.Item(vntIndexKey)
            Else
                gDebugMsgBox("Item Not Found!")
                Item = Nothing
                Exit Property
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
    'methods --------------------------------------------------------------------
    Public Function IsItemByMaterialNumber(ByRef sNumber As String) As Boolean
        Dim oMaterial As CD_Material
        IsItemByMaterialNumber = False

        For Each oMaterial In mCol
            If UCase(sNumber) = UCase(oMaterial.sNumber) Then
                IsItemByMaterialNumber = True
                Exit For
            End If
        Next

    End Function
    Public Function IsItemByUniqueMaterialNumber(ByRef sUnqNumber As String) As Boolean
        IsItemByUniqueMaterialNumber = False

        If mCol.Contains(sUnqNumber) Then
            IsItemByUniqueMaterialNumber = True
        End If
    End Function

    Public Function IsItem(ByVal sKey As String) As Boolean
        IsItem = mCol.Contains(sKey)
    End Function

    Public Function IsItem(ByVal iIndex As Integer) As Boolean
        If iIndex >= 1 AndAlso iIndex <= mCol.Count Then
            IsItem = True
        Else
            IsItem = False
        End If
    End Function

    Public Sub Remove(ByRef vntIndexKey As String)
        ' A missing key only triggers a debug stop and leaves the collection unchanged.
        If IsItem(vntIndexKey) Then
            mCol.Remove(vntIndexKey)
        Else
            Call gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
        End If
    End Sub
    Public Sub Remove(ByRef vntIndexKey As Integer)
        If IsItem(vntIndexKey) Then
            mCol.Remove(vntIndexKey)
        Else
            Call gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
        End If

    End Sub


    Public Sub RemoveAll()
        Dim i As Short

        ' Removes from the last index down so the remaining indices stay valid.
        For i = mCol.Count To 1 Step -1
            mCol.Remove(i)
        Next i

    End Sub


    'initialize collection on new
    Public Sub New()
        MyBase.New()
        mCol = New Collection
    End Sub

    'destroy collection when class is unloaded
    Public Function TearDown() As Boolean
        Dim oMaterial As CD_Material

        For Each oMaterial In mCol
            oMaterial.TearDown()
        Next

        ' Any later use of this collection throws, because mCol is Nothing.
        mCol = Nothing

    End Function

End Class
