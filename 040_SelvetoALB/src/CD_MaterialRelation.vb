' Holds the planning state of one material relation, tying a CD_Material to a container bunch
' whose process and workplace supply default values, and recording its shelf membership, container
' area or outside corner, side, geometry, fixed-area sizes and logistics flags. Most members
' simply store and return values. A few derive their result. The eSide getter works out the
' effective side from the shelf's father relation, the container area, the outside corner, the
' workplace or the master relation, depending on oCDAta.bFixLayout and oFeature.IsAdvMatPlan. The
' master-planning flags defer to the process under some logistics-planning modes. Several setters
' are coupled, namely bFix with eSelectedTab, bIsShelf with bIsInShelf, and eSide with the
' container area or outside corner.
Option Strict Off
Option Explicit On

Partial Friend Class CD_MaterialRelation
	Implements _CDDataObject
    Private Const m_rLevel As Single = 2
    ''' <summary>
    ''' Plain OID of the relation, written through SetOID. It is kept apart from mvarsOIDReal, which
    ''' has its own SetOIDReal and sOIDReal pair.
    ''' </summary>
    Private mvarsOID As String
	
    Private mvarsOIDReal As String
    Private m_sRelTSAPartOID As String 'the relation OID from TSA Part object and CA object

    'contains all the OID from NED elements, that are the graphic children of materialRelationNED
    Public collGraphicRelationOIDs As CD_GraphicInfoColl

	

	''' <summary>
	''' Exposed read-only through sShelfRelationOID, and written by SetShelfRelationOID.
	''' </summary>
	Private m_sShelfRelationOID As String
	Private m_sFixedDummyContainerOID As String
	Private m_sInternalUUID As String

	Private m_oMaterial As CD_Material 'reference to CD_material
	Private mvaroContainerBunch As CD_ContainerBunch 'ListContainer for CD_MaterialRelation
	Private m_oShelf As CD_Shelf
	''' <summary>
	''' Cleared by every assignment to bIsInShelf, whether True or False, so a caller that wants
	''' this flag set must write it after bIsInShelf.
	''' </summary>
	Private m_bManuallyRemovedFromShelf As Boolean

    ''' <summary>
    ''' Kept in step with m_bFix by the eSelectedTab setter: MPTAB_FIXEDAREA sets m_bFix, and any
    ''' other tab clears it.
    ''' </summary>
    Private m_eMatPlanSelectedTab As enumMaterialPlaningTab
	Private mvarlBeschickung As Integer
    Private mvarlStaple As Integer
    Private mvarlBehind As Integer
    Private mvarlAlongLine As Integer
    Private mvardSafety As Double
    Private mvarlContainerQuantity As Integer
    Private mvarbRotated As Boolean
	Private mvarbPlanned As Boolean

    'Following code implemented for material planning
    Private m_bFix As Boolean
    Private mvardFixWidth As Double
    Private mvardFixLength As Double
    Private m_pGeometry As C_GeometryEx
    ''' <summary>
    ''' Stored side. The eSide getter returns it only in fallback cases and otherwise derives the
    ''' side from the shelf, area, corner, workplace or master relation.
    ''' </summary>
    Private m_eSide As enumSide
    Private m_sStationOID As String
    Private m_lStationSequenceNumber As Integer
    ''' <summary>
    ''' When this flag or m_bFixSide is set, the eSide getter skips the branches that take a free
    ''' container's side from the workplace. Outside advanced planning, or while the solver runs, it
    ''' also skips the ones that take it from the container area, and it falls back to m_eSide.
    ''' </summary>
    Private m_bFixPos As Boolean
    Private m_bFixSide As Boolean
    Private m_oContainerArea As CD_ContainerArea
    Private m_oOutsideCorner As CD_OutsideCorner

    ''' <summary>
    ''' Together with m_bIsLockedArea, this decides bIsContainer: a shelf relation is not counted as
    ''' a container.
    ''' </summary>
    Private m_bIsShelf As Boolean
    Private m_bIsInShelf As Boolean
    Private m_bSavedAsFixedArea As Boolean

  
    Private m_sColourCode As String
    ''' <summary>
    ''' Backs both lContainerPrinciple and lPropContainerPrinciple, so writing either property
    ''' changes both.
    ''' </summary>
    Private m_lContainerPrinciple As Integer
    Private m_lNumberOfContainerPerPart As Integer

    Private m_sSupplyType As String
    Private m_sPartFamily As String

    Private m_bAdditionalPart As Boolean
    Private m_bJISLeadPart As Boolean
    Private m_collAllMatRelsForMaterial As Collection

	Private m_lSelectedContainer As Integer
	

	
	Private m_bInvisibleInOC As Boolean
    Private m_bIsInOC As Boolean
    Private m_strOCPageSequence As String


    ''' <summary>
    ''' Backing field of sMasterInternalUUID.
    ''' </summary>
    Private m_strMasterUUID As String
    Private m_strContAreaOID As String

    Private m_bIsLockedArea As Boolean
    Private m_oLockedArea As CD_LockedArea

    Private m_bUseNewLogisticsData As Boolean
    Private m_bLogistikDataChangedInE5 As Boolean
    Private m_bContainerDataChangedInE5 As Boolean
    Private m_dStoredContainerLength As Double
    Private m_dStoredContainerWidth As Double

    Private m_HasPriority As Integer

    Public Property Priority() As Integer
        Get
            Priority = m_HasPriority
        End Get
        Set(ByVal value As Integer)
            m_HasPriority = value
        End Set
    End Property

    ''' <summary>
    ''' Refuses to mark a relation that is already in a shelf as a shelf itself. In that case the
    ''' setter shows a warning and leaves m_bIsShelf unchanged. Setting False always passes, and the
    ''' bIsInShelf setter has no matching guard for the reverse order.
    ''' </summary>
    Friend Property bIsShelf() As Boolean
		Get
			bIsShelf = m_bIsShelf
		End Get
        Set(ByVal value As Boolean)
            If bIsInShelf And value Then
                MsgBox(TT("CD_MaterialRelation::bIsInShelf Error: Container is already in shelf!"), MsgBoxStyle.Exclamation)
            Else
                m_bIsShelf = value
            End If
		End Set
	End Property
	
    ''' <summary>
    ''' Any assignment here also resets m_bManuallyRemovedFromShelf to False.
    ''' </summary>
    Friend Property bIsInShelf() As Boolean
        Get
            bIsInShelf = m_bIsInShelf
        End Get
        Set(ByVal value As Boolean)
            m_bIsInShelf = value

            m_bManuallyRemovedFromShelf = False
        End Set
    End Property

    Private m_bRemoveFromShelfAfterLoad As Boolean
    Private m_bRepositionAfterLoad As Boolean
    Private m_bHasNewContainerInE5 As Boolean
    Private m_bDeleteFixPosAfterLoad As Boolean
    Private m_bContainerIsVisible As Boolean
    ''' <summary>
    ''' Index handed to CD_Shelf.GetShelfLevelByIndex by oShelfLevel.
    ''' </summary>
    Private m_lShelfLevel As Integer
    Private m_bWalkToContainer As Boolean
    Private m_bNeedsRecalcOfPosition As Boolean
    ''' <summary>
    ''' This flag and the next are returned by their properties only when logistics planning is
    ''' neither LP_NONE nor LP_USE_MASTER_FOR_SAME_PROCS. In those two modes the process decides
    ''' instead.
    ''' </summary>
    Private m_bIsMasterForMaterialPlanning As Boolean
    Private m_bUseMasterForMaterialPlanning As Boolean
    ''' <summary>
    ''' Looked up through oCDAta.GetMatRelFromOID when the eSide getter needs the master relation's
    ''' side as a fallback.
    ''' </summary>
    Private m_sMasterMatRelationOID As String
    Private m_bUsePartForInstanceModel As Boolean
    Private m_lStoredNumberOfPartsPerProcess As Integer

    ''' <summary>
    ''' A locked-area relation is excluded by bIsContainer, just like a shelf relation.
    ''' </summary>
    Public Property bIsLockedArea() As Boolean
        Get
            bIsLockedArea = m_bIsLockedArea
        End Get
        Set(ByVal Value As Boolean)
            m_bIsLockedArea = Value
        End Set
    End Property

    Public Property oLockedArea() As CD_LockedArea
        Get
            oLockedArea = m_oLockedArea
        End Get
        Set(ByVal Value As CD_LockedArea)
            m_oLockedArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Example: with m_bIsShelf False and m_bIsLockedArea False the result is True, and with either
    ''' flag set it is False. Shelf membership (m_bIsInShelf) has no effect, so a container sitting
    ''' inside a shelf still counts.
    ''' </summary>
    Public Function bIsContainer() As Boolean
        'Determine if MatRelation represents just a Container (an Independent Container in solver)
        If Not m_bIsShelf And Not m_bIsLockedArea Then
            bIsContainer = True
        Else
            bIsContainer = False
        End If
    End Function

	''' <summary>
	''' The getter returns the field directly, but this setter never writes it. It passes the value,
	''' with False as the second argument, to SetContainerAreaNew under advanced material planning
	''' or to SetContainerArea otherwise, and those routines do the update.
	''' </summary>
	Friend Property oContainerArea() As CD_ContainerArea
		Get
			oContainerArea = m_oContainerArea
		End Get
        Set(ByVal Value As CD_ContainerArea)
            If oFeature.IsAdvMatPlan Then
                SetContainerAreaNew(Value, False)
            Else
                SetContainerArea(Value, False)
            End If
        End Set
	End Property
	
    Friend Property oStrOCPageSeq() As String
        Get
            oStrOCPageSeq = Me.m_strOCPageSequence
        End Get
        Set(ByVal value As String)
            Me.m_strOCPageSequence = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not write m_oOutsideCorner directly. It delegates to SetOutsideCorner with
    ''' False as the second argument.
    ''' </summary>
    Friend Property oOutsideCorner() As CD_OutsideCorner
        Get
            oOutsideCorner = m_oOutsideCorner
        End Get
        Set(ByVal Value As CD_OutsideCorner)
            SetOutsideCorner(Value, False)
        End Set
    End Property

    Public Property sRelTSAPartOID() As String
        Get
            sRelTSAPartOID = m_sRelTSAPartOID
        End Get
        Set(ByVal Value As String)
            m_sRelTSAPartOID = Value
        End Set
    End Property

    Public Property bDeleteFixPosAfterLoad() As Boolean
        Get
            bDeleteFixPosAfterLoad = m_bDeleteFixPosAfterLoad
        End Get
        Set(ByVal Value As Boolean)
            m_bDeleteFixPosAfterLoad = Value
        End Set
    End Property

    Public Property bRepositionAfterLoad() As Boolean
        Get
            bRepositionAfterLoad = m_bRepositionAfterLoad
        End Get
        Set(ByVal Value As Boolean)
            m_bRepositionAfterLoad = Value
        End Set
    End Property

    Public Property bHasNewContainerInE5() As Boolean
        Get
            bHasNewContainerInE5 = m_bHasNewContainerInE5
        End Get
        Set(ByVal Value As Boolean)
            m_bHasNewContainerInE5 = Value
        End Set
    End Property

    Public Property bRemoveFromShelfAfterLoad() As Boolean
        Get
            bRemoveFromShelfAfterLoad = m_bRemoveFromShelfAfterLoad
        End Get
        Set(ByVal Value As Boolean)
            m_bRemoveFromShelfAfterLoad = Value
        End Set
    End Property

    Public Property lShelfLevel() As Integer
        Get
            lShelfLevel = m_lShelfLevel
        End Get
        Set(ByVal Value As Integer)
            m_lShelfLevel = Value
        End Set
    End Property

	Public Property lSelectedContainer() As Integer
		Get
			lSelectedContainer = m_lSelectedContainer
		End Get
		Set(ByVal Value As Integer)
			m_lSelectedContainer = Value
		End Set
	End Property
	
	
    Public Property bContainerIsVisible() As Boolean
        Get
            bContainerIsVisible = m_bContainerIsVisible
        End Get

        Set(ByVal Value As Boolean)
            m_bContainerIsVisible = Value
        End Set
    End Property
    Public Property bContainerIsVisibleInOC() As Boolean
        Get
            bContainerIsVisibleInOC = m_bInvisibleInOC
        End Get

        Set(ByVal Value As Boolean)
            m_bInvisibleInOC = Value
        End Set
    End Property
    Public Property bContainerIsInOC() As Boolean
        Get
            bContainerIsInOC = m_bIsInOC
        End Get
        Set(ByVal Value As Boolean)
            m_bIsInOC = Value
        End Set
    End Property
	
    ''' <summary>
    ''' Read-only; the value is set through SetShelfRelationOID.
    ''' </summary>
    Friend ReadOnly Property sShelfRelationOID() As String
        Get
            sShelfRelationOID = m_sShelfRelationOID
        End Get
    End Property

    Friend Property sFixedDummyContainerOID() As String
        Get
            sFixedDummyContainerOID = m_sFixedDummyContainerOID
        End Get
        Set(ByVal Value As String)
            m_sFixedDummyContainerOID = Value
        End Set
    End Property
	
	Friend Property oContainerBunch() As CD_ContainerBunch
		Get
			oContainerBunch = mvaroContainerBunch
		End Get
		Set(ByVal Value As CD_ContainerBunch)
			mvaroContainerBunch = Value
		End Set
	End Property
	
    Friend ReadOnly Property lBeschickung() As Integer
        Get
            lBeschickung = mvarlBeschickung
        End Get
    End Property
	
	''' <summary>
	''' Setting True also selects MPTAB_FIXEDAREA, whose setter sets m_bFix True again. Setting
	''' False leaves the selected tab as it was, so eSelectedTab can still read MPTAB_FIXEDAREA
	''' while bFix is False.
	''' </summary>
	Friend Property bFix() As Boolean
		Get
			bFix = m_bFix
		End Get
		Set(ByVal Value As Boolean)
			m_bFix = Value
			If Value Then
				eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
			End If
		End Set
	End Property
	
	Friend Property oMaterial() As CD_Material
		Get
			oMaterial = m_oMaterial
		End Get
		Set(ByVal Value As CD_Material)
			m_oMaterial = Value
		End Set
	End Property
	
    Friend Property dFixLength() As Double
        Get
            dFixLength = mvardFixLength
        End Get
        Set(ByVal Value As Double)
            mvardFixLength = Value
        End Set
    End Property
	
    Friend Property dFixWidth() As Double
        Get
            dFixWidth = mvardFixWidth
        End Get
        Set(ByVal Value As Double)
            mvardFixWidth = Value
        End Set
    End Property
	
	Friend ReadOnly Property dSafety() As Double
		Get
			dSafety = mvardSafety
		End Get
	End Property
	
	Friend Property bRotated() As Boolean
		Get
			bRotated = mvarbRotated
		End Get
		Set(ByVal Value As Boolean)
			mvarbRotated = Value
		End Set
	End Property
	
	Friend Property oShelf() As CD_Shelf
		Get
			oShelf = m_oShelf
		End Get
		Set(ByVal Value As CD_Shelf)
			m_oShelf = Value
		End Set
	End Property
	
	Friend Property bManuallyRemovedFromShelf() As Boolean
		Get
			bManuallyRemovedFromShelf = m_bManuallyRemovedFromShelf
		End Get
		Set(ByVal Value As Boolean)
			m_bManuallyRemovedFromShelf = Value
		End Set
	End Property
	
    Private m_sPartId As String
    Private m_sPartName As String
    Private m_sProcName As String
    Private m_sProcId As String

    Friend Property PartId() As String
        Get
            PartId = m_sPartId
        End Get
        Set(ByVal Value As String)
            m_sPartId = Value
        End Set
    End Property

    Friend Property PartName() As String
        Get
            PartName = m_sPartName
        End Get
        Set(ByVal Value As String)
            m_sPartName = Value
        End Set
    End Property

    Friend Property ProcName() As String
        Get
            ProcName = m_sProcName
        End Get
        Set(ByVal Value As String)
            m_sProcName = Value
        End Set
    End Property

    Friend Property ProcId() As String
        Get
            ProcId = m_sProcId
        End Get
        Set(ByVal Value As String)
            m_sProcId = Value
        End Set
    End Property

    Private m_WasJustInShelf As String

    Friend Property strWasInShelf() As String
        Get
            strWasInShelf = m_WasJustInShelf
        End Get
        Set(ByVal Value As String)
            m_WasJustInShelf = Value
        End Set
    End Property
    Friend Property bSavedAsFixedArea() As Boolean
        Get
            bSavedAsFixedArea = m_bSavedAsFixedArea
        End Get
        Set(ByVal Value As Boolean)
            m_bSavedAsFixedArea = Value
        End Set
    End Property

    Friend Property bWalkToContainer() As Boolean
        Get
            bWalkToContainer = m_bWalkToContainer
        End Get
        Set(ByVal Value As Boolean)
            m_bWalkToContainer = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's Collection object itself, so later changes made through the
    ''' caller's reference show up here too.
    ''' </summary>
    Friend Property collAllMatRelsForMaterial() As Collection
        Get
            collAllMatRelsForMaterial = m_collAllMatRelsForMaterial
        End Get
        Set(ByVal Value As Collection)
            m_collAllMatRelsForMaterial = Value
        End Set
    End Property
    Friend Property sColourCode() As String
        Get
            sColourCode = m_sColourCode
        End Get
        Set(ByVal Value As String)
            m_sColourCode = Value
        End Set
    End Property

    Friend Property lContainerPrinciple() As Integer
        Get
            lContainerPrinciple = m_lContainerPrinciple
        End Get
        Set(ByVal Value As Integer)
            m_lContainerPrinciple = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_lNumberOfContainerPerPart under a shorter name.
    ''' </summary>
    Friend Property lNumberOfContainer() As Integer
        Get
            lNumberOfContainer = m_lNumberOfContainerPerPart
        End Get
        Set(ByVal Value As Integer)
            m_lNumberOfContainerPerPart = Value
        End Set
    End Property

    Friend Property sPartFamily() As String
        Get
            sPartFamily = m_sPartFamily
        End Get
        Set(ByVal Value As String)
            m_sPartFamily = Value
        End Set
    End Property

    Friend Property bAdditionalPart() As Boolean
        Get
            bAdditionalPart = m_bAdditionalPart
        End Get
        Set(ByVal Value As Boolean)
            m_bAdditionalPart = Value
        End Set
    End Property
    Friend Property bJISLeadPart() As Boolean
        Get
            bJISLeadPart = m_bJISLeadPart
        End Get
        Set(ByVal Value As Boolean)
            m_bJISLeadPart = Value
        End Set
    End Property


    Friend Property bUseNewLogisticsData() As Boolean
        Get
            bUseNewLogisticsData = m_bUseNewLogisticsData
        End Get
        Set(ByVal Value As Boolean)
            m_bUseNewLogisticsData = Value
        End Set
    End Property

    Friend Property bLogistikDataChangedInE5() As Boolean
        Get
            bLogistikDataChangedInE5 = m_bLogistikDataChangedInE5
        End Get
        Set(ByVal Value As Boolean)
            m_bLogistikDataChangedInE5 = Value
        End Set
    End Property
    Friend Property bContainerDataChangedInE5() As Boolean
        Get
            bContainerDataChangedInE5 = m_bContainerDataChangedInE5
        End Get
        Set(ByVal Value As Boolean)
            m_bContainerDataChangedInE5 = Value
        End Set
    End Property

    Friend Property dStoredContainerLength() As Double
        Get
            dStoredContainerLength = m_dStoredContainerLength
        End Get
        Set(ByVal Value As Double)
            m_dStoredContainerLength = Value
        End Set
    End Property
    Friend Property dStoredContainerWidth() As Double
        Get
            dStoredContainerWidth = m_dStoredContainerWidth
        End Get
        Set(ByVal Value As Double)
            m_dStoredContainerWidth = Value
        End Set
    End Property

    Friend Property lBehind() As Integer
        Get
            lBehind = mvarlBehind
        End Get
        Set(ByVal Value As Integer)
            mvarlBehind = Value
        End Set
    End Property

    Friend ReadOnly Property bPlanned() As Boolean
        Get
            bPlanned = mvarbPlanned
        End Get
    End Property

    Friend ReadOnly Property lStaple() As Integer
        Get
            lStaple = mvarlStaple
        End Get
    End Property

    Friend Property pGeometry() As C_GeometryEx
        Get
            pGeometry = m_pGeometry
        End Get
        Set(ByVal Value As C_GeometryEx)
            m_pGeometry = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter resolves the effective side rather than returning m_eSide. The outer split is on
    ''' oCDAta.bFixLayout, and the inner splits are on advanced planning, shelf membership, area or
    ''' corner assignment and the fixed flags. The setter moves an assigned area or corner to the
    ''' new side before storing it.
    ''' </summary>
    Friend Property eSide() As enumSide
        Get
            ' Pushes a call-stack entry that RemoveLast pops at the end. No branch returns early,
            ' so each path reaches that pop.
            oCCallStack.Add("CD_MaterialRelation::Get_eSide")
            ' bFixLayout False is the case where the solver is not running. The side is then
            ' derived from the relation's surroundings rather than from a solver result.
            If Not oCDAta.bFixLayout Then
                'solver is not running!!
                If oFeature.IsAdvMatPlan Then
                    ' A shelf member takes its side from the shelf's father relation, whose own
                    ' eSide getter runs in turn. Without a shelf object, a stored S_LEFT or
                    ' S_RIGHT wins, then the workplace's container-area side, and finally
                    ' S_NOTHING.
                    If m_bIsInShelf Then
                        'found container
                        If m_oShelf IsNot Nothing Then
                            eSide = m_oShelf.oFatherMatRel.eSide
                        ElseIf m_eSide = enumSide.S_LEFT Or m_eSide = enumSide.S_RIGHT Then
                            eSide = m_eSide
                        ElseIf oContainerBunch.oProcess.oWorkplace IsNot Nothing Then
                            eSide = oContainerBunch.oProcess.oWorkplace.eContainerAreaSide
                        Else
                            eSide = enumSide.S_NOTHING
                        End If
                    ElseIf (oOutsideCorner IsNot Nothing Or oContainerArea IsNot Nothing) And bIsContainer() Then
                        If oOutsideCorner IsNot Nothing Then
                            eSide = oOutsideCorner.oContainerArea.eSide
                        ElseIf oContainerArea IsNot Nothing Then
                            eSide = oContainerArea.eSide
                        End If
                    ElseIf Not m_bFixPos And Not m_bFixSide And bIsContainer() Then
                        If oContainerBunch.oProcess.oWorkplace IsNot Nothing Then
                            eSide = oContainerBunch.oProcess.oWorkplace.eContainerAreaSide
                        Else
                            eSide = m_eSide
                        End If
                    Else
                        eSide = m_eSide
                    End If
                    ' Fallback for a container with no area and no corner that still resolved to
                    ' S_NOTHING. If the master relation has a container area, its side is copied;
                    ' otherwise m_eSide is kept. With no master OID, or a lookup that finds
                    ' nothing, the result stays S_NOTHING.
                    If eSide = enumSide.S_NOTHING Then
                        If oOutsideCorner Is Nothing And oContainerArea Is Nothing And bIsContainer() Then
                            'rel was already set to the side with the lowest idle time!!!
                            'this has to be the side of the master
                            If Not String.IsNullOrEmpty(sMasterMatRelationOID) Then
                                Dim oMasterRel As CD_MaterialRelation = oCDAta.GetMatRelFromOID(sMasterMatRelationOID)
                                If IsSomething(oMasterRel) Then
                                    If oMasterRel.oContainerArea IsNot Nothing Then
                                        ' Runs the master's own eSide getter, so the master's side
                                        ' is resolved by the same rules.
                                        eSide = oMasterRel.eSide
                                    Else
                                        eSide = m_eSide
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Without advanced planning the shelf case matches the branch above, but
                    ' outside corners play no part anywhere in this branch.
                    If m_bIsInShelf Then
                        If m_oShelf IsNot Nothing Then
                            eSide = m_oShelf.oFatherMatRel.eSide
                        ElseIf m_eSide = enumSide.S_LEFT Or m_eSide = enumSide.S_RIGHT Then
                            eSide = m_eSide
                        ElseIf oContainerBunch.oProcess.oWorkplace IsNot Nothing Then
                            eSide = oContainerBunch.oProcess.oWorkplace.eContainerAreaSide
                        Else
                            eSide = enumSide.S_NOTHING
                        End If
                    ElseIf Not m_bFixPos And Not m_bFixSide And bIsContainer() Then
                        If oContainerBunch.oProcess.oWorkplace IsNot Nothing Then
                            ' While E5 is loading or not connected, an assigned container area
                            ' overrides the workplace side. In any other E5 status the workplace
                            ' side wins even over an assigned area.
                            If oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_LOAD Or oCDataMan.oCE5_Client.eE5Status = enumE5ConnectionStatus.SS_NO_E5_CONNECTION Then
                                If oContainerArea IsNot Nothing Then
                                    eSide = oContainerArea.eSide
                                Else
                                    eSide = oContainerBunch.oProcess.oWorkplace.eContainerAreaSide
                                End If
                            Else
                                eSide = oContainerBunch.oProcess.oWorkplace.eContainerAreaSide
                            End If
                        Else
                            eSide = m_eSide
                        End If
                    Else
                        eSide = m_eSide
                    End If
                End If
            Else
                ' Solver running. A shelf member reads the side from the father relation's
                ' container area or, under advanced planning, from its outside corner's area. If
                ' the father has neither under advanced planning, nothing is assigned and the
                ' getter returns the default value of enumSide.
                If m_bIsInShelf Then
                    If oFeature.IsAdvMatPlan Then
                        If IsSomething(oShelf.oFatherMatRel.oContainerArea) Then
                            eSide = oShelf.oFatherMatRel.oContainerArea.eSide
                        ElseIf IsSomething(oShelf.oFatherMatRel.oOutsideCorner) Then
                            eSide = oShelf.oFatherMatRel.oOutsideCorner.oContainerArea.eSide
                        End If
                    Else
                        eSide = oShelf.oFatherMatRel.oContainerArea.eSide
                    End If
                ElseIf Not m_bFixPos And Not m_bFixSide And bIsContainer() Then
                    ' Here the container area is tried before the outside corner, the opposite
                    ' order from the branch used when the solver is not running.
                    If oFeature.IsAdvMatPlan Then
                        If oContainerArea IsNot Nothing Then
                            eSide = oContainerArea.eSide
                        ElseIf oOutsideCorner IsNot Nothing Then
                            eSide = oOutsideCorner.oContainerArea.eSide
                        Else
                            eSide = m_eSide
                        End If
                    ElseIf oContainerArea IsNot Nothing Then
                        eSide = oContainerArea.eSide
                    Else
                        eSide = m_eSide
                    End If
                Else
                    eSide = m_eSide
                End If
            End If
            oCCallStack.RemoveLast()
        End Get
        Set(ByVal Value As enumSide)
            ' With an area assigned, a real change of side moves the relation to the station's
            ' container area for the new side. The move goes through the oContainerArea setter, so
            ' SetContainerArea or SetContainerAreaNew runs. Example: with the area on S_LEFT and
            ' Value S_RIGHT, oContainerArea becomes oStation.oContainerArea(S_RIGHT). S_NOTHING,
            ' S_BOTH or the already stored side move nothing. The comparison uses the stored
            ' m_eSide, not the derived eSide.
            If Not oContainerArea Is Nothing Then
                If Value <> m_eSide And Value <> enumSide.S_NOTHING And Value <> enumSide.S_BOTH Then
                    m_eSide = Value
                    oContainerArea = oContainerArea.oStation.oContainerArea(Value)
                End If
            ElseIf oFeature.IsAdvMatPlan And Not oOutsideCorner Is Nothing Then
                If Value <> m_eSide And Value <> enumSide.S_NOTHING And Value <> enumSide.S_BOTH Then
                    m_eSide = Value
                    oOutsideCorner = oOutsideCorner.oContainerArea.oStation.oContainerArea(Value).oOutsideCorner
                End If
            End If
            ' Runs in every case, so S_NOTHING and S_BOTH are still stored even though they never
            ' move the relation.
            m_eSide = Value
        End Set
    End Property

    Friend Property sStationOID() As String
        Get
            sStationOID = m_sStationOID
        End Get
        Set(ByVal Value As String)
            m_sStationOID = Value
        End Set
    End Property

    Friend Property bFixSide() As Boolean
        Get
            bFixSide = m_bFixSide
        End Get
        Set(ByVal Value As Boolean)
            m_bFixSide = Value
        End Set
    End Property

    Friend Property bFixPos() As Boolean
        Get
            bFixPos = m_bFixPos
        End Get
        Set(ByVal Value As Boolean)
            m_bFixPos = Value
        End Set
    End Property

    Friend Property lStationSequenceNumber() As Integer
        Get
            lStationSequenceNumber = m_lStationSequenceNumber
        End Get
        Set(ByVal Value As Integer)
            m_lStationSequenceNumber = Value
        End Set
    End Property
    Friend Property sInternalUUID() As String
        Get
            sInternalUUID = m_sInternalUUID
        End Get
        Set(ByVal Value As String)
            m_sInternalUUID = Value
        End Set
    End Property

    Friend Property sMasterInternalUUID() As String
        Get
            sMasterInternalUUID = m_strMasterUUID
        End Get
        Set(ByVal Value As String)
            m_strMasterUUID = Value
        End Set
    End Property

    Friend Property sContAreaOID() As String
        Get
            sContAreaOID = m_strContAreaOID
        End Get
        Set(ByVal Value As String)
            m_strContAreaOID = Value
        End Set
    End Property

    ''' <summary>
    ''' When HasContainer() is False no assignment happens, and the property returns 0, the Integer
    ''' default.
    ''' </summary>
    Public ReadOnly Property lDefaultShelfLevel() As Integer
        Get
            If HasContainer() Then
                lDefaultShelfLevel = oMaterial.oContainer.lDefaultShelfLevel
            End If
        End Get
    End Property

    ''' <summary>
    ''' Choosing MPTAB_FIXEDAREA marks the relation as fixed, and choosing any other tab clears
    ''' m_bFix.
    ''' </summary>
    Friend Property eSelectedTab() As enumMaterialPlaningTab
        Get
            eSelectedTab = m_eMatPlanSelectedTab
        End Get
        Set(ByVal Value As enumMaterialPlaningTab)
            m_eMatPlanSelectedTab = Value
            If Value = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                m_bFix = True
            Else
                m_bFix = False
            End If
        End Set
    End Property

    Friend Property sSupplyType() As String
        Get
            sSupplyType = m_sSupplyType
        End Get
        Set(ByVal Value As String)
            m_sSupplyType = Value
        End Set
    End Property

    ''' <summary>
    ''' Shares m_lContainerPrinciple with lContainerPrinciple, so both properties always read the
    ''' same value.
    ''' </summary>
    Friend Property lPropContainerPrinciple() As Integer
        Get
            lPropContainerPrinciple = Me.m_lContainerPrinciple
        End Get
        Set(ByVal Value As Integer)
            Me.m_lContainerPrinciple = Value
        End Set
    End Property


    Public Property bNeedsRecalcOfPosition() As Boolean
        Get
            bNeedsRecalcOfPosition = m_bNeedsRecalcOfPosition
        End Get
        Set(ByVal Value As Boolean)
            m_bNeedsRecalcOfPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no shelf is set. Otherwise it resolves m_lShelfLevel through the
    ''' shelf's index lookup.
    ''' </summary>
    Public ReadOnly Property oShelfLevel() As CD_ShelfLevel
        Get
            If IsSomething(m_oShelf) Then
                Return m_oShelf.GetShelfLevelByIndex(m_lShelfLevel)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' In modes LP_NONE and LP_USE_MASTER_FOR_SAME_PROCS the process flag is returned, and a
    ''' relation without a container bunch answers True. In all other modes the stored field is
    ''' returned. The setter always writes the field, so a value set in those two modes has no
    ''' effect until the mode changes.
    ''' </summary>
    Public Property bUseMasterForMaterialPlanning() As Boolean
        Get
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
                If IsSomething(oContainerBunch) Then
                    Return oContainerBunch.oProcess.bUseMasterProcessForMaterialPlanning
                Else
                    Return True
                End If
            Else
                Return m_bUseMasterForMaterialPlanning
            End If
        End Get
        Set(ByVal value As Boolean)
            m_bUseMasterForMaterialPlanning = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same mode rule as bUseMasterForMaterialPlanning. The process decides in LP_NONE
    ''' and LP_USE_MASTER_FOR_SAME_PROCS, a relation without a bunch counts as master, and the
    ''' stored field is read in the other modes.
    ''' </summary>
    Public Property bIsMasterForMaterialPlanning() As Boolean
        Get
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS Then
                If oContainerBunch IsNot Nothing Then
                    Return oContainerBunch.oProcess.bIsMasterProcessForMaterialPlanning
                Else
                    Return True
                End If
            Else
                Return m_bIsMasterForMaterialPlanning
            End If
        End Get
        Set(ByVal Value As Boolean)
            m_bIsMasterForMaterialPlanning = Value
        End Set
    End Property

    Public Property sMasterMatRelationOID() As String
        Get
            sMasterMatRelationOID = m_sMasterMatRelationOID
        End Get
        Set(ByVal Value As String)
            m_sMasterMatRelationOID = Value
        End Set
    End Property

    Public Property bUsePartForInstanceModel() As Boolean
        Get
            bUsePartForInstanceModel = m_bUsePartForInstanceModel
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePartForInstanceModel = Value
        End Set
    End Property

    Public Property lStoredNumberOfPartsPerProcess() As Integer
        Get
            lStoredNumberOfPartsPerProcess = m_lStoredNumberOfPartsPerProcess
        End Get
        Set(ByVal Value As Integer)
            m_lStoredNumberOfPartsPerProcess = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the given relation, not necessarily Me, out of its shelf. It places the relation as a
    ''' fixed container, resets its position and rotation, drops its graphic children to Z 0 and
    ''' registers it again with its container area.
    ''' </summary>
    Private Sub lModify_RemoveFromShelf(ByRef oMatRelation As CD_MaterialRelation)
        Dim oGraphicInfo As CD_GraphicInfo
        Dim eMatRelSide As enumSide
        oCCallStack.Add("CD_MaterialRelation::lModify_RemoveFromShelf")
        oMatRelation.oShelf.Remove(oMatRelation)
        ' bFixPos is set before eSide is read, which keeps the getter out of its branches that
        ' require Not m_bFixPos.
        oMatRelation.bFixPos = True
        oMatRelation.pGeometry.X = 0
        eMatRelSide = oMatRelation.eSide
        ' The Y reset depends on the side that eSide resolves at this point, so it must come after
        ' the shelf removal and after bFixPos is set.
        oMatRelation.ResetYCoordinate(eMatRelSide)
        oMatRelation.pGeometry.Z = 0
        oMatRelation.pGeometry.dRotationX = 0
        oMatRelation.pGeometry.dRotationY = 0
        ' Graphic children are brought to Z 0 as well, so they match the relation's own reset
        ' height.
        For Each oGraphicInfo In oMatRelation.collGraphicRelationOIDs
            oGraphicInfo.pGeometry.Z = 0
        Next
        ' Removing by OID before calling AddReference registers the relation with its area again
        ' now that its geometry has changed. This step is skipped when no area is assigned.
        If oMatRelation.oContainerArea IsNot Nothing Then
            oMatRelation.oContainerArea.collMatRelation.Remove(oMatRelation.sOID())
            oMatRelation.oContainerArea.collMatRelation.AddReference(oMatRelation, False, False)
        End If
        oCCallStack.RemoveLast()
    End Sub

    ''' <summary>
    ''' Returns the separate "real" OID set by SetOIDReal, not the value stored by SetOID.
    ''' </summary>
    Public Function sOIDReal() As String
        sOIDReal = mvarsOIDReal
    End Function

    ''' <summary>
    ''' Stores the value returned by sOIDReal and leaves mvarsOID untouched.
    ''' </summary>
    Friend Sub SetOIDReal(ByVal sOIDReal As String)
        mvarsOIDReal = sOIDReal
    End Sub

    ''' <summary>
    ''' Writes the plain OID field; there is no property setter for it here.
    ''' </summary>
    Friend Sub SetOID(ByVal sOID As String)
        mvarsOID = sOID
    End Sub

    ''' <summary>
    ''' The only setter shown for m_sShelfRelationOID, because the sShelfRelationOID property is
    ''' read-only.
    ''' </summary>
    Friend Sub SetShelfRelationOID(ByVal sOID As String)
        m_sShelfRelationOID = sOID
    End Sub


End Class
