Option Strict Off
Option Explicit On

Imports EPIPDCLIENTLib
Imports ERGOPLANDOIMPLLib

Partial Friend Class C_PlantypeConfig
	
    '********************************************************************************************
    ' Description: Sets the Directory Entry Data for the configuration of a Shelf
    '
    ' Parameters: oSessMan as IEP_SessionDataMng
    '             bdoServerSideProjectBDO as DOProjectRoot
    '             
    ' Returns: nothing
    '
    ' Modification history:
    '
    ' Date        Reason
    ' 30-Jun-2004 resources deletion/unload
    '********************************************************************************************
    Private Sub SetDataShelf(ByVal oSessMan As IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
        ' Appends to m_collAttributes without clearing it first, so the collection holds whatever
        ' was already in it plus the entries added here. Either branch leaves m_sConfigType,
        ' m_sConfigAttribute and m_sConfigValue set.
        With m_collAttributes
            ' Stored path when oConfig says a configuration exists; otherwise the Else branch
            ' fills in built-in defaults. Both branches add the same set of keys, so anything
            ' added to one branch must also be added to the other.
            If (Not oConfig.bDefaultConfigEmpty) Then
                ' Each key reads the "Attribute" property of a numbered node under
                ' Shelf/Attributes. The number is fixed by position: Attribute1 to Attribute9 are
                ' the nine base keys in the order they are added here. Renumbering a node moves a
                ' stored value onto a different key.
                .Add("name", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute1", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' The short name is taken exactly as GetObjectDataVB returns it from Attribute2.
                ' Nothing here checks for an empty or missing value, and nothing falls back to the
                ' key used by the default branch.
                .Add("nameshort", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute2", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Length, width and height (Attribute3 to Attribute5) are added as TYPE_STRING
                ' like every other entry, so no numeric conversion or range check is applied to
                ' them here.
                .Add("length", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute3", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Width and length are read the same way and differ only by node number. Swapping
                ' Attribute3 and Attribute4 would silently exchange the two dimensions, with no
                ' error.
                .Add("width", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute4", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Height is the fifth key added here but the last key in the default branch.
                ' Counting from an empty collection, it sits at position 5 here and at position 10
                ' there, or 28 with the shelf level feature on. Lookups should therefore go by
                ' key, not by index.
                .Add("height", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute5", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' The default-shelf flag is stored as TYPE_STRING like the rest. No conversion to
                ' a Boolean happens at this point.
                .Add("isdefaultshelf", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute6", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Inner length has its own node, Attribute7, separate from length at Attribute3.
                ' The two values are never compared or derived from each other here.
                .Add("innerlength", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute7", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' The stored level count is read as a string and is not checked here against the
                ' six per-level entries below.
                .Add("numberoflevels", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute8", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' Unlike the eight entries above, floorheight passes its own key as the third
                ' argument, as the per-level entries do. The default branch passes an empty string
                ' in that position for floorheight.
                .Add("floorheight", _
                    oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute9", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), "floorheight", _
                    "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' The feature flag is checked separately in each branch, so it alone decides
                ' whether the collection gets 9 base entries or 9 plus 18 = 27. The stored level
                ' count has no effect on how many per-level entries are added.
                If oFeature.IsFeatureSet(enumFeature.F_SHELFLEVEL_ATTRIBUTES) Then
                    ' Only read when the shelf level feature is set. With it off, the collection
                    ' holds just the nine base keys, and Attribute10 to Attribute27 are never read
                    ' even if stored. The per-level nodes come in three blocks of six: height of
                    ' level n is Attribute(9+n), angle is Attribute(15+n), protrusion is
                    ' Attribute(21+n). For level 3 that gives Attribute12, Attribute18 and
                    ' Attribute24.
                    .Add("shelflevelheight1", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute10", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight1", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 height: 9 + 2 gives Attribute11.
                    .Add("shelflevelheight2", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute11", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight2", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Every per-level entry repeats its key as the third argument. The default
                    ' branch leaves that argument empty.
                    .Add("shelflevelheight3", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute12", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight3", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 height: 9 + 4 gives Attribute13.
                    .Add("shelflevelheight4", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute13", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight4", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 height: 9 + 5 gives Attribute14.
                    .Add("shelflevelheight5", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute14", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight5", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 height is Attribute15, the last height slot. Angles begin at
                    ' Attribute16, so adding a seventh level would mean renumbering every node
                    ' after this one.
                    .Add("shelflevelheight6", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute15", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelheight6", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Angles start right after the sixth height, at Attribute16.
                    .Add("shelflevelangle1", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute16", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle1", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 angle: 15 + 2 gives Attribute17.
                    .Add("shelflevelangle2", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute17", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle2", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 3 angle: 15 + 3 gives Attribute18, which is six nodes after the level
                    ' 3 height at Attribute12.
                    .Add("shelflevelangle3", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute18", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle3", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 angle: 15 + 4 gives Attribute19.
                    .Add("shelflevelangle4", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute19", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle4", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 angle: 15 + 5 gives Attribute20.
                    .Add("shelflevelangle5", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute20", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle5", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 angle: 15 + 6 gives Attribute21, the last angle slot before
                    ' protrusions begin.
                    .Add("shelflevelangle6", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute21", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelangle6", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Protrusions start right after the sixth angle, at Attribute22; level 6 ends
                    ' the numbering at Attribute27.
                    .Add("shelflevelprotrude1", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute22", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude1", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 protrusion: 21 + 2 gives Attribute23.
                    .Add("shelflevelprotrude2", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute23", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude2", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 3 protrusion: 21 + 3 gives Attribute24, which is six nodes after the
                    ' level 3 angle.
                    .Add("shelflevelprotrude3", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute24", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude3", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 protrusion: 21 + 4 gives Attribute25.
                    .Add("shelflevelprotrude4", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute25", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude4", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 protrusion: 21 + 5 gives Attribute26.
                    .Add("shelflevelprotrude5", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute26", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude5", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 protrusion: 21 + 6 gives Attribute27, the highest node this method
                    ' reads.
                    .Add("shelflevelprotrude6", _
                        oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf/Attributes/Attribute27", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value), _
                        "shelflevelprotrude6", _
                        "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                End If

                ' These three values come from properties of the Shelf node itself, not from one
                ' of its numbered Attributes children.
                m_sConfigType = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf", "Type", SESSIONDATATYPE.SESSIONDATATYPE_Value)
                ' This reads the same "Attribute" property name that the numbered children use,
                ' but from the Shelf node itself. The result names which attribute identifies the
                ' configuration, not a shelf value.
                m_sConfigAttribute = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf", "Attribute", SESSIONDATATYPE.SESSIONDATATYPE_Value)
                ' The three reads do not depend on each other, so their order does not matter.
                ' Each returned value is assigned without a CStr, which Option Strict Off allows.
                m_sConfigValue = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Shelf", "Value", SESSIONDATATYPE.SESSIONDATATYPE_Value)

            Else
                ' With no stored configuration, each entry uses its own key as its value. The keys
                ' are added in a different order from the stored branch, but the set of keys is
                ' the same.
                .Add("name", _
                    "name", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' The value equals the key, so "nameshort" maps to "nameshort". Any later lookup
                ' by key therefore finds the same name whichever branch ran.
                .Add("nameshort", _
                    "nameshort", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Default length entry. It matches the stored branch's key but is the third entry
                ' here as well.
                .Add("length", _
                    "length", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Default width entry, added fourth as in the stored branch.
                .Add("width", _
                    "width", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' In this branch innerlength comes fifth, straight after width. In the stored
                ' branch it is seventh, after height and isdefaultshelf.
                .Add("innerlength", _
                    "innerlength", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' Unlike the stored branch, floorheight passes an empty third argument here.
                .Add("floorheight", _
                    "floorheight", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' With the feature on, this block adds 18 entries. Together with the nine base
                ' keys that gives 27, the same count as the stored branch.
                If oFeature.IsFeatureSet(enumFeature.F_SHELFLEVEL_ATTRIBUTES) Then
                    ' Six levels per kind, matching Attribute10 to Attribute27 in the stored
                    ' branch.
                    .Add("shelflevelheight1", _
                        "shelflevelheight1", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 height default, the counterpart of Attribute11.
                    .Add("shelflevelheight2", _
                        "shelflevelheight2", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 3 height default, the counterpart of Attribute12.
                    .Add("shelflevelheight3", _
                        "shelflevelheight3", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 height default, the counterpart of Attribute13.
                    .Add("shelflevelheight4", _
                        "shelflevelheight4", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 height default, the counterpart of Attribute14.
                    .Add("shelflevelheight5", _
                        "shelflevelheight5", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 height default, the counterpart of Attribute15.
                    .Add("shelflevelheight6", _
                        "shelflevelheight6", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Angles follow the six heights in the same order as the stored branch. Level
                    ' 1 here is the counterpart of Attribute16.
                    .Add("shelflevelangle1", _
                        "shelflevelangle1", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 angle default, the counterpart of Attribute17.
                    .Add("shelflevelangle2", _
                        "shelflevelangle2", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 3 angle default, the counterpart of Attribute18.
                    .Add("shelflevelangle3", _
                        "shelflevelangle3", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 angle default, the counterpart of Attribute19.
                    .Add("shelflevelangle4", _
                        "shelflevelangle4", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 angle default, the counterpart of Attribute20.
                    .Add("shelflevelangle5", _
                        "shelflevelangle5", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 angle default, the counterpart of Attribute21.
                    .Add("shelflevelangle6", _
                        "shelflevelangle6", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Protrusions follow the angles. Level 1 here is the counterpart of
                    ' Attribute22.
                    .Add("shelflevelprotrude1", _
                        "shelflevelprotrude1", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 2 protrusion default, the counterpart of Attribute23.
                    .Add("shelflevelprotrude2", _
                        "shelflevelprotrude2", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 3 protrusion default, the counterpart of Attribute24.
                    .Add("shelflevelprotrude3", _
                        "shelflevelprotrude3", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 4 protrusion default, the counterpart of Attribute25.
                    .Add("shelflevelprotrude4", _
                        "shelflevelprotrude4", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 5 protrusion default, the counterpart of Attribute26.
                    .Add("shelflevelprotrude5", _
                        "shelflevelprotrude5", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                    ' Level 6 protrusion default, the counterpart of Attribute27 and the last
                    ' per-level entry.
                    .Add("shelflevelprotrude6", _
                        "shelflevelprotrude6", _
                        "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                End If

                ' Added after the per-level block here, while the stored branch adds it before
                ' floorheight.
                .Add("numberoflevels", _
                    "numberoflevels", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' The default-shelf flag falls back to its own key name, not to a Boolean-looking
                ' value.
                .Add("isdefaultshelf", _
                    "isdefaultshelf", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")
                    
                ' Height is added last in this branch. Its position therefore shifts by 18
                ' depending on the feature flag, while in the stored branch it stays fifth.
                .Add("height", _
                    "height", _
                    "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, enumPageMode.PG_USERDEFINED, 0, "")

                ' Fixed defaults used in place of the Type, Attribute and Value properties that
                ' the stored branch reads from the Shelf node.
                m_sConfigAttribute = "name"
                ' The value "Shelf" identifies this configuration through the name attribute
                ' assigned just above.
                m_sConfigValue = "Shelf"
                ' These assignments come in a different order from the stored branch's reads of
                ' Type, Attribute and Value. Each is independent, so the order has no effect.
                m_sConfigType = "ergocompplantdefault"

            End If
        End With
    End Sub
End Class
