' Models a storage shelf whose numbered levels each hold a row of parts-bin material relations,
' packed along the shelf's inner length. Bins enter through Add, AddNew or AddAtLevel. These pick
' a level by searching from the highest index downwards, place the bin at the end of that level's
' row and align it to the far edge of the inner width. Bins leave through Remove or RemoveAll,
' which repack what is left through Rearrange, and AddandReplace or ShelfLevelReorder swap one bin
' for another in the same slot. The shelf sits on a father material relation that is linked both
' ways, and bins take over its container area or outside corner. SetData must run before any bin
' operation because it creates the levels.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Implementing _CDDataObject lets the shelf answer the generic name, OID, level, Modify and
''' TearDown calls declared in the add-in regions at the end.
''' </summary>
Friend Class CD_Shelf
    Implements _CDDataObject
    Private Const m_rLevel As Single = 8 'The Z-Level for the shelf
    Private mvarsOID As String
    Private mvarsOIDReal As String ' original OID of the Component before OID was reset in plant simulation
    Private m_sSCI_OID As String
    Private mvarsName As String
    Private mvarsNumber As String
    Public lE5SequenceNumber As Integer
    Private m_sTemplateOID As String 'The OID of the template if added with a template

    Private m_oFatherMatRel As CD_MaterialRelation
    Public bRemoveAfterLoad As Boolean
    Public bContainersRemovedDuringLoad As Boolean
    Private m_lNumberOfLevels As Integer 'the number of levels this shelf has
    Private m_bIsStandardShelf As Boolean

    Private m_pOuterGeometry As New C_GeometryL
    Private m_pInnerGeometry As New C_GeometryL
    Private m_dFloorHeight As Double 'the distance bewteen two shelf levels

    ''' <summary>
    ''' Holds one CD_ShelfLevel per level, addressed from 1; InitShelfLevels in SetData fills it, so
    ''' every level lookup depends on SetData having run first.
    ''' </summary>
    Private m_collShelfLevels As New CD_ShelfLevelColl

    ''' <summary>
    ''' sNumber and sShfNumber both read the same field; only sShfNumber can write it.
    ''' </summary>
    Public Function sNumber() As String
        Return mvarsNumber
    End Function
    Friend Property sShfNumber() As String
        Get
            Return mvarsNumber
        End Get
        Set(ByVal Value As String)
            mvarsNumber = Value
        End Set
    End Property

    Public ReadOnly Property lShelfLevelsCount() As Integer
        Get
            lShelfLevelsCount = m_collShelfLevels.Count
        End Get
    End Property
    ''' <summary>
    ''' Despite the name, this returns the total number of bins over all levels rather than a flag:
    ''' levels holding 2, 0 and 3 bins give 5, and 0 means the shelf is empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Integer
        Get
            Dim i As Integer
            Dim lCount As Integer
            For i = 1 To m_collShelfLevels.Count
                lCount = lCount + m_collShelfLevels.Item(i).lGetMatRelCollCount
            Next
            Return lCount

        End Get
    End Property

    Public ReadOnly Property pOuterGeometry() As C_GeometryL
        Get
            pOuterGeometry = m_pOuterGeometry
        End Get
    End Property
    Public ReadOnly Property pInnerGeometry() As C_GeometryL
        Get
            pInnerGeometry = m_pInnerGeometry
        End Get
    End Property

    Public ReadOnly Property lNumberOfLevels() As Integer
        Get
            lNumberOfLevels = m_lNumberOfLevels
        End Get
    End Property
    Public ReadOnly Property bIsStandardShelf() As Boolean
        Get
            bIsStandardShelf = m_bIsStandardShelf
        End Get
    End Property

    Public Property dFloorHeight() As Double
        Get
            dFloorHeight = m_dFloorHeight
        End Get
        Set(ByVal Value As Double)
            m_dFloorHeight = Value
        End Set
    End Property
    Public Property oFatherMatRel() As CD_MaterialRelation
        Get
            oFatherMatRel = m_oFatherMatRel
        End Get
        Set(ByVal Value As CD_MaterialRelation)
            ' Value is dereferenced before it is stored, so it must not be Nothing; the father is
            ' marked as a shelf carrier and pointed back at this shelf so both objects reference
            ' each other.
            Value.bIsShelf = True
            m_oFatherMatRel = Value
            Value.oShelf = Me
        End Set
    End Property

    ''' <summary>
    ''' lLevel is the 1-based level index handed straight to the level collection; the returned
    ''' collection is the level's live one, so adding to it changes the shelf's content.
    ''' </summary>
    Default Public ReadOnly Property collMatRelation(ByVal lLevel As Integer) As CD_MaterialRelationColl
        Get
            collMatRelation = m_collShelfLevels.Item(lLevel).oGetMatRelColl
        End Get
    End Property

    Public Property sTemplateOID() As String
        Get
            sTemplateOID = m_sTemplateOID
        End Get
        Set(ByVal Value As String)
            m_sTemplateOID = Value
        End Set
    End Property

    Public Property sSCI_OID() As String
        Get
            Return m_sSCI_OID
        End Get
        Set(ByVal value As String)
            m_sSCI_OID = value
        End Set
    End Property

    ''' <summary>
    ''' Places a bin at the end of the row on the first level, searching downwards from the highest
    ''' index, that still has room. bCalcOnly only computes the result code and restores the bin.
    ''' bRearrange stores the bin even on a full level and suppresses the view submit.
    ''' bAddEvenDoesNotFit skips the container check in bDoesFit.
    ''' </summary>
    Public Function Add(ByRef oMatRel As CD_MaterialRelation, Optional ByRef bCalcOnly As Boolean = False, Optional ByRef bRearrange As Boolean = False, Optional ByRef bAddEvenDoesNotFit As Boolean = False) As enumShelfReturnValue
        Dim lLevelToInsert As Integer
        Dim lPosvar As Integer
        Dim lPosvar2 As Integer
        Dim bDoIt As Boolean

        Dim oOldShelf As CD_Shelf
        Dim bOldIsInShelf As Boolean
        Dim bOldFixPos As Boolean
        Dim lOldShelfLevel As Integer

        Dim oOldContainerArea As CD_ContainerArea
        Dim oOldOutsideCorner As CD_OutsideCorner


        Dim eHint As enumHint

        Dim bFatherExists As Boolean
        Dim bOwnFatherExists As Boolean

        ' Position is captured before anything changes so that a failed RecalculateToFit can put
        ' the bin back exactly where it was.
        Dim lOldXLoc As Integer = oMatRel.pGeometry.X
        Dim lOldYLoc As Integer = oMatRel.pGeometry.Y
        'Check if this is already in a shelf ----------

        If oMatRel.bIsInShelf And Not bCalcOnly Then
            bFatherExists = IsSomething(oMatRel.oShelf.oFatherMatRel)
            bOwnFatherExists = IsSomething(m_oFatherMatRel)
            If bFatherExists And bOwnFatherExists Then
                If Not oMatRel.oShelf.oFatherMatRel.sOID = Me.oFatherMatRel.sOID Then
                    gDebugStop("")
                End If
            End If
        End If

        ' This check comes first so that a bin without a suitable container is rejected before any
        ' state on the bin is touched.
        If Not bAddEvenDoesNotFit Then
            If Not bDoesFit(oMatRel) Then
                Add = enumShelfReturnValue.SRV_DOESNTFIT
                Exit Function
            End If
        End If


        Add = enumShelfReturnValue.SRV_OK
        ' Walks levels from the highest index down and stops at the first level that is empty or
        ' whose row end leaves room. Example: inner length 1000, last bin on the top level at
        ' X=400 with length 300 gives a row end of 700. A new bin of length 250 fits
        ' (1000-700=300), so the top level is chosen; a bin of length 350 moves the search one
        ' level down.
        lPosvar = 0
        lPosvar2 = m_collShelfLevels.Count
        lLevelToInsert = 1
        While lPosvar2 > 0 AndAlso m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount <> 0
            lPosvar = m_collShelfLevels.Item(lPosvar2).oGetMatRelItem(m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount).pGeometry.X + m_collShelfLevels.Item(lPosvar2).oGetMatRelItem(m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount).GetTotalLength
            If m_pInnerGeometry.Length - lPosvar >= oMatRel.GetTotalLength Then
                Exit While
            End If
            lPosvar2 = lPosvar2 - 1
            lPosvar = 0
        End While

        ' When every level is full the counter reaches 0; level 1 is then taken, and the room
        ' check below reports SRV_FULL for it.
        If lPosvar2 = 0 Then lPosvar2 = 1 'reinitiate lpost if lPosvar2 = 0 because then the first shelflevel is valid
        lLevelToInsert = lPosvar2

        ' The row end is recomputed for the chosen level because the loop resets lPosvar to 0 each
        ' time it steps down.
        lPosvar2 = m_collShelfLevels.Item(lLevelToInsert).lGetMatRelCollCount
        If lPosvar2 <> 0 Then
            lPosvar = m_collShelfLevels.Item(lLevelToInsert).oGetMatRelItem(lPosvar2).pGeometry.X + m_collShelfLevels.Item(lLevelToInsert).oGetMatRelItem(lPosvar2).GetTotalLength
        Else
            lPosvar = 0
        End If
        ' Room means inner length minus row end is at least the bin's total length. Only then is
        ' the bin stored in normal mode; on a full level it is stored only when rearranging
        ' outside calc-only mode.
        If m_pInnerGeometry.Length - lPosvar >= oMatRel.GetTotalLength Then
            If Not bCalcOnly Then
                bDoIt = True
            End If
        Else
            Add = enumShelfReturnValue.SRV_FULL
            If bRearrange And Not bCalcOnly Then
                bDoIt = True
            End If
        End If

        'The relation is stored in the shelf. No refresh necessary

        oOldShelf = oMatRel.oShelf
        ' These values are saved in every mode, so both the calc-only restore and the rollback
        ' after a failed RecalculateToFit can use them.
        bOldIsInShelf = oMatRel.bIsInShelf
        bOldFixPos = oMatRel.bFixPos
        lOldShelfLevel = oMatRel.lShelfLevel
        oOldContainerArea = oMatRel.oContainerArea
        If oFeature.IsAdvMatPlan Then oOldOutsideCorner = oMatRel.oOutsideCorner
        ' In calc-only mode the bin's graphic relation OIDs are cleared even though the other
        ' fields are restored afterwards.
        If bCalcOnly Then
            oMatRel.collGraphicRelationOIDs.RemoveAll()
        End If

        ' The bin is attached to this shelf and its chosen level before RecalculateToFit runs. The
        ' father's container area takes priority; its outside corner is copied only when there is
        ' no container area and advanced material planning is on.
        oMatRel.oShelf = Me
        oMatRel.bIsInShelf = True
        oMatRel.bFixPos = True
        bFatherExists = IsSomething(m_oFatherMatRel)
        If bFatherExists Then
            If Not m_oFatherMatRel.oContainerArea Is Nothing Then
                oMatRel.oContainerArea = m_oFatherMatRel.oContainerArea
            ElseIf Not m_oFatherMatRel.oOutsideCorner Is Nothing And oFeature.IsAdvMatPlan Then
                oMatRel.oOutsideCorner = m_oFatherMatRel.oOutsideCorner
            End If
        End If
        oMatRel.lShelfLevel = lLevelToInsert
        If Not oMatRel.RecalculateToFit() Then
            Add = enumShelfReturnValue.SRV_DOESNTFIT

            ' X and Y come from the values read on entry; the other fields come from the locals
            ' saved before the bin was assigned to this shelf.
            oMatRel.oShelf = oOldShelf
            oMatRel.oContainerArea = oOldContainerArea
            If oFeature.IsAdvMatPlan Then oMatRel.oOutsideCorner = oOldOutsideCorner
            oMatRel.bIsInShelf = bOldIsInShelf
            oMatRel.bFixPos = bOldFixPos
            oMatRel.lShelfLevel = lOldShelfLevel
            oMatRel.pGeometry.X = lOldXLoc
            oMatRel.pGeometry.Y = lOldYLoc
            Exit Function
        End If

        ' Only a stored bin gets a new position: X is the row end found above and Y pushes the bin
        ' against the far side. Example: inner width 600 and bin width 400 give Y=200.
        If bDoIt Then
            oMatRel.pGeometry.X = lPosvar
            oMatRel.pGeometry.Y = m_pInnerGeometry.Width - oMatRel.GetTotalWidth()

            m_collShelfLevels.Item(oMatRel.lShelfLevel).AddMatRel(oMatRel)
            ' Rearrange calls Add repeatedly with bRearrange set, so the per-bin submit to the
            ' view controller with the delete hint is made only for direct adds.
            If Not bRearrange Then
                eHint = enumHint.H_DELETE
                oCViewController.Submit(oMatRel, enumHint.H_DELETE)
            End If
        End If

        ' X and Y need no restore here because bDoIt is never set in calc-only mode, so this
        ' method has not moved the bin.
        If bCalcOnly Then
            oMatRel.oShelf = oOldShelf
            oMatRel.oContainerArea = oOldContainerArea
            If oFeature.IsAdvMatPlan Then oMatRel.oOutsideCorner = oOldOutsideCorner
            oMatRel.bIsInShelf = bOldIsInShelf
            oMatRel.bFixPos = bOldFixPos
            oMatRel.lShelfLevel = lOldShelfLevel
        End If

    End Function

    ''' <summary>
    ''' Returns SRV_ERROR when lShelfLevel is not a level of this shelf. It returns SRV_DOESNTFIT
    ''' when the bin is longer than the level's remaining length, and otherwise whatever AddNew
    ''' reports for that level.
    ''' </summary>
    Public Function AddAtLevel(ByRef oMAtRel As CD_MaterialRelation, ByVal lShelfLevel As Integer, Optional ByRef bCalcOnly As Boolean = False) As enumShelfReturnValue
        Dim lLenght As Integer
        Dim lOldShelfLevel As Integer = oMAtRel.lShelfLevel
        AddAtLevel = enumShelfReturnValue.SRV_ERROR
        If m_collShelfLevels.IsItem(lShelfLevel) Then
            ' Remaining length counts only bins visible in the container area. Example: inner
            ' length 1000 with visible bins of 400 and 350 leaves 250, so a bin of length 250 is
            ' accepted and one of 260 is not.
            lLenght = dFilledLenghtforlevels(lShelfLevel)
            If oMAtRel.GetTotalLength <= lLenght Then
                ' Outside calc-only mode, AddNew stores the bin on oMAtRel.lShelfLevel, set to the
                ' level asked for; calc-only gives the bin its own level back.
                oMAtRel.lShelfLevel = lShelfLevel
                AddAtLevel = AddNew(oMAtRel, bCalcOnly, False, False)
                If bCalcOnly Then oMAtRel.lShelfLevel = lOldShelfLevel

            Else
                Return enumShelfReturnValue.SRV_DOESNTFIT
            End If
        End If
    End Function
    ''' <summary>
    ''' Works like Add with three differences. A level already set on the bin (greater than 0) is
    ''' used instead of the searched one. There is no RecalculateToFit step and no rollback. A full
    ''' level with bRearrange stores the bin even in calc-only mode.
    ''' </summary>
    Public Function AddNew(ByRef oMatRel As CD_MaterialRelation, Optional ByRef bCalcOnly As Boolean = False, Optional ByRef bRearrange As Boolean = False, Optional ByRef bAddEvenDoesNotFit As Boolean = False) As enumShelfReturnValue
        Dim lLevelToInsert As Integer
        Dim lPosvar As Integer
        Dim lPosvar2 As Integer
        Dim bDoIt As Boolean

        Dim oOldShelf As CD_Shelf
        Dim bOldIsInShelf As Boolean
        Dim bOldFixPos As Boolean
        Dim lOldShelfLevel As Integer

        Dim oOldContainerArea As CD_ContainerArea
        Dim oOldOutsideCorner As CD_OutsideCorner


        Dim eHint As enumHint

        Dim bFatherExists As Boolean
        Dim bOwnFatherExists As Boolean
        Dim lOldXLoc As Integer = oMatRel.pGeometry.X
        Dim lOldYLoc As Integer = oMatRel.pGeometry.Y
        'Check if this is already in a shelf ----------

        If oMatRel.bIsInShelf And Not bCalcOnly Then
            bFatherExists = IsSomething(oMatRel.oShelf.oFatherMatRel)
            bOwnFatherExists = IsSomething(m_oFatherMatRel)
            If bFatherExists And bOwnFatherExists Then
                If Not oMatRel.oShelf.oFatherMatRel.sOID = Me.oFatherMatRel.sOID Then
                    gDebugStop("")
                End If
            End If
        End If

        If Not bAddEvenDoesNotFit Then
            If Not bDoesFit(oMatRel) Then
                AddNew = enumShelfReturnValue.SRV_DOESNTFIT
                Exit Function
            End If
        End If

        AddNew = enumShelfReturnValue.SRV_OK
        lPosvar = 0
        lPosvar2 = m_collShelfLevels.Count
        lLevelToInsert = 1
        While lPosvar2 > 0 AndAlso m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount <> 0
            lPosvar = m_collShelfLevels.Item(lPosvar2).oGetMatRelItem(m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount).pGeometry.X + m_collShelfLevels.Item(lPosvar2).oGetMatRelItem(m_collShelfLevels.Item(lPosvar2).lGetMatRelCollCount).GetTotalLength
            If m_pInnerGeometry.Length - lPosvar >= oMatRel.GetTotalLength Then
                Exit While
            End If
            lPosvar2 = lPosvar2 - 1
            lPosvar = 0
        End While

        If lPosvar2 = 0 Then lPosvar2 = 1 'reinitiate lpost if lPosvar2 = 0 because then the first shelflevel is valid
        lLevelToInsert = lPosvar2
        ' A level the caller set on the bin is kept; the level found above is used only without one.
        If oMatRel.lShelfLevel > 0 Then lLevelToInsert = oMatRel.lShelfLevel

        lPosvar2 = m_collShelfLevels.Item(lLevelToInsert).lGetMatRelCollCount
        ' As in Add, the end of the row on the chosen level is computed again before the room check.
        lPosvar = 0
        If lPosvar2 <> 0 Then lPosvar = m_collShelfLevels.Item(lLevelToInsert).oGetMatRelItem(lPosvar2).pGeometry.X + m_collShelfLevels.Item(lLevelToInsert).oGetMatRelItem(lPosvar2).GetTotalLength
        ' The room test is the same as in Add: inner length minus the chosen level's row end must
        ' cover the bin's total length.
        If m_pInnerGeometry.Length - lPosvar >= oMatRel.GetTotalLength Then
            If Not bCalcOnly Then
                bDoIt = True
            End If
        Else
            AddNew = enumShelfReturnValue.SRV_FULL
            ' Unlike Add, this branch does not check bCalcOnly, so a rearranging calc-only call
            ' can still store the bin.
            If bRearrange Then
                bDoIt = True
            End If
        End If

        'The relation is stored in the shelf. No refresh necessary

        If bCalcOnly Then
            ' State is saved here only in calc-only mode, the only mode that restores it below.
            oOldShelf = oMatRel.oShelf
            bOldIsInShelf = oMatRel.bIsInShelf
            bOldFixPos = oMatRel.bFixPos
            lOldShelfLevel = oMatRel.lShelfLevel
            oOldContainerArea = oMatRel.oContainerArea
            If oFeature.IsAdvMatPlan Then oOldOutsideCorner = oMatRel.oOutsideCorner
            oMatRel.collGraphicRelationOIDs.RemoveAll()
        End If

        oMatRel.oShelf = Me
        oMatRel.bIsInShelf = True
        oMatRel.bFixPos = True
        bFatherExists = IsSomething(m_oFatherMatRel)
        If bFatherExists Then
            If Not m_oFatherMatRel.oContainerArea Is Nothing Then
                oMatRel.oContainerArea = m_oFatherMatRel.oContainerArea
            ElseIf Not m_oFatherMatRel.oOutsideCorner Is Nothing And oFeature.IsAdvMatPlan Then
                oMatRel.oOutsideCorner = m_oFatherMatRel.oOutsideCorner
            End If
        End If

        If bDoIt Then
            oMatRel.pGeometry.X = lPosvar
            oMatRel.pGeometry.Y = m_pInnerGeometry.Width - oMatRel.GetTotalWidth()

            ' The bin is stored on lLevelToInsert: its own level, or the one found above.
            oMatRel.lShelfLevel = lLevelToInsert
            ' Bins are appended to the level's live collection through collMatRelation, so the row
            ' order stays the order of insertion.
            If oMatRel.lShelfLevel > 0 Then collMatRelation(oMatRel.lShelfLevel).AddReferenceAtEnd(oMatRel, 1)

            If Not bRearrange Then
                eHint = enumHint.H_DELETE
                oCViewController.Submit(oMatRel, enumHint.H_DELETE)
            End If
        End If

        If bCalcOnly Then
            oMatRel.oShelf = oOldShelf
            oMatRel.oContainerArea = oOldContainerArea
            If oFeature.IsAdvMatPlan Then oMatRel.oOutsideCorner = oOldOutsideCorner
            oMatRel.bIsInShelf = bOldIsInShelf
            oMatRel.bFixPos = bOldFixPos
            oMatRel.lShelfLevel = lOldShelfLevel
        End If
    End Function
    ''' <summary>
    ''' Swaps oMatRelToReplace for oMatRelToAdd in the same slot. The order matters: the old bin
    ''' leaves its container area first, the new bin copies its level, fixed flag and X/Y, and then
    ''' the old bin's index on the level is taken so that the new bin can be inserted at that index.
    ''' oMatRelToReplace must have a container area and this shelf needs a father.
    ''' </summary>
    Public Function AddandReplace(ByRef oMatRelToAdd As CD_MaterialRelation, ByRef oMatRelToReplace As CD_MaterialRelation)
        Dim oReplacedContainerArea As CD_ContainerArea
        Dim lShelfLevelPosition As Integer
        oReplacedContainerArea = oMatRelToReplace.oContainerArea
        oReplacedContainerArea.RemoveContainer(oMatRelToReplace.sOID, False, True)
        oMatRelToAdd.lShelfLevel = oMatRelToReplace.lShelfLevel  'setting of variables needed for adding material relation at same position
        oMatRelToAdd.bIsInShelf = True
        oMatRelToAdd.bFixPos = oMatRelToReplace.bFixPos
        oMatRelToAdd.pGeometry.X = oMatRelToReplace.pGeometry.X
        oMatRelToAdd.pGeometry.Y = oMatRelToReplace.pGeometry.Y
        oMatRelToAdd.oShelf = Me

        ' RemoveMatRelIndex both removes the old bin and returns the index it held, which the
        ' insert below reuses.
        lShelfLevelPosition = m_collShelfLevels.Item(oMatRelToReplace.lShelfLevel).RemoveMatRelIndex(oMatRelToReplace)

        oMatRelToReplace.bIsInShelf = False
        oMatRelToReplace.oShelf = Nothing
        ' A detached bin is put on level 1, the same reset Remove applies.
        oMatRelToReplace.lShelfLevel = 1


        Me.m_collShelfLevels.Item(oMatRelToAdd.lShelfLevel).AddMatRelByIndex(oMatRelToAdd, lShelfLevelPosition)
        ' The new bin takes the father's container area and loses its graphic relation OIDs.
        oMatRelToAdd.oContainerArea = Me.oFatherMatRel.oContainerArea
        oMatRelToAdd.collGraphicRelationOIDs.RemoveAll()


    End Function

    ''' <summary>
    ''' Returns False as soon as any bin on any level is longer than the inner length or wider than
    ''' the inner width, and True for an empty shelf.
    ''' </summary>
    Public Function CheckMaterialMeasures() As Boolean
        Dim oMatRel As CD_MaterialRelation
        For Each oShelfLevel As CD_ShelfLevel In m_collShelfLevels

            For Each oMatRel In oShelfLevel.oGetMatRelColl
                If oMatRel.GetTotalLength() > m_pInnerGeometry.Length Or oMatRel.GetTotalWidth() > m_pInnerGeometry.Width Then
                    Return False
                End If
            Next
        Next
        Return True

    End Function
    ''' <summary>
    ''' Takes the bin off its level and detaches it. The bin takes the father's side, X is reset to
    ''' 0 only for a fixed bin, and Z goes to 0. m_oFatherMatRel must be set because its side is
    ''' read.
    ''' </summary>
    Public Sub Remove(ByRef oMatRel As CD_MaterialRelation)
        m_collShelfLevels.Item(oMatRel.lShelfLevel).RemoveMatRel(oMatRel)
        oMatRel.bIsInShelf = False
        oMatRel.oShelf = Nothing
        oMatRel.lShelfLevel = 1
        oMatRel.eSide = m_oFatherMatRel.eSide
        If oMatRel.bFixPos Then oMatRel.pGeometry.X = 0
        If oMatRel.eSide = enumSide.S_LEFT Then
            ' On the left side the bin is aligned to the far edge of the project's default
            ' material-area width, mirroring the Y rule used inside the shelf; on any other side
            ' it sits at 0.
            oMatRel.pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - oMatRel.GetTotalWidth()
        Else
            oMatRel.pGeometry.Y = 0
        End If
        oMatRel.pGeometry.Z = 0
        ' The remaining bins are repacked only if all of them fit the inner measures; otherwise
        ' they keep their positions.
        If CheckMaterialMeasures() Then
            Me.Rearrange()
        End If
        oMatRel.RecalculateToFit()
    End Sub

    ''' <summary>
    ''' Empties the levels from the highest index down through Remove, always taking the last bin of
    ''' a level. With bResetToFloating each removed bin also loses its fixed position and side.
    ''' </summary>
    Public Sub RemoveAll(Optional ByRef bResetToFloating As Boolean = False)
        Dim i As Integer
        Dim j As Integer
        Dim oMatRel As CD_MaterialRelation
        For j = m_lNumberOfLevels To 1 Step -1
            ' The count is re-read on every pass because Remove and the Rearrange it may trigger
            ' change the level collections.
            Do While collMatRelation(j).Count > 0
                i = collMatRelation(j).Count
                oMatRel = collMatRelation(j).Item(i)
                Remove(oMatRel)
                If bResetToFloating Then
                    oMatRel.bFixPos = False
                    oMatRel.bFixSide = False
                End If
            Loop
        Next


    End Sub

    ''' <summary>
    ''' Repacks every bin. All levels are gathered from the highest index down and emptied, and then
    ''' the gathered list is re-added from its end. Each bin gets a calc-only trial first: an OK
    ''' result leads to a normal add, and any other result leads to an add that skips the container
    ''' check. Because bRearrange is set, a bin is stored even on a full level, so bins are dropped
    ''' only when RecalculateToFit fails.
    ''' </summary>
    Public Sub Rearrange()
        Dim oMatRelColl As New CD_MaterialRelationColl
        Dim oMatRel As CD_MaterialRelation
        Dim i As Integer
        Dim eReturn As enumShelfReturnValue

        For j As Integer = m_collShelfLevels.Count To 1 Step -1
            Dim lTotLenght As Integer = m_collShelfLevels.Item(j).lGetMatRelCollCount
            For i = 1 To lTotLenght
                oMatRel = m_collShelfLevels.Item(j).oGetMatRelItem(i)
                oMatRelColl.AddReference(oMatRel, False, False)
            Next
            m_collShelfLevels.Item(j).RemoveAll()
        Next
        For i = oMatRelColl.Count To 1 Step -1

            oMatRel = oMatRelColl.Item(i)
            eReturn = Me.Add(oMatRel, True, True, False)
            If eReturn = enumShelfReturnValue.SRV_OK Then
                eReturn = Me.Add(oMatRel, False, True, False)
            Else
                eReturn = Me.Add(oMatRel, False, True, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A bin without a container never fits; otherwise the container decides from this shelf's
    ''' level count.
    ''' </summary>
    Public Function bDoesFit(ByRef oMatRel As CD_MaterialRelation) As Boolean
        If oMatRel.HasContainer Then
            bDoesFit = oMatRel.oMaterial.oContainer.CanBePutIntoShelf(m_lNumberOfLevels)
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' vntIndexKey is a position within one level, not across the shelf: the first level, counted
    ''' from 1, where that position exists returns its bin. Example: levels with 1 and 4 bins and
    ''' key 3 return the third bin of level 2. Returns Nothing when no level has that position.
    ''' </summary>
    Public Function Item(ByRef vntIndexKey As Integer) As CD_MaterialRelation
        Dim lPosvar As Integer
        For lPosvar = 1 To m_collShelfLevels.Count
            If m_collShelfLevels.Item(lPosvar).IsMatRelItem(vntIndexKey) Then
                Item = m_collShelfLevels.Item(lPosvar).oGetMatRelItem(vntIndexKey)
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds a new shelf with the same data and oMatRel as father, then re-links bins. Each bin of
    ''' this shelf is looked up by OID in the material relations of the line reached from oMatRel's
    ''' container area, or from its outside corner in advanced planning mode. Found bins are
    ''' attached to the clone on the same level, and each level's floor height, overhang and angle
    ''' are copied.
    ''' </summary>
    Friend Function Clone(ByRef oMatRel As CD_MaterialRelation) As CD_Shelf
        Clone = New CD_Shelf

        Clone.SetData(mvarsOIDReal, mvarsOID, mvarsName, mvarsNumber, lNumberOfLevels, bIsStandardShelf, m_pOuterGeometry.Length, m_pOuterGeometry.Width, m_pOuterGeometry.Heigth, m_pInnerGeometry.Length, m_pInnerGeometry.Width, m_pInnerGeometry.Heigth, m_dFloorHeight, m_sTemplateOID, m_sSCI_OID)

        ' Setting the father through the property marks oMatRel as a shelf carrier and links it
        ' back to the clone.
        Clone.oFatherMatRel = oMatRel
        For i As Integer = 1 To m_collShelfLevels.Count
            Dim _omatrel As CD_MaterialRelation
            For Each _omatrel In m_collShelfLevels(i).oGetMatRelColl()
                Dim _omatrelFromLine As CD_MaterialRelation
                If oFeature.IsAdvMatPlan Then
                    If Not oMatRel.oContainerArea Is Nothing Then
                        _omatrelFromLine = oMatRel.oContainerArea.oStation.oLine.oCDataInLine.colMaterialRelations.Item(_omatrel.sOID)
                    ElseIf Not oMatRel.oOutsideCorner Is Nothing Then
                        _omatrelFromLine = oMatRel.oOutsideCorner.oContainerArea.oStation.oLine.oCDataInLine.colMaterialRelations.Item(_omatrel.sOID)
                    End If
                Else
                    If IsSomething(oMatRel.oContainerArea) Then
                        _omatrelFromLine = oMatRel.oContainerArea.oStation.oLine.oCDataInLine.colMaterialRelations.Item(_omatrel.sOID)
                    End If
                End If
                ' Bins whose OID is not found in the line data are not carried over to the clone.
                If IsSomething(_omatrelFromLine) Then
                    _omatrelFromLine.bIsInShelf = True
                    _omatrelFromLine.oShelf = Clone
                    _omatrelFromLine.lShelfLevel = _omatrel.lShelfLevel
                    Clone.collMatRelation(i).AddReference(_omatrelFromLine, False, True)

                End If
            Next

            Clone.GetShelfLevelByIndex(i).SetData(m_collShelfLevels(i).dFloorHeight, m_collShelfLevels(i).dOverhang, m_collShelfLevels(i).dLevelAngle)
            If oFeature.IsAdvMatPlan Then Clone.oFatherMatRel.bContainerIsVisibleInOC = oMatRel.bContainerIsVisibleInOC
            If oFeature.IsAdvMatPlan Then Clone.oFatherMatRel.bContainerIsVisible = oMatRel.bContainerIsVisible
        Next

    End Function


    ''' <summary>
    ''' Sets identity, level count and outer and inner dimensions, and then creates the levels.
    ''' Calling it again re-runs InitShelfLevels with the new count.
    ''' </summary>
    Friend Sub SetData(ByVal sOIDReal As String _
                            , ByVal sOID As String _
                            , ByVal sName As String _
                            , ByVal sNumber As String _
                            , ByVal lLevels As Integer _
                            , ByVal bIsStandard As Boolean _
                            , ByVal dLength As Double _
                            , ByVal dWidth As Double _
                            , ByVal dHeight As Double _
                            , ByVal dInnerLength As Double _
                            , ByVal dInnerWidth As Double _
                            , ByVal dInnerHeight As Double _
                            , ByVal dFloorHeight As Double _
                            , Optional ByVal sTemplateOID As String = "" _
                            , Optional ByRef sciOID As String = "")



        ' Empty OIDs only trigger gDebugStop; the values are stored anyway.
        If Len(sOID) = 0 Or Len(sOIDReal) = 0 Then gDebugStop("")

        mvarsOIDReal = sOIDReal
        mvarsOID = sOID
        mvarsName = sName

        mvarsNumber = sNumber
        m_lNumberOfLevels = lLevels
        m_bIsStandardShelf = bIsStandard
        m_sTemplateOID = sTemplateOID

        m_pOuterGeometry.Length = dLength
        m_pOuterGeometry.Width = dWidth
        m_pOuterGeometry.Heigth = dHeight

        m_pInnerGeometry.Length = dInnerLength
        m_pInnerGeometry.Width = dInnerWidth
        m_pInnerGeometry.Heigth = dInnerHeight


        m_dFloorHeight = dFloorHeight
        m_sSCI_OID = sciOID
        ' lNumberOfLevels already returns the value stored just above, so the levels are built for
        ' lLevels.
        m_collShelfLevels.InitShelfLevels(lNumberOfLevels, Me)

    End Sub

    ''' <summary>
    ''' Works on oShelf, not necessarily Me. Each bin on a level whose remaining length is negative
    ''' is reported once per bin, and the user is asked whether to move it out. The global flags
    ''' bCCBDoNotShowIncShelfMsg and bShelfInconsistencyCheck carry the answer across bins and
    ''' calls. A moved bin goes back to its container area, or to an outside corner in advanced
    ''' planning mode, and positions are recalculated.
    ''' </summary>
    Public Sub CheckforOverFilledShelvesonLoad(ByRef oShelf As CD_Shelf)
        Dim oMatRel As CD_MaterialRelation
        Dim oAction As New CD_Action
        Dim lLevels As Integer
        Dim sContainerName As String
        Dim retValue As MsgBoxResult
        Dim sMsgString As String
        Dim oBinContainerArea As CD_ContainerArea
        Dim oTLoc2 As CD_Shelf
        Dim sLevel As String
        For lLevels = 1 To oShelf.lNumberOfLevels
            For Each oMatRel In oShelf.collMatRelation(lLevels)
                If oShelf.dFilledLenghtforlevels(oMatRel.lShelfLevel) < 0 Then

                    ' The station name for the message comes from the bin's container area, else
                    ' its outside corner's area, else the area of its shelf's father.
                    If IsSomething(oMatRel.oContainerArea) Then
                        oBinContainerArea = oMatRel.oContainerArea
                    ElseIf IsSomething(oMatRel.oOutsideCorner) Then
                        oBinContainerArea = oMatRel.oOutsideCorner.oContainerArea
                    ElseIf oMatRel.bIsInShelf Then
                        If IsSomething(oMatRel.oShelf.oFatherMatRel.oContainerArea) Then
                            oBinContainerArea = oMatRel.oShelf.oFatherMatRel.oContainerArea
                        Else
                            oBinContainerArea = oMatRel.oShelf.oFatherMatRel.oOutsideCorner.oContainerArea
                        End If
                    End If

                    If IsSomething(oMatRel.oMaterial.oContainer) Then
                        sContainerName = oMatRel.oMaterial.oContainer.sName
                    Else
                        sContainerName = oMatRel.oMaterial.sName
                    End If

                    If Not bCCBDoNotShowIncShelfMsg Then
                        sMsgString = gFPrint(TT("The Partsbin '%1' does not fit into the Shelf '%2' in Station '%3'."), sContainerName, oMatRel.oShelf.sName, oBinContainerArea.oStation.sName) & vbCrLf
                        sMsgString = sMsgString & vbCrLf & TT("Should the parts bin be removed from the shelf and placed into a new shelf?")
                        retValue = dlgMsgBox.ShowDialog_Renamed(sMsgString, TT("Shelf Data Inconsistency"), enumMsgBoxIcon.MBI_QUESTION, TT("Do not show this message anymore"), TT("Yes"), TT("No"), "", "", "")
                        ' Ticking the checkbox hides the dialog for later bins, which then reuse
                        ' the current bShelfInconsistencyCheck value; otherwise Cancel turns the
                        ' move off and Ok turns it on.
                        If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
                            bCCBDoNotShowIncShelfMsg = True
                            If retValue = 34 Then
                                bShelfInconsistencyCheck = False
                            End If
                        ElseIf retValue = MsgBoxResult.Cancel Then
                            bShelfInconsistencyCheck = False
                        ElseIf retValue = MsgBoxResult.Ok Then
                            bShelfInconsistencyCheck = True
                        End If
                    End If
                    If bShelfInconsistencyCheck Then
                        sLevel = oMatRel.lShelfLevel
                        ' The level is kept as text before the remove action and written back
                        ' after it, so the re-add below still knows the level the bin sat on.
                        oAction.oObject = oMatRel
                        If oFeature.IsAdvMatPlan Then
                            oAction.eAction = enumAction.A_CONTAINER_REMOVE_FROM_SHELF_NEW
                        Else
                            oAction.eAction = enumAction.A_CONTAINER_REMOVE_FROM_SHELF
                        End If
                        oCViewController.Modify(oAction)
                        oMatRel.lShelfLevel = CInt(sLevel)
                        If IsNothing(oTLoc2) Then
                            If oFeature.IsAdvMatPlan Then
                                If IsSomething(oMatRel.oOutsideCorner) Then
                                    oMatRel.oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                Else
                                    oMatRel.oShelf.oFatherMatRel.oContainerArea.oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                End If
                            Else
                                If IsSomething(oMatRel.oContainerArea) Then
                                    oMatRel.oContainerArea.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                End If
                            End If
                        Else
                            If IsSomething(oTLoc2) Then
                                If IsSomething(oMatRel.oContainerArea) Then
                                    If oTLoc2.oFatherMatRel.oContainerArea.sOID <> oMatRel.oContainerArea.sOID Then
                                        If oFeature.IsAdvMatPlan Then
                                            oMatRel.oContainerArea.oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                        Else
                                            oMatRel.oContainerArea.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                        End If
                                    End If
                                Else
                                    If IsSomething(oMatRel.oOutsideCorner) Then
                                        If oTLoc2.oFatherMatRel.oOutsideCorner.oContainerArea.sOID <> oMatRel.oOutsideCorner.oContainerArea.sOID Then
                                            If oFeature.IsAdvMatPlan Then
                                                oMatRel.oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                            Else
                                                oMatRel.oContainerArea.AddMatRel(oMatRel, False, False, True, False, False, True, False)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' After a move, container positions in the bin's area are recalculated and
                        ' the view is updated for each moved bin.
                        If IsSomething(oMatRel.oContainerArea) Then
                            oMatRel.oContainerArea.CalcContainerPositions(False, Nothing)
                        End If
                        oCViewController.Update(True)
                    End If
                End If
            Next
        Next
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fill ratio over all levels, counting visible bins only. Example: 2 levels of inner length
    ''' 1000 holding visible bins of 500 and 300 give 800 / 2000 = 0.4, which the tooltip shows as
    ''' 40 %.
    ''' </summary>
    Public Function dFilled() As Double
        dFilled = 0
        For j As Integer = 1 To m_collShelfLevels.Count
            For Each oMatRel As CD_MaterialRelation In m_collShelfLevels.Item(j).oGetMatRelColl()
                If oMatRel.bIsVisibleInContainerArea Then dFilled = dFilled + oMatRel.GetTotalLength
            Next
        Next
        dFilled = dFilled / (pInnerGeometry.Length * lNumberOfLevels)
        Return dFilled
    End Function
    ''' <summary>
    ''' Remaining length on one level, returned as text; with Option Strict Off the string is
    ''' converted to a number for each addition and by callers that compare it. A negative value
    ''' means overfilled: inner length 1000 with visible bins of 600 and 500 gives -100.
    ''' </summary>
    Public Function dFilledLenghtforlevels(ByVal lLevels As Integer) As String
        Dim sDepth As String
        Dim lTotLenght As Integer = lLevels
        sDepth = 0
        For Each oMatRel As CD_MaterialRelation In m_collShelfLevels.Item(lTotLenght).oGetMatRelColl()
            If oMatRel.bIsVisibleInContainerArea Then sDepth = sDepth + oMatRel.GetTotalLength
        Next
        sDepth = pInnerGeometry.Length - sDepth
        Return sDepth
    End Function
    ''' <summary>
    ''' Same as the length variant but sums bin widths against the inner width.
    ''' </summary>
    Public Function dFilledDepthforlevels(ByVal lLevels As Integer) As String
        Dim sDepth As String
        Dim lTotLenght As Integer = lLevels
        sDepth = 0
        For Each oMatRel As CD_MaterialRelation In m_collShelfLevels.Item(lTotLenght).oGetMatRelColl()
            If oMatRel.bIsVisibleInContainerArea Then sDepth = sDepth + oMatRel.GetTotalWidth
        Next
        sDepth = pInnerGeometry.Width - sDepth
        Return sDepth
    End Function

    ''' <summary>
    ''' Text is built as name, fill percentage, the comma-separated material names of all levels and
    ''' then a note on overfilled levels. Example: levels 2 and 3 with negative remaining length
    ''' give "The Shelf Levels '2, 3' are Overfilled."; one such level uses the singular text.
    ''' </summary>
    Public Function sToolTip() As String
        Dim i As Integer
        Dim lLevelOverfilled As Integer
        Dim sTmp1 As String
        Dim sTmp2 As String
        Dim sLenght As String = 0
        Dim oMatRel As CD_MaterialRelation

        sTmp1 = TT("Shelf") & " " & mvarsName
        sTmp1 = sTmp1 & ", " & gFPrint(TT("%1 % filled"), CInt(dFilled * 100))
        sTmp1 = sTmp1 & ". " & TT("Content") & ": "
        For j As Integer = 1 To m_collShelfLevels.Count
            For Each oMatRel In m_collShelfLevels.Item(j).oGetMatRelColl()
                If IsSomething(oMatRel.oMaterial) Then
                    sTmp1 = sTmp1 & oMatRel.oMaterial.sName & ", "
                End If
            Next
        Next
        If Right(sTmp1, 2) = ", " Then sTmp1 = Left(sTmp1, Len(sTmp1) - 2)


        For i = 1 To m_collShelfLevels.Count
            sLenght = dFilledLenghtforlevels(i)
            If sLenght < 0 Then
                lLevelOverfilled = lLevelOverfilled + 1
                If sTmp2 = vbNullString Then
                    sTmp2 = sTmp2 & i
                Else
                    sTmp2 = sTmp2 + ", " & i
                End If
            End If
        Next
        If Right(sTmp2, 2) = ", " Then sTmp2 = Left(sTmp2, Len(sTmp2) - 2)
        If lLevelOverfilled = 1 Then
            sTmp1 = sTmp1 & vbCrLf & gFPrint(TT("The Shelf Level '%1' is Overfilled."), sTmp2)
        ElseIf lLevelOverfilled > 1 Then
            sTmp1 = sTmp1 & vbCrLf & gFPrint(TT("The Shelf Levels '%1' are Overfilled."), sTmp2)
        End If
        sToolTip = sTmp1
    End Function
    ''' <summary>
    ''' Returns Nothing for any index outside 1 to the level count instead of failing.
    ''' </summary>
    Public Function GetShelfLevelByIndex(ByRef lLevel As Integer) As CD_ShelfLevel
        If lLevel > 0 And lLevel <= m_collShelfLevels.Count Then
            Return m_collShelfLevels(lLevel)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Caches the largest level overhang once it has found a positive one; later calls return the
    ''' cached value and do not re-read the levels.
    ''' </summary>
    Dim m_dMaxOverhang As Double
    Public Function GetMaxOverhang() As Double
        Dim oShelfLevel As CD_ShelfLevel
        If m_dMaxOverhang > 0 Then
            GetMaxOverhang = m_dMaxOverhang
        Else
            ' The loop compares against the function's own return value, which starts at 0, so
            ' only positive overhangs are ever recorded.
            For Each oShelfLevel In m_collShelfLevels
                If oShelfLevel.dOverhang > GetMaxOverhang Then
                    GetMaxOverhang = oShelfLevel.dOverhang
                    m_dMaxOverhang = GetMaxOverhang
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' Reports a change for a shelf with a temporary OID, when no backup exists, or when the backup
    ''' has no shelf with this OID. Otherwise it compares the father's side, station sequence
    ''' number, X, Y and fixed position and side flags with the backup.
    ''' </summary>
    Public Function DataHasChanged() As Boolean
        Dim oBackupData As CD_Data
        Dim oBackupMatRel As CD_MaterialRelation
        If oCDataMan.IsTempID(mvarsOIDReal) Then Return True
        oBackupData = oCDataMan.GetDataBackup
        If IsNothing(oBackupData) Then Return True
        If oBackupData.collShelves.IsItem(mvarsOID) Then
            oBackupMatRel = oBackupData.collShelves.Item(mvarsOID).oFatherMatRel
            If oBackupMatRel.eSide <> Me.oFatherMatRel.eSide Or oBackupMatRel.lStationSequenceNumber <> Me.oFatherMatRel.lStationSequenceNumber Or oBackupMatRel.pGeometry.X <> Me.oFatherMatRel.pGeometry.X Or oBackupMatRel.pGeometry.Y <> Me.oFatherMatRel.pGeometry.Y Or oBackupMatRel.bFixPos <> Me.oFatherMatRel.bFixPos Or oBackupMatRel.bFixSide <> Me.oFatherMatRel.bFixSide Then
                Return True
            End If
        Else
            Return True
        End If
        DataHasChanged = False
    End Function

    ''' <summary>
    ''' Like DataHasChanged but checks only side and the real X, Y and Z of the father, treating
    ''' differences of up to 0.00001 as equal.
    ''' </summary>
    Public Function LayoutHasChanged() As Boolean
        If oCDataMan.IsTempID(mvarsOIDReal) Then Return True
        Dim oBackupData As CD_Data = oCDataMan.GetDataBackup
        If IsNothing(oBackupData) Then Return True
        LayoutHasChanged = False
        If oBackupData.collShelves.IsItem(mvarsOID) Then
            Dim oBackupMatRel As CD_MaterialRelation = oBackupData.collShelves.Item(mvarsOID).oFatherMatRel
            If oBackupMatRel.eSide <> Me.oFatherMatRel.eSide Then Return True
            If Math.Abs(oBackupMatRel.pGeometry.RealX - Me.oFatherMatRel.pGeometry.RealX) > 0.00001 Or _
                Math.Abs(oBackupMatRel.pGeometry.RealY - Me.oFatherMatRel.pGeometry.RealY) > 0.00001 Or _
                Math.Abs(oBackupMatRel.pGeometry.RealZ - Me.oFatherMatRel.pGeometry.RealZ) > 0.00001 Then Return True
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds one position text per bin, numbered per level from 1, without writing it anywhere.
    ''' </summary>
    Public Sub DEBUGPrintMatRelPositions()
        Dim i As Integer
        Dim lLevel As Integer = 1
        For Each oShelfLevel As CD_ShelfLevel In m_collShelfLevels
            i = 1
            For Each oMatRel As CD_MaterialRelation In oShelfLevel.oGetMatRelColl
                Dim sDebug As String = "ShelfLevel: " & lLevel & vbTab & String.Format("xPos[{0}]: {1}", i, oMatRel.pGeometry.X)
                i += 1
            Next
            lLevel += 1
        Next
    End Sub

    ''' <summary>
    ''' Returns False when any bin on a level starts before the previous bin's X plus total length,
    ''' that is when rows overlap; an empty shelf passes.
    ''' </summary>
    Public Function DEBUGTestMatRelPostions()
        For Each oShelfLevel As CD_ShelfLevel In m_collShelfLevels
            Dim i As Integer = 1
            For Each oMatRel As CD_MaterialRelation In oShelfLevel.oGetMatRelColl
                If (i > 1) Then
                    'still to check until last matrel in shelflevel
                    If (oMatRel.pGeometry.X < oShelfLevel.oGetMatRelItem(i - 1).pGeometry.X + oShelfLevel.oGetMatRelItem(i - 1).GetTotalLength) Then
                        Return False
                    End If
                End If
                i += 1
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Same swap as AddandReplace: the old bin leaves its container area, its level index is reused
    ''' for the new bin, and the old bin is detached to level 1.
    ''' </summary>
    Public Function ShelfLevelReorder(ByRef oMatRelToAdd As CD_MaterialRelation, ByRef oMatRelToReplace As CD_MaterialRelation)
        Dim oReplacedContainerArea As CD_ContainerArea
        Dim lShelfLevelPosition As Integer
        oReplacedContainerArea = oMatRelToReplace.oContainerArea
        oReplacedContainerArea.RemoveContainer(oMatRelToReplace.sOID, False, True)
        oMatRelToAdd.lShelfLevel = oMatRelToReplace.lShelfLevel  'setting of variables needed for adding material relation at same position
        oMatRelToAdd.bIsInShelf = True
        oMatRelToAdd.bFixPos = oMatRelToReplace.bFixPos
        oMatRelToAdd.pGeometry.X = oMatRelToReplace.pGeometry.X
        oMatRelToAdd.pGeometry.Y = oMatRelToReplace.pGeometry.Y
        oMatRelToAdd.oShelf = Me

        'get ShelfLevelPosition here
        lShelfLevelPosition = m_collShelfLevels.Item(oMatRelToReplace.lShelfLevel).RemoveMatRelIndex(oMatRelToReplace)

        oMatRelToReplace.bIsInShelf = False
        oMatRelToReplace.oShelf = Nothing
        oMatRelToReplace.lShelfLevel = 1

        'add material relation at specific Shelf level
        m_collShelfLevels.Item(oMatRelToAdd.lShelfLevel).AddMatRelByIndex(oMatRelToAdd, lShelfLevelPosition)
        oMatRelToAdd.oContainerArea = oFatherMatRel.oContainerArea
        oMatRelToAdd.collGraphicRelationOIDs.RemoveAll()

    End Function

#Region "Add-Ins"
    ''' <summary>
    ''' Exposes the fixed Z-level constant through the data-object interface.
    ''' </summary>
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            Return m_rLevel
        End Get
    End Property

    Public Property sOIDReal() As String
        Get
            sOIDReal = mvarsOIDReal
        End Get
        Set(ByVal Value As String)
            mvarsOIDReal = Value
        End Set
    End Property
#End Region

#Region "Add-Ins to Template Classes"
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        Return sName
    End Function
    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        Return sOID
    End Function
    Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        Return sOIDReal
    End Function
    Public Function eClass() As enumClassType Implements _CDDataObject.eClass

    End Function
    ''' <summary>
    ''' Only A_INFO gives RV_TRUE; every other action falls through and returns the enum's default
    ''' value.
    ''' </summary>
    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Select Case oAction.eAction
            Case enumAction.A_INFO
                Modify = enumReturnValue.RV_TRUE
                Exit Function
        End Select
    End Function
    Public Property sName() As String
        Get
            sName = mvarsName
        End Get
        Set(ByVal Value As String)
            mvarsName = Value
        End Set
    End Property
    Public Property sOID() As String
        Get
            Return mvarsOID
        End Get
        Set(ByVal Value As String)
            mvarsOID = Value
        End Set
    End Property

    ''' <summary>
    ''' Drops the father link and the level collection, so level-based members fail after this call.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        m_oFatherMatRel = Nothing
        m_collShelfLevels = Nothing
    End Function
#End Region
End Class
