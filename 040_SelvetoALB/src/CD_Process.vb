' Models one process of a product variant's graph: it can be placed on a workplace, owns a bunch
' of material relations whose containers sit in station container areas or outside corners, and
' links to other processes through typed relations. Placement comes only from the workplace
' relation, which oWorkplace, IsBalanced, GetStartTime and the sequence and error checks all read.
' Relation walkers filter collProcessRelations by type and direction and feed those checks, the
' backward weighting and the outlink scan. Container moves branch on advanced material planning
' and end by submitting changed areas to oCViewController so views redraw.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Through _CDDataObject, sName maps to sNR, sOID to m_sOID, sOIDReal to m_sOIDReal and eClass to
''' CT_PROCESS. rLevel returns a constant. Modify dispatches edit and container-side actions, and
''' TearDown releases references.
''' </summary>
Friend Class CD_Process
    Inherits CD_ProcessData
    Implements _CDDataObject

    ''' <summary>
    ''' Constant reported through _CDDataObject.rLevel, so every process instance returns the same
    ''' level value.
    ''' </summary>
    Private Const m_rLevel As Single = 1.0#

    Public lE5SequenceNumber As Integer
    ''' <summary>
    ''' Set by Init only when a non-null CD_Data is passed, and by Clone to the target data set;
    ''' HasSameProcess walks its colProductVariant, so it must be set before that call.
    ''' </summary>
    Private m_oCDData As CD_Data 'Reference auf die CDData
    ''' <summary>
    ''' Backing store for eDirtyState; the setter refuses to replace PDS_INSERTED with PDS_UPDATE,
    ''' so a process inserted in this session is still inserted rather than updated.
    ''' </summary>
    Private m_eDirtyState As enumProDirtyState

    Private m_bProcessTimeHasChanged As Boolean
    Private m_bInSearchDialog As Boolean
    Private m_bIsNew As Boolean
    ''' <summary>
    ''' Created empty in the constructor and bound to this process by Init; every container method
    ''' iterates its collMaterialRelation without a null check. TearDown tears it down and sets it
    ''' to Nothing, so those methods need a live bunch.
    ''' </summary>
    Private m_oContainerBunch As CD_ContainerBunch
    ''' <summary>
    ''' Read together with the flag below: a process defers to a master only when this flag is set
    ''' and the next one is not, as GetMasterProcessForMatPlanning and the duplicate-part test in
    ''' CheckError combine them.
    ''' </summary>
    Private m_bUseMasterProcessForMaterialPlanning As Boolean
    Private m_bIsMasterProcessForMaterialPlanning As Boolean
    Private m_oTSA As CD_TSA


    ''' <summary>
    ''' Raw weight kept at full precision; the dWeighttime getter rounds it to five decimals. The
    ''' weighting code compares against the marker -10000.0, which survives that rounding unchanged.
    ''' </summary>
    Private m_dWeighttime As Double
    ''' <summary>
    ''' Set by ScanOutlinks when a node and all its outlinks are finished; with bChecked it forms
    ''' the three states of the depth-first walk (unvisited, on the path, done).
    ''' </summary>
    Private m_bScanned As Boolean

    Public oOldWorkplace As CD_Workplace
    ''' <summary>
    ''' Holds every CDR_Process touching this process, in either direction and of every relation
    ''' type; each walker filters by eRelationType and by whether this process is the oIn or the
    ''' oOut end.
    ''' </summary>
    Private m_collProcessRelations As Collection
    ''' <summary>
    ''' Separate list read only by CheckProcessAssemblySequence; when it is empty that check returns
    ''' False at once.
    ''' </summary>
    Private m_collAssemblyProcessRelations As Collection
    ''' <summary>
    ''' Keyed by tool sOID and created with the object, so GetToolsQuantity returns -1 only after
    ''' the dictTools setter or TakeOverPointersUNUSED has put Nothing here.
    ''' </summary>
    Private m_dictTools As Dictionary(Of String, CD_Tool) = New Dictionary(Of String, CD_Tool)
    ''' <summary>
    ''' Buffer for the alternative-process set; SetAlternativeProcsTime stores it through
    ''' SetCollAlternativeProcesses the first time it finds Nothing here and never refreshes it
    ''' afterwards.
    ''' </summary>
    Private m_collAlternativProcesses As CD_ProcessColl
    Private m_bCollAltProcsFilled As Boolean
    ''' <summary>
    ''' The single source of placement: when Nothing, oWorkplace returns Nothing, IsBalanced is
    ''' False and GetStartTime returns 0.
    ''' </summary>
    Private m_oWorkplaceRelation As CDR_ProcessWorkplace

    Private m_bMarked As Boolean
    ''' <summary>
    ''' Set True on entry to ScanOutlinks; a successor found checked but not yet scanned is still on
    ''' the current path, which the walk reports as a cycle.
    ''' </summary>
    Private m_bChecked As Boolean

    Private m_sInternalID As String
    Public bSimRemoved As Boolean
    ''' <summary>
    ''' Created with the process; Clone and CompareAndCopy assign pProcessGraphPosition.Clone to the
    ''' other process rather than this reference, and TearDown sets it to Nothing.
    ''' </summary>
    Public pProcessGraphPosition As New C_GeometryL

    Private m_oProductVariant As CD_ProductVariant
    Private m_oStandardProcess As CD_StandardProcess
    ''' <summary>
    ''' Start time captured before a move; CheckProcessAssemblySequence compares this process's
    ''' value with its partner's to tell which of the two started earlier.
    ''' </summary>
    Private m_dStartTimeBeforeProcessMove As Double
    Private m_oGetOldStartTime As Double


    Private Const CLASS_NAME As String = "CD_Process"

    Property oStandardProcess() As CD_StandardProcess
        Get
            Return m_oStandardProcess
        End Get
        Set(ByVal Value As CD_StandardProcess)
            m_oStandardProcess = Value
        End Set
    End Property

    Property oTSA() As CD_TSA
        Get
            Return m_oTSA
        End Get
        Set(ByVal value As CD_TSA)
            m_oTSA = value
        End Set
    End Property

    ''' <summary>
    ''' Counts allowed work areas that overlap this process's work area. Exactly one match copies
    ''' its colour; zero or several matches give GREY. Example: if areas A and B both overlap, lCt
    ''' is 2 and the colour is GREY even though oFoundWA holds B.
    ''' </summary>
    Friend Sub DetermineColor()
        Dim lCt As Short, oWA As CD_WorkArea, oFoundWA As CD_WorkArea
        For Each oWA In modMain.oCDAta.colAllowedWorkAreas
            If oWA.IsOverlapping(oWorkArea) Then
                lCt = lCt + 1
                oFoundWA = oWA
            End If
        Next oWA
        If lCt = 1 AndAlso IsSomething(oFoundWA) Then
            oWorkArea.lColor = oFoundWA.lColor
        Else
            oWorkArea.lColor = GREY
        End If
    End Sub

    Friend Property eDirtyState() As enumProDirtyState
        Get
            Return m_eDirtyState
        End Get
        Set(ByVal oValue As modMain.enumProDirtyState)
            ' Only the pair current PDS_INSERTED and new PDS_UPDATE is blocked; every other
            ' combination, including PDS_INSERTED arriving after PDS_UPDATE, overwrites the stored
            ' state.
            If oValue = enumProDirtyState.PDS_UPDATE And m_eDirtyState = enumProDirtyState.PDS_INSERTED Then
                'bleibt wie es ist
            Else
                m_eDirtyState = oValue
            End If
        End Set
    End Property

    Friend Property bUseMasterProcessForMaterialPlanning() As Boolean
        Get
            Return m_bUseMasterProcessForMaterialPlanning
        End Get
        Set(ByVal Value As Boolean)
            m_bUseMasterProcessForMaterialPlanning = Value
        End Set
    End Property

    Friend Property bIsMasterProcessForMaterialPlanning() As Boolean
        Get
            Return m_bIsMasterProcessForMaterialPlanning
        End Get
        Set(ByVal Value As Boolean)
            m_bIsMasterProcessForMaterialPlanning = Value
        End Set
    End Property


    Friend Property oWorkplaceRelation() As CDR_ProcessWorkplace
        Get
            Return m_oWorkplaceRelation
        End Get
        Set(ByVal Value As CDR_ProcessWorkplace)
            m_oWorkplaceRelation = Value
        End Set
    End Property


    Friend Property sInternalID() As String
        Get
            Return m_sInternalID
        End Get
        Set(ByVal Value As String)
            m_sInternalID = Value
        End Set
    End Property

    Friend Property dWeighttime() As Double
        Get
            ' Rounded on every read; Clone copies m_dWeighttime directly, so the clone keeps the
            ' unrounded value.
            Return Math.Round(m_dWeighttime, 5)
        End Get
        Set(ByVal Value As Double)
            m_dWeighttime = Value
        End Set
    End Property

    Friend Property collProcessRelations() As Collection
        Get
            Return m_collProcessRelations
        End Get
        Set(ByVal oValue As Collection)
            m_collProcessRelations = oValue
        End Set
    End Property

    Friend Property collAssemblyProcessRelations() As Collection
        Get
            Return m_collAssemblyProcessRelations
        End Get
        Set(ByVal oValue As Collection)
            m_collAssemblyProcessRelations = oValue
        End Set
    End Property

    Friend Property oCDData() As CD_Data
        Get
            oCDData = m_oCDData
        End Get
        Set(ByVal Value As CD_Data)
            m_oCDData = Value
        End Set
    End Property

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    Friend Property bScanned() As Boolean
        Get
            bScanned = m_bScanned
        End Get
        Set(ByVal Value As Boolean)
            m_bScanned = Value
        End Set
    End Property

    Friend Property bChecked() As Boolean
        Get
            bChecked = m_bChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bChecked = Value
        End Set
    End Property

    Friend Property bMarked() As Boolean
        Get
            bMarked = m_bMarked
        End Get
        Set(ByVal Value As Boolean)
            m_bMarked = Value
        End Set
    End Property

    Friend Property oContainerBunch() As CD_ContainerBunch
        Get
            Return m_oContainerBunch
        End Get
        Set(ByVal value As CD_ContainerBunch)
            m_oContainerBunch = value
        End Set
    End Property

    ''' <summary>
    ''' Private accessors for the alternative-process buffer; SetAlternativeProcsTime is their only
    ''' caller.
    ''' </summary>
    Private Function GetCollAlternativeProcesses() As CD_ProcessColl
        Return m_collAlternativProcesses
    End Function

    Private Sub SetCollAlternativeProcesses(ByVal collAltProcs As CD_ProcessColl)
        m_collAlternativProcesses = collAltProcs
    End Sub

    ''' <summary>
    ''' Maps m_dWorkHeight to a band label passed through TT: exactly 0 is undefined, up to 1 very
    ''' low, then bands up to 2, 3 and 4, anything above 4 very high. Example: 2.5 gives medium; a
    ''' negative value gives very low, because only 0 is tested exactly.
    ''' </summary>
    Friend ReadOnly Property GetWorkHeightText() As String
        Get
            If m_dWorkHeight = 0 Then
                Return TT("undefined")
            ElseIf m_dWorkHeight <= 1 Then
                Return TT("very low")
            ElseIf m_dWorkHeight <= 2 Then
                Return TT("low")
            ElseIf m_dWorkHeight <= 3 Then
                Return TT("medium")
            ElseIf m_dWorkHeight <= 4 Then
                Return TT("high")
            Else
                Return TT("very high")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resolved from the workplace relation on every read via GetRelatedObject(Me), not cached, so
    ''' it turns Nothing as soon as the relation is cleared; many methods read it several times in a
    ''' row.
    ''' </summary>
    Friend ReadOnly Property oWorkplace() As CD_Workplace
        Get
            If IsSomething(m_oWorkplaceRelation) Then
                Return m_oWorkplaceRelation.GetRelatedObject(Me)
            End If
            Return Nothing
        End Get
    End Property

    Public Property bProcessTimeHasChanged() As Boolean
        Get
            Return m_bProcessTimeHasChanged
        End Get
        Set(ByVal Value As Boolean)
            m_bProcessTimeHasChanged = Value
        End Set
    End Property

    Public Property bIsNew() As Boolean
        Get
            Return m_bIsNew
        End Get
        Set(ByVal Value As Boolean)
            m_bIsNew = Value
        End Set
    End Property

    ''' <summary>
    ''' Read without checks by GetSeqInWP, IsInSameVariant, the removal code, GetStartTime and the
    ''' start and end position calculations, so it must be set through Init, Clone or this setter
    ''' before the process is placed.
    ''' </summary>
    Public Property oProductVariant() As CD_ProductVariant
        Get
            Return m_oProductVariant
        End Get
        Set(ByVal Value As CD_ProductVariant)
            m_oProductVariant = Value
        End Set
    End Property

    Public Property bInSearchDialog() As Boolean
        Get
            Return m_bInSearchDialog
        End Get
        Set(ByVal Value As Boolean)
            m_bInSearchDialog = Value
        End Set
    End Property

    Friend Property dStartTimeBeforeProcessMove() As Double
        Get
            Return m_dStartTimeBeforeProcessMove
        End Get
        Set(ByVal Value As Double)
            m_dStartTimeBeforeProcessMove = Value
        End Set
    End Property

    ''' <summary>
    ''' Linear search of the variant's process graph for the first process with the same sOIDReal;
    ''' returns Nothing when none matches, including for an empty graph.
    ''' </summary>
    Public Function GetSameProcInVariant(ByRef oVariant As CD_ProductVariant) As CD_Process
        Dim oRetProcess As CD_Process = Nothing
        For Each oProcess As CD_Process In oVariant.collProcessGraph
            If oProcess.sOIDReal = sOIDReal Then
                oRetProcess = oProcess
                Exit For
            End If
        Next
        GetSameProcInVariant = oRetProcess
    End Function

    ''' <summary>
    ''' Looks up the workplace's relation list for this process's variant by the variant sOID and
    ''' asks it for this process's sequence number; an unplaced process returns 0.
    ''' </summary>
    Public Function GetSeqInWP() As Integer
        If Not oWorkplace Is Nothing Then
            Return oWorkplace.GetRWPListBysOID(oProductVariant.sOID).GetSequenceNumber(Me)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Two empty lines match, and a non-empty line matches only an equal argument; every other case
    ''' keeps the initial False. Example: line "A" against "" gives False, "" against "" gives True,
    ''' "A" against "B" gives False.
    ''' </summary>
    Public Function IsInProductionline(ByVal sPartBinProductionline As String) As Boolean
        Dim bRet As Boolean = False

        If sProductionline = "" And sPartBinProductionline = "" Then
            bRet = True
        ElseIf Len(sProductionline) > 0 And sProductionline = sPartBinProductionline Then
            bRet = True
        ElseIf sProductionline = "" And sPartBinProductionline <> "" Then
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Compares variants by sOID, not by reference, so copies of the same variant in different data
    ''' sets still match; both processes need a variant set.
    ''' </summary>
    Public Function IsInSameVariant(ByRef oProcess As CD_Process) As Boolean
        If oProcess.oProductVariant.sOID = oProductVariant.sOID Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets the max car flag of this process and updates its user defined attribute
    ''' </summary>
    ''' <param name="bMax">true if this process should be marked as maxcar</param>
    ''' <returns>true if the flag has changed</returns>
    ''' <remarks></remarks>
    Public Function SetMaxCar(ByRef bMax As Boolean) As Boolean
        Dim bRet As Boolean = False

        ' The attribute gets CStr(bMax), which is "True" or "False", and only if a "maxcar"
        ' attribute already exists (see UpdateUserDefinedAttribute); the view hint is submitted
        ' before m_bMaxCar changes.
        If m_bMaxCar <> bMax Then
            bRet = True
            UpdateUserDefinedAttribute("maxcar", CStr(bMax))
            oCViewController.Submit(Me, enumHint.H_UPDATE)
            m_bMaxCar = bMax
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' An unbalanced process never counts. A balanced one always counts when the alternative-option
    ''' feature is off. With the feature on it must carry m_bMaxCar itself and loses if a balanced
    ''' alternative on the same workplace also has bMaxCar and a strictly larger dMaxTime. Example:
    ''' own dMaxTime 40, alternative on the same workplace with 45 gives False; with 40 both stay
    ''' max-car.
    ''' </summary>
    Public Function bIsMaxCarProcess() As Boolean
        bIsMaxCarProcess = True
        If Not IsBalanced() Then
            bIsMaxCarProcess = False
        Else
            bIsMaxCarProcess = True
            If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                If Not m_bMaxCar Then
                    bIsMaxCarProcess = False
                Else
                    For Each oProcess As CD_Process In GetAlternativeProc()
                        If oProcess.IsBalanced Then
                            If oProcess.bMaxCar And oProcess.dMaxTime > dMaxTime And oProcess.oWorkplace.sOID = oWorkplace.sOID Then
                                Return False
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same test as bIsMaxCarProcess without any placement conditions: any alternative with bMaxCar
    ''' and a larger dMaxTime disqualifies, wherever it is placed or whether it is placed at all.
    ''' </summary>
    Public Function bMaxCarforAllProcess() As Boolean
        bMaxCarforAllProcess = True
        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
            If Not m_bMaxCar Then
                bMaxCarforAllProcess = False
            Else
                For Each oProcess As CD_Process In GetAlternativeProc()
                    If oProcess.bMaxCar And oProcess.dMaxTime > dMaxTime Then
                        Return False
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Variant of the max-car test in which only unbalanced alternatives can disqualify this
    ''' process; balanced alternatives are skipped.
    ''' </summary>
    Public Function bMaxCarforUnBalancedProcess() As Boolean
        bMaxCarforUnBalancedProcess = True
        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
            If Not m_bMaxCar Then
                bMaxCarforUnBalancedProcess = False
            Else
                For Each oProcess As CD_Process In GetAlternativeProc()
                    If Not oProcess.IsBalanced Then
                        If oProcess.bMaxCar And oProcess.dMaxTime > dMaxTime Then
                            Return False
                        End If
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' True when the container bunch holds at least one material relation; the call-stack entry is
    ''' pushed before and popped after the check.
    ''' </summary>
    Public Function HasMaterial() As Boolean
        oCCallStack.Add("HasMaterial")
        HasMaterial = False
        If m_oContainerBunch.collMaterialRelation.Count > 0 Then
            HasMaterial = True
        End If
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' True unless some material relation reports no container, so an empty bunch returns True; the
    ''' loop stops at the first relation without one.
    ''' </summary>
    Public Function HasContainer() As Boolean
        oCCallStack.Add("HasContainer")
        HasContainer = True

        For Each oMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If Not oMatRelation.HasContainer Then
                HasContainer = False
                Exit For
            End If
        Next
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Builds a process in the target data set: base attributes through CopyAttributesTo, the
    ''' variant re-resolved by its OID in ocDataClone, and container bunch, TSA and tools cloned
    ''' with the new process as owner. Flags and dirty state are copied; the workplace relation and
    ''' the process relations are not, so the clone starts unplaced and unlinked.
    ''' </summary>
    Friend Function Clone(ByRef ocDataClone As CD_Data, Optional ByVal bWithContainerbunch As Boolean = True) As CD_Process
        Dim oNewProcess As New CD_Process
        CopyAttributesTo(oNewProcess, False)
        ' A Nothing target falls back to the global oCDAta, and because the parameter is ByRef the
        ' caller's variable is set to it as well.
        If ocDataClone Is Nothing Then
            ocDataClone = oCDAta
        End If
        oNewProcess.oCDData = ocDataClone
        oNewProcess.oProductVariant = ocDataClone.GetObjFromOID(oProductVariant.sOID)
        If bWithContainerbunch Then
            ' Without this step the clone keeps the empty bunch its constructor created.
            oNewProcess.oContainerBunch = m_oContainerBunch.Clone(oNewProcess, True)
        End If
        oNewProcess.sInternalID = m_sInternalID
        oNewProcess.dWeighttime = m_dWeighttime
        oNewProcess.bUseMasterProcessForMaterialPlanning = m_bUseMasterProcessForMaterialPlanning
        oNewProcess.bIsMasterProcessForMaterialPlanning = m_bIsMasterProcessForMaterialPlanning
        oNewProcess.bInSearchDialog = m_bInSearchDialog
        oNewProcess.bScanned = m_bScanned
        oNewProcess.bMarked = m_bMarked
        oNewProcess.bChecked = m_bChecked
        oNewProcess.eDirtyState = eDirtyState
        oNewProcess.bProcessTimeHasChanged = m_bProcessTimeHasChanged
        oNewProcess.bIsNew = m_bIsNew
        oNewProcess.pProcessGraphPosition = pProcessGraphPosition.Clone
        If Not m_oTSA Is Nothing Then
            oNewProcess.oTSA = m_oTSA.Clone(oNewProcess)
        End If
        ' The standard process is shared by reference; only the TSA and the tools are cloned.
        oNewProcess.oStandardProcess = m_oStandardProcess
        If Not m_dictTools Is Nothing Then
            ' Each tool is cloned with the new process as owner and stored under the clone's sOID,
            ' into the live dictionary the dictTools property returns.
            For Each oTool As CD_Tool In m_dictTools.Values
                Dim oNewTool As CD_Tool = oTool.Clone(oNewProcess)
                oNewProcess.dictTools.Add(oNewTool.sOID, oNewTool)
            Next
        End If

        Return oNewProcess
    End Function


    Private Function CDDataObject_sName() As String Implements _CDDataObject.sName
        Return sNR
    End Function

    ''' <summary>
    ''' Moves the visible containers of oProcess that sit on eFromSide into the station's eToSide
    ''' container area. If any of them has a fixed side or position the user is asked first: Yes
    ''' moves those too, No leaves them, Cancel sets bCanceled and returns with nothing moved. Moved
    ''' containers lose the fixed position but gain a fixed side, so they keep the new side.
    ''' </summary>
    Public Function SwitchContainersSide(ByRef oProcess As CD_Process, ByRef oStation As CD_Station, ByRef eFromSide As enumSide, ByRef eToSide As enumSide, Optional ByRef bCanceled As Boolean = False) As Boolean
        Dim oMatRelation As CD_MaterialRelation
        Dim bIsAFixMatRel As Boolean
        Dim bForceMove As Boolean
        Dim nReturnValue As Short
        Dim bIsInShelf As Boolean
        Dim bRet As Boolean = False

        For Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
            ' Each relation is first swapped for the one GetMaterialForMaterialPlanning(True)
            ' returns, so the fix flags tested here and the containers moved below are those of
            ' that relation.
            oMatRelation = oMatRelation.GetMaterialForMaterialPlanning(True)
            If oMatRelation.eSide = eFromSide And (oMatRelation.bFixPos Or oMatRelation.bFixSide) Then
                bIsAFixMatRel = True
                Exit For
            End If
        Next oMatRelation
        If bIsAFixMatRel Then
            ' Only S_LEFT and S_RIGHT prompt; any other eToSide leaves nReturnValue at 0, which
            ' matches no case below, so bForceMove stays False and fixed containers stay.
            If eToSide = enumSide.S_LEFT Then
                nReturnValue = MsgBox(TT("One or more containers of the process have a fixed side or position.") & vbCrLf & TT("Shall these containers be moved to the left side too?"), vbYesNoCancel, TT("Switch Container Side"))
            ElseIf eToSide = enumSide.S_RIGHT Then
                nReturnValue = MsgBox(TT("One or more containers of the process have a fixed side or position.") & vbCrLf & TT("Shall these containers be moved to the right side too?"), vbYesNoCancel, TT("Switch Container Side"))
            Else
                'Just avoiding compiler warning: Variable nReturnValue may be used before it is assigned a value()
            End If
            Select Case nReturnValue
                Case vbYes
                    bForceMove = True
                Case vbNo
                    bForceMove = False
                Case vbCancel
                    bCanceled = True
                    'go back since no movement and no message box should occur
                    Exit Function
            End Select
        End If

        For Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
            oMatRelation = oMatRelation.GetMaterialForMaterialPlanning(True)
            If oMatRelation.bIsVisibleInContainerArea Then
                If oMatRelation.eSide = eFromSide Then
                    If (Not oMatRelation.bFixPos And Not oMatRelation.bFixSide) Or bForceMove Then
                        ' Shelf state is read before the move so the code can tell afterwards
                        ' whether AddMatRel put the container into a shelf.
                        bIsInShelf = oMatRelation.bIsInShelf
                        oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                        oStation.oContainerArea(eToSide).AddMatRel(oMatRelation, False, False, True, False, False, True, True)
                        oMatRelation.bFixPos = False
                        oMatRelation.bFixSide = True
                        ' Only the change from outside a shelf to inside one sends H_DELETE for
                        ' the relation; a container that was already shelved gets no hint here.
                        If Not bIsInShelf And oMatRelation.bIsInShelf Then
                            oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                        End If
                        bRet = True
                    End If
                End If
                ' Once anything has moved, both container areas are resubmitted for each further
                ' visible relation as well; positions are recalculated once after the loop.
                If bRet Then
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                End If
            End If
        Next oMatRelation
        If bRet Then
            oStation.CalcContainerPositions(True)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Advanced material planning version: every relation on eFromSide that qualifies below is
    ''' moved into the outside corner of the eToSide container area, with no prompt about fixed
    ''' flags, and the fix flags are left as they are. Afterwards the station recalculates container
    ''' positions and both outside corners recalculate and are resubmitted.
    ''' </summary>
    Public Function SwitchContainersSideNew(ByRef oProcess As CD_Process, ByRef oStation As CD_Station, ByRef eFromSide As enumSide, ByRef eToSide As enumSide, Optional ByRef bCanceled As Boolean = False) As Boolean
        Dim oMatRelation As CD_MaterialRelation
        Dim bIsAFixMatRel As Boolean
        Dim bForceMove As Boolean
        Dim nReturnValue As Short
        Dim bIsInShelf As Boolean
        Dim bRet As Boolean = False

        For Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
            oMatRelation = oMatRelation.GetMaterialForMaterialPlanning(True)
            ' A relation qualifies when it has a container area and is visible there, or when it
            ' has an outside corner, whatever its visibility.
            If (Not oMatRelation.oContainerArea Is Nothing And oMatRelation.bIsVisibleInContainerArea) _
                Or Not oMatRelation.oOutsideCorner Is Nothing Then
                If oMatRelation.eSide = eFromSide Then
                    bIsInShelf = oMatRelation.bIsInShelf
                    ' Removal prefers the container area; the outside corner is used only when no
                    ' area is set, so a relation holding both is removed from the area alone.
                    If Not oMatRelation.oContainerArea Is Nothing Then
                        oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                    ElseIf Not oMatRelation.oOutsideCorner Is Nothing Then
                        oMatRelation.oOutsideCorner.RemoveContainer(oMatRelation.sOID, False, False)
                    End If
                    oStation.oContainerArea(eToSide).oOutsideCorner.AddMatRel(oMatRelation, False, False, True, False, False, True, True)
                    If Not bIsInShelf And oMatRelation.bIsInShelf Then
                        oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                    End If
                    bRet = True
                End If
                If bRet Then
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
                End If
            End If
        Next oMatRelation
        If bRet Then
            oStation.CalcContainerPositions(True)
            'calculate the time the containers need for their arrangement in the outside corner
            oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
            oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)

            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Moves relations on eFromSide into the outside corner of the eToSide container area, then
    ''' recalculates and resubmits the outside corners of both sides and resubmits the from-side
    ''' area. Unlike SwitchContainersSideNew it does not call the station's CalcContainerPositions.
    ''' </summary>
    Public Function SwitchContainersToOtherContainerAreaOC(ByRef oProcess As CD_Process, ByRef oStation As CD_Station, ByRef eFromSide As enumSide, ByRef eToSide As enumSide, Optional ByRef bCanceled As Boolean = False) As Boolean
        Dim oMatRelation As CD_MaterialRelation
        Dim bIsAFixMatRel As Boolean
        Dim bForceMove As Boolean
        Dim nReturnValue As Short
        Dim bIsInShelf As Boolean
        Dim bRet As Boolean = False

        For Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
            oMatRelation = oMatRelation.GetMaterialForMaterialPlanning(True)
            ' And binds tighter than Or, so this reads: visible in a container area, or it has an
            ' outside corner and is not visible in it.
            If oMatRelation.bIsVisibleInContainerArea Or IsSomething(oMatRelation.oOutsideCorner) And Not oMatRelation.bContainerIsVisibleInOC Then
                If oMatRelation.eSide = eFromSide Then
                    bIsInShelf = oMatRelation.bIsInShelf
                    If IsSomething(oMatRelation.oContainerArea) Then
                        oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                    ElseIf IsSomething(oMatRelation.oOutsideCorner) Then
                        oMatRelation.oOutsideCorner.RemoveContainer(oMatRelation.sOID, False, False)
                    End If
                    oStation.oContainerArea(eToSide).oOutsideCorner.AddMatRel(oMatRelation, False, False, True, False, False, True, True)
                    If Not bIsInShelf And oMatRelation.bIsInShelf Then
                        oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                    End If
                    bRet = True
                End If
            End If
        Next oMatRelation
        If bRet Then
            'calculate the time the containers need for their arrangement in the outside corner
            oStation.oContainerArea(eFromSide).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oCViewController.Submit(oStation.oContainerArea(eFromSide).oOutsideCorner, enumHint.H_UPDATE)
            oCViewController.Submit(oStation.oContainerArea(eFromSide), enumHint.H_UPDATE)

            'calculate the time the containers need for their arrangement in the outside corner
            oStation.oContainerArea(eToSide).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oCViewController.Submit(oStation.oContainerArea(eToSide).oOutsideCorner, enumHint.H_UPDATE)
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Dispatches on oAction.eAction. A_EDIT opens the process dialog. The two CONTAINERS_TO_*_SIDE
    ''' actions use SwitchContainersSideNew under advanced material planning and
    ''' SwitchContainersSide otherwise, passing the literal False as bCanceled, so a cancel only
    ''' shows as RV_FALSE. Unknown actions show a message box and return RV_FALSE.
    ''' </summary>
    Private Function CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Dim nReturnValue As enumReturnValue = enumReturnValue.RV_FALSE
        Dim bSuccess As Boolean = False
        Dim oProcess As CD_Process
        Dim oMatRelation As CD_MaterialRelation
        Dim oStation As CD_Station


        Select Case oAction.eAction
            Case enumAction.A_EDIT
                nReturnValue = ShowAVODialog()
            Case enumAction.A_CONTAINERS_TO_LEFT_SIDE
                ' The process acted on comes from the action, not Me, and must be placed, because
                ' its oWorkplace.oStation is read without a check.
                oProcess = oAction.oObject
                oStation = oProcess.oWorkplace.oStation
                If oFeature.IsAdvMatPlan Then
                    bSuccess = SwitchContainersSideNew(oProcess, oStation, enumSide.S_RIGHT, enumSide.S_LEFT, False)
                    If bSuccess Then
                        nReturnValue = enumReturnValue.RV_TRUE
                    Else
                        nReturnValue = enumReturnValue.RV_FALSE
                    End If
                Else
                    bSuccess = SwitchContainersSide(oProcess, oStation, enumSide.S_RIGHT, enumSide.S_LEFT, False)
                    If bSuccess Then
                        nReturnValue = enumReturnValue.RV_TRUE
                    Else
                        nReturnValue = enumReturnValue.RV_FALSE
                    End If
                End If

            Case enumAction.A_CONTAINERS_TO_RIGHT_SIDE
                oProcess = oAction.oObject
                oStation = oProcess.oWorkplace.oStation
                If oFeature.IsAdvMatPlan Then
                    bSuccess = SwitchContainersSideNew(oProcess, oStation, enumSide.S_LEFT, enumSide.S_RIGHT, False)
                    If bSuccess Then
                        nReturnValue = enumReturnValue.RV_TRUE
                    Else
                        nReturnValue = enumReturnValue.RV_FALSE
                    End If
                Else
                    bSuccess = SwitchContainersSide(oProcess, oStation, enumSide.S_LEFT, enumSide.S_RIGHT, False)
                    If bSuccess Then
                        nReturnValue = enumReturnValue.RV_TRUE
                    Else
                        nReturnValue = enumReturnValue.RV_FALSE
                    End If
                End If
            ' Flips every material relation of the process, visible or not: left goes to right,
            ' any other side to left. Each is removed from one area's collMatRelation and added to
            ' the other's by reference, and every relation ends with a fixed side and no fixed
            ' position.
            Case enumAction.A_CONTAINER_SWITCH_SIDE
                oProcess = oAction.oObject
                oStation = oProcess.oWorkplace.oStation
                For Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
                    oMatRelation.bFixSide = True
                    oMatRelation.bFixPos = False
                    If oMatRelation.eSide = enumSide.S_LEFT Then
                        oMatRelation.eSide = enumSide.S_RIGHT
                        oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.Remove(oMatRelation.sOID)
                        oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.AddReference(oMatRelation, False, False)
                        bSuccess = True
                    Else
                        oMatRelation.eSide = enumSide.S_LEFT
                        oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.Remove(oMatRelation.sOID)
                        oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.AddReference(oMatRelation, False, False)
                        bSuccess = True
                    End If
                    If oMatRelation.bFixPos Then
                        oStation.oContainerArea(oMatRelation.eSide).InsertFixContainerPosition(oMatRelation)
                    End If
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                Next
                ' Both branches set bSuccess, so it is True whenever the bunch had at least one
                ' relation; an empty bunch returns RV_FALSE and skips the position recalculation.
                If bSuccess Then
                    oStation.CalcContainerPositions(True)
                    nReturnValue = enumReturnValue.RV_TRUE
                Else
                    nReturnValue = enumReturnValue.RV_FALSE
                End If
            Case Else
                MsgBox("Wrong Case in ::CDDataObject_Modify")
        End Select
        CDDataObject_Modify = nReturnValue
    End Function

    Private Function CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
        CDDataObject_eClass = enumClassType.CT_PROCESS
    End Function

    Private Function CDDataObject_sOID() As String Implements _CDDataObject.sOID
        CDDataObject_sOID = m_sOID
    End Function

    ''' <summary>
    ''' Earliest start that the predecessors allow: the latest absolute end (start plus dTime) over
    ''' placed inlinks, raised to the latest absolute start of any placed Mehrmann partner. Unplaced
    ''' partners are ignored, and with none placed the result is 0. Example: inlinks ending at 12
    ''' and 15 and a partner starting at 17 give 17.
    ''' </summary>
    Public Function GetEarliestStartTime() As Double

        oCCallStack.Add("CD_Process::GetEarliestStartTime")

        Dim dEarliest As Double = 0.0
        Dim oPartner As CD_Process

        ' GetInlinks(False) yields only adjacent and normal relations that point into this
        ' process.
        For Each oPartner In GetInlinks(False)
            If IsSomething(oPartner.oWorkplace) Then
                If oPartner.GetStartTime(True) + oPartner.dTime > dEarliest Then
                    dEarliest = oPartner.GetStartTime(True) + oPartner.dTime
                End If
            End If
        Next

        For Each oPartner In GetMehrmannpartner()
            If IsSomething(oPartner.oWorkplace) Then
                If oPartner.GetStartTime(True) > dEarliest Then
                    dEarliest = oPartner.GetStartTime(True)
                End If
            End If
        Next

        GetEarliestStartTime = Math.Round(dEarliest, 5)
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' The relative start is the offset inside the workplace. The absolute start adds the
    ''' workplace's start for this variant: a relative 4.2 in a workplace starting at 30 gives 34.2.
    ''' An unplaced process returns 0, the same value as a process placed at 0. Without an argument the start is
    ''' absolute, as CD_RelPWList's simulation compares it with the list start.
    ''' </summary>
    Friend Function GetStartTime(Optional ByRef bAbsolute As Boolean = True) As Double
        If IsSomething(m_oWorkplaceRelation) Then
            If bAbsolute Then
                ' The relation's offset and the workplace start for this process's variant are
                ' summed before the five-decimal rounding.
                Return Math.Round(m_oWorkplaceRelation.dStartTime + oWorkplace.GetStartTime(oProductVariant, Nothing), 5)
            Else
                Return Math.Round(m_oWorkplaceRelation.dStartTime, 5)
            End If
        End If
        Return 0.0
    End Function

    'Get Process position in workarea 
    Public Function CalcStartPosition() As GeometryLibrary.Vector2D
        ' Reads the work-area centre of gravity as a percentage of the body: X is scaled by the
        ' body length and Y by the body width from oCDAta.oLine. Example: centre (25, 50) on a
        ' 4000 by 1800 body gives the offset (1000, 900), added to where the station puts the
        ' product at this process's relative start. Needs a workplace relation, which is read
        ' without a check.
        CalcStartPosition = New GeometryLibrary.Vector2D
        Dim oWPStation As CD_Station = m_oWorkplaceRelation.oWorkplace.oStation
        CalcStartPosition.X = (oWorkArea.GetCenterOfGravity.X / 100) * oCDAta.oLine.lBodyLengthInDirection
        CalcStartPosition.Y = (oWorkArea.GetCenterOfGravity.Y / 100) * oCDAta.oLine.lBodyWidthInDirection
        Return oWPStation.CalcPositionOfProduct(m_oProductVariant, GetStartTime(False)) + CalcStartPosition
    End Function

    ''' <summary>
    ''' Shifts the start position along X by the station's product speed for this variant times the
    ''' process duration; Y is unchanged. Example: speed 0.2 per time unit and dTime 50 put the end
    ''' 10 units further along X.
    ''' </summary>
    Public Function CalcEndPosition() As GeometryLibrary.Vector2D
        Dim vPosition As GeometryLibrary.Vector2D = CalcStartPosition()
        Dim oWPStation As CD_Station = m_oWorkplaceRelation.oWorkplace.oStation
        Dim vPositionIncrement As New GeometryLibrary.Vector2D

        vPositionIncrement.X = (oWPStation.dProductSpeed(m_oProductVariant) * dTime)

        Return vPosition + vPositionIncrement
    End Function

    ''' <summary>
    ''' -1 tells a missing dictionary apart from an empty one, which gives 0.
    ''' </summary>
    Friend Function GetToolsQuantity() As Integer
        If m_dictTools IsNot Nothing Then
            Return m_dictTools.Count
        Else
            Return -1
        End If
    End Function

    Friend Property dictTools() As Dictionary(Of String, CD_Tool)
        Get
            ' The parentheses do not copy anything: callers get the live dictionary, and Clone
            ' adds tools straight into it.
            dictTools = (m_dictTools)
        End Get
        Set(ByVal Value As Dictionary(Of String, CD_Tool))
            m_dictTools = Value
        End Set
    End Property

    ''' <summary>
    ''' A placed process is never available. An unplaced one is available only when all its adjacent
    ''' and normal predecessors are placed and, if it has a Mehrmann partner, all of that partner's
    ''' predecessors are placed too; with no predecessors and no partner it is available.
    ''' </summary>
    Public Function IsAvailable() As Boolean
        Dim collProcesses As CD_ProcessColl
        IsAvailable = True
        If IsSomething(oWorkplace) Then
            IsAvailable = False
        Else
            'not balanced? Look at partners

            For Each oProcess As CD_Process In GetInlinks(False)
                If oProcess.oWorkplace Is Nothing Then
                    IsAvailable = False
                    Exit Function
                End If
            Next
            'es hat keine plazierten inlinkpartner, und wenn es eine Meharmann gibt, muss
            'deren inlinkpardner auch frei sein.
            Dim oMehrmann As CD_Process = GetMehrMann()
            ' GetMehrMann returns the partner of the last Mehrmann relation, so only that one
            ' partner's predecessors are checked.
            If Not oMehrmann Is Nothing Then
                For Each oProcess As CD_Process In oMehrmann.GetInlinks(False)
                    If oProcess.oWorkplace Is Nothing Then
                        IsAvailable = False
                        Exit Function
                    End If
                Next
            End If

        End If
    End Function


#Region "Remove process relations"

    ''' <summary>
    ''' Takes the process off its workplace. Under advanced material planning it delegates to
    ''' BalanceRemoveProcessNew with the outside corners updated. Otherwise each relation in a
    ''' container area is removed from it and loses its fix flags and manual shelf removal, the
    ''' bunch side is reset, and the workplace removes the process. Returns the workplace's result,
    ''' or False when the process was not placed.
    ''' </summary>
    Public Function BalanceRemoveProcess(ByVal bReportProblems As Boolean, Optional ByVal bRecalcContainerPositions As Boolean = True) As Boolean
        If oFeature.IsAdvMatPlan Then
            Return BalanceRemoveProcessNew(bReportProblems, bRecalcContainerPositions, True)
        Else
            Dim bWasInShelf As Boolean
            Dim oMatRelation As CD_MaterialRelation
            If IsSomething(oContainerBunch) Then
                For Each oMatRelation In oContainerBunch.collMaterialRelation
                    If IsSomething(oMatRelation.oContainerArea) Then
                        bWasInShelf = oMatRelation.bIsInShelf
                        oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                        oMatRelation.bFixPos = False
                        oMatRelation.bFixSide = False
                        oMatRelation.bManuallyRemovedFromShelf = False
                        ' Visibility is read after the container was removed, while shelf state
                        ' was captured before removal.
                        If oMatRelation.bIsVisibleInContainerArea And Not bWasInShelf Then
                            oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                        End If
                    End If
                Next oMatRelation
                oContainerBunch.eSide = enumSide.S_NOTHING
            End If
            Dim bDone As Boolean

            If IsSomething(oWorkplace) Then
                Dim oMyWorkplace As CD_Workplace
                ' The workplace is kept in a local because the removal may clear the relation,
                ' after which oWorkplace reads Nothing; the local still lets every workplace of
                ' that station be reorganised for this variant.
                oMyWorkplace = oWorkplace
                bDone = oWorkplace.RemoveProcess(Me, bRecalcContainerPositions)
                'Proc wieder einfügen in graph
                oCViewController.Submit(Me, enumHint.H_DELETE)
                If IsSomething(oMyWorkplace) And bRecalcContainerPositions Then
                    For Each oWP As CD_Workplace In oMyWorkplace.oStation.collWorkPlace
                        oWP.ReorganizeProcesses(oProductVariant.lSequenceNumber)
                    Next
                End If
            Else
                bDone = False
            End If
            ' When the top entry of the call stack, addressed 1-based at index Count, is
            ' C_LineBalance::lRemoveProcesses, material planning attributes are reinitialised for
            ' all processes.
            If IsSomething(oCCallStack) _
                And oCCallStack.Count > 0 AndAlso oCCallStack(oCCallStack.Count).ErrorString = "C_LineBalance::lRemoveProcesses" Then
                oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
            End If
            Return bDone
        End If
    End Function


    ''' <summary>
    ''' Advanced planning removal in three passes. First every material relation is freed from its
    ''' container area, its outside corner, or, for a duplicate that only names a master through
    ''' sMasterMatRelationOID, the master area's duplicate list; each affected area is recorded
    ''' once. Then the process leaves its workplace. Finally the recorded areas are merged and
    ''' redrawn according to the logistics planning mode.
    ''' </summary>
    Public Function BalanceRemoveProcessNew(ByVal bReportProblems As Boolean, Optional ByVal bRecalcContainerPositions As Boolean = True, Optional ByVal bUpdateOCToo As Boolean = True) As Boolean
        Dim collOldContainerArea As New SortedList(Of String, CD_ContainerArea)
        Dim collStationsWithRemoveContainers As New CD_StationColl
        Dim bWasInShelf As Boolean
        Dim oMatRelation As CD_MaterialRelation
        Dim oMatRelationMaster As CD_MaterialRelation
        Dim oOutsideCorner As CD_OutsideCorner
        Dim bDone As Boolean
        Dim oStation As CD_Station
        Dim oReorgWorkplace As CD_Workplace
        Dim oOldContainerArea As CD_ContainerArea
        If IsSomething(oContainerBunch) Then
            For Each oMatRelation In oContainerBunch.collMaterialRelation
                If IsSomething(oMatRelation.oContainerArea) Then
                    bWasInShelf = oMatRelation.bIsInShelf
                    'set old container area to update later
                    If Not collOldContainerArea.ContainsValue(oMatRelation.oContainerArea) Then
                        collOldContainerArea.Add(oMatRelation.oContainerArea.GetOIDWithStationSequenceNumber(), oMatRelation.oContainerArea)
                    End If

                    oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                    oMatRelation.bFixPos = False
                    oMatRelation.bFixSide = False
                    oMatRelation.bManuallyRemovedFromShelf = False
                    If oMatRelation.bIsVisibleInContainerArea And Not bWasInShelf Then
                        oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                    End If
                ElseIf Not oMatRelation.oOutsideCorner Is Nothing Then
                    If Not oMatRelation.oOutsideCorner Is Nothing Then

                        'remove the material relation that is in the outside corner
                        oOutsideCorner = oMatRelation.oOutsideCorner
                        oOutsideCorner.RemoveContainer(oMatRelation.sOID, False, False)

                        oMatRelation.bFixPos = False
                        oMatRelation.bFixSide = False
                        oMatRelation.bManuallyRemovedFromShelf = False
                        ' The relation drops any container area reference after leaving the
                        ' corner; the corner's own area is recorded for the refresh instead.
                        oMatRelation.oContainerArea = Nothing
                        If Not collOldContainerArea.ContainsValue(oOutsideCorner.oContainerArea) Then
                            collOldContainerArea.Add(oOutsideCorner.oContainerArea.GetOIDWithStationSequenceNumber(), oOutsideCorner.oContainerArea)
                        End If
                        If oMatRelation.bIsVisibleInContainerArea And Not bWasInShelf Then
                            oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                        End If
                    End If


                ElseIf Not String.IsNullOrEmpty(oMatRelation.sMasterMatRelationOID) Then
                    ' A duplicate relation only appears as a collDupMatRelation entry in the
                    ' master's area, or in the area of the master's outside corner, so removing
                    ' that entry detaches it; these areas are not recorded for the refresh.
                    oMatRelationMaster = oCDAta.GetMatRelFromOID(oMatRelation.sMasterMatRelationOID)
                    If Not oMatRelationMaster Is Nothing Then
                        If Not oMatRelationMaster.oContainerArea Is Nothing Then
                            If oMatRelationMaster.oContainerArea.collDupMatRelation.IsItem(oMatRelation.sOID) Then
                                oMatRelationMaster.oContainerArea.collDupMatRelation.Remove(oMatRelation.sOID)
                            End If
                        ElseIf Not oMatRelationMaster.oOutsideCorner Is Nothing Then

                            If oMatRelationMaster.oOutsideCorner.oContainerArea.collDupMatRelation.IsItem(oMatRelation.sOID) Then
                                oMatRelationMaster.oOutsideCorner.oContainerArea.collDupMatRelation.Remove(oMatRelation.sOID)
                            End If
                        End If
                    End If
                End If
            Next oMatRelation
            oContainerBunch.eSide = enumSide.S_NOTHING
        End If


        If IsSomething(oWorkplace) Then
            oReorgWorkplace = oWorkplace
            bDone = oWorkplace.RemoveProcess(Me, bRecalcContainerPositions)
            'proc wieder einfügen in graph
            oCViewController.Submit(Me, enumHint.H_DELETE)
            If IsSomething(oReorgWorkplace) And bRecalcContainerPositions Then
                For Each oWP As CD_Workplace In oReorgWorkplace.oStation.collWorkPlace
                    oWP.ReorganizeProcesses(oProductVariant.lSequenceNumber)
                Next
            End If
        Else
            bDone = False
        End If

        ' If a process is modefied, the old (even the empty) container area must be updated to show old dublicate containers.
        ' Otherwise we can be in situation where to view duiplicates can not be fead up, becaus the cotnainer area is updated 
        ' but even the dublicate matualtio is empty 
        ' init planning data for containers for processes in simulation 
        If IsSomething(oCCallStack) _
            And oCCallStack.Count > 0 AndAlso oCCallStack(oCCallStack.Count).ErrorString = "C_LineBalance::lRemoveProcesses" Then
            oCDAta.InitMaterialPlanningAttributesForAllProcs(True, False)
        End If

        ' Free all the OC positions after the planning of the material area, because the containers in the va OC can shift their position
        ' The reaqson for this placement is that processes from about could could not be removed in this loop
        ' because the container area didn't get the fib=x ix pos connectpoint
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            For Each oOldContainerArea In collOldContainerArea.Values
                If Not collStationsWithRemoveContainers.IsItem(oOldContainerArea.oStation.sOID()) Then
                    collStationsWithRemoveContainers.AddReference(oOldContainerArea.oStation, -1)
                    oOldContainerArea.oStation.MergeContainers(False, True, False)
                End If
            Next
            If bUpdateOCToo Then
                For Each oStation In collStationsWithRemoveContainers
                    oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT), enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
                    oCViewController.Submit(oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
                Next
            End If
        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            For Each oOldContainerArea In collOldContainerArea.Values
                oOldContainerArea.MergeContainers(False, True, False)
                If bUpdateOCToo Then
                    oOldContainerArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oCViewController.Submit(oOldContainerArea, enumHint.H_UPDATE)
                    oCViewController.Submit(oOldContainerArea.oOutsideCorner, enumHint.H_UPDATE)
                End If
            Next
        Else
            For Each oOldContainerArea In collOldContainerArea.Values
                If bUpdateOCToo Then
                    oOldContainerArea.oOutsideCorner.CalcContainerPositions(False, Nothing)
                    oCViewController.Submit(oOldContainerArea, enumHint.H_UPDATE)
                    oCViewController.Submit(oOldContainerArea.oOutsideCorner, enumHint.H_UPDATE)
                End If
            Next
        End If

        Return bDone
    End Function



#End Region

    ''' <summary>
    ''' With the contrast feature on, the fill colour is split into its three bytes and white is
    ''' returned when their plain sum is below 256, black otherwise. Example: &amp;H303030 sums to
    ''' 144 and gives white; &amp;H808080 sums to 384 and gives black. With the feature off,
    ''' automatic processes get white and the rest black.
    ''' </summary>
    Public Function GetForeColor(ByVal eViewType As enumView, ByVal rgbFillColor As Integer) As Integer
        If oFeature.IsFeatureSet(enumFeature.F_USE_PROCESS_COLOR_CONTRAST) Then
            Dim iRed As UInteger
            Dim iBlue As UInteger
            Dim iGreen As UInteger
            iRed = ((rgbFillColor And &HFF0000) / 65536)
            ' Subtracting the top byte before masking with &HFF00 leaves the same middle byte as
            ' masking alone would.
            iGreen = (((rgbFillColor - (rgbFillColor And &HFF0000)) And &HFF00) / 256)
            iBlue = (rgbFillColor And &HFF)
            If iRed + iBlue + iGreen < 256 Then
                Return ColorTranslator.ToOle(Color.White)
            Else
                Return BLACK
            End If
        Else
            If bAuto Then
                Return ColorTranslator.ToOle(Color.White)
            Else
                Return BLACK
            End If
        End If
    End Function

    ''' <summary>
    ''' dWorkHeight goes into an Integer first, which with Option Strict Off rounds half to even:
    ''' 2.5 becomes 2 and shows BLUE, 3.5 becomes 4 and shows ORANGE, 0.4 becomes 0 and shows GREY.
    ''' GetWorkHeightText compares the unrounded value, so there 2.5 is medium and 0.4 very low.
    ''' </summary>
    Public Function GetHeightColor(ByVal eViewType As enumView) As Integer
        Dim lHeight As Integer = dWorkHeight
        If lHeight = 0 Then
            Return GREY 'Fehler
        End If
        If lHeight <= 1 Then
            Return BROWN
        End If
        If lHeight <= 2 Then
            Return BLUE
        End If
        If lHeight <= 3 Then
            Return GREEN
        End If
        If lHeight <= 4 Then
            Return ORANGE
        Else
            'Must be 5
            Return YELLOW
        End If
    End Function

    ''' <summary>
    ''' The colour comes from the work area, which DetermineColor sets from the overlapping allowed
    ''' work areas.
    ''' </summary>
    Public Function GetFillColor(ByVal eViewType As enumView) As Integer
        Return oWorkArea.lColor
    End Function

    ''' <summary>
    ''' Either bound being positive counts; the station checks in CheckError and ScanOutlinks treat
    ''' 0 as "no bound".
    ''' </summary>
    Friend Function HasStationLinkeage() As Boolean
        If lStatFrom > 0 Or lStatTo > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Creates the empty relation collections and container bunch so methods can iterate them
    ''' without null checks; Init still has to bind the bunch to this process.
    ''' </summary>
    Public Sub New()
        m_collProcessRelations = New Collection
        m_oContainerBunch = New CD_ContainerBunch
        m_collAssemblyProcessRelations = New Collection
        bSimRemoved = False
    End Sub

