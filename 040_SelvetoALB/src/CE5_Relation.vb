' Wraps relation objects of the data-object library so callers can walk between objects. Each
' instance is immutable and holds a start object, the relation object itself, the target reached
' through it, and the name, direction and sort settings used to find it. The shared factories do
' all construction: GetRelation wraps a known relation, GetRelations and GetRelationsBetween
' enumerate a start object's relation children through lGetRelations, CreateRelation adds a new
' child, and GetLeafs recurses down to the ends of a hierarchy. Direction is carried in two
' places: the name suffix set by lGetDirectedName and the endpoint attribute chosen by
' lGetTargetRelationobject.
Option Explicit On
Option Strict On

Friend Class CE5_Relation
    'relationobject1 is referenced object
    'relationobject2 points ono relation holder
    '   means is child of

    Public Const sReverse As String = "_reverse"
    ''' <summary>
    ''' Default relation name used by every public lookup when the caller gives none.
    ''' </summary>
    Public Const sChildRelationName As String = "nodes"

    ''' <summary>
    ''' Attribute names read from a relation object to reach its two ends.
    ''' </summary>
    Private Const sRelationobject1 As String = "relationobject1"
    Private Const sRelationobject2 As String = "relationobject2"

    Private m_bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot
    Private m_bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
    Private m_bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot
    Private m_eRelationDirection As enumDirection
    ''' <summary>
    ''' May or may not already carry the reverse suffix (GetRelation stores the caller's name as
    ''' given), which is harmless because lGetDirectedName is idempotent.
    ''' </summary>
    Private m_sRelationName As String
    ''' <summary>
    ''' Nothing means children are enumerated unsorted; any other value is passed to
    ''' GetChildrenSorted.
    ''' </summary>
    Private m_sSortindex As String
    Private m_bAscendingSorted As Boolean

    Public Enum enumDirection
        TOWARDS_RELATION
        AGAINST_RELATION
    End Enum

    Public ReadOnly Property bodStart() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            bodStart = m_bdoStart
        End Get
    End Property
    Public ReadOnly Property bdoRelation() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            bdoRelation = m_bdoRelation
        End Get
    End Property
    Public ReadOnly Property bdoTarget() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            bdoTarget = m_bdoTarget
        End Get
    End Property
    Public ReadOnly Property eRelationDirection() As enumDirection
        Get
            eRelationDirection = m_eRelationDirection
        End Get
    End Property

    ''' <summary>
    ''' Only the shared factories create instances, and values are stored without checks, so start
    ''' and relation can be Nothing, as in the seed relation built by GetLeafs.
    ''' </summary>
    Private Sub New(ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot,
                    ByVal bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot,
                    ByVal bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot,
                    ByVal sRelationName As String,
                    ByVal eRelationDirection As enumDirection,
                    ByVal sSortindex As String,
                    ByVal bAscendingSorted As Boolean)
        MyBase.New()
        m_bdoStart = bdoStart
        m_bdoRelation = bdoRelation
        m_bdoTarget = bdoTarget
        m_sRelationName = sRelationName
        m_eRelationDirection = eRelationDirection
        m_sSortindex = sSortindex
        m_bAscendingSorted = bAscendingSorted
    End Sub
    ''' <summary>
    ''' Ends not supplied are read from the relation's attributes, start from relationobject1 and
    ''' target from relationobject2, whatever eRelationDirection says; the name is stored without
    ''' applying the direction.
    ''' </summary>
    Public Shared Function GetRelation(ByVal bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot,
                                       Optional ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing,
                                       Optional ByVal bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing,
                                       Optional ByVal sRelationName As String = sChildRelationName,
                                       Optional ByVal eRelationDirection As enumDirection = enumDirection.TOWARDS_RELATION,
                                       Optional ByVal sSortIndex As String = Nothing,
                                       Optional ByVal bAscending As Boolean = True) As CE5_Relation
        'If bdoStart is nothing, we begin from bdoRelation (Exception)


        If bdoStart Is Nothing Then
            ' bdoRelation must not be Nothing, and the attribute value must be a DOProjectRoot or
            ' Nothing, or the cast throws.
            bdoStart = ToDOProjectRoot(bdoRelation.GetAttribute(sRelationobject1))
        End If
        If bdoTarget Is Nothing Then
            bdoTarget = ToDOProjectRoot(bdoRelation.GetAttribute(sRelationobject2))
        End If
        Return New CE5_Relation(bdoStart, bdoRelation, bdoTarget, sRelationName, eRelationDirection, sSortIndex, bAscending)
    End Function
    Public Shared Function GetRelations(ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot,
                                        Optional ByVal sRelationName As String = sChildRelationName,
                                        Optional ByVal eRelationDirection As enumDirection = enumDirection.TOWARDS_RELATION,
                                        Optional ByVal sSortIndex As String = Nothing,
                                        Optional ByVal bAscending As Boolean = True) As List(Of CE5_Relation)

        ' Throws ArgumentNullException for a null start rather than returning an empty list.
        Return lGetRelations(bdoStart, sRelationName, eRelationDirection, sSortIndex, bAscending)
    End Function
    Public Shared Function GetRelationsBetween(ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot,
                                               ByVal bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot,
                                               Optional ByVal sRelationName As String = sChildRelationName,
                                               Optional ByVal eRelationDirection As enumDirection = enumDirection.TOWARDS_RELATION,
                                               Optional ByVal sSortIndex As String = Nothing,
                                               Optional ByVal bAscending As Boolean = True) As List(Of CE5_Relation)

        ' bdoTarget must not be Nothing, since its id is read before filtering.
        Dim lRelations As List(Of CE5_Relation) = lGetRelations(bdoStart, sRelationName, eRelationDirection, sSortIndex, bAscending)
        Dim lRelationsFiltered As New List(Of CE5_Relation)
        Dim sTargetId As String = bdoTarget.GetId()
        ' Keeps a relation only when its target id string equals the requested target's id; the
        ' result keeps the enumeration's order and may be empty.
        For Each oRelation As CE5_Relation In lRelations
            'Copio solo el que coincide...
            If oRelation.bdoTarget.GetId.Equals(sTargetId) Then lRelationsFiltered.Add(oRelation)
        Next oRelation
        Return lRelationsFiltered
    End Function

    Public Shared Function CreateRelation(ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot,
                                          ByVal bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot,
                                          ByVal sRelationName As String,
                                          ByVal eRelationDirection As enumDirection) As CE5_Relation
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot = Nothing
        Dim bRelationCreated As Boolean = False
        Dim sErrorMsg As String = ""

        ' The stored and created name includes the direction, e.g. "nodes" with AGAINST_RELATION
        ' becomes "nodes_reverse".
        sRelationName = lGetDirectedName(sRelationName, eRelationDirection)
        Try
            bdoRelation = ToDOProjectRoot(bdoStart.AddChild(sRelationName, bdoTarget))
            ' If AddChild returns Nothing without throwing, bRelationCreated stays False and the
            ' generic message below is used.
            If Not IsNothing(bdoRelation) Then bRelationCreated = True
        Catch oException As Exception
            ' Any AddChild failure is turned into a message naming the start's type, the target's
            ' component type and the start type's type set; if one of these lookups fails, that
            ' new exception escapes instead and the original one is lost.
            Dim bdoParent As ERGOPLANDOIMPLLib.DOProjectRoot
            Dim bdoPart As ERGOPLANDOIMPLLib.DOProjectRoot
            Dim bdoTypeSet As ERGOPLANDOIMPLLib.DOProjectRoot
            Dim sParentName As String
            Dim sPartName As String
            Dim sTypeSetName As String

            bdoParent = ToDOProjectRoot(bdoStart.GetAttribute("ergoplantype"))
            bdoPart = ToDOProjectRoot(bdoTarget.GetAttribute("ergocompbase"))
            bdoPart = ToDOProjectRoot(bdoPart.GetAttribute("ergoplantype"))
            bdoTypeSet = ToDOProjectRoot(bdoParent.GetAttribute("ergoplantypeset"))
            sParentName = CStr(bdoParent.GetAttribute("name"))
            sPartName = CStr(bdoPart.GetAttribute("name"))
            sTypeSetName = CStr(bdoTypeSet.GetAttribute("name"))

            sErrorMsg = String.Format(TT("Relation between {0} and {1} should be defined in the Plantypeset."),
                                      sParentName, sPartName) & vbNewLine &
                        String.Format(TT("Please, go to the library and do the required modification in {0}."),
                                      sTypeSetName)
        End Try

        ' The thrown exception carries only the text; the original exception is not attached as
        ' inner exception.
        If Not bRelationCreated Then
            If sErrorMsg = "" Then sErrorMsg = TT("An error has occurred calling Addchild()")
            Throw New Exception(sErrorMsg)
        End If
        ' A new relation gets no sort index and ascending order.
        Return New CE5_Relation(bdoStart, bdoRelation, bdoTarget, sRelationName, eRelationDirection, Nothing, True)
    End Function

    Public Shared Function GetLeafs(ByVal bdoRoot As ERGOPLANDOIMPLLib.DOProjectRoot,
                                    Optional ByVal sRelationName As String = sChildRelationName,
                                    Optional ByVal eRelationDirection As enumDirection = enumDirection.TOWARDS_RELATION,
                                    Optional ByVal sSortIndex As String = Nothing,
                                    Optional ByVal bAscending As Boolean = True) As List(Of CE5_Relation)
        ' Seed relation with only the target set, so the recursion starts by listing the root's
        ' children; if the root has none, the result holds this seed, whose bodStart and
        ' bdoRelation are Nothing.
        Dim oBaseChildRelation As New CE5_Relation(Nothing, Nothing, bdoRoot, sRelationName, eRelationDirection, sSortIndex, bAscending)
        Dim lstLeafs As New List(Of CE5_Relation)

        lGetLeafs(oBaseChildRelation, lstLeafs)
        Return lstLeafs
    End Function

    ''' <summary>
    ''' Depth-first walk: a relation is a leaf when its target has no children under the same name
    ''' and direction; every child relation inherits the parent's name, direction and sort settings,
    ''' so leaves come out in enumeration order.
    ''' </summary>
    Private Shared Sub lGetLeafs(ByVal oRelation As CE5_Relation,
                                 ByVal oListLeafs As List(Of CE5_Relation))
        ' A child relation whose target attribute is Nothing makes lGetRelations throw
        ' ArgumentNullException here.
        Dim lstChilds As List(Of CE5_Relation) = CE5_Relation.lGetRelations(oRelation.m_bdoTarget, oRelation.m_sRelationName, oRelation.m_eRelationDirection, oRelation.m_sSortindex, oRelation.m_bAscendingSorted)
        Dim oChildRelation As CE5_Relation

        If lstChilds.Count <= 0 Then
            oListLeafs.Add(oRelation)
        Else
            For Each oChildRelation In lstChilds
                lGetLeafs(oChildRelation, oListLeafs)
            Next oChildRelation
        End If
    End Sub

    ''' <summary>
    ''' Builds one instance per relation child of bdoStart; each target is the relation endpoint
    ''' chosen by direction.
    ''' </summary>
    Private Shared Function lGetRelations(ByVal bdoStart As ERGOPLANDOIMPLLib.DOProjectRoot,
                                          ByVal sRelationName As String,
                                          ByVal eRelationDirection As enumDirection,
                                          Optional ByVal sSortindex As String = Nothing,
                                          Optional ByVal bAscending As Boolean = True) As List(Of CE5_Relation)
        Dim eumChildDirect As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoRelation As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoTarget As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oRelation As CE5_Relation
        Dim sTarget As String
        Dim lRelations As List(Of CE5_Relation)

        ' Directing the name first means AGAINST_RELATION enumerates the "_reverse" children, and
        ' that directed name is what each result stores.
        sRelationName = lGetDirectedName(sRelationName, eRelationDirection)

        sTarget = lGetTargetRelationobject(eRelationDirection)
        lRelations = New List(Of CE5_Relation)
        If Not bdoStart Is Nothing Then
            If sSortindex Is Nothing Then
                eumChildDirect = CType(bdoStart.GetChildren(sRelationName), ERGOPLANDOIMPLLib.IEPEnumBaseDataObject)
            Else
                ' Convert.ToInt32 turns True into 1 and False into 0 for the sort order argument.
                eumChildDirect = CType(bdoStart.GetChildrenSorted(sRelationName, sSortindex, Convert.ToInt32(bAscending)), ERGOPLANDOIMPLLib.IEPEnumBaseDataObject)
            End If

            ' A Nothing enumerator gives an empty list; otherwise GetSingleNext is called until it
            ' returns Nothing.
            If Not eumChildDirect Is Nothing Then
                bdoRelation = ToDOProjectRoot(eumChildDirect.GetSingleNext)
                Do While Not bdoRelation Is Nothing
                    ' TOWARDS_RELATION reads relationobject2 and AGAINST_RELATION reads
                    ' relationobject1 as the target.
                    bdoTarget = ToDOProjectRoot(bdoRelation.GetAttribute(sTarget))
                    oRelation = New CE5_Relation(bdoStart, bdoRelation, bdoTarget, sRelationName, eRelationDirection, sSortindex, bAscending)
                    lRelations.Add(oRelation)
                    bdoRelation = ToDOProjectRoot(eumChildDirect.GetSingleNext)
                Loop
            End If
        Else
            Throw New System.ArgumentNullException("bdoStart")
        End If
        Return lRelations
    End Function
    ''' <summary>
    ''' Normalises the suffix to match the direction: ("nodes_reverse", TOWARDS_RELATION) gives
    ''' "nodes", ("nodes", AGAINST_RELATION) gives "nodes_reverse", and a name already in the right
    ''' form is returned unchanged.
    ''' </summary>
    Private Shared Function lGetDirectedName(ByVal sRelationName As String, ByVal eRelationDirection As enumDirection) As String
        Select Case eRelationDirection
            Case enumDirection.TOWARDS_RELATION
                If sRelationName.EndsWith(sReverse) Then
                    ' For "nodes_reverse" (13 characters) minus the 8-character suffix, Remove(5)
                    ' leaves "nodes".
                    sRelationName = sRelationName.Remove(sRelationName.Length - sReverse.Length)
                End If
            Case enumDirection.AGAINST_RELATION
                If Not sRelationName.EndsWith(sReverse) Then
                    sRelationName = sRelationName + sReverse
                End If
            Case Else
                ' Unreachable for the two defined members, but guards against casted integer
                ' values outside the enum.
                Throw New System.ArgumentException("Unknown direction.", "eRelationDirection")
        End Select
        Return sRelationName
    End Function
    ''' <summary>
    ''' Maps direction to the relation attribute that holds the far end; the near end is the object
    ''' whose children were enumerated.
    ''' </summary>
    Private Shared Function lGetTargetRelationobject(ByVal eRelationDirection As enumDirection) As String
        Select Case eRelationDirection
            Case enumDirection.TOWARDS_RELATION
                Return sRelationobject2
            Case enumDirection.AGAINST_RELATION
                Return sRelationobject1
            Case Else
                Throw New System.ArgumentException("Unknown direction.", "eRelationDirection")
        End Select
    End Function

    ''' <summary>
    ''' Shared cast helper for the untyped values returned by the library; Nothing passes through as
    ''' Nothing and an object of another type throws InvalidCastException.
    ''' </summary>
    Public Shared Function ToDOProjectRoot(ByVal oObject As Object) As ERGOPLANDOIMPLLib.DOProjectRoot
        Return CType(oObject, ERGOPLANDOIMPLLib.DOProjectRoot)
    End Function

End Class
