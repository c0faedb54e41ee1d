' Aggregates balancing figures over all product variants and checks whether the project filter
' used at save time still matches the current one. The totals, efficiency and capacity functions
' each form a sum over the variant collection, weighted by each variant's dWeight, and
' GetDataForALBStatusBar combines them into the status bar values. Several lookups find processes
' with the same real OID in other variants, or find a variant by its sequence number. The filter
' code reads a saved string of '@'-separated items, and the private helpers turn project
' attributes into filter text.
Option Strict Off
Option Explicit On

Imports Lassalle.Flow

Partial Friend Class CD_Data
	Implements _CDDataObject
	
	'Compute total net time for the whole balancing
	Function GetTotalNetTimeForAllModel(ByVal eTimeType As enumTimeSumType, ByVal bOnlyValueAdding As Boolean) As Double
		
		Dim dResult As Double
		
		Dim oPV As CD_ProductVariant
		
		dResult = 0
		
		For	Each oPV In oCDAta.colProductVariant
			' Each variant's net time is scaled by its weight. For example, weights 0.6 and 0.4
			' with net times 50 and 30 give 30 + 12 = 42.
			dResult = dResult + oPV.GetTotalNetTime(eTimeType, bOnlyValueAdding) * oPV.dWeight
		Next oPV
		
		GetTotalNetTimeForAllModel = dResult
		
	End Function
	
	Function GetEfficiency(ByVal eTimeType As enumTimeSumType, ByVal bOnlyValueAdding As Boolean) As Double
		
		Dim dResult As Double
		
		Dim oPV As CD_ProductVariant
		
		dResult = 0
		
		For	Each oPV In m_colProductVariant
			' Uses the same weighting as the total net time, so the result is a weighted average
			' only when the variant weights add up to one. The True argument is passed on to every
			' variant's own efficiency calculation.
			dResult = dResult + oPV.GetEfficiency(eTimeType, bOnlyValueAdding, True) * oPV.dWeight
		Next oPV
		
		GetEfficiency = dResult
		
	End Function
	
	'Compute capacity time for the whole balancing
	Function GetCapacityTime() As Double
		
        Dim dlocCapString As Double
		Dim oPV As CD_ProductVariant
		
        dlocCapString = 0
        For Each oPV In m_colProductVariant
            ' Capacity is weighted per variant in the same way as net time, so the two can be
            ' subtracted to give idle time in the status bar.
            dlocCapString = dlocCapString + oPV.GetCapacityTime(True) * oPV.dWeight
        Next oPV
		
        GetCapacityTime = dlocCapString
		
	End Function
	
	Public Sub GetDataForALBStatusBar(ByRef iTotalNumberOfWorkers As Integer, ByRef dEfficiency As Double, ByRef dWork As Double, ByRef dValueAdding As Double, ByRef dNonValueAdding As Double, ByRef dUtilization As Double, ByRef dIdleTime As Double)
		
		oCCallStack.Add("CD_Data.GetDataForALBStatusBar")
		
		On Error GoTo ErrorHandler
		
		' The outputs are ByRef, so work and worker count are reset before anything that could
		' fail. If an error occurs early, the caller still sees zero for these two values.
		dWork = 0
		iTotalNumberOfWorkers = 0
		
		' The view mode chooses between maximum-car and weighted time sums. All four figures are
		' computed with the same sum type so that they stay comparable.
		If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then
            dUtilization = GetEfficiency(enumTimeSumType.TST_MAXCAR, True)
            dEfficiency = GetEfficiency(enumTimeSumType.TST_MAXCAR, False)
            dWork = GetTotalNetTimeForAllModel(enumTimeSumType.TST_MAXCAR, False)
            dValueAdding = GetTotalNetTimeForAllModel(enumTimeSumType.TST_MAXCAR, True)
        Else
            dUtilization = GetEfficiency(enumTimeSumType.TST_WEIGHTED, True)
            dEfficiency = GetEfficiency(enumTimeSumType.TST_WEIGHTED, False)
            dWork = GetTotalNetTimeForAllModel(enumTimeSumType.TST_WEIGHTED, False)
            dValueAdding = GetTotalNetTimeForAllModel(enumTimeSumType.TST_WEIGHTED, True)
        End If
		
		' Idle time is capacity minus work, and non-value-adding time is work minus value-adding
		' time. For example, capacity 100, work 80 and value-adding 60 give 20 idle and 20
		' non-value-adding.
		dIdleTime = GetCapacityTime - dWork
        dNonValueAdding = dWork - dValueAdding

        iTotalNumberOfWorkers = GetTotalWorkerNumber()
		