#Region "Relations Handling"


    ''' <summary>
    ''' Collects the other end of every REL_MehrMann relation, in whichever direction it was stored;
    ''' relations where neither end is this process add nothing.
    ''' </summary>
    Public Function GetMehrmannpartner() As CD_ProcessColl
        oCCallStack.Add("CD_Process::GetMehrmannpartner")
        GetMehrmannpartner = New CD_ProcessColl
        Dim oRel As CDR_Process
        For Each oRel In Me.collProcessRelations
            If oRel.eRelationType = enumRelation.REL_MehrMann Then
                If oRel.oIn.sOID = sOID Then
                    GetMehrmannpartner.AddReference(oRel.oOut, -1, False)
                ElseIf oRel.oOut.sOID = sOID Then
                    GetMehrmannpartner.AddReference(oRel.oIn, -1, False)
                End If
            End If
        Next
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Returns predecessors: for relations where this process is oIn, the oOut end is collected.
    ''' With bNeedMehrmann every relation type except same-process-in-variant and alternative
    ''' counts; without it only adjacent and normal relations do.
    ''' </summary>
    Public Function GetInlinks(Optional ByRef bNeedMehrmann As Boolean = False) As CD_ProcessColl
        oCCallStack.Add("CD_Process::GetInlinks")
        GetInlinks = New CD_ProcessColl
        Dim oRel As CDR_Process
        For Each oRel In Me.collProcessRelations
            If oRel.oIn.sOID = sOID Then
                If bNeedMehrmann _
                    And oRel.eRelationType <> enumRelation.REL_SameProcessInVariant _
                    And oRel.eRelationType <> enumRelation.REL_IsAlternative Then
                    GetInlinks.AddReference(oRel.oOut, -1, False)
                ElseIf oRel.eRelationType = enumRelation.REL_Adjacent Or oRel.eRelationType = enumRelation.REL_Normalrelation Then
                    GetInlinks.AddReference(oRel.oOut, -1, False)
                End If
            End If
        Next
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Mirror of GetInlinks for successors (this process is oOut, oIn is collected), returned as a
    ''' plain 1-based Collection and without a call-stack entry.
    ''' </summary>
    Public Function GetOutlinks(Optional ByRef bNeedMehrmann As Boolean = False) As Collection
        Dim n As Collection
        Dim lIdx As Short
        Dim oRel As CDR_Process

        n = New Collection
        For lIdx = 1 To collProcessRelations.Count
            oRel = collProcessRelations.Item(lIdx)
            If oRel.oOut.sOID = sOID Then
                If bNeedMehrmann _
                    And oRel.eRelationType <> enumRelation.REL_SameProcessInVariant _
                    And oRel.eRelationType <> enumRelation.REL_IsAlternative Then
                    n.Add(oRel.oIn)
                ElseIf oRel.eRelationType = enumRelation.REL_Adjacent Or oRel.eRelationType = enumRelation.REL_Normalrelation Then
                    n.Add(oRel.oIn)
                End If
            End If
        Next lIdx
        Return n
    End Function


    ''' <summary>
    ''' Returns the partner from the last REL_MehrMann relation in the list, or Nothing. Unlike
    ''' GetMehrmannpartner it does not check that this process is an end: whenever oOut is not this
    ''' process, oOut itself is returned.
    ''' </summary>
    Public Function GetMehrMann() As CD_Process
        Dim n As CD_Process
        Dim lIdx As Short
        Dim oRel As CDR_Process

        n = Nothing
        For lIdx = 1 To collProcessRelations.Count
            oRel = collProcessRelations.Item(lIdx)
            If oRel.eRelationType = enumRelation.REL_MehrMann Then
                If oRel.oOut.sOID = m_sOID Then
                    n = oRel.oIn
                Else
                    n = oRel.oOut
                End If

            End If
        Next lIdx
        GetMehrMann = n
    End Function

    ''' <summary>
    ''' Tests a proposed absolute start dNewTime against every adjacent or normal relation whose two
    ''' ends are placed. A predecessor must end no later than dNewTime; a successor must start no
    ''' earlier than dNewTime + dTime. Each violating relation is appended to collErrorIn or
    ''' collErrorOut, not just the first. Example: a predecessor at 10 with dTime 5 rejects 14.9 but
    ''' accepts 15.
    ''' </summary>
    Public Function CheckSequence(ByRef dNewTime As Double, ByRef collErrorIn As Collection, ByRef collErrorOut As Collection) As Boolean
        CheckSequence = True
        Dim dStartTime As Double
        Dim oProcess As CD_Process
        Dim lIdx As Short

        For lIdx = 1 To collProcessRelations.Count
            Dim oRel As CDR_Process
            oRel = collProcessRelations.Item(lIdx)
            If oRel.eRelationType = enumRelation.REL_Adjacent Or oRel.eRelationType = enumRelation.REL_Normalrelation Then
                If oRel.oIn.IsBalanced() And oRel.oOut.IsBalanced() Then

                    If sOID = oRel.oIn.sOID Then
                        oProcess = oRel.oOut
                        dStartTime = oProcess.GetStartTime(True)
                        ' Both sides are rounded to five decimals so floating-point noise from
                        ' summing times does not count as a violation.
                        If Math.Round(dNewTime, 5) < Math.Round(dStartTime + oProcess.dTime, 5) Then
                            collErrorIn.Add(oRel)
                            CheckSequence = False
                        End If
                    Else
                        oProcess = oRel.oIn
                        dStartTime = oProcess.GetStartTime(True)
                        If Math.Round(dStartTime, 5) < Math.Round(dNewTime + dTime, 5) Then
                            collErrorOut.Add(oRel)
                            CheckSequence = False
                        End If
                    End If
                End If
            End If
        Next lIdx
    End Function


    ''' <summary>
    ''' Returns False when there are no assembly relations. For each assembly relation with both
    ''' ends placed, the pre-move starts show which end was earlier, then the new times are compared
    ''' against the partner's new end or this process's new end; some outcomes return True at once,
    ''' others set False and the loop goes on. An assembly relation with an unplaced end sets False.
    ''' </summary>
    Public Function CheckProcessAssemblySequence(ByRef dNewTime As Double) As Boolean
        Dim dStartTimeBefore As Double
        Dim oProcess As CD_Process
        Dim lIdx As Short
        Dim oRel As CDR_Process
        Dim dStartTimeAfterProcessMove As Double


        CheckProcessAssemblySequence = True
        If collAssemblyProcessRelations.Count = 0 Then
            CheckProcessAssemblySequence = False
            Exit Function
        End If

        For lIdx = 1 To collAssemblyProcessRelations.Count
            oRel = collAssemblyProcessRelations.Item(lIdx)
            If oRel.eRelationType = enumRelation.REL_AssemblyRelation Then
                If oRel.oIn.IsBalanced() And oRel.oOut.IsBalanced() Then
                    If sOID = oRel.oIn.sOID Then
                        oProcess = oRel.oOut
                        dStartTimeBefore = oProcess.dStartTimeBeforeProcessMove
                        dStartTimeAfterProcessMove = oProcess.GetStartTime(True)
                        ' Example with this process as oIn: it started at 20 before the move and
                        ' the partner at 10. With the partner now at 10 and dTime 5, a new start
                        ' of 15 or more sets False, while 14 returns True.
                        If Math.Round(m_dStartTimeBeforeProcessMove, 5) = Math.Round(dStartTimeBefore, 5) Then
                            Return True
                        ElseIf Math.Round(m_dStartTimeBeforeProcessMove, 5) > Math.Round(dStartTimeBefore, 5) Then
                            If Math.Round(dNewTime, 5) >= Math.Round(dStartTimeAfterProcessMove + oProcess.dTime, 5) Then
                                CheckProcessAssemblySequence = False
                            Else
                                Return True
                            End If
                        ElseIf Math.Round(dStartTimeAfterProcessMove, 5) >= Math.Round(dNewTime + dTime, 5) Then
                            CheckProcessAssemblySequence = False
                        Else
                            Return True
                        End If
                    Else
                        oProcess = oRel.oIn
                        dStartTimeBefore = oProcess.dStartTimeBeforeProcessMove
                        dStartTimeAfterProcessMove = oProcess.GetStartTime(True)
                        If Math.Round(m_dStartTimeBeforeProcessMove, 5) = Math.Round(dStartTimeBefore, 5) Then
                            Return True
                        ElseIf Math.Round(m_dStartTimeBeforeProcessMove, 5) < Math.Round(dStartTimeBefore, 5) Then
                            If Math.Round(dStartTimeAfterProcessMove, 5) >= Math.Round(dNewTime + dTime, 5) Then
                                CheckProcessAssemblySequence = False
                            Else
                                Return True
                            End If
                        ElseIf Math.Round(dNewTime, 5) >= Math.Round(dStartTimeAfterProcessMove + oProcess.dTime, 5) Then
                            CheckProcessAssemblySequence = False
                        Else
                            Return True
                        End If
                    End If
                Else
                    CheckProcessAssemblySequence = False
                End If
            End If
        Next lIdx


    End Function
#End Region

    ''' <summary>
    ''' Loads this process into the shared dlgProcess form, read-only apart from the max-car box,
    ''' and shows or enables the master-planning boxes by logistics mode. In
    ''' LP_USE_MASTER_FOR_SAME_PARTS a master cannot switch to using a master, and a non-master may
    ''' only when a same-process relation exists.
    ''' </summary>
    Public Function ShowAVODialog() As enumReturnValue
        dlgProcess.LoadData(Me)
        dlgProcess.SetReadOnly(True)
        dlgProcess.chkMaxCar.Enabled = True
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_INDIVIDUAL
                dlgProcess.chkMasterForMaterialPlanning.Visible = False
                dlgProcess.chkUseMasterForMatPlanning.Visible = False
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS
                If m_bIsMasterProcessForMaterialPlanning Then
                    dlgProcess.chkUseMasterForMatPlanning.Enabled = False
                Else
                    If HasIdenticalProcess() Then
                        dlgProcess.chkUseMasterForMatPlanning.Enabled = True
                    Else
                        dlgProcess.chkUseMasterForMatPlanning.Enabled = False
                    End If
                End If
            Case enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                dlgProcess.chkUseMasterForMatPlanning.Visible = False
                dlgProcess.chkMasterForMaterialPlanning.Visible = False
            Case Else
                dlgProcess.chkMasterForMaterialPlanning.Visible = False
                dlgProcess.chkUseMasterForMatPlanning.Visible = False
        End Select
        gShowDialog(dlgProcess)

        ' The dialog's Tag decides the result: empty gives RV_FALSE, "UNDO" gives RV_UNDO, "OK"
        ' saves and gives RV_TRUE only if SaveData succeeds, and any other Tag hits gDebugStop and
        ' gives RV_TRUE. The form is closed in every case.
        If dlgProcess.Tag = "" Then
            ShowAVODialog = enumReturnValue.RV_FALSE
        ElseIf dlgProcess.Tag = "UNDO" Then
            ShowAVODialog = enumReturnValue.RV_UNDO
        ElseIf dlgProcess.Tag = "OK" Then
            If dlgProcess.SaveData() Then

                ShowAVODialog = enumReturnValue.RV_TRUE
            Else
                ShowAVODialog = enumReturnValue.RV_FALSE
            End If
        Else
            gDebugStop("")
            ShowAVODialog = enumReturnValue.RV_TRUE
        End If
        dlgProcess.Close()
    End Function
#Region "Check process and alternative processes with ordernumber scope"
    ''' <summary>
    ''' Weight is the successor weight (maximum or sum, see CalcSuccesorsWeight) plus the group time
    ''' dTotalTimeAlternativeProcs. If a successor still holds the -10000.0 marker the result is
    ''' that marker. Example: successors weighted 30 and 40 with group time 12 give 52 when bIsMax
    ''' is set and 82 when it is not.
    ''' </summary>
    Public Function CalcWeight(ByRef bIsMax As Boolean) As Double
        'error value in alternative processes
        Dim dRet As Double = -10000.0
        Dim dTempWeight As Double = 0
        dTempWeight = CalcSuccesorsWeight(bIsMax)
        If dTempWeight = -10000.0 Then
            dRet = -10000.0
        Else
            dRet = dTempWeight + dTotalTimeAlternativeProcs
        End If
        CalcWeight = dRet
    End Function

    ''' <summary>
    ''' Totals the dTime of this process and all its alternatives and writes the total into
    ''' dTotalTimeAlternativeProcs of this process and of every alternative, so the group shares one
    ''' value. Example: own dTime 8 plus alternatives 5 and 7 gives 20 on all three. It only runs
    ''' while m_TotalProcTime holds -10000.0, the value ResetAlternativeProcsTime writes.
    ''' </summary>
    Public Sub SetAlternativeProcsTime()

        Dim dTotalAltTime As Double = 0.0
        Dim collAltProcs As CD_ProcessColl = Nothing
        Dim oAltProc As CD_Process

        'Evaluated already? Return existing values
        If Not m_TotalProcTime = -10000.0 Then
            Exit Sub
        End If
        collAltProcs = GetAlternativeProc()
        'Handle buffer
        If IsNothing(GetCollAlternativeProcesses) Then
            SetCollAlternativeProcesses(collAltProcs)
        End If
        'Calc Time
        For Each oAltProc In collAltProcs
            dTotalAltTime += oAltProc.dTime
        Next

        'total time all processes with ordnumber
        dTotalTimeAlternativeProcs = dTime + dTotalAltTime

        'Set total time for all alternative processes
        For Each oAltProc In collAltProcs
            oAltProc.dTotalTimeAlternativeProcs = dTotalTimeAlternativeProcs
        Next

    End Sub

    Public Sub ResetAlternativeProcsTime()
        m_TotalProcTime = -10000.0
    End Sub

    ''' <summary>
    ''' Iterates direct successors only; with no successors the result is 0, so a sink's weight is
    ''' just its group time.
    ''' </summary>
    Private Function CalcSuccesorsWeight(ByRef bIsMax As Boolean) As Double
        'error value in successors processes
        Dim dRet As Double = 0.0
        Dim collSuccesorProcs As CD_ProcessColl

        collSuccesorProcs = GetSuccessors()
        For Each oSuccesorProc As CD_Process In collSuccesorProcs
            If oSuccesorProc.dWeighttime = -10000.0 Then
                Return -10000.0
            Else
                If bIsMax Then
                    If oSuccesorProc.dWeighttime > dRet Then
                        dRet = oSuccesorProc.dWeighttime
                    End If
                Else
                    dRet += oSuccesorProc.dWeighttime
                End If
            End If
        Next oSuccesorProc 'End For succesor procs
        CalcSuccesorsWeight = dRet
    End Function
#End Region

#Region "Collecting CD_Processes"
    ''' <summary>
    ''' Direct predecessors of this process plus the predecessors of each alternative. An
    ''' alternative's predecessors are added only while the alternative itself is not in the result,
    ''' and each predecessor at most once.
    ''' </summary>
    Public Function GetPredecessors() As CD_ProcessColl
        'First I collect proc predecessors
        Dim Numbers As New CD_ProcessColl()
        For Each oRelation As CDR_Process In collProcessRelations
            If oRelation.oIn.sOID = sOID Then
                If oRelation.eRelationType = enumRelation.REL_Adjacent _
                Or oRelation.eRelationType = enumRelation.REL_Normalrelation _
                Then
                    Numbers.AddReference(oRelation.oOut, -1, False)
                End If
            End If
        Next oRelation

        'Secnd I collect all predecessors processes wih same ordernummer
        For Each oLinkToSameProcProd As CD_Process In GetAlternativeProc()
            For Each oRelation As CDR_Process In oLinkToSameProcProd.collProcessRelations
                If oRelation.oIn.sOID = oLinkToSameProcProd.sOID Then
                    If oRelation.eRelationType = enumRelation.REL_Adjacent _
                    Or oRelation.eRelationType = enumRelation.REL_Normalrelation _
                    Then
                        'No doubles
                        If Not Numbers.IsItem(oLinkToSameProcProd.sOID) Then
                            'omit doubles
                            If Not Numbers.IsItem(oRelation.oOut.sOID) Then
                                Numbers.AddReference(oRelation.oOut, -1, False)
                            End If
                        End If 'not from the same ordernummer
                    End If
                End If 'iname is proc
            Next oRelation 'next relation
        Next
        'Return a list of proc with one and the same ordernummer
        Return Numbers
    End Function

    ''' <summary>
    ''' Direct successors only, through adjacent or normal relations where this process is oOut;
    ''' unlike GetPredecessors, alternatives' successors are not added.
    ''' </summary>
    Public Function GetSuccessors() As CD_ProcessColl
        Dim Numbers As New CD_ProcessColl()
        For Each oRelation As CDR_Process In collProcessRelations
            If oRelation.oOut.sOID = sOID Then
                If oRelation.eRelationType = enumRelation.REL_Adjacent _
                Or oRelation.eRelationType = enumRelation.REL_Normalrelation _
                Then
                    Numbers.AddReference(oRelation.oIn, -1, False)
                End If
            End If
        Next oRelation 'next relation
        Return Numbers
    End Function

    ''' <summary>
    ''' Backward pass from the sinks: a node is weighted only while its weight still holds the
    ''' -10000.0 marker and all its successors are weighted; otherwise CalcWeight returns the marker
    ''' and the node waits for a later visit from another successor. Callers must set every
    ''' dWeighttime to -10000.0 first, or nodes are skipped as already weighted.
    ''' </summary>
    Public Sub WeightNodeAndPredecessors(ByVal bIsMax As Boolean)
        'to avoid double calculation
        Dim dWeighttime As Double
        Dim collPred As CD_ProcessColl
        If Me.dWeighttime <> -10000.0 Then Exit Sub

        dWeighttime = CalcWeight(bIsMax)
        If dWeighttime <> -10000.0 Then
            Me.dWeighttime = dWeighttime

            'Local Max for all process with same ordernummer
            For Each oProcess As CD_Process In GetAlternativeProc()
                ' Example: this node weighs 40, one alternative 55 and another is still
                ' unweighted. The group maximum 55 goes to this node and the 55 one, while the
                ' unweighted alternative keeps its marker and is weighted on its own visit.
                If oProcess.dWeighttime > dWeighttime Then
                    dWeighttime = oProcess.dWeighttime
                End If
            Next
            'Set weightime for all alternative processes which have the same dVNT
            For Each oProcess As CD_Process In GetAlternativeProc()
                If Not oProcess.dWeighttime = -10000.0 Then
                    oProcess.dWeighttime = dWeighttime
                End If
            Next

            collPred = GetPredecessors()
            For Each oProcess As CD_Process In collPred
                oProcess.WeightNodeAndPredecessors(bIsMax)
            Next
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Depth-first walk over outlinks (all types but same-process and alternative) that detects
    ''' cycles and repairs station linkage. Meeting a successor that is checked but not scanned
    ''' means a cycle; it is reported and False unwinds the whole walk. colStack holds linked
    ''' processes on the current path, and finished nodes leave collProCopy, so whatever remains
    ''' there was never finished.
    ''' </summary>
    Public Function ScanOutlinks(ByRef collProCopy As CD_ProcessColl, ByRef colStack As Collection) As Boolean

        bChecked = True

        ' GetOutlinks builds a new collection on every call, here once for the bound and once per
        ' item, so the relation list must not change during the walk.
        For iIdx As Short = 1 To Me.GetOutlinks(True).Count
            Dim oProcess As CD_Process
            Dim sError As String
            Dim sMsg As String
            Dim oMaxStationTo As CD_Process

            oProcess = Me.GetOutlinks(True).Item(iIdx)

            'if process is scanned and checked --> there is a cylce in simultaion planing
            If Not oProcess.bScanned Then
                If oProcess.bChecked Then
                    sError = gFPrint(TT("There is a cycle at Process %1, %2"), oProcess.sNR, oProcess.sName)
                    gDebugMsgBox(sError)
                    Return False
                End If
                ' check station liage: stationto process can be max station from of its successors
                If Not (oProcess.lStatFrom = 0 And oProcess.lStatTo = 0) Then
                    ' Compares the successor's upper bound with the lower bound of the linked
                    ' process on top of the stack. Example: top lStatFrom 12 and successor lStatTo
                    ' 9 clear both of the successor's bounds after a message.
                    If Not colStack.Count = 0 Then
                        oMaxStationTo = CType(colStack.Item(colStack.Count), CD_Process)
                        If oProcess.lStatTo > 0 And oProcess.lStatTo < oMaxStationTo.lStatFrom Then
                            sMsg = gFPrint(TT("Error in station linkage of process %1!"), oProcess.sNR)
                            MsgBox(gFPrint("%1%2%3%4%5", sMsg, vbCrLf, TT("The station link of the predecessor is larger than that of the successor."), vbCrLf, TT("The station link of this process will be deleted!")))
                            oProcess.lStatFrom = 0
                            oProcess.lStatTo = 0
                        End If
                    End If
                    ' A lower bound above 500 is rejected the same way, clearing both bounds.
                    If oProcess.lStatFrom > 500 Then
                        sMsg = gFPrint(TT("Error in station linkage of process %1!"), oProcess.sNR)
                        MsgBox(gFPrint("%1%2%3%4%5", sMsg, vbCrLf, TT("The station binding is larger than 500."), vbCrLf, TT("The station link of this process will be deleted!")))
                        oProcess.lStatFrom = 0
                        oProcess.lStatTo = 0
                    End If
                End If

                ' Tightens the stack top's upper bound to the successor's and pushes the
                ' successor. Example: top lStatTo 20 and successor lStatTo 15 set the top to 15.
                If Not (oProcess.lStatFrom = 0 And oProcess.lStatTo = 0) And IsSomething(oMaxStationTo) Then
                    ' min station from must be min satation to of its successors
                    If oProcess.lStatTo > 0 And oMaxStationTo.lStatTo > oProcess.lStatTo Then
                        oMaxStationTo.lStatTo = oProcess.lStatTo
                    End If

                    colStack.Add(oProcess)
                End If

                If Not oProcess.ScanOutlinks(collProCopy, colStack) Then
                    Return False
                End If
            End If

        Next
        ' reset min station to value
        If Not (lStatFrom = 0 And lStatTo = 0) And Not colStack.Count = 0 Then
            colStack.Remove(colStack.Count)
        End If

        If collProCopy.IsItem(sOID) Then
            collProCopy.Remove(sOID)
        End If
        bScanned = True
        Return True
    End Function

    ''' <summary>
    ''' Checks everything that can go wrong or cause an error and sets error objects flags.
    ''' Combined checks are being done in advance in CV_ViewPlanningTable.vb
    ''' </summary>
    ''' <param name="dBeginTime">Where should this procss start within it's work plan</param>
    ''' <param name="oWorkplace">workplace where this process is running</param>
    ''' <param name="oError">Error object, depending on errors, flags are being set</param>
    ''' <returns>true if error has been detected</returns>
    ''' <remarks>Possible errors in logistic planning are not being tested here.</remarks>
    Friend Function CheckError(ByRef dBeginTime As Double, ByRef oWorkplace As CD_Workplace, ByRef oError As C_Error, ByRef collErrorIn As Collection, ByRef collErrorOut As Collection, Optional ByRef bReset As Boolean = True) As Boolean
        oCCallStack.Add("CD_Process::CheckError")
        If bReset Then
            oError.Reset()
        End If

        CheckError = False
        ' Any runtime error jumps to the handler at the end, which reports it; flags set before
        ' the error stay set and the result keeps what was already determined.
        On Error GoTo ERR_Handler
        'Diff Type
        If Not oFeature.IsPMS Then
            ' And binds tighter than Or: a manual station with an automatic process, or an
            ' automatic station with a manual one, is a type error. Skipped in PMS mode, like the
            ' work-area test.
            If oWorkplace.oStation.Processtype = enumStationType.ST_MANU And bAuto Or oWorkplace.oStation.Processtype = enumStationType.ST_AUTO And Not bAuto Then
                oError.bTyp = True
                CheckError = True
            End If
        End If
        'Diff Area
        If Not oFeature.IsPMS Then
            If oWorkplace.oWorkArea.IsOverlapping(oWorkArea) = False Then
                oError.bWorkarea = True
                CheckError = True
            End If
        End If
        'stationlinkage
        If HasStationLinkeage() Then
            ' The station number must lie within lStatFrom to lStatTo, where an lStatTo of 0 means
            ' no upper bound. Example: bounds 3 to 5 flag station 6 and station 2.
            If (lStatTo > 0 And oWorkplace.oStation.GetStationNumber(True) > lStatTo) Or oWorkplace.oStation.GetStationNumber(True) < lStatFrom Then
                CheckError = True
                oError.bStationLinkeage = True
            End If
        End If

        'Process sequence in workplace
        If Not CheckSequence(dBeginTime, collErrorIn, collErrorOut) Then
            CheckError = True
            If collErrorIn.Count > 0 Then
                oError.bSequenceIn = True
            End If
            If collErrorOut.Count > 0 Then
                oError.bSequenceOut = True
            End If
        End If

        If oContainerBunch IsNot Nothing Then
            If oContainerBunch.collMaterialRelation.Count > 0 Then
                Dim bCountFrom As enumSide = enumSide.S_NOTHING
                Dim oMatRelation As CD_MaterialRelation

                'Are the material relations on the same side?
                For Each oMatRelation In oContainerBunch.collMaterialRelation
                    ' Finds whether all relations share a side: the first side seen is kept, and a
                    ' different later side turns it into S_BOTH. A relation on S_NOTHING keeps the
                    ' search open, and if every relation is on S_NOTHING the Case Else branch is
                    ' reached.
                    If bCountFrom = enumSide.S_NOTHING Then
                        bCountFrom = oMatRelation.eSide
                    ElseIf Not bCountFrom = oMatRelation.eSide Then
                        bCountFrom = enumSide.S_BOTH
                        Exit For
                    End If
                Next oMatRelation
                Select Case bCountFrom
                    Case enumSide.S_LEFT
                        ' The parameter oWorkplace shadows the property, so Me.oWorkplace here is
                        ' where the process is currently placed, which can differ from the
                        ' workplace being checked.
                        If Me.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).CheckError() Then
                            oError.bMaterial = True
                            CheckError = True
                        End If
                    Case enumSide.S_RIGHT
                        If Me.oWorkplace.oStation.oContainerArea(enumSide.S_RIGHT).CheckError() Then
                            oError.bMaterial = True
                            CheckError = True
                        End If
                    Case enumSide.S_BOTH
                        If Me.oWorkplace.oStation.oContainerArea(enumSide.S_LEFT).CheckError Or Me.oWorkplace.oStation.oContainerArea(enumSide.S_RIGHT).CheckError Then
                            oError.bMaterial = True
                            CheckError = True
                        End If
                    Case Else
                        gDebugStop("This case must not happen!!")
                End Select
                'All Containers must be placed in the same station
                For Each oMatRelation In oContainerBunch.collMaterialRelation
                    ' A container placed in another station's area is an error unless it has a
                    ' fixed position or reports no container.
                    If IsSomething(oMatRelation.oContainerArea) Then
                        If Not oMatRelation.oContainerArea.oStation.sOID = Me.oWorkplace.oStation.sOID And Not oMatRelation.bFixPos Then
                            If oMatRelation.HasContainer() Then
                                oError.bMaterial = True
                                CheckError = True
                            End If
                        End If
                    End If
                Next oMatRelation

            End If
        End If

        'Error Description in Logistic Data tab
        If oFeature.IsFeatureSet(enumFeature.F_SHOW_PROC_NR_AND_AP_NAME) Then
            If oContainerBunch IsNot Nothing Then
                If oContainerBunch.collMaterialRelation.Count > 0 Then
                    If Not oContainerBunch.IsPlanningFinished Then
                        oError.bMaterialPlanning = True
                        CheckError = True
                    End If
                End If
            End If
        End If

        'lock status is not an error
        If Not (oWorkplace.LockStatus = enumLockStatus.SS_OPEN Or oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE) Then
            oError.bWorkplaceLock = True
        End If

        If Not GetMehrMann() Is Nothing Then
            ' Mehrmann partners must start at exactly the same absolute time; the comparison is
            ' exact on the five-decimal values GetStartTime returns.
            If Not GetStartTime(True) = GetMehrMann.GetStartTime(True) Then
                oError.bMehrmann = True
                CheckError = True
            End If
        End If

        ' The work height is rounded half to even by CInt before the station's height setting is
        ' matched.
        If Not Me.oWorkplace.oStation.oHeight.Matches(CInt(dWorkHeight)) Then
            oError.bHeight = True
            CheckError = True
        End If

        ' Same processes in other variants must sit on the same workplace; this flag, like the
        ' alternative-process flag below, leaves the return value unchanged.
        For Each oSameProcessInVariant As CD_Process In GetSameProcsInVariants()
            If oSameProcessInVariant.IsBalanced() Then
                If oSameProcessInVariant.oWorkplace.sOID <> Me.oWorkplace.sOID Then
                    oError.bSameProcessInVariant = True
                    Exit For
                    'Exit error checking since more than one error would be obscuring
                End If
            End If
        Next

        'no Max Car? Synchronize with all running parralel processes 
        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
            For Each oProcess As CD_Process In GetAlternativeProc()
                If oProcess.IsBalanced Then
                    If oProcess.oWorkplace.sOID <> Me.oWorkplace.sOID Then
                        oError.bAlternativeProc = True
                        Exit For
                        'Exit error checking since more than one error would be obscuring
                    End If
                End If
            Next
        End If

        ' With enhanced logistics and a mode other than LP_USE_MASTER_FOR_SAME_PARTS, a placed
        ' same process in another variant that has material and sits in this station flags
        ' duplicate parts when neither of the two defers to a master, meaning each is a master or
        ' does not use one. The return value is unchanged.
        If Not oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Then
            If HasMaterial() Then
                If oFeature.IsFeatureSet(enumFeature.F_ENHANCED_LOGISTICS) _
                    And Not oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS Then

                    For Each oProcess As CD_Process In GetSameProcsInVariants()
                        If oProcess.IsBalanced AndAlso oProcess.HasMaterial Then
                            If oProcess.oWorkplace.oStation.sOID = Me.oWorkplace.oStation.sOID Then
                                If (oProcess.bIsMasterProcessForMaterialPlanning Or Not oProcess.bUseMasterProcessForMaterialPlanning) _
                                    And (bIsMasterProcessForMaterialPlanning Or Not bUseMasterProcessForMaterialPlanning) Then

                                    oError.bDuplicatePartsForSameProc = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

