Option Strict Off
Option Explicit On

''' <summary>
''' Candidate workplace assignments for the actual station, and the rules that pick one of them.
''' </summary>
Friend Class C_Usability
	Private m_collWorkPlaceAssignment As CD_WorkPlaceAssignmentColl
	Private m_oActualStation As CD_Station


    Friend ReadOnly Property collWorkPlaceAssignment() As CD_WorkPlaceAssignmentColl
        Get
            collWorkPlaceAssignment = m_collWorkPlaceAssignment
        End Get
    End Property

	''' <summary>
	''' Priority order: same process in other variants, then alternative processes (feature only),
	''' then station linkage, then the smallest gap checked with BalanceMehrmann. The first three
	''' return exactly one assignment. Every exit must call oCCallStack.RemoveLast.
	''' </summary>
	Friend Function GetBestFittingAssignment() As CD_WorkPlaceAssignmentColl
		Dim bNeedsMinimumLoad As Boolean
		Dim lWPAIndex As Integer
		Dim oCompareToWPA As CD_WorkPlaceAssignment
		Dim oSameProcessCol As CD_WorkPlaceAssignmentColl
		Dim oPossibleWPAColl As CD_WorkPlaceAssignmentColl
		Dim oWPA As CD_WorkPlaceAssignment
        Dim oSameProcessInOtherStationCol As CD_WorkPlaceAssignmentColl
        Dim oNewReturnColl As CD_WorkPlaceAssignmentColl
		Dim oSameProcColl As CD_WorkPlaceAssignmentColl

		Call oCCallStack.Add("C_Usability::GetBestFittingAssignment")

		' WPS_USE_MAXLOAD and any other value pick at random.
		Select Case oCDAta.oCSettings.oBalancing.eWPSelection
			Case enumWPSelection.WPS_USE_MINLOAD
				bNeedsMinimumLoad = True
			Case enumWPSelection.WPS_RANDOM
				bNeedsMinimumLoad = False
			Case enumWPSelection.WPS_USE_MAXLOAD
				Call gDebugStop("Case WPS_USE_MAXLOAD not supported!!" & vbCrLf & "Switch to case WPS_RANDOM")
				bNeedsMinimumLoad = False

		End Select


		' !!balance only the same process on the same workplace for the same part in different variants
		' !! without ripple effect and without mermann and without other things

		'- bug[R682]
		'- From pag 12 of AL adjustment about using the same process in different variant...
		'- Using alternative process has the highest priority, then use of same process in different variant, then station linkage and the remaining possibilities are using "Mehrmann" method; 

		'get the assignments associated with the same process for the same part in different variants, including the one selected
		'Note: if the process is associated with one variant,collection will be empty and code will jump to lGetAlternativeProcAssignments function
		oSameProcessCol = lGetSameProcessInVariantAssignments()
		If oSameProcessCol.Count > 0 Then
			'     : assign the work to this last action on the same process on the same workplace in all other variants
			'    Note: if there are more then one assignment related to the process, then take the one with min. load or a random one: function will return a WorkplaceAssignementCollection object

			If bNeedsMinimumLoad = True Then
				oWPA = lGetMinimumWPLoadAssignment(oSameProcessCol)
			Else
				' Rnd is in [0,1), so the index is 1 to Count. For example, Count 3 and Rnd 0.7
				' give Int(2.1)+1 = 3.
				lWPAIndex = CInt(Int(Rnd() * oSameProcessCol.Count) + 1)
				oWPA = oSameProcessCol.Item(lWPAIndex)
			End If

			oNewReturnColl = New CD_WorkPlaceAssignmentColl
			Call oNewReturnColl.AddReference(oWPA)
			GetBestFittingAssignment = oNewReturnColl

			Call oCCallStack.RemoveLast()

			Exit Function

		ElseIf oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) = True Then
			oPossibleWPAColl = lGetAlternativeProcAssignments

			If oPossibleWPAColl.Count > 0 Then
				If bNeedsMinimumLoad = True Then
					oWPA = lGetMinimumWPLoadAssignment(oPossibleWPAColl)
				Else
					lWPAIndex = CInt(Int(Rnd() * oPossibleWPAColl.Count) + 1)
					oWPA = oPossibleWPAColl.Item(lWPAIndex)
				End If
				oNewReturnColl = New CD_WorkPlaceAssignmentColl
				Call oNewReturnColl.AddReference(oWPA)
				GetBestFittingAssignment = oNewReturnColl
				Call oCCallStack.RemoveLast()

				Exit Function
			End If

		End If


		'        'get the process on the same workplace for the same part of another variant. The 'oProcess' property of the Workplace assignment


		oPossibleWPAColl = lGetStationLinkeageAssignments

		If oPossibleWPAColl.Count > 0 Then

			If bNeedsMinimumLoad = True Then
				oWPA = lGetMinimumWPLoadAssignment(oPossibleWPAColl)
			Else
				lWPAIndex = CInt(Int(Rnd() * oPossibleWPAColl.Count) + 1)
				oWPA = oPossibleWPAColl.Item(lWPAIndex)
			End If
			oNewReturnColl = New CD_WorkPlaceAssignmentColl
			Call oNewReturnColl.AddReference(oWPA)
			GetBestFittingAssignment = oNewReturnColl
			Call oCCallStack.RemoveLast()
			Exit Function
		End If


		'        'sonst die nächste stelle der kleinsten Lücke suchen und mit mehrmann an dieser stelle überprüfen)

		'        ' liefert eine Kollektion zurück (kann, muss aber ned mehr als ein eintrag sein)
		'        ' dazu addreference von einzelnen wpa's


		oPossibleWPAColl = lGetMinimumGapTimeAssignments

		' The body runs before the count test, so it expects at least one candidate. A candidate
		' rejected by BalanceMehrmann is dropped and another one is tried.
		Do
			If bNeedsMinimumLoad = True Then
				oWPA = lGetMinimumWPLoadAssignment(oPossibleWPAColl)
			Else
				lWPAIndex = CInt(Int(Rnd() * oPossibleWPAColl.Count) + 1)
				oWPA = oPossibleWPAColl.Item(lWPAIndex)
			End If

			oNewReturnColl = CType(BalanceMehrmann(oWPA), CD_WorkPlaceAssignmentColl)
			If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) = True Then
				oSameProcColl = BalanceAlternativeProc(oWPA)
			End If
			' This must run before the For Each below, which reuses oWPA as its loop variable.
			If oNewReturnColl.Count = 0 Then
				Call oPossibleWPAColl.RemoveReference(oWPA)
			End If

			' Alternative-process assignments are added even when the Mehrmann result is empty.
			' That makes the result non-empty and ends the loop.
			If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) = True Then
				For	Each  oWPA In oSameProcColl
					oNewReturnColl.AddReference(oWPA)
				Next
			End If
		Loop While oNewReturnColl.Count = 0 And oPossibleWPAColl.Count > 0

		GetBestFittingAssignment = oNewReturnColl

		Call oCCallStack.RemoveLast()

	End Function


	Public Sub Dump()
		Dim lCount As Integer
		Dim oWPA As CD_WorkPlaceAssignment
		For Each oWPA In m_collWorkPlaceAssignment
			lCount = lCount + 1

		Next
	End Sub


	''' <summary>
	''' Lowest gross time on the workplace for the process's variant. Ties keep the first one.
	''' Returns Nothing when the collection is empty or every load is at least 10000000.
	''' </summary>
	Private Function lGetMinimumWPLoadAssignment(ByRef oWPACol As CD_WorkPlaceAssignmentColl) As CD_WorkPlaceAssignment
		Dim dMinimumLoad As Double
		Dim oWorkplaceAssignment As CD_WorkPlaceAssignment
		Dim oMinimumWorkplaceAssignment As CD_WorkPlaceAssignment

		dMinimumLoad = 10000000
		For	Each  oWorkplaceAssignment In oWPACol
			If oWorkplaceAssignment.oWorkplace.GetGrossTime(oWorkplaceAssignment.oProcess.oProductVariant.sOID) < dMinimumLoad Then
                oMinimumWorkplaceAssignment = oWorkplaceAssignment
                dMinimumLoad = oWorkplaceAssignment.oWorkplace.GetGrossTime(oWorkplaceAssignment.oProcess.oProductVariant.sOID)
			End If
		Next

		lGetMinimumWPLoadAssignment = oMinimumWorkplaceAssignment
	End Function

	''' <summary>
	''' Keeps only linked processes whose lStatTo is at or before the actual station.
	''' m_oActualStation comes from Reset.
	''' </summary>
	Private Function lGetStationLinkeageAssignments() As CD_WorkPlaceAssignmentColl
		Dim oWPA As CD_WorkPlaceAssignment

        Dim oReturnColl As CD_WorkPlaceAssignmentColl
		oReturnColl = New CD_WorkPlaceAssignmentColl

		For	Each  oWPA In m_collWorkPlaceAssignment

			If oWPA.oProcess.HasStationLinkeage = True Then
				If oWPA.oProcess.lStatTo <= m_oActualStation.GetSequenceNumber Then oReturnColl.AddReference(oWPA)
			End If
		Next

		lGetStationLinkeageAssignments = oReturnColl
	End Function

	''' <summary>
	''' All candidates sharing the smallest gap time. A smaller gap clears the list. Equality is
	''' tested with both gap and minimum rounded to 5 decimals. Gaps of 1000000 or more are never taken.
	''' </summary>
	Private Function lGetMinimumGapTimeAssignments() As CD_WorkPlaceAssignmentColl

		Dim oProcessOnWorkplace As CD_WorkPlaceAssignment
		Dim dAllowedTime As Double
		Dim oReturnedColl As CD_WorkPlaceAssignmentColl
		oReturnedColl = New CD_WorkPlaceAssignmentColl

		' create new collection with minimum or equal gap times to the mimimum gaptime
		dAllowedTime = 1000000
		For	Each  oProcessOnWorkplace In m_collWorkPlaceAssignment
			If oProcessOnWorkplace.dGapTime < dAllowedTime Then
				dAllowedTime = oProcessOnWorkplace.dGapTime
				Call oReturnedColl.RemoveAll()
				Call oReturnedColl.AddReference(oProcessOnWorkplace)
			ElseIf System.Math.Round(oProcessOnWorkplace.dGapTime, 5) = System.Math.Round(dAllowedTime, 5) Then
				Call oReturnedColl.AddReference(oProcessOnWorkplace)
			End If
		Next
		lGetMinimumGapTimeAssignments = oReturnedColl
	End Function

	Friend Function IsAtLeastOneUsable() As Boolean
		If collWorkPlaceAssignment.Count > 0 Then
			IsAtLeastOneUsable = True
		Else
			IsAtLeastOneUsable = False
		End If
	End Function

    ''' <summary>
    ''' Must run before a new search. It also sets the station that lGetStationLinkeageAssignments
    ''' compares against.
    ''' </summary>
    Friend Sub Reset(ByRef oActualStation As CD_Station)
        Call oCCallStack.Add("C_Usability::Reset")

        m_collWorkPlaceAssignment.RemoveAll()
        m_oActualStation = oActualStation

        Call oCCallStack.RemoveLast()
    End Sub

	Private Sub Class_Initialize()
		m_collWorkPlaceAssignment = New CD_WorkPlaceAssignmentColl
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize()
	End Sub

	''' <summary>
	''' If the process has an unplaced Mehrmann partner, this takes the partner's assignment on
	''' another workplace with the nearest start time and aligns both to the later start. The pair
	''' is kept only if it fits. With no partner, or a partner already placed, oWPA is returned
	''' alone. A partner without an assignment gives an empty result.
	''' </summary>
	Friend Function BalanceMehrmann(ByRef oWPA As CD_WorkPlaceAssignment) As CD_WorkPlaceAssignmentColl
		Dim dMinDelta As Double
		Dim dEndTime As Double
		Dim dAllowedEndTime As Double
		Dim dOldStartTime As Double
		Dim oProcessToJoin As CD_Process
		Dim oMchnProc As CD_Process
		Dim oWPAToMerge As CD_WorkPlaceAssignment
		Dim oMerdedWPA As CD_WorkPlaceAssignment

		Dim oNewReturnColl As CD_WorkPlaceAssignmentColl
		oNewReturnColl = New CD_WorkPlaceAssignmentColl
		dMinDelta = 1000000
		oMerdedWPA = Nothing

		oMchnProc = oWPA.oProcess.GetMehrMann
        If IsSomething(oMchnProc) = True Then
            If oMchnProc.oWorkplace Is Nothing Then
                For Each oWPAToMerge In Me.collWorkPlaceAssignment
                    If oWPAToMerge.oProcess.sOID = oMchnProc.sOID And oWPAToMerge.oWorkplace.sOID <> oWPA.oWorkplace.sOID Then
                        If Math.Abs(oWPAToMerge.dStartTime - oWPA.dStartTime) < dMinDelta Then
                            oMerdedWPA = oWPAToMerge
                            dMinDelta = Math.Abs(oWPAToMerge.dStartTime - oWPA.dStartTime)
                        End If
                    End If
                Next
                If oMerdedWPA Is Nothing = False Then
                    ' The start time is restored when the fit test below fails.
                    If oMerdedWPA.dStartTime > oWPA.dStartTime Then
                        dOldStartTime = oWPA.dStartTime
                        oWPA.dStartTime = oMerdedWPA.dStartTime
                        ' A process longer than cycle time minus way time is limited by the
                        ' maximum capacity, otherwise by the variant capacity. For example, cycle
                        ' 60, way 5 and process 58 > 55 use the maximum capacity.
                        If oWPA.oProcess.dTime > oWPA.oWorkplace.dCycleTime(oWPA.oProcess.oProductVariant) - oWPA.oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED) Then
                            dAllowedEndTime = oWPA.oWorkplace.GetMaxCapacityTime(enumTimeType.TT_GROSS)
                        Else
                            dAllowedEndTime = oWPA.oWorkplace.GetCapacityTime(oWPA.oProcess.oProductVariant, enumTimeType.TT_GROSS)
                        End If
                        dEndTime = oWPA.dStartTime + oWPA.oProcess.dTime
                        ' Strict test after rounding to 5 places. For example, start 30, time 20
                        ' and way 5 give 55, which must be below the allowed end.
                        If Math.Round(dEndTime + oWPA.oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED), 5) < Math.Round(dAllowedEndTime, 5) Then
                            oNewReturnColl.AddReference(oWPA)
                            oNewReturnColl.AddReference(oMerdedWPA)
                        Else
                            oWPA.dStartTime = dOldStartTime
                        End If
                    Else
                        dOldStartTime = oMerdedWPA.dStartTime
                        oMerdedWPA.dStartTime = oWPA.dStartTime
                        ' The cycle time and capacity here use oWPA's product variant.
                        If oMerdedWPA.oProcess.dTime > oMerdedWPA.oWorkplace.dCycleTime(oWPA.oProcess.oProductVariant) - oMerdedWPA.oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED) Then
                            dAllowedEndTime = oMerdedWPA.oWorkplace.GetMaxCapacityTime(enumTimeType.TT_GROSS)
                        Else
                            dAllowedEndTime = oMerdedWPA.oWorkplace.GetCapacityTime(oWPA.oProcess.oProductVariant, enumTimeType.TT_GROSS)
                        End If
                        dEndTime = oMerdedWPA.dStartTime + oMerdedWPA.oProcess.dTime
                        If Math.Round(dEndTime + oMerdedWPA.oWorkplace.GetWayTime(enumTimeSumType.TST_WEIGHTED), 5) < Math.Round(dAllowedEndTime, 5) Then
                            oNewReturnColl.AddReference(oWPA)
                            oNewReturnColl.AddReference(oMerdedWPA)
                        Else
                            oMerdedWPA.dStartTime = dOldStartTime
                        End If
                    End If
                End If
            Else
                oNewReturnColl.AddReference(oWPA)

            End If
        Else
            oNewReturnColl.AddReference(oWPA)

        End If
        BalanceMehrmann = oNewReturnColl
    End Function

	''' <summary>
	''' Keeps candidates whose process has a same-process copy in another variant that already sits
	''' on a workplace.
	''' </summary>
	Private Function lGetSameProcessInVariantAssignments() As CD_WorkPlaceAssignmentColl
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'AFTER clicking on Unbal Ops
		'If same process for same part for different variants: use that process
		'1. given process: Seite, Tag, Schicht, Station, Teil 0, Variant n
		'   same process : Seite, tag, schicht, stätion, teil 0, Variant m
		'2. if variant 1 is displayed and the barcode for part 0 is scanned,
		''given process is for same Part 0, Variant 1, but in Station 1.
		'for this process loop thru 1 Variant to Max Variant of same process
		'compare workplaceid, sort for min load Workpalce
		Dim bIsOnWorkplace As Boolean

		Dim oSameProcColl As CD_ProcessColl
        Dim oReturnColl As CD_WorkPlaceAssignmentColl
		oReturnColl = New CD_WorkPlaceAssignmentColl

		For	Each  oWPA As CD_WorkPlaceAssignment In m_collWorkPlaceAssignment
			oSameProcColl = oWPA.oProcess.GetSameProcsInVariants
			If oSameProcColl.Count > 0 Then
				bIsOnWorkplace = False
				For	Each  oProcess As CD_Process In oSameProcColl
					If Not oProcess.oWorkplace Is Nothing Then
						bIsOnWorkplace = True
						Exit For
					End If
				Next

				If bIsOnWorkplace = True Then
					Call oReturnColl.AddReference(oWPA)
				End If
			End If
		Next

		lGetSameProcessInVariantAssignments = oReturnColl
	End Function

	''' <summary>
	''' Keeps candidates whose process has an alternative process that already sits on a workplace.
	''' </summary>
	Private Function lGetAlternativeProcAssignments() As CD_WorkPlaceAssignmentColl
		Dim bIsOnWorkplace As Boolean

		Dim oSameProcColl As CD_ProcessColl
        Dim oReturnColl As CD_WorkPlaceAssignmentColl
		oReturnColl = New CD_WorkPlaceAssignmentColl

		For	Each  oWPA As CD_WorkPlaceAssignment In m_collWorkPlaceAssignment
			oSameProcColl = oWPA.oProcess.GetAlternativeProc
			If oSameProcColl.Count > 0 Then
				bIsOnWorkplace = False
				For	Each  oProcess As CD_Process In oSameProcColl
					If IsSomething(oProcess.oWorkplace) = True Then
						bIsOnWorkplace = True
						Exit For
					End If
				Next

				If bIsOnWorkplace = True Then
					Call oReturnColl.AddReference(oWPA)
				End If
			End If
		Next

		lGetAlternativeProcAssignments = oReturnColl
	End Function

	''' <summary>
	''' Unplaced alternatives are queued back to back on oWPA's workplace after oWPA ends. For
	''' example, start 10, time 5 and alternative times 3 and 4 give starts 15 and 18. A placed
	''' alternative adds oWPA itself instead.
	''' </summary>
	Friend Function BalanceAlternativeProc(ByRef oWPA As CD_WorkPlaceAssignment) As CD_WorkPlaceAssignmentColl
		Dim dAllowedTime As Double
		Dim dStartTime As Double
		Dim oNewReturnColl As CD_WorkPlaceAssignmentColl
		Dim oAltProc As CD_Process
		Dim oWPASameProc As CD_WorkPlaceAssignment
		oNewReturnColl = New CD_WorkPlaceAssignmentColl

		dAllowedTime = oWPA.dStartTime + oWPA.oProcess.dTime
		dStartTime = 0

		For	Each  oAltProc In oWPA.oProcess.GetAlternativeProc
			If oAltProc.oWorkplace Is Nothing = True Then
				oWPASameProc = New CD_WorkPlaceAssignment
				oWPASameProc.oWorkplace = oWPA.oWorkplace
				oWPASameProc.oProcess = oAltProc
				oWPASameProc.dStartTime = dAllowedTime + dStartTime
				dStartTime = dStartTime + oAltProc.dTime
				If oNewReturnColl.IsItem(oWPASameProc) = False Then
					oNewReturnColl.AddReference(oWPASameProc)
				End If
			Else
				oNewReturnColl.AddReference(oWPA)
			End If
		Next

		BalanceAlternativeProc = oNewReturnColl

	End Function

End Class
