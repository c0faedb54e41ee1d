' Loads the materials of one process from the object database into CD_Material objects, each with
' a CD_MaterialRelation and a CD_Container, and reconciles the stored material-planning relations
' with the container relations that exist now. LoadMaterial walks the process's start-position
' relations, builds an attribute collection per part and creates the material. It then loads the
' stored planning relations, the container colours and the container relations, and hands them to
' LoadMaterial_Sub. LoadMaterial_Sub matches stored relations to containers and handles containers
' that disappeared (LoadMaterial_Sub_Deleted) or appeared (LoadNewContainerData,
' LoadAllOtherLogisticLTs), while CreateContainer detects geometry and logistic changes and asks
' the user through dialogs whose "all" answers are kept in Static locals. State shared between
' these steps lives in oState and in the two colour collections, so the loading helpers must run
' in the order LoadMaterial calls them.
Option Strict Off
Option Explicit On

Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib
Imports VB = Microsoft.VisualBasic

''' <summary>
''' The parent chain matters here: LoadMatPlanungDataAttributes is called on oParent, while
''' oParent.oParent supplies the query machine, object locking, the manufacturing-concept object and
''' OID, and the connection status that is checked for new balancings.
''' </summary>
Friend Class CE5_LoadMaterial
    Private m_oParent As CE5_Load
    ''' <summary>
    ''' Must be assigned before LoadMaterial runs; every helper that queries, locks or reads
    ''' planning attributes dereferences it without a Nothing check.
    ''' </summary>
    Friend Property oParent() As CE5_Load
        Get
            oParent = m_oParent
        End Get
        Set(ByVal Value As CE5_Load)
            m_oParent = Value
        End Set
    End Property
    ''' <summary>
    ''' Per-load state shared by all helpers. LoadMaterial re-initialises it with Init and sets the
    ''' process and the same-process flag. The helpers pass flags such as bIsSamePart,
    ''' bMoreContainers, bContainerChanged, bToFixedArea, strContainerOID and eSwitchToLogistics to
    ''' each other through it.
    ''' </summary>
    Private oState As New C_LoadMaterialState
    ''' <summary>
    ''' Colour codes of the part's current container relations, filled by GetRelObj1Colours.
    ''' Adjacent duplicates get a running index appended to their key. CreateProcess_LoadContainer
    ''' removes codes it rejects, and LoadMaterial_Sub_Deleted strikes out codes that also occur in
    ''' collColoursRelObj2.
    ''' </summary>
    Private collColoursRelObj1 As Collection
    ''' <summary>
    ''' Colour codes read from the stored planning relations, keyed by the code itself, so a second
    ''' relation with the same code raises a duplicate-key error.
    ''' CreateProcess_LoadMatPlanningRelations rebuilds it for each part.
    ''' </summary>
    Private collColoursRelObj2 As Collection

    ''' <summary>
    ''' Runs after the stored relations are matched, to make the sibling relations of a material
    ''' agree with the one named by strSOID. Every other relation is unselected. It takes the
    ''' Logistik tab when eCSelectedTab is Logistik, otherwise the fixed-area tab; in the fixed-area
    ''' case, if the material's own relation is fixed area too, the sibling is also dropped from
    ''' both the global and the process relation collections. The named relation is selected only
    ''' for the fixed-area tab. The result is always True.
    ''' </summary>
    Private Function AdjustLogisticContainers(ByRef oCDMaterial As CD_Material, ByVal strSOID As String, ByRef eCSelectedTab As enumMaterialPlaningTab) As Boolean

        Dim oMatRel As CD_MaterialRelation

        ' Pushes a trace entry; the matching RemoveLast before the end keeps the call-stack trace
        ' balanced, so any new early exit must also pop it.
        oCCallStack.Add("CE5_LoadMaterial::AdjustLogisticContainers")

        For Each oMatRel In oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial
            ' Example: siblings A, B and C, with strSOID = B and the fixed-area tab, while the
            ' material's own relation is fixed area. A and C become unselected fixed-area
            ' relations removed by OID from both collections, and B gets lSelectedContainer = 1.
            If oMatRel.sOID <> strSOID Then
                oMatRel.lSelectedContainer = 0
                If eCSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                    oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                Else
                    oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    If oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        ' Both collections are keyed by the relation OID, so removing by sOID
                        ' takes the sibling out of the global list and out of the process's
                        ' container bunch alike, which keeps the two in step.
                        oCDAta.colMaterialRelations.Remove(oMatRel.sOID)
                        oState.oProcess.oContainerBunch.collMaterialRelation.Remove(oMatRel.sOID)
                    End If
                End If
            Else
                If eCSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then oMatRel.lSelectedContainer = 1
            End If
        Next

        AdjustLogisticContainers = True

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Same purpose as AdjustLogisticContainers, but for relations created during this load. With
    ''' bShowLogistics every relation is first unselected; a non-fixed tab sends all of them to
    ''' Logistik and registers any not yet in the bunch, while the fixed-area tab keeps only strSOID
    ''' selected and removes the rest. Without bShowLogistics, relations with real OIDs other than
    ''' strSOID are moved into the fixed area and removed, while strSOID and relations with
    ''' temporary OIDs stay selected. The result is always True.
    ''' </summary>
    Private Function AdjustNewLogisticContainers(ByRef oCDMaterial As CD_Material, ByVal strSOID As String, ByRef eCSelectedTab As enumMaterialPlaningTab, Optional ByRef bShowLogistics As Boolean = True) As Boolean

        Dim oMatRel As CD_MaterialRelation

        oCCallStack.Add("CE5_LoadMaterial::AdjustNewLogisticContainers")

        ' Nothing is touched when the material has no siblings in its shared relation list.
        If oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial.Count <> 0 Then
            If bShowLogistics Then
                For Each oMatRel In oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial
                    oMatRel.lSelectedContainer = 0
                    If Not eCSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                        ' Only relations not yet in the bunch are added to both collections, so
                        ' aligning the same material again does not add a relation twice.
                        If Not oState.oProcess.oContainerBunch.collMaterialRelation.IsItem(oMatRel.sOID) Then
                            oCDAta.colMaterialRelations.AddReference(oMatRel, False, False)
                            oState.oProcess.oContainerBunch.collMaterialRelation.AddReference(oMatRel, False, False)
                        End If
                    Else
                        If oMatRel.sOID <> strSOID Then
                            oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                            oCDAta.colMaterialRelations.Remove(oMatRel.sOID)
                            oState.oProcess.oContainerBunch.collMaterialRelation.Remove(oMatRel.sOID)
                        Else
                            oMatRel.lSelectedContainer = 1
                        End If
                    End If
                Next
            Else
                For Each oMatRel In oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial
                    ' VB's And evaluates both operands. A relation is kept (the Else branch) when
                    ' it is strSOID or still carries a temporary OID.
                    If oMatRel.sOID <> strSOID And Not oCDataMan.IsTempID(oMatRel.sOID) Then
                        oMatRel.lSelectedContainer = 0
                        oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                        oCDAta.colMaterialRelations.Remove(oMatRel.sOID)
                        oState.oProcess.oContainerBunch.collMaterialRelation.Remove(oMatRel.sOID)
                    Else
                        oMatRel.lSelectedContainer = 1
                        ' A kept relation that was headed for a non-fixed tab is forced into the
                        ' fixed area with zero size. LoadNewContainerData treats dFixLength =
                        ' dFixWidth = 0 as "no fixed size yet" and fills it from the container
                        ' geometry.
                        If Not eCSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                            oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                            oMatRel.bFix = True
                            oMatRel.dFixLength = 0
                            oMatRel.dFixWidth = 0
                        End If
                    End If
                Next
            End If
            oMatRel = Nothing
        End If

        AdjustNewLogisticContainers = True

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Builds the material data for a container relation that has no stored planning relation. It
    ''' decides whether a fresh CD_Material is needed, creates the container, places the relation on
    ''' the Logistik or fixed-area tab and appends it to collMatRels, which becomes the shared
    ''' sibling list. bAcceptData is the user's answer on whether to use the new data. The new
    ''' relation OID is returned only on the path where the data are not accepted; the accepting
    ''' path returns an empty string.
    ''' </summary>
    Private Function LoadNewContainerData(ByRef oCDMaterial As CD_Material, _
                                          ByRef bdoContainer As DOProjectRoot, _
                                          ByRef collBDOMatRels As Collection, _
                                          ByRef collBDOContainers As Collection, _
                                          ByRef colTemValue As Collection, _
                                          ByRef collMatRels As Collection, _
                                          ByRef bPartHasOneContainer As Boolean, _
                                          ByRef lItem As Integer, _
                                          Optional ByRef bAcceptData As Boolean = False) As String

        Dim bFixedAreaFound As Boolean
        Dim eOldSide As enumSide
        Dim oMatRel As CD_MaterialRelation
        Dim sNewOID As String
        Dim eSwitchTab As enumMaterialPlaningTab

        oCCallStack.Add("CE5_LoadMaterial::LoadNewContainerData")

        sNewOID = ""
        bFixedAreaFound = False

        ' Decides whether the passed material can be reused. With one container, the first item
        ' and a single-container part, it is reused only if its relation already sits in the
        ' bunch. With no stored relations, only item 1 reuses it. As soon as stored relations
        ' exist, a new material is created every time.
        If collBDOContainers.Count = 1 And lItem = 1 And bPartHasOneContainer Then
            If Not oState.oProcess.oContainerBunch.collMaterialRelation.IsItem(oCDMaterial.oMaterialRelation.sOID) Then
                oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
            End If
        ElseIf collBDOMatRels.Count = 0 And lItem > 1 Then
            oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
        ElseIf collBDOMatRels.Count > 0 Then
            oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
        End If

        If bAcceptData Then
            ' Default values are written to the relation unless the load runs at start-up. The
            ' logistic-change outputs of this call are discarded.
            CreateContainer(bdoContainer, oCDMaterial, Not oState.bLoadOnStartUp, False, False)

            ' Logistik handling applies only when the container relation carries a container
            ' principle and the logistics feature is on. A relation with a temporary OID always
            ' lands on the Logistik tab, while a stored one keeps a fixed-area choice.
            If oCDMaterial.oMaterialRelation.lContainerPrinciple > 0 And oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK) Then
                oCDMaterial.oMaterialRelation.lSelectedContainer = 0
                If oCDataMan.IsTempID(oCDMaterial.oMaterialRelation.sOID) Then
                    oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                Else
                    If Not oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                    End If
                End If

                ' Only items after the first are registered globally here when there are no stored
                ' relations; the reused first material is not added again by this branch.
                If collBDOMatRels.Count = 0 And lItem > 1 Then
                    oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                End If

                ' A zero fixed size means none was planned. If the position or side is fixed, the
                ' container footprint becomes the fixed size and bDeleteFixPosAfterLoad is set.
                ' Example: a container 1200 long and 800 wide with bRotateContainers gives
                ' dFixLength 800, dFixWidth 1200 and bRotated True; without rotation it gives 1200
                ' and 800.
                If oCDMaterial.oMaterialRelation.dFixLength = 0 And oCDMaterial.oMaterialRelation.dFixWidth = 0 Then
                    If oCDMaterial.oMaterialRelation.bFixPos Or oCDMaterial.oMaterialRelation.bFixSide Then
                        If oGlobalSettings.bRotateContainers Then
                            oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Width
                            oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Length
                            oCDMaterial.oMaterialRelation.bRotated = True
                        Else
                            oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Length
                            oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Width
                            oCDMaterial.oMaterialRelation.bRotated = False
                        End If
                        oCDMaterial.oMaterialRelation.bDeleteFixPosAfterLoad = True
                    End If

                    ' Looks for a sibling that already has a real fixed-area placement: a stored
                    ' (non-temporary) relation on the fixed-area tab, selected, with positive
                    ' length and width.
                    If IsSomething(collMatRels) Then
                        For Each oMatRel In collMatRels
                            If Not oCDataMan.IsTempID(oMatRel.sOID) And oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA And oMatRel.lSelectedContainer = 1 Then
                                If oMatRel.dFixLength > 0 And oMatRel.dFixWidth > 0 Then bFixedAreaFound = True
                            End If
                        Next
                    End If

                    ' If this relation is fixed area itself, or no sibling holds a fixed
                    ' placement, a pending switch to the fixed area becomes a switch to Logistik;
                    ' any other pending value is left alone.
                    If oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Or Not bFixedAreaFound Then
                        If oState.eSwitchToLogistics = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then oState.eSwitchToLogistics = enumMaterialPlaningTab.MPTAB_LOGISTIK
                    End If
                End If

                ' collMatRels is the caller's collection object and is assigned, not copied, to
                ' collAllMatRelsForMaterial, so every relation appended here shares one sibling
                ' list.
                collMatRels.Add(oCDMaterial.oMaterialRelation)
                oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collMatRels
            Else
                ' Without a container principle or the feature, the relation goes to the fixed
                ' area. Its size comes from the container footprint when none is set, and the
                ' relation is registered globally. IsSomething guards against a material that has
                ' no container object.
                If IsSomething(oCDMaterial.oContainer) Then
                    If oCDMaterial.oMaterialRelation.dFixLength = 0 And oCDMaterial.oMaterialRelation.dFixWidth = 0 Then
                        If oGlobalSettings.bRotateContainers Then
                            oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Width
                            oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Length
                            oCDMaterial.oMaterialRelation.bRotated = True
                        Else
                            oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Length
                            oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Width
                            oCDMaterial.oMaterialRelation.bRotated = False
                        End If
                        If oCDMaterial.oMaterialRelation.bFixPos Or oCDMaterial.oMaterialRelation.bFixSide Then oCDMaterial.oMaterialRelation.bDeleteFixPosAfterLoad = True
                    End If
                End If
                oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                oCDMaterial.oMaterialRelation.bFix = True
                oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
            End If

            ' Siblings are aligned only when a shared list exists. The first call of a load fixes
            ' strContainerOID to this relation, and later calls align against that same OID in
            ' show-logistics mode.
            If IsSomething(oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial) Then
                If Len(oState.strContainerOID) = 0 Then oState.strContainerOID = oCDMaterial.oMaterialRelation.sOID
                eSwitchTab = oState.eSwitchToLogistics
                AdjustNewLogisticContainers(oCDMaterial, oState.strContainerOID, eSwitchTab, True)
            End If
        Else
            ' CreateContainer may rewrite the relation through SetData, so the side is captured
            ' first and restored if it came back as S_NOTHING.
            eOldSide = oCDMaterial.oMaterialRelation.eSide
            CreateContainer(bdoContainer, oCDMaterial, Not oState.bLoadOnStartUp, False, False)
            sNewOID = oCDMaterial.oMaterialRelation.sOID
            If oCDMaterial.oMaterialRelation.eSide = enumSide.S_NOTHING Then oCDMaterial.oMaterialRelation.eSide = eOldSide

            ' Data that are not accepted always land in the fixed area, unselected.
            oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
            oCDMaterial.oMaterialRelation.bFix = True
            oCDMaterial.oMaterialRelation.lSelectedContainer = 0

            If oCDMaterial.oMaterialRelation.dFixLength = 0 And oCDMaterial.oMaterialRelation.dFixWidth = 0 Then
                If oCDMaterial.oMaterialRelation.bFixPos Or oCDMaterial.oMaterialRelation.bFixSide Then
                    If oGlobalSettings.bRotateContainers Then
                        oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Width
                        oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Length
                        oCDMaterial.oMaterialRelation.bRotated = True
                    Else
                        oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oContainer.pGeometry.Length
                        oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oContainer.pGeometry.Width
                        oCDMaterial.oMaterialRelation.bRotated = False
                    End If
                    oCDMaterial.oMaterialRelation.bDeleteFixPosAfterLoad = True
                End If

                If IsSomething(collMatRels) Then
                    For Each oMatRel In collMatRels
                        If Not oCDataMan.IsTempID(oMatRel.sOID) And oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA And oMatRel.lSelectedContainer = 1 Then
                            If oMatRel.dFixLength > 0 And oMatRel.dFixWidth > 0 Then bFixedAreaFound = True
                        End If
                    Next
                End If

                ' Unlike the accepting path, a missing fixed placement switches the pending tab to
                ' Logistik whatever its previous value.
                If Not bFixedAreaFound Then oState.eSwitchToLogistics = enumMaterialPlaningTab.MPTAB_LOGISTIK
            End If

            collMatRels.Add(oCDMaterial.oMaterialRelation)

            ' Only a relation with a colour code shares the sibling list. It is also registered
            ' globally when stored relations exist or this is not the first item.
            If oCDMaterial.oMaterialRelation.sColourCode <> "" Then
                oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collMatRels
                If collBDOMatRels.Count > 0 Or lItem > 1 Then
                    oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                End If
            End If

            ' Alignment is skipped while bMoreContainers is set, because LoadMaterial_Sub has
            ' already arranged the siblings through LoadAllOtherLogisticLTs before it loads new
            ' containers.
            If IsSomething(oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial) And Not oState.bMoreContainers Then
                If Len(oState.strContainerOID) = 0 Then oState.strContainerOID = oCDMaterial.oMaterialRelation.sOID
                eSwitchTab = oState.eSwitchToLogistics
                AdjustNewLogisticContainers(oCDMaterial, oState.strContainerOID, eSwitchTab, False)
            End If
        End If

        LoadNewContainerData = sNewOID

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Chooses the container relation for a material: the one keyed by the relation's colour code,
    ''' otherwise the first. With a colour code, any lookup error is swallowed by Resume Next and
    ''' the result stays Nothing, for example on an empty collection. Without a colour code, a
    ''' failing lookup raises into the caller's handler.
    ''' </summary>
    Private Function GetContainer(ByRef oCDMaterial As CD_Material, ByRef collBDOContainers As Collection) As DOProjectRoot

        If oCDMaterial.oMaterialRelation.sColourCode <> "" Then
            On Error Resume Next
            If collBDOContainers.Contains(oCDMaterial.oMaterialRelation.sColourCode) Then
                GetContainer = collBDOContainers(oCDMaterial.oMaterialRelation.sColourCode)
            Else
                GetContainer = collBDOContainers(1)
            End If
        Else
            GetContainer = collBDOContainers(1)
        End If

    End Function

    ''' <summary>
    ''' Runs when a material turns out to have more than one container. The current relation is put
    ''' at the front of collMRs and becomes the selected one. The earlier siblings are reset to
    ''' unselected fixed-area relations and unregistered. Then a fresh material with its own
    ''' fixed-area relation is created for every remaining container. lro1 is the caller's loop
    ''' index and is advanced ByRef as stored relation OIDs are used up. The result is always True.
    ''' </summary>
    Private Function LoadAllOtherLogisticLTs(ByRef oCDMaterial As CD_Material, _
                                             ByRef collBDOContainers As Collection, _
                                             ByRef collBDOMatRels As Collection, _
                                             ByRef colTemValue As Collection, _
                                             ByRef collMRs As Collection, _
                                             ByRef lro1 As Integer) As Boolean

        Dim bdoContainer As DOProjectRoot
        Dim lIndex As Short
        Dim bdoMatRel As DOProjectRoot
        Dim oMatRel As CD_MaterialRelation

        oCCallStack.Add("CE5_LoadMaterial::LoadAllOtherLogisticLTs")

        ' Inserting with Before:=1 puts the current relation first, so index 1 in the loop below
        ' is always this relation; an empty collection gets a plain Add.
        If collMRs.Count >= 1 Then
            collMRs.Add(oCDMaterial.oMaterialRelation, , 1)
        Else
            collMRs.Add(oCDMaterial.oMaterialRelation)
        End If
        oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collMRs

        For lIndex = 1 To oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial.Count
            oMatRel = oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial(lIndex)
            ' Siblings after the first lose their UUID, take the current side and are removed from
            ' both collections. They stay in the shared list, but only the head relation is
            ' registered and selected.
            If lIndex > 1 Then
                oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                oMatRel.lSelectedContainer = 0
                oMatRel.sInternalUUID = ""
                oMatRel.eSide = oCDMaterial.oMaterialRelation.eSide
                oMatRel.collAllMatRelsForMaterial = collMRs
                oCDAta.colMaterialRelations.Remove(oMatRel.sOID)
                oState.oProcess.oContainerBunch.collMaterialRelation.Remove(oMatRel.sOID)
                oMatRel = Nothing
            Else
                oMatRel.lSelectedContainer = 1
                If Not oCDAta.colMaterialRelations.IsItem(oMatRel.sOID) Then
                    oCDAta.colMaterialRelations.AddReference(oMatRel, False, False)
                End If
            End If
        Next

        ' The upper bound is read once, and each pass removes container 1, so the loop consumes
        ' every container present at entry. Example: three containers left give three new
        ' materials and an empty collection.
        For lIndex = 1 To collBDOContainers.Count
            oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
            ' A new material has a temporary OID and takes over the OID of the next unused stored
            ' relation, if one is left. Example: the caller stopped at relation 1 of 3, so the new
            ' materials take the OIDs of relations 2 and 3, and a third one keeps its temporary
            ' OID.
            If oCDataMan.IsTempID(oCDMaterial.oMaterialRelation.sOID) Then
                lro1 = lro1 + 1
                If lro1 <= collBDOMatRels.Count Then
                    bdoMatRel = collBDOMatRels(lro1)
                    oCDMaterial.oMaterialRelation.SetOID(CStr(bdoMatRel.GetAttribute("OID")))
                    oCDMaterial.oMaterialRelation.SetOIDReal(CStr(bdoMatRel.GetAttribute("OID")))
                End If
            End If

            ' Always uses the first remaining container, since the previous one was removed at the
            ' end of the last pass.
            bdoContainer = collBDOContainers(1)
            CreateContainer(bdoContainer, oCDMaterial, Not oState.bLoadOnStartUp, False, False)
            oCDMaterial.oMaterialRelation.lSelectedContainer = 0
            oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
            collMRs.Add(oCDMaterial.oMaterialRelation)
            oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collMRs
            ' The new relation is taken out of the process bunch again. It stays in the shared
            ' sibling list and is marked for repositioning after the load.
            oState.oProcess.oContainerBunch.collMaterialRelation.Remove(oCDMaterial.oMaterialRelation.sOID)
            collBDOContainers.Remove(1)
            oCDMaterial.oMaterialRelation.bRepositionAfterLoad = True
        Next

        LoadAllOtherLogisticLTs = True

        oCCallStack.RemoveLast()

    End Function

    '+++ VERSION 5 +++
    Public Function LoadMaterial(ByRef oCDProcess As CD_Process, _
                                 ByRef oBDOProcess As DOProjectRoot, _
                                 ByRef oProductVariant As CD_ProductVariant, _
                                 ByRef bLoadOnStartUp As Boolean, _
                                 ByVal bIsSameProc As Boolean, _
                                 ByRef m_bLogistikDataHasChanged As Boolean) As Boolean

        ' Entry point for one process. For each start-position relation it resolves the part,
        ' builds the attribute collection and creates the material. Unless the part repeats the
        ' previous process's part, it then loads planning relations, colours and containers and
        ' reconciles them in LoadMaterial_Sub. lIndex is only a progress marker that the error
        ' handler reports. The result is set to False on an error or when LoadMaterial_Sub fails,
        ' which also ends the loop.
        On Error GoTo LoadMaterial_Error

        Dim bdoPart As DOProjectRoot
        Dim bdoPosV As DOProjectRoot
        Dim bdoRelationPUCFP As DOProjectRoot
        Dim bdoRelation_ManuConcept_PC As DOProjectRoot
        Dim colMaterialAttributes As Collection
        Dim collBDOContainers As Collection
        Dim colMatPlanningRelations As Collection
        Dim oCDMaterial As CD_Material
        Dim lIndex As Short
        Dim rsRelations As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim sName_PartNumber As String
        Dim sName_PartNumberShort As String
        Dim sName_Quantity As String
        Dim lResult_UseNumberFromChild As Integer
        Dim sUseNumberFromChild As String
        Dim attCol As CE5_AttributeColl

        ' Init takes the start-up flag. The process and the same-process flag must be set before
        ' CreateProcess_CreateMaterial runs, because it reads both.
        oState.Init(bLoadOnStartUp)
        oState.oProcess = oCDProcess
        oState.bIsSameProc = bIsSameProc

        '+++ VERSION 3 +++
        lIndex = 410

        '+++ VERSION 3 +++
        sName_PartNumber = oConfig.GetAttName(enumConfiguration.PT_PART, "name", "name")
        sName_PartNumberShort = oConfig.GetAttName(enumConfiguration.PT_PART, "nameshort", "nameshort")
        sName_Quantity = oConfig.GetAttName(enumConfiguration.PT_PROC_FIRSTPROCESSES_PROD, "nameshort", "nameshort")

        '+++ VERSION 3 +++
        attCol = New CE5_AttributeColl
        ' attCol lists, in this order, the three attributes that gGetAttributes reads in the
        ' non-DC path. CreateProcess_CreateMaterial reads the part number and short number by
        ' positions 2 and 3, so the order must match.
        attCol.Add("OID", enumDataType.TYPE_STRING, "")
        attCol.Add(sName_PartNumber, enumDataType.TYPE_STRING, "")
        attCol.Add(sName_PartNumberShort, enumDataType.TYPE_STRING, "")

        ' An optional machine-wide registry value. When it is non-empty and the DC feature is on,
        ' the attribute collection is built by hand, and the value names the child type that the
        ' child-based option looks for.
        sUseNumberFromChild = gGetKeyValue("Software\selveto\ergoplan\common", _
                                           "DEL_USE_PARTNUM_FROM_CHILD", _
                                           HKEY_LOCAL_MACHINE, "", True)

        lIndex = 420
        '+++ VERSION 3 +++
        'Get the processes from each pg at the start positions
        rsRelations = oBDOProcess.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_FIRSTPROCESSES_PROD, _
                                                                "proc_firstprocesses_prod"))

        ' Without a relation enumeration the process gets no materials.
        If Not rsRelations Is Nothing Then

            ' GetSingleNext returns Nothing at the end. The loop fetches the next relation at its
            ' bottom and again before every Continue Do, which bypasses that bottom fetch.
            bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext

            '+++ VERSION 3 +++
            'Loop thru the processes on the start positions
            Do While Not bdoRelation_ManuConcept_PC Is Nothing

                ' Per-relation flags are cleared before each part, so a previous part's container
                ' state cannot leak into the next.
                oState.bContainerChanged = False
                oState.bMoreContainers = False
                oState.bMoreThanOneRelation = False
                oState.bIsSamePart = False

                ' With process locking enabled, a failed temporary lock jumps to the error label.
                ' As no error is raised, nothing is reported, and the remaining relations are not
                ' loaded.
                If oGlobalSettings.bLockProcesses Then
                    lIndex = 420
                    If Not oParent.oParent.LockObject(bdoRelation_ManuConcept_PC, EPIPDCLIENTLib.EPLockMode.EP_LOCK_TEMP, True) Then
                        GoTo LoadMaterial_Error
                    End If
                End If

                'Set left 2 side from the process
                lIndex = 425
                bdoRelationPUCFP = bdoRelation_ManuConcept_PC.GetAttribute("relationobject2")
                lIndex = 430
                ' Only relations whose second object is of the part type are loaded; anything else
                ' is skipped.
                If Not gIsTypeOk(bdoRelationPUCFP, enumConfiguration.PT_PART, False) Then
                    bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext
                    Continue Do
                End If

                'Getting attributes for creating materials and containers

                lIndex = 450
                '+++ VERSION 3 +++
                If oFeature.IsDC AndAlso Not String.IsNullOrEmpty(sUseNumberFromChild) Then
                    lResult_UseNumberFromChild = 1
                Else
                    lResult_UseNumberFromChild = 0
                End If

                ' With the flag set, the attribute collection is built by hand according to
                ' ePartLoadOption. BY_PARENT reads the OID and numbers from the product under the
                ' PosV. USE_CHILD keeps the PosV OID but reads the numbers from the child of the
                ' registry-named type. REGULAR reads everything from the part itself.
                If lResult_UseNumberFromChild <> 0 Then

                    bdoPart = bdoRelation_ManuConcept_PC.GetAttribute("relationobject2")

                    'If the second part is the real part, look for the Part belonging to the process View
                    If oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_BY_PARENT Then
                        lIndex = 500

                        colMaterialAttributes = New Collection

                        '+++ VERSION 3 +++
                        bdoPosV = lGetProductFromPosV(bdoPart)

                        If bdoPosV Is Nothing Then
                            ' A PosV without a product is logged and skipped.
                            oCApp.Log(gFPrint(TT("The process %1 is linked to a PosV, which has no part assigned, or the process is directly linked to a part, not a PosV!"), oCDProcess.sNR), TT("Loading parts relations"))
                            bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext
                            Continue Do
                        End If

                        colMaterialAttributes.Add(GetAttrib(bdoPosV, "OID", Nothing, enumDataType.TYPE_STRING), "OID")
                        colMaterialAttributes.Add(GetAttrib(bdoPosV, sName_PartNumber, "", enumDataType.TYPE_STRING), sName_PartNumber)
                        colMaterialAttributes.Add(GetAttrib(bdoPosV, sName_PartNumberShort, "", enumDataType.TYPE_STRING), sName_PartNumberShort)
                    Else
                        'The part number is taken from the child of the PosV
                        If oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_USE_CHILD Then

                            colMaterialAttributes = New Collection

                            ' With a type name, lGetProductFromPosV returns the first node child
                            ' whose type name matches; Nothing means there is no such child.
                            Dim bdoPosVChild As DOProjectRoot = lGetProductFromPosV(bdoPart, sUseNumberFromChild)

                            If bdoPosVChild Is Nothing Then
                                oCApp.Log(gFPrint(TT("The process %1 is linked to a PosV, which has no PosVH assigned!"), oCDProcess.sNR), TT("Loading parts relations"))
                                bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext
                                Continue Do
                            End If

                            bdoPosV = bdoPart
                            colMaterialAttributes.Add(GetAttrib(bdoPosV, "OID", Nothing, enumDataType.TYPE_STRING), "OID")
                            colMaterialAttributes.Add(GetAttrib(bdoPosVChild, sName_PartNumber, "", enumDataType.TYPE_STRING), sName_PartNumber)
                            colMaterialAttributes.Add(GetAttrib(bdoPosVChild, sName_PartNumberShort, "", enumDataType.TYPE_STRING), sName_PartNumberShort)
                        Else
                            If oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_REGULAR Then
                                lIndex = 600
                                bdoPosV = bdoPart
                                colMaterialAttributes = New Collection
                                colMaterialAttributes.Add(GetAttrib(bdoPosV, "OID", "", enumDataType.TYPE_STRING), "OID")
                                colMaterialAttributes.Add(GetAttrib(bdoPosV, sName_PartNumber, "", enumDataType.TYPE_STRING), sName_PartNumber)
                                colMaterialAttributes.Add(GetAttrib(bdoPosV, sName_PartNumberShort, "", enumDataType.TYPE_STRING), sName_PartNumberShort)
                            End If
                        End If
                    End If
                Else

                    'Set production - product relation
                    bdoPart = bdoRelation_ManuConcept_PC.GetAttribute("relationobject2")

                    'If the second part is the real part, look for the Part belonging to the process View
                    If oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_BY_PARENT Then
                        ' Without the flag, BY_PARENT swaps in the product under the PosV, and
                        ' every other option keeps the part. The attribute helper then reads the
                        ' OID, number and short number from it.
                        lIndex = 500

                        bdoPosV = lGetProductFromPosV(bdoPart)

                        If bdoPosV Is Nothing Then
                            oCApp.Log(gFPrint(TT("The process %1 is linked to a PosV, which has no part assigned, or the process is directly linked to a part, not a PosV!"), oCDProcess.sNR), TT("Loading parts relations"))
                            bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext
                            Continue Do
                        End If
                    Else
                        lIndex = 600
                        bdoPosV = bdoPart
                    End If

                    colMaterialAttributes = attCol.gGetAttributes(bdoPosV)

                End If

                ' The quantity comes from the start-position relation, defaulting to 1, and is
                ' stored under the key "Quantity" that CreateProcess_CreateMaterial reads by name.
                colMaterialAttributes.Add(GetAttrib(bdoRelation_ManuConcept_PC, sName_Quantity, 1, enumDataType.TYPE_NUMBER_FROM_STRING), "Quantity")

                '+++ VERSION 2 ++
                oCDMaterial = CreateProcess_CreateMaterial(colMaterialAttributes, True)

                ' CreateProcess_CreateMaterial sets bIsSamePart when AddMaterial reports the part
                ' as the last one already present; nothing further is loaded for it.
                If oState.bIsSamePart Then
                    '           The part of this process (bdoPart) is the same like on the process before (same proc)
                    '           Every important information is contained on the material component of the ocdProcess
                Else
                    ' The order of the next calls matters. The planning relations fill
                    ' collColoursRelObj2, GetRelObj1Colours fills collColoursRelObj1, and
                    ' CreateProcess_LoadContainer may remove rejected codes from it and set
                    ' bMoreThanOneRelation. LoadMaterial_Sub relies on all of that.
                    lIndex = 700
                    '+++ VERSION 3 +++
                    ' The collection has no type in its name since it does NOT contain BDOs but a COLLECTION of BDO A-T-T-R-I-B-U-T-E-S
                    ' like OID of a component, etc (do not make any assumptions, label a collection with semantic info of contents)
                    colMatPlanningRelations = CreateProcess_LoadMatPlanningRelations(oBDOProcess, bdoPosV, oParent.oParent.sManuConceptOID, oProductVariant.lSequenceNumber)

                    lIndex = 710
                    Call GetRelObj1Colours(oCDProcess, bdoPart)

                    lIndex = 720
                    '+++ VERSION 3 +++
                    collBDOContainers = CreateProcess_LoadContainer(oCDProcess, bdoPart)

                    lIndex = 730
                    ' A failing sub-load stops the loop, so later start-position relations of this
                    ' process stay unloaded.
                    If Not LoadMaterial_Sub(oCDProcess, collBDOContainers, oCDMaterial, colMatPlanningRelations, colMaterialAttributes, bLoadOnStartUp, bIsSameProc) Then
                        LoadMaterial = False
                        Exit Do
                    End If
                End If

                bdoRelation_ManuConcept_PC = rsRelations.GetSingleNext
            Loop   '+++ VERSION 3 +++

        End If

        '15.07.03
        collColoursRelObj2 = Nothing

        ' Copies the change flag to the caller. An error jumps past this line, so the caller's
        ' flag is then left unchanged.
        m_bLogistikDataHasChanged = oState.bLogistikDataHasChanged

LoadMaterial_Error:

        '+++ VERSION 3 +++
        If Err.Number <> 0 Then
            ' The report includes lIndex, the last progress marker reached, plus the process
            ' number and name.
            Call gReportError(gFPrint("CE5_LoadMaterial::LoadMaterial, %1", lIndex), Err.Number, Err.Description & " | " & oCDProcess.sNR & " | " & oCDProcess.sName, False, 16, "")
            LoadMaterial = False
        End If

    End Function

    '+++ VERSION 5 +++
    Private Function lGetProductFromPosV(ByRef bdoPosV As DOProjectRoot, _
                                         Optional ByRef sChldPTName As String = vbNullString) As DOProjectRoot

        ' Walks the "nodes" children of the PosV. Without a type name, the second relation object
        ' of the first child is returned; with one, the first such object whose type's "name"
        ' equals it. Nothing is returned when there are no children or none matches. Example:
        ' nodes pointing to objects of types T1 and T2, called with T2, return the second object.
        Const cProcedure As String = "lGetProductFromPosV"
        oCCallStack.Add(cProcedure)

        Dim bdoRet As DOProjectRoot = Nothing
        Dim bdoTmpRet As DOProjectRoot
        Dim collREs As EPIPDCLIENTLib.IEnumBaseDataObject

        collREs = bdoPosV.GetChildren("nodes")
        If Not collREs Is Nothing Then
            bdoTmpRet = collREs.GetSingleNext()
            Do Until bdoTmpRet Is Nothing
                If Not String.IsNullOrEmpty(sChldPTName) Then
                    ' PART NUMBER IS CHILD

                    Dim bdoChild As DOProjectRoot = bdoTmpRet.GetAttribute("relationobject2")
                    Dim bdoPT As DOProjectRoot = bdoChild.GetAttribute("ergoplantype")

                    If bdoPT.GetAttribute("name") = sChldPTName Then
                        bdoRet = bdoChild
                        Exit Do
                    End If
                Else
                    bdoRet = bdoTmpRet.GetAttribute("relationobject2")
                    Exit Do
                End If
                bdoTmpRet = collREs.GetSingleNext
            Loop
        End If

        oCCallStack.RemoveLast()

        Return bdoRet

    End Function
    '+++ VERSION 5 +++
    Private Function GetPPPRelations(ByRef oCDProcess As CD_Process, ByRef oBDOPart As DOProjectRoot, Optional ByRef bUseColourCode As Object = False) As Collection

        ' Returns the plant-provides-product relations of the part, sorted ascending by colour
        ' code when bUseColourCode is true. With the production-line feature, only relations whose
        ' production line belongs to the process are kept. An empty collection means no relations;
        ' on an error the result is Nothing.
        Const cProcedure As String = "CE5_Load::GetPPPRelations" : oCCallStack.Add(cProcedure)

        Dim rsRelations As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim collReturnRelations As Collection
        Dim bdoRelation As DOProjectRoot
        Dim sName_ColourCode As String
        Dim sProductionline As String

        On Error GoTo GetPPPRelations_Error

        ' bUseColourCode is an Object; under Option Strict Off it is converted to Boolean here.
        If bUseColourCode Then
            sName_ColourCode = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", _
                                                  "cust_colourcode")

            rsRelations = oBDOPart.GetChildrenSorted(oConfig.GetPTType(enumConfiguration.PT_PLANT_PROVIDES_PROD, _
                                                                       "plant_provides_prod_reverse"), sName_ColourCode, EPSortOrder.EP_ASCENDING)
        Else
            rsRelations = oBDOPart.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PLANT_PROVIDES_PROD, _
                                                                 "plant_provides_prod_reverse"))
        End If

        collReturnRelations = New Collection

        If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then

            sProductionline = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "productionline", _
                                                 "productionline")

            If Not rsRelations Is Nothing Then
                bdoRelation = rsRelations.GetSingleNext
                Do While IsSomethingBDO(bdoRelation)
                    ' IsInProductionline decides for each relation; the name of the
                    ' production-line attribute is resolved from configuration.
                    If oCDProcess.IsInProductionline(bdoRelation.GetAttribute(sProductionline)) Then
                        collReturnRelations.Add(bdoRelation)
                    End If
                    bdoRelation = rsRelations.GetSingleNext
                Loop
            End If
        Else
            If Not rsRelations Is Nothing Then
                bdoRelation = rsRelations.GetSingleNext
                Do While IsSomethingBDO(bdoRelation)
                    collReturnRelations.Add(bdoRelation)
                    bdoRelation = rsRelations.GetSingleNext
                Loop
            End If
        End If

        GetPPPRelations = collReturnRelations

        oCCallStack.RemoveLast()

' This label is also reached by falling through. Err.Number is then 0, and the collection built
' above is returned.
GetPPPRelations_Error:

        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_Load::GetPPPRelations"), Err.Number, Err.Description & " | " + oBDOPart.GetAttribute("nameshort") + " | " + oBDOPart.GetAttribute("name"), False, 16, "")

            GetPPPRelations = Nothing   ' Set to empty value in case of an error...
        End If

    End Function
    '+++ VERSION 2 ++
    Private Sub GetRelObj1Colours(ByRef oCDProcess As CD_Process, ByRef oBDOPart As DOProjectRoot)

        ' Collects the colour codes of the part's container relations into collColoursRelObj1. The
        ' relations come sorted by colour, so equal codes are adjacent. A repeat of the previous
        ' code gets the running index appended to its key, so Add does not fail. Example: codes A,
        ' A, B give keys A, A2 and B with values A, A and B. On an error the temporary list is
        ' emptied and collColoursRelObj1 becomes Nothing.
        Dim collRelations As Collection
        Dim collColorsTemp As Collection
        Dim lIndex As Short
        Dim iIndex As Integer
        Dim bdoRelationPUCFP As DOProjectRoot
        Dim bdoProdOrProdSegment As DOProjectRoot
        Dim sActualColor As String
        Dim rel_plant_provides_prod_colour_code As String
        Dim sLastColor As String = ""

        oCCallStack.Add("CE5_Load::CreateProcess_GetRelObj1Colours")

        On Error GoTo LoadMaterial_Error

        ' iIndex counts only container relations, starting at 1, and is what gets appended to the
        ' key of a repeated code.
        iIndex = 1

        collColorsTemp = New Collection

        rel_plant_provides_prod_colour_code = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", _
                                                            "cust_colourcode")

        collRelations = GetPPPRelations(oCDProcess, oBDOPart, True)

        If Not collRelations Is Nothing Then
            For lIndex = 1 To collRelations.Count

                bdoProdOrProdSegment = collRelations(lIndex)
                bdoRelationPUCFP = bdoProdOrProdSegment.GetAttribute("relationobject1")
                ' Relations whose first object is not a container are ignored and do not advance
                ' iIndex.
                If gIsTypeOk(bdoRelationPUCFP, enumConfiguration.PT_CONTAINER, False) Then

                    sActualColor = CType(GetAttrib(bdoProdOrProdSegment, rel_plant_provides_prod_colour_code, "", enumDataType.TYPE_STRING), String)

                    If iIndex > 1 And sLastColor = sActualColor Then
                        collColorsTemp.Add(sActualColor, sActualColor & CStr(iIndex))
                    Else
                        collColorsTemp.Add(sActualColor, sActualColor)
                    End If
                    sLastColor = sActualColor
                    iIndex = iIndex + 1
                End If
            Next
        End If
        collColoursRelObj1 = collColorsTemp

LoadMaterial_Error:

        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_LoadMaterial::GetRelObj1Colours"), Err.Number, Err.Description & " | " + oBDOPart.GetAttribute("nameshort") + " | " + oBDOPart.GetAttribute("name"), False, 16, "")

            ' Removing item 1 Count times empties the list, because the upper bound is read once.
            For lIndex = 1 To collColorsTemp.Count
                collColorsTemp.Remove(1)
            Next
            collColoursRelObj1 = Nothing
        End If

        oCCallStack.RemoveLast()

    End Sub
    '+++ VERSION 2 ++
    '
    '   *Attribute: collMaterialAttributes(1) = bdoPart OID
    '               collMaterialAttributes(2) = sName_PartNumber (PartNumber or description?)
    '               collMaterialAttributes(3) = sName_PartNumberShort
    '               collMaterialAttributes(4) = Amount/Quantity
    Private Function CreateProcess_CreateMaterial(ByRef collMaterialAttributes As Collection, _
                                                  Optional ByRef bIsNewMaterial As Boolean = False) As CD_Material

        ' Creates the CD_Material for one part. A temporary OID is drawn first, from the
        ' same-process pool when the process is loaded again. The relation gets that OID unless
        ' AddMaterial reports the part as the last one present (bIsLast); in that case bIsSamePart
        ' is set and the relation keeps its OID. Attributes are read by the keys "OID" and
        ' "Quantity" and by positions 2 and 3.
        Dim bIsLast As Boolean
        Dim oCDMaterial As CD_Material
        Dim strNewOID As String

        If oState.bIsSameProc Then
            strNewOID = oCDataMan.GetSameProcTempOID(oState.oProcess.sOIDReal)
        Else
            strNewOID = oCDataMan.GetTempOID()
        End If

        If bIsNewMaterial Then
            oCDMaterial = oState.oProcess.AddMaterial(collMaterialAttributes("OID"), _
                                                      collMaterialAttributes("OID"), _
                                                      collMaterialAttributes(2), _
                                                      collMaterialAttributes(3), _
                                                      collMaterialAttributes("Quantity"), bIsLast)
        Else
            ' A material built here is not added to the process; only its relation is added to the
            ' container bunch.
            oCDMaterial = New CD_Material

            ' IsNew is set to false because this material is not considered to be new in the database
            oCDMaterial.oMaterialRelation = oState.oProcess.oContainerBunch.collMaterialRelation.Add(oCDMaterial, oState.oProcess.oContainerBunch, "")

            oCDMaterial.SetData(collMaterialAttributes("OID"), collMaterialAttributes("OID"), _
                                collMaterialAttributes(2), collMaterialAttributes(3), collMaterialAttributes("Quantity"), _
                                oCDMaterial.oMaterialRelation)
        End If

        ' bIsLast starts False and can change only through AddMaterial, so materials built by the
        ' other branch always get the temporary OID.
        If bIsLast Then
            oState.bIsSamePart = True
        Else
            oCDMaterial.oMaterialRelation.SetOID(strNewOID)
            oCDMaterial.oMaterialRelation.SetOIDReal(strNewOID)
        End If

        Return oCDMaterial

    End Function

    '+++ VERSION 3 +++
    Private Function CreateProcess_LoadMatPlanningRelations(ByRef oBDOProcess As DOProjectRoot, _
                                                            ByRef oBDOProductOrPosV As DOProjectRoot, _
                                                            ByVal sManuConceptOID As String, _
                                                            ByVal lPVSequenceNumber As Integer) As Collection

        ' Loads the stored planning relations between this process and the product, sorted by the
        ' colour code found in field 19 of the attribute resolved under the key "note", and
        ' rebuilds collColoursRelObj2 from the same codes. New balancings and the add-model status
        ' skip the query and return an empty collection. A repeated colour code triggers a
        ' one-time warning, lRepairDuplicatedPUCFP and a full restart. On any other error the
        ' emptied collection is returned.
        Const cProcedure As String = "CE5_Load::CreateProcess_LoadMatPlanningRelations"
        oCCallStack.Add(cProcedure)

        Dim lIndex As Short

        Dim rsRelations As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoProductInProcess As DOProjectRoot
        Dim colReturnMatPlgRels As Collection
        Dim bIsIn As Boolean
        Dim bdoRelationProduct As DOProjectRoot
        Dim bExists As Boolean

        Dim bdoPUCFP As DOProjectRoot

        Dim lIndex1 As Integer

        '+++ VERSION 3 +++
        Dim bErrHasOccured As Boolean = False

        Dim sValue As String
        Dim lValue As Integer
        Dim sValueTemp As String

        Dim sName_ColourCode As String
        Dim sName_Name As String
        Dim sName_NameShort As String

        '+++ VERSION 3 +++

LoadLogistika_CheckMultiUsageOfRelation_NextRecord:

        ' Restart point after a repair: everything below is rebuilt from scratch. bErrHasOccured
        ' is declared above the label and keeps its value, so the warning appears only once per
        ' call.
        CreateProcess_LoadMatPlanningRelations = Nothing
        colReturnMatPlgRels = New Collection
        collColoursRelObj2 = New Collection

        ' 12.10.04: do not load material planning data on the start position
        If oCDAta.IsNewBalancing() Or oParent.oParent.eE5Status = enumE5ConnectionStatus.SS_ADD_MODEL Then GoTo LoadLogistika_CheckMultiUsageOfRelation_End

        '+++ VERSION 3 +++
        sName_ColourCode = oConfig.GetAttName(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, "note", "note")
        sName_Name = oConfig.GetAttName(enumConfiguration.PT_PROCESS, "nameshort", "nameshort")
        sName_NameShort = oConfig.GetAttName(enumConfiguration.PT_PART, "nameshort", "nameshort")

        ' The shared query machine is reset and then restricted to relationship rows with this
        ' relation type, owner, source and target. It is reset again after reading, so the next
        ' query starts clean.
        Call oParent.oParent.oQueryMachine.ResetSearch(0)   ' 21.09.06
        Call oParent.oParent.oQueryMachine.SetSearchTable("relationship")
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationname", 1, oConfig.GetPTType(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, _
                                                                                                   "proc_usescontainerfrom_prod"), 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("ownerergoitem", 1, oParent.oParent.oBDO_ManuConcept, 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationobjectsource", 1, oBDOProcess, 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationobjecttarget", 1, oBDOProductOrPosV, 1)

        rsRelations = oParent.oParent.oQueryMachine.GetSearchResult

        If Not rsRelations Is Nothing Then
            bdoProductInProcess = rsRelations.GetSingleNext()

            If IsSomethingBDO(bdoProductInProcess) Then
                Do

                    '+++ VERSION 5 +++
                    ' If lPVSequenceNumber is <= 0 this is the master posV, then no matter if the relation has
                    ' the correct sequence number or not, since there is only one master PV
                    If oFeature.IsFeatureSet(enumFeature.F_SAME_PROC_IN_DIFFERENT_PG) And lPVSequenceNumber > 0 And Not oCDataMan.bNewPVSequenceNumber Then
                        ' When the same process may stand in different production segments, only
                        ' relations whose internalbalancingdata equals the PV sequence number
                        ' belong to this PV. A sequence number of 0 or less, or new sequence
                        ' numbering, accepts all of them.
                        lValue = CType(GetAttrib(bdoProductInProcess, "internalbalancingdata", 1, enumDataType.TYPE_NUMBER_FROM_STRING), Integer)
                        bIsIn = IIf(lValue = lPVSequenceNumber, True, False)
                    Else
                        bIsIn = True
                    End If


                    'now test the product id
                    If bIsIn Then

                        bdoRelationProduct = bdoProductInProcess.GetAttribute("relationobject2")
                        If IsSomethingBDO(bdoRelationProduct) Then
                            ' Only relations whose target is the queried product or PosV are used.
                            If bdoRelationProduct.GetAttribute("OID") = oBDOProductOrPosV.GetAttribute("OID") Then
                                ' c_logistika_source_relation is tranfered to c_relation_timking
                                ' 1. get new attributes from relation c_proc2reltype/target/source
                                ' 2. get all products for this process
                                ' 3. get old attributes from relation c_p2p/target/sourc
                                ' 4. delete old relation
                                ' 5. create new relation

                                sValueTemp = CType(bdoProductInProcess.GetAttribute(sName_ColourCode), String)

                                ' The colour code is field 19 of the "|"-separated attribute
                                ' value; values with fewer fields carry no logistic data.
                                If oCMPASupport.gGetStringItemNo(sValueTemp, "|") >= 19 Then

                                    '+++ VERSION 4 +++
                                    sValue = oCMPASupport.gGetStringItem(sValueTemp, "|", 19)

                                    ' 27.12.05 protect against multiple container the same colour code
                                    On Error Resume Next
                                    ' A keyed Add raises on a duplicate code; Resume Next turns
                                    ' that into a check of Err.Number.
                                    collColoursRelObj2.Add(sValue, sValue)
                                    If Err.Number <> 0 Then
                                        Err.Clear()
                                        On Error GoTo LoadMatPlanningRelations_Error
                                        ' 27.12.05 This relation is not ok, we need another proc_usescontainerfrom_prod relation
                                        ' find the youngest relation, delete all other relations
                                        If Not bErrHasOccured Then
                                            MsgBox(TT("The balancing contains corrupt data!") & vbCrLf & _
                                            TT("The relation proc_usescontainerfrom_prod is NOT unique.") & vbCrLf & _
                                            TT("Trying to repair the balancing.") & vbCrLf & vbCrLf & _
                                            gFPrint(TT("Please check the material planning for part '%1' of process '%2'."), _
                                                    oBDOProductOrPosV.GetAttribute(sName_NameShort), oBDOProcess.GetAttribute(sName_Name)), _
                                                   MsgBoxStyle.Critical, TT("Balancing data corrupt"))
                                            bErrHasOccured = True
                                        End If

                                        ' Deletes all but one of the duplicate relations in the
                                        ' database, then jumps back to run the query again on the
                                        ' repaired data.
                                        Call lRepairDuplicatedPUCFP(oBDOProcess, oBDOProductOrPosV, lPVSequenceNumber, sValue)

                                        colReturnMatPlgRels = Nothing
                                        collColoursRelObj2 = Nothing

                                        ' 27.12.05 Try again, but reset local variables
                                        GoTo LoadLogistika_CheckMultiUsageOfRelation_NextRecord
                                    End If

                                    On Error GoTo LoadMatPlanningRelations_Error
                                    bExists = False  ' it's a new colour code

                                    ' 05.07.07: Sort colour codes (string compare)
                                    ' Insert colour code at correct index
                                    For lIndex1 = 1 To colReturnMatPlgRels.Count
                                        ' Insertion into a sorted list: the new relation goes
                                        ' before the first entry whose code compares greater,
                                        ' ignoring case. Example: entries B and D with the new
                                        ' code C give StrComp(B, C) = -1 and StrComp(D, C) = 1, so
                                        ' C is inserted at index 2, giving B, C, D. An entry
                                        ' without field 19 also gets the new relation inserted
                                        ' before it.
                                        bdoPUCFP = colReturnMatPlgRels.Item(lIndex1)
                                        sValueTemp = CType(bdoPUCFP.GetAttribute(sName_ColourCode), String)
                                        If oCMPASupport.gGetStringItemNo(sValueTemp, "|") >= 19 Then
                                            sValueTemp = oCMPASupport.gGetStringItem(sValueTemp, "|", 19)
                                            If StrComp(sValueTemp, sValue, CompareMethod.Text) = 1 Then
                                                colReturnMatPlgRels.Add(bdoProductInProcess, , lIndex1)
                                                bExists = True
                                                Exit For
                                            End If
                                        Else
                                            colReturnMatPlgRels.Add(bdoProductInProcess, , lIndex1)
                                            bExists = True
                                        End If
                                    Next
                                    If Not bExists Then
                                        ' When no greater code is found, an empty list takes a
                                        ' plain Add; otherwise After:=Count appends at the end.
                                        If colReturnMatPlgRels.Count = 0 Then
                                            colReturnMatPlgRels.Add(bdoProductInProcess)
                                        Else
                                            colReturnMatPlgRels.Add(bdoProductInProcess, , , colReturnMatPlgRels.Count)
                                        End If
                                    End If
                                Else
                                    ' 02.05.06 process the relations even without logistic data
                                    If colReturnMatPlgRels.Count = 0 Then
                                        ' Relations without logistic data are kept only if nothing
                                        ' has been collected yet.
                                        colReturnMatPlgRels.Add(bdoProductInProcess)
                                    End If
                                End If
                            Else
                                ' Reached when the target of a matched relation has a different
                                ' OID from the queried product; only a debug stop is issued, and
                                ' the relation is skipped.
                                Call gDebugStop("AB 28.12.05 kann der Fall eintreten???")
                            End If
                        End If
                    End If
                    bdoProductInProcess = rsRelations.GetSingleNext()
                Loop While IsSomethingBDO(bdoProductInProcess)

            End If
        End If

        Call oParent.oParent.oQueryMachine.ResetSearch(0)

LoadLogistika_CheckMultiUsageOfRelation_End:
        ' The normal exit and the skip for new balancings both return the collection built so far.
        CreateProcess_LoadMatPlanningRelations = colReturnMatPlgRels

LoadMatPlanningRelations_Error:
        If Err.Number <> 0 Then
            gReportError(gFPrint("CE5_Load::CreateProcess_LoadMatPlanningRelations, %1", lIndex), Err.Number, Err.Description & " | " + oBDOProcess.GetAttribute("nameshort") + " | " + oBDOProcess.GetAttribute("name"), False, 16, "")

            ' On an error the collection is emptied item by item and returned empty rather than as
            ' Nothing.
            For lIndex1 = 1 To colReturnMatPlgRels.Count
                colReturnMatPlgRels.Remove(1)
            Next
            CreateProcess_LoadMatPlanningRelations = colReturnMatPlgRels
        End If

        oCCallStack.RemoveLast()

    End Function

    '+++ VERSION 4 +++
    Private Sub lRepairDuplicatedPUCFP(ByRef bdoProcess As DOProjectRoot, _
                                       ByRef bdoProduct As DOProjectRoot, _
                                       ByRef lPVSequenceNumber As Integer, _
                                       ByRef sColorCode As String)

        ' Removes duplicated planning relations that carry sColorCode for this process and
        ' product, keeping exactly one. It runs the same query and sequence-number filter as
        ' CreateProcess_LoadMatPlanningRelations and collects the relations whose field 19 equals
        ' the code. It then deletes every relation older than the newest modification date, and
        ' after that deletes from the end until one of the newest remains. Example: dates d1 < d2
        ' = d2 delete the d1 relation and the last d2 relation, keeping the first d2.
        Dim rsRelations As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim bdoRelation As DOProjectRoot
        Dim bIsIn As Boolean
        Dim collRelations2Delete As Collection
        Dim dNewest As Date
        Dim dModificationDate As Date
        Dim lIndex As Integer
        Dim lValue As Integer
        Dim sTempColor As String
        Dim sName_ColourCode As String
        Dim sAnswer As String

        sName_ColourCode = oConfig.GetAttName(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, "note", "note")

        collRelations2Delete = New Collection

        Call oParent.oParent.oQueryMachine.ResetSearch(0)   ' 21.09.06
        Call oParent.oParent.oQueryMachine.SetSearchTable("relationship")
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationname", 1, oConfig.GetPTType(enumConfiguration.PT_PROC_UESESCONTAINERFROM_PROD, _
                                                                                                   "proc_usescontainerfrom_prod"), 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("ownerergoitem", 1, oParent.oParent.oBDO_ManuConcept, 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationobjectsource", 1, bdoProcess, 1)
        Call oParent.oParent.oQueryMachine.SetSearchAttribute("relationobjecttarget", 1, bdoProduct, 1)

        rsRelations = oParent.oParent.oQueryMachine.GetSearchResult

        If Not rsRelations Is Nothing Then
            bdoRelation = rsRelations.GetSingleNext()
            If IsSomethingBDO(bdoRelation) Then
                Do While IsSomethingBDO(bdoRelation)
                    ' 27.12.05 If the same process stands on two non-adjacent PGs, the
                    ' relation to the product can be found twice.
                    If oFeature.IsFeatureSet(enumFeature.F_SAME_PROC_IN_DIFFERENT_PG) And lPVSequenceNumber > 0 And Not oCDataMan.bNewPVSequenceNumber Then
                        ' Feature same process in two different productionsegments
                        lValue = CType(GetAttrib(bdoRelation, "internalbalancingdata", 1, enumDataType.TYPE_NUMBER_FROM_STRING), Integer)
                        bIsIn = IIf(lValue = lPVSequenceNumber, True, False)
                    Else
                        bIsIn = True
                    End If

                    If bIsIn Then
                        sTempColor = CType(bdoRelation.GetAttribute(sName_ColourCode), String)
                        If oCMPASupport.gGetStringItemNo(sTempColor, "|") >= 19 Then
                            sAnswer = oCMPASupport.gGetStringItem(sTempColor, "|", 19)
                            If sAnswer = sColorCode Then
                                dModificationDate = bdoRelation.GetAttribute("modificationdate")
                                ' dNewest starts at the default Date value, so the first real
                                ' modification date always replaces it.
                                If dModificationDate > dNewest Then
                                    dNewest = dModificationDate
                                End If
                                collRelations2Delete.Add(bdoRelation)
                            End If
                        End If
                    End If

                    bdoRelation = rsRelations.GetSingleNext()
                Loop

                ' collRelations2Delete holds equal relations; the youngest is kept,
                ' all older duplicates are deleted.
                lIndex = 1
                ' The index advances only when nothing is removed, since Remove shifts the later
                ' items down.
                Do While lIndex <= collRelations2Delete.Count
                    bdoRelation = collRelations2Delete(lIndex)
                    If bdoRelation.GetAttribute("modificationdate") < dNewest Then
                        collRelations2Delete.Remove(lIndex)
                        ' Older duplicates are deleted with the default options; the surplus
                        ' newest ones below are deleted with EP_EXTERNAL_ONLY.
                        bdoRelation.Delete()
                    Else
                        lIndex = lIndex + 1
                    End If
                Loop

                ' The remaining relations all carry the newest time stamp; keep only one of them.
                If collRelations2Delete.Count > 1 Then
                    Do While collRelations2Delete.Count > 1
                        bdoRelation = collRelations2Delete(collRelations2Delete.Count)
                        collRelations2Delete.Remove(collRelations2Delete.Count)
                        bdoRelation.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_EXTERNAL_ONLY)
                    Loop
                End If
            End If
        End If
        collRelations2Delete = Nothing
    End Sub
    '+++ VERSION 3 +++
    Private Function CreateProcess_LoadContainer(ByRef oCDProcess As CD_Process, ByRef oBDOProductOrPosV As DOProjectRoot) As Collection

        ' Collects the container relations of the part. bIsSamePart holds the logistics feature
        ' flag here. With the flag, relations come sorted by colour and are stored keyed by colour
        ' code. Without it, only one container is allowed: a second one ends the scan with a
        ' warning and sets bMoreThanOneRelation. The caller gets the partial collection in that
        ' case, and a new empty one on an error.
        Dim collReturnContainers As Collection = New Collection
        Dim lIndexValue As Integer

        oCCallStack.Add("CE5_Load::CreateProcess_LoadContainer")

        'Loading the containers for the material

        '+++ VERSION 3 +++
        On Error GoTo LoadContainer_Error

        Dim l1 As Short
        Dim collContainerRelation As Collection
        Dim bdoContainer As DOProjectRoot
        Dim bdoRelation As DOProjectRoot
        Dim lIndex As Short
        Dim bIsSamePart As Boolean
        Dim sName_Name As String
        Dim sNameShort As String
        Dim sValueColorCode As String
        Dim sName_ColourCode As String

        lIndex = 1000
        sName_Name = oConfig.GetAttName(enumConfiguration.PT_PART, "name", "name")
        sNameShort = oConfig.GetAttName(enumConfiguration.PT_PART, "nameshort", "nameshort")

        ' The name of the colour-code attribute depends on the DC configuration feature.
        If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
            sName_ColourCode = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", _
                                                  "rel_plant_provides_prod_colour_code")
        Else
            sName_ColourCode = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", _
                                                  "cust_colourcode")
        End If

        lIndex = 2000
        '25.10.07 Feature "Use Logistikdaten"
        bIsSamePart = oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK)
        lIndex = 2100
        collContainerRelation = GetPPPRelations(oCDProcess, oBDOProductOrPosV, bIsSamePart)

        lIndex = 3000
        If Not collContainerRelation Is Nothing Then
            For l1 = 1 To collContainerRelation.Count
                bdoRelation = collContainerRelation.Item(l1)

                ' 15.05.2008 One relation between PP and PUC but more than one PUC relation
                lIndex = 3100
                ' lIndexValue counts accepted containers and is checked before the type test.
                ' Example without the feature: the first container is accepted; at the next
                ' relation lIndexValue is 1, so the warning is shown and only the first container
                ' is returned.
                If lIndexValue > 0 And Not bIsSamePart Then
                    Call CreateProcess_LoadContainer_ShowMultiUsageError(oBDOProductOrPosV, sNameShort, sName_Name)
                    CreateProcess_LoadContainer = collReturnContainers
                    oState.bMoreThanOneRelation = True
                    ' Jumping to the error label with no error pending skips the report. The
                    ' return value set just above stands, and the call-stack entry is still
                    ' popped.
                    GoTo LoadContainer_Error
                End If

                'Set right 1 side from the process
                lIndex = 3200
                bdoContainer = bdoRelation.GetAttribute("relationobject1")
                If Not gIsTypeOk(bdoContainer, enumConfiguration.PT_CONTAINER, False) Then
                    Continue For
                End If

                lIndexValue = lIndexValue + 1

                lIndex = 3300
                If bIsSamePart Then
                    sValueColorCode = CType(GetAttrib(bdoRelation, sName_ColourCode, "", enumDataType.TYPE_STRING), String)
                    ' A container without a colour is added without a key and switches off the
                    ' keyed path. Any later container is then treated as in single-container mode
                    ' and triggers the multi-usage warning.
                    If sValueColorCode = "" Then
                        collReturnContainers.Add(bdoRelation)
                        bIsSamePart = False
                    Else
                        ' A second container with the same colour is reported, and one instance of
                        ' its code is taken out of collColoursRelObj1. Example: values A, A there
                        ' become A. Only the first container of that colour is kept.
                        If CreateProcess_LoadContainer_IsColor(collReturnContainers, sName_ColourCode, sValueColorCode) Then
                            Call CreateProcess_LoadContainer_ShowCCodeError(oBDOProductOrPosV, sNameShort, sName_Name, sValueColorCode)
                            Call CreateProcess_LoadContainer_RemoveColorFromCollColourRelObj1(sValueColorCode)
                        Else
                            collReturnContainers.Add(bdoRelation, sValueColorCode)
                        End If
                    End If
                Else
                    '++ VERSION 2 ++ #
                    '   + No group/plant environment -> standard
                    collReturnContainers.Add(bdoRelation)
                End If
            Next
        End If

        CreateProcess_LoadContainer = collReturnContainers

LoadContainer_Error:

        '+++ VERSION 3 +++
        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_Load::CreateProcess_LoadContainer, %1", lIndex), Err.Number, Err.Description, False, 16, "")

            CreateProcess_LoadContainer = New Collection
        End If

        oCCallStack.RemoveLast()

    End Function

    '+++ VERSION 4 +++
    Private Sub CreateProcess_LoadContainer_RemoveColorFromCollColourRelObj1(ByRef sColorCode As String)

        ' Removes only the first entry whose value equals the code. It compares values, not keys.
        ' Example: values A, A, B with keys A, A2, B lose the entry keyed A.
        Dim lIndex As Integer

        For lIndex = 1 To collColoursRelObj1.Count
            If collColoursRelObj1.Item(lIndex) = sColorCode Then
                collColoursRelObj1.Remove(lIndex)
                Exit Sub
            End If
        Next

    End Sub
    '+++ VERSION 4 ++
    Private Sub CreateProcess_LoadContainer_ShowCCodeError(ByRef oBDOProductOrPosV As DOProjectRoot, ByVal sNameshortPart As String, ByVal sNamePart As String, ByVal sColorCode As String)

        oCCallStack.Add("CE5_Load::CreateProcess_LoadContainer_ShowCCodeError")

        ' %1 and %2 are filled with the short name and the name read from the product, and %3 with
        ' the duplicated code.
        MsgBox(gFPrint(TT("The material %2, number %1 has at least two containers with colour code %3!") & vbNewLine & _
                      TT("Only the first container is loaded!"), _
                      oBDOProductOrPosV.GetAttribute(sNameshortPart), oBDOProductOrPosV.GetAttribute(sNamePart), sColorCode), MsgBoxStyle.Exclamation)

        oCCallStack.RemoveLast()

    End Sub

    '+++ VERSION 3 +++
    Private Sub CreateProcess_LoadContainer_ShowMultiUsageError(ByRef oBDOProductOrPosV As DOProjectRoot, ByVal sNameshortPart As String, ByVal sNamePart As String)

        oCCallStack.Add("CE5_Load::CreateProcess_LoadContainer_ShowMultiUsageError")

        ' The wording depends on whether the logistics feature is on; in both cases only the first
        ' container is used.
        If oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK) Then
            ' 09.05.2008 Multiuse of material-product-relation is not allowed with logistic-data feature
            MsgBox(gFPrint(TT("The material %2, number %1 is linked to more than one container, but has no logistic data!") & vbNewLine & _
                          TT("Only the first container is loaded!"), _
                          oBDOProductOrPosV.GetAttribute(sNameshortPart), oBDOProductOrPosV.GetAttribute(sNamePart)), MsgBoxStyle.Exclamation)
        Else
            MsgBox(gFPrint(TT("The material %2, number %1 is linked to more than one container!") & vbNewLine & _
                          TT("Only the first container is loaded!"), _
                          oBDOProductOrPosV.GetAttribute(sNameshortPart), oBDOProductOrPosV.GetAttribute(sNamePart)), MsgBoxStyle.Exclamation)
        End If
        oCCallStack.RemoveLast()

    End Sub
    '+++ VERSION 2 ++
    '   *Returns if the colour code is in the collBDOReturn
    Private Function CreateProcess_LoadContainer_IsColor(ByRef collBDOReturn As Collection, _
                                                         ByVal sColourCodeAttName As String, _
                                                         ByVal sColourCode As String) As Boolean

        oCCallStack.Add("CE5_Load::CreateProcess_LoadContainer_IsColor")

        ' Relies on the collection keys being colour codes, as CreateProcess_LoadContainer adds
        ' them; an unkeyed container without a colour is never found.
        CreateProcess_LoadContainer_IsColor = collBDOReturn.Contains(sColourCode)

        oCCallStack.RemoveLast()

    End Function

    '+++ VERSION 2 ++
    Private Function CreateContainer(ByRef oBDORelation As DOProjectRoot, _
                                     ByRef oMaterial As CD_Material, _
                                        Optional ByRef bSetContainerDefaultValues As Boolean = False, _
                                        Optional ByRef bActivateLogisticData As Boolean = False, _
                                        Optional ByRef bChangesAnswer As Boolean = False) As Boolean

        ' Builds oMaterial.oContainer from a container relation whose first object is the
        ' container. It sets the quantity, shelf data, geometry and height, and asks the user when
        ' the stored container size differs from the database. It writes default relation values
        ' for new balancings or on request. With the logistics feature it hands the logistic data
        ' to CreateContainer_LoadLogisticAttributes, whose bChangesAnswer and
        ' bActivateLogisticData results flow back ByRef. It returns False when there is no
        ' container object, when loading the logistic data fails, or on an error.
        Dim bdoContainer As DOProjectRoot
        Dim lLength As Integer
        Dim lWith As Integer
        Dim lHeigth As Integer
        Dim sName_Container_Length As String
        Dim sName_Container_Width As String
        Dim sName_Container_Height As String
        Dim sName_Container_ShelfPlanningAttributes As String
        Dim sName_Container_NumberOfLevels As String
        Dim sName_Container_AttNumberOfItems As String
        Dim sName_Name As String
        Dim sName_NameShort As String

        Dim lStoredMatAreaLength As Double
        Dim lStoredMatAreaWidth As Double

        Dim bUse As Boolean

        '   + Container attributes are attached to the relation, not to the container part

        On Error GoTo Container_Error

        CreateContainer = True
        ' bActivateLogisticData is an output only; it is cleared first so it carries only what
        ' this call decides.
        bActivateLogisticData = False

        '+++ VERSION 3 +++
        sName_Name = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "name", "name")
        sName_NameShort = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "nameshort", "nameshort")
        sName_Container_Length = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "length", "length")
        sName_Container_Width = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "width", "width")
        sName_Container_Height = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "height", "height")
        sName_Container_ShelfPlanningAttributes = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "alb_shelfplanningattributes", "alb_shelfplanningattributes")
        sName_Container_NumberOfLevels = oConfig.GetAttName(enumConfiguration.PT_CONTAINER, "numberoflevels", "numberoflevels")
        sName_Container_AttNumberOfItems = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "numberofitems", "")

        '+++ VERSION 3 +++
        'Set the right side (container) from the relation
        bdoContainer = oBDORelation.GetAttribute("relationobject1")

        ' Without a container object nothing is created, and oMaterial.oContainer keeps its
        ' previous value.
        If bdoContainer Is Nothing Then
            CreateContainer = False
            Exit Function
        End If

        '+++ VERSION 3 +++
        oMaterial.oContainer = New CD_Container
        oMaterial.oContainer.oMaterial = oMaterial

        ' The quantity per container comes from the relation's number-of-items attribute; zero,
        ' missing or negative values give 1.
        If GetAttrib(oBDORelation, sName_Container_AttNumberOfItems, 0, enumDataType.TYPE_NUMBER_FROM_STRING) > 0 Then
            oMaterial.oContainer.lPartsQuantity = GetAttrib(oBDORelation, sName_Container_AttNumberOfItems, 0, enumDataType.TYPE_NUMBER_FROM_STRING)
        Else
            oMaterial.oContainer.lPartsQuantity = 1
        End If


        Dim sAttShelfPlanVal As String
        Dim lDefaultShelfLevel As Integer

        sAttShelfPlanVal = CType(bdoContainer.GetAttribute(sName_Container_ShelfPlanningAttributes), String)
        ' Default shelf level: empty, non-numeric or negative text gives 0. Example: "3" gives 3,
        ' while "-2" or "x" give 0.
        If sAttShelfPlanVal = "" Or Not IsNumeric(sAttShelfPlanVal) Then
            lDefaultShelfLevel = 0
        Else
            If CType(sAttShelfPlanVal, Integer) < 0 Then
                lDefaultShelfLevel = 0
            Else
                lDefaultShelfLevel = CType(sAttShelfPlanVal, Integer)
            End If
        End If

        '+++ VERSION 4 +++
        oMaterial.oContainer.SetData(GetAttrib(bdoContainer, "OID", "", enumDataType.TYPE_ANY), _
                                     GetAttrib(bdoContainer, sName_Name, "", enumDataType.TYPE_STRING), _
                                     GetAttrib(bdoContainer, sName_NameShort, "", enumDataType.TYPE_STRING), _
                                     lDefaultShelfLevel, _
                                     GetAttrib(bdoContainer, sName_Container_NumberOfLevels, Nothing, enumDataType.TYPE_NUMBER))

        ' Clamps whatever SetData stored to at least 0.
        If oMaterial.oContainer.lDefaultShelfLevel < 0 Then oMaterial.oContainer.lDefaultShelfLevel = 0

        ' Two inconsistent cases reset the shelf data to 0 and 0 after a warning: a default level
        ' the container does not fit into, and no default level although CanBePutIntoShelf(0)
        ' reports a fitting shelf.
        If oMaterial.oContainer.lDefaultShelfLevel <> 0 Then
            ' Shelf level parameter was given or container have single shelf level -> normal operation mode

            If oMaterial.oContainer.CanBePutIntoShelf(oMaterial.oContainer.lDefaultShelfLevel) Then
                ' container can be put into the given shelf level
            Else
                MsgBox(gFPrint(TT("Shelf data of container %1 inconsistent!") & vbNewLine & _
                               TT("The container does not fit into its default shelf.") & vbNewLine & _
                               TT("Please change the properties of the container!"), _
                               oMaterial.oContainer.sName))

                oMaterial.oContainer.SetData(GetAttrib(bdoContainer, "OID", "", enumDataType.TYPE_ANY), _
                                             GetAttrib(bdoContainer, sName_Name, "", enumDataType.TYPE_STRING), _
                                             GetAttrib(bdoContainer, sName_NameShort, "", enumDataType.TYPE_STRING), _
                                             0, _
                                             0)

            End If
        Else
            ' no shelf level given but the container can be put into shelfes -> inconsistent data
            If oMaterial.oContainer.CanBePutIntoShelf(0) Then

                MsgBox(gFPrint(TT("Shelf data of container %1 inconsistent!") & vbNewLine & _
                               TT("The container can be placed in at least one shelf, but has no default shelf.") & vbNewLine & _
                               TT("Please change the properties of the container!"), _
                               oMaterial.oContainer.sName))

                oMaterial.oContainer.SetData(GetAttrib(bdoContainer, "OID", "", enumDataType.TYPE_ANY), _
                                             GetAttrib(bdoContainer, sName_Name, "", enumDataType.TYPE_STRING), _
                                             GetAttrib(bdoContainer, sName_NameShort, "", enumDataType.TYPE_STRING), _
                                             0, _
                                             0)

            End If
        End If

        'Set the dimensions to the container
        lLength = GetAttrib(bdoContainer, sName_Container_Length, 0, enumDataType.TYPE_NUMBER)
        lWith = GetAttrib(bdoContainer, sName_Container_Width, 0, enumDataType.TYPE_NUMBER)
        lHeigth = GetAttrib(bdoContainer, sName_Container_Height, 0, enumDataType.TYPE_NUMBER)

        '+++ VERSION 3 +++
        oMaterial.oContainer.pGeometry.Length = oMaterial.oMaterialRelation.dStoredContainerLength
        oMaterial.oContainer.pGeometry.Width = oMaterial.oMaterialRelation.dStoredContainerWidth

        '   Change in loaded data from the database -> unforeseen
        ' 08.03.07 added 0-check since also area size can be 0.
        If (oMaterial.oMaterialRelation.dStoredContainerLength <> lLength Or oMaterial.oMaterialRelation.dStoredContainerWidth <> lWith) And (oMaterial.oMaterialRelation.dStoredContainerLength > 0 Or oMaterial.oMaterialRelation.dStoredContainerWidth > 0) Then
            ' Once oState.bContainerChanged is set for this relation, no further prompt is shown,
            ' and the geometry stays at the stored size here.
            If Not oState.bContainerChanged Then
                bUse = bUseChangedContainerData(oMaterial.oProcess.sName, oMaterial.sName, oMaterial.oContainer.sName, enumContainerChangeType.CCT_CONTAINER_CHANGED)
                oMaterial.oMaterialRelation.bContainerDataChangedInE5 = True
                oMaterial.oMaterialRelation.bUseNewLogisticsData = bUse
                If bUse Then
                    ' 27.11.06 warn if the total length no longer fits into the material area
                    lStoredMatAreaLength = oMaterial.oMaterialRelation.GetTotalLength()
                    lStoredMatAreaWidth = oMaterial.oMaterialRelation.GetTotalWidth()
                    oMaterial.oContainer.pGeometry.Length = lLength
                    oMaterial.oContainer.pGeometry.Width = lWith
                    ' If the recalculated area no longer fits, the relation is frozen in the fixed
                    ' area at the size captured before the change.
                    If Not oMaterial.oMaterialRelation.RecalcMaterialAreaSize() Then
                        MsgBox(gFPrint(TT("The needed area for material '%1' doesn't fit into the material area"), oMaterial.sName) & vbNewLine & _
                               TT("Planned size of material area will be set to 'fixed size' with the last saved size."), MsgBoxStyle.Exclamation)
                        oMaterial.oMaterialRelation.dFixLength = lStoredMatAreaLength
                        oMaterial.oMaterialRelation.dFixWidth = lStoredMatAreaWidth
                        oMaterial.oMaterialRelation.bFix = True
                        oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    End If
                    '+++ VERSION 4 +++
                    oMaterial.oMaterialRelation.bRepositionAfterLoad = True
                    '09.05.2008 activate logistic data when container and relation are in force
                    oMaterial.oMaterialRelation.bUseNewLogisticsData = True
                Else
                    oMaterial.oMaterialRelation.bUseNewLogisticsData = False
                End If
            End If
        Else
            oMaterial.oContainer.pGeometry.Length = lLength
            oMaterial.oContainer.pGeometry.Width = lWith
        End If

        ' The height always comes from the database, whatever the answer about length and width.
        oMaterial.oContainer.pGeometry.Heigth = lHeigth

        ' Defaults are written for new balancings, the add-model status or on request. The two
        ' footprint arguments are passed in swapped order depending on bRotateContainers.
        If oCDAta.IsNewBalancing() Or oParent.oParent.eE5Status = enumE5ConnectionStatus.SS_ADD_MODEL Or bSetContainerDefaultValues Then
            If oGlobalSettings.bRotateContainers Then
                oMaterial.oMaterialRelation.SetData("", "", "", 1, 1, 1, 1, oGlobalSettings.bRotateContainers, 0, _
                                                    oMaterial.oContainer.pGeometry.Length, oMaterial.oContainer.pGeometry.Width, _
                                                    True, False, 1, Nothing, False, False)
            Else
                oMaterial.oMaterialRelation.SetData("", "", "", 1, 1, 1, 1, oGlobalSettings.bRotateContainers, 0, _
                                                    oMaterial.oContainer.pGeometry.Width, oMaterial.oContainer.pGeometry.Length, _
                                                    True, False, 1, Nothing, False, False)
            End If
        End If

        If oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK) Then
            ' lWith and lLength are the database sizes, passed as the container width and length
            ' to match the geometry set above.
            If Not CreateContainer_LoadLogisticAttributes(oMaterial, oBDORelation, bUse, bChangesAnswer, bActivateLogisticData, _
                                                          lStoredMatAreaLength, lStoredMatAreaWidth, lWith, lLength) Then
                CreateContainer = False
                Exit Function
            End If
        End If

Container_Error:

        '+++ VERSION 2 ++
        If Err.Number <> 0 Then
            Call gReportError("CE5_LoadMaterial::CreateContainer", Err.Number, Err.Description, False, 16, "")
            CreateContainer = False
        End If

    End Function

    ''' <summary>
    ''' Shows the Yes / Yes all / No / No all dialog for one kind of container change and returns
    ''' the answer for that kind. The Static flags live as long as this instance and are not part of
    ''' oState, so a "Yes, all" or "No, all" answer silences the dialog for that kind in every later
    ''' call. Example: choosing "Yes, all" for a changed container makes every later
    ''' changed-container call return True without asking.
    ''' </summary>
    Private Function bUseChangedContainerData(ByVal sProcName As String, ByVal sMatname As String, _
                                              ByVal sContainerName As String, _
                                              ByVal eChangeType As enumContainerChangeType) As Boolean

        Static bPromptAnswerNew As Boolean
        Static bPromptAnswerNewYesAll As Boolean
        Static bPromptAnswerNewNoAll As Boolean
        Static bPromptAnswerChanged As Boolean
        Static bPromptAnswerChangedYesAll As Boolean
        Static bPromptAnswerChangedNoAll As Boolean
        Static bPromptAnswerRemoved As Boolean
        Static bPromptAnswerRemovedYesAll As Boolean
        Static bPromptAnswerRemovedNoAll As Boolean
        Static bPromptAnswerLogistic As Boolean
        Static bPromptAnswerLogisticYesAll As Boolean
        Static bPromptAnswerLogisticNoAll As Boolean

        Dim sMessage As String
        Dim eResult As enumMsgBoxResult

        Select Case eChangeType
            Case enumContainerChangeType.CCT_CONTAINER_NEW
                If Not bPromptAnswerNewYesAll And Not bPromptAnswerNewNoAll Then
                    If Len(sContainerName) > 0 Then
                        sMessage = _
                            gFPrint(TT("The parts bin '%2' was assigned to the part '%1'."), sMatname, sContainerName) & vbNewLine & _
                            TT("Shall the changed parts bin data be used?") & vbNewLine & _
                            TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                            TT("Yes     : the changed data will be used") & vbNewLine & _
                            TT("Yes, all: the changed data of all new parts bins will be used") & vbNewLine & _
                            TT("No:       keep old data") & vbNewLine & _
                            TT("No, all: keep the old data for all new containers")
                    Else
                        sMessage = _
                            gFPrint(TT("Part '%1' was assigned a new container"), sMatname) & vbNewLine & _
                            TT("Shall the changed parts bin data be used?") & vbNewLine & _
                            TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                            TT("Yes     : the changed data will be used") & vbNewLine & _
                            TT("Yes, all: the changed data of all new parts bins will be used") & vbNewLine & _
                            TT("No:       keep old data") & vbNewLine & _
                            TT("No, all: keep the old data for all new containers")
                    End If
                    ' The new-container dialog is titled with the process name; the other kinds
                    ' pass an empty title.
                    eResult = dlgMsgBox.ShowDialog_Renamed(sMessage, sProcName, enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
                    ' The dialog result is a bit mask. Each button is tested with And, and buttons
                    ' 2 and 4 also record the "all" choice.
                    If eResult And enumMsgBoxResult.MBR_BUTTON1 Then bPromptAnswerNew = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON2 Then bPromptAnswerNew = True : bPromptAnswerNewYesAll = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON3 Then bPromptAnswerNew = False
                    If eResult And enumMsgBoxResult.MBR_BUTTON4 Then bPromptAnswerNew = False : bPromptAnswerNewNoAll = True
                    ' Any answered prompt for a new container marks the logistic data as changed
                    ' for the caller.
                    oState.bLogistikDataHasChanged = True
                End If
                bUseChangedContainerData = bPromptAnswerNew
            Case enumContainerChangeType.CCT_CONTAINER_CHANGED
                If Not bPromptAnswerChangedYesAll And Not bPromptAnswerChangedNoAll Then
                    sMessage = _
                        gFPrint(TT("The parts bin '%1' for material '%2' was changed."), sContainerName, sMatname) & vbNewLine & _
                        TT("Shall the changed parts bin data be used?") & vbNewLine & _
                        TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                        TT("Yes     : the changed data will be used") & vbNewLine & _
                        TT("Yes, all: the changed data of all parts bins will be used") & vbNewLine & _
                        TT("No:       keep old data") & vbNewLine & _
                        TT("No, all: keep the old data of all parts bins")
                    eResult = dlgMsgBox.ShowDialog_Renamed(sMessage, "", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
                    ' Accepting sets oState.bContainerChanged, which CreateContainer and the
                    ' logistic loader read to skip further prompts for the same relation;
                    ' LoadMaterial_Sub clears it after each relation.
                    If eResult And enumMsgBoxResult.MBR_BUTTON1 Then bPromptAnswerChanged = True : oState.bContainerChanged = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON2 Then bPromptAnswerChanged = True : bPromptAnswerChangedYesAll = True : oState.bContainerChanged = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON3 Then bPromptAnswerChanged = False
                    If eResult And enumMsgBoxResult.MBR_BUTTON4 Then bPromptAnswerChanged = False : bPromptAnswerChangedNoAll = True
                    oState.bLogistikDataHasChanged = True
                End If
                bUseChangedContainerData = bPromptAnswerChanged
            Case enumContainerChangeType.CCT_CONTAINER_REMOVED
                If Not bPromptAnswerRemovedYesAll And Not bPromptAnswerRemovedNoAll Then
                    If Len(sContainerName) > 0 Then
                        sMessage = _
                            gFPrint(TT("The parts bin '%1' for part '%2' was removed"), sContainerName, sMatname) & vbNewLine & _
                            TT("Shall the planned material area of this part set to zero?") & vbNewLine & _
                            TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                            TT("Yes     : the planned area will be set to zero") & vbNewLine & _
                            TT("Yes, all: the planned area of all removed parts bins will be set to zero") & vbNewLine & _
                            TT("No     : the planned area will stay unchanged") & vbNewLine & _
                            TT("No, all: the planned material size is kept for all deleted containers")
                    Else
                        sMessage = _
                            gFPrint(TT("Container for part '%1' was removed"), sMatname) & vbNewLine & _
                            TT("Shall the planned material area of this part set to zero?") & vbNewLine & _
                            TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                            TT("Yes     : the planned area will be set to zero") & vbNewLine & _
                            TT("Yes, all: the planned area of all removed parts bins will be set to zero") & vbNewLine & _
                            TT("No     : the planned area will stay unchanged") & vbNewLine & _
                            TT("No, all: the planned material size is kept for all deleted containers")
                    End If
                    eResult = dlgMsgBox.ShowDialog_Renamed(sMessage, "", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
                    If eResult And enumMsgBoxResult.MBR_BUTTON1 Then bPromptAnswerRemoved = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON2 Then bPromptAnswerRemoved = True : bPromptAnswerRemovedYesAll = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON4 Then bPromptAnswerRemoved = False : bPromptAnswerRemovedNoAll = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON3 Then bPromptAnswerRemoved = False
                    ' For removed containers, any answer sets the container-changed flag rather
                    ' than the logistic flag.
                    oState.bContainerChanged = True
                End If
                bUseChangedContainerData = bPromptAnswerRemoved
            Case enumContainerChangeType.CCT_CONTAINER_CHANGED_LOGISTIC
                If Not bPromptAnswerLogisticYesAll And Not bPromptAnswerLogisticNoAll Then
                    sMessage = _
                        gFPrint(TT("The logistic data for part '%' in parts bin '%2' has changed."), sMatname, sContainerName) & vbNewLine & _
                        TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                        TT("Yes     : the changed logistic data will be used") & vbNewLine & _
                        TT("Yes, all: all changed logistic data of all parts bins will be used") & vbNewLine & _
                        TT("No:       keep old data") & vbNewLine & _
                        TT("No, all: Keep all old data of all parts bins")
                    eResult = dlgMsgBox.ShowDialog_Renamed(sMessage, "", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
                    If eResult And enumMsgBoxResult.MBR_BUTTON1 Then bPromptAnswerLogistic = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON2 Then bPromptAnswerLogistic = True : bPromptAnswerLogisticYesAll = True
                    If eResult And enumMsgBoxResult.MBR_BUTTON4 Then bPromptAnswerLogisticNoAll = True
                    oState.bLogistikDataHasChanged = True
                End If
                bUseChangedContainerData = bPromptAnswerLogistic
        End Select

    End Function

    ' 09.05.2008 Use logistic data also when material-component relation is in LTM2
    ' 14.03.2009 New parameter lContainerLength and lContainerWidth
    ' It's important to know the size of the container when calling CreateContainer_LoadLogisticAttributes
    Private Function CreateContainer_LoadLogisticAttributes(ByRef oMaterial As CD_Material, ByRef oBDORelation As DOProjectRoot,
                                                            ByRef bUseChangedContainerDataAnswer As Boolean, ByRef bChangesAnswer As Boolean,
                                                            ByRef bActivateLogisticData As Boolean, _
                                                            ByVal dStoredMatAreaLength As Double, ByVal dStoredMatAreaWidth As Double, _
                                                            ByVal lContainerWidth As Integer, ByVal lContainerLength As Integer) As Boolean

        ' lContainerWidth and lContainerLength are in sync with
        ' oMaterial.oContainer.pGeometry.Length and oMaterial.oContainer.pGeometry.Width

        ' 08.03.07 stored dimensions should only be updated if the length or width changed.

        On Error GoTo CreateContainer_LoadLogisticAttributes_Error

        ' Reads the logistic attributes of the container relation into the material relation and
        ' reconciles them with what was stored. A changed container size copies the colour,
        ' principle and number and settles the tab. Otherwise a changed principle, number or
        ' colour is logged and, when a size was stored, confirmed by the user. bChangesAnswer
        ' tells the caller that new data were declined, and bActivateLogisticData that they were
        ' accepted. Returns True unless an error occurs, and at once when the material has no
        ' relation.
        Dim sColourcodeAtt As String
        Dim sNumberOfContainerAtt As String
        Dim sSupplyTypeAtt As String
        Dim sNumberOfPartAtt As String
        Dim sSBFAtt As String
        Dim sChargePart As String
        Dim sLeadPart As String
        Dim lValueRel40 As String
        Dim lValueRel41 As String
        Dim sValueColorCode As String
        Dim lRes As Integer
        Dim sMessage As String
        Dim bUse As Boolean

        CreateContainer_LoadLogisticAttributes = True

        If oMaterial.oMaterialRelation Is Nothing Then
            Exit Function
        End If

        '+++ VERSION 3 +++
        If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
            sColourcodeAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", "rel_plant_provides_prod_colour_code")
            sNumberOfContainerAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "containerprinciple", "rel_plant_provides_prod_container_princip")
            sSupplyTypeAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "numbercontainerpart", "rel_plant_provides_prod_number_container_part")
            sNumberOfPartAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "sbf", "rel_plant_provides_prod_sbf")
            sSBFAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "tfnumber", "rel_plant_provides_prod_tf_number")
            sChargePart = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "chargepart", "rel_plant_provides_prod_charge_part")
            sLeadPart = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "leadpart", "rel_plant_provides_prod_lead_part")
        Else
            sColourcodeAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "colourcode", "cust_colourcode")
            sNumberOfContainerAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "containerprinciple", "cust_containerprinciple")
            sSupplyTypeAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "numbercontainerpart", "cust_numbercontainerpart")
            sNumberOfPartAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "sbf", "cust_sbf")
            sSBFAtt = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "tfnumber", "cust_tfnumber")
            sChargePart = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "chargepart", "cust_chargepart")
            sLeadPart = oConfig.GetAttName(enumConfiguration.PT_PLANT_PROVIDES_PROD, "leadpart", "cust_leadpart")
        End If


        ' lValueRel40 and lValueRel41 hold the values found under the keys containerprinciple and
        ' numbercontainerpart, as strings. With Option Strict Off they are converted for the
        ' numeric comparisons below.
        sValueColorCode = CType(GetAttrib(oBDORelation, sColourcodeAtt, "", enumDataType.TYPE_STRING), String)
        lValueRel40 = CType(GetAttrib(oBDORelation, sNumberOfContainerAtt, 0, enumDataType.TYPE_NUMBER), String)
        lValueRel41 = CType(GetAttrib(oBDORelation, sSupplyTypeAtt, 0, enumDataType.TYPE_NUMBER), String)

        Dim lWith As Integer
        Dim lLength As Integer

        '+++ VERSION 4 +++
        lLength = oMaterial.oMaterialRelation.GetTotalLength
        lWith = oMaterial.oMaterialRelation.GetTotalWidth


        '   Change in loaded data from the database -> unforeseen
        ' 08.03.07 added 0-check since also area size can be 0.
        If (oMaterial.oMaterialRelation.dStoredContainerLength <> lContainerLength Or oMaterial.oMaterialRelation.dStoredContainerWidth <> lContainerWidth) And (oMaterial.oMaterialRelation.dStoredContainerLength > 0 Or oMaterial.oMaterialRelation.dStoredContainerWidth > 0) Then
            oMaterial.oMaterialRelation.sColourCode = sValueColorCode
            oMaterial.oMaterialRelation.lContainerPrinciple = lValueRel40
            oMaterial.oMaterialRelation.lNumberOfContainer = lValueRel41

            If Not oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                oMaterial.oMaterialRelation.dFixLength = lLength
                oMaterial.oMaterialRelation.dFixWidth = lWith

                ' When the user declined the new container data and bContainerChanged is not set,
                ' the relation is frozen in the fixed area, and bChangesAnswer tells
                ' LoadMaterial_Sub to stop matching further relations.
                If Not bUseChangedContainerDataAnswer And Not oState.bContainerChanged Then
                    oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    oMaterial.oMaterialRelation.bFix = True
                    bChangesAnswer = True
                End If
            Else
                ' A relation already in the fixed area gets back the area captured before
                ' RecalcMaterialAreaSize, provided both sides are positive; they are zero when
                ' CreateContainer accepted no change.
                If dStoredMatAreaLength > 0 And dStoredMatAreaWidth > 0 Then
                    oMaterial.oMaterialRelation.dFixLength = dStoredMatAreaLength
                    oMaterial.oMaterialRelation.dFixWidth = dStoredMatAreaWidth
                End If
            End If

            oMaterial.oContainer.pGeometry.Length = lContainerLength
            oMaterial.oContainer.pGeometry.Width = lContainerWidth
            ' 09.05.2008 logistic data when material relation is in LTM2
            If Not oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                oMaterial.oMaterialRelation.bFix = True
            End If
            oMaterial.oMaterialRelation.bContainerDataChangedInE5 = True
        Else
            ' Logistic data exist only with a colour code and a positive principle or number.
            ' Example: stored principle 0, number 0 and no colour, against a database colour X
            ' with principle 2. The values differ, so they are taken over, after asking the user
            ' when a container size was stored.
            If Not sValueColorCode = "" And (lValueRel40 > 0 Or lValueRel41 > 0) Then

                If (lValueRel40 <> oMaterial.oMaterialRelation.lContainerPrinciple _
                          Or lValueRel41 <> oMaterial.oMaterialRelation.lNumberOfContainer _
                          Or sValueColorCode <> oMaterial.oMaterialRelation.sColourCode) Then


                    ' A stored size means the relation was planned before, so the change is logged
                    ' and confirmed; otherwise the new data are taken silently.
                    If oMaterial.oMaterialRelation.dStoredContainerLength > 0 And _
                       oMaterial.oMaterialRelation.dStoredContainerWidth > 0 Then

                        oMaterial.oMaterialRelation.bLogistikDataChangedInE5 = True

                        '+++ VERSION 4 +++
                        sMessage = _
                            TT("Old Data (proc_usescontainerfrom_prod):") & vbCrLf & _
                            TT("container principle =") & _
                            CStr(oMaterial.oMaterialRelation.lContainerPrinciple) & vbCrLf & _
                            TT("Number of containers = ") & _
                            CStr(oMaterial.oMaterialRelation.lNumberOfContainer) & vbCrLf & _
                            TT("New data (plant_provides_prod):") & vbCrLf & _
                            TT("container principle =") & _
                            lValueRel40 & vbCrLf & _
                            TT("Number of containers = ") & _
                            lValueRel41

                        oCApp.Log(sMessage, _
                                    gFPrint(TT("Logistic Data of container '%1'(part '%2') have changed since last saving of the balancing!"), oMaterial.sNumber, oMaterial.sName))

                        ' If oState.bContainerChanged is already set for this relation, the new
                        ' logistic data are taken without another prompt.
                        If oState.bContainerChanged Then
                            bUse = True
                        Else
                            bUse = bUseNewLogisticData(oMaterial.sName)

                            ' 09.05.2008 bUseNewLogisticsData = False, if the logistic feature is in force
                            bChangesAnswer = Not bUse
                            ' 27.09.2008 logistic data now cascading
                            oMaterial.oMaterialRelation.bUseNewLogisticsData = bUse

                        End If

                        If bUse Then
                            ' 09.05.2008
                            bActivateLogisticData = True
                            ' Accepting clears the station sequence number and marks the relation
                            ' for repositioning after the load.
                            oMaterial.oMaterialRelation.lStationSequenceNumber = 0
                            oMaterial.oMaterialRelation.bRepositionAfterLoad = True
                        End If
                    Else
                        bUse = True
                    End If

                    oMaterial.oMaterialRelation.lContainerPrinciple = lValueRel40
                    oMaterial.oMaterialRelation.lNumberOfContainer = lValueRel41

                    If bUse Then
                        ' Accepted data keep a Logistik tab. Any other tab, and declined data in
                        ' every case, go to the fixed area with the current total area as the
                        ' fixed size.
                        If Not oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                            oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                            oMaterial.oMaterialRelation.bFix = True
                            oMaterial.oMaterialRelation.dFixWidth = lWith
                            oMaterial.oMaterialRelation.dFixLength = lLength
                        End If
                    Else
                        ' Logistic data deleted -> set in material planning.
                        oMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                        oMaterial.oMaterialRelation.bFix = True
                        oMaterial.oMaterialRelation.dFixWidth = lWith
                        oMaterial.oMaterialRelation.dFixLength = lLength
                    End If
                    oMaterial.oMaterialRelation.bRepositionAfterLoad = True
                End If
            Else
                ' 02.11.07 update the layout box when the colour coding was set or changed
                If oFeature.IsAdvMatPlan Then
                    ' Without logistic data, a changed colour (compared ignoring case) triggers
                    ' repositioning only in advanced material planning; the principle and number
                    ' are cleared.
                    lRes = String.Compare(oMaterial.oMaterialRelation.sColourCode.ToLower, sValueColorCode.ToLower)
                    If lRes <> 0 Then
                        oMaterial.oMaterialRelation.bRepositionAfterLoad = True
                    End If
                End If
                oMaterial.oMaterialRelation.sColourCode = sValueColorCode
                oMaterial.oMaterialRelation.lContainerPrinciple = 0
                oMaterial.oMaterialRelation.lNumberOfContainer = 0
            End If
            'Set the dimensions to the container
            If IsSomething(oMaterial.oContainer) Then
                oMaterial.oContainer.pGeometry.Length = lContainerLength
                oMaterial.oContainer.pGeometry.Width = lContainerWidth
            End If
        End If

        'Set other container data for the database
        If Not sValueColorCode = "" And (lValueRel40 > 0 Or lValueRel41 > 0) Then
            ' The descriptive logistic fields are written only when logistic data exist; otherwise
            ' this method leaves them as they were.
            oMaterial.oMaterialRelation.sColourCode = sValueColorCode
            oMaterial.oMaterialRelation.sSupplyType = CType(GetAttrib(oBDORelation, sNumberOfPartAtt, "", enumDataType.TYPE_STRING), String)
            oMaterial.oMaterialRelation.sPartFamily = CType(GetAttrib(oBDORelation, sSBFAtt, "", enumDataType.TYPE_STRING), String)
            oMaterial.oMaterialRelation.bAdditionalPart = CType(GetAttrib(oBDORelation, sChargePart, 0, enumDataType.TYPE_BOOL), Boolean)
            oMaterial.oMaterialRelation.bJISLeadPart = CType(GetAttrib(oBDORelation, sLeadPart, 0, enumDataType.TYPE_BOOL), Boolean)
        End If

