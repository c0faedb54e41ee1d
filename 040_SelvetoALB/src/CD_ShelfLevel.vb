Option Strict Off
Option Explicit On

''' <summary>
''' One level of a shelf: floor height, overhang, angle and the material relations placed on it,
''' keyed by the relation's sOID.
''' </summary>
Friend Class CD_ShelfLevel
    '-+-+
    '2010-01-06 Port for exact resource placement
    ''INTERNAL COMPONENTS
    Private m_collMatRelation As CD_MaterialRelationColl    ''Collection with material relation objects
    Private m_dLevelsAngle As Double ''angle of shelf level ctr. to local orientation system
    Private m_dOverhang As Double    ''overhang aka cantilever of shelf level
    Private m_dFloorHeight As Double ''local coordinate of floor level

    '--+--------------------------------------------------------------------------------------------+
    '   | Name: AddMatRel
    '   |
    '   | Function adds material relation to shelf level. The base flow chart reference comes in-
    '   | stantiated, the idea is to add a compound of base flow chart reference and a material
    '   | relationship as a layer to the building structure.
    '   |
    '   | Chg-header
    '   | 2010-03-02 Initial coding with regards to priorly coded functions
    '   |
    '   | IN    oMatRel     material relation (up to now) with base flo chart reference
    '   | OUT   
    '   | RET   successfully added = True
    '   | E/A   m_collMatRelation:internal collection of material relations/base flow chart references
    '   | ASM   
    '   |
    '   | Calls to....................... External subroutines/functions called
    '   | 
    '   |
    '   +--------------------------------------------------------------------------------------------+
    Public Function AddMatRel(ByRef oMatRel As CD_MaterialRelation) As Boolean
        ' Returns False and leaves the collection unchanged when a relation with the same sOID is
        ' already on this level.
        AddMatRel = False
        ''empty list? then add to list
        If Not Me.m_collMatRelation.IsItem(oMatRel.sOID) Then
            ''reference the flow chart
            Me.m_collMatRelation.AddReference(oMatRel, False, False)
            AddMatRel = True
        End If
    End Function
    '   +--------------------------------------------------------------------------------------------+
    '   | Name: AddMatRelByIndex
    '   |
    '   | Function adds material relation by index to shelf level. The base flow chart reference 
    '   | comes in instantiated, the idea is to add a compound of base flow chart reference and 
    '   | a material relationship as a layer to the building structure.
    '   |
    '   | Chg-header
    '   | 2010-06-04 Initial coding as mirror to the priorly coded function AddMatRel
    '   |
    '   | IN    oMatRel     material relation (up to now) with base flo chart reference, beforePos ~
    '   |                   position index before which the material relationship gets added
    '   | OUT   
    '   | RET   successfully added = True
    '   | E/A   m_collMatRelation:internal collection of material relations/base flow chart references
    '   | ASM   
    '   |
    '   | Calls to....................... External subroutines/functions called
    '   | 
    '   |
    '   +--------------------------------------------------------------------------------------------+
    Public Function AddMatRelByIndex(ByRef oMatRel As CD_MaterialRelation, Optional ByRef beforePos As Integer = 1) As Boolean
        ' With beforePos left at 1, the relation is inserted ahead of all existing ones. A
        ' duplicate sOID is refused and False is returned.
        AddMatRelByIndex = False
        ''empty list? then add to list
        If Not Me.m_collMatRelation.IsItem(oMatRel.sOID) Then
            ''reference the flow chart
            Me.m_collMatRelation.AddReferenceAtBegining(oMatRel, beforePos)
            AddMatRelByIndex = True
        End If
    End Function

    '--+---------------------------------------------
    '2010-06-21 But now is time to remove...
    Public Sub RemoveMatRel(ByRef oMatRel As CD_MaterialRelation)
        ' Removing a relation that is not on this level does nothing.
        If Me.m_collMatRelation.IsItem(oMatRel.sOID) Then
            Me.m_collMatRelation.Remove(oMatRel.sOID)
        End If
    End Sub
    Public Function RemoveMatRelIndex(ByRef oMatRel As CD_MaterialRelation) As Integer
        ' Stays -1 when the relation is not on this level; otherwise it is whatever RemoveByIndex
        ' returns.
        RemoveMatRelIndex = -1
        If Me.m_collMatRelation.IsItem(oMatRel.sOID) Then
            RemoveMatRelIndex = Me.m_collMatRelation.RemoveByIndex(oMatRel.sOID)
        Else

        End If
    End Function
    '--+--------------------------------------------------------------------------------------------+
    '   | Name: oGetMatRelItem
    '   |
    '   | gets base flow chart reference/material relationship at index
    '   |
    '   | Chg-header
    '   | 2010-06-21 Initial coding
    '   |
    '   | IN    vntItem     item (GUID string or index)
    '   | OUT   
    '   | RET   material relationship at index
    '   | E/A   m_collMatRelation:internal collection of material relations/base flow chart references
    '   | ASM   
    '   |
    '   | Calls to....................... External subroutines/functions called
    '   | 
    '   |
    '   +---------------------------------------------o----------------------------------------------+
    Public Function oGetMatRelItem(ByRef vntItem As Object) As CD_MaterialRelation
        ' With Option Strict Off and an Object argument, the Item overload is chosen at run time
        ' from the argument's actual type, as an index or a key.
        oGetMatRelItem = Me.m_collMatRelation.Item(vntItem)
    End Function
    Public Function lGetMatRelCollCount() As Integer
        lGetMatRelCollCount = Me.m_collMatRelation.Count()
    End Function
    Public Function oGetMatRelColl() As CD_MaterialRelationColl
        oGetMatRelColl = Me.m_collMatRelation
    End Function

    Public Sub RemoveAll()
        Me.m_collMatRelation.RemoveAll()
    End Sub
    '--+--------------------------------------------------------------------------------------------+
    '   | Name: IsMatRelItem
    '   |
    '   | asks if Material Relationship is included in collection 
    '   |
    '   | Chg-header
    '   | 2010-07-09 Initial coding
    '   |
    '   | IN    vntKey      OID or index of base flow chart reference
    '   | OUT   
    '   | RET   asks if Material Relationship is included in collection  = True
    '   | E/A   m_collMatRelation:internal collection of material relations/base flow chart references
    '   | ASM   
    '   |
    '   | Calls to....................... External subroutines/functions called
    '   | 
    '   |
    '   +---------------------------------------------o----------------------------------------------+
    Public Function IsMatRelItem(ByRef vntKey As Object) As Boolean
        ' As in oGetMatRelItem, the IsItem overload is chosen at run time, so an Integer tests a
        ' position and a String tests a key.
        IsMatRelItem = Me.m_collMatRelation.IsItem(vntKey)
    End Function

    Private Sub Class_Initialize()
        Me.m_collMatRelation = New CD_MaterialRelationColl
    End Sub
    ''' <summary>
    ''' The relation collection is created here, so every level starts with an empty, usable
    ''' collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()
        Me.m_collMatRelation = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate()
        MyBase.Finalize()
    End Sub
	
	Friend Property dFloorHeight() As Double
		Get
			dFloorHeight = m_dFloorHeight
		End Get
		Set(ByVal Value As Double)
            m_dFloorHeight = Value
		End Set
	End Property
    Public Property dLevelAngle() As Double
        Get
            dLevelAngle = m_dLevelsAngle
        End Get
        Set(ByVal Value As Double)
            m_dLevelsAngle = Value
        End Set
    End Property
    Public Property dOverhang() As Double
        Get
            dOverhang = m_dOverhang
        End Get
        Set(ByVal Value As Double)
            m_dOverhang = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets all three values at once but keeps the old height or angle when the new one is out of
    ''' range.
    ''' </summary>
    Friend Sub SetData(ByVal dFloorHeight As Double, ByVal dOverhang As Double, ByVal dAngle As Double)
        ' Zero or negative heights are ignored, and the previous floor height stays.
        If dFloorHeight > 0 Then Me.m_dFloorHeight = dFloorHeight
        ' The overhang is stored as given, including zero and negative values.
        Me.m_dOverhang = dOverhang
        ' The angle is kept only when its magnitude is below 1.570796326794895 (π/2). For example,
        ' -1.0 is stored, while 1.6 leaves the previous angle in place.
        If Math.Abs(dAngle) < 1.570796326794895 Then
            Me.m_dLevelsAngle = dAngle
        End If
    End Sub

End Class
