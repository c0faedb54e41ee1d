' Fills the class's shared attribute collection, m_collAttributes, and the three m_sConfig fields
' for two object kinds, TSA and Part, choosing between two sources by the flag
' modMain.oConfig.bDefaultConfigEmpty. When that flag is False, attribute names and the selecting
' type/attribute/value come from the project root through the session data manager under
' Balancing/configuration/ALB. When it is True, fixed internal names map to themselves, with
' "ergocompprocessdefault" for TSA and "ergocompproductdefault" for Part. The TSA routine finishes
' by reading UDF attributes from scPathTSAAttr, so those follow the fixed entries in the
' collection; the Part routine reads none.
#Region "Imports"


Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib

#End Region


Partial Friend Class C_PlantypeConfig

#Region "Constants"


#End Region

#Region "Configuration TSA"

    ''' <summary>
    ''' Both branches register the same fifteen attributes in the same order, then productionline if
    ''' the feature is on, then starttime, so the collection has the same keys whichever source is
    ''' used.
    ''' </summary>
    Private Sub SetDataForTSA( _
            ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
            ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        With m_collAttributes
            ' The flag is compared once with False and once with True, so exactly one branch runs.
            If modMain.oConfig.bDefaultConfigEmpty = False Then

                ' Each call passes the internal key, the configuration path whose stored value
                ' names the attribute, and the translated caption. The AttributeN numbers follow
                ' the add order, with productionline last at Attribute16.
                lAddConfigProcessAttr("name", "Balancing/configuration/ALB/TSA/Attributes/Attribute1", modS_Language.TT("Name"))

                lAddConfigProcessAttr("nameshort", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute2", modS_Language.TT("No."))

                lAddConfigProcessAttr("validtime", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute3", modS_Language.TT("Valid is"))

                lAddConfigProcessAttr("time", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute4", modS_Language.TT("Time"))

                lAddConfigProcessAttr("calctime", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute5", modS_Language.TT("Calculated Time"))

                lAddConfigProcessAttr("coderulefrequency", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute6", modS_Language.TT("Option weight"))

                lAddConfigProcessAttr("valueaddingpercentage", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute7", modS_Language.TT("Value adding percentage"))

                lAddConfigProcessAttr("attribute_viale_1", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute8", modS_Language.TT("Automatic process"))

                lAddConfigProcessAttr("carbodyposition", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute9", modS_Language.TT("Body location"))

                lAddConfigProcessAttr("stationlinkagefrom", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute10", modS_Language.TT("Station linkage from"))

                lAddConfigProcessAttr("stationlinkageto", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute11", modS_Language.TT("Station linkage to"))

                lAddConfigProcessAttr("coderulestring", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute12", modS_Language.TT("Option code rule"))

                lAddConfigProcessAttr("attribute_14", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute13", modS_Language.TT("Side"))

                lAddConfigProcessAttr("workheight", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute14", modS_Language.TT("Work height"))

                lAddConfigProcessAttr("maxcar", _
                "Balancing/configuration/ALB/TSA/Attributes/Attribute15", modS_Language.TT("Max Car"))

                ' Both branches test the same feature, so productionline is present in both or in
                ' neither.
                If modMain.oFeature.IsFeatureSet(modMain.enumFeature.F_PRODUCTIONLINE) Then
                    lAddConfigProcessAttr("productionline", _
                    "Balancing/configuration/ALB/TSA/Attributes/Attribute16", modS_Language.TT("Production line"))
                End If

                ' starttime is added directly, using its own name as the attribute, instead of
                ' being read from a configuration path, so it is present even when the project
                ' configures no such attribute.
                .Add("starttime", "starttime", "starttime", modS_Language.TT("Start time")) ' Standard

                ' Receives scPathTSA along with the same three strings that the
                ' empty-configuration branch assigns to m_sConfigType, m_sConfigAttribute and
                ' m_sConfigValue.
                SetConfigType(oSessMan, bdoServerSideProjectBDO, _
                scPathTSA, "ergocompprocessdefault", "name", "TSA")

            ElseIf modMain.oConfig.bDefaultConfigEmpty = True Then

                ' Each entry maps the key to an attribute of the same name, with an empty third
                ' argument, both boolean flags False and the string data type.
                .Add("name", "name", "", modS_Language.TT("Name"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("nameshort", "nameshort", "", modS_Language.TT("No."), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("validtime", "validtime", "", modS_Language.TT("Valid is"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("time", "time", "", modS_Language.TT("Time"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("calctime", "calctime", "", modS_Language.TT("Calculated Time"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("coderulefrequency", "coderulefrequency", "", modS_Language.TT("Option weight"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("valueaddingpercentage", "valueaddingpercentage", "", modS_Language.TT("Value adding percentage"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("attribute_viale_1", "attribute_viale_1", "", modS_Language.TT("Automatic process"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("carbodyposition", "carbodyposition", "", modS_Language.TT("Body location"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("stationlinkagefrom", "stationlinkagefrom", "", modS_Language.TT("Station linkage from"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("stationlinkageto", "stationlinkageto", "", modS_Language.TT("Station linkage to"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("coderulestring", "coderulestring", "", modS_Language.TT("Option code rule"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("attribute_14", "attribute_14", "", modS_Language.TT("Side"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("workheight", "workheight", "", modS_Language.TT("Work height"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                .Add("maxcar", "maxcar", "", modS_Language.TT("Max Car"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)
                If modMain.oFeature.IsFeatureSet(modMain.enumFeature.F_PRODUCTIONLINE) Then .Add("productionline", "productionline", "", modS_Language.TT("Production line"), False, , False, modS_HelperFunctions.enumDataType.TYPE_STRING)

                .Add("starttime", "starttime", "starttime", modS_Language.TT("Start time")) ' Standard

                ' These are set directly here, not through SetConfigType, using the values the
                ' other branch passes to it.
                m_sConfigType = "ergocompprocessdefault"
                m_sConfigAttribute = "name"
                m_sConfigValue = "TSA"
            End If
        End With

        ' Alle UDF-Attribute aus der Plantype Configuration lesen:
        lReadUdfAttributes(scPathTSAAttr)

    End Sub

    ''' <summary>
    ''' Part uses only name and nameshort, with no feature check and no UDF read.
    ''' </summary>
    Private Sub SetDataForPart( _
            ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
            ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        With m_collAttributes
            If modMain.oConfig.bDefaultConfigEmpty = False Then
                ' The configured attribute name is the "Attribute" field at the path, converted
                ' with CStr; the key stays "name" whatever that field holds.
                .Add("name", _
                CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                "Balancing/configuration/ALB/Part/Attributes/Attribute1", _
                "Attribute", _
                SessionDataType.Data))) ' Standard

                ' Same lookup as for name, read from Attribute2.
                .Add("nameshort", _
                CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                "Balancing/configuration/ALB/Part/Attributes/Attribute2", _
                "Attribute", _
                SessionDataType.Data))) ' Standard

                ' All three values are read as separate fields of the same
                ' Balancing/configuration/ALB/Part node and are stored as returned, without the
                ' SetConfigType step the TSA routine uses.
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part", "Type", SessionDataType.Data))
                m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part", "Attribute", SessionDataType.Data))
                m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Part", "Value", SessionDataType.Data))
            ElseIf modMain.oConfig.bDefaultConfigEmpty = True Then
                ' Only the key and the attribute name are given; the sixth argument is False and
                ' the rest take their defaults.
                .Add("name", "name", , , , False) ' Standard
                .Add("nameshort", "nameshort", , , , False) ' Standard

                ' The product default type, whereas TSA uses the process default; the name/"Part"
                ' pair mirrors the name/"TSA" pair used for TSA.
                m_sConfigType = "ergocompproductdefault"
                m_sConfigAttribute = "name"
                m_sConfigValue = "Part"
            End If
        End With

    End Sub

#End Region

End Class
