Option Strict Off
Option Explicit On
Partial Friend Class CD_ContainerArea
	Implements _CDDataObject
	
	'----------------------------------------------------------------------------------------------
	'Changes Resulting from Material Problem:
	Private Function ArrangeContInProcSeq(ByRef collAllCont As CD_MaterialRelationColl) As CD_MaterialRelationColl
		Dim oMatRelation As CD_MaterialRelation
		Dim oRootMatRelationNew As CD_MaterialRelation
		Dim oProcess As CD_Process
		Dim colAllProcessesWithMaterial As New CD_ProcessColl
		Dim oProcessWorkplace As CDR_ProcessWorkplace
		Dim oRelPWList As CD_RelPWList
		Dim oWorkplace As CD_Workplace
		' collAllCont is consumed: each relation placed here is removed from it. The result holds
		' the relations reached through processes first, then whatever remains in collAllCont.
		ArrangeContInProcSeq = New CD_MaterialRelationColl
		
		' Processes are gathered by workplace, then by list and entry within it. The containers
		' follow this order, and only processes with material count.
		For	Each oWorkplace In oStation.collWorkPlace
			For	Each oRelPWList In oWorkplace.colRelRWList
				For	Each oProcessWorkplace In oRelPWList.colProcessWorkplace
					If oProcessWorkplace.oProcess.HasMaterial Then
						
						colAllProcessesWithMaterial.AddReference(oProcessWorkplace.oProcess, -1, True)
					End If
				Next oProcessWorkplace
			Next oRelPWList
		Next oWorkplace
		
		'Choose same process starting points first
		For	Each oProcess In colAllProcessesWithMaterial
			For	Each oMatRelation In oProcess.oContainerBunch.collMaterialRelation
				If oMatRelation.eSide = Me.eSide Then
					If collAllCont.IsItem(oMatRelation.sOID) Then
						If oMatRelation.bIsInShelf Then
							' A shelf relation is placed only after its shelf's father relation,
							' so the shelf comes first. When the father is neither placed nor among
							' the candidates, the relation is skipped here and stays in collAllCont
							' for the tail.
							If collAllCont.IsItem(oMatRelation.oShelf.oFatherMatRel.sOID) Then
								If Not ArrangeContInProcSeq.IsItem(oMatRelation.oShelf.oFatherMatRel.sOID) Then
									ArrangeContInProcSeq.AddReferenceAtEnd(oMatRelation.oShelf.oFatherMatRel, 1)
									
									collAllCont.Remove(oMatRelation.oShelf.oFatherMatRel.sOID)
								End If
							ElseIf Not ArrangeContInProcSeq.IsItem(oMatRelation.oShelf.oFatherMatRel.sOID) Then
								GoTo MatUsedAgain0
							End If
						End If
						' The first process that reaches a relation fixes its position. Later
						' processes using it do not move it.
						If Not ArrangeContInProcSeq.IsItem(oMatRelation.sOID) Then
							ArrangeContInProcSeq.AddReferenceAtEnd(oMatRelation, 1)
							
							collAllCont.Remove(oMatRelation.sOID)
						End If
					Else
						' A relation of this process that is not among the candidates is replaced
						' by its master relation, found by sMasterMatRelationOID. Nothing is
						' placed when there is no master or the master is not a candidate.
						oRootMatRelationNew = modMain.oCDAta.GetMatRelFromOID(oMatRelation.sMasterMatRelationOID)
						If Not oRootMatRelationNew Is Nothing Then
							If collAllCont.IsItem(oRootMatRelationNew.sOID) Then
								If oRootMatRelationNew.bIsInShelf Then
									If collAllCont.IsItem(oRootMatRelationNew.oShelf.oFatherMatRel.sOID) Then
										If Not ArrangeContInProcSeq.IsItem(oRootMatRelationNew.oShelf.oFatherMatRel.sOID) Then
											ArrangeContInProcSeq.AddReferenceAtEnd(oRootMatRelationNew.oShelf.oFatherMatRel, 1)
											
											collAllCont.Remove(oRootMatRelationNew.oShelf.oFatherMatRel.sOID)
										End If
									ElseIf Not ArrangeContInProcSeq.IsItem(oRootMatRelationNew.oShelf.oFatherMatRel.sOID) Then
										GoTo MatUsedAgain0
									End If
								End If
								If Not ArrangeContInProcSeq.IsItem(oRootMatRelationNew.sOID) Then
									ArrangeContInProcSeq.AddReferenceAtEnd(oRootMatRelationNew, 1)
									
									collAllCont.Remove(oRootMatRelationNew.sOID)
								End If
							End If
						End If
					End If
				End If