' Normal execution also runs on into this label. Err.Number is zero in that case, so nothing is
' reported, and the call-stack entry is popped on both paths.
ErrorHandler: 
        If Err.Number Then gReportError("CD_Data.GetDataForALBStatusBar", Err.Number, Err.Description)
		
		oCCallStack.RemoveLast()
		
	End Sub
	
	
	
	Public Overloads Function IsProcsOIDInOtherProductVariantsExisting(ByVal sOIDReal As String, ByVal oNewPV As CD_ProductVariant) As Boolean
        Dim oProc As CD_Process

        ' Same-OID processes are collected from every variant except oNewPV.
        Dim oSameProc As CD_ProcessColl = oCDAta.GetSameProcesses(sOIDReal, oNewPV)

        For Each oProc In oSameProc
            ' Returns True as soon as one matching process has an OID that IsSameProcID does not
            ' recognise. Returns False when there are no matches, or when every match carries such
            ' an ID.
            If oCDataMan.IsSameProcID(oProc.sOID) = False Then Return True
        Next oProc

        Return False
    End Function

	'Check if the current process ID exists in other variants
	'for UnitTest("AL-Prozess ID muss eindeutig sein-AendernMitSetNewProcIDTest")
	Public Overloads Function IsSameProcInOtherProductVariants(ByVal sOIDReal As String, ByRef oPV As CD_ProductVariant) As Boolean
		Dim oFoundPV As CD_ProductVariant
		Dim oProc As CD_Process
		Dim bExists As Boolean = False

        For Each oFoundPV In m_colProductVariant
            ' Variants are compared by sOID, so the passed variant itself is skipped. The search
            ' stops at the first process in another variant whose sOIDReal matches.
            If oFoundPV.sOID <> oPV.sOID Then
                'search all processes in the active product variant and compare OIDReal
                For Each oProc In oFoundPV.collProcessGraph
                    If oProc.sOIDReal = sOIDReal Then
                        bExists = True
                        Return bExists
                    End If
                Next oProc
            End If
        Next oFoundPV

        Return bExists
    End Function

	'Return a collection with same processes in other product variants
	'UnitTest("AL-Prozess ID muss eindeutig sein-AendernMitSetNewProcIDTest")
	Function GetSameProcesses(ByVal sOIDReal As String, ByRef oPV As CD_ProductVariant) As CD_ProcessColl
		Dim oFoundPV As CD_ProductVariant
		Dim oProc As CD_Process
		
		GetSameProcesses = New CD_ProcessColl
		
        For Each oFoundPV In m_colProductVariant
            If oFoundPV.sOID <> oPV.sOID Then
                'search all processes in the active product variant and compare OIDReal
                For Each oProc In oFoundPV.collProcessGraph
                    If oProc.sOIDReal = sOIDReal Then
                        ' Every match is added, not only the first. When there are no matches, the
                        ' caller gets an empty collection rather than Nothing.
                        GetSameProcesses.AddReference(oProc, -1, False)
                    End If
                Next oProc
            End If
        Next oFoundPV
		
	End Function
	
	
	Function GetNewProductVariantNumber() As Integer
		'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
		'Target: Use GetNewProductVariantNumber after filling all PV from the parts
		'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
		
		Static lSequenceMax As Integer
		Static bChecked As Boolean
		Dim oPV As CD_ProductVariant
		
        ' Both statics persist between calls on this object. Only the first call scans the
        ' variants, and later calls just increment without rescanning. For example, sequence
        ' numbers 1, 3, 2 make the scan return 4, and the next call returns 5.
        If bChecked = False Then
            For Each oPV In colProductVariant
                If lSequenceMax <= oPV.lSequenceNumber Then lSequenceMax = oPV.lSequenceNumber + 1
            Next oPV
            ' With no variants, or only sequence numbers below zero, the counter stays 0 and
            ' numbering starts at 1.
            If lSequenceMax = 0 Then lSequenceMax = 1
            bChecked = True
        Else
            lSequenceMax = lSequenceMax + 1
        End If
		
		GetNewProductVariantNumber = lSequenceMax
		
	End Function
	
	Function GetProductVariantByNumber(ByRef lSequenceNubmer As Integer) As CD_ProductVariant
		Dim oPV As CD_ProductVariant
		
        ' Returns the first variant with a matching sequence number. If none matches, the result
        ' stays Nothing.
        For Each oPV In m_colProductVariant
            If oPV.lSequenceNumber = lSequenceNubmer Then
                GetProductVariantByNumber = oPV
                Exit For
            End If
        Next oPV
		
	End Function
	
	Function GetSameProcess(ByRef sOID As String, ByRef lPVSequenceNumber As Integer) As CD_Process
		'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
		'Target: for UnitTest("AL-Prozess ID muss eindeutig sein-AendernMitSetNewProcIDTest")
		'~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
		Dim oProc As CD_Process
		Dim oPV As CD_ProductVariant
		Dim sProcID As String
		
        ' sOID is ByRef, so when it is a temporary same-process ID, the caller's variable is
        ' replaced by the resolved OID.
        If oCDataMan.IsSameProcID(sOID) Then sOID = oCDataMan.GetOIDOfSameProcTempID(sOID)

        oPV = GetProductVariantByNumber(lPVSequenceNumber)
		'search all processes in the active product variant
        For Each oProc In oPV.collProcessGraph
            ' Each process OID is resolved in the same way before the comparison, so a temporary
            ' ID and its real OID count as equal. The result is Nothing when nothing matches.
            If oCDataMan.IsSameProcID(oProc.sOID) Then
                sProcID = oCDataMan.GetOIDOfSameProcTempID(oProc.sOID)
            Else
                sProcID = oProc.sOID
            End If
            If sOID = sProcID Then
                GetSameProcess = oProc
                Exit For
            End If
        Next oProc
		
	End Function
	
	Private Function lGetCalcModelFilter(ByRef iSep As Short) As String
		
		Dim oCMO As ERGOPLANDOIMPLLib.DOProjectRoot
		Dim sOID As String
		
		' Takes item iSep of the saved '@'-separated filter string.
		sOID = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", iSep)
		If Len(sOID) > 0 Then
			' Values starting with "$id$" are object IDs. They are looked up and shown by their
			' "name" attribute, and the raw ID is kept if the lookup returns nothing.
			If Left(sOID, 4) = "$id$" Then
				oCMO = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(sOID)
				If IsSomethingBDO(oCMO) Then
					sOID = oCMO.GetAttribute("name")
				End If
			End If
		End If
		
		lGetCalcModelFilter = sOID
	End Function
	
	Public Function IsProjectFilterSettingsNotChanged(Optional ByRef bSilent As Boolean = False) As Boolean
		' Kept between calls on this object, so the mismatch message is shown at most once per
		' object.
		Static bStopAskingQuestions As Boolean
		Dim HasCondFilter As Object
		Dim CheckAttribCondFilter As Object
		Dim HasAttribCondFilter As Object
		Dim iIndex As Short
        Dim SR As String
        Dim SR_EffDateBeginn As String
        Dim SR_EffDateEnd As String
        Dim SR_DATA As String
        Dim sSettings As String
        Dim sFilterItem As String
		Dim I As Short
		Dim oProj As ERGOPLANDOIMPLLib.DOProjectRoot
		Dim iMaxCondFiltCnt As Short
		
		oCCallStack.Add("CD_Data::CheckProjectFilterSettings")
		
        Dim sCurrentFilter As String = ConvertCurrentFilter2SingleFilters(False)

        ' A new balancing always counts as unchanged. Otherwise the result depends on an exact
        ' string match between the current filter and the saved one.
        If oCDAta.IsNewBalancing() OrElse sCurrentFilter = sLineBalancingFilter Then
            IsProjectFilterSettingsNotChanged = True
        Else
            IsProjectFilterSettingsNotChanged = False
        End If
		
		Dim aCondFilter(1, 1) As String
		' The message is built only for a mismatch that has not been reported yet and was not
		' requested silently. The return value is already set before this point, whatever path
		' follows.
		If Not IsProjectFilterSettingsNotChanged And Not bStopAskingQuestions And Not bSilent Then
			SR = TT("The balancing was saved with other filters. Save is not possible!") & vbCrLf & vbCrLf & TT("Filter settings of the balancing:")
			
			' With fewer than 16 items the string cannot be split into the fields read below, so
			' the raw string is shown instead. The call-stack entry is popped here because Exit
			' Function skips the pop at the end.
			If oCMPASupport.gGetStringItemNo(sLineBalancingFilter, "@") < 16 Then
				MsgBox(SR & vbCrLf & sLineBalancingFilter, MsgBoxStyle.Exclamation)
                bStopAskingQuestions = True
				oCCallStack.RemoveLast()
				Exit Function
			End If
			
			'Effektivitätsdatum BEGIN
			SR_EffDateBeginn = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 1)
			If Len(SR_EffDateBeginn) > 0 Then
				' Saved dates use a month-day-year layout with a four-digit year, as written by
				' lGetFilterValue. The last four characters give the year, the first two the
				' month, and characters 4 and 5 the day.
				HasCondFilter = DateSerial(Right(SR_EffDateBeginn, 4), Left(SR_EffDateBeginn, 2), CInt(Mid(SR_EffDateBeginn, 4, 2)))
                sSettings = sSettings & vbCrLf & TT("Effectivity begin date: ") & FormatDateTime(CDate(HasCondFilter), DateFormat.ShortDate)
			End If
			
            'Effektivitätsdatum ENDE
			SR_EffDateEnd = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 2)
			If Len(SR_EffDateEnd) > 0 Then
                CheckAttribCondFilter = DateSerial(Right(SR_EffDateEnd, 4), Left(SR_EffDateEnd, 2), CInt(Mid(SR_EffDateEnd, 4, 2)))
                sSettings = sSettings & vbCrLf & TT("Effectivity end date: ") & FormatDateTime(CDate(CheckAttribCondFilter), DateFormat.ShortDate)
			End If
			
			'Verfeinerte Effektivität
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 3)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Enhanced effectivity: ") & sFilterItem
			End If
			
			'Datum aus der Effektivität
			SR_DATA = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 4)
			If Len(SR_DATA) > 0 Then
                HasAttribCondFilter = DateSerial(Right(SR_DATA, 4), Left(SR_DATA, 2), CInt(Mid(SR_DATA, 4, 2)))
				sSettings = sSettings & vbCrLf & TT("Effectivity data: ") & FormatDateTime(CDate(HasAttribCondFilter), DateFormat.ShortDate)
			End If
			
			'Filter Prozess
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 5)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter process:") & sFilterItem
			End If
						
			'Filter Produkt
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 6)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter product:") & sFilterItem
			End If
			
			'Filter Ressource
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 7)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter resource: ") & sFilterItem
			End If
			 
			'Filter Tailnummer
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 8)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter tail number:") & sFilterItem
			End If
			
			'Filter Label
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 9)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter label: ") & sFilterItem
			End If
			
			' Items 10 to 13 may hold object IDs, so they go through lGetCalcModelFilter to show
			' names instead of raw IDs.
			sFilterItem = lGetCalcModelFilter(10)

			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter process:") & sFilterItem
			End If
			
			sFilterItem = lGetCalcModelFilter(11)

			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter resource: ") & sFilterItem
			End If
			
			sFilterItem = lGetCalcModelFilter(12)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Filter product:") & sFilterItem
			End If

			sFilterItem = lGetCalcModelFilter(13)
			If Len(sFilterItem) > 0 Then
				sSettings = sSettings & vbCrLf & TT("Enhanced effectivity: ") & sFilterItem
			End If
			
			'Attribute filter
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 14)
			If Len(sFilterItem) > 0 Then
				' lAttributeCondFilter2UI fills iMaxCondFiltCnt with the number of conditions, one
				' array row per condition.
				aCondFilter = lAttributeCondFilter2UI(sFilterItem, iMaxCondFiltCnt, iIndex)

                Dim iLP As Short
                sFilterItem = ""
                For iLP = 0 To iMaxCondFiltCnt - 1
                    sFilterItem &= CStr(iLP + 1) & ") " & aCondFilter(iLP, 0) & ": " & aCondFilter(iLP, 1) & " "
                    ' Column 3 holds the count of values, which start at column 5. Column 2 is
                    ' written before each value and column 4 between values. For example, a count
                    ' of 2 produces col2 col5 col4 col2 col6.
                    iIndex = CShort(aCondFilter(iLP, 3)) - 1
                    For I = 0 To iIndex
                        sFilterItem &= aCondFilter(iLP, 2) & " " & aCondFilter(iLP, I + 5) & " "
                        If I < iIndex Then sFilterItem &= aCondFilter(iLP, 4) & " "
                    Next I
                    sFilterItem &= vbCrLf
                Next iLP
                sSettings = sSettings & vbCrLf & vbCrLf & CStr(iMaxCondFiltCnt) & TT(" Attribute filter: ") & vbCrLf & sFilterItem
            End If

			
			'Planungszustand des aktuellen Anwenders
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 15)
			If Len(sFilterItem) > 0 Then
				' Items 15 and 16 are object IDs, shown by the "name" of the object found. If the
				' lookup returns nothing, the line is omitted.
				oProj = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(sFilterItem)
				If IsSomethingBDO(oProj) Then
					sSettings = sSettings & vbCrLf & TT("Planning state for actual user: ") + oProj.GetAttribute("name")
				End If
			End If
			
			'Planungszustand für alle anwender
			sFilterItem = oCMPASupport.gGetStringItem(sLineBalancingFilter, "@", 16)
			If Len(sFilterItem) > 0 Then
				oProj = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(sFilterItem)
				If IsSomethingBDO(oProj) Then
					sSettings = sSettings & vbCrLf & TT("Planning state for all users: ") + oProj.GetAttribute("name")
				End If
			End If
			
			MsgBox(SR & sSettings, MsgBoxStyle.Exclamation)
            bStopAskingQuestions = True
		End If
		
		oCCallStack.RemoveLast()
		
	End Function
	
	
    Private Function lGetAttrVal(ByVal sAttrib As String, Optional ByRef bMightBePointer As Boolean = False) As Object

        Dim oProj As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim CheckAttribCondFilter As Object = Nothing
        Dim oLRDC As ERGOPLANDOIMPLLib.DOProjectRoot


        ' Errors are suppressed so that a missing or unreadable attribute leads to an empty value
        ' instead of an exception.
        oLRDC = oCDataMan.oCE5_Client.oBDO_Project
        On Error Resume Next
        CheckAttribCondFilter = oLRDC.GetAttribute(sAttrib)
        ' An object-typed value is treated as a reference: the object is kept and the text value
        ' is cleared.
        If VarType(CheckAttribCondFilter) = VariantType.Object Then
            oProj = CheckAttribCondFilter
            CheckAttribCondFilter = ""
        End If
        If Err.Number Then
            CheckAttribCondFilter = ""
            ' When the plain read fails and the caller allows a reference, the error is cleared
            ' and the attribute is read again into the object variable.
            If bMightBePointer Then
                Err.Clear()
                oProj = oLRDC.GetAttribute(sAttrib) 'Try for a pointer
            End If
        End If
        On Error GoTo 0

        ' When an object was obtained, its "OID" attribute becomes the returned value.
        If IsSomethingBDO(oProj) Then
            CheckAttribCondFilter = oProj.GetAttribute("OID")
        End If

        lGetAttrVal = CheckAttribCondFilter
    End Function
	
    Private Function lGetFilterValue(ByVal sAttrib As String, ByRef sObjectID As String, Optional ByRef bMightBePointer As Boolean = False) As String
        On Error GoTo ErrorHandler

        Dim CheckAttribCondFilter As Object
        Dim E As Short
        CheckAttribCondFilter = lGetAttrVal(sAttrib, bMightBePointer)

        ' E records the last step reached and is included in the error report, which shows which
        ' conversion failed.
        E = 1
        If IsDate(CheckAttribCondFilter) Then
            'Datum
            E = 2

            Dim d As DateTime = CDate(CheckAttribCondFilter)
            Dim shortY As Short = CShort(Year(d))
            Dim shortM As Short = CShort(Month(d))
            Dim shortD As Short = CShort(DateAndTime.Day(d))

            Dim sDay, sMonth As String

            ' Day and month are zero-padded to two digits. For example, month 3 and day 7 give
            ' "03-07-" followed by the year, which is the layout parsed back in
            ' IsProjectFilterSettingsNotChanged.
            sDay = CStr(IIf(shortD < 10, "0" & CStr(shortD), CStr(shortD)))
            sMonth = CStr(IIf(shortM < 10, "0" & CStr(shortM), CStr(shortM)))
            ' A year of 1899 yields an empty string, so such a date is not stored as a filter
            ' value.
            If shortY = 1899 Then Return "" 'Dont store
            lGetFilterValue = sMonth & "-" & sDay & "-" & shortY 'iso
        ElseIf IsArray(CheckAttribCondFilter) Then
            'Multi Auswahl
            E = 3
            ' Array values, which are multiple selections, are encoded by
            ' lAttributeCondFilter2String.
            lGetFilterValue = lAttributeCondFilter2String(CheckAttribCondFilter)
        Else
            'Text like num values
            E = 4
            ' Only error, decimal, byte, boolean, string or numeric values are converted with
            ' CStr. Any other type yields an empty string.
            If VarType(CheckAttribCondFilter) = VariantType.Error _
            Or VarType(CheckAttribCondFilter) = VariantType.Decimal _
            Or VarType(CheckAttribCondFilter) = VariantType.Byte _
            Or VarType(CheckAttribCondFilter) = VariantType.Boolean _
            Or VarType(CheckAttribCondFilter) = VariantType.String _
            Or IsNumeric(CheckAttribCondFilter) Then
                lGetFilterValue = CStr(CheckAttribCondFilter)
            Else
                lGetFilterValue = ""
            End If
        End If

        ' When references are allowed, a "$id$" value is moved into sObjectID and the returned
        ' filter text becomes empty. The caller therefore receives either text or an object ID.
        If bMightBePointer And Left(lGetFilterValue, 4) = "$id$" Then
            'Pointer
            E = 5
            sObjectID = lGetFilterValue
            lGetFilterValue = ""
        End If

