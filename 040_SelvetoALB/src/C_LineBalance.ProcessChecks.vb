' Prepares and checks process data for automatic line balancing of product variants. Process
' graphs are weighted backwards from their final nodes. The weighted processes are then ordered,
' with alternative processes kept right behind their base process. Each process is tested against
' a station's workplaces to collect possible workplace assignments, and time and space checks
' against station capacity and material strip width report problems in message boxes. Several
' methods push their name on oCCallStack on entry and pop it on each normal exit, so any added
' early return needs a matching pop.
Option Strict Off
Option Explicit On

Partial Friend Class C_LineBalance
	Implements _CDDataObject
	
	''' <summary>
	''' Returns the end nodes of a process graph in a new collection filled with AddReference. With
	''' bNoInlinks set these are the processes without inlinks; otherwise they are those without
	''' outlinks. An empty input gives an empty collection.
	''' </summary>
	Private Function lFindProcesses(ByRef collProCopy As CD_ProcessColl, ByRef bNoInlinks As Boolean) As CD_ProcessColl
		
		Dim oPrc As CD_Process
		
        oCCallStack.Add("C_LineBalance::lFindProcesses")
		
		On Error GoTo PROC_ERR
		
		lFindProcesses = New CD_ProcessColl
		
		For	Each oPrc In collProCopy
			If bNoInlinks Then
				If oPrc.GetInlinks(True).Count = 0 Then
                    lFindProcesses.AddReference(oPrc)
				End If
			Else
				If oPrc.GetOutlinks(True).Count = 0 Then
                    lFindProcesses.AddReference(oPrc)
				End If
			End If
		Next 
		
		
PROC_EXIT: 
		oCCallStack.RemoveLast()
		
		Exit Function
		
PROC_ERR: 
		
		' Error 457 is reported to the user against the process being visited and then replaced by
		' error 9987. Any other error is re-raised with its original number, source and
		' description after the call stack is popped.
		If Err.Number = 457 Then
			Call gReportError("C_LineBalance::lFindProcesses", Err.Number, gFPrint(TT("Wrong process relations at process '%1'"), oPrc.sNR))
			On Error GoTo 0
			Err.Raise(9987)
		Else
			' The Err fields are saved to locals before the call-stack pop, so the original error
			' is what gets re-raised.
			Dim lErrNumber As Integer = Err.Number
			Dim sErrSource As String = Err.Source
			Dim sErrDescription As String = Err.Description
			' The pop is needed here because Err.Raise leaves the function and PROC_EXIT is not
			' reached.
			oCCallStack.RemoveLast()
			Err.Raise(lErrNumber, sErrSource, sErrDescription)
		End If
	End Function

	''' <summary>
	''' Reads the dialog outcome from its Tag. "TRUE" applies lUseGlobalSettings and returns
	''' RV_TRUE, and "BACK" returns RV_BACK. An empty Tag or any other value leaves RV_FALSE.
	''' bBackVisible goes to InitData, and the dialog is closed in every case.
	''' </summary>
	Private Function lShowSettingsDialog(Optional ByRef bBackVisible As Boolean = False) As enumReturnValue
        Dim bFirstUse As Boolean

        lShowSettingsDialog = enumReturnValue.RV_FALSE

        dlgBalancingSettings.SetShowMode(enumShowMode.SM_E5)
        dlgBalancingSettings.InitData(bBackVisible)
        gShowDialog(dlgBalancingSettings)

        If Len(dlgBalancingSettings.Tag) > 0 Then
            bFirstUse = (dlgBalancingSettings.Tag = "TRUE")
            If bFirstUse Then
                Call lUseGlobalSettings()
                lShowSettingsDialog = enumReturnValue.RV_TRUE
            ElseIf dlgBalancingSettings.Tag = "BACK" Then
                lShowSettingsDialog = enumReturnValue.RV_BACK
            End If
        End If

        dlgBalancingSettings.Close()
    End Function
	
    ''' <summary>
    ''' Clears every station of the line with SetData("") and then gives each station the project's
    ''' default width and length. The geometry loop runs after the clearing loop, so the defaults
    ''' are the last values written to each station.
    ''' </summary>
    Private Sub lUseGlobalSettings()

        Dim oStation As CD_Station

        For Each oStation In oCDAta.oLine.collStations
            oStation.SetData("")
        Next

        'Die momentane Stationsbreite und Länge wird von den gpspeicherten Daten in der Datenbank genommen!
        For Each oStation In oCDAta.oLine.collStations
            oStation.pGeometry.Width = oCDAta.oCSettings.oProject.DefaultStationWidth
            oStation.pGeometry.Length = oCDAta.oCSettings.oProject.DefaultStationLength
        Next
    End Sub

    ''' <summary>
    ''' Computes dWeighttime for every process of the variant's graph. All weights first get the
    ''' sentinel -10000. Each final node (no outlinks, from lFindProcesses with False) then starts
    ''' WeightNodeAndPredecessors, with bIsMax passed through unchanged.
    ''' </summary>
    Private Sub lWeightNodes(ByVal bIsMax As Boolean, ByVal oProductVariant As CD_ProductVariant)
        oCCallStack.Add("C_LineBalance::lWeightNodes")

        Dim oProc As CD_Process
        Dim sNoTimeProcs As String = ""
        Dim colProcUnsorted As CD_ProcessColl

        For Each oProc In oProductVariant.collProcessGraph
            ' The later loops rely on this exact sentinel value to find processes that the graph
            ' walk did not reach.
            oProc.dWeighttime = -10000
        Next

        'Die Prozesse, an welchen die Gewichtung beginnen soll.
        colProcUnsorted = lFindProcesses(oProductVariant.collProcessGraph, False)

        For Each oProc In colProcUnsorted
            'WEIGHT
            oProc.WeightNodeAndPredecessors(bIsMax)
        Next

        'Werte für die Mehrmann-Parallelprozesse setzen.
        For Each oProc In oProductVariant.collProcessGraph

            If oProc.dWeighttime = -10000 Then
                Dim oParal As CD_Process
                For Each oParal In oProc.GetMehrmannpartner
                    If Not oParal.dWeighttime = -10000 Then
                        oProc.dWeighttime = oParal.dWeighttime
                    End If
                Next oParal
            End If
        Next

        Dim sErr As String = ""

        ' Processes still at the sentinel are collected by number, tab-separated, and raised as
        ' error 9998 after the loop. Any negative weight, the sentinel included, also triggers a
        ' debug message.
        For Each oProc In oProductVariant.collProcessGraph
            If oProc.dWeighttime = -10000 Then
                sErr = sErr & vbTab & oProc.sNR
            End If

            If oProc.dWeighttime < 0 Then
                Dim s1 As String = "oProcess.dWeighttime < 0 "

                gDebugMsgBox(s1)
            End If
        Next

        If Len(sErr) > 0 Then
            Err.Raise(9998, "C_LineBalance::lWeightNodes", gFPrint("Nodes not calculated correctly: %1", sErr))
        End If

        oCCallStack.RemoveLast()
    End Sub

    ''' <summary>
    ''' Builds a new collection from colProcUnsorted and clears bMarked on every process. With bSort
    ''' False the input order is kept. With bSort True each process is inserted at the position
    ''' GetBeforePositionByWeight gives for its dWeighttime, and a process whose sOID is already
    ''' present is skipped, so the weights must be computed beforehand.
    ''' </summary>
    Private Function lSortProcesses(ByVal colProcUnsorted As CD_ProcessColl, ByVal bSort As Boolean) As CD_ProcessColl
        Dim bNoSorting As Boolean = True


        lSortProcesses = New CD_ProcessColl

        For Each oProc As CD_Process In colProcUnsorted
            oProc.bMarked = False
            Select Case bSort
                Case Is = False

                    lSortProcesses.AddReference(oProc)

                ' bNoSorting is always True, so this case matches exactly when bSort is True.
                Case Is = bNoSorting
                    Dim iCount As Int32 = lSortProcesses.GetBeforePositionByWeight(oProc.dWeighttime)

                    If Not lSortProcesses.IsItem(oProc.sOID) Then lSortProcesses.AddReference(oProc, iCount, False)
            End Select
        Next

        'If Feature is activated: change sequence for alternative processes
        If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then

            ' With the alternative-process feature on, each process's alternatives are moved to
            ' follow it. The 1-based index i walks the list. Each alternative is removed by sOID
            ' and reinserted at i + 1, or appended when the list holds no more than i entries, so
            ' alternatives end up after their base in reverse GetAlternativeProc order. Example:
            ' [P1, P2, A1, P3] with A1 an alternative of P2 at i = 2: removal gives [P1, P2, P3],
            ' A1 returns to position 3, and i becomes 4.
            Dim colProc As CD_ProcessColl
            Dim oAlternativeProcess As CD_Process
            Dim iAlternativeProcCount As Int32 = 0
            Dim i As Int32 = 1
            Dim oProcTemp As CD_Process

            While (i < lSortProcesses.Count)
                oProcTemp = lSortProcesses.Item(i)
                colProc = oProcTemp.GetAlternativeProc()

                If colProc.Count > 0 Then
                    iAlternativeProcCount = 0

                    For Each oAlternativeProcess In colProc

                        lSortProcesses.Remove(oAlternativeProcess.sOID)

                        If lSortProcesses.Count > i Then
                            lSortProcesses.AddReference(oAlternativeProcess, i + 1, False)
                        Else
                            lSortProcesses.AddReference(oAlternativeProcess, , False)
                        End If

                        iAlternativeProcCount += 1
                    Next
                Else
                End If
                ' next process after alternative processes
                i += iAlternativeProcCount
                ' Skipping the moved alternatives keeps them from being handled as bases in this
                ' pass.
                i += 1
            End While
        End If
    End Function

    ''' <summary>
    ''' Tests whether oProc may go into oStation1 and adds a CD_WorkPlaceAssignment to
    ''' oUsability.collWorkPlaceAssignment for a fitting workplace. Station linkage and station type
    ''' are checked first, and failing either returns with no assignment. A workplace must be open
    ''' or multicycle and must match the process's work area. It then passes the time, container
    ''' area, multi-model, alternative and height checks in that order, each running only when the
    ''' earlier ones passed.
    ''' </summary>
    Private Sub lCheckProcessInStation(ByRef oProc As CD_Process, ByRef oStation1 As CD_Station, ByRef oUsability As C_Usability)
        Dim oWorkplace As CD_Workplace
        Dim Gap As Double
        Dim Start As Double
        Dim eBorderSide As enumSide
        Dim bUsable As Boolean
        Dim oWorkplaceAssignment As CD_WorkPlaceAssignment


        oCCallStack.Add("lCheckProcessInStation")

        ' Each early exit pops the call-stack entry pushed above.
        If Not lCheckProcessInStation_StationsLinkage(oProc, oStation1) Then

            oCCallStack.RemoveLast()
            Exit Sub

        ElseIf Not lCheckProcessInStation_StationType(oProc, oStation1) Then

            oCCallStack.RemoveLast()
            Exit Sub

        End If

        ' In PMS mode work areas match by name: "Maschine" workplaces take automatic processes and
        ' "Werker" workplaces take manual ones. At most one assignment is added, because the loop
        ' ends at the first fitting workplace.
        If oFeature.IsPMS Then

            For Each oWorkplace In oStation1.collWorkPlace
                If oWorkplace.LockStatus = enumLockStatus.SS_OPEN Or oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Then
                    If (oWorkplace.oWorkArea.GetName() = "Maschine" And oProc.bAuto) Or (oWorkplace.oWorkArea.GetName() = "Werker" And Not oProc.bAuto) Then
                        ' The time check supplies Start and Gap and the container check supplies
                        ' eBorderSide, and all three are stored on the assignment. Times are
                        ' rounded to 5 decimals, as in IsTimeOK.
                        If lCheckProcessInStation_WorkplaceTime(oWorkplace, oProc, Start, Gap) Then
                            If lCheckProcessInStation_ContainerArea(oWorkplace, oProc, eBorderSide) Then
                                If lCheckProcessInStation_MultiModel(oWorkplace, oProc) Then
                                    If lCheckProcessInStation_IsAlternative(oWorkplace, oProc) Then
                                        bUsable = lCheckProcessInStation_HeightLevel(oProc, oStation1)
                                        If bUsable Then
                                            oWorkplaceAssignment = New CD_WorkPlaceAssignment
                                            oWorkplaceAssignment.oWorkplace = oWorkplace
                                            oWorkplaceAssignment.oProcess = oProc
                                            oWorkplaceAssignment.eContainerAreaSide = eBorderSide
                                            oWorkplaceAssignment.dGapTime = Math.Round(Gap, 5)
                                            ' A negative start time only stops in debugging; the
                                            ' value is still stored.
                                            If Start < 0 Then Call gDebugStop()
                                            oWorkplaceAssignment.dStartTime = Math.Round(Start, 5)


                                            oUsability.collWorkPlaceAssignment.AddReference(oWorkplaceAssignment)

                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next oWorkplace
        Else
            ' Outside PMS mode a workplace fits when its work area overlaps the process's work
            ' area. Every fitting workplace gets its own assignment.
            For Each oWorkplace In oStation1.collWorkPlace
                If oWorkplace.LockStatus = enumLockStatus.SS_OPEN Or oWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE Then
                    If oWorkplace.oWorkArea.IsOverlapping(oProc.oWorkArea) Then
                        If lCheckProcessInStation_WorkplaceTime(oWorkplace, oProc, Start, Gap) Then
                            If lCheckProcessInStation_ContainerArea(oWorkplace, oProc, eBorderSide) Then
                                If lCheckProcessInStation_MultiModel(oWorkplace, oProc) Then
                                    If lCheckProcessInStation_IsAlternative(oWorkplace, oProc) Then
                                        bUsable = lCheckProcessInStation_HeightLevel(oProc, oStation1)
                                        If bUsable Then
                                            oWorkplaceAssignment = New CD_WorkPlaceAssignment
                                            oWorkplaceAssignment.oWorkplace = oWorkplace
                                            oWorkplaceAssignment.oProcess = oProc
                                            oWorkplaceAssignment.eContainerAreaSide = eBorderSide
                                            oWorkplaceAssignment.dGapTime = Math.Round(Gap, 5)
                                            If Start < 0 Then Call gDebugStop()
                                            oWorkplaceAssignment.dStartTime = Math.Round(Start, 5)
                                            oUsability.collWorkPlaceAssignment.AddReference(oWorkplaceAssignment)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next oWorkplace
        End If

        oCCallStack.RemoveLast()
    End Sub

    ''' <summary>
    ''' Runs DoAutomaticBalancing for a product variant once for each of its processes that has no
    ''' workplace. er1 keeps only the result of the last call. The message therefore appears only
    ''' when at least one call ran and the last one returned RV_TRUE, and that same result is
    ''' returned.
    ''' </summary>
    Public Function BalanceUnbalancedProcesses() As enumReturnValue
        Dim er1 As enumReturnValue = enumReturnValue.RV_TRUE

        ' prevent deletion of empty stations during balancing because processed jobs are going to be balanced to this existing
        ' station if automatic balancing was executed before. Thise consequent assignment of x processes to 1 station would
        ' be very unwanted behaviour
        Dim bDeleteEmptyStationsValue As Boolean = oGlobalSettings.bDeleteEmptyStationsValue
        Dim oProcess As CD_Process
        Dim bBalancingWasMade As Boolean = False

        oGlobalSettings.bDeleteEmptyStationsValue = False

        For Each oProdutVar As CD_ProductVariant In oCDAta.colProductVariant
            For Each oProcess In oProdutVar.collProcessGraph
                If oProcess.oWorkplace Is Nothing Then
                    er1 = DoAutomaticBalancing(False, oProdutVar, False, True)
                    bBalancingWasMade = True
                End If
            Next
        Next

        If bBalancingWasMade Then
            If er1 = enumReturnValue.RV_TRUE Then

                MsgBox(TT("Unbalanced processes were found.") & vbNewLine & TT("These processes were balanced into (a) new station(s)."))
            End If
        End If

        ' Restores the setting saved before the loops.
        oGlobalSettings.bDeleteEmptyStationsValue = bDeleteEmptyStationsValue
        Return er1
    End Function

    ''' <summary>
    ''' A process fits an ST_NOTHING station whatever its kind. Otherwise automatic processes need
    ''' ST_AUTO and manual ones need ST_MANU. Example: a manual process in an ST_AUTO station gives
    ''' False.
    ''' </summary>
    Private Function lCheckProcessInStation_StationType(ByRef oProcess As CD_Process, ByRef oStation As CD_Station) As Boolean
        oCCallStack.Add("lCheckProcessInStation_StationType")


        If (oProcess.bAuto And oStation.Processtype = enumStationType.ST_AUTO) Then
            lCheckProcessInStation_StationType = True
        ElseIf Not (oProcess.bAuto) And (oStation.Processtype = enumStationType.ST_MANU) Then
            lCheckProcessInStation_StationType = True
        ElseIf oStation.Processtype = enumStationType.ST_NOTHING Then
            lCheckProcessInStation_StationType = True
        Else
            lCheckProcessInStation_StationType = False
        End If

        oCCallStack.RemoveLast()
    End Function

    ''' <summary>
    ''' Processes without station linkage fit any station. With a linkage, the number from
    ''' GetStationNumber(True) is compared with lStatFrom and lStatTo. A station below lStatFrom
    ''' gives False, while one inside the range or beyond lStatTo gives True. Example: range 3 to 5
    ''' rejects station 2 and accepts stations 4 and 7.
    ''' </summary>
    Private Function lCheckProcessInStation_StationsLinkage(ByRef oProcess As CD_Process, ByRef oActualStation As CD_Station) As Boolean

        If oProcess.HasStationLinkeage Then

            If oProcess.lStatFrom > oActualStation.GetStationNumber(True) Then
                lCheckProcessInStation_StationsLinkage = False
            ElseIf oProcess.lStatFrom <= oActualStation.GetStationNumber(True) And oProcess.lStatTo >= oActualStation.GetStationNumber(True) Then
                lCheckProcessInStation_StationsLinkage = True
            ElseIf oProcess.lStatTo < oActualStation.GetStationNumber(True) Then
                lCheckProcessInStation_StationsLinkage = True
            Else
                Call gDebugStop()
            End If
        Else
            lCheckProcessInStation_StationsLinkage = True
        End If
    End Function

    ''' <summary>
    ''' Checks every process of every product variant against the station capacity. Gesamtzeit is
    ''' cycle time × iMaxKap − way time − rWegezeitRed × (iMaxKap − 1), rounded to 5 decimals.
    ''' Example: cycle 2, iMaxKap 3, way time 0.5 and reduction 0.1 give 6 − 0.5 − 0.2 = 5.3 min.
    ''' With iMaxKap 1 the reduction term drops out. The first process longer than the capacity ends
    ''' the check with False.
    ''' </summary>
    Public Function IsTimeOK(ByVal dCycleTime As Double, ByVal dWayTime As Double, ByVal rWegezeitRed As Double, ByVal iMaxKap As Short) As Boolean
        Dim Gesamtzeit As Double
        Gesamtzeit = System.Math.Round(dCycleTime * iMaxKap - dWayTime - rWegezeitRed * (iMaxKap - 1), 5)


        Dim sMessage As String


        For Each oProdutVar As CD_ProductVariant In oCDAta.colProductVariant

            For Each oProcess As CD_Process In oProdutVar.collProcessGraph
                If System.Math.Round(oProcess.dTime, 5) > (Gesamtzeit) Then
                    sMessage = TT("Balancing is impossible!") & vbNewLine
                    sMessage &= gFPrint(TT("The average process time of at least one job exceeds the admissible station capacity (%1min)"), Gesamtzeit) & vbNewLine & vbNewLine
                    sMessage &= gFPrint(TT("(Process: %1 (No. %2), %3 min)"), Trim(oProcess.sName), oProcess.sNR, oProcess.dTime)
                    MsgBox(sMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    IsTimeOK = False
                    Exit Function
                ElseIf System.Math.Round(oProcess.dTime, 5) < oProcess.dTotalTimeAlternativeProcs Then
                    'Zeit zu gering. Alternativebearbeitungszeit zu hoch.
                    If System.Math.Round(oProcess.dTotalTimeAlternativeProcs, 5) > (Gesamtzeit) Then
                        ' Here the summed time of the alternatives exceeds both the process's own
                        ' time and the capacity, and the user decides. "Yes" sets
                        ' dTotalTimeAlternativeProcs of the process and of each alternative to its
                        ' own dTime and returns True; "No" returns False. Either way the function
                        ' returns at once, so later processes are not checked in this call.
                        sMessage = TT("Consistency violation during automatic balancing!") & vbNewLine & vbNewLine
                        sMessage &= gFPrint(TT("The Process time sum of alternative processes exceeds the admissible station capacity (%1min)"), Gesamtzeit) & vbNewLine
                        sMessage &= gFPrint(TT("Process: %1 (No. %2), %3 min"), Trim(oProcess.sName), oProcess.sNR, oProcess.dTotalTimeAlternativeProcs) & vbNewLine & vbNewLine
                        sMessage &= gFPrint(TT("Would you like continue automatic balancing?"))
                        IsTimeOK = (MsgBox(sMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, TT("Consistency violation during automatic balancing")) = MsgBoxResult.Yes)

                        If IsTimeOK Then
                            IsTimeOK = True

                            oProcess.dTotalTimeAlternativeProcs = oProcess.dTime
                            ' Wert für alle Alternativen aktualisieren
                            For Each oActProc As CD_Process In oProcess.GetAlternativeProc()
                                oActProc.dTotalTimeAlternativeProcs = oActProc.dTime
                            Next

                        Else
                            IsTimeOK = False
                        End If
                        Exit Function
                    End If
                End If
            Next
        Next

        IsTimeOK = True

    End Function
    ''' <summary>
    ''' Compares container and shelf sizes, divided by 1000 into the metre values shown in the
    ''' messages, with dStationsLaenge and dMatStreifenBreite. A process's length comes from its
    ''' container bunch. A container that is too long but fits the width only warns, at most once
    ''' per call. A container or shelf wider than the strip shows an error and returns False at
    ''' once.
    ''' </summary>
    Public Function IsSpaceOK(ByVal dStationsLaenge As Double, ByVal dMatStreifenBreite As Double, Optional bSuppressMaterialMessage As Boolean = False) As Boolean

        Dim oProcess As CD_Process
        Dim dContainerLength As Double
        Dim dContainerWidth As Double
        Dim oMatRel As CD_MaterialRelation
        Dim sHead As String
        Dim oShelfMatRel As CD_Shelf

        'The width of the container can be smaller than the length(roll-container).

        For Each oProdutVar As CD_ProductVariant In oCDAta.colProductVariant

            For Each oProcess In oProdutVar.collProcessGraph

                dContainerLength = oProcess.oContainerBunch.GetLength() / 1000
                dContainerWidth = 0

                ' For relations on the logistics or new-assembly tab, the widest material
                ' container is kept, compared in the stored unit and hence the * 1000. A relation
                ' without a container resets the width to 0, and other container relations
                ' overwrite it with their total width, so the result depends on relation order.
                For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
                    If oMatRel.bIsContainer() Then

                        If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Or oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGENEW Then
                            If Not oMatRel.oMaterial.oContainer Is Nothing Then
                                If oMatRel.oMaterial.oContainer.pGeometry.Width > dContainerWidth * 1000 Then
                                    dContainerWidth = oMatRel.oMaterial.oContainer.pGeometry.Width / 1000
                                End If
                            Else
                                dContainerWidth = 0
                            End If
                        Else
                            dContainerWidth = oMatRel.GetTotalWidth / 1000
                        End If
                    End If
                Next

                If dContainerLength > dStationsLaenge And dContainerWidth <= dMatStreifenBreite Then
                    If Not bSuppressMaterialMessage Then
                        sHead = TT("Warning: Overlapping material areas will occur. ") & vbNewLine
                        sHead = sHead & gFPrint(TT("because the required material area of at least one process is greater than the material area of the station.")) & vbNewLine
                        sHead = sHead & gFPrint(TT("Please check the result of the automatic balancing by using the consistency check (Ctrl+K).")) & vbNewLine & vbNewLine
                        sHead = sHead & gFPrint(TT("(Process: %1 (No. %2), %3m * %4m)"), Trim(oProcess.sName), Trim(oProcess.sNR), dContainerLength, dContainerWidth)

                        MsgBox(sHead, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    End If

                    ' Length overflow with a fitting width is only a warning, shown once; later
                    ' processes and the shelves are still checked.
                    bSuppressMaterialMessage = True
                    ' Skipping the width test loses nothing here, because this branch is only
                    ' taken when the width already fits.
                    Continue For
                End If

                'Container hat grössere Breite als der Stationsstreifen!

                If dContainerWidth > dMatStreifenBreite Then
                    sHead = TT("The depth of one container is larger than the width of the material area of the station!") & vbNewLine & TT("Please adopt the station data according to the size of the container.") & vbNewLine & gFPrint(TT("(Process: %1 (No. %2), %3m * %4m)"), Trim(oProcess.sName), Trim(oProcess.sNR), dContainerLength, dContainerWidth)
                    MsgBox(sHead, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    Return False
                End If
            Next

        Next

        'Ablageregale 
        dContainerWidth = 0
        ' Each shelf is checked by the total width of its oFatherMatRel, walking collShelves by
        ' 1-based index.
        For e5i1 As Int32 = 1 To oCDAta.collShelves.Count
            oShelfMatRel = oCDAta.collShelves.Item(e5i1)

            dContainerWidth = oShelfMatRel.oFatherMatRel.GetTotalWidth / 1000

            If dContainerWidth > dMatStreifenBreite Then
                sHead = TT("The depth of a shelf is greater than the width of the material area of the station!") & vbNewLine & TT("Please adopt the station data according to the size of the container.") & vbNewLine & gFPrint(TT("(Shelf: %1)"), oShelfMatRel.sName)
                MsgBox(sHead, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                oShelfMatRel = Nothing
                Return False
            End If
        Next

        oShelfMatRel = Nothing

        Return True
    End Function

End Class
