' Supplies the variant-matrix form of product variants, in which each variant is a calc model
' object reached from the process plan through a configured relation type. Relation type names are
' resolved from configuration in the constructor, with the string constants as fallbacks. The
' inherited base class calls the overrides to find variants, load their attributes and create,
' find or delete the line-to-variant relation. A variant's processes are the leaf processes of the
' plan that are also related to that variant, and each relation's weighting is copied into the
' process. The client's process plan, line and process graph objects must be set before these
' members are used.
Option Explicit On
Option Strict On

Imports BASE = Selveto.ALB
Imports EPG = ERGOPLANDOIMPLLib

Friend Class CE5_ProductVariant_VariantMatrix
    Inherits BASE.CE5_ProductVariant

#Region " Member-Variables Configuration "

    Public Const ePTRelLineCalcModel As enumConfiguration = enumConfiguration.PT_RELATION_LINE_TO_CALCMODEL
    Public Const ePTRelProcCalcModel As enumConfiguration = enumConfiguration.PT_RELATION_PROC_TO_CALCMODEL
    ''' <summary>
    ''' Fallback relation type names used when the configuration supplies none; sDefaultNameRelPRP
    ''' is passed to GetRelation as it stands, with no configuration lookup.
    ''' </summary>
    Public Const sDefaultNameRelLineCalcModel As String = "balancing_resource_balances_variant"
    Public Const sDefaultNameRelPRP As String = "balancing_proc_isbalancedby_resource"
    Public Const sDefaultNameRelProcCalcModel As String = "component_variant"
#Region " Member-Variables AppConfig.xml "
    ''' <summary>
    ''' Resolved once in the constructor and read-only afterwards, so a later configuration change
    ''' affects only new instances.
    ''' </summary>
    Private ReadOnly m_sNameRelLineCalcModel As String
    Private ReadOnly m_sNameRelProcCalcModel As String
#End Region ' Member-Variables Configuration

#End Region

#Region " Member-Variables AppData "

    ''' <summary>
    ''' OID of the process plan captured at construction; lLoadProductVariantAttributes copies it
    ''' into every variant's sOIDProcPlan.
    ''' </summary>
    Private ReadOnly m_sOIDWorkPlan As String = Nothing
    Private ReadOnly m_oSessionDataMng As EPIPDCLIENTLib.IEP_SessionDataMng
#End Region

#Region " Construction -- Destruction "

    ''' <summary>
    ''' The base constructor receives the same two configuration keys whose names are resolved
    ''' below; oClient.oBDO_Proc must already be set, because its OID is read at the end.
    ''' </summary>
    Public Sub New(ByRef oClient As CE5_Client)
        MyBase.New(oClient, enumConfiguration.PT_RELATION_LINE_TO_CALCMODEL, _
            enumConfiguration.PT_RELATION_PROC_TO_CALCMODEL)

#Region " instantiation of member-variables AppConfig.xml "

        m_sNameRelLineCalcModel = oConfig.GetPTType(enumConfiguration.PT_RELATION_LINE_TO_CALCMODEL, _
                                                    sDefaultNameRelLineCalcModel)
        m_sNameRelProcCalcModel = oConfig.GetPTType(enumConfiguration.PT_RELATION_PROC_TO_CALCMODEL, _
                                                    sDefaultNameRelProcCalcModel)
#End Region ' Member-Variables Configuration

#Region " instantiation of member-variables AppData "
        m_oSessionDataMng = oClient.oSDMSession
        ' Construction fails at once when the client has no session data manager, rather than
        ' failing later in a member that uses it.
        If m_oSessionDataMng Is Nothing Then
            Throw New ArgumentNullException(NameOf(m_oSessionDataMng))
        End If

        ' Read through the inherited m_oClient rather than the oClient parameter.
        m_sOIDWorkPlan = CStr(m_oClient.oBDO_Proc.GetAttribute("OID"))
#End Region

    End Sub

