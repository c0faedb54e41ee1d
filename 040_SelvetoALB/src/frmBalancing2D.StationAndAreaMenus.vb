' Builds and shows the right-click menus of the 2D balancing diagram. It finds the node under the
' cursor, reads its class type from the "UserData" property and its OID from Tag, and resolves the
' data object through oCViewController. Depending on the node type it sets up the container-area,
' material, station or process menu from feature flags, lock status and the fixed-layout flag.
' Every station-menu state goes through FormatStationPopUp. The pointed node is stored on
' oCV_Balancing before any menu opens, and the material branch reads it back after Show. The click
' handlers pass an action code to DoStationAction or DoContainerAreaAction. Option Strict Off
' allows the implicit Integer-to-enum and lookup-result assignments used below.
Option Strict Off
Option Explicit On
Imports Lassalle.Flow
Partial Friend Class frmBalancing2D
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Picks and prepares one context menu for the diagram point (x, y), chosen by the class type
    ''' of the node there. Empty space gets the station menu with only generic entries. Each branch
    ''' first computes flags from the data object and then opens the menu at the same point.
    ''' </summary>
    Private Sub lShowALBKontextMenu(ByVal x As Integer, ByVal y As Integer)
        Dim cvPointedNode As Node
        Dim cmContainers As CD_MaterialRelation
        Dim bDriftInsert, bDriftDelete, bWorkplacesDelete As Boolean
        Dim bETSAllowed, bMulticycle, bAllowMulticycleRecreation, bLock, bIsRotated As Boolean
        Dim iWorkplaceSide As Integer
        Dim lpmContainer As CD_MaterialRelation
        Dim Action As CD_Action
        Dim cArea As CD_ContainerArea
        Dim AreaSide As enumSide
        Dim currProc As CD_Process
        Dim cWorkplace, Workplace, cAllowMulticycleCreation As CD_Workplace

        Dim sOID As String
        Dim lClassType As enumClassType
        Dim bDelete As Boolean

        ' Determine pointed node

        cvPointedNode = GetNodeAtPoint(x, y)
        ' With no node under the cursor, the class type becomes CT_NOTHING, so the Select below
        ' takes Case Else. The pointed node is cleared in that case.
        If IsSomething(cvPointedNode) Then
            oCV_Balancing.SetPointedNode(cvPointedNode)
            ' Diagram nodes carry their class type in the "UserData" property and the OID of their
            ' data object in Tag. Every branch below resolves its object from that OID.
            lClassType = CInt(cvPointedNode.Properties("UserData").Value)
            sOID = CStr(cvPointedNode.Tag)
        Else
            oCV_Balancing.SetPointedNode(Nothing)
            lClassType = enumClassType.CT_NOTHING
            sOID = ""
        End If
        Action = New CD_Action

        ' Reset on each call, so the rotate check state depends only on the container found in the
        ' loop below.
        bIsRotated = False

        Select Case lClassType
            Case enumClassType.CT_CONTAINER_AREA  'container
                sOID = CStr(cvPointedNode.Tag)
                cArea = oCViewController.GetObjectFromOID(sOID)
                If IsSomething(cArea) Then

                    ' Locking the whole area is offered only when the area is empty.
                    If cArea.IsEmpty Then
                        Me.mnuContainerAreaPopUpLockAll.Enabled = True
                    Else
                        Me.mnuContainerAreaPopUpLockAll.Enabled = False
                    End If

                    ' Releasing a single locked area applies only when a locked-area node itself
                    ' is clicked (CT_LOCKED_AREA branch), so it is disabled here.
                    Me.mnuContainerAreaPopUpRelease.Enabled = False

                    ' With the locked-areas feature, "release all" is shown only when the area
                    ' holds at least one locked area. Without the feature, both locked-area
                    ' entries are hidden.
                    If oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
                        If cArea.collLockedAreas.Count > 0 Then
                            Me.mnuContainerAreaPopUpReleaseAll.Visible = True
                            Me.mnuContainerAreaPopUpReleaseAll.Enabled = True
                        Else
                            Me.mnuContainerAreaPopUpReleaseAll.Visible = False
                        End If
                        Me.mnuContainerAreaPopUpEditLockedAreas.Enabled = True
                    Else
                        Me.mnuContainerAreaPopUpReleaseAll.Visible = False
                        Me.mnuContainerAreaPopUpEditLockedAreas.Visible = False
                    End If

                    Me.mnuContainerAreaPopUpShowContainers.Enabled = True

                    If oFeature.IsAdvMatPlan Then
                        Me.mnuReArrangeMaterialArea.Visible = True
                        Me.mnuSnapContainers.Visible = True
                        ' The snap entry is checked whenever the balancing snap setting is
                        ' anything other than snapNone.
                        Me.mnuSnapContainers.Checked = Not (oCDAta.oCSettings.oBalancing.m_Snap = eSnap.snapNone)
                    Else
                        Me.mnuReArrangeMaterialArea.Visible = False
                        Me.mnuSnapContainers.Visible = False
                    End If

                    ' The first relation that is a container decides the rotate entry. It is
                    ' enabled, and checked if that container is rotated, and the loop stops.
                    ' Non-container relations met before it disable the entry, but a later
                    ' container overrides that. Example: [shelf, rotated container] gives
                    ' disabled, then enabled and checked. If no relation is a container, the entry
                    ' ends disabled.
                    If cArea.collMatRelation.Count > 0 Then
                        For Each lpmContainer In cArea.collMatRelation
                            If IsSomething(lpmContainer) And lpmContainer.bIsContainer Then
                                If lpmContainer.bRotated Then
                                    bIsRotated = True
                                End If

                                Me.mnuContainerAreaPopUpRotatePartbins.Enabled = True
                                Me.mnuContainerAreaPopUpRotatePartbins.Checked = (bIsRotated = True)
                                Exit For
                            Else
                                Me.mnuContainerAreaPopUpRotatePartbins.Enabled = False
                                Me.mnuContainerAreaPopUpRotatePartbins.Checked = False
                            End If
                        Next lpmContainer

                    ElseIf cArea.oOutsideCorner.collMatRelation.Count = 0 Then

                        Me.mnuContainerAreaPopUpRotatePartbins.Enabled = False
                        Me.mnuContainerAreaPopUpRotatePartbins.Checked = False
                    End If


                    'display the menu
                    Me.mnuContainerAreaPopUp.Show(Me, x, y)
                End If

            ' A locked-area node uses the container-area menu with the opposite lock setup: single
            ' release enabled, lock-all and rotation disabled. Here "release all" is shown
            ' whenever the feature is set, without a count check.
            Case enumClassType.CT_LOCKED_AREA  'Empty container area
                Me.mnuContainerAreaPopUpLockAll.Enabled = False
                Me.mnuContainerAreaPopUpRelease.Enabled = True
                Me.mnuContainerAreaPopUpRotatePartbins.Enabled = False
                Me.mnuContainerAreaPopUpRotatePartbins.Checked = False


                If oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
                    Me.mnuContainerAreaPopUpReleaseAll.Visible = True
                    Me.mnuContainerAreaPopUpReleaseAll.Enabled = True
                    Me.mnuContainerAreaPopUpEditLockedAreas.Enabled = True
                Else
                    Me.mnuContainerAreaPopUpReleaseAll.Visible = False
                    Me.mnuContainerAreaPopUpEditLockedAreas.Visible = False
                End If
                ' A locked area has no containers to list.
                Me.mnuContainerAreaPopUpShowContainers.Enabled = False
                If oFeature.IsAdvMatPlan Then
                    Me.mnuReArrangeMaterialArea.Visible = True
                    Me.mnuSnapContainers.Visible = True
                    Me.mnuSnapContainers.Checked = Not (oCDAta.oCSettings.oBalancing.m_Snap = eSnap.snapNone)
                Else
                    Me.mnuReArrangeMaterialArea.Visible = False
                    Me.mnuSnapContainers.Visible = False
                End If

                Me.mnuContainerAreaPopUp.Show(Me, x, y)
            Case enumClassType.CT_CONTAINER  'material
                ' The material menu distinguishes shelves (remove/replace shelf) from plain
                ' containers (put into a new shelf, part graphic).
                cmContainers = oCViewController.GetObjectFromOID(CStr(cvPointedNode.Tag))

                If cmContainers.bIsShelf Then
                    Me.mnuPopupMatGrafik.Visible = False
                    Me.mnuPopupMatInNewShelf.Visible = False

                    Me.mnuPopupMatRemoveShelf.Visible = True
                    Me.mnuPopupMatReplaceShelfDlg.Visible = True

                ElseIf cmContainers.bIsContainer Then
                    If cmContainers.CanBePutIntoShelf(0) Then
                        Me.mnuPopupMatInNewShelf.Visible = True
                    Else
                        Me.mnuPopupMatInNewShelf.Visible = False
                    End If
                    Me.mnuPopupMatGrafik.Visible = True
                    Me.mnuPopupMatRemoveShelf.Visible = False
                    Me.mnuPopupMatReplaceShelfDlg.Visible = False
                End If

                ' The side and position entries exist only without advanced material planning.
                ' With it, they and their separators are hidden.
                If Not oFeature.IsAdvMatPlan Then
                    Me.mnuPopupMatFixSide.Visible = True
                    Me.mnuPopupMatFixSide.Enabled = True
                    If cmContainers.bFixSide Then
                        Me.mnuPopupMatFixSide.Checked = True
                    Else
                        Me.mnuPopupMatFixSide.Checked = False
                    End If
                    Me.mnuPopupMatSwitchSide.Visible = True
                    Me.mnuPopupMatSeperator2.Visible = True
                    ' F_MOVE_CONTAINER shows "fix position", checked from bFixPos. Without it,
                    ' "fix side" stays visible only if F_SWITCH_CONTAINER_SIDE is set.
                    If oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) Then
                        Me.mnuPopupMatFixPosition.Visible = True
                        Me.mnuPopupMatFixSide.Visible = True
                        If cmContainers.bFixPos Then
                            Me.mnuPopupMatFixPosition.Checked = True
                        Else
                            Me.mnuPopupMatFixPosition.Checked = False
                        End If
                    Else
                        Me.mnuPopupMatFixPosition.Visible = False
                        If Not (oFeature.IsFeatureSet(enumFeature.F_SWITCH_CONTAINER_SIDE)) Then
                            Me.mnuPopupMatFixSide.Visible = False
                        End If
                    End If
                    ' The first separator is dropped when neither container feature is set, since
                    ' nothing stands beside it.
                    If Not (oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER)) And Not (oFeature.IsFeatureSet(enumFeature.F_SWITCH_CONTAINER_SIDE)) Then
                        Me.mnuPopupMatSeperator1.Visible = False
                    End If

                Else
                    Me.mnuPopupMatFixSide.Visible = False
                    Me.mnuPopupMatSwitchSide.Visible = False
                    Me.mnuPopupMatSeperator1.Visible = False
                    Me.mnuPopupMatSeperator2.Visible = False
                    Me.mnuPopupMatFixPosition.Visible = False
                End If

                ' Without the part-graphic feature, the graphic entry is hidden even for plain
                ' containers.
                If Not (oFeature.IsFeatureSet(enumFeature.F_SHOW_PART_GRAPHIC)) Then
                    Me.mnuPopupMatGrafik.Visible = False
                    Me.mnuPopupMatSeperator3.Visible = False
                End If

                ' A fixed layout disables every entry that changes placement or shelving.
                ' Otherwise those entries are enabled again, with the side and position ones only
                ' outside advanced material planning, where they are visible.
                If oCDAta.bFixLayout Then
                    Me.mnuPopupMatFixPosition.Enabled = False
                    Me.mnuPopupMatFixSide.Enabled = False
                    Me.mnuPopupMatSwitchSide.Enabled = False
                    Me.mnuPopupMatInNewShelf.Enabled = False
                    Me.mnuPopupMatRemoveShelf.Enabled = False
                    Me.mnuPopupMatReplaceShelfDlg.Enabled = False
                Else
                    If Not oFeature.IsAdvMatPlan Then
                        Me.mnuPopupMatFixPosition.Enabled = True
                        Me.mnuPopupMatFixSide.Enabled = True
                        Me.mnuPopupMatSwitchSide.Enabled = True
                    End If

                    Me.mnuPopupMatInNewShelf.Enabled = True
                    Me.mnuPopupMatRemoveShelf.Enabled = True
                    Me.mnuPopupMatReplaceShelfDlg.Enabled = True
                End If

                Me.mnuPopupMat.Show(Me, x, y)
                ' A Tag of "EDIT" on the material menu, once Show returns, requests an A_EDIT
                ' action. It goes on the data object of the pointed container, looked up by OID
                ' among the screen objects. The Tag is then reset so the request runs once.
                If mnuPopupMat.Tag = "EDIT" Then
                    If IsSomething(oCV_Balancing.oPointedNode) Then
                        If oCV_Balancing.oPointedNode.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                            sOID = CStr(oCV_Balancing.oPointedNode.Tag)
                            Action.oObject = oCV_Balancing.ScreenObjects.ItemByOID(sOID).oDataObject

                            Action.eAction = enumAction.A_EDIT
                            oCViewController.Modify(Action)
                        Else
                            Exit Select
                        End If
                    End If
                    mnuPopupMat.Tag = ""
                End If

            Case enumClassType.CT_WORKPLACE
                cWorkplace = oCViewController.GetObjectFromOID(CStr(cvPointedNode.Tag))

                ' bDelete ends up as the bProcs argument of FormatStationPopUp, so the walkway
                ' entry is enabled only for a workplace that has processes.
                If cWorkplace.HasProcess(True, "") Then
                    bDelete = True
                Else
                    bDelete = False
                End If

                ' Locking this workplace or inserting a drift requires it to be open and free of
                ' processes.
                If cWorkplace.LockStatus = enumLockStatus.SS_OPEN And Not (cWorkplace.HasProcess(True, "")) Then
                    bWorkplacesDelete = True
                Else
                    bWorkplacesDelete = False
                End If

                ' Release is offered for any drift or manually locked state.
                bDriftDelete = IIf(cWorkplace.LockStatus = enumLockStatus.SS_DRIFT Or _
                cWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Or _
                cWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT, True, False)

                If oCDAta.bFixLayout Then
                    bDriftInsert = False
                    bETSAllowed = False
                Else
                    bDriftInsert = True

                    ' Deleting the station requires that the station has no containers and that
                    ' every workplace is open and without processes. The first failing workplace
                    ' sets False and ends the loop. An empty workplace collection leaves the
                    ' Boolean at its default False.
                    If Not (cWorkplace.oStation.HasContainers) Then
                        For Each Workplace In cWorkplace.oStation.collWorkPlace
                            If Not (Workplace.HasProcess(True, "")) And Workplace.LockStatus = enumLockStatus.SS_OPEN Then
                                bETSAllowed = True
                            Else
                                bETSAllowed = False
                                Exit For
                            End If
                        Next Workplace
                    Else
                        bETSAllowed = False
                    End If
                End If

                'Supress Multicycle
                If cWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Or cWorkplace.lMultiCycleLimit > 0 Or cWorkplace.IsOverclocked(False) Then

                    ' Recreation is allowed when a limit is set, or when processes run past the
                    ' multicycle span. Example: count 2, station cycle time 60 for the active
                    ' model, last process end 130 > 120 gives True.
                    If (cWorkplace.lMultiCycleCount > 0 And cWorkplace.GetLastProcessEndTime(False, Nothing) > cWorkplace.lMultiCycleCount * cWorkplace.oStation.dCycleTime(oCDAta.GetActiveModel)) Or cWorkplace.lMultiCycleLimit > 0 Then
                        bAllowMulticycleRecreation = True

                    Else

                        ' The candidate for taking over cycles is the next workplace, or the next
                        ' drift workplace when there is no regular next one.
                        If cWorkplace.GetNextWorkplace Is Nothing Then 'the next Workplace, is NOTHING so only the drift insert is allowed
                            cAllowMulticycleCreation = cWorkplace.GetNextWorkplaceforDrift
                        Else
                            cAllowMulticycleCreation = cWorkplace.GetNextWorkplace

                        End If
                        If IsSomething(cAllowMulticycleCreation) Then
                            ' For an overclocked workplace, recreation needs an empty candidate
                            ' that is open or already in multicycle.
                            If (cWorkplace.lMultiCycleCount > 0 And cWorkplace.lMultiCycleLimit > 0) Or (cWorkplace.IsOverclocked(False) And Not cAllowMulticycleCreation.HasProcess(True, "") And (cAllowMulticycleCreation.LockStatus = enumLockStatus.SS_OPEN Or cAllowMulticycleCreation.LockStatus = enumLockStatus.SS_MULTICYCLE)) Then
                                bAllowMulticycleRecreation = True
                            End If
                        Else
                            ' Without any candidate workplace, being overclocked is enough.
                            If cWorkplace.IsOverclocked(False) Then
                                bAllowMulticycleRecreation = True
                            End If
                        End If
                    End If

                    ' Suppressing multicycle is offered only when more than one cycle is in use.
                    bMulticycle = IIf(cWorkplace.lMultiCycleCount > 1, True, False)
                End If

                ' bLock (passed as bWpList, enabling workplace editing) is False for drift and
                ' locked states. For other states, iWorkplaceSide encodes the material-supply side
                ' as 1 = left, 2 = right, 0 = none, which FormatStationPopUp turns into the switch
                ' entry.
                If cWorkplace.LockStatus = enumLockStatus.SS_DRIFT Or cWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT Or _
                cWorkplace.LockStatus = enumLockStatus.SS_LOCKED Or cWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                    bLock = False
                    iWorkplaceSide = 0
                Else
                    bLock = True
                    If cWorkplace.eContainerAreaSide = enumSide.S_LEFT Then
                        iWorkplaceSide = 1
                    ElseIf cWorkplace.eContainerAreaSide = enumSide.S_RIGHT Then
                        iWorkplaceSide = 2
                    Else
                        iWorkplaceSide = 0
                    End If
                End If

                ' The station tools entry follows the global merge-tools-automatically setting.
                mnuPopUpStationTools.Enabled = oGlobalSettings.bMergeToolsAutomatically

                ' The local names do not match the parameters. Station insert follows
                ' bDriftInsert, station delete follows bETSAllowed, lock/insert drift follow
                ' bWorkplacesDelete, release follows bDriftDelete, suppress/recreate follow the
                ' multicycle flags, edit workplace follows bLock, and walkways follow bDelete.
                FormatStationPopUp(bDriftInsert, bETSAllowed, bWorkplacesDelete, bDriftDelete, True, bMulticycle, bAllowMulticycleRecreation, _
                False, bLock, bDelete, True, iWorkplaceSide, _
                True)

                ' The workplace's station is stored on parallelStn before the station menu opens.
                parallelStn.stn = cWorkplace.oStation

                mnuStationPopUp.Show(Me, x, y)

            Case enumClassType.CT_PROCESS
                currProc = oCViewController.GetObjectFromOID(CStr(cvPointedNode.Tag))
                Dim mAreaSide As CD_MaterialRelation

                If currProc.HasMaterial Then
                    If oCDAta.bFixLayout Then
                        mnuPopupProcAllContainerToLeft.Enabled = False
                        mnuPopupProcAllContainerToRight.Enabled = False
                    Else
                        ' AreaSide starts as S_NOTHING and takes the side of the first material.
                        ' It becomes S_BOTH and stops at the first differing side. Example: left,
                        ' left, right gives S_BOTH, while all left enables only "all to right".
                        AreaSide = enumSide.S_NOTHING
                        For Each mAreaSide In currProc.oContainerBunch.collMaterialRelation
                            Dim oRealMat As CD_MaterialRelation
                            ' Sides are read from the material used for material planning, not
                            ' directly from the relation in the bunch.
                            oRealMat = mAreaSide.GetMaterialForMaterialPlanning(True)
                            If AreaSide = enumSide.S_NOTHING Then
                                AreaSide = oRealMat.eSide
                            Else
                                If Not AreaSide = oRealMat.eSide Then
                                    AreaSide = enumSide.S_BOTH
                                    Exit For
                                End If
                            End If
                        Next mAreaSide


                        Select Case AreaSide
                            Case enumSide.S_LEFT
                                mnuPopupProcAllContainerToLeft.Enabled = False
                                mnuPopupProcAllContainerToRight.Enabled = True
                            Case enumSide.S_RIGHT
                                mnuPopupProcAllContainerToLeft.Enabled = True
                                mnuPopupProcAllContainerToRight.Enabled = False
                            Case enumSide.S_BOTH
                                mnuPopupProcAllContainerToLeft.Enabled = True
                                mnuPopupProcAllContainerToRight.Enabled = True
                            Case Else
                                ' Reached when the bunch has no relations or yields S_NOTHING. The
                                ' two side entries then keep their previous enabled state.
                                Call gDebugStop("This case should not happen!!")
                        End Select

                    End If
                Else
                    ' Processes without material cannot move containers, so both side entries are
                    ' disabled.
                    mnuPopupProcAllContainerToLeft.Enabled = False
                    mnuPopupProcAllContainerToRight.Enabled = False
                End If

                mnuProcessPopUp.Show(Me, x, y)

            ' Empty space and any unhandled node type get the station menu with only "insert
            ' station" possibly enabled (not with a fixed layout). The tools entry, side switch
            ' and parallel-station entries are off.
            Case Else
                mnuPopUpStationTools.Enabled = False

                If oCDAta.bFixLayout Then
                    Call FormatStationPopUp(False, False, False, False, True, False, False, False, False, False, False, 0, False)
                Else
                    Call FormatStationPopUp(True, False, False, False, True, False, False, False, False, False, False, 0, False)
                End If
                mnuStationPopUp.Show(Me, x, y)


        End Select


    End Sub
	
	''' <summary>
	''' Applies the enabled flags first and then overrides visibility by feature flags, so feature
	''' settings win over the caller's flags. The parameters are only read. Any runtime error jumps
	''' to Ende and is reported through gReportError instead of propagating.
	''' </summary>
	Public Sub FormatStationPopUp(ByRef bSTAIns As Boolean, ByRef bSTADel As Boolean, ByRef bDriftIns As Boolean, ByRef bDriftDel As Boolean, ByRef bALB As Boolean, ByRef bMehrtUntdr As Boolean, ByRef bMehrtWhst As Boolean, ByRef bTree As Boolean, ByRef bWpList As Boolean, ByRef bProcs As Boolean, ByRef bRenameWP As Boolean, ByVal iWorkplaceSide As Integer, ByRef bParallelStn As Boolean)
		Const C_DEBUG As String = "frmBalancing2D.ShowPopup"
        On Error GoTo Ende
        mnuPopUpStationInsert.Enabled = bSTAIns
        mnuPopUpStationDelete.Enabled = bSTADel
        ' Locking a workplace and inserting a drift share one flag.
        mnuPopUpStationLockWorkplace.Enabled = bDriftIns
        mnuPopUpStationInsertDrift.Enabled = bDriftIns
        mnuPopUpStationReleaseWorkplace.Enabled = bDriftDel
        mnuPopUpStationSupressMulticycle.Enabled = bMehrtUntdr
        mnuPopUpStationRecreateMulticycle.Enabled = bMehrtWhst
        ' The parallel-station entries are reset to hidden and disabled, then shown only with
        ' F_PART_AND_MODULE_SUPPLIER, where they are enabled by bParallelStn.
        ParallelStationToolStripMenuItem.Visible = False
        ParallelStationToolStripMenuItem.Enabled = False
        ToolStripMenuItem1.Enabled = False
        ToolStripMenuItem1.Visible = False
        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
            ParallelStationToolStripMenuItem.Enabled = bParallelStn
            ParallelStationToolStripMenuItem.Visible = True
            ToolStripMenuItem1.Enabled = bParallelStn
            ToolStripMenuItem1.Visible = True
        Else
            ParallelStationToolStripMenuItem.Visible = False
            ToolStripMenuItem1.Visible = False
        End If
        ' Without the workplace view, the edit entry and its separator are hidden. The rename
        ' branch below may show that separator again.
        If oFeature.IsFeatureSet(enumFeature.F_WORKPLACE_VIEW) Then
            Me.mnuPopUpStationEditWorkplace.Enabled = bWpList
		Else
			mnuPopUpStationSeparator3.Visible = False
            mnuPopUpStationEditWorkplace.Visible = False
		End If
		If oFeature.IsFeatureSet(enumFeature.F_RENAME_WORKPLACE) Then
			If Not (mnuPopUpStationSeparator3.Visible) Then
                mnuPopUpStationSeparator3.Visible = True
			End If
            mnuPopUpStationRenameWorkplace.Visible = True
			' Renaming is disabled when workplaces share identical work areas or the caller passed
			' bRenameWP False.
			If oCDAta.bIdenticalWorkAreasForWorkplaces Or bRenameWP = False Then
                mnuPopUpStationRenameWorkplace.Enabled = False
			Else
                mnuPopUpStationRenameWorkplace.Enabled = True
			End If
		Else
            mnuPopUpStationRenameWorkplace.Visible = False
		End If
		
		' 1 means supply is currently on the left, so the entry offers moving it right. 2 means it
		' is on the right and offers moving it left. Any other value hides the entry.
		Select Case iWorkplaceSide
			Case 0
				mnuPopUpStationSeiteDerMaterialbereitstellung.Visible = False
			Case 1
				mnuPopUpStationSeiteDerMaterialbereitstellung.Visible = True
				mnuPopUpStationSeiteDerMaterialbereitstellung.Text = TT("Change side of material supply to the right")
			Case 2
				mnuPopUpStationSeiteDerMaterialbereitstellung.Visible = True
				mnuPopUpStationSeiteDerMaterialbereitstellung.Text = TT("Change side of material supply to the left")
			Case Else
				mnuPopUpStationSeiteDerMaterialbereitstellung.Visible = False
		End Select
        If oFeature.IsFeatureSet(enumFeature.F_WALKWAY_VIEW) Then
            Me.mnuPopUpStationSeparator4.Enabled = bProcs
            mnuPopUpStationShowWalkways.Enabled = bProcs
        Else
            Me.mnuPopUpStationSeparator4.Visible = False
            mnuPopUpStationShowWalkways.Visible = False
        End If

        ' This runs after the rename branch, so PMS mode hides separator 3 even if renaming had
        ' shown it.
        If oFeature.IsPMS Then
            mnuPopUpStationInsert.Visible = False
            mnuPopUpStationDelete.Visible = False
            mnuPopUpStationLockWorkplace.Visible = False
            mnuPopUpStationReleaseWorkplace.Visible = False
            mnuPopUpStationSupressMulticycle.Visible = False
            mnuPopUpStationRecreateMulticycle.Visible = False
            mnuPopUpStationSeparator3.Visible = False
        End If

        If Not oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) Then
            mnuPopUpStationInsertDrift.Visible = False
        End If

        ' Separator 2 is hidden when none of the three drift/lock entries next to it are visible.
        If (Not (Me.mnuPopUpStationLockWorkplace.Visible) And Not (Me.mnuPopUpStationReleaseWorkplace.Visible) And Not (Me.mnuPopUpStationInsertDrift.Visible)) Then
            mnuPopUpStationSeparator2.Visible = False
        End If
