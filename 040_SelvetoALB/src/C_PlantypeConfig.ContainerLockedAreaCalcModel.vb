Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib

Partial Class C_PlantypeConfig

    ''' <summary>
    '''   <para>Routine to read in configuration data for a Partsbin. The partsbin configuration
    '''     is just a configuration symbol placed in the model, or, if there is no configuration,
    '''     a default configuration symbol.</para>
    ''' </summary>
    ''' <param name="oSessMan">The current session manager to access the model.</param>
    ''' <param name="bdoServerSideProjectBDO">The BDO with the model data.</param>
    ''' <remarks></remarks>
    Private Sub SetDataForContainer(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Entries are appended in the order shown. In both branches the keys are the same, so
        ' later code sees the same key set whichever branch runs.
        With m_collAttributes

            ' The ElseIf tests the same Boolean, so exactly one branch runs on every call.
            If (modMain.oConfig.bDefaultConfigEmpty = False) Then
                'Partsbin configuration
                'Always create a name attribute, default to an invisible one
                'As it is used as the identifier of the parent balancing layout
                Call .Add("name", _
                        CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute1", "Attribute", CType(1, SESSIONDATATYPE))), _
                        "", _
                        "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                ' Each key takes its attribute name from its own numbered slot under Attributes,
                ' so the slot number and the key must stay paired.
                Call .Add("nameshort", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute2", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("length", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute3", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("width", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute4", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("alb_shelfplanningattributes", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute5", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("numberoflevels", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute6", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                ' Of the parts bin entries, only height passes a non-empty third argument in this
                ' branch, so this entry is not the same as the others.
                Call .Add("height", _
                              CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin/Attributes/Attribute7", "Attribute", CType(1, SESSIONDATATYPE))), _
                              "height", _
                              "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")
                'Configuration symbol information
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin", "Type", CType(1, SESSIONDATATYPE)))
                ' All three symbol fields are assigned in every branch, so none keeps a value left
                ' from an earlier call.
                m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin", "Attribute", CType(1, SESSIONDATATYPE)))
                ' No empty check here, unlike the locked area: an empty stored type, attribute or
                ' value is kept as read and not replaced by the default symbol.
                m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Partsbin", "Value", CType(1, SESSIONDATATYPE)))

            ElseIf (modMain.oConfig.bDefaultConfigEmpty = True) Then
                'There's NO active default configuration for the model and NO model data config(except symbol)
                'Use the attributes from instance defined in E5

                Call .Add("name", _
                          "name", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                ' Without a stored configuration, each attribute name is the key itself, for
                ' example "nameshort" maps to "nameshort".
                Call .Add("nameshort", _
                          "nameshort", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("length", _
                          "length", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("width", _
                          "width", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("alb_shelfplanningattributes", _
                          "alb_shelfplanningattributes", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("numberoflevels", _
                          "numberoflevels", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("height", _
                          "height", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                'Configuration symbol information(Use "ergocompplantdefault" as Plant type as the plantypedefault doesn't exist for the auxiliary
                'area)
                m_sConfigType = "ergocompplantdefault"
                ' In this branch the symbol is fixed: type ergocompplantdefault, with the
                ' attribute name holding the value Partsbin.
                m_sConfigAttribute = "name"
                m_sConfigValue = "Partsbin"

            End If
        End With
    End Sub

    ''' <summary>
    '''   <para>Routine to read in configuration data for a Locked Area. The locked area
    '''     configuration is just a configuration symbol placed in the model.</para>
    ''' </summary>
    ''' <param name="oSessMan">The current session manager to access the model.</param>
    ''' <param name="bdoServerSideProjectBDO">The BDO with the model data.</param>
    ''' <remarks></remarks>
    Private Sub SetDataForLockedArea(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Same layout as the parts bin routine, but a locked area only gets name, length, width
        ' and height.
        With m_collAttributes

            ' Exactly one branch runs, because the ElseIf tests the same Boolean.
            If (modMain.oConfig.bDefaultConfigEmpty = False) Then
                'Locked area configuration
                'Always create a name attribute, default to an invisible one
                'As it is used as the identifier of the parent balancing layout
                Call .Add("name", _
                        CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Locked Area/Attributes/Attribute1", "Attribute", CType(1, SESSIONDATATYPE))), _
                        "", _
                        "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                ' The stored slots keep the parts bin numbering, so length is read from Attribute3
                ' and height from Attribute7. Slots 2, 5 and 6 are never read for a locked area.
                Call .Add("length", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Locked Area/Attributes/Attribute3", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                Call .Add("width", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Locked Area/Attributes/Attribute4", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                ' As for the parts bin, only height passes "height" as the third argument in this
                ' branch.
                Call .Add("height", _
                              CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Locked Area/Attributes/Attribute7", "Attribute", CType(1, SESSIONDATATYPE))), _
                              "height", _
                              "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")
                'Configuration symbol information
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/LockedArea", "Type", CType(1, SESSIONDATATYPE)))
                ' The symbol is read from LockedArea, while the attributes above come from Locked
                ' Area.
                m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/LockedArea", "Attribute", CType(1, SESSIONDATATYPE)))
                m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/LockedArea", "Value", CType(1, SESSIONDATATYPE)))
                'If there's empty value for symbols then no active symbol is fetched, use the default symbol
                If Len(m_sConfigType) = 0 Or Len(m_sConfigAttribute) = 0 Or Len(m_sConfigValue) = 0 Then
                    ' Reached when any of the three symbol strings read above has length zero. Len
                    ' also returns 0 for Nothing, so a missing entry falls back as well. All three
                    ' are then replaced together, never just the empty one, so a partly stored
                    ' symbol is never mixed with default parts.
                    m_sConfigType = "ergocompplantdefault"
                    m_sConfigAttribute = "name"
                    ' Keep this value the same as the one in the empty-configuration branch below,
                    ' so both ways of falling back select the same symbol.
                    m_sConfigValue = "Resource"
                End If

            ElseIf (modMain.oConfig.bDefaultConfigEmpty = True) Then
                'There's NO active default configuration for the model and NO model data config(except symbol)
                'Use the attributes from instance defined in E5

                Call .Add("name", _
                          "name", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("length", _
                          "length", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("width", _
                          "width", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("height", _
                          "height", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                'Configuration symbol information(Use "ergocompplantdefault" as Plant type as the plantypedefault doesn't exist for the auxiliary
                'area)
                m_sConfigType = "ergocompplantdefault"
                m_sConfigAttribute = "name"
                ' Must match the fallback value used when the stored locked area symbol is empty.
                m_sConfigValue = "Resource"

            End If
        End With

    End Sub

    ''' <summary>
    '''   <para>Routine to read in configuration data for a calculation model. The calculation model
    '''     configuration is just a configuration symbol placed in the model.</para>
    ''' </summary>
    ''' <param name="oSessMan">The current session manager to access the model.</param>
    ''' <param name="bdoServerSideProjectBDO">The BDO with the model data.</param>
    ''' <remarks></remarks>
    Private Sub SetDataCalcModel(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        With m_collAttributes

            ' In this branch both entries pass their key as the third argument, unlike the parts
            ' bin and locked area, where only height does.
            If (modMain.oConfig.bDefaultConfigEmpty = False) Then
                'Calculation model configuration
                'Always create a name attribute, default to an invisible one
                'As it is used as the identifier of the parent balancing layout
                Call .Add("name", _
                        CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/CalcModel/Attributes/Attribute1", "Attribute", CType(1, SESSIONDATATYPE))), _
                        "name", _
                        "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                'Calculation model configuration
                Call .Add("nameshort", _
                          CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/CalcModel/Attributes/Attribute2", "Attribute", CType(1, SESSIONDATATYPE))), _
                          "nameshort", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                'Configuration symbol information
                m_sConfigType = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/CalcModel", "Type", CType(1, SESSIONDATATYPE)))
                m_sConfigAttribute = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/CalcModel", "Attribute", CType(1, SESSIONDATATYPE)))
                ' As for the parts bin, empty stored symbol strings are kept as read, with no
                ' fallback to the default symbol.
                m_sConfigValue = CStr(oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/CalcModel", "Value", CType(1, SESSIONDATATYPE)))

            ElseIf (modMain.oConfig.bDefaultConfigEmpty = True) Then
                'There's NO active default configuration for the model and NO model data config(except symbol)
                'Use the attributes from instance defined in E5

                Call .Add("name", _
                          "name", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")

                Call .Add("nameshort", _
                          "nameshort", _
                          "", _
                          "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0#, enumPageMode.PG_USERDEFINED, 0, "")


                'Configuration symbol information
                m_sConfigType = "crcalcmodel"
                ' The calculation model default uses its own symbol type instead of the plant
                ' default used for parts bins and locked areas.
                m_sConfigAttribute = "name"
                m_sConfigValue = "CalcModel"


            End If
        End With
    End Sub

End Class
