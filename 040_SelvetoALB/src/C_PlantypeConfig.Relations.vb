' Builds the attribute list and relation name for one kind of relation between planning objects,
' using entries stored under the project's "Balancing/configuration/ALB" settings. Each Sub reads
' configured values through the session data manager as strings, adds them to m_collAttributes,
' and leaves the chosen relation name in m_sConfigType, both of which are fields shared by the
' whole class. The relation name comes from one of three sources: the node's own "RelationName"
' entry, a call to SetConfigRelation with a node path and a fixed name, or a hard-coded string. In
' the methods that add attributes, the Add calls come before the relation name is set.
Option Strict Off
Option Explicit On

Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib
Imports System.Linq

Partial Friend Class C_PlantypeConfig
	
	'relation settings
	'relation type used for configuration
	
	
'Sets data according to relation name part_provides_prod
	
	Private Sub SetDataPlantProvidesProd(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' Reads ten numbered attribute entries (Attribute1 to Attribute10) under the
		' PartToPartsbin node, each fetched with epAsString and forced through CStr. Each entry is
		' stored under the key named in the comment above it, with the same string type and page
		' mode as every other entry in this file.
		With m_collAttributes
			
			'numberofitems
			Call .Add("numberofitems", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'chargepart
			Call .Add("chargepart", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'colourcode
			Call .Add("colourcode", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute3", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'containerprinciple
			Call .Add("containerprinciple", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute4", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'leadpart
			Call .Add("leadpart", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute5", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'numbercontainerpart
			Call .Add("numbercontainerpart", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute6", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'sbf
			Call .Add("sbf", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute7", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'tfnumber
			Call .Add("tfnumber", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute8", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'internalbalancingdata
			Call .Add("internalbalancingdata", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute9", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'productionline
			Call .Add("productionline", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin/Attributes/Attribute10", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
			' Takes the relation name exactly as stored, without the "_reverse" stripping that the
			' Alike and IsAlternative readers apply.
			m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part/Relations/PartToPartsbin", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString))
			
		End With 
		
	End Sub
	
	'Sets data according to relation name proc_uses_plant
	
	Private Sub SetDataProcUsesPlant(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' Only the first two attribute slots of the ToTool node are read here. Both are passed an
		' empty third argument, as in the part-to-partsbin method, whereas the TSA and process
		' plan methods pass the key again in that position.
		With m_collAttributes
			
			'name
			Call .Add("name", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToTool/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'nameshort
			Call .Add("nameshort", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToTool/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
			' The relation name comes from the ToTool node's configured "RelationName", not from a
			' fixed string. SetDataTSAusesWorker instead passes the fixed name "proc_uses_plant"
			' to SetConfigRelation.
			m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToTool", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString))
			
		End With 
		
	End Sub
	
	'Sets data according to relation name Alike
	
	Private Sub SetDataProcAlikeProc(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' No attributes are added for this relation. Only m_sConfigType changes, so any entries
		' already in m_collAttributes stay as they are.
		m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/Alike", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString))
		
		' InStr returns 0 when the marker is absent, and it also returns 0 for an empty name, so
		' an unset configuration value is kept as an empty string. For example, "x_reverse" gives
		' position 2, which is nonzero, so the marker is removed.
		If InStr(m_sConfigType, "_reverse") <> 0 Then
			
			' Removes every occurrence of "_reverse" from the name. The stored name may carry this
			' suffix, but the shared field keeps only the base relation name.
			m_sConfigType = gReplaceAllSubStrings(m_sConfigType, "_reverse", "")
			
		End If 
		
	End Sub
	
	
'Sets data according to relation name proc_implements_proc

	Private Sub SetDataProcImplementsProc(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		' Passes the node path together with a fixed relation name, so this relation's name is not
		' read through GetObjectDataVB in this file.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ProcImplementsProc", "proc_implements_proc")
	End Sub

	
'Sets data according to relation name process_isalternative_process
	
	Private Sub SetDataProcIsAlternativeProc(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' The feature flag picks the source of the name. When it is not set, the name is read from
		' configuration; when it is set, the fixed string below is used and the IsAlternative node
		' is not read at all.
		If oFeature.IsFeatureSet(enumFeature.F_R12) = False Then
			
			' This branch follows the same read-then-strip pattern as SetDataProcAlikeProc.
			m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/IsAlternative", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString))
			
			' With a name such as "a_reverse", the test is nonzero and the name is reduced to "a".
			' A name without the marker passes through unchanged.
			If InStr(m_sConfigType, "_reverse") <> 0 Then
				
				m_sConfigType = gReplaceAllSubStrings(m_sConfigType, "_reverse", "")
				
			End If 
			
		Else
			
			' This fixed value carries no "_reverse" marker, so no stripping step is needed on
			' this path.
			m_sConfigType = "process_isalternative_process"
			
		End If 
		
	End Sub
	
	
'Sets data according to inter model relation name proc_firstprocesses_prod 
'proc first processes of a PLC
	
	Private Sub SetDataTSAFirstProcessesProd(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' The attribute is added before SetConfigRelation runs, so m_collAttributes already holds
		' "nameshort" by the time the relation name is set.
		With m_collAttributes
			
			'nameshort
			Call .Add("nameshort", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/ToPart/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "nameshort", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' The fixed name "proc_firstprocesses_prod" is passed together with the ToPart node path.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/ToPart", "proc_firstprocesses_prod")
		
		
	End Sub
	
' RunsBefore_TSA
	Private Sub SetDataTSARunsBeforeTSA(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' Attribute1 and Attribute2 become the source and target connection point entries, in that
		' order. Swapping the two paths would swap which end each key describes.
		With m_collAttributes
			
			'connectionpoint1
			Call .Add("connectionpointsource", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/RunsBefore/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "connectionpointsource", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'connectionpoint2
			Call .Add("connectionpointtarget", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/RunsBefore/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "connectionpointtarget", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' The RunsBefore node uses the fixed name "process_runsbefore_process".
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/RunsBefore", "process_runsbefore_process")
		
	End Sub
	
	' MustPrecede_TSA
	Private Sub SetDataTSAMustPrecedeTSA(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' This method is identical in shape to SetDataTSARunsBeforeTSA. Only the node path
		' (MustPrecede) and the fixed relation name differ.
		With m_collAttributes
			
			'connectionpoint1
			Call .Add("connectionpointsource", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/MustPrecede/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "connectionpointsource", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			'connectionpoint2
			Call .Add("connectionpointtarget", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/MustPrecede/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "connectionpointtarget", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' SetDataBehaviorToBehavior sets this same relation name directly, but it adds no
		' connection point attributes.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/MustPrecede", "process_mustprecede_process")
		
	End Sub
	
'Sets data according to inter model relation name proc_uses_plant. For this
'purpose the relation proc_uses_plant is returned inverted.

	Private Sub SetDataTSAusesWorker(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		' No attributes are added. The fixed name "proc_uses_plant" is handed over with the
		' TSAtoWorker node path.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/TSA/Relations/TSAtoWorker", "proc_uses_plant")
	End Sub

'runs on
	Private Sub SetDataProcplanRunningOnPlant(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
		
		' Reads the single attribute of the ProcessPlan RunningOn node under the key
		' "internalbalancingdata". The part-to-partsbin method also uses this key, for its tenth
		' attribute.
		With m_collAttributes
			
			'internalbalancingdata
			Call .Add("internalbalancingdata", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/RunningOn/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "internalbalancingdata", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' The fixed name "balancing_proc_isbalancedby_resource" is passed with the RunningOn node
		' path.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/RunningOn", "balancing_proc_isbalancedby_resource")
		
	End Sub
	
' relation from lineById to calcModel
	Private Sub SetDataLineToCalcModel(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot) 
		
		' Uses the same key "internalbalancingdata" as the RunningOn method, but reads it from the
		' ResourceVariant node.
		With m_collAttributes
			
			'internalbalancingdata
			Call .Add("internalbalancingdata", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/ResourceVariant/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "internalbalancingdata", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' The fixed name "balancing_resource_balances_variant" is passed with the ResourceVariant
		' node path.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/ResourceVariant", "balancing_resource_balances_variant")
		
	End Sub
	
	
	
' relation from ProcById to calcModel
	Private Sub SetDataProcToCalcModel(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot) 
		
		' The "weighting" attribute is stored with TYPE_STRING, like every other entry in this
		' file, so its value stays a string here.
		With m_collAttributes
			
			'weighting -number
			Call .Add("weighting", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/ComponentVariant/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.epAsString)), "weighting", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
			
		End With 
		
		' The fixed name "component_variant" is passed with the ComponentVariant node path.
		Call SetConfigRelation(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Relations/ComponentVariant", "component_variant")
		
	End Sub
	
' relation from behaviorById to calcModel
	Private Sub SetDataWorkplaceToBehavior(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot) 

        ' The relation name is set directly. Neither argument is read, and no attributes are
        ' added.
        m_sConfigType = "resource_owns_behavior"

		
	End Sub
	
' relation from behaviorById to behaviorById
	Private Sub SetDataBehaviorToBehavior(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot) 

        ' Sets the same name that SetDataTSAMustPrecedeTSA passes to SetConfigRelation, but
        ' without reading configuration or adding the connection point attributes.
        m_sConfigType = "process_mustprecede_process"
		
	End Sub
	
End Class
