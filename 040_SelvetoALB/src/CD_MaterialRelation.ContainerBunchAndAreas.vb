' Checks and repairs where a material relation's parts bins sit in the layout, and links the
' relation to its station, its container areas, its material-planning master and its locked area.
' CheckContainerBunch builds a bounding box and a common rotation from every graphic info in
' collGraphicRelationOIDs. From that it may swap orientation and recentre, then copies the box
' into pGeometry and reparents the relation. addToContainerAreas and addToContainerAreasNew depend
' on GetStation, which caches the station OID on first success. Shared flags keep each "do not
' show again" choice for all instances. InitMaterialPlanning resets planning state and assigns a
' fresh temporary OID, and DummyContainerDataHasChanged compares the relation with the backup
' copy.
Partial Friend Class CD_MaterialRelation
	Implements _CDDataObject

#Region "Declaration"
	''' <summary>
	''' Because the field is Shared, ticking the checkbox in the invalid-angle dialog suppresses
	''' that dialog for every material relation, not only this one.
	''' </summary>
	Private Shared bCCBDoNotShowInvalidAngleMsg As Boolean = False
#End Region

	''' <summary>
	''' Returns True early, with no checking, when either the logistics or the container
	''' data-changed flag is set. Otherwise it keeps the False assigned at the start and works
	''' through side effects on pGeometry, bRotated, dFixLength/dFixWidth, m_bFixPos and
	''' bContainerIsInOC.
	''' </summary>
	Public Function CheckContainerBunch(ByRef bRepairErrors As Boolean) As Boolean
		Dim bErrorFound As Boolean
		Dim bWasMoved As Object
		Dim dTotalLeft, dTotalTop, dTotalRight, dTotalBottom As Double
		Dim dRotX, dRotY, dRotZ As Double
		' Marks the first loop pass. That pass seeds all four box edges and the reference rotation
		' without comparing, because the totals start at zero and a min/max test against zero
		' would be wrong.
		Dim bBreak As Boolean = True
		Dim bIsInMoveContainer As Boolean = True
		Dim bRepaired As Boolean = False
		Dim oGrInfo As CD_GraphicInfo
		Dim dTotalLengthPix, dTotalWidthPix As Double
		Dim dTotalLengthHelp, dTotalWidthHelp As Double
		Dim dTemp As Double
		Dim dOldLeft, dOldTop As Double
		Dim oAction As New CD_Action

		CheckContainerBunch = False

		' These are the nominal unrotated length and width. The orientation branches below use
		' them to recentre the box after its axes swap.
		dTotalLengthPix = GetTotalLength()
		dTotalWidthPix = GetTotalWidth()

		If (m_bLogistikDataChangedInE5 Or m_bContainerDataChangedInE5) Then
			'Nur Graphics nicht checken!!
			Return True
		End If

		' The current bRotated is saved in bWasMoved and cleared, so the angle checks below treat
		' the bins as unrotated. The value is put back near the end if the checks changed it.
		If bFix Then
			bWasMoved = bRotated
			bRotated = False
		End If

		For Each oGrInfo In Me.collGraphicRelationOIDs
			' Left and Top take the smallest X and Y. Right and Bottom take the largest X plus one
			' container length and Y plus one container width. For example, bins at X=0 and X=300
			' with container length 200 give Left 0 and Right 500, so the box length is 500.
			If oGrInfo.pGeometry.X < dTotalLeft Or bBreak Then
				dTotalLeft = oGrInfo.pGeometry.X
			End If

			If oGrInfo.pGeometry.Y < dTotalTop Or bBreak Then
				dTotalTop = oGrInfo.pGeometry.Y
			End If

			If oGrInfo.pGeometry.X + oGrInfo.oMatRelation.GetOneContainerLength > dTotalRight Or bBreak Then
				dTotalRight = oGrInfo.pGeometry.X + oGrInfo.oMatRelation.GetOneContainerLength
			End If

			If oGrInfo.pGeometry.Y + oGrInfo.oMatRelation.GetOneContainerWidth > dTotalBottom Or bBreak Then
				dTotalBottom = oGrInfo.pGeometry.Y + oGrInfo.oMatRelation.GetOneContainerWidth
			End If

			If bBreak Then
				dRotX = oGrInfo.pGeometry.dRotationX
				dRotY = oGrInfo.pGeometry.dRotationY
				dRotZ = oGrInfo.pGeometry.dRotationZ

				bBreak = False
			Else
				' Each later graphic info whose X, Y or Z rotation differs from the first one's is
				' forced back to the first one's angles, and the difference is recorded for the
				' warning below.
				If oGrInfo.pGeometry.dRotationX <> dRotX Or oGrInfo.pGeometry.dRotationY <> dRotY Or _
					 oGrInfo.pGeometry.dRotationZ <> dRotZ Then
					bErrorFound = True
					oGrInfo.pGeometry.dRotationX = dRotX
					oGrInfo.pGeometry.dRotationY = dRotY
					oGrInfo.pGeometry.dRotationZ = dRotZ
				End If
			End If

		Next

		dTotalLengthHelp = dTotalRight - dTotalLeft
		dTotalWidthHelp = dTotalBottom - dTotalTop

		' The warning appears only when the layout is not fixed and the user has not ticked "do
		' not show" before. The rotations were already reset in the loop either way.
		If Not oCDAta.bFixLayout Then
			If bErrorFound And bCCBDoNotShowDiffAnglesMsg = False Then
				dlgMsgBox.ShowDialog_Renamed(gFPrint(TT("The rotation angle of the parts bins for part '%1' of process '%2' are different!"), m_oMaterial.sName, oContainerBunch.oProcess.sName) & vbNewLine & _
					TT("The rotation angles will be set back!"), TT("Different rotation angles"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")

				' eMsgBoxResult is a set of flags, so the And with MBR_CHECKBOX1 tests whether the
				' checkbox was ticked, whichever button closed the dialog.
				If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
					bCCBDoNotShowDiffAnglesMsg = True
				End If
			End If
		End If

		' The angle is rounded to 5 decimals and its sign is dropped, so a Z rotation of about
		' ±π/2 counts as 90°. Only a change of state does anything here: the bins are rotated in
		' the layout but are not yet flagged as rotated.
		If Math.Round(Math.Abs(dRotZ), 5) = Math.Round(Math.PI / 2, 5) Then
			If Not bRotated Then
				If Not bCCBDoNotShowRotatedMsg Then
					dlgMsgBox.ShowDialog_Renamed(gFPrint(TT("The parts bin for part '%1' of process '%2' was rotated 90° in the layout."), m_oMaterial.sName, oContainerBunch.oProcess.sName) & vbNewLine & _
						TT("The rotation angle will be adopted in the balancing."), TT("Parts bin rotated"), enumMsgBoxIcon.MBI_INFORMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")

					If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
						bCCBDoNotShowRotatedMsg = True
					End If
				End If

				' On the fixed-area tab, the orientation change is stored by swapping the fixed
				' length and width instead of setting bRotated.
				If m_eMatPlanSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
					dTemp = dFixLength
					dFixLength = dFixWidth
					dFixWidth = dTemp
				Else
					bRotated = True
				End If
				' Shifts the position by half the gap between the measured box and the swapped
				' nominal size, keeping the bins centred. For example, a box length of 400 with a
				' nominal width of 300 moves X by +50. The same shift goes to dTotalLeft and
				' dTotalTop so the move check below sees it.
				pGeometry.X = pGeometry.X + (dTotalLengthHelp - dTotalWidthPix) / 2
				pGeometry.Y = pGeometry.Y + (dTotalWidthHelp - dTotalLengthPix) / 2
				dTotalLeft = dTotalLeft + (dTotalLengthHelp - dTotalWidthPix) / 2
				dTotalTop = dTotalTop + (dTotalWidthHelp - dTotalLengthPix) / 2
				bRepaired = True
			End If
		ElseIf (Math.Round(Math.Abs(dRotZ), 5) = 0 Or Math.Round(Math.Abs(dRotZ), 5) = Math.Round(Math.PI, 5)) Then
			If bRotated Then
				If Not bCCBDoNotShowRotatedMsg Then
					dlgMsgBox.ShowDialog_Renamed(gFPrint(TT("The parts bin for part '%1' of process '%2' was rotated 90° in the layout."), m_oMaterial.sName, oContainerBunch.oProcess.sName) & vbNewLine & _
						TT("The rotation angle will be adopted in the balancing."), TT("Parts bin rotated"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")

					If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
						bCCBDoNotShowRotatedMsg = True
					End If
				End If

				If m_eMatPlanSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
					dTemp = dFixLength
					dFixLength = dFixWidth
					dFixWidth = dTemp
				Else
					bRotated = False
				End If
				pGeometry.X = pGeometry.X + (dTotalLengthHelp - dTotalWidthPix) / 2
				pGeometry.Y = pGeometry.Y + (dTotalWidthHelp - dTotalLengthPix) / 2

				dTotalLeft = dTotalLeft + (dTotalLengthHelp - dTotalWidthPix) / 2
				dTotalTop = dTotalTop + (dTotalWidthHelp - dTotalLengthPix) / 2
			End If
		Else
			' Any other angle only shows the message. This branch changes no geometry or flags.
			If Not oCDAta.bFixLayout And Not bCCBDoNotShowInvalidAngleMsg Then
				dlgMsgBox.ShowDialog_Renamed(gFPrint(TT("The parts bin for part '%1', process '%2' was rotated in the layout."), m_oMaterial.sName, oContainerBunch.oProcess.sName) & vbNewLine & _
					TT("Because the rotation angle is not 90° the rotation will be set back."), TT("Invalid rotation angle"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Do not show this message anymore"), "OK", "", "", "", "")

				If (dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1) Then
					bCCBDoNotShowInvalidAngleMsg = True
				End If
			End If
		End If

		If m_bIsInShelf Then
			' For bins in a shelf, Top is lowered by twice the level overhang and raised by the
			' shelf's largest overhang. For example, a level overhang of 20 and a maximum of 30
			' give a net change of −10.
			dTotalTop = dTotalTop - oShelfLevel.dOverhang - oShelfLevel.dOverhang + oShelf.GetMaxOverhang
		End If

		' The 0.0001 tolerance stops rounding noise from counting as a move. On a real move, the
		' relation is recorded as moved in the layout and takes the bounding box as its geometry.
		If Math.Abs(dTotalTop - pGeometry.Y) > 0.0001 Or _
			Math.Abs(dTotalLeft - pGeometry.X) > 0.0001 Then
			oCDataMan.oCE5_Client.collMovedMatRelsInLayout.AddReference(Me, False, False)

			dOldLeft = pGeometry.X
			dOldTop = pGeometry.Y

			pGeometry.X = dTotalLeft
			pGeometry.Y = dTotalTop
			pGeometry.Length = dTotalLengthHelp
			pGeometry.Width = dTotalWidthHelp

			If Not bIsInShelf Then
				' Outside a shelf, the relation must be reparented into a container area. If that
				' fails, X and Y go back to their old values, but the new Length and Width stay.
				bIsInMoveContainer = oCDAta.ReparentMovedContainerInContainerArea(Me)
			End If

			If Not bIsInMoveContainer Then
				pGeometry.X = dOldLeft
				pGeometry.Y = dOldTop
			End If

			m_bFixPos = True
		End If

		' Restores the bRotated value saved at the start when bFix is set, so the angle checks
		' leave no change to it.
		If bFix And (bRotated <> bWasMoved) Then
			' Das bringt er aus dem Repair sonst durcheinander
			bRotated = bWasMoved
		End If

		If oFeature.IsAdvMatPlan Then
			' Die Rotationsort z.B. wird in der E5-Schnittstelle ja gelesen!
			' Deshalb hier immer noch vergleichen, ob es mit diesem GrInfo überhaupt stimmen kann.
			If bIsInMoveContainer Then
				' The collision test runs only with advanced material planning and only when the
				' relation is placed in a container area. It can set bContainerIsInOC to True but
				' never clears it.
				If oCDAta.CollideWithOtherContainers(Me, oContainerArea) Then
					bContainerIsInOC = True
				End If
			End If
		End If

	End Function

	''' <summary>
	''' On the first successful call, the station is found through bunch, process, workplace and
	''' station, and its OID is cached. After that the cached OID is looked up in oCDAta and the
	''' result is True even if the lookup finds nothing. A broken chain gives False and Nothing.
	''' </summary>
	Public Function GetStation(ByRef oStation As CD_Station) As Boolean
		GetStation = False
		oStation = Nothing
		If m_sStationOID = "" Then
			If IsSomething(mvaroContainerBunch) Then
				If IsSomething(mvaroContainerBunch.oProcess) Then
					If IsSomething(mvaroContainerBunch.oProcess.oWorkplace) Then
						oStation = mvaroContainerBunch.oProcess.oWorkplace.oStation
						GetStation = True
						m_sStationOID = oStation.sOID

					End If
				End If
			End If
		Else
			oStation = CType(oCDAta.GetObjFromOID(m_sStationOID), CD_Station)
			GetStation = True
		End If

	End Function

	Public Function addToContainerAreas() As Boolean
		Dim oStation As CD_Station = Nothing

		' Invisible relations are left out, but the result is True in every case.
		If bIsVisibleInContainerArea() Then
			Call GetStation(oStation)

			If IsSomething(oStation) Then
				Select Case m_eSide
					Case enumSide.S_LEFT
						' The IsItem check on the relation OID keeps the same relation from being
						' added to a side's collection twice.
						If Not oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.IsItem(mvarsOID) Then
							oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.AddReference(Me, False, False)
						End If
					Case enumSide.S_RIGHT
						If Not oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.IsItem(mvarsOID) Then
							oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.AddReference(Me, False, False)
						End If
					Case Else
						gDebugStop("This Case must not happen!!!")
				End Select
			End If
		End If

		addToContainerAreas = True
	End Function

	Public Function addToContainerAreasNew() As Boolean
		Dim oStation As CD_Station = Nothing

		If bIsVisibleInContainerArea() Then
			Call GetStation(oStation)

			If IsSomething(oStation) Then
				Select Case m_eSide
					Case enumSide.S_LEFT
						' The target collection depends on which parent is set. An outside corner
						' alone sends the relation to the corner's collection, and a container
						' area alone sends it to the area's collection. If both or neither are
						' set, nothing is added.
						If IsSomething(oOutsideCorner) And IsSomething(oContainerArea) = False Then
							If Not oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.IsItem(mvarsOID) Then
								oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.AddReference(Me, False, False)
							End If
						ElseIf IsSomething(oContainerArea) And IsSomething(oOutsideCorner) = False Then
							If Not oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.IsItem(mvarsOID) Then
								oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.AddReference(Me, False, False)
							End If
						End If
					Case enumSide.S_RIGHT
						If IsSomething(oOutsideCorner) And IsSomething(oContainerArea) = False Then
							If Not oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.IsItem(mvarsOID) Then
								oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.AddReference(Me, False, False)
							End If
						ElseIf IsSomething(oContainerArea) And IsSomething(oOutsideCorner) = False Then
							If Not oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.IsItem(mvarsOID) Then
								oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.AddReference(Me, False, False)
							End If
						End If
					Case Else
						gDebugStop("This Case must not happen!!!")
				End Select
			End If
		End If

		addToContainerAreasNew = True
	End Function

	Public Function bCheckShelf(ByVal oNewShelf As CD_Shelf, ByRef strMessage As String, Optional ByRef bCalcOnly As Boolean = False, Optional ByRef bCheckOnLoad As Boolean = True) As Boolean
		'Returns True if bOK
		strMessage = ""

		' Uses the default bCheckOnLoad=True, so without the new logistics data the fit check is
		' skipped and the result is True.
		If bCheckOnLoad And Not m_bUseNewLogisticsData Then
			Return True
		End If

		' The message wording depends on whether the relation has a container: it reports the part
		' without one and the parts bin with one. A non-empty message means failure.
		If Not oNewShelf.bDoesFit(Me) Then
			If Not HasContainer() Then
				strMessage += gFPrint(TT("The part '%1' does not fit into the shelf '%2' anymore."), GetID(), oNewShelf.sName) & vbNewLine
			Else
				strMessage += gFPrint(TT("Parts bin '%1' does not fit into shelf '%2' anymore."), GetID(), oNewShelf.sName) & vbNewLine
			End If
		End If

		If Not strMessage = "" Then
			Return False
		End If

		Return True

	End Function

	Public Function GetMasterProcessForMaterialPlanning() As CD_Process
		Dim oProcess As CD_Process
		Dim oProdVariant As CD_ProductVariant

		GetMasterProcessForMaterialPlanning = Nothing
		If IsSomething(Me.oContainerBunch) Then
			' If this relation's own process is flagged as master, it is returned. Otherwise the
			' other product variants are searched for a process with the same sOIDReal that
			' carries the master flag. Nothing comes back if there is none.
			If Me.oContainerBunch.oProcess.bIsMasterProcessForMaterialPlanning Then
				Return Me.oContainerBunch.oProcess
			End If

			For Each oProdVariant In oCDAta.colProductVariant
				If oProdVariant.sOID <> Me.oContainerBunch.oProcess.oProductVariant.sOID Then
					For Each oProcess In oProdVariant.collProcessGraph
						If oProcess.sOIDReal = Me.oContainerBunch.oProcess.sOIDReal And oProcess.bIsMasterProcessForMaterialPlanning Then
							Return oProcess
						End If
					Next
				End If
			Next
		End If

	End Function

	Public Function GetMaterialForMaterialPlanning(Optional ByRef bUseMasterOID As Boolean = True) As CD_MaterialRelation
		Dim oMasterProcess As CD_Process
		Dim oMatRelation As CD_MaterialRelation

		GetMaterialForMaterialPlanning = Nothing

		' The master returns itself. With bUseMasterOID, the stored master OID is used, falling
		' back to Me if it is empty or cannot be resolved. Without bUseMasterOID, the relation
		' with the same real material OID and colour code is taken from the master process's
		' bunch.
		If bIsMasterForMaterialPlanning Then
			Return Me
		ElseIf bUseMasterOID Then
			If Not String.IsNullOrEmpty(m_sMasterMatRelationOID) Then
				GetMaterialForMaterialPlanning = CType(oCDAta.GetObjFromOID(m_sMasterMatRelationOID), CD_MaterialRelation)
			End If

			If GetMaterialForMaterialPlanning Is Nothing Then
				Return Me
			End If
		Else
			oMasterProcess = GetMasterProcessForMaterialPlanning()
			If oMasterProcess Is Nothing Then
				Return Nothing
			End If
			For Each oMatRelation In oMasterProcess.oContainerBunch.collMaterialRelation
				If oMatRelation.oMaterial.sOIDReal = Me.m_oMaterial.sOIDReal And oMatRelation.sColourCode = Me.m_sColourCode Then
					Return oMatRelation
				End If
			Next
		End If

	End Function

	Public Function bIsVisibleInContainerArea() As Boolean
		If bIsShelf Then
			Return True
		ElseIf m_bUsePartForInstanceModel Then
			' A shelf is always visible. An instance-model part is visible only if its container
			' is visible and it is either the master itself or does not use a master at all.
			Return m_bContainerIsVisible And (bIsMasterForMaterialPlanning Or Not bUseMasterForMaterialPlanning)
		End If

		Return False
	End Function

	''' <summary>
	''' Reuses any existing locked area object and sets its start and end. It marks the relation as
	''' locked and position-fixed and sets X to the start, leaving Y as it is.
	''' </summary>
	Public Function CreateLockedArea(ByRef lStart As Integer, ByRef lEnd As Integer) As Boolean

		If m_oLockedArea Is Nothing Then
			m_oLockedArea = New CD_LockedArea()
		End If
		m_oLockedArea.lStart = lStart
		m_oLockedArea.lEnd = lEnd

		m_bIsLockedArea = True
		m_bFixPos = True

		m_pGeometry.X = lStart

		Me.oLockedArea.oFatherMatRel = Me
		m_oLockedArea.sOID = mvarsOID

		If oFeature.IsNewLockedArea Then
			' assign here defaults for length and temporarily width
			m_oLockedArea.lStartX = lStart
			m_oLockedArea.lStartY = 0
			m_oLockedArea.lLength = lEnd - lStart
			m_oLockedArea.lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
			m_oLockedArea.sName = TT("Locked")
		End If
	End Function

	''' <summary>
	''' Sets the full rectangle and mirrors it into m_pGeometry, so the layout geometry and the
	''' locked area agree.
	''' </summary>
	Public Function CreateLockedAreaNew(ByRef lStartX As Integer, ByRef lStartY As Integer, ByRef lLength As Integer, ByRef lWidth As Integer, ByVal sName As String) As Boolean
		If m_oLockedArea Is Nothing Then
			m_oLockedArea = New CD_LockedArea()
		End If

		m_oLockedArea.lStartX = lStartX
		m_oLockedArea.lStartY = lStartY
		m_oLockedArea.lLength = lLength
		m_oLockedArea.lWidth = lWidth
		m_oLockedArea.sName = sName

		m_bIsLockedArea = True
		m_bFixPos = True

		m_pGeometry.X = lStartX
		m_pGeometry.Y = lStartY
		m_pGeometry.Width = lWidth
		m_pGeometry.Length = lLength

		Me.oLockedArea.oFatherMatRel = Me
		m_oLockedArea.sOID = mvarsOID

	End Function

	Public Sub InitMaterialPlanning(ByRef bMaterialCollectionHasChanged As Boolean)
		bMaterialCollectionHasChanged = False
		If HasContainer() Then
			' With logistics data, the logistics tab is switched on, and the caller is told the
			' material collection changed only if it was not already selected.
			If bHasLogisticData() Then
				If eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then
					ActivateLogistics(1)
					bMaterialCollectionHasChanged = True
				End If
			Else
				eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
				' Without logistics data, the fixed area comes from the container size, with
				' length and width swapped when the global rotate-containers setting is on.
				If oGlobalSettings.bRotateContainers Then
					dFixLength = oMaterial.oContainer.pGeometry.Width
					dFixWidth = oMaterial.oContainer.pGeometry.Length
				Else
					dFixLength = oMaterial.oContainer.pGeometry.Length
					dFixWidth = oMaterial.oContainer.pGeometry.Width
				End If
			End If
		Else
			eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
			' don't use copied container size as default on paste new material
			dFixLength = 0
			dFixWidth = 0
		End If
		bFixPos = False
		bFixSide = False
		bIsInShelf = False
		' after paste this value isn't initialized!
		lStationSequenceNumber = -1
		' The OID must be set first, because the real OID is copied from the new temporary sOID.
		' This way the relation counts as a new object.
		SetOID(oCDataMan.GetTempOID)
		SetOIDReal(sOID)
	End Sub

	Public Function GetNumberOfPartsForInstanceModel() As Integer
		If IsSomething(oContainerBunch) And IsSomething(m_oMaterial) Then
			' Returns −1 when the relation has no bunch or no material.
			Return oContainerBunch.oProcess.GetNumberOfPartsPerProcessForPartNumber(m_oMaterial.sNumber)
		End If
		Return -1
	End Function

	Public Function DummyContainerDataHasChanged() As Boolean
		Dim oOldMatRel As CD_MaterialRelation
		Dim oData As CD_Data

		DummyContainerDataHasChanged = False

		oData = oCDataMan.GetDataBackup
		' With no backup, or with no entry for this OID in the backup, the relation counts as
		' changed.
		If IsNothing(oData) Then
			Return True
		End If

		If oData.colMaterialRelations.IsItem(mvarsOID) Then
			oOldMatRel = oData.colMaterialRelations.Item(mvarsOID)

			With oOldMatRel
				' Otherwise the result is True if the material number differs, if total length or
				' width differs by more than 0.00001, or if the part or process name or id
				' differs.
				If .oMaterial.sNumber <> Me.oMaterial.sNumber Or
				Math.Abs(.GetTotalLength() - Me.GetTotalLength) > 0.00001 Or
				Math.Abs(.GetTotalWidth - Me.GetTotalWidth) > 0.00001 Then
					DummyContainerDataHasChanged = True
				End If

				If True Then
					If .PartName <> Me.PartName Or
						.PartId <> Me.PartId Or
						.ProcName <> Me.ProcName Or
						.ProcId <> Me.ProcId Then
						DummyContainerDataHasChanged = True
					End If
				End If
			End With
		Else
			Return True
		End If

	End Function
End Class