#End Region

#Region " PP Specific Methods "

#Region " methods of class CE5_ProductVariant "

    ''' <summary>
    ''' Returns the relations of the Product Variant to its leaf Processes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function GetRelationsToProcesses(ByVal oProductVariant As CD_ProductVariant) _
        As List(Of CE5_Relation)
        ' Builds the plan's leaf processes keyed by OID, then keeps only the variant's process
        ' relations whose target is among them. Example: leaves A, B, C and a variant related to
        ' B, C, D give the relations for B and C.
        Dim oDictLeafProcs As Dictionary(Of String, EPG.DOProjectRoot) = lGetLeafProcesses(m_oClient.oBDO_Proc)
        Dim oDictProcsforProductVar As Dictionary(Of String, _
                                                    CE5_Relation) = lGetProcessesForProductVariant(oProductVariant, _
                                                                                                    oDictLeafProcs)
        Return New List(Of CE5_Relation)(oDictProcsforProductVar.Values)
    End Function

    ''' <summary>
    ''' Loads the weighting of the relation into the Process.
    ''' </summary>
    ''' <param name="bdoRelation">Relation PV - Proc</param>
    ''' <param name="oProcess">Process</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadRelPVProcAttributes(ByVal bdoRelation As EPG.DOProjectRoot, _
                                                 ByVal oProcess As CD_Process)
        ' Both arguments are checked before the base call, so the base never receives Nothing from
        ' this override.
        If bdoRelation Is Nothing Then
            Throw New ArgumentNullException(NameOf(bdoRelation))
        End If
        If oProcess Is Nothing Then
            Throw New ArgumentNullException(NameOf(oProcess))
        End If

        ' The base loads the shared attributes first; the lines after it then overwrite
        ' dCodeweight and clear sCoderule, so the order of these steps matters.
        MyBase.LoadRelPVProcAttributes(bdoRelation, oProcess)
        Dim sName As String = oConfig.GetAttName(enumConfiguration.PT_CALCMODEL, _
                                                "weighting", _
                                                "weighting")
        ' The weighting attribute name comes from the calc model configuration but is read from
        ' the relation object; a value that cannot be converted to Double makes CDbl throw.
        Dim dValue As Double = CDbl(bdoRelation.GetAttribute(sName))
        oProcess.dCodeweight = dValue
        oProcess.sCoderule = ""
    End Sub

#End Region

#Region " methods of class CE5_ProductVariant_VariantMatrix "

    ''' <summary>
    ''' Get possible Product Variants for new Balancing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function GetPossibleProductVariants() As Dictionary(Of String, EPG.DOProjectRoot)
        ' Follows the configured process-to-calc-model relation from the process plan, so only
        ' calc models linked to this plan count as candidates.
        Dim oRelations As List(Of CE5_Relation) = CE5_Relation.GetRelations(m_oClient.oBDO_Proc, _
                                                                            m_sNameRelProcCalcModel, _
                                                                            CE5_Relation.enumDirection.TOWARDS_RELATION, _
                                                                            Nothing, _
                                                                            True)
        Dim oDictVariants As New Dictionary(Of String, EPG.DOProjectRoot)
        For Each oRelation As CE5_Relation In oRelations
            Dim sOIDPV As String = CStr(oRelation.bdoTarget.GetAttribute("OID"))
            ' A variant reached through several relations is added once, and the first relation's
            ' target object is kept.
            If Not oDictVariants.ContainsKey(sOIDPV) Then
                oDictVariants.Add(sOIDPV, oRelation.bdoTarget)
            End If
        Next
        Return oDictVariants
    End Function

#End Region

#End Region

#Region " Get -- CRUD Interface "

    Protected Overrides Function GetRelationsToProductVariants(ByVal bdoLine As EPG.DOProjectRoot) As List(Of CE5_Relation)
        ' The relations are read from the client's current line object with the configured
        ' line-to-calc-model name.
        Return CE5_Relation.GetRelations(m_oClient.oBDO_Line, m_sNameRelLineCalcModel, _
                                         CE5_Relation.enumDirection.TOWARDS_RELATION, Nothing, True)
    End Function

    Protected Overrides Function GetProductVariantsForNewBalancing() As List(Of EPG.DOProjectRoot)
        ' Copies the dictionary values into a new list, so later changes to the list do not affect
        ' the dictionary.
        Return New List(Of EPG.DOProjectRoot)(GetPossibleProductVariants().Values)
    End Function

    Protected Overrides Sub lLoadProductVariantAttributes(ByVal bdoCalcModel As EPG.DOProjectRoot, _
                                                          ByVal oProductVariant As CD_ProductVariant)
        ' The calc model is read-locked before its attributes are read.
        m_oClient.LockObject(bdoCalcModel, EPIPDCLIENTLib.EPLockMode.EPLockModeRead, True)
        Dim sNameAttrName As String = oConfig.GetAttName(enumConfiguration.PT_CALCMODEL, _
                                                            "name", "name")
        Dim sNameAttrNameShort As String = oConfig.GetAttName(enumConfiguration.PT_CALCMODEL, _
                                                                "nameshort", "nameshort")
        Dim sNameAttrOID As String = "OID"
        ' The identifier attribute name is looked up under the process plan configuration, with
        ' "nameshort" as its default, but it is read from the calc model object.
        Dim sNameAttrProcWP As String = oConfig.GetAttName(enumConfiguration.PT_PROCESSPLAN, _
                                                                "identifier", "nameshort")
        ' All four attributes are requested as strings with an empty default; gGetAttributes
        ' returns a Collection keyed by attribute name, which the lines below index into.
        Dim oAttrColl As New CE5_AttributeColl()
        oAttrColl.Add(sNameAttrName, enumDataType.TYPE_STRING, "")
        oAttrColl.Add(sNameAttrNameShort, enumDataType.TYPE_STRING, "")
        oAttrColl.Add(sNameAttrOID, enumDataType.TYPE_STRING, "")
        oAttrColl.Add(sNameAttrProcWP, enumDataType.TYPE_STRING, "")

        Dim oVariant As Collection = oAttrColl.gGetAttributes(bdoCalcModel)
        oProductVariant.sOIDReal = CStr(oVariant(sNameAttrOID))
        ' In this variant type, sOID and sOIDReal hold the same calc model OID.
        oProductVariant.sOID = oProductVariant.sOIDReal
        oProductVariant.sOIDProcPlan = m_sOIDWorkPlan
        oProductVariant.sName = CStr(oVariant(sNameAttrName))
        Dim sNumber As String = CStr(oVariant(sNameAttrNameShort))
        ' Falls back to the name when nameshort is empty. Example: name "V1" with an empty
        ' nameshort gives sNumber "V1".
        If String.IsNullOrEmpty(sNumber) Then
            oProductVariant.sNumber = oProductVariant.sName
        Else
            oProductVariant.sNumber = sNumber
        End If

        oProductVariant.sProcGraphName = oProductVariant.sName
        oProductVariant.sIdentifier = CStr(oVariant(sNameAttrProcWP))
    End Sub

    ''' <summary>
    ''' Add new Line - CalcModel Relation.
    ''' </summary>
    ''' <param name="oProductVariant">ProductVariant</param>
    ''' <param name="bdoLine">Line</param>
    ''' <returns>new Line - CalcModel Relation</returns>
    ''' <remarks>Attention: for AppModel line only!</remarks>
    Protected Overrides Function lCreateRelLinePV(ByVal oProductVariant As CD_ProductVariant, _
                                                    ByVal bdoLine As EPG.DOProjectRoot) As CE5_Relation
        ' The calc model is fetched by sOIDReal and becomes the target of a new relation from
        ' bdoLine.
        Dim bdoCalcModel As EPG.DOProjectRoot = CType(m_oQueryMachine.GetObjectById( _
            oProductVariant.sOIDReal), EPG.DOProjectRoot)
        Dim oRelLineCalcM As CE5_Relation = CE5_Relation.CreateRelation(bdoLine, _
                                                                        bdoCalcModel, _
                                                                        m_sNameRelLineCalcModel, _
                                                                        CE5_Relation.enumDirection.TOWARDS_RELATION)
        oProductVariant.bRelationBalancesPGExists = True
        ' Both the calc model and the process plan are read-locked; lDeleteRelLinePV later
        ' releases only the calc model's lock.
        m_oClient.LockObject(bdoCalcModel, EPIPDCLIENTLib.EPLockMode.EPLockModeRead, True)
        m_oClient.LockObject(m_oClient.oBDO_Proc, EPIPDCLIENTLib.EPLockMode.EPLockModeRead, True)

        Return oRelLineCalcM
    End Function

    Protected Overrides Function lGetRelLinePV(ByVal oProductVariant As CD_ProductVariant, _
                                               ByVal bdoLine As EPG.DOProjectRoot) As CE5_Relation
        ' A temporary sOIDRelation makes the method return Nothing without any query, so callers
        ' must handle Nothing.
        If Not oCDataMan.IsTempID(oProductVariant.sOIDRelation) Then
            Dim bdoCalcModel As EPG.DOProjectRoot = _
                CType(m_oClient.oQueryMachine.GetObjectById(oProductVariant.sOIDRelation), _
                        EPG.DOProjectRoot)
            ' The object found by sOIDRelation is the start of the lookup, and the relation type
            ' is the sDefaultNameRelPRP constant rather than a configured name.
            Dim oRelLineCalcM As CE5_Relation = CE5_Relation.GetRelation(bdoCalcModel, _
                                                                        bdoLine, _
                                                                        Nothing, _
                                                                        sDefaultNameRelPRP, _
                                                                        CE5_Relation.enumDirection.TOWARDS_RELATION, _
                                                                        Nothing, _
                                                                        True)
            Return oRelLineCalcM
        Else
            Return Nothing
        End If
    End Function

    Protected Overrides Sub lDeleteRelLinePV(ByVal oProductVariant As CD_ProductVariant, _
                                            ByVal bdoLine As EPG.DOProjectRoot)
        ' When lGetRelLinePV returns Nothing, for example for a temporary ID, nothing is deleted
        ' and no lock is released.
        Dim oRelLineCalcM As CE5_Relation = lGetRelLinePV(oProductVariant, bdoLine)
        If Not oRelLineCalcM Is Nothing Then
            oRelLineCalcM.bdoRelation.Delete(CType(1, EPG.EPDeleteOptions))
            ' Releases the read lock on the variant object. The line and the process plan stay
            ' locked for the session; UnlockAllObjects releases them.
            m_oClient.UnlockObject(oRelLineCalcM.bdoTarget, EPIPDCLIENTLib.EPLockMode.EPLockModeRead)
        End If
    End Sub

    ''' <summary>
    ''' returns OID of nodes relation or CalcGraph Root
    ''' </summary>
    ''' <param name="oProductVariant">not needed in this ProductVariant type</param>
    Protected Overrides Function lGetProcessGraphOID(ByVal oProductVariant As CD_ProductVariant) As String
        ' Returns the client's process graph root OID for every variant, whatever the argument is.
        Return CStr(m_oClient.oBDO_ProcGraph.GetAttribute("OID"))
    End Function

