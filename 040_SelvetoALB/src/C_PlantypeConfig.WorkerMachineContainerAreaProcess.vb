' Fills the shared attribute collection m_collAttributes and the fields m_sConfigType,
' m_sConfigAttribute and m_sConfigValue for one object kind per routine: worker, machine, material
' area or operation. Each routine branches on oConfig.bDefaultConfigEmpty. When it is False,
' attribute mappings are read from the session data under Balancing/configuration/ALB/<kind>,
' using numbered Attribute slots and GetObjectDataVB in replace mode. When it is True, the same
' keys are registered with hard-coded values and the session is not touched. The material area and
' operation routines assign the three config fields in both branches, so each call overwrites what
' an earlier routine left there.
#Region "Imports"

Imports System

Imports Lassalle
Imports Lassalle.Flow

Imports EPBalancing.modS_Language
Imports EPBalancing.modMain
Imports EPBalancing.modConst
Imports EPBalancing.modS_HelperFunctions

#End Region ' Imports

Partial Class C_PlantypeConfig

#Region "Constant"
#End Region 'Constant

#Region "Set Data"

#Region "1.1 Get Data for Workers"
    '--------------------------------------------------------------------------------------
    ' short description  : Reads the data for the Workers from the Ergodesigner data
    '--------------------------------------------------------------------------------------
    Private Sub SetDataForWorker(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
                                ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' Worker only has one mapped attribute, name, so the collection gets a single entry in
        ' either branch.
        With m_collAttributes
            ' A Boolean Select with Case False and Case True covers every value, so exactly one
            ' branch always runs.
            Select Case (oConfig.bDefaultConfigEmpty)
                Case False
                    ' Slot Attribute1 under the Worker node holds the configured mapping for the
                    ' key name; the value read goes in the second argument, where the default
                    ' branch passes the key itself.
                    .Add("name", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Worker" & "/Attributes/" & _
                    "Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "name", "")
                    ' The worker's type, attribute and value are handed to SetConfigType with
                    ' ergocompplantworker, name and Worker, the same triple the default branch
                    ' assigns directly, instead of being read inline as for material areas.
                    Call Me.SetConfigType(oSessMan, bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Worker", "ergocompplantworker", "name", "Worker")
                Case True
                    ' With the default configuration empty there is nothing to read, so the key is
                    ' registered with its own name as its value.
                    .Add("name", _
                        "name", "")
                    ' Set directly here because SetConfigType is only called in the configured
                    ' branch.
                    m_sConfigType = "ergocompplantworker"
                    m_sConfigAttribute = "name"
                    m_sConfigValue = "Worker"
            End Select
        End With
    End Sub
#End Region 'Worker

#Region "1.2 Get Data for Machines"
    '--------------------------------------------------------------------------------------
    ' short description  : Reads the data for the Machines from the Ergodesigner data
    '--------------------------------------------------------------------------------------
    Private Sub SetDataForMachine(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
                                ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Same shape as SetDataForWorker; only the session node (Machine) and the type default
        ' (ergocompplantstation) differ.
        With m_collAttributes
            Select Case (oConfig.bDefaultConfigEmpty)
                Case False
                    .Add("name", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Machine" & "/Attributes/" & _
                    "Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "name", "")
                    ' Passes the same type, attribute and value that the default branch below
                    ' assigns, so a change to one default should be mirrored in both places.
                    Call Me.SetConfigType(oSessMan, bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/Machine", "ergocompplantstation", "name", "Machine")
                Case True
                    .Add("name", _
                        "name", "")
                    ' Assigned without any session access, matching the triple handed to
                    ' SetConfigType above.
                    m_sConfigType = "ergocompplantstation"
                    m_sConfigAttribute = "name"
                    m_sConfigValue = "Machine"
            End Select
        End With
    End Sub
#End Region 'Machine

#Region "1.3 Get Data for Material Areass"
    '--------------------------------------------------------------------------------------
    ' short description  : Reads the data for the Material Areas
    '                      from the Ergodesigner data
    '--------------------------------------------------------------------------------------
    Private Sub SetDataForContainerArea(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
                                ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Material areas map seven slots, read inline rather than through a helper.
        With m_collAttributes
            Select Case (oConfig.bDefaultConfigEmpty)
                Case False
                    ' Slots Attribute1 to Attribute7 are read in order, each feeding one fixed
                    ' key, so moving a mapping to another slot in the configuration changes which
                    ' key receives it.
                    .Add("name", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "name", "")
                    ' This entry reads slot Attribute2.
                    .Add("nameshort", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "nameshort", "")
                    ' Attribute3 supplies the side of the area under the key containerareaside.
                    .Add("containerareaside", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute3", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "containerareaside", "")
                    ' length and width come from slots Attribute4 and Attribute5 as the raw values
                    ' returned by the session manager; no conversion happens here.
                    .Add("length", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute4", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "length", "")
                    .Add("width", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute5", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "width", "")
                    .Add("locklength", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute6", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "materialarea_locklength_left", "")
                    ' Attribute7 is the last slot read for material areas.
                    .Add("alb_lockedareas_stream", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    "Balancing/configuration/ALB/MaterialArea" & "/Attributes/" & _
                    "Attribute7", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE), _
                    "alb_lockedareas_stream", "")

                    ' Type, Attribute and Value are read from the MaterialArea node itself, not
                    ' from its Attributes children.
                    m_sConfigType = _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                        "Balancing/configuration/ALB/MaterialArea", "Type", _
                        EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)
                    m_sConfigAttribute = _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                        "Balancing/configuration/ALB/MaterialArea", "Attribute", _
                        EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)
                    m_sConfigValue = _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                        "Balancing/configuration/ALB/MaterialArea", "Value", _
                        EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)

                    ' Only the type is tested. If it is empty, or Nothing (Len gives 0 for both),
                    ' all three fields are reset, discarding any attribute or value that was read.
                    ' Example: Type empty and Attribute nameshort ends as ergocompplantarea, name,
                    ' Material Area. A non-empty type with an empty attribute or value is kept
                    ' exactly as read.
                    If Len(m_sConfigType) = 0 Then
                        m_sConfigType = "ergocompplantarea"
                        m_sConfigAttribute = "name"
                        m_sConfigValue = "Material Area"
                    End If

                ' The default branch registers the keys with their own names as values, with no
                ' session access.
                Case True
                    .Add("name", _
                    "name", "")
                    .Add("containerareaside", _
                    "containerareaside", "")
                    .Add("length", _
                        "length", "")
                    .Add("width", _
                    "width", "")
                    .Add("locklength", _
                    "locklength", "")
                    .Add("alb_lockedareas_stream", _
                    "alb_lockedareas_stream", "")
                    ' Same triple as the empty-type fallback above, so both paths give the same
                    ' result when nothing is configured.
                    m_sConfigType = "ergocompplantarea"
                    m_sConfigAttribute = "name"
                    m_sConfigValue = "Material Area"
            End Select
        End With
    End Sub

#End Region 'Material Areas

#Region "1.4 Get Configuration for Operation (Process)"
    '______________________________________________________________________________________
    ' short description  : Reads the data from the Ergodesigner data of all
    '                      attributes that are possible for the Operation as well as
    '                      the respective Ergo values
    '                      if  there it shows the via customization attributes added
    '                          attributes
    '--------------------------------------------------------------------------------------
    Private Sub SetDataForProcess(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, _
                                ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)

        ' Operation attributes go through lAddConfigProcessAttr, which receives the key, the full
        ' session path of its slot and a TT caption, rather than adding to m_collAttributes
        ' directly.
        With m_collAttributes
            Select Case (oConfig.bDefaultConfigEmpty)
                Case False
                    ' Slots Attribute1 to Attribute15 map to fixed keys in order. Key, slot and
                    ' caption names do not always line up; for example, attribute_14 reads slot
                    ' Attribute13 and is captioned Side.
                    Call Me.lAddConfigProcessAttr _
                        ("name", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute1", TT("Name"))
                    Call Me.lAddConfigProcessAttr _
                        ("nameshort", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute2", TT("No."))
                    Call Me.lAddConfigProcessAttr _
                        ("validtime", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute3", TT("Valid is"))
                    Call Me.lAddConfigProcessAttr _
                        ("time", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute4", TT("Time"))
                    Call Me.lAddConfigProcessAttr _
                        ("calctime", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute5", TT("Calculated Time"))
                    Call Me.lAddConfigProcessAttr _
                        ("coderulefrequency", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute6", TT("Option weight"))
                    Call Me.lAddConfigProcessAttr _
                        ("valueaddingpercentage", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute7", TT("Value adding percentage"))
                    ' The key attribute_viale_1 is used as it stands, paired with the Automatic
                    ' process caption.
                    Call Me.lAddConfigProcessAttr _
                        ("attribute_viale_1", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute8", TT("Automatic process"))
                    Call Me.lAddConfigProcessAttr _
                        ("carbodyposition", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute9", TT("Body location"))
                    Call Me.lAddConfigProcessAttr _
                        ("stationlinkagefrom", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute10", TT("Station linkage from"))
                    Call Me.lAddConfigProcessAttr _
                        ("stationlinkageto", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute11", TT("Station linkage to"))
                    Call Me.lAddConfigProcessAttr _
                        ("coderulestring", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute12", TT("Option code rule"))
                    Call Me.lAddConfigProcessAttr _
                        ("attribute_14", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute13", TT("Side"))
                    Call Me.lAddConfigProcessAttr _
                        ("workheight", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute14", TT("Work height"))
                    Call Me.lAddConfigProcessAttr _
                        ("maxcar", "Balancing/configuration/ALB/Process/Attributes/" & _
                        "Attribute15", TT("Max Car"))
                    ' Attribute16 is only registered while the production line feature is set. The
                    ' default branch applies the same check, so for a given feature state both
                    ' branches produce the same key set.
                    If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
                        Call Me.lAddConfigProcessAttr _
                            ("productionline", "Balancing/configuration/ALB/Process/Attributes/" & _
                            "Attribute16", TT("Production line"))
                    End If
                    ' The triple is read from the node named by sConstCfgProc and kept exactly as
                    ' read; no empty-type fallback is applied in this branch.
                    m_sConfigType = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    sConstCfgProc, "Type", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)
                    m_sConfigAttribute = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    sConstCfgProc, "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)
                    m_sConfigValue = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, _
                    sConstCfgProc, "Value", EPIPDCLIENTLib.SESSIONDATATYPE.SESSIONTYPE_REPLACE)
                Case True
                    ' Default entries pass the caption as a fourth argument, one for one with the
                    ' captions used in the configured branch.
                    .Add("name", _
                    "name", "", TT("Name"))
                    .Add("nameshort", _
                    "nameshort", "", TT("No."))
                    .Add("validtime", _
                    "validtime", "", TT("Valid is"))
                    .Add("time", _
                    "time", "", TT("Time"))
                    .Add("calctime", _
                    "calctime", "", TT("Calculated Time"))
                    .Add("coderulefrequency", _
                    "coderulefrequency", "", TT("Option weight"))
                    .Add("valueaddingpercentage", _
                    "valueaddingpercentage", "", TT("Value adding percentage"))
                    .Add("attribute_viale_1", _
                    "attribute_viale_1", "", TT("Automatic process"))
                    .Add("carbodyposition", _
                    "carbodyposition", "", TT("Body location"))
                    .Add("stationlinkagefrom", _
                    "stationlinkagefrom", "", TT("Station linkage from"))
                    .Add("stationlinkageto", _
                    "stationlinkageto", "", TT("Station linkage to"))
                    .Add("coderulestring", _
                    "coderulestring", "", TT("Option code rule"))
                    .Add("attribute_14", _
                    "attribute_14", "", TT("Side"))
                    .Add("workheight", _
                    "workheight", "", TT("Work height"))
                    .Add("maxcar", _
                    "maxcar", "", TT("Max Car"))
                    ' Mirrors the feature check of the configured branch so the key lists stay
                    ' aligned.
                    If oFeature.IsFeatureSet(enumFeature.F_PRODUCTIONLINE) Then
                        .Add("productionline", _
                        "productionline", "", TT("Production line"))
                    End If
                    ' Fixed triple for operations when no configuration exists.
                    m_sConfigType = "ergocompprocessdefault"
                    m_sConfigAttribute = "name"
                    m_sConfigValue = "Operation"
            End Select
        End With

        ' Runs after the With block whichever branch was taken, so user-defined attributes under
        ' sConstCfgProcAttr are read only once every fixed operation attribute is in place.
        Call Me.lReadUdfAttributes(sConstCfgProcAttr)
    End Sub


#End Region 'Process

#End Region 'SetData

End Class