' Reached both on normal completion and by the error jump. Err.Number is nonzero only in the error
' case.
Ende:
        If (Err.Number <> 0) Then
            Call gReportError("frmBalancing2D::FormatStationPopUp", Err.Number, Err.Description, False, 16, "")
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the default link and node properties of the AddFlow diagram. Users may move nodes but
    ''' not draw, resize, stretch or multi-link them. Only single selection is allowed, and tooltips
    ''' are shown. The mouse-button tracking state starts at 0.
    ''' </summary>
    Private Sub InitAddFLowALB()
        With Me.AddFlowALB
            .DefLinkProp.AdjustDst = False
            .DefLinkProp.AdjustOrg = False
            .DefNodeProp.Alignment = CType(7, Alignment)
            .DefLinkProp.ArrowDst.Style = CType(2, ArrowStyle)
            .DefLinkProp.ArrowDst.Filled = True
            .DefLinkProp.ArrowDst.Size = CType(1, ArrowSize)
            .DefLinkProp.ArrowOrg.Style = CType(0, ArrowStyle)
            .AutoScroll = True
            .CanDrawLink = False
            .CanDrawNode = False
            .CanMoveNode = True
            .CanMultiLink = False
            .CanReflexLink = False
            .CanSizeNode = False
            .CanStretchLink = False
            .Font = New System.Drawing.Font(C_Font.ArialNarrow, 8.0F, System.Drawing.FontStyle.Regular)
            .DefLinkProp.Line.Style = CType(0, LineStyle)
            .MultiSel = False
            .DefNodeProp.Shape.Style = CType(31, ShapeStyle)
            .ShowTooltips = True
        End With
        m_MouseButtonPressed = 0
    End Sub

    Private Sub frmBalancing2D_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window position is saved as the form closes, before it is disposed.
        SaveMDIWindowPosition(Me, True, False)
    End Sub

    Private Sub frmALB_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing hides the balancing view and unchecks its entry in the main window menu.
        oCV_Balancing.Visible = False
        oCApp.frmmain.mnuAnsAlb.Checked = False
    End Sub

    Private Sub imgCarbodyDirection_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles imgCarbodyDirection.DoubleClick
        Dim Action As CD_Action
        Action = New CD_Action
        ' Double-clicking the car-body direction image sends an A_BODYDIRECTION action on the
        ' whole data set through the view controller.
        Action.SetData(oCDAta, enumAction.A_BODYDIRECTION, Nothing, Nothing, -1)
        oCViewController.Modify(Action)
    End Sub

    ''' <summary>
    ''' The station menu handlers each forward a single action code to DoStationAction and do no
    ''' work of their own.
    ''' </summary>
    Private Sub mnuPopUpStationInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationInsert.Click
        Call DoStationAction(enumStationAction.STA_INSERT)
    End Sub

    Private Sub mnuPopUpStationDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationDelete.Click

        Call DoStationAction(enumStationAction.STA_DELETE)
    End Sub

    Private Sub mnuPopStationLockWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationLockWorkplace.Click

        Call DoStationAction(enumStationAction.STA_LOCK_WP)
    End Sub

    Private Sub mnuPopUpStationInsertDrift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationInsertDrift.Click

        Call DoStationAction(enumStationAction.STA_INSERT_DRIFT)
    End Sub

    Private Sub mnuPopUpStationReleaseWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationReleaseWorkplace.Click

        Call DoStationAction(enumStationAction.STA_RELEASE_WP)
    End Sub

    Private Sub mnuPopUpStationSupressMulticycle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationSupressMulticycle.Click

        Call DoStationAction(enumStationAction.STA_DEL_MULTICYCLE)
    End Sub

    Private Sub mnuPopUpStationRecreateMulticycle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationRecreateMulticycle.Click

        Call DoStationAction(enumStationAction.STA_RECREATE_MULTICYCLE)
    End Sub

    Private Sub mnuPopUpStationEditWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationEditWorkplace.Click

        Call DoStationAction(enumStationAction.STA_EDIT_WORKPLACE)
    End Sub

    Private Sub mnuPopUpStationRenameWorkplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationRenameWorkplace.Click

        Call DoStationAction(enumStationAction.STA_RENAME_WORKPLACE)
    End Sub

    Private Sub mnuPopUpStationShowWalkways_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStationShowWalkways.Click

        Call DoStationAction(enumStationAction.STA_SHOW_WALKWAYS)
    End Sub

    ''' <summary>
    ''' The container-area menu handlers likewise forward one action code each to
    ''' DoContainerAreaAction.
    ''' </summary>
    Private Sub mnuContainerAreaPopUpLockAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerAreaPopUpLockAll.Click

        Call DoContainerAreaAction(enumContainerAreaAction.CAA_LOCK_ALL)
    End Sub

    Private Sub mnuContainerAreaPopUpRelease_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerAreaPopUpRelease.Click

        Call DoContainerAreaAction(enumContainerAreaAction.CAA_RELEASE)
    End Sub

    Private Sub mnuContainerAreaPopUpReleaseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerAreaPopUpReleaseAll.Click

        Call DoContainerAreaAction(enumContainerAreaAction.CAA_RELEASE_ALL)
    End Sub

    Private Sub mnuContainerAreaEditLockedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerAreaPopUpEditLockedAreas.Click

        Call DoContainerAreaAction(enumContainerAreaAction.CAA_EDIT_RESTRICTED_AREAS)
    End Sub

    Private Sub mnuContainerAreaShowContainers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerAreaPopUpShowContainers.Click

        Call DoContainerAreaAction(enumContainerAreaAction.CAA_SHOW_CONTAINERS)
    End Sub


End Class
