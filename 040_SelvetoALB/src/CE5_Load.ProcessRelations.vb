' Loads the relations that start at one process from the neutral model into the ALB data object.
' Each loader fetches the process's neutral-model object through m_oParent.oQueryMachine, walks
' its children of one relation type, and resolves both ends to loaded CD_Process objects. Only
' relations whose two ends are both loaded become ALB relations. A relation from a process to
' itself (or, for alike relations, between processes of the same variant) goes to a delete helper
' instead. A last routine builds a process's code rule from the products it uses.
Option Strict Off
Option Explicit On

Imports Lassalle.Flow
Imports EPIPDCLIENTLib
Imports SelvetoConnectionPoint = Selveto.ALB.modMain.Connectionpoint
Imports SelvetoRelation = Selveto.ALB.modMain.enumRelation
Imports ERGOPLANDOIMPLLib

Partial Friend Class CE5_Load
	Implements I_Load

	''' <summary>
	''' Loads must-precede relations for oProcess and marks begin-to-begin ones as multi-man
	''' relations. oConnectedProcs collects every process reached by such a link, and it caps how
	''' many multi-man relations load. A warning is shown at most once per call, and the function
	''' returns True on every path.
	''' </summary>
	Private Function lLoadProcessRelations_PrecAndMehrmann(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant, ByRef oProcess As CD_Process) As Boolean
		Dim bIsIncomingMustPrecedeRelation As Boolean
		Dim bIsOutgoingMustPrecedeRelation As Boolean
		Dim bIsSameCp As Boolean
		Dim bIsMehrmann As Boolean
		Dim bInconsistentRelations As Boolean = False
		' Accumulates across all relations of this call, so the count check below sees every
		' multi-man partner met so far, counting oProcess itself.
		Dim oConnectedProcs As CD_ProcessColl = New CD_ProcessColl
		Dim oConfig As C_Configuration = modMain.oConfig

		Dim enCp1 As Connectionpoint
		Dim enCp2 As Connectionpoint
		Dim bdoProcessProc1 As DOProjectRoot
		Dim bdoProcessProc2 As DOProjectRoot
		Dim oProcRelation As CDR_Process
		Dim oRelations As IEnumBaseDataObject
		Dim oProc1 As CD_Process
		Dim oProc2 As CD_Process
		Dim bdoRelation As DOProjectRoot
		Dim sAttCp1 As String
		Dim sAttCp2 As String
		Dim sOIDRelation As String
		' Attribute names come from configuration, with the given defaults used as fallbacks, and
		' they are read once before the loop.
		sAttCp1 = oConfig.GetAttName(enumConfiguration.PT_PROCESS_MUSTPRECEDE_PROCESS, "connectionpointsource", "connectionpointsource")
		sAttCp2 = oConfig.GetAttName(enumConfiguration.PT_PROCESS_MUSTPRECEDE_PROCESS, "connectionpointtarget", "connectionpointtarget")

		'instance in neutral model, look for outgoing relations
		bdoProcessProc1 = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)
		' bdoProcessProc1 is reused inside the loop for relation ends, which is harmless because
		' the enumeration is already held in oRelations.
		oRelations = bdoProcessProc1.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROCESS_MUSTPRECEDE_PROCESS, "process_mustprecede_process"))
		If Not oRelations Is Nothing Then
			bdoRelation = oRelations.GetSingleNext()
			Do While Not bdoRelation Is Nothing
				bIsIncomingMustPrecedeRelation = False
				bIsOutgoingMustPrecedeRelation = False
				' Inactive relations are skipped completely, so they neither load nor join the
				' multi-man group.
				If CBool(bdoRelation.GetAttribute("isactive")) Then
					sOIDRelation = bdoRelation.GetAttribute("OID")

					'break relation
					bdoProcessProc1 = bdoRelation.GetAttribute("relationobject1")
					bdoProcessProc2 = bdoRelation.GetAttribute("relationobject2")
					' Lookup is limited to oPV, so ends outside this product variant yield Nothing
					' and the relation is not loaded.
					oProc1 = oPV.GetProcessFromRealOID(bdoProcessProc1.GetAttribute("OID"))
					oProc2 = oPV.GetProcessFromRealOID(bdoProcessProc2.GetAttribute("OID"))
					enCp1 = bdoRelation.GetAttribute(sAttCp1)
					enCp2 = bdoRelation.GetAttribute(sAttCp2)

					' Only a begin-to-begin pair with both ends loaded counts as multi-man, and
					' IsItem keeps each process in the group once even if several relations share
					' it.
					If enCp1 = enCp2 And enCp1 = Connectionpoint.CP_BEGIN And IsSomething(oProc1) And IsSomething(oProc2) Then
						bIsOutgoingMustPrecedeRelation = True
						If Not oConnectedProcs.IsItem(oProc1.sOID) Then
							oConnectedProcs.AddReference(oProc1, -1, False)
						End If
						If Not oConnectedProcs.IsItem(oProc2.sOID) Then
							oConnectedProcs.AddReference(oProc2, -1, False)
						End If
					End If
					'the processes must be in the working scope
					If IsSomething(oProc1) And IsSomething(oProc2) Then

						'proc must not be related to itself and
						'the processes must be in the same parallel variant

						If oProc1 Is oProc2 Then
							' A self-relation is handed to the delete helper rather than loaded.
							lLoadProcessRelations_DeleteNeedlessRelation(oProc1, bdoRelation)
						ElseIf oProc1.oProductVariant.lSequenceNumber = oProc2.oProductVariant.lSequenceNumber Then
							' The count is checked for multi-man relations only.
							' Example: oProcess has begin-begin links to B and then C. After B the
							' group holds 2 and the link loads. After C it holds 3, so that link
							' and any later multi-man one are skipped.
							If Not bIsOutgoingMustPrecedeRelation OrElse oConnectedProcs.Count <= 2 Then
								' The ends are passed as oProc2 then oProc1, and the relation kind
								' follows the multi-man flag.
								oProcRelation = oDataObject.AddProcessRelation(sOIDRelation, "", oProc2, oProc1, IIf(bIsOutgoingMustPrecedeRelation, SelvetoRelation.REL_MehrMann, SelvetoRelation.REL_Normalrelation), True)
							Else
								bInconsistentRelations = True
							End If
							'there is a synchro link from another processes or into another process
						Else
							gDebugMsgBox("kann nicht sein, da die oProc1 und oProc2 ja nur in diesem PV gesucht werden...")
						End If
					End If
				End If

				bdoRelation = oRelations.GetSingleNext()
			Loop
			' The flag is checked after the loop, so many skipped relations still produce one
			' message box.
			If bInconsistentRelations Then
				MsgBox(TT("There is a Process with Multiple multi-man relations.") & vbCrLf & TT("Only two multi-man relations in a process group will be loaded in ALB."), MsgBoxStyle.Exclamation, TT("Inconsistent Multi-man Relation"))
			End If
		End If
		Return True
	End Function


	''' <summary>
	''' Loads assembly relations for oProcess, treating relationobject1 as the assembly parent and
	''' relationobject2 as the child. Self-relations go to the delete helper, and pairs within the
	''' same variant sequence become assembly relations. The function returns True on every path.
	''' </summary>
	Private Function lLoadProcessRelations_ProcessAssemblyProcess(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant, ByRef oProcess As CD_Process) As Boolean

		Dim oConfig As C_Configuration = modMain.oConfig
		Dim bIsActive As Boolean
		Dim bIsCpSame As Boolean
		Dim bIsOutgoingMustPrecedeRelation As Boolean
		Dim enCp1 As Connectionpoint
		Dim enCp2 As Connectionpoint
		Dim bdoProcess1 As DOProjectRoot
		Dim bdoProcess2 As DOProjectRoot
		Dim oProcRelation As CDR_Process
		Dim oRelations As IEnumBaseDataObject
		Dim oAssyParentProc As CD_Process
		Dim oAssyChildProc As CD_Process
		Dim bdoRelation As DOProjectRoot
		Dim sAttCp1 As String
		Dim sAttCp2 As String
		Dim sOIDRelation As String

		sAttCp1 = oConfig.GetAttName(enumConfiguration.PT_PROC_ASSEMBLY_PROC, "connectionpointsource", "connectionpointsource")
		sAttCp2 = oConfig.GetAttName(enumConfiguration.PT_PROC_ASSEMBLY_PROC, "connectionpointtarget", "connectionpointtarget")

		bdoProcess1 = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)
		' Unlike the must-precede loader, a relation here is loaded whatever its connection points
		' are.
		oRelations = bdoProcess1.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_ASSEMBLY_PROC, "proc_assembly_proc"))
		If Not oRelations Is Nothing Then
			bdoRelation = oRelations.GetSingleNext()
			Do While Not bdoRelation Is Nothing
				bIsOutgoingMustPrecedeRelation = False
				bIsCpSame = False
				bIsActive = CBool(bdoRelation.GetAttribute("isactive"))
				If bIsActive Then
					sOIDRelation = bdoRelation.GetAttribute("OID")

					'break relation
					bdoProcess1 = bdoRelation.GetAttribute("relationobject1")
					bdoProcess2 = bdoRelation.GetAttribute("relationobject2")
					' Both ends are looked up only in oPV, so a relation reaching outside this
					' product variant is ignored.
					oAssyParentProc = oPV.GetProcessFromRealOID(bdoProcess1.GetAttribute("OID"))
					oAssyChildProc = oPV.GetProcessFromRealOID(bdoProcess2.GetAttribute("OID"))
					enCp1 = bdoRelation.GetAttribute(sAttCp1)
					enCp2 = bdoRelation.GetAttribute(sAttCp2)

					If enCp1 = enCp2 And enCp1 = Connectionpoint.CP_BEGIN Then
						bIsOutgoingMustPrecedeRelation = True
					End If
					'the processes must be in the working scope
					If IsSomething(oAssyParentProc) And IsSomething(oAssyChildProc) Then

						'proc must not be related to itself and
						'the processes must be in the same parallel variant

						If oAssyParentProc Is oAssyChildProc Then
							lLoadProcessRelations_DeleteNeedlessRelation(oAssyParentProc, bdoRelation)
						ElseIf oAssyParentProc.oProductVariant.lSequenceNumber = oAssyChildProc.oProductVariant.lSequenceNumber Then
							' The child is passed before the parent, matching the reversed end
							' order used by the other loaders.
							oProcRelation = oDataObject.AddAssemblyProcessRelation(sOIDRelation, "", oAssyChildProc, oAssyParentProc, SelvetoRelation.REL_AssemblyRelation, True)
						Else
							gDebugMsgBox("kann nicht sein, da die oProc1 und oProc2 ja nur in diesem PV gesucht werden...")
						End If
					End If
				End If

				bdoRelation = oRelations.GetSingleNext()
			Loop
		End If
		Return True

	End Function

	''' <summary>
	''' Loads alike relations in two passes, first under the configured type name and then under its
	''' reverse name. Ends are resolved over the whole data object, so they may lie in different
	''' variants. Only pairs in different variants become REL_SameProcessInVariant relations, and
	''' same-variant pairs go to DeleteNeedlessRelation2. lErrorValue records the stage reached, for
	''' the error report at L0.
	''' </summary>
	Private Function lLoadProcessRelations_ProcAlikeProc(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant, ByRef oProcess As CD_Process) As Boolean
		Dim bdoProcess1 As DOProjectRoot
		Dim bdoProcess2 As DOProjectRoot
		Dim oProcRelation As CDR_Process
		Dim oRelations As IEnumBaseDataObject
		Dim oProc1 As CD_Process
		Dim oProc2 As CD_Process
		Dim bdoRelation As DOProjectRoot
		Dim sOIDRelation As String
		Dim lErrorValue As Short
		Dim sReverse As String = ""
		Dim nIndexOfReverse As Integer

		' Stage markers 100 to 400 go into the error text, so a report shows how far the load got.
		lErrorValue = 100
		bdoProcess1 = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)

		'instance in neutral model, look for relations
		lErrorValue = 200
		oRelations = bdoProcess1.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_ALIKE_PROC, "proc_alike_proc"))
		If Not oRelations Is Nothing Then
			bdoRelation = oRelations.GetSingleNext()
			Do While Not bdoRelation Is Nothing
				sOIDRelation = bdoRelation.GetAttribute("OID")

				'break relation
				bdoProcess1 = bdoRelation.GetAttribute("relationobject1")
				bdoProcess2 = bdoRelation.GetAttribute("relationobject2")
				' GetObjFromRealOID searches all loaded data rather than oPV, which lets the two
				' ends belong to different product variants.
				oProc1 = oDataObject.GetObjFromRealOID(bdoProcess1.GetAttribute("OID"))
				oProc2 = oDataObject.GetObjFromRealOID(bdoProcess2.GetAttribute("OID"))

				'the processes must be in the working scope
				If IsSomething(oProc1) And IsSomething(oProc2) Then

					'proc must not be related to itself and
					'the processes must be in the same parallel variant

					If oProc1.oProductVariant.sOID = oProc2.oProductVariant.sOID Then

						' Two alike processes in the same variant are not loaded, and the relation
						' is passed with both ends to the delete helper.
						lLoadProcessRelations_DeleteNeedlessRelation2(oProc1, oProc2, bdoRelation)
					Else
						' The relation is not active-checked here, and the last argument is False
						' where the other loaders pass True.
						oProcRelation = oDataObject.AddProcessRelation(sOIDRelation, "", oProc2, oProc1, SelvetoRelation.REL_SameProcessInVariant, False)
					End If
				End If

				bdoRelation = oRelations.GetSingleNext()
			Loop
		End If
		lErrorValue = 300
		' The reverse name toggles the suffix: "proc_alike_proc" becomes
		' "proc_alike_proc_reverse", while "proc_alike_proc_reverse" becomes "proc_alike_proc",
		' and Mid keeps only the text before "_reverse".
		If InStr(oConfig.GetPTType(enumConfiguration.PT_PROC_ALIKE_PROC, "proc_alike_proc"), "_reverse") Then
			nIndexOfReverse = InStr(oConfig.GetPTType(enumConfiguration.PT_PROC_ALIKE_PROC, "proc_alike_proc"), "_reverse")
			sReverse = Mid(oConfig.GetPTType(enumConfiguration.PT_PROC_ALIKE_PROC, "proc_alike_proc"), 1, nIndexOfReverse - 1) 'take string without '_reverse'
		Else
			sReverse = oConfig.GetPTType(enumConfiguration.PT_PROC_ALIKE_PROC, "proc_alike_proc") & "_reverse"
		End If

		' Fetched again because bdoProcess1 was overwritten with relation ends in the first loop.
		bdoProcess1 = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)

		'search for reverse-relationtypes
		lErrorValue = 400
		' A reverse type name unknown to the model should not abort the load, so the lookup error
		' is caught through Err. While this handler stays in effect, a failing statement in the
		' reverse loop below is skipped and execution moves on.
		On Error Resume Next
		oRelations = bdoProcess1.GetChildren(sReverse)
		'check the error in stead of throwing it
		If Err.Number = 0 Then
			If Not oRelations Is Nothing Then
				bdoRelation = oRelations.GetSingleNext()
				Do While Not bdoRelation Is Nothing
					sOIDRelation = bdoRelation.GetAttribute("OID")

					'break relation
					bdoProcess1 = bdoRelation.GetAttribute("relationobject1")
					bdoProcess2 = bdoRelation.GetAttribute("relationobject2")

					oProc1 = oDataObject.GetObjFromRealOID(bdoProcess1.GetAttribute("OID"))
					oProc2 = oDataObject.GetObjFromRealOID(bdoProcess2.GetAttribute("OID"))

					'the processes must be in the working scope
					If IsSomething(oProc1) And IsSomething(oProc2) Then

						'proc must not be related to itself and
						'the processes must be in the same parallel variant
						If oProc1.oProductVariant.sOID = oProc2.oProductVariant.sOID Then
							lLoadProcessRelations_DeleteNeedlessRelation2(oProc1, oProc2, bdoRelation)
						Else
							oProcRelation = oDataObject.AddProcessRelation(sOIDRelation, "", oProc2, oProc1, SelvetoRelation.REL_SameProcessInVariant, False)
						End If
					End If

					bdoRelation = oRelations.GetSingleNext()
				Loop
			End If
		Else
			' When the reverse lookup fails, the error is cleared and the reverse pass is skipped,
			' but the forward relations already loaded remain.
			Err.Clear()
			On Error GoTo L0
		End If

		lLoadProcessRelations_ProcAlikeProc = True
		Exit Function

