' Reorders, rotates and removes the material relations (part bins, containers and shelves) held by
' a container area, and keeps their X positions along the station consistent.
' GetSortedFloatingContainerCollection lays out floating relations end to end from the area's
' start position. RotatePartbinsinMaterialArea swaps length and width of the pointed area's bins,
' then has positions recomputed. UpdateBlockLength pushes relations that run past the usable
' station length into a following container area, inserting a station when none follows.
' RemoveContainers and RemoveContainer detach relations from the area's collection; the latter
' also unlinks shelf membership and side, and CheckError reports an overflowing layout.
Option Strict Off
Option Explicit On

Partial Friend Class CD_ContainerArea
	Implements _CDDataObject
	
	
	''' <summary>
	''' Builds a layout of floating relations and returns it; the Sort collection is only a working
	''' list. Positions are written only when bCalPosition is True, but the running offset iX always
	''' advances from each relation's current X plus GetTotalLength, so with bCalPosition False
	''' existing positions stay untouched. Example with start 0 and lengths 100 and 50: X becomes 0
	''' and 100 and iX ends at 150.
	''' </summary>
	Public Function GetSortedFloatingContainerCollection(Optional ByRef bCalPosition As Boolean = True) As CD_MaterialRelationColl
		
		Dim oMatRel As CD_MaterialRelation
		Dim Sort As New CD_MaterialRelationColl
		' Distinct processes, keyed by OID, that own at least one floating, visible relation on
		' this area's side.
		Dim collProcesses As New CD_ProcessColl
		
		' Becomes the returned collection; it is seeded with relations held in the next area so
		' they keep their X and come first in the result.
		Dim oTempMatRelationColl As New CD_MaterialRelationColl
		Dim oProcess As CD_Process
		Dim oProcessWorkplace As CDR_ProcessWorkplace
		Dim oRelPWList As CD_RelPWList
		Dim oWorkplace As CD_Workplace
		Dim iX As Integer
		'---get all floating containers of Containerarea
		For Each oWorkplace In oStation.collWorkPlace
			For Each oRelPWList In oWorkplace.colRelRWList
				
				For Each oProcessWorkplace In oRelPWList.colProcessWorkplace
					If oProcessWorkplace.oProcess.HasMaterial() = True Then
						For Each oMatRel In oProcessWorkplace.oProcess.oContainerBunch.collMaterialRelation
							If oMatRel.bFixPos = False And oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea = True Then
								' The OID check stops a process with several matching relations
								' from being added more than once.
								If collProcesses.IsItem(oProcessWorkplace.oProcess.sOID) = False Then
									collProcesses.AddReference(oProcessWorkplace.oProcess, -1, True)
								End If
							End If
						Next oMatRel
					End If
				Next oProcessWorkplace
			Next oRelPWList
		Next oWorkplace
		
		
		'---add all floating contianers of following station
		If IsSomething(GetNextContainerArea) Then
			For Each oMatRel In GetNextContainerArea.collMatRelation
				If oMatRel.bFixPos = False And oMatRel.bIsVisibleInContainerArea = True Then
					If IsSomething(oMatRel.oContainerBunch) Then
						If IsSomething(oMatRel.oContainerBunch.oProcess.oWorkplace) Then
							' Only relations whose owning station comes earlier in the sequence
							' than the station of the area holding them are taken, i.e. bins that
							' overflowed forward from preceding stations.
							If oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.GetSequenceNumber() < oMatRel.oContainerArea.oStation.GetSequenceNumber() Then
								If Not oTempMatRelationColl.IsItem(oMatRel.sOID()) Then
									oTempMatRelationColl.AddReference(oMatRel, False, False)
								End If
							End If
						End If
					End If
				End If
			Next 
		End If
		
		'----create and calculate sorted containers of CS
		iX = GetStartPosition
		' First pass lays out this station's own floating relations process by process; relations
		' already seeded from the next area keep their X.
		For	Each oProcess In collProcesses
			For	Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
				If oMatRel.bFixPos = False And oMatRel.eSide = eSide And oMatRel.bIsVisibleInContainerArea = True And oMatRel.bIsInShelf = False Then
					If bCalPosition And oTempMatRelationColl.IsItem(oMatRel.sOID) = False Then oMatRel.pGeometry.X = iX
					Sort.AddReference(oMatRel, False, False)
					iX = oMatRel.pGeometry.X + oMatRel.GetTotalLength()
				End If
			Next 
		Next 
		
		'---------add not calculated floating containers----------------------------------
		iX = GetStartPosition
		For	Each oMatRel In collMatRelation
			If oMatRel.bFixPos = False And oMatRel.bIsInShelf = False And oMatRel.bIsVisibleInContainerArea = True And Sort.IsItem(oMatRel.sOID) = False Then
				If bCalPosition Then oMatRel.pGeometry.X = iX
				oTempMatRelationColl.AddReference(oMatRel, False, False)
				iX = oMatRel.pGeometry.X + oMatRel.GetTotalLength()
			End If
		Next 
		
		'---------add Shelves-----------------------------------------------------------
		For	Each oMatRel In Sort
			If oMatRel.bIsShelf = True Then
				If bCalPosition Then oMatRel.pGeometry.X = iX
				oTempMatRelationColl.AddReference(oMatRel, False, False)
				iX = oMatRel.pGeometry.X + oMatRel.GetTotalLength()
			End If
		Next 
		
		'---------- add fColl to Sort------------------------------------------------------
		For	Each oMatRel In Sort
			If oMatRel.bIsContainer = True Then
				' Skips relations already placed, such as those seeded from the next area.
				If oTempMatRelationColl.IsItem(oMatRel.sOID) = False Then
					If bCalPosition Then oMatRel.pGeometry.X = iX
					oTempMatRelationColl.AddReference(oMatRel, False, False)
					iX = oMatRel.pGeometry.X + oMatRel.GetTotalLength()
				End If
			End If
		Next 
		
		'----
		
		GetSortedFloatingContainerCollection = oTempMatRelationColl
		
	End Function
	
	' RemoveContainers
	'   PURPOSE:        remove all floating containers which are on the other side
	'                   premove the relations , not the containers
	'   ARGUMENTS:      .) ByRef eContainerPosition as enumContainerPosition --> Position from which no containers may be deleted
	'   RETURNS:        nothing
	'
	Public Function RemoveContainers(ByRef eContainerPosition As enumContainerPosition, Optional ByRef bChangingBodyDirection As Boolean = False) As CD_MaterialRelationColl
		Dim oMatRel As CD_MaterialRelation
		Dim oDeleteColl As New CD_MaterialRelationColl
		Dim i As Integer
		
		' Walks the collection from the last index to the first so removing an item does not shift
		' the indices still to be visited; locked-area relations are never removed.
		For i = collMatRelation.Count To 1 Step -1
			oMatRel = collMatRelation.Item(i)
			If oMatRel.bIsLockedArea = False Then
				' CP_FIXED removes fixed relations outside shelves, CP_FLOATING removes floating
				' ones outside shelves but keeps shelves while bChangingBodyDirection is True, and
				' CP_ALL removes every unlocked relation, including those in shelves.
				Select Case eContainerPosition
					Case enumContainerPosition.CP_FIXED
						If oMatRel.bFixPos = True And oMatRel.bIsInShelf = False Then
							collMatRelation.Remove(oMatRel.sOID)
							oDeleteColl.AddReference(oMatRel, False, False)
						End If
					Case enumContainerPosition.CP_FLOATING
						If Not (bChangingBodyDirection = True And oMatRel.bIsShelf = True) Then
							If oMatRel.bFixPos = False And oMatRel.bIsInShelf = False Then
								collMatRelation.Remove(oMatRel.sOID)
								oDeleteColl.AddReference(oMatRel, False, False)
							End If
						End If
					Case enumContainerPosition.CP_ALL
						collMatRelation.Remove(oMatRel.sOID)
						oDeleteColl.AddReference(oMatRel, False, False)
				End Select
			End If
			
		Next 
		
		' Removed relations keep their side, station and area fields, unlike in RemoveContainer,
		' and are returned in reverse collection order.
		RemoveContainers = oDeleteColl
		
	End Function
	
	'   PURPOSE:        Select all partbins in the material area and rotate them
	'
	'
	Public Function RotatePartbinsinMaterialArea() As Object
		
		Dim oMatRel As CD_MaterialRelation
		Dim oContainerArea As CD_ContainerArea
		Dim dSummX As Double
		Dim lTempLengthDiff As Boolean
		Dim bFirstContainerRearrange As Boolean
		Dim iOldEndPos As Integer
		Dim dTempStoreV As Double
		Dim oPointedNode As Lassalle.Flow.Node
		
		Dim dTempX As Double
		
		
		
		
		bFirstContainerRearrange = True
		iOldEndPos = GetStartPosition
		
		' Works on the container area whose OID is stored in the Tag of the node pointed to in the
		' balancing view; nothing happens when no node is pointed to. Side and start position used
		' below still come from this instance.
		If IsSomething(oCV_Balancing.oPointedNode) Then
			oContainerArea = oCViewController.GetObjectFromOID(CType(oCV_Balancing.oPointedNode.Tag, String))
			
			'----
			For	Each oMatRel In oContainerArea.collMatRelation
				If IsSomething(oMatRel.oMaterial) Then
					If IsSomething(oMatRel.oMaterial.oContainer) Then
						If oMatRel.bIsVisibleInContainerArea = True Then
							' Rotation is idempotent: a fixed-area relation swaps its own length
							' and width only when its bRotated flag changes, while other tabs copy
							' the dimensions from the container geometry, swapped when rotating.
							' Example: a 600 by 400 container gives dFixLength 400 and dFixWidth
							' 600 when rotated, and 600 and 400 when not.
							If oRotatePBinMA = True Then
								If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									If oMatRel.bRotated = False Then
										dTempX = oMatRel.dFixLength
										
										oMatRel.dFixLength = oMatRel.dFixWidth
										oMatRel.dFixWidth = dTempX
									End If
								Else
									oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
									oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
								End If
								oMatRel.bRotated = True
							Else
								If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
									If oMatRel.bRotated = True Then
										dTempStoreV = oMatRel.dFixLength
										
										oMatRel.dFixLength = oMatRel.dFixWidth
										oMatRel.dFixWidth = dTempStoreV
									End If
								Else
									oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
									oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
								End If
								oMatRel.bRotated = False
							End If
							dSummX = dSummX + oMatRel.GetTotalLength()
							
							' dSummX starts at zero and only grows, so once the total exceeds the
							' area length minus its lock length every later relation is reported
							' too. Example: length 3000 and lock 500 give a limit of 2500; bins of
							' 1200, 1000 and 400 trigger the report from the third one on.
							If dSummX > (oContainerArea.pGeometry.Length - oContainerArea.GetOverallLockLength()) Then 'übergreifende Partbins dürfen nicht entfernt werden
								Call ReportPBsExceedingLengthAfterRotate(oMatRel, bFirstContainerRearrange, lTempLengthDiff)
							End If
							
							
							' Fixed relations are all put back at this instance's start position
							' and onto the default Y for the side before
							' CalcFixContainerPositions(-1) runs.
							If oMatRel.bFixPos = True Then
								oMatRel.ResetYCoordinate(eSide)
								oMatRel.pGeometry.X = iOldEndPos
							End If
							oMatRel.RecalcMaterialAreaSize()
						End If
					End If
				End If
			Next 
			'-----------call calculate container position with startposition = -1

			oContainerArea.CalcFixContainerPositions(-1)
			
			' With advanced material planning the outside corner's relations get the same
			' rotation, without the length check, and the area's bin order is rearranged
			' afterwards.
			If oFeature.IsAdvMatPlan = True Then
				For	Each oMatRel In oContainerArea.oOutsideCorner.collMatRelation
					If IsSomething(oMatRel.oMaterial) Then
						If IsSomething(oMatRel.oMaterial.oContainer) Then
							If oMatRel.bIsVisibleInContainerArea = True Then
								If oRotatePBinMA = True Then
									If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
										If oMatRel.bRotated = False Then
											dTempX = oMatRel.dFixLength
											
											oMatRel.dFixLength = oMatRel.dFixWidth
											oMatRel.dFixWidth = dTempX
										End If
									Else
										oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
										oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
									End If
									oMatRel.bRotated = True
								Else
									If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
										If oMatRel.bRotated = True Then
											dTempStoreV = oMatRel.dFixLength
											
											oMatRel.dFixLength = oMatRel.dFixWidth
											oMatRel.dFixWidth = dTempStoreV
										End If
									Else
										oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
										oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
									End If
									oMatRel.bRotated = False
								End If
								oMatRel.RecalcMaterialAreaSize()
							End If
						End If
					End If
				Next 
				'-----------call order of PBs
				oCDAta.lRearrangeMatArea(oContainerArea, False)
			End If
		End If
		
	End Function
	
	
	'   PURPOSE:        removes the material relation between container area and
	'                   stationside
	
	Public Sub RemoveContainer(ByRef sMatOID As String, Optional ByRef bDoNotDeleteSideFromContainer As Boolean = False, Optional ByRef bDoNotConsiderForShelves As Boolean = False)
		
		Dim oMatRel As CD_MaterialRelation
		Dim oShelf As CD_Shelf
		
		' Unknown OIDs are ignored silently. The relation is removed from this area first, then
		' unlinked from its shelf level unless bDoNotConsiderForShelves is set.
		If m_collMatRelation.IsItem(sMatOID) = True Then
			oMatRel = m_collMatRelation.Item(sMatOID)
		Else
			Exit Sub
		End If
		
		m_collMatRelation.Remove(sMatOID)
		
		
		If IsSomething(oMatRel) = True Then
			
			If oMatRel.bIsInShelf = True And bDoNotConsiderForShelves = False Then
				oShelf = oMatRel.oShelf
				If IsSomething(oShelf) = True Then
					oMatRel.oShelf.collMatRelation(oMatRel.lShelfLevel).Remove(oMatRel.sOID)
					oMatRel.bIsInShelf = False
					
					' With automatic shelf handling and the shelf still holding relations, the
					' shelf's holding relation is removed from its own area through this same
					' method with the same flags, a delete hint is sent to the view and the shelf
					' leaves the global shelf list.
					If oShelf.IsEmpty = False And oGlobalSettings.bAutomaticShelfHandling = True Then
						If IsSomething(oShelf.oFatherMatRel) = True Then
							If IsSomething(oShelf.oFatherMatRel.oContainerArea) = True Then
								oShelf.oFatherMatRel.oContainerArea.RemoveContainer(oShelf.oFatherMatRel.sOID, bDoNotDeleteSideFromContainer, bDoNotConsiderForShelves)
								oCViewController.Submit(oShelf.oFatherMatRel, enumHint.H_DELETE)
								oCDAta.collShelves.Remove(oShelf.sOID)
							End If
						End If
					End If
					
				End If
			End If
			' The station link is always cleared; side and X are reset to S_NOTHING and 0 only
			' when the caller does not ask to keep the side.
			oMatRel.sStationOID = ""
			If bDoNotDeleteSideFromContainer = False Then
				oMatRel.eSide = enumSide.S_NOTHING
				oMatRel.pGeometry.X = 0
			End If
			
			oMatRel.oContainerArea = Nothing
		End If
		
	End Sub
	
	'!---------------------------------------------------------------------------------
	'! Function Name  : CheckError()
	'!---------------------------------------------------------------------------------
	'! Description    : If user try to delete/ add/ move partbin, we must check, if
	'!                    1. container area is full and
	'!                    2. next container is mixed in the shelf
	'! Parameters     :
	'! Returns        : boolean
	'! Date       : 01.08.2006
	'!---------------------------------------------------------------------------------
	
	Public Function CheckError() As Boolean
		
		' Returns True when the last floating relation ends beyond the station length, e.g. an end
		' of 2100 on a 2000 long station, or when the first relation of the next area is a
		' floating container belonging to this station; otherwise the default False is returned.
		Dim oNextContainerArea As CD_ContainerArea
		Dim oMatRel As CD_MaterialRelation
		
		'-----Start first Checking: If current containe reach end of Station, then error--------------------
		If GetLastFloatingEndPosition() > m_oStation.pGeometry.Length Then
			
			CheckError = True
			Exit Function
		End If
		
		'-----------------Start second Checking: If there is partbin in shelfmixed, then can not add more partbin ---------------------
		oNextContainerArea = GetNextContainerArea()
		If IsSomething(oNextContainerArea) Then
			If oNextContainerArea.collMatRelation.Count > 0 Then
				' Only the first relation is inspected; a floating container of this station at
				' the head of the next area signals that this station's bins already run into it.
				oMatRel = oNextContainerArea.collMatRelation.Item(1)
				If oMatRel.bIsContainer = True Then
					If oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.sOID() = oStation.sOID() And oMatRel.bFixPos = False Then
						CheckError = True
					End If
				End If
			End If
		End If
		
	End Function
	
	Public Sub UpdateBlockLength()
		Dim x As Short
		Dim oMatRel As CD_MaterialRelation
		Dim oOfflineContainer As CD_MaterialRelation
		Dim oContainerArea As CD_ContainerArea
		Dim oNewStation As CD_Station
		
		' With a lock length, every relation outside shelves whose end passes the station length
		' minus the lock length is handed to the next area at its start position, walking the
		' collection backwards. Example: station 5000 and lock 800 give a limit of 4200, so a
		' relation at 3900 with length 400, ending at 4300, is moved.
		If dLockLength > 0 Then
			For x = collMatRelation.Count To 1 Step -1
				oOfflineContainer = collMatRelation.Item(x)
				If oOfflineContainer.pGeometry.X + oOfflineContainer.GetTotalLength > (m_oStation.pGeometry.Length - m_dLockLength) And (oOfflineContainer.bIsInShelf = False) Then
					
					' A station is inserted first when none follows, so that GetNextContainerArea
					' below has a following station to work with.
					If Not oStation.HasFollowingStation Then
						oNewStation = oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
						oCViewController.Submit(oNewStation, enumHint.H_UPDATE)
					End If
					'====================================================================================================
					oContainerArea = GetNextContainerArea
					oOfflineContainer.pGeometry.X = oContainerArea.GetStartPosition
					oOfflineContainer.sStationOID = oContainerArea.oStation.sOID
					oOfflineContainer.oContainerArea = oContainerArea
					'----------------------------------------------------------------------------------------------------
					If oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) = True Then
						' Fixed positions in the target area are recomputed only with the
						' move-container feature; floating positions are recomputed and the view
						' is updated for every moved relation.
						oContainerArea.CalcFixContainerPositions(-1)
					End If
					'------------------------------------------------------------------------------------------------------
					' Release current ContainerArea ------------------------------------------------------------------------
					oContainerArea.CalcContainerPositions(False, Nothing)
					'------------------------------------------------------------------------------------------------------
					
					
					
					'----------------------------------------------------------------
					oCViewController.Submit(oContainerArea, enumHint.H_UPDATE)
					'----------------------------------------------------------------
					
				End If
			Next x
		ElseIf collMatRelation.Count > 0 Then 
			' Without a lock length only the last relation is checked, and it moves only when its
			' overhang beyond this station is longer than the next station's usable length; it
			' then goes to the area after the next one. Example: an end of 5600 on a 5000 station
			' gives an overhang of 600, which moves it when the next station offers 500. With no
			' next area nothing happens.
			oMatRel = collMatRelation.Item(collMatRelation.Count)
			If oMatRel.pGeometry.X + oMatRel.GetTotalLength > m_oStation.pGeometry.Length And (oMatRel.bIsInShelf = False) Then
				If Not (IsSomething(GetNextContainerArea)) Then
				Else
					If (oMatRel.pGeometry.X + oMatRel.GetTotalLength() - m_oStation.pGeometry.Length) > (GetNextContainerArea.oStation.pGeometry.Length - GetNextContainerArea.dLockLength) Then
						If Not GetNextContainerArea.oStation.HasFollowingStation Then
							oNewStation = oStation.oLine.InsertStation("", "", Nothing, -1, True, False, False)
							oCViewController.Submit(oNewStation, enumHint.H_UPDATE)
						End If
						'====================================================================================================
						oContainerArea = GetNextContainerArea.GetNextContainerArea
						oMatRel.pGeometry.X = oContainerArea.GetStartPosition
						oMatRel.sStationOID = oContainerArea.oStation.sOID
						oMatRel.oContainerArea = oContainerArea
						'----------------------------------------------------------------------------------------------------
						If oFeature.IsFeatureSet(enumFeature.F_MOVE_CONTAINER) = True Then
							oContainerArea.CalcFixContainerPositions(-1)
						End If
						'------------------------------------------------------------------------------------------------------
						' Release current ContainerArea ------------------------------------------------------------------------
						oContainerArea.CalcContainerPositions(False, Nothing)
						'------------------------------------------------------------------------------------------------------
						'----------------------------------------------------------------
						oCViewController.Submit(oContainerArea, enumHint.H_UPDATE)
						'----------------------------------------------------------------
					End If
				End If
			End If
		End If
		'==============================================================
	End Sub
	
	'This method is called when AddShelf comand button is clicked in C_ContainerArea. It create a Shelf objects and a matRelation
	'in order to store shelf object
	Public Function AddShelf(ByRef oShelf As CD_Shelf) As CD_Shelf
		
		' A new holding relation is created and passed to Clone, and the clone gets a temporary
		' OID used as both sOID and sOIDReal; the relation's OIDs are built from it with the
		' FatherMatRelOf prefix.
		Dim oMatrel As New CD_MaterialRelation
		Dim oNewShelf As CD_Shelf
		oNewShelf = oShelf.Clone(oMatrel)
		oNewShelf.sOID = oCDataMan.GetTempOID()
		oNewShelf.sOIDReal = oNewShelf.sOID
		
		oMatrel.SetData("FatherMatRelOf" & oNewShelf.sOID, "FatherMatRelOf" & oNewShelf.sOIDReal, "", 1, 1, 1, 1, False, 0, 0, 0, False, False, 1, oNewShelf, False, True)
		
		
		AddMatRel(oMatrel, False, False, True, False, False, True, False)
		
		'+------------------------------
		' Set the vertical position of shelf according to its side
		'+-----------------------------
		If eSide = enumSide.S_LEFT Then
			' On the left side the shelf sits at the far edge of the default area width, measured
			' with the passed shelf's outer width: width 1200 and shelf width 400 give Y 800.
			' Other sides use Y 0.
			oMatrel.pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - oShelf.pOuterGeometry.Width
		Else
			oMatrel.pGeometry.Y = 0
		End If
		
		
		' The new shelf, not the one passed in, is registered globally and returned.
		oCDAta.collShelves.AddReference(oNewShelf)
		
		
		AddShelf = oNewShelf
	End Function
	
	
End Class
