Option Strict Off
Option Explicit On

Friend Class C_AttributeConfigColl
    Implements System.Collections.IEnumerable

    '- contains collection of C_AttributeConfig objects representing attribute configuration

    Private mCol As Collection

    Function Add(ByRef sIntern As String, ByRef sConfig As String, Optional ByRef sDefault As String = "", Optional ByRef sUIName As String = "", Optional ByRef bIsUdf As Boolean = False, Optional ByVal bShowInDialog As Boolean = False, Optional ByRef bCanBeSearched As Boolean = False, Optional ByRef eDataType As enumDataType = enumDataType.TYPE_STRING, Optional ByRef iDigits As Short = -1, Optional ByRef dOutputFac As Double = 0, Optional ByRef ePage As enumPageMode = enumPageMode.PG_USERDEFINED, Optional ByRef iRow As Short = 0, Optional ByRef sAlign As String = "") As C_AttributeConfig
        '-add an item to this collection

        Dim oA As C_AttributeConfig = New C_AttributeConfig()
        Dim eAlign As enumAlignment

        Dim sTemp As String
        Dim sAlignTemp As String

        '- set properties of object

        If Len(sConfig) > 0 Then
            sTemp = sConfig
        Else
            sTemp = sDefault
        End If

        '- if UI-Name is empty -> use Config-Name

        sAlignTemp = sTemp
        ' UI name falls back to sTemp, so with empty sConfig and sUIName it takes
        ' the name from sDefault.
        If Len(sUIName) > 0 Then sAlignTemp = sUIName

        '- Convert string-based enumeration
        eAlign = enumAlignment.AL_LEFT
        ' Matching ignores case; any other text, including empty, leaves AL_LEFT.
        Select Case UCase(sAlign)
            Case "CENTER"
                eAlign = enumAlignment.AL_CENTER
            Case "RIGHT"
                eAlign = enumAlignment.AL_RIGHT
        End Select

        ' SetData takes iDigits, ePage and dOutputFac in a different order than Add's parameters.
        oA.SetData(sIntern, sTemp, sAlignTemp, bIsUdf, bShowInDialog, iDigits, ePage, dOutputFac, eDataType, bCanBeSearched, eAlign, iRow)

        '- add object to collection
        If Len(sIntern) = 0 Then
            mCol.Add(oA)
        Else
            mCol.Add(oA, sIntern)
        End If

        '- return a reference to new object
        Add = oA

        oA = Nothing

    End Function
    ''' <summary>
    ''' Always keyed by sIntern, so a repeated key raises an error here too.
    ''' </summary>
    Function AddReference(ByRef oAttributeConfig As C_AttributeConfig) As C_AttributeConfig
        '- adds an existing reference (take reference of oAttributeConfig)
        mCol.Add(oAttributeConfig, oAttributeConfig.sIntern, Nothing, Nothing)
        AddReference = oAttributeConfig
    End Function

    ''' <summary>
    ''' Numeric index is 1-based; a string looks up the key, and an unknown one raises an error.
    ''' </summary>
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As C_AttributeConfig
        Get
            '- access C_AttributeConfig object either by obj name or by index
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    ReadOnly Property Count() As Integer
        Get
            '- returns no of items
            Count = mCol.Count()
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    Function IsItem(ByVal sKey As String) As Boolean
        '- returns false (no error) if key does not exitst
        IsItem = mCol.Contains(sKey)
    End Function

    ''' <summary>
    ''' Later items shift down one index after removal.
    ''' </summary>
    Sub Remove(ByRef vntIndexKey As Object)
        '- remove an item from this collection
        mCol.Remove(vntIndexKey)
    End Sub

    Private Sub Class_Initialize()
        '- initialize empty collection
        mCol = New Collection()
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        '- dispose collection and all objects in collection
        mCol = Nothing
    End Sub
End Class