' The stage number from lErrorValue is placed into the report text through gFPrint.
L0:
		If Err.Number <> 0 Then
			gReportError(gFPrint("CE5_Load::lLoadProcessRelations_ProcAlikeProc, %1", lErrorValue), Err.Number, Err.Description, False, 16, "")
			lLoadProcessRelations_ProcAlikeProc = False
		End If

	End Function

	''' <summary>
	''' Loads is-alternative relations within oPV and adds a relation for each pair of distinct
	''' loaded processes. When only one end is loaded, the user gets a hint that the relation is
	''' ignored. bSkipMessage is ByRef, so ticking "Don't show this message again" also silences
	''' later calls that share the caller's flag.
	''' </summary>
	Private Function lLoadProcessRelations_ProcIsAlternativeProc(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant, ByRef oProcess As CD_Process, ByRef bSkipMessage As Boolean) As Boolean

		Dim bdoProcess1 As DOProjectRoot = m_oParent.oQueryMachine.GetObjectById(oProcess.sOIDReal)
		Dim oProcRelation As CDR_Process
		Dim oRelations As IEnumBaseDataObject
		Dim oProc1 As CD_Process
		Dim oProc2 As CD_Process
		Dim oProcNotLoaded As CD_Process = Nothing
		Dim bdoProcess2 As DOProjectRoot
		Dim bdoRelation As DOProjectRoot
		Dim sOIDRelation As String
		Dim sMsg As String
		' bdoProcess1 is initialised at declaration and then reused for relation ends once the
		' children are enumerated.
		oRelations = bdoProcess1.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_ISALTERNATIVE_PROC, "process_isalternative_process"))
		If Not oRelations Is Nothing Then
			bdoRelation = oRelations.GetSingleNext()
			Do While Not bdoRelation Is Nothing
				sOIDRelation = bdoRelation.GetAttribute("OID")

				'break relation
				bdoProcess1 = bdoRelation.GetAttribute("relationobject1")
				bdoProcess2 = bdoRelation.GetAttribute("relationobject2")
				oProc1 = oPV.GetProcessFromRealOID(bdoProcess1.GetAttribute("OID"))
				oProc2 = oPV.GetProcessFromRealOID(bdoProcess2.GetAttribute("OID"))

				'the processes must be in the working scope
				If IsSomething(oProc1) And IsSomething(oProc2) Then
					'proc must not be related to itself and
					If oProc1 Is oProc2 Then
						lLoadProcessRelations_DeleteNeedlessRelation(oProc1, bdoRelation)
					Else
						' Unlike the must-precede loader, no variant sequence check is made,
						' because both ends already come from oPV.
						oProcRelation = oDataObject.AddProcessRelation(sOIDRelation, "", oProc2, oProc1, SelvetoRelation.REL_IsAlternative, True)
					End If
				Else
					' The loaded end is named in the hint, and if neither end is loaded no hint is
					' shown.
					If IsSomething(oProc1) Then
						oProcNotLoaded = oProc1
					ElseIf IsSomething(oProc2) Then
						oProcNotLoaded = oProc2
					Else
						oProcNotLoaded = Nothing
						gDebugStop("")
					End If
					If IsSomething(oProcNotLoaded) And Not bSkipMessage Then
						sMsg = TT("Hint") & vbCrLf & gFPrint(TT("A relation 'IsAlternative' is existing between process '%1' and another process"), oProcNotLoaded.sName) & ", " & vbCrLf
						sMsg = sMsg & gFPrint(TT("which was not loaded.")) & vbCrLf
						sMsg = sMsg & gFPrint(TT("The relation '%1' between the processes will be ignored!"), oConfig.GetPTType(enumConfiguration.PT_PROC_ISALTERNATIVE_PROC, ""))
						dlgMsgBox.ShowDialog_Renamed(sMsg, TT("Hint"), enumMsgBoxIcon.MBI_EXCLAMATION, TT("Don't show this message again!"), TT("OK"), "", "", "", "")
						' The result is a bit set, so the checkbox bit is tested with And
						' whichever button closed the dialog.
						If dlgMsgBox.eMsgBoxResult And enumMsgBoxResult.MBR_CHECKBOX1 Then bSkipMessage = True
					End If
				End If
				bdoRelation = oRelations.GetSingleNext()


			Loop
		End If
		Return True

	End Function


	''' <summary>
	''' Builds oProcess.sCoderule from the "coderulestring_crlf" of each product linked by a
	''' uses-product relation, joining distinct values with "/". For products with A, B and A, the
	''' result is "A/B". The routine runs only under the load-by-parent part option, and in other
	''' cases sCoderule stays unchanged.
	''' </summary>
	Private Sub CreateProcess_LoadCoderuleFromProducts(ByRef oProcess As CD_Process, ByRef bdoProcess As DOProjectRoot)

		Dim oProductRelations As IEnumBaseDataObject
		Dim bdoProduct As DOProjectRoot
		Dim bdoRelation As DOProjectRoot
		Dim oVoutColl As New Collection
		Dim lIndex As Integer
		Dim sProcVout As String
		Dim bIsInCoderule As Boolean
		Dim sCondCoderule As String


		' The code rule is reset first, so a process with no product relations ends up with an
		' empty rule.
		If oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_BY_PARENT Then
			oProcess.sCoderule = ""
			oProductRelations = bdoProcess.GetChildren(oConfig.GetPTType(enumConfiguration.PT_PROC_USES_PROD, "proc_uses_prod"))
			If Not oProductRelations Is Nothing Then
				oVoutColl = New Collection


				bdoRelation = oProductRelations.GetSingleNext()
				Do While Not bdoRelation Is Nothing

					bdoProduct = bdoRelation.GetAttribute("relationobject2")

					If IsSomethingBDO(bdoProduct) Then
						sProcVout = bdoProduct.GetAttribute("coderulestring_crlf")
						' An empty first value leaves sCoderule empty, so the next value starts
						' the rule again without a leading "/".
						If Len(oProcess.sCoderule) > 0 Then

							bIsInCoderule = False
							' A linear scan of the 1-based Collection skips any value already
							' appended, so each code rule appears only once.
							For lIndex = 1 To oVoutColl.Count
								sCondCoderule = oVoutColl.Item(lIndex)
								If sCondCoderule = sProcVout Then
									bIsInCoderule = True
									Exit For
								End If
							Next

							If Not bIsInCoderule Then
								oProcess.sCoderule = oProcess.sCoderule & "/" & sProcVout
								oVoutColl.Add(sProcVout)
							End If
						Else
							oProcess.sCoderule = sProcVout
							oVoutColl.Add(sProcVout)
						End If
					End If

					bdoRelation = oProductRelations.GetSingleNext()
				Loop
			End If

		End If


	End Sub


End Class