ErrorHandler:
        If Err.Number Then
            gReportError("lGetFilterValue Step: " & CStr(E) & " " & sAttrib, Err.Number, Err.Description)
        End If
    End Function
	
	
    Private Function lGetPTName(ByRef sPTUUid As String) As String

        On Error GoTo ErrorHandler

        ' The input is returned unchanged when no type matches or an error stops the search.
        lGetPTName = sPTUUid

        Dim oLRDC As ERGOPLANDOIMPLLib.DOProjectRoot

        oLRDC = oCDataMan.oCE5_Client.oBDO_Project
        Dim oLRDCPT As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oPT As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oRT As EPIPDCLIENTLib.IEnumBaseDataObject

        ' Searches the "ergoplantype" children of the project's "ergoplantypeset" one at a time
        ' with GetSingleNext. It returns the "name" of the first child whose "configtypename"
        ' equals sPTUUid.
        oLRDCPT = oLRDC.GetAttribute("ergoplantypeset")
        oRT = oLRDCPT.GetChildren("ergoplantype")
        If Not oRT Is Nothing Then
            oPT = oRT.GetSingleNext
            Do While Not oPT Is Nothing
                If oPT.GetAttribute("configtypename") = sPTUUid Then
                    Return oPT.GetAttribute("name")
                End If
                oPT = oRT.GetSingleNext
            Loop
        End If


ErrorHandler:
        If Err.Number Then gReportError("lGetPTName", Err.Number, Err.Description)

    End Function
End Class