CreateContainer_LoadLogisticAttributes_Error:
        ' Errors only turn the result to False; nothing is reported here.
        If Err.Number <> 0 Then
            CreateContainer_LoadLogisticAttributes = False
        End If

    End Function

    ''' <summary>
    ''' Asks whether the changed logistic data of a part should be used. Its Static answers are
    ''' separate from those of the CCT_CONTAINER_CHANGED_LOGISTIC case in bUseChangedContainerData,
    ''' so an "all" choice in one dialog does not answer the other.
    ''' </summary>
    Private Function bUseNewLogisticData(ByRef sMatname As String) As Boolean

        Static bPromptAnswerLogistic As Boolean
        Static bPromptAnswerLogisticYesAll As Boolean
        Static bPromptAnswerLogisticNoAll As Boolean

        Dim eResult As enumMsgBoxResult

        If Not bPromptAnswerLogisticYesAll And Not bPromptAnswerLogisticNoAll Then
            Dim sMessage As String = _
                gFPrint(TT("Logistic Data of part '%1' have changed."), sMatname) & vbNewLine & _
                TT("You will find more information in the logfile after load.") & vbNewLine & vbNewLine & _
                TT("Yes:      take changed data") & vbNewLine & _
                TT("Yes, all: take changed data of all changed containers") & vbNewLine & _
                TT("No:       keep old data") & vbNewLine & _
                TT("No, all: keep the old data of all containers")
            eResult = dlgMsgBox.ShowDialog_Renamed(sMessage, "", enumMsgBoxIcon.MBI_INFORMATION, "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
            If (eResult And enumMsgBoxResult.MBR_BUTTON1) Then bPromptAnswerLogistic = True
            If (eResult And enumMsgBoxResult.MBR_BUTTON2) Then bPromptAnswerLogistic = True : bPromptAnswerLogisticYesAll = True
            If (eResult And enumMsgBoxResult.MBR_BUTTON3) Then bPromptAnswerLogistic = False
            If (eResult And enumMsgBoxResult.MBR_BUTTON4) Then bPromptAnswerLogistic = False : bPromptAnswerLogisticNoAll = True
            oState.bLogistikDataHasChanged = True
        End If
        bUseNewLogisticData = bPromptAnswerLogistic
    End Function
    '+++ VERSION 2 ++
    '   *bNewBalancing = new PG or new product
    '
    '   => 1.   - deletion of a relation                (p2p)
    '      2.   - deletion of a colour code assignment  (p2p and possibly part bin)
    Private Function LoadMaterial_Sub(ByRef oCDProcess As CD_Process, ByRef collBDOContainers As Collection, ByRef oCDMaterial As CD_Material, ByRef collBDOMatRels As Collection, ByRef colTemValue As Collection, ByRef bLoadOnStartUp As Boolean, ByRef bIsSameProc As Boolean) As Boolean

        ' Reconciles the stored planning relations (collBDOMatRels) of one material with its
        ' current container relations (collBDOContainers). New balancings go to
        ' LoadMaterial_Sub_NewBal. Otherwise unused relations are dropped, removed containers are
        ' handled, and the remaining relations are matched one to one with containers, each
        ' matched container being consumed from collBDOContainers. The loop stops early when the
        ' user declines changes or the data are inconsistent. Extra containers are then spread
        ' over further materials, and containers without any stored relation are loaded as new.
        ' Errors end at L_End and return False.
        Dim lIndex As Short
        Dim lIndex1 As Integer
        Dim colLogisticContainerAll As New Collection
        Dim bdoContainer As DOProjectRoot
        Dim bHasOnlyOneContainer As Boolean
        Dim iOldRelation As Integer
        Dim collAddMatRels As Collection
        Dim lSelectedTab As enumMaterialPlaningTab
        Dim bChangesAnswer As Boolean

        LoadMaterial_Sub = True

        On Error GoTo L_End

        Dim bdoRelation As DOProjectRoot
        Dim oContainerRel As CD_MaterialRelation
        Dim sMessage As String

        ' In this branch bdoRelation is still unassigned, so LoadMaterial_Sub_NewBal receives
        ' Nothing as its relation.
        If oCDAta.IsNewBalancing() Or oParent.oParent.eE5Status = enumE5ConnectionStatus.SS_ADD_MODEL Then
            Call LoadMaterial_Sub_NewBal(collBDOContainers, oCDMaterial, bdoRelation, colTemValue)
        Else     '+++ VERSION 2 ++

            collAddMatRels = New Collection

            'Initialisation

            iOldRelation = 0

            bHasOnlyOneContainer = False
            ' bHasOnlyOneContainer is passed to LoadNewContainerData, where it lets the first new
            ' container reuse the current material.
            If collBDOContainers.Count = 1 Then
                bHasOnlyOneContainer = True
            End If

            'Loop through the LT-M2
            For lIndex1 = collBDOMatRels.Count To 1 Step -1

                ' Walking backwards lets Remove(lIndex1) drop an entry without shifting the ones
                ' still to visit.
                bdoRelation = collBDOMatRels(lIndex1)

                'First check if container is already used
                oParent.LoadMatPlanungDataAttributes(bdoRelation, oCDMaterial.oMaterialRelation, bLoadOnStartUp)

                'If the area is 0/0 and no colour code is set, check if container was used before
                If oCDMaterial.oMaterialRelation.dStoredContainerLength = 0 And _
                   oCDMaterial.oMaterialRelation.dStoredContainerWidth = 0 And _
                   oCDMaterial.oMaterialRelation.sColourCode = "" Then
                    ' The container was not used -> normal operation mode

                    '+++ VERSION 2 ++ #
                    If collBDOContainers.Count <> collBDOMatRels.Count Then
                        ' An unused relation is registered globally when the numbers of stored
                        ' relations and containers differ; when they match, collColoursRelObj2 is
                        ' emptied instead.
                        oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                    Else
                        Dim li As Integer
                        For li = collColoursRelObj2.Count To 1 Step -1
                            collColoursRelObj2.Remove(li)
                        Next
                    End If
                    ' The unused relation leaves the list either way, so later steps see only
                    ' relations that had a container.
                    collBDOMatRels.Remove(lIndex1)
                End If
            Next

            ' Handles relations whose container was removed. It can shorten collBDOMatRels and the
            ' colour lists, and it sets the bToFixedArea flag used below.
            Call LoadMaterial_Sub_Deleted(collBDOContainers, oCDMaterial, collBDOMatRels)
            ' No more changes on the indexes of the relations are allowed
            ' --------------------------------------------------------------------------------------------------------


            'Find the new container
            oState.strContainerOID = ""

            ' Matches relations to containers in order. Relation 1 reuses the current material
            ' unless its relation is already registered; every other relation gets a new material.
            For lIndex1 = 1 To collBDOMatRels.Count

                '+++ VERSION 2 ++
                ' retrieve data such as TF-Number, SBF, lDivided, lBehind, lAlongLine bFix etc.

                bdoRelation = collBDOMatRels(lIndex1)

                If (lIndex1 = 1) And Not oCDAta.colMaterialRelations.IsItem(oCDMaterial.oMaterialRelation.sOID) Then

                    Dim lX As Integer = 0
                    Dim lY As Integer = 0
                    ' Reloading the attributes overwrites the fixed size. A size set by
                    ' LoadMaterial_Sub_Deleted is captured here and put back when bToFixedArea is
                    ' set and the relation is in the fixed area. Example: a fixed size of 1200 by
                    ' 600 computed there survives a reload that brings back 0 by 0.
                    lX = oCDMaterial.oMaterialRelation.dFixLength
                    lY = oCDMaterial.oMaterialRelation.dFixWidth

                    oParent.LoadMatPlanungDataAttributes(bdoRelation, oCDMaterial.oMaterialRelation, bLoadOnStartUp)

                    If oState.bToFixedArea Then
                        If oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                            If lX <> 0 And lY <> 0 Then
                                oCDMaterial.oMaterialRelation.dFixLength = lX
                                oCDMaterial.oMaterialRelation.dFixWidth = lY
                            End If
                        End If
                    End If
                    ' The relation is registered in both the process bunch and the global list;
                    ' the global list was already checked in the condition above.
                    If Not oCDProcess.oContainerBunch.collMaterialRelation.IsItem(oCDMaterial.oMaterialRelation.sOID) Then

                        oCDProcess.oContainerBunch.collMaterialRelation.AddReference(oCDMaterial.oMaterialRelation, False, False)
                    End If
                    oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                Else
                    oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
                    ' A repeated part ends the whole reconciliation at L_continue, skipping the
                    ' remaining relations and the handling of new containers.
                    If oState.bIsSamePart Then
                        ' The part of this process (bdoPart) is the same like on the process before (same proc)
                        ' Every important information is contained on the material component of the ocdProcess
                        GoTo L_continue
                    Else
                        '+++ VERSION 502 +++
                        oParent.LoadMatPlanungDataAttributes(bdoRelation, oCDMaterial.oMaterialRelation, bLoadOnStartUp)

                    End If
                End If

                'Now the data for the container

                '+++ VERSION 2 ++
                '   * If colour, geometry or description is different from the database data -> replace db data with change data
                bdoContainer = GetContainer(oCDMaterial, collBDOContainers)
                ' bChangesAnswer comes back True when logistic or container changes were declined.
                ' The matched container is then consumed and the loop stops, and bMoreContainers
                ' hands the remaining containers to LoadAllOtherLogisticLTs.
                CreateContainer(bdoContainer, oCDMaterial, Not bLoadOnStartUp, False, bChangesAnswer)
                If bChangesAnswer Then
                    If Not oCDMaterial.oMaterialRelation.sColourCode = "" Then
                        collBDOContainers.Remove(oCDMaterial.oMaterialRelation.sColourCode)
                    Else
                        collBDOContainers.Remove(1)
                    End If
                    ' lIndex1 keeps this value after Exit For and is passed on as lro1, so the
                    ' next unused stored relation follows it.
                    iOldRelation = lIndex1
                    ' 09.05.2008 append bMoreContainers for single material and multiple containers
                    If collBDOContainers.Count > 0 Or Not oCDMaterial.oMaterialRelation.sColourCode = "" Then
                        oState.bMoreContainers = True   ' Add all other LT's after this loop
                    End If
                    Exit For
                End If

                ' colLogisticContainerAll collects the relations matched so far;
                ' LoadAllOtherLogisticLTs later puts the current one in front of them.
                colLogisticContainerAll.Add(oCDMaterial.oMaterialRelation)

                ' With more than one container relation in single-container mode, only this first
                ' relation is loaded; it leaves the Logistik tab, and the loop ends.
                If oState.bMoreThanOneRelation Then
                    If oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    End If
                    collBDOContainers.Remove(1)
                    Exit For
                End If

                ' A relation without a colour cannot be matched by key, so it takes the first
                ' container and ends the loop.
                If oCDMaterial.oMaterialRelation.sColourCode = "" Then

                    If oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                    End If

                    collBDOContainers.Remove(1)

                    '  Exit For guarantees that the next container with inconsistent
                    '  logistic data is deleted.
                    Exit For

                End If

                ' The container is consumed by its colour key. If no container has this key,
                ' the first container is consumed, the one GetContainer took.
                If collBDOContainers.Contains(oCDMaterial.oMaterialRelation.sColourCode) Then
                    collBDOContainers.Remove(oCDMaterial.oMaterialRelation.sColourCode)
                Else
                    collBDOContainers.Remove(1)
                End If

                ' All relations matched here share collAddMatRels as their sibling list, which is
                ' also the list handed to LoadNewContainerData later.
                oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collAddMatRels
                collAddMatRels.Add(oCDMaterial.oMaterialRelation)

                ' Relation 1 may already be registered from the reuse branch; later relations are
                ' always new materials and get registered.
                If lIndex1 > 1 Or Not oCDAta.colMaterialRelations.IsItem(oCDMaterial.oMaterialRelation.sOID) Then
                    oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                End If

                '+++ VERSION 2 ++
                '   SelectedContainer = 1   INTEGER
                '   + -1: none of the container group selected
                '   + 2: not existing container        + 0: existing container, not selected
                '   + 1: existing container, selected
                If (lIndex1 = 1 And colLogisticContainerAll.Count = 1) Or oCDMaterial.oMaterialRelation.lSelectedContainer = 1 Then
                    ' The selected relation, or the only first one, fixes strContainerOID and the
                    ' tab that AdjustLogisticContainers applies to its siblings.
                    oState.strContainerOID = oCDMaterial.oMaterialRelation.sOID
                    lSelectedTab = oCDMaterial.oMaterialRelation.eSelectedTab
                End If

                ' Only for the last colour code the graphical layout may be regenerated immediately.
                ' 25.10.04 with an unknown colour code move the materials into the fixed area.
                If lIndex1 = collBDOMatRels.Count Then
                    ' bToFixedArea, set by LoadMaterial_Sub_Deleted, moves the last matched
                    ' relation into the fixed area.
                    If oState.bToFixedArea Then
                        oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
                        oCDMaterial.oMaterialRelation.bFix = True
                        '+++ VERSION 4 +++
                        '13.10.04 move new, known colourcode container to the planned area
                        oCDMaterial.oMaterialRelation.bRepositionAfterLoad = True
                    End If
                End If

                ' Cleared for each relation, so a container-change answer applies only to the
                ' relation it was given for.
                oState.bContainerChanged = False
            Next

            ' Reset here so the flag from LoadMaterial_Sub_Deleted does not reach the next
            ' material.
            oState.bToFixedArea = False

            If oState.bMoreContainers Then
                ' 09.05.2008
                If Not LoadAllOtherLogisticLTs(oCDMaterial, collBDOContainers, collBDOMatRels, colTemValue, colLogisticContainerAll, lIndex1) Then

                    ' There are not enough logistic data for all relations

                    GoTo L_End

                End If

                '+++ VERSION 4 +++
                oCDMaterial.oMaterialRelation.bRepositionAfterLoad = True
            End If

            ' bMoreContainers is True if there is more than one container
            If IsSomething(oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial) And Not oState.bMoreContainers Then
                ' Without extra containers, the siblings are aligned with the selected relation
                ' and its tab.
                If Not AdjustLogisticContainers(oCDMaterial, oState.strContainerOID, lSelectedTab) Then
                    ' There are not enough logistic data for all relations
                    GoTo L_End
                End If
            End If

            colLogisticContainerAll = Nothing

            ' If there are more colour codes at the locations than in the product-container relations,
            ' no logistic data have been distributed in the whole process yet.
            If collColoursRelObj1.Count > collColoursRelObj2.Count Then
                ' delete old one if added
                If oCDAta.colMaterialRelations.Count < oCDProcess.oContainerBunch.collMaterialRelation.Count Then
                    ' When the process bunch holds more relations than the global list, its last
                    ' entry is dropped if it carries a temporary OID.
                    oContainerRel = oCDProcess.oContainerBunch.collMaterialRelation.Item(oCDProcess.oContainerBunch.collMaterialRelation.Count)
                    If oCDataMan.IsTempID(oContainerRel.sOID) Then
                        oCDProcess.oContainerBunch.collMaterialRelation.Remove(oContainerRel.sOID)
                    End If
                    oContainerRel = Nothing
                End If

                'Process / product, more locations than colour codes, all containers unknown
                For lIndex1 = 1 To collBDOContainers.Count
                    ' Each pass takes container 1 and removes it at the end. The bound is read
                    ' once, and lIndex1 doubles as the item number, 1 for the first new container.
                    ' Example: two leftover containers are loaded with lItem 1 and 2.
                    bdoContainer = collBDOContainers(1)

                    '+++ VERSION 2 ++
                    '   Copies container data and creates a new material/CD_Material

                    oCDMaterial.oMaterialRelation.bUseNewLogisticsData = bUseChangedContainerData(oCDProcess.sName, colTemValue(2), "", enumContainerChangeType.CCT_CONTAINER_NEW)
                    oCDMaterial.oMaterialRelation.bContainerDataChangedInE5 = True
                    oCDMaterial.oMaterialRelation.bRotated = oGlobalSettings.bRotateContainers

                    ' collAddMatRels is passed as the sibling list, so new containers join the
                    ' relations matched above.
                    Call LoadNewContainerData(oCDMaterial, bdoContainer, collBDOMatRels, collBDOContainers, colTemValue, collAddMatRels, bHasOnlyOneContainer, lIndex1, oCDMaterial.oMaterialRelation.bUseNewLogisticsData)

                    oCDMaterial.oMaterialRelation.bHasNewContainerInE5 = True


                    '+++ VERSION 4 +++
                    '13.10.04 move new, known colourcode container to the planned area
                    If Not oCDMaterial.oMaterialRelation.bFixPos Then
                        ' Materials with a fixed position keep it; all others are repositioned
                        ' after the load.
                        oCDMaterial.oMaterialRelation.bRepositionAfterLoad = True
                    End If


                    collBDOContainers.Remove(1)
                Next lIndex1

                sMessage = _
                        TT("Found new plant_provides_prod relation:") & vbCrLf & _
                        TT("container principle =") & _
                        CStr(oCDMaterial.oMaterialRelation.lContainerPrinciple) & vbCrLf & _
                        TT("Number of containers = ") & _
                        CStr(oCDMaterial.oMaterialRelation.lNumberOfContainer)

            End If
        End If

' Target for a repeated part; it falls straight through to the error check.
L_continue:

L_End:

        ' Reached on every exit; only a pending error is reported.
        If Err.Number <> 0 Then
            Call gReportError(gFPrint("CE5_Load::LoadMaterial_End, %1", lIndex), Err.Number, Err.Description & " | " & oCDProcess.sNR & " | " & oCDProcess.sName, False, 16, "")
            LoadMaterial_Sub = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Handles stored relations whose container was removed. It first cancels out codes found in
    ''' both colour lists; codes left in collColoursRelObj2 belong to relations without a current
    ''' container. While collColoursRelObj2 still holds more codes, each stored relation (from the
    ''' back) whose code matches, or any relation when the code is "-", is settled. The user's
    ''' answer decides whether its area is zeroed or kept; the last remaining relation stays but is
    ''' cleared of container data, and any other is deleted in the database and removed from
    ''' collBDOMatRels.
    ''' </summary>
    Private Sub LoadMaterial_Sub_Deleted(ByRef collBDOContainers As Collection, ByRef oCDMaterial As CD_Material, ByRef collBDOMatRels As Collection)

        ' 31.08.04 the two loops identify missing containers or logistic information

        Dim lIndex As Short
        Dim lIndex2 As Short
        Dim bdoRelation As DOProjectRoot

        Dim oContainer As CD_Container
        'if collBDOMatRels.count <= collBDOContainers.count then exit the procedure
        If collBDOMatRels.Count <= collBDOContainers.Count Then Exit Sub

        ' Each match removes one entry from each list and stops the inner loop, so codes pair off
        ' one to one. Example: collColoursRelObj1 holding A, B and collColoursRelObj2 holding A,
        ' B, C leave the first list empty and the second with C. The outer loop runs backwards, so
        ' removing entry lIndex does not shift entries still to visit.
        For lIndex = collColoursRelObj1.Count To 1 Step -1
            For lIndex2 = collColoursRelObj2.Count To 1 Step -1
                If collColoursRelObj1(lIndex) = collColoursRelObj2(lIndex2) Then
                    collColoursRelObj1.Remove(lIndex)
                    collColoursRelObj2.Remove(lIndex2)
                    Exit For
                End If
            Next lIndex2
        Next lIndex

        For lIndex = collBDOMatRels.Count To 1 Step -1

            ' Relations are settled only while more codes remain in collColoursRelObj2 than in
            ' collColoursRelObj1.
            If collColoursRelObj1.Count < collColoursRelObj2.Count Then

                bdoRelation = collBDOMatRels(lIndex)

                '+++ VERSION 3 +++
                oParent.LoadMatPlanungDataAttributes(bdoRelation, oCDMaterial.oMaterialRelation, oState.bLoadOnStartUp)

                ' sID is captured before the inner loop and used below to remove the relation from
                ' the bunch.
                Dim sID As String = oCDMaterial.oMaterialRelation.sOID
                For lIndex2 = 1 To collColoursRelObj2.Count
                    ' check whether the material has dropped its colour or is default and containers remain.
                    If oCDMaterial.oMaterialRelation.sColourCode = collColoursRelObj2(lIndex2) Or collColoursRelObj2(lIndex2) = "-" Then
                        collColoursRelObj2.Remove(lIndex2)

                        '+++ VERSION 4 +++
                        oState.bToFixedArea = False

                        ' The removed-container prompt decides whether the planned area is zeroed
                        ' (Yes) or kept (No).
                        oCDMaterial.oMaterialRelation.bUseNewLogisticsData = _
                            bUseChangedContainerData(oState.oProcess.sName, oCDMaterial.sName, "", enumContainerChangeType.CCT_CONTAINER_REMOVED)
                        oCDMaterial.oMaterialRelation.bContainerDataChangedInE5 = True

                        '+++ VERSION 5 +++
                        If oCDMaterial.oMaterialRelation.bUseNewLogisticsData Then
                            ' With no containers left and only this relation remaining, it is the
                            ' last one: its size is zeroed, its logistic data cleared, and it is
                            ' registered again.
                            If collBDOContainers.Count = 0 And collBDOMatRels.Count = 1 Then
                                ' last relation
                                oCDMaterial.oMaterialRelation.dFixLength = 0
                                oCDMaterial.oMaterialRelation.dFixWidth = 0

                                '+++ VERSION 4 +++
                                lLoadMaterial_Sub_Deleted_End(oCDMaterial)

                                If Not oState.oProcess.oContainerBunch.collMaterialRelation.IsItem(oCDMaterial.oMaterialRelation.sOID) Then
                                    oState.oProcess.oContainerBunch.collMaterialRelation.AddReference(oCDMaterial.oMaterialRelation, False, False)
                                End If

                                oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                            Else
                                ' deleted colour, the container stays in the list
                                bdoRelation.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_EXTERNAL_ONLY)
                            End If
                        Else
                            ' Logistic data are ignored, no warning

                            If collBDOContainers.Count = 0 And collBDOMatRels.Count = 1 Then
                                ' the last relation takes over the data
                                oContainer = New CD_Container
                                ' The last relation keeps its stored container size in a new
                                ' container object.
                                oContainer.pGeometry.Length = oCDMaterial.oMaterialRelation.dStoredContainerLength
                                oContainer.pGeometry.Width = oCDMaterial.oMaterialRelation.dStoredContainerWidth
                                oCDMaterial.oContainer = oContainer
                                If Not oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    ' If it was in logistics so far, put the deleted one into the fixed area.
                                    oCDMaterial.oMaterialRelation.dFixLength = oCDMaterial.oMaterialRelation.dStoredContainerLength * oCDMaterial.oMaterialRelation.lAlongLine(-1, -1, -1)
                                    oCDMaterial.oMaterialRelation.dFixWidth = oCDMaterial.oMaterialRelation.dStoredContainerWidth * oCDMaterial.oMaterialRelation.lBehind
                                End If

                                ' 08.09.04 lLoadMaterial_Sub_Deleted_End moved, otherwise the size is deleted
                                lLoadMaterial_Sub_Deleted_End(oCDMaterial)
                                oCDMaterial.oMaterialRelation.dStoredContainerWidth = 0
                                oCDMaterial.oMaterialRelation.dStoredContainerLength = 0

                                If Not oState.oProcess.oContainerBunch.collMaterialRelation.IsItem(oCDMaterial.oMaterialRelation.sOID) Then
                                    oState.oProcess.oContainerBunch.collMaterialRelation.AddReference(oCDMaterial.oMaterialRelation, False, False)
                                End If
                                oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                            Else
                                ' 08.09.04 more than one position, i.e. one was deleted
                                bdoRelation.Delete(ERGOPLANDOIMPLLib.EPDeleteOptions.EP_EXTERNAL_ONLY)
                                ' Deleting an intermediate relation sets bToFixedArea, which
                                ' LoadMaterial_Sub uses to keep the computed fixed size and to
                                ' move the last relation into the fixed area.
                                oState.bToFixedArea = True
                            End If
                        End If

                        ' The backward outer loop keeps this Remove from shifting relations still
                        ' to visit; Exit For then ends the colour scan for this relation.
                        collBDOMatRels.Remove(lIndex)

                        oCDMaterial.oMaterialRelation.bContainerDataChangedInE5 = True
                        oCDMaterial.oMaterialRelation.bRepositionAfterLoad = True
                        Exit For
                    End If

                    ' 27.08.2006 if all containers are already created,
                    ' any number of relations may use one or more containers
                    If (oState.oProcess.oContainerBunch.collMaterialRelation.Count <> oCDAta.colMaterialRelations.Count) And lIndex2 > 1 Then
                        ' same registry more than once
                        ' protect against this condition
                        oState.oProcess.oContainerBunch.collMaterialRelation.Remove(sID)
                    End If

                    If oCDMaterial.oMaterialRelation.sColourCode = "" And collColoursRelObj2(lIndex2) = "-" Then
                        collBDOMatRels.Remove(lIndex)
                    End If

                Next
            End If
        Next lIndex
    End Sub

    Private Sub lLoadMaterial_Sub_Deleted_End(ByRef oCDMaterial As CD_Material)

        ' Turns the relation into a fixed-area relation without colour code or logistic data and
        ' detaches the container; dFixLength and dFixWidth are left untouched.
        oCDMaterial.oMaterialRelation.bContainerDataChangedInE5 = True
        oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
        oCDMaterial.oMaterialRelation.bFix = True
        oCDMaterial.oMaterialRelation.sColourCode = ""
        oCDMaterial.oMaterialRelation.lContainerPrinciple = 0
        oCDMaterial.oMaterialRelation.lNumberOfContainer = 0
        oCDMaterial.oContainer = Nothing

    End Sub


    ''' <summary>
    ''' Loads containers for a new balancing or the add-model status, where no stored planning
    ''' relations are used. The first container is created on the current material, which is
    ''' registered. With a container principle and the logistics feature, every container gets its
    ''' own material; they all share one sibling list and are set to the Logistik tab, and
    ''' afterwards the caller's material reference is set to Nothing (ByRef). There is no error
    ''' handler here, so errors go to the caller's handler, which does not see this lIndex.
    ''' </summary>
    Private Function LoadMaterial_Sub_NewBal(ByRef collBDOContainers As Collection, ByRef oCDMaterial As CD_Material, ByRef oBDORelationPUCFP As DOProjectRoot, ByRef colTemValue As Collection) As Boolean

        Dim collLogisticContainerAll As Collection
        Dim bdoContainer As DOProjectRoot
        Dim lIndex1 As Short
        Dim lIndex As Short = 900

        ' 08.11.06 always create the PUCFP relation
        If collBDOContainers.Count > 0 Then
            lIndex = 950
            oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)

            ' create the relation and container for this material
            lIndex = 1000
            bdoContainer = collBDOContainers(1)
            ' Defaults are written unless oBDORelationPUCFP passes IsSomethingBDO and the load
            ' runs at start-up.
            CreateContainer(bdoContainer, oCDMaterial, Not IsSomethingBDO(oBDORelationPUCFP) Or Not oState.bLoadOnStartUp, False, False)

            If oCDMaterial.oMaterialRelation.lContainerPrinciple > 0 And oFeature.IsFeatureSet(enumFeature.F_MATERIAL_PLANING_LOGISTIK) Then
                collLogisticContainerAll = New Collection

                lIndex = 1100
                ' The first container is created again on the same material inside the loop.
                ' Example: three containers give three materials; the first was registered above,
                ' and the second and third when lIndex1 > 1.
                For lIndex1 = 1 To collBDOContainers.Count
                    lIndex = 1200
                    bdoContainer = collBDOContainers(lIndex1)

                    lIndex = 1250
                    CreateContainer(bdoContainer, oCDMaterial, Not IsSomethingBDO(oBDORelationPUCFP) Or Not oState.bLoadOnStartUp, False, False)
                    ' all containers are registered in every CD_MaterialRelation component
                    oCDMaterial.oMaterialRelation.collAllMatRelsForMaterial = collLogisticContainerAll
                    lIndex = 1300
                    collLogisticContainerAll.Add(oCDMaterial.oMaterialRelation)
                    lIndex = 1400
                    If lIndex1 > 1 Then oCDAta.colMaterialRelations.AddReference(oCDMaterial.oMaterialRelation, False, False)
                    ' 23.11.06 logistic data now work cascading
                    lIndex = 1450
                    oCDMaterial.oMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                    oCDMaterial.oMaterialRelation.RecalcMaterialAreaSize()
                    ' A new material is created only between containers, so the last container's
                    ' relation stays on oCDMaterial; RecalcMaterialAreaSize then also runs on each
                    ' newly created material.
                    If lIndex1 < collBDOContainers.Count Then
                        oCDMaterial = CreateProcess_CreateMaterial(colTemValue, False)
                    End If
                    lIndex = 1500
                    oCDMaterial.oMaterialRelation.RecalcMaterialAreaSize()
                Next
                ' The rest is done in LoadMaterial as usual
                oCDMaterial = Nothing

            End If
        End If
    End Function
    '+++ END VERSION 3 +++
End Class