#End Region

#Region " Helper Functions for Get "

    ''' <summary>
    ''' returns all Leaf Processes
    ''' </summary>
    ''' <param name="bdoProcessTree">Task</param>
    Private Function lGetLeafProcesses(ByVal bdoProcessTree As EPG.DOProjectRoot) As Dictionary(Of String, EPG.DOProjectRoot)
        ' Collects the leaves of the "nodes" hierarchy below the given object.
        Dim oRelations As List(Of CE5_Relation) = CE5_Relation.GetLeafs(bdoProcessTree, "nodes", _
                                                                        CE5_Relation.enumDirection.TOWARDS_RELATION, _
                                                                        Nothing, True)
        Dim oDictAllProcs As New Dictionary(Of String, EPG.DOProjectRoot)
        For Each oRelation As CE5_Relation In oRelations
            ' Leaves whose type is not the configured process type are dropped, and a process
            ' reached twice is stored once.
            If gIsTypeOk(oRelation.bdoTarget, enumConfiguration.PT_PROCESS, False) Then
                Dim bdoProc As EPG.DOProjectRoot = oRelation.bdoTarget
                Dim sOID As String = CStr(bdoProc.GetAttribute("OID"))

                If Not oDictAllProcs.ContainsKey(sOID) Then
                    oDictAllProcs.Add(sOID, bdoProc)
                End If
            End If
        Next
        Return oDictAllProcs
    End Function

    ''' <summary>
    ''' get Processes for Product Variant
    ''' </summary>
    ''' <param name="oProductVariant">Product Variant</param>
    ''' <param name="oDictAllProcs">Dictionary of all Processes</param>
    ''' <returns>Dictionary of Processes for Product Variant</returns>
    Private Function lGetProcessesForProductVariant(ByVal oProductVariant As CD_ProductVariant, _
                                                    ByVal oDictAllProcs As Dictionary(Of String, EPG.DOProjectRoot)) _
                                                    As Dictionary(Of String, CE5_Relation)
        Dim bdoProductVariant As EPG.DOProjectRoot = CType(m_oQueryMachine.GetObjectById(oProductVariant.sOIDReal), _
                                         EPG.DOProjectRoot)
        ' The name is read from configuration with sDefaultNameRelProcCalcModel as fallback,
        ' as in the constructor.
        Dim sRelNameProcCalcM As String = oConfig.GetPTType(enumConfiguration.PT_RELATION_PROC_TO_CALCMODEL, _
                                                     sDefaultNameRelProcCalcModel)
        ' AGAINST_RELATION follows the relation backwards, from the variant to the processes that
        ' point to it.
        Dim oRelationsProcPV As List(Of CE5_Relation) = CE5_Relation.GetRelations(bdoProductVariant, _
                                                                                 sRelNameProcCalcM, _
                                                                                 CE5_Relation.enumDirection.AGAINST_RELATION, _
                                                                                 Nothing, _
                                                                                 True)
        Dim oDictProcs As New Dictionary(Of String, CE5_Relation)
        For Each oRelation As CE5_Relation In oRelationsProcPV
            Dim sOIDProcic As String = CStr(oRelation.bdoTarget.GetAttribute("OID"))
            ' Keeps only processes that are leaves of the process plan. A process linked twice
            ' to the same variant is added once, and the first relation found wins.
            If oDictAllProcs.ContainsKey(sOIDProcic) AndAlso Not oDictProcs.ContainsKey(sOIDProcic) Then
                oDictProcs.Add(sOIDProcic, oRelation)
            End If
        Next

        Return oDictProcs
    End Function

    ''' <summary>
    ''' Splits on ';', skips empty elements and cuts each element at its last '|'. Example:
    ''' "A|1;B|2;" gives "A" and "B". Each non-empty element must contain '|', otherwise Remove
    ''' throws; a null string throws at Split.
    ''' </summary>
    Private Function lParseCalcModelIds(ByVal sStr As String) As List(Of String)
        Dim strElements As String() = sStr.Split(New Char() {";"c})
        Dim oList As New List(Of String)
        For Each strElement As String In strElements
            If Not String.Empty.Equals(strElement) Then
                ' remove additional '|'
                oList.Add(strElement.Remove(strElement.LastIndexOf("|"c)))
            End If
        Next
        Return oList
    End Function

#End Region

End Class
