' Places material relations (parts bins) into this container area and manages its locked areas and
' user actions. AddMatRel first lets a bin share an existing matching bin found by
' CanPartBinBeMerged, then tries the area's shelves, then may add a standard shelf, and otherwise
' falls back to floor placement checked against the remaining length. With bCalcOnly set, it and
' AddContainerBunch only probe whether placement would succeed and undo their changes. Locked
' areas are stored as special material relations that are registered in both this area's and the
' global relation collections. The _CDDataObject members dispatch context actions and report
' identity.
Option Strict Off
Option Explicit On

Partial Friend Class CD_ContainerArea
	Implements _CDDataObject
	
    Public Function AddMatRel(ByRef oMatRel As CD_MaterialRelation, Optional ByRef bCalcOnly As Boolean = False, Optional ByRef bAskResetManualRemoved As Boolean = False, Optional ByRef bResetManualRemoved As Boolean = True, Optional ByRef bAddContainerBunch As Boolean = False, Optional ByRef bShowShelfIsFullHint As Boolean = False, Optional ByRef bAutomaticallyPutIntoShelf As Boolean = True, Optional ByRef bDoNotCareForEnoughFreeSpace As Boolean = False) As Boolean
        ' Kept so that a calc-only run can restore the bin's original area at the end.
        Dim oOldContainerArea As CD_ContainerArea = oMatRel.oContainerArea
        Dim oShelf As CD_Shelf

        Dim oldshelf As CD_MaterialRelation
        Dim oShelfReturnValue As modMain.enumShelfReturnValue

        Dim currMat As CD_MaterialRelation
        '-----------------------------------------

        If bAutomaticallyPutIntoShelf Or oMatRel.bIsInShelf Then
            ' The start value gates the shelf branch below: shelves are tried only when automatic
            ' shelving is allowed or the bin already sits in a shelf.
            AddMatRel = True
        Else
            AddMatRel = False
        End If

        '-----------------------------------------
        If Not oFeature.IsAdvMatPlan Then
            ' Outside advanced material planning, a bin matching an existing one is merged into it
            ' and skips the shelf branch. The result is then decided again by the floor check.
            ' Shelf relations themselves are never merged or unmerged.
            oldshelf = CanPartBinBeMerged(oMatRel)
            If IsSomething(oldshelf) Then
                AddMatRel = False
                If Not oMatRel.bIsShelf Then
                    oMatRel.MergePartBin(oldshelf)
                End If
            Else
                If Not oMatRel.bIsShelf Then
                    oMatRel.UnMergePartBin()
                End If
            End If
        End If

        If AddMatRel And oMatRel.CanBePutIntoShelf Then
            ' A bin the user took out of a shelf goes to the floor if the user answers No, or if
            ' no question is asked and bResetManualRemoved is False. While asking,
            ' bResetManualRemoved is ignored.
            If oMatRel.bManuallyRemovedFromShelf Then
                If bAskResetManualRemoved Then
                    Dim msg As String = TT("The container %1 was removed manually from a shelf.") & vbCrLf & _
                        TT("Would you like to put it in a shelf?")
                    Select Case MsgBox(gFPrint(msg, oMatRel.GetID), _
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                        Case MsgBoxResult.No
                            GoTo PLACE_BIN_ON_FLOOR
                    End Select
                ElseIf Not bResetManualRemoved Then
                    GoTo PLACE_BIN_ON_FLOOR
                End If
            End If
            '-----------------------------------------

            For Each currMat In collMatRelation
                ' Only relations that are shelves are tried, in collection order. The first one
                ' that reports SRV_OK wins and returns at once; in calc-only mode nothing was
                ' assigned, so skipping the reset at the end is harmless.
                If currMat.bIsShelf Then
                    oShelfReturnValue = oMatRel.bPutIntoShelf(currMat.oShelf, bCalcOnly)
                    Select Case oShelfReturnValue
                        Case enumShelfReturnValue.SRV_OK
                            If Not bCalcOnly Then
                                oMatRel.sStationOID = oStation.sOID
                                oMatRel.oContainerArea = Me
                            End If
                            AddMatRel = True
                            Exit Function
                        Case enumShelfReturnValue.SRV_FULL
                            ' When a shelf is full, a real run removes the bin from that shelf
                            ' again before the next shelf is tried.
                            If Not bCalcOnly And currMat.bIsInShelf Then
                                currMat.oShelf.Remove(oMatRel)
                            End If
                    End Select
                End If
            Next
            ' oShelfReturnValue holds the outcome of the last shelf tried, so this branch runs
            ' when that last shelf was full.
            If oShelfReturnValue = enumShelfReturnValue.SRV_FULL Then
                ' The hint appears only when shelves are managed by hand, the caller requested it,
                ' and the user has not suppressed it earlier.
                If Not oGlobalSettings.bAutomaticShelfHandling And bShowShelfIsFullHint Then
                    If Not oGlobalSettings.bDoNotShowShelfIsFullHint Then
                        Dim sMsg As String
                        If oMatRel.HasContainer Then
                            sMsg = gFPrint(TT("No matching shelf with enough free space was found, the parts bin %1 will be placed on the floor."), oMatRel.GetID)
                        Else
                            sMsg = gFPrint(TT("No matching shelf with enough free space was found, the parts bin for part %1 will be placed on the floor."), oMatRel.GetID)
                        End If

                        ' The dialog result is a bit set; if the "do not show" checkbox bit is
                        ' present, the hint is switched off globally from then on.
                        If dlgMsgBox.ShowDialog_Renamed(sMsg, TT("Automatic Line Balancing"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), TT("OK")) And enumMsgBoxResult.MBR_CHECKBOX1 Then
                            oGlobalSettings.bDoNotShowShelfIsFullHint = True
                        End If
                    End If
                End If

                ' With automatic shelf handling, a standard shelf for the bin's default level is
                ' added if its outer length fits. For example, 1200 remaining and a 1000 shelf
                ' gives True, while 900 remaining gives False.
                If oGlobalSettings.bAutomaticShelfHandling Then
                    oShelf = oCDAta.getStandardShelf(oMatRel.lDefaultShelfLevel)
                    If IsSomething(oShelf) Then
                        AddMatRel = (GetRemainingLength() >= oShelf.pOuterGeometry.Length)
                        If AddMatRel And Not bCalcOnly Then
                            oShelf = AddShelf(oShelf)
                            oMatRel.oContainerArea = Me

                            ' If the bin still does not go into the new shelf, the shelf's
                            ' container relation and its entry in the global shelf collection are
                            ' removed again.
                            If oMatRel.bPutIntoShelf(oShelf) <> enumShelfReturnValue.SRV_OK Then
                                If oFeature.IsAdvMatPlan And bDoNotCareForEnoughFreeSpace Then
                                    RemoveContainer(oShelf.oFatherMatRel.sOID, bDoNotCareForEnoughFreeSpace, False)
                                Else
                                    RemoveContainer(oShelf.oFatherMatRel.sOID)
                                End If
                                oCDAta.collShelves.Remove(oShelf.sOID)
                            End If
                        End If
                        ' Normally the shelf length check is the final answer. With
                        ' bDoNotCareForEnoughFreeSpace, control falls through to the floor
                        ' placement, which then returns True.
                        If Not bDoNotCareForEnoughFreeSpace Then
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If

PLACE_BIN_ON_FLOOR:

        ' For a floor placement, the remaining length must cover the single bin or, for a bunch,
        ' the whole bunch. For example, 500 remaining against a 600 long bin gives False.
        If bDoNotCareForEnoughFreeSpace Then
            AddMatRel = True
        Else
            If Not bAddContainerBunch Then
                AddMatRel = (GetRemainingLength() >= oMatRel.GetTotalLength)
            Else
                AddMatRel = (GetRemainingLength() >= oMatRel.oContainerBunch.GetLength)
            End If
        End If

        ' Shelf relations are accepted even when the length check fails.
        If Not AddMatRel And oMatRel.bIsShelf Then
            AddMatRel = True
        End If
        If AddMatRel And Not bCalcOnly Then
            oMatRel.oContainerArea = Me

            If oFeature.IsAdvMatPlan Then
                If Not bDoNotCareForEnoughFreeSpace Then
                    If Not CalcMinShelfLength() = 0 Then
                        'Remove shelf if parts bin is placed onto floor
                    End If
                End If
            Else
                ' Outside advanced planning, the bin's X position is set to the area's start
                ' position. Under advanced planning, X is left unchanged here.
                oMatRel.pGeometry.X = GetStartPosition()
            End If
        End If
        ' Undoes the area assignment made during a probe, so only the returned result remains.
        If bCalcOnly Then
            '------ reset
            oMatRel.oContainerArea = oOldContainerArea
        End If
    End Function


    Public Function AddContainerBunch(ByRef oCBunch As CD_ContainerBunch, Optional ByRef bCalcOnly As Boolean = False) As Boolean
        Dim currMat As CD_MaterialRelation

        ' Results are combined with the non-short-circuit And, so every non-fixed bin is still
        ' processed after one has failed.
        AddContainerBunch = True

        Dim bShowHintOnlyOnce As Boolean = True

        'Alte Postion löschen
        For Each currMat In oCBunch.collMaterialRelation
            ' Fixed bins keep their position; every other bin is first taken out of whatever area
            ' holds it.
            If IsSomething(currMat.oContainerArea) And Not currMat.bFixPos Then
                currMat.oContainerArea.RemoveContainer(currMat.sOID)
            End If
        Next

        For Each currMat In oCBunch.collMaterialRelation
            If Not currMat.bFixPos Then

                If bShowHintOnlyOnce Then
                    ' The first non-fixed bin is added with bResetManualRemoved True and later
                    ' bins with False; all are added with bAddContainerBunch True and without the
                    ' shelf-full hint.
                    AddContainerBunch = AddContainerBunch And AddMatRel(currMat, bCalcOnly, False, True, True)
                    bShowHintOnlyOnce = False
                Else
                    AddContainerBunch = AddContainerBunch And AddMatRel(currMat, bCalcOnly, False, False, True)
                End If
            End If
        Next


        ' In calc-only mode the probed bins are removed from this area again through
        ' RemoveContainer.
        If bCalcOnly Then
            For Each currMat In oCBunch.collMaterialRelation
                If Not currMat.bFixPos Then
                    RemoveContainer(currMat.sOID, False)
                End If
            Next
        End If

    End Function

    Public Function IsEmpty() As Boolean
        Dim oView As CV_ScreenObject
        Dim currItem As Lassalle.Flow.Node
        Dim collContainer As ArrayList
        Dim oNode_NET As Lassalle.Flow.Node
        Dim i As Integer
        
        ' The position markers give the first answer: the area counts as empty only when all start
        ' and end positions are zero.
        If GetLastFloatingEndPosition = 0 And GetLastFixEndPosition = 0 And lStartFloatingPosition = 0 And lStartFixPosition = 0 And GetLastShelfEndPosition = 0 Then
            IsEmpty = True
        Else
            IsEmpty = False
        End If

        ' Under advanced planning, the drawn items inside the area's rectangle decide instead. A
        ' single item is taken as the area's own node, which means empty. Otherwise any non-link
        ' node tagged CT_CONTAINER means not empty. If there are several items but none is a
        ' container, the position-based answer stands.
        If oFeature.IsAdvMatPlan Then
            oView = oCV_Balancing.ScreenObjects.ItemByOID(sOID)
            If IsSomething(oView) Then
                oNode_NET = oView.oNode_NET
                If Not oNode_NET Is Nothing Then
                    collContainer = oCV_Balancing.oAddFlowALB.GetItemsInRectangle(New Rectangle(CInt(oNode_NET.Location.X), CInt(oNode_NET.Location.Y), CInt(oNode_NET.Size.Width), CInt(oNode_NET.Size.Height)))

                    If IsSomething(collContainer) Then
                        'Es kann sein daß die CA selbst anzeigt
                        If collContainer.Count = 1 Then
                            IsEmpty = True
                        Else
                            For i = 0 To collContainer.Count - 1
                                If collContainer.Item(i).GetType.Name <> "Link" Then
                                    currItem = CType(collContainer.Item(i), Lassalle.Flow.Node)
                                    If IsSomething(currItem) Then
                                        If currItem.Properties("UserData").Value = enumClassType.CT_CONTAINER Then
                                            IsEmpty = False
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If
                End If
            End If
        End If

    End Function
	
	''' <summary>
	''' The dialog reports its outcome through Tag: "OK" gives RV_TRUE, "UNDO" gives RV_UNDO, and
	''' anything else gives RV_FALSE. The dialog is closed on every path.
	''' </summary>
	Public Function ShowContainerAreaDialog() As enumReturnValue
		Dim dlgMaterialArea As New dlgMaterialArea
		
		Call dlgMaterialArea.InitDialog(Me)
		Call dlgMaterialArea.LoadData(Me)

		Call gShowDialog(dlgMaterialArea)
		If dlgMaterialArea.Tag = "OK" Then
			ShowContainerAreaDialog = enumReturnValue.RV_TRUE
		ElseIf dlgMaterialArea.Tag = "UNDO" Then 
            ShowContainerAreaDialog = enumReturnValue.RV_UNDO
		Else
			ShowContainerAreaDialog = enumReturnValue.RV_FALSE
            dlgMaterialArea.Close()
            Exit Function
        End If

        dlgMaterialArea.Close()
	End Function
	
	''' <summary>
	''' Same Tag convention as ShowContainerAreaDialog; the dialog is closed after the result is
	''' set.
	''' </summary>
	Public Function ShowLockedAreasDialog() As enumReturnValue
		Dim dlgShowLockedAreas As New dlgShowLockedAreas
		
		Call dlgShowLockedAreas.InitDialog(Me)
		
		Call gShowDialog(dlgShowLockedAreas)

		If dlgShowLockedAreas.Tag = "OK" Then
			ShowLockedAreasDialog = enumReturnValue.RV_TRUE
		ElseIf dlgShowLockedAreas.Tag = "UNDO" Then 
            ShowLockedAreasDialog = enumReturnValue.RV_UNDO
		Else
			ShowLockedAreasDialog = enumReturnValue.RV_FALSE
        End If

        dlgShowLockedAreas.Close()
	End Function
	
	''' <summary>
	''' Sums the span of each locked area, and is 0 when there are none. For example, areas 100–400
	''' and 600–700 give 400.
	''' </summary>
	Public Function GetOverallLockLength() As Double
		Dim oLockedArea As CD_LockedArea
		
		For Each oLockedArea In collLockedAreas
            GetOverallLockLength = GetOverallLockLength + oLockedArea.lEnd - oLockedArea.lStart
		Next 
	End Function
	
	Public Function CreateLockedArea(ByRef lStart As Integer, ByRef lEnd As Integer) As CD_LockedArea
		Dim oNewMatRel As New CD_MaterialRelation
        Dim bDoNotAddToModel As Boolean
		
		If Not oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
			RemoveAllLockedAreas()
		End If
		
		Call oNewMatRel.SetOID(sOID & "@LOCKED@" & oCDataMan.GetNewLockedAreaID)
		Call oNewMatRel.CreateLockedArea(lStart, lEnd)
		oNewMatRel.oContainerArea = Me


        If Not oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
            m_dLockLength = lEnd - lStart
		End If
		
		' Registering the relation in the global collection makes the locked area part of the
		' model; the caller receives the relation's oLockedArea.
		Call oCDAta.colMaterialRelations.AddReference(oNewMatRel)
		
		CreateLockedArea = oNewMatRel.oLockedArea
		
        If oFeature.IsNewLockedArea Then
            Call SetDirty(True)
        End If
	End Function
	
	''' <summary>
	''' Two-dimensional variant that may reuse a relation the caller passes in and flags it as a
	''' locked area. Unlike CreateLockedArea, it does not mark the area dirty.
	''' </summary>
	Public Function CreateLockedAreaNew(ByRef lStartX As Integer, ByRef lStartY As Integer, ByRef lEndX As Integer, ByRef lEndY As Integer, ByVal sName As String, Optional ByRef oMatRel As CD_MaterialRelation = Nothing) As CD_LockedArea
        Dim oNewMatRel As CD_MaterialRelation

        If IsSomething(oMatRel) Then
            oNewMatRel = oMatRel
        Else
            oNewMatRel = New CD_MaterialRelation
        End If

        If Not oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
            RemoveAllLockedAreas()
        End If

        Call oNewMatRel.SetOID(sOID & "@LOCKED@" & oCDataMan.GetNewLockedAreaID)
        Call oNewMatRel.CreateLockedAreaNew(lStartX, lStartY, lEndX, lEndY, sName)
        oNewMatRel.oContainerArea = Me
        oNewMatRel.bIsLockedArea = True

        If Not oFeature.IsFeatureSet(enumFeature.F_LOCKED_AREAS) Then
            m_dLockLength = lEndX - lStartX
        End If


        Call oCDAta.colMaterialRelations.AddReference(oNewMatRel)

        CreateLockedAreaNew = oNewMatRel.oLockedArea

    End Function

    ''' <summary>
    ''' Returns the first locked area in this area whose start X/Y, length, width and name all equal
    ''' the given one, or Nothing if none matches. Names are compared with String.Compare, which is
    ''' case-sensitive.
    ''' </summary>
    Public Function IsLockedAreaChanged(ByRef oLockedAreaToChk As CD_LockedArea) As CD_LockedArea
        Dim currLockedArea As CD_LockedArea
        IsLockedAreaChanged = Nothing

        For Each currLockedArea In collLockedAreas
            If oLockedAreaToChk.lStartX = currLockedArea.lStartX And _
                oLockedAreaToChk.lStartY = currLockedArea.lStartY And _
                oLockedAreaToChk.lLength = currLockedArea.lLength And _
                oLockedAreaToChk.lWidth = currLockedArea.lWidth And _
                String.Compare(oLockedAreaToChk.sName, currLockedArea.sName) = 0 Then

                IsLockedAreaChanged = currLockedArea
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' The relation is removed from this area and from the global collection by its OID before
    ''' TearDown runs.
    ''' </summary>
    Public Sub RemoveLockedArea(ByRef oLockedArea As CD_LockedArea)
        collMatRelation.Remove(oLockedArea.oFatherMatRel.sOID)

        oCDAta.colMaterialRelations.Remove(oLockedArea.oFatherMatRel.sOID)

        oLockedArea.oFatherMatRel.TearDown()
    End Sub

    Public Sub RemoveAllLockedAreas()
        ' Always takes item 1 of this 1-based collection, so the loop ends only because each
        ' RemoveLockedArea call lowers the count. The view is notified before the removal here.
        While collLockedAreas.Count > 0
            oCViewController.Submit(collLockedAreas(1), enumHint.H_DELETE)
            Call RemoveLockedArea(collLockedAreas(1))
        End While
    End Sub

    Public Function GetLockedAreasStream() As String
        Dim oLockedArea As CD_LockedArea

        ' Format: the count, then "@start|end" for each area. For example, two areas 0–100 and
        ' 300–450 give "2@0|100@300|450".
        GetLockedAreasStream = collLockedAreas.Count
        For Each oLockedArea In collLockedAreas
            GetLockedAreasStream = GetLockedAreasStream & "@" & oLockedArea.lStart & "|" & CStr(oLockedArea.lEnd)
        Next
    End Function

    ''' <summary>
    ''' Method to see if a partbin can be merged with others or not based on the enumLogisticsPlanning
    ''' </summary>
    Public Function CanPartBinBeMerged(ByRef oMatRelation As Selveto.ALB.CD_MaterialRelation) As Selveto.ALB.CD_MaterialRelation
        Dim oMatRel As CD_MaterialRelation
        Dim eSideLeft As enumSide

        ' Nothing is returned under advanced planning, for a missing bin, or for the planning
        ' modes that do not merge.
        If Not IsSomething(oMatRelation) Or oFeature.IsAdvMatPlan Then Exit Function
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_NONE, enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS, enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                Exit Function
        End Select
        Dim eSide0 As enumSide = Me.eSide

        ' A partner must be another visible relation with the same unique part container ID and
        ' the same material planning; the first one found is returned.
        For Each oMatRel In collMatRelation
            If oMatRel.sOID = oMatRelation.sOID Then Continue For
            If oMatRel.GetUniquePartContainerID = oMatRelation.GetUniquePartContainerID AndAlso oMatRel.IsMaterialPlanningSame(oMatRelation) AndAlso oMatRel.bIsVisibleInContainerArea Then
                CanPartBinBeMerged = oMatRel : Exit Function
            End If
        Next

        ' In the per-station mode, the search continues in the container area on the other side of
        ' the station. Left maps to right and right maps to left.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            Dim oAreaStation As CD_Station = oStation : If Not IsSomething(oAreaStation) Then Exit Function
            If eSide0 = enumSide.S_LEFT Then
                eSideLeft = enumSide.S_RIGHT
            ElseIf eSide0 = enumSide.S_RIGHT Then
                eSideLeft = enumSide.S_LEFT
            End If

            With oAreaStation.oContainerArea(eSideLeft)
                For Each oMatRel In .collMatRelation
                    If oMatRel.sOID = oMatRelation.sOID Then Continue For
                    If oMatRel.GetUniquePartContainerID = oMatRelation.GetUniquePartContainerID AndAlso oMatRel.IsMaterialPlanningSame(oMatRelation) AndAlso oMatRel.bIsVisibleInContainerArea Then
                        CanPartBinBeMerged = oMatRel : Exit Function
                    End If
                Next
            End With
        End If
    End Function

	Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As Selveto.ALB.enumReturnValue Implements _CDDataObject.Modify
        ' ## ContainerArea ##

        Dim oLockedarea As CD_LockedArea
        Dim lStartX As Integer
        Dim lStartY As Integer
        Dim lEndX As Integer
        Dim lEndY As Integer

        _CDDataObject_Modify = enumReturnValue.RV_FALSE
		'-----------------------------------------
		Select Case oAction.eAction
            ' Locking is allowed only on an empty area. Old locked areas are removed first, then
            ' one locked area covering the full geometry is created, and the view is told to
            ' insert it.
            Case enumAction.A_LOCK

                '----- if container area is empty, set Lock, else show Error
                If IsEmpty() Then
                    While collLockedAreas.Count > 0
                        oLockedarea = collLockedAreas.Item(1)
                        RemoveLockedArea(oLockedarea)
                        ' Here the view is told about the deletion after the area has been
                        ' removed.
                        Call oCViewController.Submit(oLockedarea, enumHint.H_DELETE)
                    End While

                    If oFeature.IsNewLockedArea Then
                        oLockedarea = CreateLockedAreaNew(0, 0, pGeometry.Length, pGeometry.Width, TT("Locked"))
                    Else
                        oLockedarea = CreateLockedArea(0, pGeometry.Length)
                    End If
                    Call oCViewController.Submit(oLockedarea, enumHint.H_INSERT)
                    _CDDataObject_Modify = enumReturnValue.RV_TRUE
                Else
                    ' A non-empty area leaves the result at RV_FALSE.
                    gDebugStop("fall sollte nicht auftreten, popup menue falsch enabled")
                End If

            Case enumAction.A_UN_LOCK_ALL
                ' After unlocking, bin positions are recalculated before the view is refreshed, so
                ' the redraw shows the freed space.
                Call RemoveAllLockedAreas()
                Call CalcContainerPositions()
                Call oCViewController.Submit(Me, enumHint.H_UPDATE)
                _CDDataObject_Modify = enumReturnValue.RV_TRUE


            Case enumAction.A_SHOW_LOCKED_AREAS
                _CDDataObject_Modify = ShowLockedAreasDialog()

            Case enumAction.A_INFO
                _CDDataObject_Modify = ShowContainerAreaDialog()

            Case enumAction.A_ROTATEPARTBINS
                ' Rotation changes bin sizes, so positions are recalculated and the view is
                ' refreshed afterwards.
                Call RotatePartbinsinMaterialArea()
                Call CalcContainerPositions()
                Call oCViewController.Submit(Me, enumHint.H_UPDATE)
                _CDDataObject_Modify = enumReturnValue.RV_TRUE

            Case enumAction.A_REARRANGE_MATAREA
                _CDDataObject_Modify = lRearrangeMatArea()

            Case Else
                gDebugStop("")
        End Select
    End Function
	
	''' <summary>
	''' Releases the outside corner and the station reference; it always returns True.
	''' </summary>
	Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
		TearDown = True
		
		If IsSomething(m_oOutsidecorner) Then
			Call m_oOutsidecorner.TearDown()
			m_oOutsidecorner = Nothing
		End If
		
		m_oStation = Nothing
	End Function
	
	Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
		_CDDataObject_sOID = mvarsOID
	End Function
	
	Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
		' The display name is built from the owning station's name.
		_CDDataObject_sName = "container area of " & oStation.sName
	End Function
	
	Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
		_CDDataObject_sOIDReal = mvarsOIDReal
	End Function
	
	Private Function _CDDataObject_eClass() As Selveto.ALB.enumClassType Implements _CDDataObject.eClass
		_CDDataObject_eClass = enumClassType.CT_CONTAINER_AREA
	End Function
End Class
