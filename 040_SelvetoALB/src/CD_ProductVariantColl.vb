' Keeps product variants in a VB Collection keyed by variant OID, in descending order of dWeight
' when filled through AddReference. ReSortProductVarByWeight restores that order after weights
' change and then refreshes the variant combo box through oCViewController. Keys must be unique,
' because Collection.Add throws on a repeated key.
Option Explicit On

Friend Class CD_ProductVariantColl
    Implements System.Collections.IEnumerable

    'local variable to hold collection
    Private mCol As Collection

    Public Sub New()
        MyBase.New()
        mCol = New Collection
    End Sub

    ''' <summary>
    ''' An empty sOID adds the variant without a key, so it can then be reached only by position or
    ''' by enumeration, not through IsItem.
    ''' </summary>
    Public Function Add(ByRef collProcessGraph As CD_ProcessColl, ByRef dWeight As Double, ByRef bActive As Boolean, _
                        ByRef bMainVariant As Boolean, Optional ByRef sOID As String = "") As CD_ProductVariant
        'create a new object
        Dim objNewMember As CD_ProductVariant
        objNewMember = New CD_ProductVariant

        'set the properties passed into the method
        If IsReference(collProcessGraph) Then
            objNewMember.collProcessGraph = collProcessGraph
        Else
            objNewMember.collProcessGraph = collProcessGraph
        End If

        objNewMember.dWeight = dWeight
        objNewMember.bActive = bActive
        objNewMember.bMainVariant = bMainVariant

        'If the key was not passed in, don't pass it to the
        'collection, just add the new member
        If Len(sOID) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sOID)
        End If

        'return the object created
        Add = objNewMember
        objNewMember = Nothing
    End Function

    ''' <summary>
    ''' Inserts before the first member with a smaller weight, which gives descending order and
    ''' keeps equal weights in arrival order. Example: with weights 5, 3, 1 and a new 4, position 1
    ''' fails because 4 &gt; 5 is false, and position 2 succeeds, giving 5, 4, 3, 1. When no member
    ''' is lighter, l1 ends at Count + 1 and the variant is appended; an empty collection appends at
    ''' once.
    ''' </summary>
    Public Sub AddReference(ByRef oProductVariant As CD_ProductVariant)
        Dim l1 As Short = 1

        For l1 = 1 To mCol.Count
            If (oProductVariant.dWeight) > (Item(l1).dWeight) Then
                Exit For
            End If
        Next
                      
        If l1 > mCol.Count Then
            mCol.Add(oProductVariant, oProductVariant.sOID)
        Else
            mCol.Add(oProductVariant, oProductVariant.sOID, l1)
        End If
    End Sub

    ''' <summary>
    ''' Accepts either a 1-based position or an OID key, as Collection.Item does.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_ProductVariant
        Get
            Return CType(mCol.Item(vntIndexKey), CD_ProductVariant)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    Public Function IsItem(ByRef sOID As String) As Boolean
        Return mCol.Contains(sOID)
    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' Afterwards mCol is Nothing, so any later call on this instance fails.
    ''' </summary>
    Public Function TearDown() As Boolean
        Dim oProdVar As CD_ProductVariant

        TearDown = True
        For Each oProdVar In mCol
            oProdVar.TearDown()
        Next
        mCol = Nothing
    End Function

    Public Sub RemoveAll()
        mCol.Clear()
    End Sub

    ''' <summary>
    ''' The sorting happens in the temporary copy's AddReference. Re-adding in that order appends
    ''' each variant, because none is heavier than those already put back.
    ''' </summary>
    Public Sub ReSortProductVarByWeight()
        Dim oProdVarClone As New CD_ProductVariantColl
        Dim oProdVar As CD_ProductVariant

        For Each oProdVar In mCol
            oProdVarClone.AddReference(oProdVar)
        Next

        RemoveAll()

        For Each oProdVar In oProdVarClone
            AddReference(oProdVar)
        Next

        oCViewController.UpdatePVComboBox()
    End Sub

    Public ReadOnly Property GetNumberOfVisibleProductVariants() As Integer
        Get
            Dim oProductVariant As CD_ProductVariant
            GetNumberOfVisibleProductVariants = 0
            For Each oProductVariant In mCol
                If oProductVariant.bVisible Then
                    GetNumberOfVisibleProductVariants += 1
                End If
            Next
        End Get
    End Property
End Class