' Normal flow also reaches this label; Err.Number is then 0 and nothing is reported, and the
' call-stack entry is popped on both paths.
ERR_Handler:
        If Err.Number <> 0 Then
            gReportError("CD_Process::CheckError", Err.Number, Err.Description, False, 16, "")
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Runs the sequence check at a simulated start. When predecessors conflict, the start is
    ''' pushed to the latest end among conflicting predecessors in a different workplace of the same
    ''' station, with neither end marked bSimRemoved, and those relations leave collErrorIn.
    ''' dSimBeginTime is ByRef, so the caller receives the shifted start; the check then runs again,
    ''' appending to the same collections.
    ''' </summary>
    Public Function SimMoveMyself(ByRef oNewWorkplace As CD_Workplace, ByRef dSimBeginTime As Double, ByRef collErrorIn As Collection, ByRef collErrorOut As Collection) As Boolean
        oCCallStack.Add("CD_Process::SimMoveMyself")

        Dim oError As C_Error = New C_Error
        Dim oParallelProcessRelation As CDR_Process
        Dim oParallelProcess As CD_Process
        Dim lIdx2 As Short = 1
        Dim dTimeInNewWorkplace As Double
        Dim bOK As Boolean
        ' bOK is True when the first check found conflicts.
        bOK = Not CheckSequence(dSimBeginTime, collErrorIn, collErrorOut)

        If bOK Then

            If Not collErrorIn.Count = 0 Then
                dTimeInNewWorkplace = dSimBeginTime
                Do While lIdx2 <= collErrorIn.Count
                    oParallelProcessRelation = collErrorIn.Item(lIdx2)
                    oParallelProcess = oParallelProcessRelation.oOut
                    If Not oParallelProcessRelation.oOut.bSimRemoved And Not oParallelProcessRelation.oIn.bSimRemoved Then
                        If oParallelProcessRelation.oOut.oWorkplace.oStation Is oParallelProcessRelation.oIn.oWorkplace.oStation Then
                            If Not oParallelProcessRelation.oOut.oWorkplace Is oParallelProcessRelation.oIn.oWorkplace Then

                                'Find time in new workplace
                                If oParallelProcess.GetStartTime(True) + oParallelProcess.dTime > dTimeInNewWorkplace Then
                                    dTimeInNewWorkplace = oParallelProcess.GetStartTime(True) + oParallelProcess.dTime
                                    ' Removing item lIdx shifts the later items down, so the index
                                    ' steps back to revisit the same position.
                                    collErrorIn.Remove(lIdx2)
                                    lIdx2 -= 1
                                End If
                            End If
                        End If
                    End If
                    lIdx2 += 1
                Loop
                dSimBeginTime = dTimeInNewWorkplace

            End If
        End If

        CheckSequence(dSimBeginTime, collErrorIn, collErrorOut)
        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Sets identity and name fields and binds the container bunch to this process. Data set and
    ''' variant are replaced only when non-null values are given, so a later Init with Nothing keeps
    ''' the earlier references.
    ''' </summary>
    Public Function Init(ByVal sOID As String, ByVal sOIDReal As String, ByRef oCDData As CD_Data, Optional ByRef sName As String = "", Optional ByRef sNrMain As String = "", Optional ByRef bCloning As Boolean = False, Optional ByRef oPV As CD_ProductVariant = Nothing) As Boolean
        m_sOID = sOID
        m_sOIDReal = sOIDReal
        m_sName = sName
        m_sNrMain = sNrMain
        If IsSomething(oCDData) Then
            m_oCDData = oCDData
        End If
        m_oContainerBunch.Init("", "", Me, bCloning)
        If IsSomething(oPV) Then
            m_oProductVariant = oPV
        End If

    End Function

    ''' <summary>
    ''' Returns True, meaning a problem, when CheckProcessAssemblySequence rejects the current
    ''' absolute start, which includes a process with no assembly relations.
    ''' </summary>
    Public Function CheckProcessMovement(ByRef bCheckOutsideError As Boolean, ByRef oError As C_Error, ByRef bReportError As Boolean, Optional ByRef bReset As Boolean = True) As Boolean
        Dim collInErrors As Collection
        Dim collOutErrors As Collection
        Dim oRel As CDR_Process
        Dim bSequenceInside As Boolean
        Dim lIdx As Short
        CheckProcessMovement = False

        If Not CheckProcessAssemblySequence(GetStartTime(True)) Then
            CheckProcessMovement = True
        End If

    End Function

    ''' <summary>
    ''' Prüft, ob die Prozessfolge auf der Workplan OK ist
    ''' </summary>
    ''' <returns>True, wenn alles OK</returns>
    ''' <remarks>Diese Routine funktioniert eigentlich nicht mehr, weil wir bei der Code-Vorwahl keine konkrete 
    ''' Workplan angeben => Feststlleung erst vor dem Einplanen möglich!?</remarks>
    Public Function AcceptErrors(ByRef bCheckOutsideError As Boolean, ByRef oError As C_Error, ByRef bReportError As Boolean, Optional ByRef bReset As Boolean = True) As Boolean
        Dim oRel As CDR_Process
        Dim collIn As New Collection
        Dim collOut As New Collection
        Dim bSequenceInside As Boolean = False
        Dim lIdx As Short

        AcceptErrors = False

        If oFeature.IsPMS Then
            If Not IsSomething(oWorkplace) Then
                Return True
            End If
        End If

        If CheckError(GetStartTime(True), oWorkplace, oError, collIn, collOut, bReset) Then
            If collIn.Count <> 0 Or collOut.Count <> 0 Then
                'Process movement inside a work place is allowed!
                lIdx = 1
                Do While lIdx <= collIn.Count
                    oRel = collIn.Item(lIdx)
                    If oRel.oOut.oWorkplace.sOID = oRel.oIn.oWorkplace.sOID Then
                        bSequenceInside = True
                        collIn.Remove(lIdx)
                        lIdx -= 1
                    End If
                    lIdx += 1
                Loop

                lIdx = 1
                Do While lIdx <= collOut.Count
                    oRel = collOut.Item(lIdx)
                    If oRel.oOut.oWorkplace.sOID = oRel.oIn.oWorkplace.sOID Then
                        bSequenceInside = True
                        collOut.Remove(lIdx)
                        lIdx -= 1
                    End If
                    lIdx += 1
                Loop

                'should be called after old process has been repositioned in inside workplace
                If collIn.Count = 0 And collOut.Count = 0 Then
                    oError.bSequenceIn = False
                    oError.bSequenceOut = False
                End If
                If bSequenceInside Then
                    oError.bSequenceInside = True
                End If
            End If

            ' This runs before bCheckOutsideError clears the flags, so moved processes are
            ' discarded even when outside conflicts are ignored afterwards.
            If oError.bSequenceIn Or oError.bSequenceOut Or oError.bSequenceInside Then
                oCViewController.collMovedProcesses.RemoveAll()
            End If


            If Not bCheckOutsideError Then
                oError.bSequenceIn = False
                oError.bSequenceOut = False
            End If

            ' When reporting, remaining errors go to oCApp.ReportError, whose answer decides the
            ' result; without remaining errors, or without reporting, the result is True.
            If bReportError Then
                If oError.HasError(False) Then
                    If oCApp.ReportError(oError) Then
                        AcceptErrors = True
                    End If
                Else
                    AcceptErrors = True
                End If
            Else
                AcceptErrors = True
            End If
        Else
            AcceptErrors = True
        End If
    End Function
    ''' <summary>
    ''' Return starttime of process if the previous processes are balanced with maxcar true
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function dGetMaxTimeStartTime() As Double
        Dim lIdx1 As Short
        Dim dTimeInsertPosition As Integer
        Dim oWorkPlan As CD_Workplace = oWorkplace
        dGetMaxTimeStartTime = 0.0
        dTimeInsertPosition = oWorkPlan.GetSequenceNumber(Me)
        For lIdx1 = 1 To dTimeInsertPosition - 1
            If oWorkPlan.GetRWPListBysOID(oProductVariant.sOID).colProcessWorkplace(lIdx1).oProcess.bIsMaxCarProcess Then
                dGetMaxTimeStartTime += oWorkPlan.GetRWPListBysOID(oProductVariant.sOID).colProcessWorkplace(lIdx1).oProcess.dMaxTime
            End If
        Next lIdx1
        Return Math.Round(dGetMaxTimeStartTime, 5)
    End Function


    Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        Return m_sOIDReal
    End Function

    ''' <summary>
    ''' Checks for links in outlink path to wrong mehrmann process
    ''' </summary>
    ''' <param name="oMehrmann">Mehrmann process which should not be in outlink path</param>
    ''' <returns>true if there is path to wrong mehrmann process</returns>
    ''' <remarks></remarks>
    Public Function IsMehrmannInOutlinks(ByRef oMehrmann As CD_Process) As Boolean
        oCCallStack.Add("CD_Process.IsMehrmannInOutlinks")
        Dim oOutlink As CD_Process
        Dim colOutlinks As Collection
        For Each oOutlink In Me.GetOutlinks(True)
            If oOutlink.sOID = oMehrmann.sOID Then
                If Not GetMehrMann() Is Nothing Then
                    If GetMehrMann.sOID <> oMehrmann.sOID Then
                        IsMehrmannInOutlinks = True
                        oCCallStack.RemoveLast()
                        Exit Function
                    End If
                End If
            End If
            If oOutlink.IsMehrmannInOutlinks(oMehrmann) Then
                IsMehrmannInOutlinks = True
                oCCallStack.RemoveLast()
                Exit Function
            End If
        Next
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Adds a part keyed by sOID. A new OID creates a material relation and returns the new
    ''' material. For an existing OID with parts loaded per instance model, the quantity is added to
    ''' the existing material and bIsSamePart is set; otherwise the first assignment wins with a
    ''' warning. Both existing-OID paths return Nothing.
    ''' </summary>
    Public Function AddMaterial(ByVal sOID As String, ByVal sOIDReal As String, ByVal sName As String, ByVal sNameshort As String, ByVal dQuantity As Double, ByRef bIsSamePart As Boolean) As CD_Material
        Dim oNewMaterial As New CD_Material
        Dim oNewMatRelation As CD_MaterialRelation
        Dim sWarning As String
        ' A Static local in an instance method keeps one flag per process object, so the warning
        ' appears at most once per process for its lifetime.
        Static bAlreadyProcessed As Boolean

        bIsSamePart = False
        If oContainerBunch.collMaterialRelation.IsItemByMaterialID(sOID) Then

            oNewMatRelation = oContainerBunch.collMaterialRelation(sOID)
            If oGlobalSettings.bLoadPartsPerInstanceModel Then
                oNewMatRelation.oMaterial.SetQuantitiy(oNewMatRelation.oMaterial.dQuantity(False) + dQuantity)
                bIsSamePart = True
            Else
                oNewMaterial.TearDown()
                oNewMaterial = Nothing
                oNewMaterial = oNewMatRelation.oMaterial
                If oNewMaterial Is Nothing Then
                    Exit Function
                End If
                'nur 1 x meldung
                If Not bAlreadyProcessed Then
                    sWarning = gFPrint(TT("The part %4,%5,%6 was assigned multiply to the process %1, %2%3!"), sNR, m_sName, vbCrLf, oNewMaterial.sNumber, oNewMaterial.sName, vbCrLf) & vbCrLf & TT("Only the first assignment can be considered!")
                    MsgBox(sWarning, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TT("Errors at part assignment"))
                    bAlreadyProcessed = True
                End If
            End If
        Else
            oNewMatRelation = oContainerBunch.collMaterialRelation.Add(oNewMaterial, m_oContainerBunch, sOID)
            oNewMaterial.SetData(sOID, sOIDReal, sName, sNameshort, dQuantity, oNewMatRelation)
            AddMaterial = oNewMaterial
        End If


    End Function


    ''' <summary>
    ''' Position of the work-area centre in the frame chosen by eLevel: CT_NOTHING returns the raw
    ''' centre; CT_BODY scales it by body width and length as seen along the line (swapped unless
    ''' the body moves up or down); CT_STATION also centres the body in the default station.
    ''' Example: station length 6000, width-in-direction 4000 and centre X 50 give 1000 + 2000 =
    ''' 3000. Errors return Nothing.
    ''' </summary>
    Public Function pGeometryL(Optional ByRef eLevel As enumClassType = enumClassType.CT_NOTHING) As C_GeometryL
        On Error GoTo ERR_Handler
        Dim pCenter As typePoint
        Dim eSide As enumSide
        Dim lBodyWidthInDirection As Integer
        Dim lBodyLengthInDirection As Integer

        pGeometryL = New C_GeometryL
        eSide = oWorkArea.GetSide(pCenter)
        Select Case eLevel
            Case enumClassType.CT_NOTHING
                pGeometryL.X = oWorkArea.GetCenterOfGravity.X
                pGeometryL.Y = oWorkArea.GetCenterOfGravity.Y
            Case enumClassType.CT_BODY
                If oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_DOWN Or oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_UP Then
                    lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
                    lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
                Else
                    lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
                    lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
                End If
                pGeometryL.X = CInt(oWorkArea.GetCenterOfGravity.X / 100 * lBodyWidthInDirection)
                pGeometryL.Y = CInt(oWorkArea.GetCenterOfGravity.Y / 100 * lBodyLengthInDirection)
            Case enumClassType.CT_STATION
                If oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_DOWN Or oCDAta.oLine.eBodyDirection = enumBodyDirection.BD_UP Then
                    lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
                    lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
                Else
                    lBodyWidthInDirection = oCDAta.oCSettings.oWalkways.lBodyLength
                    lBodyLengthInDirection = oCDAta.oCSettings.oWalkways.lBodyWidth
                End If
                pGeometryL.X = CInt(((oCDAta.oCSettings.oProject.DefaultStationLength - lBodyWidthInDirection) / 2) + oWorkArea.GetCenterOfGravity.X / 100 * lBodyWidthInDirection)
                pGeometryL.Y = CInt(((oCDAta.oCSettings.oProject.DefaultStationWidth - lBodyLengthInDirection) / 2) + oWorkArea.GetCenterOfGravity.Y / 100 * lBodyLengthInDirection)
            Case Else
                ' An unknown level is reported but returns the new geometry with its initial
                ' coordinates, not Nothing.
                gReportError("CD_Process::pGeometryL", 9999, "Unbekannter enumClassType", False, 16, "")
        End Select
ERR_Exit:
        Exit Function
ERR_Handler:
        pGeometryL = Nothing
        If Err.Number <> 0 Then
            gReportError("CD_Process::pGeometryL", Err.Number, Err.Description, False, 16, "")
        End If
        Resume ERR_Exit
    End Function

    ''' <summary>
    ''' Without advanced material planning, moves the visible containers to the new workplace's
    ''' container area before the process moves and records every touched area in
    ''' listContainerAreasToUpdate for the caller to refresh. Without material it returns True with
    ''' nothing done; with fixed containers the user chooses, and Cancel returns False. Under
    ''' advanced planning it returns True and does nothing.
    ''' </summary>
    Public Function UpdateContainerOnMoveProcess(ByRef oNewWorkplace As CD_Workplace, ByRef listContainerAreasToUpdate As SortedList(Of String, CD_ContainerArea)) As Boolean
        UpdateContainerOnMoveProcess = True
        Dim oContainerAreaNew As CD_ContainerArea
        Dim oMatRelation As CD_MaterialRelation
        Dim bRemoveFixElements As Boolean
        Dim bHasFixElements As Boolean = False
        Dim nReturnValue As MsgBoxResult
        Dim oNextContainerArea As CD_ContainerArea
        Dim bIsInShelf As Boolean
        Dim eSide As enumSide

        If Not oFeature.IsAdvMatPlan Then
            If HasMaterial() Then
                For Each oMatRelation In oContainerBunch.collMaterialRelation
                    If oMatRelation.bFixPos Or oMatRelation.bFixSide Then
                        bHasFixElements = True
                    End If
                    ' Every relation is unmerged from its part bin, visible or not, before any
                    ' move.
                    oMatRelation.UpdateOldContatinerForMerge()
                    oMatRelation.UnMergePartBin()
                Next
            Else
                'do nothing
                Exit Function
            End If
            If bHasFixElements Then
                nReturnValue = MsgBox(gFPrint(TT("One or more parts bin of process '%1' have a fix position or a fix side."), sNR) + vbCrLf _
                            + TT("Shall these parts bins be moved too?"), MsgBoxStyle.YesNoCancel, TT("Move process"))
                ' Yes means move fixed containers too, expressed as bRemoveFixElements False; No
                ' sets it True.
                If nReturnValue = MsgBoxResult.Yes Then
                    bRemoveFixElements = False
                ElseIf nReturnValue = MsgBoxResult.No Then
                    bRemoveFixElements = True
                Else
                    UpdateContainerOnMoveProcess = False
                    Exit Function
                End If
            Else
                bRemoveFixElements = False
            End If
            oContainerAreaNew = oNewWorkplace.oStation.oContainerArea(oNewWorkplace.GetContainerAreaSide)
            If Not listContainerAreasToUpdate.ContainsValue(oContainerAreaNew) Then
                listContainerAreasToUpdate.Add(oContainerAreaNew.GetOIDWithStationSequenceNumber, oContainerAreaNew)
            End If

            For Each oMatRelation In oContainerBunch.collMaterialRelation
                If oMatRelation.bIsVisibleInContainerArea Then
                    If IsSomething(oMatRelation.oContainerArea) Then
                        If Not listContainerAreasToUpdate.ContainsValue(oMatRelation.oContainerArea) Then
                            listContainerAreasToUpdate.Add(oMatRelation.oContainerArea.GetOIDWithStationSequenceNumber, oMatRelation.oContainerArea)
                        End If
                        bIsInShelf = oMatRelation.bIsInShelf
                        ' Yes with a fixed position: the area following the old one is also
                        ' recorded when its start position is past 0, then the container moves to
                        ' the new area and loses both fix flags.
                        If oMatRelation.bFixPos And Not bRemoveFixElements Then
                            If Not listContainerAreasToUpdate.ContainsValue(oMatRelation.oContainerArea) Then
                                listContainerAreasToUpdate.Add(oMatRelation.oContainerArea.GetOIDWithStationSequenceNumber, oMatRelation.oContainerArea)
                            End If
                            oNextContainerArea = oMatRelation.oContainerArea.GetNextContainerArea
                            If IsSomething(oNextContainerArea) Then
                                oNextContainerArea = oMatRelation.oContainerArea.GetNextContainerArea
                                If oNextContainerArea.GetStartPosition > 0 Then
                                    If Not listContainerAreasToUpdate.ContainsValue(oNextContainerArea) Then
                                        listContainerAreasToUpdate.Add(oNextContainerArea.GetOIDWithStationSequenceNumber, oNextContainerArea)
                                    End If
                                End If
                            End If
                            oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                            oMatRelation.bFixPos = False
                            oMatRelation.bFixSide = False
                            oContainerAreaNew.AddMatRel(oMatRelation, False, True, True, False, True, True, True)
                            oMatRelation.ResetYCoordinate(oContainerAreaNew.eSide)
                        ElseIf oMatRelation.bFixSide Then
                            If bRemoveFixElements Then
                                If Not oMatRelation.bFixPos Then
                                    eSide = oMatRelation.eSide
                                    oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                                    oMatRelation.bFixSide = True
                                    oNewWorkplace.oStation.oContainerArea(eSide).AddMatRel(oMatRelation, False, True, True, False, True, True, True)
                                    oMatRelation.ResetYCoordinate(oContainerAreaNew.eSide)
                                End If
                            Else
                                oMatRelation.bFixSide = False
                                oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                                oContainerAreaNew.AddMatRel(oMatRelation, False, True, True, False, True, True, True)
                                oMatRelation.ResetYCoordinate(oContainerAreaNew.eSide)
                            End If
                        ElseIf Not oMatRelation.bFixPos And Not oMatRelation.bFixSide Then
                            'Reset all other containers to old code-Rule
                            oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
                            oContainerAreaNew.AddMatRel(oMatRelation, False, True, True, False, True, True, True)
                            oMatRelation.ResetYCoordinate(oContainerAreaNew.eSide)
                        End If
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Breaks references so the object graph can be released: tears down the container bunch and
    ''' every process relation, then drops data set, workplace relation, work area, old workplace,
    ''' graph position and attributes. Most methods read these fields without checks, so the process
    ''' cannot be used afterwards.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        TearDown = True
        Dim oMatRelation As CDR_Process
        If IsSomething(m_oContainerBunch) Then
            m_oContainerBunch.TearDown()
            m_oContainerBunch = Nothing
        End If
        m_oCDData = Nothing
        m_oWorkplaceRelation = Nothing
        m_oWorkArea = Nothing
        oOldWorkplace = Nothing
        pProcessGraphPosition = Nothing
        If IsSomething(m_collProcessRelations) Then
            For Each oMatRelation In m_collProcessRelations
                oMatRelation.TearDown()
            Next
            m_collProcessRelations = Nothing
        End If
        m_collProcessAttributes = Nothing
    End Function


    ''' <summary>
    ''' Transitive closure over REL_SameProcessInVariant, excluding this process. collAllSameProcs
    ''' is the visited set shared down the recursion; the outermost call creates it and clears it at
    ''' the end, so callers pass Nothing. Example: relations A to B and B to C give A the result B
    ''' and C even without an A to C relation.
    ''' </summary>
    Public Function GetSameProcsInVariants(Optional ByRef collAllSameProcs As CD_ProcessColl = Nothing) As CD_ProcessColl
        ' collctes all same procs, the given proc has relations to
        ' that are: all same procs with one relation to this one and each of them colleted with their other relations
        GetSameProcsInVariants = New CD_ProcessColl
        Dim oOtherProcessColl As CD_ProcessColl
        Dim bIsFirstProcess As Boolean
        Dim oOtherProc As CD_Process

        'for the first processon this collection
        If collAllSameProcs Is Nothing Then
            collAllSameProcs = New CD_ProcessColl
            bIsFirstProcess = True
        End If

        If Not collAllSameProcs.IsItem(sOID) Then
            collAllSameProcs.AddReference(Me, -1, False)
        End If

        For Each oRelation As CDR_Process In collProcessRelations
            If oRelation.eRelationType = enumRelation.REL_SameProcessInVariant Then
                oOtherProc = oRelation.GetRelatedObject(Me)
                If Not oOtherProc Is Nothing Then
                    Dim bIsAlreadyAdded As Boolean
                    If IsSomething(collAllSameProcs) Then
                        If collAllSameProcs.IsItem(oOtherProc.sOID) Then
                            bIsAlreadyAdded = True
                        Else
                            bIsAlreadyAdded = False
                        End If
                    Else
                        bIsAlreadyAdded = False
                    End If

                    If Not bIsAlreadyAdded Then
                        GetSameProcsInVariants.AddReference(oOtherProc, -1, False)

                        oOtherProcessColl = oOtherProc.GetSameProcsInVariants(collAllSameProcs)
                        For Each oProcess As CD_Process In oOtherProcessColl
                            If Not GetSameProcsInVariants.IsItem(oProcess.sOID) Then
                                GetSameProcsInVariants.AddReference(oProcess, -1, False)
                            End If
                        Next
                        oOtherProcessColl.RemoveAll()
                        oOtherProcessColl = Nothing
                    End If

                End If
            End If
        Next

        'if first object than clean collection from no null number here because we have to recalcualte it next time
        If bIsFirstProcess Then
            collAllSameProcs.RemoveAll()
            collAllSameProcs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Same closure with this process appended last.
    ''' </summary>
    Public Function GetAllSameProcs() As CD_ProcessColl
        'collect all processes with the same process id
        Dim collSameProcs As New CD_ProcessColl

        collSameProcs = GetSameProcsInVariants(Nothing)
        collSameProcs.AddReference(Me, -1, False)
        Return collSameProcs
    End Function


    ''' <summary>
    ''' Searches the process graphs of every variant, or only the variant with oPV's sequence
    ''' number, for a process whose sOID oCDataMan accepts as a same-process ID and maps back to
    ''' this sOID, skipping this process's own variant; returns True at the first hit.
    ''' </summary>
    Public Function HasSameProcess(Optional ByRef oPV As CD_ProductVariant = Nothing) As Boolean
        'Has the process no, or more or less or 1 sname process in a other variant which is balanced
        HasSameProcess = False
        Dim bHasSameProcInOtherVariant As Boolean = False

        For Each oVariant As CD_ProductVariant In Me.m_oCDData.colProductVariant
            bHasSameProcInOtherVariant = False
            If IsSomething(oPV) Then
                If oVariant.lSequenceNumber = oPV.lSequenceNumber Then
                    bHasSameProcInOtherVariant = True
                End If
            Else
                bHasSameProcInOtherVariant = True
            End If
            If bHasSameProcInOtherVariant Then
                For Each oProcessVar As CD_Process In oVariant.collProcessGraph
                    If oCDataMan.IsSameProcID(oProcessVar.sOID) _
                        AndAlso sOID = oCDataMan.GetOIDOfSameProcTempID(oProcessVar.sOID) _
                        And Not oProductVariant.lSequenceNumber = oVariant.lSequenceNumber Then

                        Return True
                    End If 'has the process the same ID
                Next 'next process
            End If 'has the variante a process in the same variant?
        Next 'nexvariant
    End Function

    ''' <summary>
    ''' True at the first REL_SameProcessInVariant relation, or with oPV, the first whose other end
    ''' belongs to a variant with oPV's sequence number. Only direct relations are examined, and the
    ''' other process's placement is not tested.
    ''' </summary>
    Public Function HasIdenticalProcess(Optional ByRef oPV As CD_ProductVariant = Nothing) As Boolean
        'Has the process no or more nonbalanced identical processe in an other variant
        'or one identical process which belongs to an other workplace
        HasIdenticalProcess = False
        For Each oRelation As CDR_Process In collProcessRelations
            If oRelation.eRelationType = enumRelation.REL_SameProcessInVariant Then
                Dim oIdenticalProcess As CD_Process
                If oRelation.oIn.sOID = sOID Then
                    oIdenticalProcess = oRelation.oOut
                Else
                    oIdenticalProcess = oRelation.oIn
                End If

                If IsSomething(oPV) Then
                    If oIdenticalProcess.oProductVariant.lSequenceNumber = oPV.lSequenceNumber Then
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' First placed process in the same-process closure, restricted to oPV by reference when given;
    ''' Nothing when none is placed. With several placed, the closure's order decides which one is
    ''' returned.
    ''' </summary>
    Public Function GetBalancedIdenticalProcess(Optional ByRef oPV As CD_ProductVariant = Nothing) As CD_Process
        'return the balanced identical process
        Dim oIdenticalProcess As CD_Process = Nothing
        Dim collIdenticalProcs As New CD_ProcessColl
        collIdenticalProcs = GetSameProcsInVariants(Nothing)
        For Each oProcess As CD_Process In collIdenticalProcs
            If IsSomething(oProcess.oWorkplace) Then
                If IsSomething(oPV) Then
                    If (oProcess.oProductVariant Is oPV) Then
                        'nur das teil zurückgeben, das in der variante ist für die gewünschte
                        oIdenticalProcess = oProcess
                        Exit For
                    End If
                Else
                    oIdenticalProcess = oProcess
                    Exit For
                End If
            End If
        Next
        collIdenticalProcs.RemoveAll()
        collIdenticalProcs = Nothing
        Return oIdenticalProcess
    End Function

    ''' <summary>
    ''' Returns the balanced identical process for oPV only when it sits on exactly this workplace
    ''' by reference; otherwise the function returns Nothing.
    ''' </summary>
    Public Function GetIdenticalProcessInWorkplace(ByVal oPV As CD_ProductVariant, ByVal oWorkplace As CD_Workplace) As CD_Process
        Dim oIdenticalProcess As CD_Process
        oIdenticalProcess = GetBalancedIdenticalProcess(oPV)
        If IsSomething(oIdenticalProcess) Then
            If oIdenticalProcess.oWorkplace Is oWorkplace Then
                Return oIdenticalProcess
            End If
        End If
    End Function
    ''' <summary>
    ''' Same closure logic as GetSameProcsInVariants, over REL_IsAlternative relations: every
    ''' process reachable through alternative links, excluding this one.
    ''' </summary>
    Public Function GetAlternativeProc(Optional ByRef collAllAlternativeProcs As CD_ProcessColl = Nothing) As CD_ProcessColl
        'collect all processes with the same process id
        GetAlternativeProc = New CD_ProcessColl
        Dim bIsFirstProcess As Boolean
        Dim oOtherProcessColl As CD_ProcessColl

        'for the first processon this collection
        If collAllAlternativeProcs Is Nothing Then
            collAllAlternativeProcs = New CD_ProcessColl
            bIsFirstProcess = True
        End If

        If Not collAllAlternativeProcs.IsItem(sOID) Then
            collAllAlternativeProcs.AddReference(Me, -1, False)
        End If

        For Each oRelation As CDR_Process In collProcessRelations
            If oRelation.eRelationType = enumRelation.REL_IsAlternative Then
                Dim oOtherProc As CD_Process = oRelation.GetRelatedObject(Me)
                If Not oOtherProc Is Nothing Then

                    Dim bIsAlreadyAdded As Boolean
                    If IsSomething(collAllAlternativeProcs) Then
                        If collAllAlternativeProcs.IsItem(oOtherProc.sOID) Then
                            bIsAlreadyAdded = True
                        Else
                            bIsAlreadyAdded = False
                        End If
                    Else
                        bIsAlreadyAdded = False
                    End If

                    If Not bIsAlreadyAdded Then
                        If Not GetAlternativeProc.IsItem(oOtherProc.sOID) Then
                            GetAlternativeProc.AddReference(oOtherProc, -1, False)
                        End If
                        oOtherProcessColl = oOtherProc.GetAlternativeProc(collAllAlternativeProcs)
                        For Each oProcess As CD_Process In oOtherProcessColl
                            If Not GetAlternativeProc.IsItem(oProcess.sOID) Then
                                GetAlternativeProc.AddReference(oProcess, -1, False)
                            End If
                        Next
                        oOtherProcessColl.RemoveAll()
                        oOtherProcessColl = Nothing
                    End If
                End If
            End If
        Next

        'if first object than clean collection from no null number here because we have to recalcualte it next time
        If bIsFirstProcess Then
            collAllAlternativeProcs.RemoveAll()
            collAllAlternativeProcs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Copies changed data from Me into oExistingProcess, which must have the same sOID and
    ''' sOIDReal; a mismatch only triggers gDebugStop and returns False. Doubles count as changed
    ''' only beyond 0.001. Any copy sets the returned flag; a change in dCodeweight or dMaxTime also
    ''' marks the existing process's time as changed and registers its station with oCDAta.
    ''' </summary>
    Public Function CompareAndCopy(ByRef oExistingProcess As CD_Process) As Boolean
        Dim bChanged As Boolean = False
        Dim bRet As Boolean = False

        With oExistingProcess
            If m_sOIDReal <> .sOIDReal Then
                gDebugStop("CompareAndCopy: processes differ real")
            ElseIf m_sOID <> .sOID Then
                gDebugStop("CompareAndCopy: processes differ")
            Else
                ' Statements after the colons belong to the single-line If, so the flag is set
                ' only when the value differs.
                If sNrPrefix <> .sNrPrefix Then .sNrPrefix = m_sNrPrefix : bChanged = True

                If sNrMain <> .sNrMain Then .sNrMain = m_sNrMain : bChanged = True
                If m_sName <> .sName Then .sName = m_sName : bChanged = True
                ' Example: 10.0000 against 10.0008 counts as equal under the 0.001 tolerance,
                ' while 10.002 is copied and marks a time change.
                If Math.Abs(m_dCodeWeight - .dCodeweight) > 0.001 Then .dCodeweight = m_dCodeWeight : bRet = True : bChanged = True
                If Math.Abs(m_dAVO_WS - .dValueAdding) > 0.001 Then .dValueAdding = m_dAVO_WS : bChanged = True
                If m_sCoderule <> .sCoderule Then .sCoderule = m_sCoderule : bChanged = True
                If m_bAuto <> .bAuto Then .bAuto = m_bAuto : bChanged = True
                If m_lStationFrom <> .lStatFrom Then .lStatFrom = m_lStationFrom : bChanged = True
                If m_lStationTo <> .lStatTo Then .lStatTo = m_lStationTo : bChanged = True

                If IsSomething(m_oWorkArea) And IsSomething(.oWorkArea) Then
                    ' Work-area names compare case-insensitively, and only the name is copied, not
                    ' the area object.
                    If (StrComp(LCase(m_oWorkArea.GetName(False)), LCase(.oWorkArea.GetName(False)), CompareMethod.Text) <> 0) Then
                        .oWorkArea.SetName(m_oWorkArea.GetName(False))
                        bChanged = True
                    End If
                End If


                Dim oXmlProcessAttribute As CD_ProcessUserAttribute
                Dim oErpProcessAttribute As CD_ProcessUserAttribute

                ' Attributes are matched by sIntern key, which must exist in the target
                ' collection; every differing value is copied, but only user-defined ones count as
                ' a change.
                For Each oErpProcessAttribute In m_collProcessAttributes
                    oXmlProcessAttribute = .collProcessAttributes.Item(oErpProcessAttribute.sIntern)
                    If oXmlProcessAttribute.sValue <> oErpProcessAttribute.sValue Then
                        oXmlProcessAttribute.sValue = oErpProcessAttribute.sValue
                        'For change process nnested userattribute
                        If oErpProcessAttribute.bUserDefined Then
                            bChanged = True
                        End If
                    End If
                Next

                If m_sAUBenennung <> .sAUnaming Then .sAUnaming = m_sAUBenennung : bChanged = True
                If m_sReihenfolgeFAKT <> .sSequencenumberFAKT Then .sSequencenumberFAKT = m_sReihenfolgeFAKT : bChanged = True
                If Math.Abs(m_dWorkHeight - .dWorkHeight) > 0.001 Then .dWorkHeight = m_dWorkHeight : bChanged = True
                If Math.Abs(dMaxTime - .dMaxTime) > 0.001 Then .dMaxTime = dMaxTime : bRet = True : bChanged = True

                If IsSomething(pProcessGraphPosition) Then
                    If IsSomething(.pProcessGraphPosition) Then
                        If Not pProcessGraphPosition.X = .pProcessGraphPosition.X _
                            Or Not pProcessGraphPosition.Y = .pProcessGraphPosition.Y _
                            Or Not pProcessGraphPosition.Z = .pProcessGraphPosition.Z Then

                            .pProcessGraphPosition = pProcessGraphPosition.Clone
                            bChanged = True
                        End If
                    Else
                        .pProcessGraphPosition = pProcessGraphPosition.Clone
                        bChanged = True
                    End If
                Else
                    gDebugStop("CompareAndCopy: process with no PGpos")
                End If

                If bRet Then
                    .bProcessTimeHasChanged = True
                    If IsSomething(.oWorkplace) Then
                        oCDAta.AddStationToWPWithChangedPRocessTimes(.oWorkplace.oStation)
                    End If
                End If

                ' A differing production line is flagged as a change but not copied.
                If Not m_sProductionline = .sProductionline Then
                    gDebugMsgBox("check this...")
                    bChanged = True
                End If
            End If
        End With

        Return bChanged
    End Function


    ''' <summary>
    ''' Removes the first relation with the same sOID by index and stops at once, so the loop bound
    ''' fixed at entry is never used after the removal. The other process's list is not touched.
    ''' </summary>
    Public Sub RemoveProcRel(ByRef oProcessRel As CDR_Process)
        Dim oRelation As CDR_Process
        If IsSomething(m_collProcessRelations) Then
            For lIdx As Short = 1 To m_collProcessRelations.Count
                oRelation = m_collProcessRelations.Item(lIdx)
                If oRelation.sOID = oProcessRel.sOID Then
                    m_collProcessRelations.Remove(lIdx)
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same removal for the assembly relation list.
    ''' </summary>
    Public Sub RemoveProcAssemblyRel(ByRef oProcessRel As CDR_Process)
        Dim oRelation As CDR_Process
        If IsSomething(m_collAssemblyProcessRelations) Then
            For lIdx As Short = 1 To m_collAssemblyProcessRelations.Count
                oRelation = m_collAssemblyProcessRelations.Item(lIdx)
                If oRelation.sOID = oProcessRel.sOID Then
                    m_collAssemblyProcessRelations.Remove(lIdx)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves the workplace relation, container bunch, work area, tools and attributes from this
    ''' process to oNewProcess, repointing their back-references to the new process and clearing
    ''' them here. Process relations are not transferred.
    ''' </summary>
    Public Function TakeOverPointersUNUSED(ByRef oNewProcess As CD_Process) As Boolean

        If IsSomething(m_oWorkplaceRelation) Then
            oNewProcess.oWorkplaceRelation = m_oWorkplaceRelation
            m_oWorkplaceRelation.oProcess = oNewProcess
            m_oWorkplaceRelation = Nothing
        Else
            oNewProcess.oWorkplaceRelation = Nothing
        End If
        oNewProcess.oContainerBunch = m_oContainerBunch
        If IsSomething(m_oContainerBunch) Then
            oNewProcess.oContainerBunch.oProcess = oNewProcess
        End If
        m_oContainerBunch = Nothing
        oNewProcess.oWorkArea = m_oWorkArea
        m_oWorkArea = Nothing
        If IsSomething(m_dictTools) Then
            For Each oTool As CD_Tool In m_dictTools.Values
                oTool.SetData(oTool.sOID, oTool.sName, oTool.sNumber, oTool.dQuantity, oNewProcess)
            Next oTool
        End If
        oNewProcess.m_dictTools = m_dictTools
        m_dictTools = Nothing
        oNewProcess.bMaxCar = m_bMaxCar
        oNewProcess.collProcessAttributes = m_collProcessAttributes
        m_collProcessAttributes = Nothing
    End Function
    ''' <summary>
    ''' Only an existing attribute with that name is updated; a missing name is ignored and no
    ''' attribute is created.
    ''' </summary>
    Public Sub UpdateUserDefinedAttribute(ByRef sName As String, sValue As String)
        Dim oOldUserAttribute As CD_ProcessUserAttribute


        If m_collProcessAttributes.IsItem(sName) Then
            oOldUserAttribute = m_collProcessAttributes.Item(sName)
            oOldUserAttribute.sValue = sValue
        End If
    End Sub
    ''' <summary>
    ''' Counts relations whose selected planning tab is the fixed-area tab; without material the
    ''' result is 0.
    ''' </summary>
    Public Function GetNumberOfFixedAreas() As Integer
        Dim oMatRelation As New CD_MaterialRelation
        GetNumberOfFixedAreas = 0
        If HasMaterial() Then
            'will Counts only the Fixe
            For Each oMatRelation In Me.m_oContainerBunch.collMaterialRelation
                If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                    GetNumberOfFixedAreas += 1
                End If
            Next oMatRelation
        End If
        oMatRelation = Nothing
    End Function

    ''' <summary>
    ''' Counts the relations that are not in a shelf.
    ''' </summary>
    Public Function GetNumberOfContainers() As Integer
        Dim oMatRelation As New CD_MaterialRelation
        GetNumberOfContainers = 0
        For Each oMatRelation In m_oContainerBunch.collMaterialRelation
            If Not oMatRelation.bIsInShelf Then
                GetNumberOfContainers += 1
            End If
        Next oMatRelation
    End Function
    'Get the Master if somfortybodyelse is the master  

    Public Function GetMasterProcessForMatPlanning() As CD_Process
        Dim oProcessInWorkplac As CD_Process

        If m_bUseMasterProcessForMaterialPlanning And Not m_bIsMasterProcessForMaterialPlanning And HasIdenticalProcess() Then
            Dim collSameProcesses As CD_ProcessColl
            collSameProcesses = GetSameProcsInVariants()
            For Each oProcess As CD_Process In collSameProcesses
                If oProcess.bIsMasterProcessForMaterialPlanning Then
                    oProcessInWorkplac = oProcess
                    Exit For
                End If
            Next
            ' the master it not found then the first process is the master
            If oProcessInWorkplac Is Nothing Then
                oProcessInWorkplac = collSameProcesses.Item(1)
                oProcessInWorkplac.bIsMasterProcessForMaterialPlanning = True
                oProcessInWorkplac.bUseMasterProcessForMaterialPlanning = False
            End If
        Else
            oProcessInWorkplac = Me
        End If
        Return oProcessInWorkplac
    End Function
    ''' <summary>
    ''' Picks the first process of the full same-process set whose variant is the main variant, or
    ''' Nothing; this process is appended last, so it is checked last.
    ''' </summary>
    Public Function GetMainProcessFromSameProcs() As CD_Process
        Dim collSameProcess As New CD_ProcessColl
        Dim oMainProcess As CD_Process = Nothing
        collSameProcess = GetAllSameProcs()
        For Each oProcess As CD_Process In collSameProcess
            If oProcess.oProductVariant.bMainVariant Then
                oMainProcess = oProcess
                Exit For
            End If
        Next
        Return oMainProcess
    End Function
    ''' <summary>
    ''' Searches container relations for a matching part number and colour code. A direct match
    ''' stops with bIsNotFirstLogisticsContainer untouched; a match among a container's
    ''' collAllMatRelsForMaterial returns that member and sets the flag True, so callers must
    ''' initialise it. Non-container relations are skipped, and Nothing means no match.
    ''' </summary>
    Public Function GetMatRelationByMaterialNumber(ByRef sNumber As String, ByRef sColourCode As String, ByRef bIsNotFirstLogisticsContainer As Boolean) _
        As CD_MaterialRelation
        Dim oSameMatRelation As CD_MaterialRelation
        For Each oCheckMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If oCheckMatRelation.bIsContainer Then
                If oCheckMatRelation.oMaterial.sNumber = sNumber And oCheckMatRelation.sColourCode = sColourCode Then
                    oSameMatRelation = oCheckMatRelation
                    Exit For
                ElseIf IsSomething(oCheckMatRelation.collAllMatRelsForMaterial) Then
                    For Each oMatRelation As CD_MaterialRelation In oCheckMatRelation.collAllMatRelsForMaterial
                        If oMatRelation.oMaterial.sNumber = sNumber And oMatRelation.sColourCode = sColourCode Then
                            oSameMatRelation = oMatRelation
                            bIsNotFirstLogisticsContainer = True
                            Return oSameMatRelation
                        End If
                    Next oMatRelation
                End If
            End If
        Next oCheckMatRelation
        Return oSameMatRelation
    End Function
    'Sometimes the real id ist the same but not the part number (after synching)
    Public Function GetMatRelationByMaterialOIDAndNumber(ByRef sOID As String, ByRef sNumber As String, ByRef sColourCode As String, ByRef bIsNotFirstLogisticsContainer As Boolean) _
        As CD_MaterialRelation
        Dim oSameMatRelation As CD_MaterialRelation
        For Each oCheckMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If oCheckMatRelation.bIsContainer Then
                If oCheckMatRelation.oMaterial.sOID = sOID And oCheckMatRelation.sColourCode = sColourCode Then
                    oSameMatRelation = oCheckMatRelation
                    Exit For
                ElseIf IsSomething(oCheckMatRelation.collAllMatRelsForMaterial) Then
                    For Each oMatRelation As CD_MaterialRelation In oCheckMatRelation.collAllMatRelsForMaterial
                        If oMatRelation.oMaterial.sOID = sOID And oMatRelation.sColourCode = sColourCode Then
                            oSameMatRelation = oMatRelation
                            bIsNotFirstLogisticsContainer = True
                            Return oSameMatRelation
                        End If
                    Next
                End If
            End If
        Next oCheckMatRelation
        ' wenn man real id nicht gefunden hat dann sucht man nach Partnumber
        If oSameMatRelation Is Nothing Then
            For Each oCheckMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
                If oCheckMatRelation.bIsContainer Then
                    ' wenn real id nicht gefunden dann sucht man nach partnumber
                    If oCheckMatRelation.oMaterial.sNumber = sNumber And oCheckMatRelation.sColourCode = sColourCode Then
                        oSameMatRelation = oCheckMatRelation
                        Exit For
                    ElseIf IsSomething(oCheckMatRelation.collAllMatRelsForMaterial) Then
                        For Each oMatRelation As CD_MaterialRelation In oCheckMatRelation.collAllMatRelsForMaterial
                            If oMatRelation.oMaterial.sNumber = sNumber And oMatRelation.sColourCode = sColourCode Then
                                oSameMatRelation = oMatRelation
                                bIsNotFirstLogisticsContainer = True
                                Return oSameMatRelation
                            End If
                        Next
                    End If
                End If
            Next oCheckMatRelation
        End If
        Return oSameMatRelation
    End Function
    ''' <summary>
    ''' Binds every material relation to the container area on the workplace's container side by
    ''' assigning oContainerArea, clears fix flags and marks the container visible. The process must
    ''' be placed.
    ''' </summary>
    Public Function ActivateMaterial(ByRef bUpdateInViews As Boolean) As Boolean

        For Each oMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            oMatRelation.bFixPos = False
            oMatRelation.bFixSide = False
            oMatRelation.oContainerArea = oWorkplace.oStation.oContainerArea(oWorkplace.eContainerAreaSide)
            ' Visibility is tested before bContainerIsVisible is set below, so only relations that
            ' were hidden get the insert hint.
            If bUpdateInViews And Not oMatRelation.bIsVisibleInContainerArea Then
                oCViewController.Submit(oMatRelation, enumHint.H_INSERT)
            End If
            oMatRelation.bContainerIsVisible = True
        Next

    End Function
    ''' <summary>
    ''' Advanced version: detaches each relation from any area, outside corner and duplicate list,
    ''' then adds it to the workplace side's area with AddMatRel. bContainerIsVisible is already
    ''' True at the visibility test, so the insert hint depends on what AddMatRel left in
    ''' bIsVisibleInContainerArea.
    ''' </summary>
    Public Function ActivateMaterialNew(ByRef bUpdateInViews As Boolean) As Boolean
        Dim oOldContainerArea As CD_ContainerArea
        For Each oMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation


            oMatRelation.bFixPos = False
            oMatRelation.bFixSide = False


            'First delete if there is one container or outside corner
            If Not oMatRelation.oContainerArea Is Nothing Then
                oMatRelation.oContainerArea.RemoveContainer(oMatRelation.sOID, False, False)
            End If
            If Not oMatRelation.oOutsideCorner Is Nothing Then
                oMatRelation.oOutsideCorner.RemoveContainer(oMatRelation.sOID, False, False)
            End If

            'then remove if there is a duplicate
            If Not String.IsNullOrEmpty(oMatRelation.sContAreaOID) Then
                oOldContainerArea = oCDAta.GetObjFromOID(oMatRelation.sContAreaOID)
                If Not oOldContainerArea Is Nothing Then
                    oOldContainerArea.collDupMatRelation.Remove(oMatRelation.sOID)
                    oMatRelation.sContAreaOID = Nothing
                End If
            End If

            oMatRelation.oContainerArea = Nothing
            oMatRelation.oOutsideCorner = Nothing
            oMatRelation.bContainerIsVisible = True

            oWorkplace.oStation.oContainerArea(oWorkplace.eContainerAreaSide).AddMatRel(oMatRelation, False, False, True, False, False, True, True)
            If bUpdateInViews And Not oMatRelation.bIsVisibleInContainerArea Then
                oCViewController.Submit(oMatRelation, enumHint.H_INSERT)
            End If
            oMatRelation.bContainerIsVisible = True
        Next
    End Function

    ''' <summary>
    ''' Takes relations out of any shelf and, for those visible in a container area, clears the area
    ''' reference, hides them and optionally sends H_DELETE; relations not visible keep their area
    ''' reference.
    ''' </summary>
    Public Function DeactivateMaterial(ByRef bUpdateInViews As Boolean) As Boolean
        For Each oMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If oMatRelation.bIsInShelf Then
                oMatRelation.oShelf.Remove(oMatRelation)
            End If

            If oMatRelation.bIsVisibleInContainerArea Then
                oMatRelation.oContainerArea = Nothing
                If bUpdateInViews Then
                    oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                End If
                oMatRelation.bContainerIsVisible = False
            End If
        Next
    End Function
    ''' <summary>
    ''' Advanced version: every relation leaves its shelf, area, outside corner and duplicate list
    ''' and is hidden both in the area and in the outside corner. With bUpdateInViews the delete
    ''' hint goes to relations with an area, or with an outside corner where they are visible, since
    ''' And binds tighter than Or.
    ''' </summary>
    Public Function DeactivateMaterialNew(ByRef bUpdateInViews As Boolean) As Boolean
        Dim oContainerArea As CD_ContainerArea
        For Each oMatRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If oMatRelation.bIsInShelf Then
                oMatRelation.oShelf.Remove(oMatRelation)
            End If
            'remove container if it is in container area or in outside corner
            If bUpdateInViews Then
                If Not oMatRelation.oContainerArea Is Nothing _
                    Or Not oMatRelation.oOutsideCorner Is Nothing And oMatRelation.bContainerIsVisibleInOC Then
                    oCViewController.Submit(oMatRelation, enumHint.H_DELETE)
                End If
            End If
            oMatRelation.oContainerArea = Nothing
            oMatRelation.oOutsideCorner = Nothing
            oMatRelation.bContainerIsVisible = False
            oMatRelation.bContainerIsVisibleInOC = False

            'also delete a potentially duplicated container area
            If Not String.IsNullOrEmpty(oMatRelation.sContAreaOID) Then
                oContainerArea = oCDAta.GetObjFromOID(oMatRelation.sContAreaOID)
                If Not oContainerArea Is Nothing Then
                    oContainerArea.collDupMatRelation.Remove(oMatRelation.sOID)
                    oMatRelation.sContAreaOID = Nothing
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Collect all same parts/Material in all container bunch of the process
    ''' </summary>
    ''' <param name="sPartNumber"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' It suxh more easy than looking in the gesamte Data but it works only with consitensy parts data check
    ''' If a part bin of prcess having more parts with same part number than the select one is not treted here
    ''' but it will be saved at lest nut updated
    ''' </remarks>
    Public Function GetAllSamePartsByMaterialNumber(ByRef sPartNumber As String) As CD_MaterialRelationColl
        Dim collRet As New CD_MaterialRelationColl
        For Each oContainerRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If IsSomething(oContainerRelation.oMaterial) Then
                If oContainerRelation.oMaterial.sNumber = sPartNumber And oContainerRelation.bIsFirstLogisticPart Then
                    collRet.AddReference(oContainerRelation, False, False)
                End If
            Else
                gDebugStop("MatRelation hat kein oMaterial zugewiesen!!!")
            End If
        Next
        Return collRet
    End Function
    ''' <summary>
    ''' Detect if the same parts in same processes has only one true value
    ''' </summary>
    ''' <param name="sPartNumber"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' If it is UNIQUE ir IS MISING then it is OK.
    ''' If IS_NOT_UNIQUE then only the fist part hat ti be linked with the master
    ''' </remarks>
    Public Function IsLoadPartsByInstanceModelFlagIsUnique(Optional ByRef sPartNumber As String = "") As enumIsUniqueReturnValue
        Dim oSamePartSet As C_Collection
        Dim collSameParts As CD_MaterialRelationColl
        Dim bHasTrueValue As Boolean
        Dim oSamePart As CD_MaterialRelation

        oSamePartSet = New C_Collection
        IsLoadPartsByInstanceModelFlagIsUnique = enumIsUniqueReturnValue.IU_IS_UNIQUE
        For Each oResident As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            bHasTrueValue = False
            If sPartNumber = "" Or sPartNumber = oResident.oMaterial.sNumber Then
                'only evaluate parts once
                If Not oSamePartSet.IsItem(oResident.oMaterial.sNumber) Then
                    oSamePartSet.AddStrVal(oResident.oMaterial.sNumber, oResident.oMaterial.sNumber)
                    collSameParts = GetAllSamePartsByMaterialNumber(oResident.oMaterial.sNumber)

                    For Each oSamePart In collSameParts
                        If oSamePart.bUsePartForInstanceModel Then
                            If Not bHasTrueValue Then
                                bHasTrueValue = True
                            Else
                                IsLoadPartsByInstanceModelFlagIsUnique = enumIsUniqueReturnValue.IU_IS_NOT_UNIQUE
                                Exit Function
                            End If
                        End If
                    Next

                    If Not bHasTrueValue Then
                        'no same parts found with value true - none is set to true
                        IsLoadPartsByInstanceModelFlagIsUnique = enumIsUniqueReturnValue.IU_IS_MISSING
                        Exit Function
                    End If
                End If
            End If
        Next

    End Function
    ''' <summary>
    ''' Repairs the flag per part number so one first-logistic relation carries it: when not unique,
    ''' every flagged relation after the first is cleared; when missing, the first relation of the
    ''' set is flagged. A part number is recorded in oSamePartSet only after a first-logistic
    ''' relation with it has been handled.
    ''' </summary>
    Public Function InitLoadPartsByInstanceModelFlag() As Boolean
        Dim oSamePartSet As New C_Collection
        Dim collSameParts As New CD_MaterialRelationColl
        Dim oSampePartItem As C_CollectionItem
        Dim bHasTrueValue As Boolean
        Dim eReturnValue As enumIsUniqueReturnValue

        For Each oResidentMaterialRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation

            'only evaluate parts once
            If Not oSamePartSet.IsItem(oResidentMaterialRelation.oMaterial.sNumber) Then
                'Only first procv bin contains materials information
                If oResidentMaterialRelation.bIsFirstLogisticPart Then
                    'gather same parts in other process bin
                    collSameParts = GetAllSamePartsByMaterialNumber(oResidentMaterialRelation.oMaterial.sNumber)
                    'is same paart unique, missing or is it the first hit
                    eReturnValue = IsLoadPartsByInstanceModelFlagIsUnique(oResidentMaterialRelation.oMaterial.sNumber)
                    If eReturnValue = enumIsUniqueReturnValue.IU_IS_UNIQUE Then
                        ' nothing to do
                    ElseIf eReturnValue = enumIsUniqueReturnValue.IU_IS_NOT_UNIQUE Then
                        'mehr als ein TRUE Eintag
                        bHasTrueValue = False
                        For Each oSamePart As CD_MaterialRelation In collSameParts
                            If oSamePart.bUsePartForInstanceModel Then
                                If bHasTrueValue Then
                                    'set flag to false and do not bother about collect colleggues
                                    oSamePart.bUsePartForInstanceModel = False
                                Else
                                    bHasTrueValue = True
                                End If
                            End If
                        Next
                    ElseIf eReturnValue = enumIsUniqueReturnValue.IU_IS_MISSING Then
                        'no TRUE Eintrag
                        collSameParts(1).bUsePartForInstanceModel = True
                    End If

                    ' add the part to the process collection in order to avoid double detection and mixing
                    oSampePartItem = New C_CollectionItem
                    oSamePartSet.Add(oResidentMaterialRelation.oMaterial.sNumber)
                    ' I don'tv append every same material here to colecttion but remebered only the Material
                    ' to detec which part is already detect or not.
                    ' This means that the next prett bin in same process can have materials that are already processed
                    ' We can have value that are corectly detected or missing but not not-unigue
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Sums dQuantity(True) of first-logistic relations with that number into an Integer result;
    ''' with Option Strict Off each addition rounds half to even. Example: two quantities of 1.5
    ''' give 2, then 3.5 rounded to 4.
    ''' </summary>
    Public Function GetNumberOfPartsPerProcessForPartNumber(ByRef sPartNumber As String) As Integer
        GetNumberOfPartsPerProcessForPartNumber = 0
        For Each oContainerRelation As CD_MaterialRelation In m_oContainerBunch.collMaterialRelation
            If oContainerRelation.bIsFirstLogisticPart Then
                If oContainerRelation.oMaterial.sNumber = sPartNumber Then
                    'Hier wurde Max hinzugefügt um richtige Anzahl der teile im KAsten ohne multipliziren gettMember() wird in CVReportDefPgBinsBalancing verwendet
                    GetNumberOfPartsPerProcessForPartNumber += oContainerRelation.oMaterial.dQuantity(True)
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' Update all material planning settings from the process with same id in the contianer bunch of a process
    ''' If it it is missing then the standard value is inserted
    ''' It is usesfull if during a balacing of a process we hab to correct material planning data of a sourc process e.g.
    ''' start position.
    ''' </summary>
    ''' <param name="oProcessFrom">othe process wher we whants settings evalued</param>
    ''' <returns>True if all materials were detetced without creating them</returns>
    ''' <remarks></remarks>
    Public Function CopyMaterialPlanningData(ByRef oProcessFrom As CD_Process, Optional ByRef bInitMaterialIfNotFound As Boolean = False) As Boolean

        Dim bMaterialIsMissing As Boolean

        Do
            bMaterialIsMissing = False
            For Each oMatRelationFrom As CD_MaterialRelation In oProcessFrom.oContainerBunch.collMaterialRelation
                If oContainerBunch.collMaterialRelation.IsItemByRealOIDAndColorCode(oMatRelationFrom.oMaterial.sOID, oMatRelationFrom.sColourCode) Then
                    Dim oMatRelation As CD_MaterialRelation = oContainerBunch.collMaterialRelation.Item(oMatRelationFrom.sOID)
                    If IsSomething(oMatRelation) Then
                        oCDAta.CopyMatPlanningData(oMatRelationFrom, oMatRelation, bMaterialIsMissing)
                        If bMaterialIsMissing Then
                            Exit For
                        End If
                    End If
                End If
            Next
        Loop While bMaterialIsMissing

    End Function


#Region "Process Relation To TSA"
    ''' <summary>
    ''' Finds a relation of the given type where this process is oOut and the oIn process owns a TSA
    ''' with OID sToTSAOID; Nothing if none.
    ''' </summary>
    Public Function GetProcessRelationToTSA(sToTSAOID As String, ByVal eRelationType As enumRelation) As CDR_Process
        For Each oRelation As CDR_Process In m_collProcessRelations
            If oRelation.eRelationType = eRelationType AndAlso oRelation.oOut.sOID = sOID Then
                Dim oInPro As CD_Process = oRelation.oIn
                If IsSomething(oInPro.oTSA) AndAlso oRelation.oIn.oTSA.sOID = sToTSAOID Then
                    Return oRelation
                End If
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "Is Balanced"
    ''' <summary>
    ''' Balanced means a workplace can be resolved through the workplace relation.
    ''' </summary>
    Public Function IsBalanced() As Boolean
        Dim bIsBAlanced As Boolean = False
        If IsSomething(oWorkplace) Then
            bIsBAlanced = True
        End If
        Return bIsBAlanced
    End Function
#End Region

#Region "Initialise and calculate"
    ''' <summary>
    ''' Replaces any existing TSA with a new one initialised for the current workplace, which is
    ''' Nothing when unplaced, and copies this process's attributes into it.
    ''' </summary>
    Public Sub CreateTSA()
        m_oTSA = New CD_TSA
        m_oTSA.Init(Me.oWorkplace, Me)
        Me.CopyAttributesTo(m_oTSA, True)
    End Sub
#End Region

End Class
