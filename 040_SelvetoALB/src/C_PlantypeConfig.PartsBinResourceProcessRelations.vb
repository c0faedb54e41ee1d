' Fills the shared attribute collection m_collAttributes and the relation fields m_sConfigType,
' m_sConfigAttribute and m_sConfigValue for one kind of relation per routine: logical part bins,
' resources, process to workplace, process to process, assembly process and process to part. Each
' routine reads its settings through the session data manager from paths under
' "Balancing/configuration/ALB" and converts the results with CStr. The part bin and resource
' routines fall back to built-in names when oConfig.bDefaultConfigEmpty is set, and the part bin
' routine also falls back when its configuration is incomplete. The routines only add to
' m_collAttributes and never clear it. Each one overwrites just the relation fields it assigns.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports Lassalle.Flow

#End Region

Partial Friend Class C_PlantypeConfig

#Region "Fields"

#End Region

#Region "Functions/Subroutines/Properties"

    ''' <summary>
    ''' Looks up the relation in two steps, first under LogicalPartBin and then under DummyPartsbin.
    ''' When neither gives a complete relation, or the global default flag is set, it uses built-in
    ''' attribute names and a fixed relation.
    ''' </summary>
    Private Sub SetDataForLogicalPartsBin(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        Dim blnDefaultConfig As Boolean
        ' Both paths are reassigned together in the fallback below, so attribute entries are read
        ' from the same node that supplied the relation settings.
        Dim strRelationPath As String = "Balancing/configuration/ALB/LogicalPartBin"
        Dim strAttributePath As String = strRelationPath & "/Attributes/"
        ' The helper is built with the same session and project, so its lookups read the same
        ' project data as the direct GetObjectDataVB calls.
        Dim oSDMHelper As New SDMHelper(oSessMan, bdoServerSideProjectBDO)

        'config relation data
        blnDefaultConfig = False
        With m_collAttributes
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Type", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
            m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
            m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Value", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))

            'default config of PLBRELTYPE_LOGICALPARTBIN
            If m_sConfigType = Nothing Or m_sConfigAttribute = Nothing Or m_sConfigValue = Nothing Then
                ' In VB a String compared with Nothing is treated as an empty string, so a blank
                ' Type, Attribute or Value also triggers this fallback, not just a missing one.
                strRelationPath = "Balancing/configuration/ALB/DummyPartsbin"
                strAttributePath = strRelationPath & "/Attributes/"

                ' All three fields are read again from the fallback node, so a complete set from
                ' the first node is never mixed with values from the second.
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Type", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
                m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
                m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, strRelationPath, "Value", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
            End If

            ' Checked again after the fallback: if any of the three values is still blank, no
            ' attributes come from configuration, and the flag selects the built-in set below.
            If m_sConfigType = Nothing Or m_sConfigAttribute = Nothing Or m_sConfigValue = Nothing Then
                'no predefined settings found for logical part bin relation
                blnDefaultConfig = True
            Else
                'add attributes to collection
                .Add("length", oSDMHelper.GetAttributeEntry(strAttributePath, 1), "length", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                ' Entries 1 to 9 under the chosen Attributes node map in this fixed order: length,
                ' width, height, partName, partNumber, processList, tsaList, partID, partsBinID.
                .Add("width", oSDMHelper.GetAttributeEntry(strAttributePath, 2), "width", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("height", oSDMHelper.GetAttributeEntry(strAttributePath, 3), "height", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                ' For example, partName takes GetAttributeEntry(path, 4) as its value and
                ' "attribute_20" as its third argument. The built-in set below moves that name
                ' into the second argument instead.
                .Add("partName", oSDMHelper.GetAttributeEntry(strAttributePath, 4), "attribute_20", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partNumber", oSDMHelper.GetAttributeEntry(strAttributePath, 5), "attribute_21", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("processList", oSDMHelper.GetAttributeEntry(strAttributePath, 6), "attribute_22", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("tsaList", oSDMHelper.GetAttributeEntry(strAttributePath, 7), "attribute_23", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partID", oSDMHelper.GetAttributeEntry(strAttributePath, 8), "attribute_24", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partsBinID", oSDMHelper.GetAttributeEntry(strAttributePath, 9), "attribute_25", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            End If
        End With

        ' Or evaluates both operands. The block runs whenever oConfig.bDefaultConfigEmpty is set,
        ' whether or not configured entries were added above.
        If oConfig.bDefaultConfigEmpty Or blnDefaultConfig Then
            With m_collAttributes
                ' These use the same nine keys and names as the configured branch, with the
                ' built-in name taking the place of the looked-up entry.
                .Add("length", "length", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("width", "width", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("height", "height", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partName", "attribute_20", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partNumber", "attribute_21", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("processList", "attribute_22", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("tsaList", "attribute_23", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partID", "attribute_24", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                .Add("partsBinID", "attribute_25", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            End With

            ' This fixed relation replaces whatever either configuration node supplied.
            m_sConfigType = "ergocompplantdefault"
            m_sConfigAttribute = "name"
            m_sConfigValue = "ALB Logical Part Bin"
        End If


    End Sub

    ''' <summary>
    ''' Picks between configured and built-in tool attributes with the global default flag. Either
    ''' branch sets all three relation fields.
    ''' </summary>
    Private Sub SetDataResource(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' ConstDummy is just the constant True, so the Select Case below works as an If/Else on
        ' the flag.
        Const ConstDummy As Boolean = True 'to make my code more readable ;-)
        'get attribute config
        With m_collAttributes
            ' Case Not ConstDummy matches False, so the branch that reads the session data runs
            ' only when the default configuration is not flagged as empty.
            Select Case oConfig.bDefaultConfigEmpty
                Case Not ConstDummy
                    'get obj data from SDM
                    .Add("name", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Tool/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                    .Add("nameshort", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Tool/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                    'relation
                    m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Tool", "Type", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
                    m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Tool", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
                    m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Tool", "Value", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
                ' Matches True and uses built-in attribute names together with a fixed station
                ' relation, without reading any session data.
                Case ConstDummy
                    .Add("name", "name", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
                    .Add("nameshort", "nameshort", "", "", False, , , enumDataType.TYPE_STRING, , , , , "")

                    'relation
                    m_sConfigType = "ergocompplantstation"
                    m_sConfigAttribute = "name"
                    m_sConfigValue = "Resource"
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads three attribute names and the relation name from the ToWorkplace node. Only
    ''' m_sConfigType is set here; the attribute and value fields keep whatever they already held.
    ''' </summary>
    Private Sub SetDataProcRunningonPlant(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        'get attribute config
        With m_collAttributes
            .Add("nameshort", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToWorkplace/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            .Add("sortindex", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToWorkplace/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            .Add("albismaxcarrelevant", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToWorkplace/Attributes/Attribute3", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            'relation
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToWorkplace", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
        End With

    End Sub

    ''' <summary>
    ''' Reads source and target connection point attribute names, plus the relation name, from the
    ''' ToProcess node. There is no fallback, so blank values are stored as they are.
    ''' </summary>
    Private Sub SetDataProcessMustprecedeProcess(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        With m_collAttributes
            .Add("connectionpointsource", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToProcess/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            .Add("connectionpointtarget", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToProcess/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            'relation
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToProcess", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
        End With

    End Sub

    Private Sub SetDataProcAssemblyProc(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Uses the same ToProcess attribute entries as the precedence routine, but the relation
        ' type is the fixed string "proc_assembly_proc" and is never read from configuration.
        With m_collAttributes
            .Add("connectionpointsource", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToProcess/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            .Add("connectionpointtarget", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToProcess/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            'relation
            m_sConfigType = "proc_assembly_proc"
        End With

    End Sub

    ''' <summary>
    ''' Reads one attribute name and the relation name from the ToPart node. Like the other process
    ''' routines it ignores oConfig.bDefaultConfigEmpty and leaves the attribute and value fields
    ''' untouched.
    ''' </summary>
    Private Sub SetDataProcFirstprocessesProd(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        With m_collAttributes
            'get attribute config
            .Add("nameshort", CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToPart/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE)), "", "", False, , , enumDataType.TYPE_STRING, , , , , "")
            'relation
            m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Process/Relations/ToPart", "RelationName", EPIPDCLIENTLib.SESSIONDATATYPE.SESSION_VALUE))
        End With

    End Sub
#End Region

End Class