MatUsedAgain0: 
			Next oMatRelation
		Next oProcess
		
		'Fill in the remaining containers
		If collAllCont.Count > 0 Then
			' Containers that no process on this side reached are appended after the
			' process-ordered ones.
			For	Each oMatRelation In collAllCont
				ArrangeContInProcSeq.AddReferenceAtEnd(oMatRelation, 1)
				collAllCont.Remove(oMatRelation.sOID)
			Next oMatRelation
		End If
		
		colAllProcessesWithMaterial.RemoveAll()
		colAllProcessesWithMaterial = Nothing
	End Function
End Class

'******************************************************************************************
'*****Class: CD_ContainerAreaColl
'******************************************************************************************
Friend Class CD_ContainerAreaColl
	Implements System.Collections.IEnumerable
	Private mCol As Collection
	
	'*******************************************************************
	'*****Function: Add
	'*******************************************************************
	Public Function Add(ByRef oStation As CD_Station, ByRef sOID As String, ByRef sName As String, ByRef sNumber As String, ByRef eSide As modMain.enumSide, Optional ByRef sKey As String = "") As CD_ContainerArea
		Dim objNewMember As New CD_ContainerArea
		objNewMember.SetData(oStation, eSide, sName, sNumber, sOID, sOID, 0, False)
		If Len(sKey) = 0 Then
			' Without sKey the area is stored unkeyed. It can then be reached by position or
			' enumeration, but not by IsItem(String) or Item(String).
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If
		Add = objNewMember
	End Function
	
	'*******************************************************************
	'*****Function: AddReference
	'*******************************************************************
	Public Function AddReference(ByRef oContainerArea As CD_ContainerArea) As CD_ContainerArea
		' Items are keyed by sOID. A second area with the same sOID is ignored, and the passed
		' object is still returned, not the stored one.
		If Not IsItem(oContainerArea.sOID) Then
			mCol.Add(oContainerArea, oContainerArea.sOID)
		End If
		AddReference = oContainerArea
	End Function
	
	'*******************************************************************
	'*****Function: IsItem
	'*******************************************************************
	Public Function IsItem(ByVal sKey As String) As Boolean
		IsItem = mCol.Contains(sKey)
	End Function
	
	Public Function IsItem(ByVal iIndex As Integer) As Boolean
		' Positions are 1-based as in the underlying Collection, so 0 is out of range.
		If iIndex >= 1 AndAlso iIndex <= mCol.Count Then
			IsItem = True
		Else
			IsItem = False
		End If
	End Function
	
	'*******************************************************************
	'*****property: Item
	'*******************************************************************
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As CD_ContainerArea
		Get
			If vntIndexKey >= 1 AndAlso vntIndexKey <= mCol.Count Then
				Item = mCol.Item(vntIndexKey)
			Else
				' A missing index or key gives Nothing after a debug message instead of an error,
				' so callers must check for Nothing.
				gDebugMsgBox("Item Not Found!")
				Item = Nothing
			End If
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_ContainerArea
		Get
			If mCol.Contains(vntIndexKey) Then
				Item = mCol.Item(vntIndexKey)
			Else
				gDebugMsgBox("Item Not Found!")
				Item = Nothing
			End If
		End Get
	End Property
	
	'*******************************************************************
	'*****Function: Count
	'*******************************************************************
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count()
		End Get
	End Property
	
	'*******************************************************************
	'*****Function: GetEnumerator
	'*******************************************************************
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return mCol.GetEnumerator
	End Function
	
	'*******************************************************************
	'*****Sub: Remove
	'*******************************************************************
	Public Sub Remove(ByRef vntIndexKey As String)
		' A missing key only reaches gDebugStop, and the collection is left unchanged.
		If IsItem(vntIndexKey) Then
			mCol.Remove(vntIndexKey)
		Else
			gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
		End If
	End Sub
	
	''' <summary>
	''' An Integer argument removes by 1-based position, not by key.
	''' </summary>
	Public Sub Remove(ByRef vntIndexKey As Integer)
		If IsItem(vntIndexKey) Then
			mCol.Remove(vntIndexKey)
		Else
			gDebugStop("CD_ShelfColl:Remove: Objekt nicht in Liste!")
		End If
	End Sub
	
	'*******************************************************************
	'*****Sub: RemoveAll
	'*******************************************************************
	Public Sub RemoveAll()
		Dim lIndex As Integer
		' The upper bound is read once. With 3 items the head is removed 3 times and the
		' collection ends empty.
		For lIndex = 1 To mCol.Count
			mCol.Remove(1)
		Next lIndex
	End Sub
	
	Public Sub New()
		mCol = New Collection
	End Sub
End Class

Friend Class CD_ContainerBunch
	Implements _CDDataObject
	'-----------------------------------------------------
	'Class Variables: Identification
	Private mvarsOID As String
	Private mvarsOIDReal As String
	Private mvarsName As String
	Private m_bDirty As Boolean
	Public bDeleted As Boolean
	
	'Relationships: 1:1
	Private mvaroProcess As CD_Process
	
	'Other Attributes
	Private m_eSide As modMain.enumSide
	
	'Geometry : Level as Float
	Public pGeometry As C_GeometryL
	'-----------------------------------------------------
	'Relationships: 1:N
	Public collMaterialRelation As CD_MaterialRelationColl

	Public Function sOID() As String
		sOID = mvarsOID
	End Function

	'********************************************************************************************
	'***getter/setter function for Property: eSide
	'********************************************************************************************
	Friend Property eSide() As modMain.enumSide
		Get
			' The getter ignores any value set before. It reads the side from the process's
			' workplace and overwrites m_eSide, so oProcess and its oWorkplace must be set. A
			' value given to the setter holds only until the next read.
			m_eSide = oProcess.oWorkplace.eContainerAreaSide
			eSide = m_eSide
		End Get
		Set(ByVal Value As modMain.enumSide)
			m_eSide = Value
		End Set
	End Property


	'Coordinate Problem:
	'********************************************************************************************
	'***getter/setter function for Property: Length
	'********************************************************************************************
	Friend Function GetLength() As Double
		Dim oMatRelation As CD_MaterialRelation
		
		' The result is the sum over all relations, and 0 when there are none.
		For	Each oMatRelation In collMaterialRelation
			GetLength = GetLength + oMatRelation.GetTotalLength
		Next oMatRelation
	End Function
	
	'---------------------------------------------
	'Estimated Requirement in CD_Data (via GetMaxWidthCunt or similar):
	'********************************************************************************************
	'***Function: GetWidth (Width = Brutto Overhang !!)
	'********************************************************************************************
	Friend Function GetWidth() As Double
		Dim oMatRelation As CD_MaterialRelation
		'Init
		GetWidth = -100000
		
		' The start value lies far below any real width, so the first relation always wins. With
		' no relations -100000 is returned, which callers must not take as a width.
		For	Each oMatRelation In collMaterialRelation
			If oMatRelation.GetTotalWidth() > GetWidth Then
				GetWidth = oMatRelation.GetTotalWidth
			End If
		Next oMatRelation
	End Function
	
	'Planung Problem:
	'********************************************************************************************
	'***getter/setter function for Property: oProcess
	'********************************************************************************************
	Friend Property oProcess() As CD_Process
		Get
			oProcess = mvaroProcess
		End Get
		Set(ByVal Value As CD_Process)
			mvaroProcess = Value
		End Set
	End Property
	
	'---------------------------------------------
	'Set Automatically
	'********************************************************************************************
	'***getter function for Property: sName
	'********************************************************************************************
	Friend ReadOnly Property sName() As String
		Get
			' Without an explicit name the process number is used, so oProcess must be set.
			If Len(mvarsName) = 0 Then
				sName = oProcess.sNR
			Else
				sName = mvarsName
			End If
		End Get
	End Property
	
	'---------------------------------------------
	'Estimated Requirement in CD_PRC_ProgressMatrix
	'********************************************************************************************
	'***getter/setter function for Property: IsPlanningFinished
	'********************************************************************************************
	Friend ReadOnly Property IsPlanningFinished() As Boolean
		Get
			Dim oRelationPair As CD_MaterialRelation
			' The result is True when there are no relations.
			IsPlanningFinished = True
			For	Each oRelationPair In collMaterialRelation
				If Not oRelationPair.bPlanned Then
					IsPlanningFinished = False
					Exit For
				End If
			Next oRelationPair
		End Get
	End Property
	
	'sub SetData
	'******************************************************************************************
	'***sub: SetData
	'******************************************************************************************
	Function SetData(Optional ByRef sName As String = "", Optional ByRef oParent As CD_Process = Nothing, Optional ByRef bIsDeleted As Boolean = False) As Boolean
		'******************************************************************************************
		'
		'Modifications => Define sComment if changes were made
		'					Define sParam as String
		'******************************************************************************************
		If Len(sName) > 0 Then
			' An empty name or a Nothing parent keeps the current value. bDeleted is always
			' overwritten and becomes False when omitted.
			mvarsName = sName
		End If
		bDeleted = bIsDeleted
		
		If Not oParent Is Nothing Then
			mvaroProcess = oParent
		End If
	End Function

	'************************************************************************************************
	'***Function: Initialize
	'************************************************************************************************
	Public Sub Init(ByVal sOID As String, _
	                ByVal sName As String, _
	                ByRef oProcess As CD_Process, _
	                Optional ByRef bCloning As Boolean = False)
		'************************************************************************************************
		'Relationships (InitRelationships):
		'Two Possibilities:
		'-an other object is initialized (Mother)
		'Then this subroutine is called with the given sOID
		'The process creates a new Subroutine - the Child may be initialized with an sOID or empty.
		'
		'-the object itself creates a new CD_Object
		'Then the subroutine Create may be initialized with an sOID and sets some Attributes
		'Then the Init of the child is called and sets the correct sOID (if no sOID was given)
		'------------------------------------------------------------------
		'Modifications => Define sComment if changes were made
		'				  Define sParam as String
		'************************************************************************************************
		'Local Attributes
		Static bInitialized As Boolean
		' bInitialized is a Static local in an instance method, so it is kept per object. Init
		' takes effect once; a second call only reaches gDebugStop and leaves OID, name and
		' process unchanged.
		Dim sComment As String

		'only initialize once
		If Not bInitialized Then
			'Create new oid if sOID is empty
			If sOID = "" Then
				'Create new SOID
				mvarsOID = oCDataMan.GetTempOID
			Else
				mvarsOID = sOID
			End If
			'provide name for the case, that a name is given explicitly
			If sName = "" Then
				mvarsName = ""
			Else
				If sName.Length > 0 Then
					mvarsName = sName
				Else
					mvarsName = ""
				End If
			End If

			mvaroProcess = oProcess
			bInitialized = True
		Else
			sComment = ""
			gDebugStop(sComment)
		End If


	End Sub

	'************************************************************************************************
	'******Sub: SetDirty
	'******************************************************************************************
	Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
		'******************************************************************************************
		'Modifications => Define sComment if changes were made
		'					Define sParam as String
		'******************************************************************************************
		m_bDirty = bSetValue
	End Sub
	
	'******************************************************************************************
	'******Function: IsDirty
	'******************************************************************************************
	Public Function IsDirty() As Boolean
		'******************************************************************************************
		'Modifications => Define sComment if changes were made
		'					Define sParam as String
		'******************************************************************************************
		IsDirty = m_bDirty
	End Function
	
	Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
		_CDDataObject_sOIDReal = mvarsOIDReal
	End Function
	
	Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
		_CDDataObject_sName = "container bunch of process " & oProcess.sNR
	End Function
	
	Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
		Dim eAction As enumAction
		'If someone calls the wrong Class this Case Statement fires
		_CDDataObject_Modify = enumReturnValue.RV_FALSE
		eAction = oAction.eAction
		' Modify is not supported for this class. It always returns RV_FALSE and shows a message
		' box.
		MsgBox("Wrong Case in ::CDDataObject_Modify")
	End Function
	
	Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
		_CDDataObject_sOID = mvarsOID
	End Function
	
	Private Function _CDDataObject_eClass() As modMain.enumClassType Implements _CDDataObject.eClass
		_CDDataObject_eClass = modMain.enumClassType.CT_CONTAINER
	End Function
	
	''' <summary>
	''' Every bunch reports the same fixed level 8 through rLevel.
	''' </summary>
	Const m_rLevel As Single = 8
	
	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = m_rLevel
		End Get
	End Property
	
	'#############################################################################################################################################
	'New Section for Creating/Loading/Saving the Data
	'=================================================================================================================
	Friend Function Clone(ByRef oParent As CD_Process, Optional ByVal bWithMaterialRelations As Boolean = True) As CD_ContainerBunch
		' The clone keeps this bunch's sOID, name, deleted flag, dirty flag and side. With
		' bWithMaterialRelations the relations are not cloned here. Each must already exist under
		' the same sOID in oParent.oCDData.colMaterialRelations and is re-pointed to the new
		' bunch.
		Dim oNewContainer As New CD_ContainerBunch
		Dim oAnyMatRelation As CD_MaterialRelation
		Dim oAnyNewMatRelation As CD_MaterialRelation
		Dim oNewMatRelation As CD_MaterialRelation
		With oNewContainer
			'Create via Init
			.Init(sOID, mvarsName, oParent, True)
			'Add directly with data
			.SetData("", oParent, bDeleted)
			
			'Set geometry/height and .bDirty and side
			.pGeometry = pGeometry.Clone
			.SetDirty(m_bDirty)
			.eSide = m_eSide
			
			If bWithMaterialRelations Then
				'Clone all materialrelations
				'clone matrels
				For	Each oAnyMatRelation In collMaterialRelation
					oAnyNewMatRelation = oParent.oCDData.colMaterialRelations.Item(oAnyMatRelation.sOID)
					oAnyNewMatRelation.oContainerBunch = oNewContainer
					oNewContainer.collMaterialRelation.AddReference(oAnyNewMatRelation, False, True)
					'clone Cont within MatRel is done within the process-clone -> matrel.clone
					If IsSomething(oAnyNewMatRelation.collAllMatRelsForMaterial) Then
						' Relations sharing the material are re-pointed too, so none of them still
						' refers to the old bunch.
						For	Each oNewMatRelation In oAnyNewMatRelation.collAllMatRelsForMaterial
							oNewMatRelation.oContainerBunch = oNewContainer
						Next 
					End If
				Next oAnyMatRelation
			End If
		End With
		
		Clone = oNewContainer
	End Function
	
	'#############################################################################################################################################
	
	Friend Function Copy(ByVal oNewProcess As CD_Process) As CD_ContainerBunch
		Dim oNewContainerBunch As CD_ContainerBunch
		Dim oOldMatRel As CD_MaterialRelation
		Dim oNewMatRel As CD_MaterialRelation
		Dim oNewMaterialRelation As CD_MaterialRelation
		Dim oMatRel As CD_MaterialRelation
		Dim dictOldMatToNewMat As New Generic.Dictionary(Of CD_MaterialRelation, CD_MaterialRelation)
		
		' The clone is made without relations and is still bound to this bunch's process. The new
		' process is set only at the end.
		oNewContainerBunch = Me.Clone(oProcess, False)
		
		'1st run to create a new anchor material ( cause of not existing dictionaries)
		For	Each oOldMatRel In collMaterialRelation
			oNewMatRel = CopyMaterialRelation(oOldMatRel, oNewContainerBunch)
			dictOldMatToNewMat.Add(oOldMatRel, oNewMatRel)
		Next oOldMatRel
		
		'2nd run to create a new anchor material ( cause of not existing dictionaries)
		For	Each oOldMatRel In collMaterialRelation
			'might happen that a container could not be found. for this case => we check if all neccessary data are in the data bunch!
			If oOldMatRel.bHasLogisticData Then
				oNewMatRel = dictOldMatToNewMat(oOldMatRel)
				oNewMatRel.collAllMatRelsForMaterial = New Collection
				For	Each oNewMaterialRelation In collMaterialRelation
					'if a materialrelation like shelf or pallet is shared by many materials we create new pallets - this should be changed - but how?
					If dictOldMatToNewMat.ContainsKey(oNewMaterialRelation) Then
						oMatRel = dictOldMatToNewMat(oNewMaterialRelation)
					Else
						oMatRel = CopyMaterialRelation(oNewMaterialRelation, oNewContainerBunch)
					End If
					oNewMatRel.collAllMatRelsForMaterial.Add(oMatRel)
				Next oNewMaterialRelation
			End If
		Next oOldMatRel
		
		oNewContainerBunch.oProcess = oNewProcess
		Copy = oNewContainerBunch
	End Function
	
	Private Function CopyMaterialRelation(ByVal oMatRelation As CD_MaterialRelation, ByVal oNewContainerBunch As CD_ContainerBunch) As CD_MaterialRelation
		' Only container relations are copied. For any other relation the result is Nothing.
		If oMatRelation.bIsContainer Then
			CopyMaterialRelation = New CD_MaterialRelation
			oMatRelation.CopyAttributes(CopyMaterialRelation, False)
			
		'avoid a materialrelation to look at all containerbunches of this new reladata
		'the destinset has to point to the new containerbunch
			CopyMaterialRelation.oContainerBunch = oNewContainerBunch
		'but logically it represents the same material as before
			CopyMaterialRelation.oMaterial = oMatRelation.oMaterial.Clone(CopyMaterialRelation)
			' The copy gets a new temp OID and keeps the source sOID as its real OID, so it stays
			' traceable to the source.
			CopyMaterialRelation.SetOID(modMain.oCDataMan.GetTempOID)
			CopyMaterialRelation.SetOIDReal(oMatRelation.sOID)
			' Station, side and fixing flags are cleared, so the copy starts unplaced.
			CopyMaterialRelation.sStationOID = ""
			CopyMaterialRelation.eSide = modMain.enumSide.S_NOTHING
			CopyMaterialRelation.bFixPos = False
			CopyMaterialRelation.bFixSide = False
			oNewContainerBunch.collMaterialRelation.AddReference(CopyMaterialRelation, False, False)
			' The copy is registered both in the new bunch and in the global relation collection,
			' so lookups by OID find it.
			oCDAta.colMaterialRelations.AddReference(CopyMaterialRelation, False, True)
		Else
			'begin with the top including the whole shelf and runners
		End If
	End Function
	'*******************************************************************
	'*****sub: New
	'*******************************************************************
	Public Sub New()
		pGeometry = New C_GeometryL
		collMaterialRelation = New CD_MaterialRelationColl
	End Sub
	
	Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
		Dim oMatRelation As CD_MaterialRelation
		If Not collMaterialRelation Is Nothing Then
			' Relations are torn down before the process link is dropped.
			collMaterialRelation.TearDown()
			collMaterialRelation = Nothing
		End If
		oProcess = Nothing
		
	End Function
