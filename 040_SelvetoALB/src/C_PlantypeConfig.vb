' Builds the balancing configuration for one plan type from values stored on the server-side
' project object under the "Balancing/configuration/ALB" tree, and fills an attribute collection
' from them. Each SetDataFor routine handles one plan type. When the global default configuration
' is flagged empty, it writes hard-coded attribute names and filter strings; otherwise it asks the
' session manager for the configured ones. lAddConfigProcessAttr adds a single attribute and uses
' mapDataType to turn the stored type name into an enumDataType, and callers read the results back
' through the properties.
Option Strict Off
Option Explicit On

Partial Friend Class C_PlantypeConfig

   ''' <summary>
   ''' Root of the configuration paths, which the process and TSA constants below extend; for
   ''' example, sConstCfgProcAttr becomes "Balancing/configuration/ALB/Process/Attributes/".
   ''' </summary>
   Private Const sConstCfgALB As String = "Balancing/configuration/ALB/"
   Private Const sConstCfgProc As String = sConstCfgALB & "Process"
   Private Const sConstCfgProcAttr As String = sConstCfgProc & "/Attributes/"

   Private Const scPathTSA As String = sConstCfgALB & "TSA"
   Private Const scPathTSAAttr As String = scPathTSA & "/Attributes/"

   'Configuration of the plantype
   Private m_enumConfiguration As enumConfiguration
   ''' <summary>
   ''' The type, attribute and value strings are overwritten together by SetDataForProcessPlan and
   ''' SetDataForLine, so after either call they describe the plan type it loaded, unless they are
   ''' later changed through the properties.
   ''' </summary>
   Private m_sConfigType As String
   Private m_sConfigAttribute As String
   Private m_sConfigValue As String

   Friend Property sConfigValue() As String
      Get
         sConfigValue = m_sConfigValue
      End Get
      Set(ByVal Value As String)
         m_sConfigValue = Value
      End Set
   End Property

   Friend Property sConfigType() As String
      Get
         sConfigType = m_sConfigType
      End Get
      Set(ByVal Value As String)
         m_sConfigType = Value
      End Set
   End Property

   Friend Property sConfigAttribute() As String
      Get
         sConfigAttribute = m_sConfigAttribute
      End Get
      Set(ByVal Value As String)
         m_sConfigAttribute = Value
      End Set
   End Property

   Friend Property eConfiguration() As enumConfiguration
      Get
         eConfiguration = m_enumConfiguration
      End Get
      Set(ByVal Value As enumConfiguration)
         m_enumConfiguration = Value
      End Set
   End Property

   ''' <summary>
   ''' Exposes the attribute collection that lAddConfigProcessAttr and both SetDataFor routines
   ''' append to; assigning a new collection replaces what they filled.
   ''' </summary>
   Friend Property collAttributes() As C_AttributeConfigColl
      Get
         Return m_collAttributes
      End Get
      Set(ByVal Value As C_AttributeConfigColl)
         m_collAttributes = Value
      End Set
   End Property

   ''' <summary>
   ''' Upper-cases the name before matching, so "double" and "DOUBLE" both give TYPE_FLOAT. INTEGER
   ''' is the only name mapped to TYPE_NUMBER, while FLOAT, NUMBER and DOUBLE all map to TYPE_FLOAT.
   ''' </summary>
   Private Function mapDataType(ByRef sDataType As String) As enumDataType
      Dim eReturn As enumDataType = enumDataType.TYPE_STRING

      Select Case UCase(sDataType)
         Case "BOOL"
            eReturn = enumDataType.TYPE_BOOL
         Case "INTEGER"
            eReturn = enumDataType.TYPE_NUMBER
         Case "FLOAT", "NUMBER"
            eReturn = enumDataType.TYPE_FLOAT
         Case "DOUBLE"
            eReturn = enumDataType.TYPE_FLOAT
         Case "STRING"
            eReturn = enumDataType.TYPE_STRING
         ' DATE and any unknown name only raise a debug message and keep the TYPE_STRING default,
         ' so the caller still gets a type back.
         Case "DATE"
            gDebugMsgBox("DATE not supported?")
         Case Else
            gDebugMsgBox("UNsupported CASE!")
      End Select
      mapDataType = eReturn
   End Function

   ''' <summary>
   ''' Reads the settings stored under sConfName through the client session and adds one entry named
   ''' sAttrName to m_collAttributes, with full type information only when the setting is marked
   ''' searchable.
   ''' </summary>
   Private Sub lAddConfigProcessAttr(ByRef sAttrName As String, ByRef sConfName As String, Optional ByRef sUIName As String = "")
      Dim dModifier As Double, eType As enumDataType
      With oCDataMan.oCE5_Client
        Dim bSearchable As Boolean
        ' The key is read as "Serchable", spelled exactly this way, and the returned string is
        ' converted to Boolean implicitly because Option Strict is off.
        bSearchable = .oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sConfName, "Serchable", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
        Dim sAttr As String
        sAttr = .oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sConfName, "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
        Dim sDataType As String
        ' Only searchable attributes read Datatype and get the caller's UI name, the mapped type,
        ' 3 and dModifier. All others are added with an empty UI name, TYPE_STRING, -1 and 0.
        If bSearchable Then
          sDataType = .oSDMSession.GetObjectDataVB(.bdoServerSideBDO_Project, sConfName, "Datatype", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)

          ' dModifier stays 0 for every other name. 0.016667 is about 1/60, matching the
          ' seconds-to-minutes note: 120 × 0.016667 ≈ 2.0.
          If sAttrName = "time" Or sAttrName = "calctime" Then
            dModifier = 0.016667 'SEC to MIN
          End If
          eType = mapDataType(sDataType)

          'data_IN conversion reqired
          m_collAttributes.Add(sAttrName, sAttr, "", sUIName, False, False, True, eType, 3, dModifier, modMain.enumPageMode.PG_USERDEFINED, 0, "")
        Else
          m_collAttributes.Add(sAttrName, sAttr, "", "", False, False, False, enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
        End If
      End With
   End Sub

   ''' <summary>
   ''' Fills the collection and the type/attribute/value strings for a process plan, branching on
   ''' the global bDefaultConfigEmpty flag rather than on anything read from the session.
   ''' </summary>
   Private Sub SetDataForProcessPlan(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
       Select Case modMain.oConfig.bDefaultConfigEmpty
           Case False
               ' With a configuration present, the mapped name of "identifier" comes from
               ' ProcessPlan/Attributes/Attribute1, and "nameshort" is passed as the third
               ' argument. The default branch instead puts "nameshort" second and leaves the third
               ' argument empty.
               m_collAttributes.Add("identifier", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "nameshort", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_sConfigType = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan", "Type", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
               m_sConfigAttribute = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
               m_sConfigValue = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/ProcessPlan", "Value", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)

           ' Without a stored configuration the strings fall back to fixed values: an empty type
           ' and value, with "name" as the attribute.
           Case True
               m_collAttributes.Add("identifier", "nameshort", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_sConfigType = ""
               m_sConfigAttribute = "name"
               m_sConfigValue = ""
       End Select


   End Sub
   ''' <summary>
   ''' Follows the same pattern as SetDataForProcessPlan for a line, adding the same six attributes
   ''' in the same order in both branches.
   ''' </summary>
   Private Sub SetDataForLine(ByVal oSessMan As EPIPDCLIENTLib.IEP_SessionDataMng, ByVal bdoServerSideProjectBDO As ERGOPLANDOIMPLLib.DOProjectRoot)
       Select Case modMain.oConfig.bDefaultConfigEmpty
           Case False
               ' Attribute1, 2, 3, 5 and 6 are read from the Line node. viale_version is added
               ' under its own name in both branches without a session read, so Attribute4 is
               ' never consulted here.
               m_collAttributes.Add("setuptime", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line/Attributes/Attribute1", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("setuptimereduced", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line/Attributes/Attribute2", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("bodydirection", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line/Attributes/Attribute3", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("viale_version", "viale_version", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("cycletime", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line/Attributes/Attribute5", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               ' alb_fix_layout is the only line attribute that also passes its own name as the
               ' third argument.
               m_collAttributes.Add("alb_fix_layout", oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line/Attributes/Attribute6", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING), "alb_fix_layout", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")

               m_sConfigType = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line", "Type", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
               m_sConfigAttribute = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line", "Attribute", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)
               m_sConfigValue = oSessMan.GetObjectDataVB(bdoServerSideProjectBDO, "Balancing/configuration/ALB/Line", "Value", EPIPDCLIENTLib.SESSIONDATATYPE.ESIC_DATATYPE_STRING)

           ' The default branch maps every attribute to its own name and sets type
           ' "ergocompplantdefault", attribute "name" and value "Line".
           Case True
               m_collAttributes.Add("setuptime", "setuptime", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("setuptimereduced", "setuptimereduced", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("bodydirection", "bodydirection", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("viale_version", "viale_version", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("cycletime", "cycletime", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_collAttributes.Add("alb_fix_layout", "alb_fix_layout", "", "", False, False, False, modS_HelperFunctions.enumDataType.TYPE_STRING, -1, 0, modMain.enumPageMode.PG_USERDEFINED, 0, "")
               m_sConfigType = "ergocompplantdefault"
               m_sConfigAttribute = "name"
               m_sConfigValue = "Line"
       End Select


   End Sub
End Class
