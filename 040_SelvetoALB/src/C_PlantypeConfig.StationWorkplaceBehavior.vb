' Fills the plantype's attribute collection and its type, attribute and value fields for one kind
' of ALB configuration object: a station, a workplace or a process behavior. Each routine branches
' on modMain.oConfig.bDefaultConfigEmpty. When it is False, values are read from the session data
' manager's CFG_SECTION under "Balancing/configuration/ALB/<kind>". When it is True, fixed
' literals are used instead. All three write into m_collAttributes and the m_sConfig fields shared
' with the rest of the partial class, and none clears them first.
Option Strict Off
Option Explicit On

Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib

Partial Friend Class C_PlantypeConfig

#Region "mfnSetData"
    ''' <summary>
    ''' Station variant. Nine fixed names are each paired with the "Attribute" value of the
    ''' configured entries Attribute1 to Attribute9. Then the head node's Type, Attribute and Value
    ''' are stored in the three m_sConfig fields.
    ''' </summary>
    Private Sub SetDataForStation(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
        'get one config station from IEP_SessionDataMng into the 
        'plantype member data.
        With m_collAttributes
            'get default value of this configuration type
            'the default value is hardcoded and depends of the 
            'haed "value"
            'attributes are hardcoded for version 2
            If modMain.oConfig.bDefaultConfigEmpty = False Then
                'attributes are hardcoded for version 2
                .Add("name", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute1", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                ' The entry number, not the name, decides which configured value each name gets:
                ' Attribute2 always feeds nameshort. Renumbering the configuration entries
                ' therefore shifts values onto different names.
                .Add("nameshort", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute2", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("stationtype", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Station/Attributes/Attribute3", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))
                .Add("cycletime", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute4", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                ' Attribute5 and Attribute6 supply the left and right lock lengths as separate
                ' entries. Both must be present in the configuration for the pair to be complete.
                .Add("materialarea_locklength_left", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute5", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("materialarea_locklength_right", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute6", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("stationheight", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute7", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))
                .Add("length", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute8", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("width", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station/Attributes/Attribute9", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))


                'attributes are hardcoded for version 2:
                m_sConfigType = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station", "Type", _
                    SESSIONDATATYPE.CFG_SECTION)
                ' The head node "Balancing/configuration/ALB/Station" is read three times, once
                ' per field name. Type, Attribute and Value together form the triple held in
                ' m_sConfigType, m_sConfigAttribute and m_sConfigValue.
                m_sConfigAttribute = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION)
                ' m_sConfigValue is read from the same head node as the two fields before it.
                m_sConfigValue = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Station", "Value", _
                    SESSIONDATATYPE.CFG_SECTION)
            ElseIf modMain.oConfig.bDefaultConfigEmpty = True Then
                'the standard configuration is empty
                .Add("name", "name")
                ' With an empty default configuration, each name is paired with itself, e.g.
                ' "nameshort" with "nameshort", instead of a configured value.
                .Add("nameshort", "nameshort")
                .Add("stationtype", "stationtype")
                .Add("cycletime", "cycletime")
                .Add("materialarea_locklength_left", "materialarea_locklength_left")
                .Add("materialarea_locklength_right", "materialarea_locklength_right")
                ' The literals repeat the names used in the configured branch one for one, so both
                ' branches fill the same nine names.
                .Add("stationheight", "stationheight")
                .Add("length", "length")
                .Add("width", "width")

                ' The fallback triple is ergocompplantstation / name / Machine.
                ' SetDataForWorkplace uses exactly the same literals, so a station and a workplace
                ' built from an empty configuration carry identical type triples.
                m_sConfigType = "ergocompplantstation"
                m_sConfigAttribute = "name"
                m_sConfigValue = "Machine"
            End If
        End With

    End Sub

    ''' <summary>
    ''' Workplace variant with the same structure as the station routine. It reads nine entries
    ''' under "Balancing/configuration/ALB/Workplace/Attributes" and the Type, Attribute and Value
    ''' of the Workplace head node.
    ''' </summary>
    Private Sub SetDataForWorkplace(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
        'get one config workplace from IEP_SessionDataMng into the 
        'plantype member data.

        With m_collAttributes
            'get default value of this configuration type
            'the default value is hardcoded and depends of the 
            'haed "value"

            If modMain.oConfig.bDefaultConfigEmpty = False Then
                'attributes are hardcoded for version 2
                .Add("name", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Workplace/Attributes/Attribute1", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))
                ' As in the station routine, the entry number in the path decides the pairing:
                ' Attribute2 feeds nameshort.
                .Add("nameshort", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute2", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("carbodyposition", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute3", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))
                ' Attribute4 feeds lockstatus, which comes right before the two multicycle entries
                ' taken from Attribute5 and Attribute6.
                .Add("lockstatus", _
                      oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute4", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("multicyclecount", _
                      oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute5", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("multicyclelimit", _
                      oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute6", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))

                ' Attributes 7 to 9 are container and work-area settings that exist only for
                ' workplaces. They have no counterpart among the station names.
                .Add("containerareaside", _
                       oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                      "Balancing/configuration/ALB/Workplace/Attributes/Attribute7", "Attribute", _
                     SESSIONDATATYPE.CFG_SECTION))
                .Add("workarea_color", _
                       oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Workplace/Attributes/Attribute8", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))

                .Add("workarea_name", _
                       oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Workplace/Attributes/Attribute9", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION))


                'attributes are hardcoded for version 2:
                m_sConfigType = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Workplace", "Type", _
                    SESSIONDATATYPE.CFG_SECTION)
                ' Attribute and Value are read from the Workplace head node, not from the
                ' Attributes subtree.
                m_sConfigAttribute = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Workplace", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION)
                m_sConfigValue = _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                     "Balancing/configuration/ALB/Workplace", "Value", _
                    SESSIONDATATYPE.CFG_SECTION)
            ElseIf modMain.oConfig.bDefaultConfigEmpty = True Then
                'the default configuration is empty
                .Add("name", "name")
                ' The fallback pairs each workplace name with itself, matching the nine names of
                ' the configured branch.
                .Add("nameshort", "nameshort")
                .Add("carbodyposition", "carbodyposition")
                .Add("lockstatus", "lockstatus")
                .Add("multicyclecount", "multicyclecount")
                .Add("multicyclelimit", "multicyclelimit")
                .Add("containerareaside", "containerareaside")
                .Add("workarea_color", "workarea_color")
                .Add("workarea_name", "workarea_name")
                ' The workplace fallback reuses the station's type triple, ergocompplantstation /
                ' name / Machine, rather than a workplace-specific one.
                m_sConfigType = "ergocompplantstation"
                m_sConfigAttribute = "name"
                m_sConfigValue = "Machine"
            End If
        End With

    End Sub
    ''' <summary>
    ''' Behavior variant with a single attribute, Attribute1 under
    ''' "Balancing/configuration/ALB/Behavior". Unlike the other two routines, its one Add call
    ''' passes a third argument, "name". The type triple comes from SetConfigType rather than from
    ''' three direct reads.
    ''' </summary>
    Private Sub SetDataForBehavior(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As DOProjectRoot)
        'get one config process behaviorfrom IEP_SessionDataMng into the 
        'plantype member data.

        With m_collAttributes
            'get default value of this configuration type
            'the default value is hardcoded and depends of the 
            'head "value"

            If modMain.oConfig.bDefaultConfigEmpty = False Then
                'attributes are hardcoded for version 2
                .Add("name", _
                     oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Behavior/Attributes/Attribute1", "Attribute", _
                    SESSIONDATATYPE.CFG_SECTION), "name")


                ' SetConfigType receives the Behavior head path and the same three literals that
                ' the empty branch assigns below: ergocompprocessbehavior, name and DNBBehavior.
                SetConfigType(oSessMan, bdoServerSideProjectBDO, "Balancing/configuration/ALB/Behavior", "ergocompprocessbehavior", "name", "DNBBehavior")

            ElseIf modMain.oConfig.bDefaultConfigEmpty = True Then
                'the default configuration is empty

                .Add("name", "name")


                ' The behavior fallback triple differs from the station and workplace fallback in
                ' both type and value: ergocompprocessbehavior / name / DNBBehavior instead of
                ' ergocompplantstation / name / Machine.
                m_sConfigType = "ergocompprocessbehavior"
                m_sConfigAttribute = "name"
                m_sConfigValue = "DNBBehavior"
            End If
        End With
    End Sub


#End Region
End Class