End Class


'******************************************************************************************
'*****Class: CD_GraphicInfo
'******************************************************************************************
Friend Class CD_GraphicInfo
	'Class Variables
	Private m_sOID As String
	Private m_sOIDRelationCAtoLogicalPB As String
	Private m_sOIDRelationLogicalPBtoPB As String
	Private m_oMatRelation As CD_MaterialRelation
	Private m_sOIDRelationCAtoLockedArea As String
	Public pGeometry As C_GeometryEx

	'*******************************************************************
	'*****CDGraphicInfo Functions
	'*******************************************************************
	'---Export (to DataBase for Saving as Keep Layout versions)
	Public Function Clone(ByRef oNewFatherMatRelation As CD_MaterialRelation) As CD_GraphicInfo
		'Copy all values in the CD_Graphic object
		
		Clone = New CD_GraphicInfo
		' The clone keeps the same sOID and relation OIDs. LayoutHasChanged relies on the sOID to
		' find the saved graphic.
		Clone.sOID = m_sOID
		Clone.sOIDCAtoLogicalPB = m_sOIDRelationCAtoLogicalPB
		Clone.sOIDLogicalPBtoPB = m_sOIDRelationLogicalPBtoPB
		Clone.sOIDCAtoLockedArea = m_sOIDRelationCAtoLockedArea
		Clone.pGeometry = pGeometry.Clone(oNewFatherMatRelation)
		Clone.oMatRelation = oNewFatherMatRelation
		
	End Function
	
	'********************************************************************************************
	'***Property: sOID
	'********************************************************************************************
	Friend Property sOID() As String
		Get
			sOID = m_sOID
		End Get
		Set(ByVal Value As String)
			m_sOID = Value
		End Set
	End Property
	
	'********************************************************************************************
	'***class member Property: OIDCAtoLogicalPB
	'********************************************************************************************
	Friend Property sOIDCAtoLogicalPB() As String
		Get
			sOIDCAtoLogicalPB = m_sOIDRelationCAtoLogicalPB
		End Get
		Set(ByVal Value As String)
			m_sOIDRelationCAtoLogicalPB = Value
		End Set
	End Property
	
	'********************************************************************************************
	'***class member Property: OIDLogicalPBtoPB
	'********************************************************************************************
	Friend Property sOIDLogicalPBtoPB() As String
		Get
			sOIDLogicalPBtoPB = m_sOIDRelationLogicalPBtoPB
		End Get
		Set(ByVal Value As String)
			m_sOIDRelationLogicalPBtoPB = Value
		End Set
	End Property
	
	'********************************************************************************************
	'***class member Property: OIDCAtoLockedArea
	'********************************************************************************************
	Friend Property sOIDCAtoLockedArea() As String
		Get
			sOIDCAtoLockedArea = m_sOIDRelationCAtoLockedArea
		End Get
		Set(ByVal Value As String)
			m_sOIDRelationCAtoLockedArea = Value
		End Set
	End Property
	
	'********************************************************************************************
	'***class member Property: oMatRelation
	'********************************************************************************************
	Friend Property oMatRelation() As CD_MaterialRelation
		Get
			oMatRelation = m_oMatRelation
		End Get
		Set(ByVal Value As CD_MaterialRelation)
			m_oMatRelation = Value
		End Set
	End Property
	
	Private Sub Class_Initialize()
		pGeometry = New C_GeometryEx
		
		' At construction m_oMatRelation is still Nothing, so oObject starts as Nothing. Setting
		' oMatRelation later does not change it.
		pGeometry.oObject = oMatRelation
	End Sub
	Public Sub New()
		Class_Initialize()
	End Sub
	
	'-----------------------------------------------------------------------------
	Public Function LayoutHasChanged() As Boolean
		Dim oMatRel As CD_MaterialRelation
		Dim oMatRelOld As CD_MaterialRelation
		Dim sOID As String
		Dim oBackData As CD_Data
		Dim lIndex As Integer
		Dim index As Integer
		Dim oGraphicOld As C_GeometryEx
		Dim oGraphicNew As C_GeometryEx
		
		' The result starts False and every later branch only sets it to True, so any one
		' difference decides it. The shelf branch at 706 does not exit, but the later checks
		' cannot turn the result back to False.
		LayoutHasChanged = False
		oMatRel = oMatRelation
		' oMatRelation must be set before calling. The backup is searched by this relation's sOID.
		sOID = oMatRel.sOID
		
		'get OldValues from CD_Data_Backup
		oBackData = modMain.oCDataMan.GetDataBackup
		
		' Without backup data there is nothing to compare, so the layout counts as changed. The
		' same holds when the relation or this graphic is missing from the backup.
		If IsNothing(oBackData) Then
			LayoutHasChanged = True
			' Find oMatRelOld in
		ElseIf oBackData.colMaterialRelations.IsItem(sOID) = True Then
			oMatRelOld = oBackData.colMaterialRelations.Item(sOID)
			
			' Read also the existing Keep Layout Versions in the BackupData
			If oMatRelOld.collGraphicRelationOIDs.IsItem(m_sOID) = True Then
				If oMatRelOld.bIsInShelf <> oMatRelation.bIsInShelf Then
					LayoutHasChanged = True
				ElseIf oMatRelation.bIsInShelf Then 
					' Both relations sit on a shelf here, so oShelf and oShelfLevel must be set on
					' old and new. Or evaluates all three comparisons even when the first is
					' already true. The tolerance is an absolute 0.00001: an overhang of
					' 120.000004 against 120.000012 differs by 0.000008 and counts as unchanged.
					If Math.Abs(oMatRelOld.oShelf.GetMaxOverhang - oMatRelation.oShelf.GetMaxOverhang) > 0.00001 Or Math.Abs(oMatRelOld.oShelfLevel.dOverhang - oMatRelation.oShelfLevel.dOverhang) > 0.00001 Or Math.Abs(oMatRelOld.oShelfLevel.dLevelAngle - oMatRelation.oShelfLevel.dLevelAngle) > 0.00001 Then
						LayoutHasChanged = True
						Exit Function
					End If
				End If
				' The old graphic is looked up under this object's own sOID. Clone keeps that
				' sOID, so a cloned graphic info is compared with the saved one under the same
				' sOID.
				oGraphicOld = oMatRelOld.collGraphicRelationOIDs.Item(m_sOID).pGeometry
				oGraphicNew = pGeometry
				' Variable to determine the index of matrix pointarray
				index = 0
				' Or evaluates every term, so oMaterial must be set on both relations. A differing
				' material number alone counts as a change. Positions use the same 0.00001
				' tolerance as the shelf values.
				If oMatRelOld.oMaterial.sNumber <> oMatRelation.oMaterial.sNumber Or Math.Abs(oGraphicOld.RealX - oGraphicNew.RealX) > 0.00001 Or Math.Abs(oGraphicOld.RealY - oGraphicNew.RealY) > 0.00001 Or Math.Abs(oGraphicOld.RealZ - oGraphicNew.RealZ) > 0.00001 Then
					LayoutHasChanged = True
					Exit Function
				Else
					' Loop throug the graphic matrix
					For lIndex = 0 To 8
						If Math.Abs(oGraphicOld.GetTransformationMatrixValue(index) - oGraphicNew.GetTransformationMatrixValue(index)) > 0.00001 Then
							LayoutHasChanged = True
							Exit For
						End If
						index = index + 1
					Next lIndex
				End If
			Else
				LayoutHasChanged = True
			End If
		Else
			LayoutHasChanged = True
		End If
	End Function

End Class
'******************************************************************************************
'*****Class: CD_GraphicInfoColl
'******************************************************************************************
Friend Class CD_GraphicInfoColl
	Implements System.Collections.IEnumerable
	'This will mimic a VB Collection of whatever kind of objects you desire, and enable
	'   you to use like Forms, Collections, etc.
	Private mCol As Collection
	'*******************************************************************
	'*****Sub: Add
	'*******************************************************************
	Public Function Add(Optional ByRef sKey As String = "") As CD_GraphicInfo
		'create a new object
		Dim objNewMember As CD_GraphicInfo
		objNewMember = New CD_GraphicInfo

		'return the object reference
		If Len(sKey) = 0 Then
			' Without sKey the object is stored unkeyed, and IsItem cannot find it.
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If
		Add = objNewMember
		'destroy the object
		objNewMember = Nothing
	End Function
	'*******************************************************************
	'*****Sub: AddReference
	'*******************************************************************
	Public Sub AddReference(ByRef oGraphicInfo As CD_GraphicInfo)
		' Items are keyed by sOID. An object whose sOID is already present is not added again.
		If Me.IsItem((oGraphicInfo.sOID)) = False Then
			mCol.Add(oGraphicInfo, oGraphicInfo.sOID)
		End If
	End Sub
	'*******************************************************************
	'*****property: Item
	'*******************************************************************
	'unused reference to members of the collection, based on an index number
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CD_GraphicInfo
		Get
			'used when referencing an element in the collection
			'vntIndexKey contains either the Index or Key, which is why
			'it is declared as Variant
			'Syntax: Set AnyMember = oGraphicInfo(object or string)
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	'*******************************************************************
	'*****Function: Count
	'*******************************************************************
	'Used when retrieving the number of elements int he
	'collection. Syntax: Debug.Print CD_ContainerBunches.Count
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count()
		End Get
	End Property
	'*******************************************************************
	'*****Function: GetEnumerator
	'*******************************************************************
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return mCol.GetEnumerator
	End Function
	'*******************************************************************
	'*****Function: IsItem
	'*******************************************************************
	Public Function IsItem(ByRef sOID As String) As Boolean
		IsItem = False
		' The result is whether the key exists.
		Return mCol.Contains(sOID)
		On Error Resume Next
		Dim objGraphicInfo As CD_GraphicInfo = mCol.Item(sOID)
		If Err.Number <> 0 Then
			Err.Clear()

		Else
			IsItem = True
		End If
		On Error GoTo 0
	End Function
	'*******************************************************************
	'*****Sub: Remove
	'*******************************************************************
	'Used when removing an element from the collection
	'vntIndexKey contains either the Index or Key to the collection, this is why it
	'is declared as a Variant
	'Syntax: CD_ContainerBunches.Remove(xyz)
	Public Sub Remove(ByRef vntIndexKey As Object)
		' A missing key or position is not checked first here, so the Collection raises an error.
		mCol.Remove(vntIndexKey)
	End Sub

	'*******************************************************************
	'*****Sub: RemoveAll
	'*******************************************************************
	Public Sub RemoveAll()
		Dim lIndex As Integer
		' The upper bound is read once, so each pass removes the current head until the collection
		' is empty.
		For lIndex = 1 To mCol.Count
			mCol.Remove(1)
		Next lIndex
	End Sub
	
	'*******************************************************************
	'*****sub: Class_Initialize
	'*******************************************************************
	Private Sub Class_Initialize()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub

	Public Sub New()
		MyBase.New()
		Class_Initialize()
	End Sub

	'*******************************************************************
	'*****sub: Class_Terminate
	'*******************************************************************
	Private Sub Class_Terminate()
		'destroys collection when this class is terminated
		mCol = Nothing
	End Sub

	Protected Overrides Sub Finalize()
		Class_Terminate()
		MyBase.Finalize()
	End Sub
End Class
