' Treats a work plan as a product variant type for line balancing. GetPossibleProductVariants
' lists candidate work plans or process graphs from the project, keyed by OID.
' lLoadProductVariantAttributes copies OIDs, names and the identifier from a work plan and its
' single process graph into a CD_ProductVariant. The relation methods then use those OIDs to
' create, read and delete the line–work plan relation, whose type name is set once in the
' constructor. Without the process graph license, a work plan may have no graph; it then gets a
' temporary OID, and later steps check for a real object before locking it.
Option Explicit On
Imports ERGOPLANDOIMPLLib

Friend Class CE5_ProductVariant_Workplan
    Inherits CE5_ProductVariant

    ''' <summary>
    ''' Relation type between the balancing line and the work plan, read from configuration in the
    ''' constructor and used by every create, read and delete of that relation below.
    ''' </summary>
    Private ReadOnly m_sNameRelPRP As String
    Public Const sDefaultNameRelPRP As String = "balancing_proc_isbalancedby_resource"


    ''' <summary>erstellt eine Instanz des Produktvariantentyps Arbeitsplan</summary>
    Public Sub New(ByRef oClient As CE5_Client)

        MyBase.New(oClient, enumConfiguration.PT_PROCPLAN_RUNNINGON_PLANT, enumConfiguration.PT_PROCPLAN_RUNNINGON_PLANT)
        ' The configured relation type is used if present; otherwise the lookup falls back to
        ' sDefaultNameRelPRP.
        m_sNameRelPRP = oConfig.GetPTType(enumConfiguration.PT_PROCPLAN_RUNNINGON_PLANT, sDefaultNameRelPRP)

    End Sub

    ''' <summary>Liefert die Beziehungen zu den Produktionsobjekten wozu die Produktvariante alloziert werden kann</summary>
    Public Overrides Function GetRelationsToProcesses(oProductVariant As CD_ProductVariant) As List(Of CE5_Relation)
        ' sOIDProcPlan is dereferenced below, so a missing variant is rejected up front.
        If oProductVariant Is Nothing Then Throw New ArgumentNullException("oProductVariant")
        ' The attribute name configured for "sortindex" on processes (default "sortindex") is
        ' handed to GetRelations together with the "nodes" relation.
        Dim sNameRelRunOnPlant As String = oConfig.GetAttName(enumConfiguration.PT_PROCESS, "sortindex", "sortindex")
        ' sOIDProcPlan is the work plan OID filled in by lLoadProductVariantAttributes, so
        ' attributes must be loaded before this is called.
        Dim oProcPlan As DOProjectRoot = CType(m_oQueryMachine.GetObjectById(oProductVariant.sOIDProcPlan), DOProjectRoot)
        Dim oListAll As List(Of CE5_Relation) = CE5_Relation.GetRelations(oProcPlan, "nodes", CE5_Relation.enumDirection.TOWARDS_RELATION, sNameRelRunOnPlant, True)
        Dim oListRelations As New List(Of CE5_Relation)
        For Each oRelation As CE5_Relation In oListAll
            ' Only targets of the configured process type are kept; other node types reached
            ' through "nodes" are dropped.
            If gIsTypeOk(oRelation.bdoTarget, enumConfiguration.PT_PROCESS, False) Then oListRelations.Add(oRelation)
        Next
        Return oListRelations
    End Function


    ''' <summary>erzeugt eine Collection der in dem Model vorhandenen Prozessgraphen</summary>
    ''' <returns>Eine Collection der im Model vorhandenen Objekte von Typ PROCESSGRAPH</returns>
    Public Overrides Function GetPossibleProductVariants() As Dictionary(Of String, DOProjectRoot)

        Dim oPossibleProductVariants As Dictionary(Of String, DOProjectRoot)
        Dim oProcPlanEnum As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oProcPlan As DOProjectRoot
        Dim oGroup As DOProjectRoot
        Dim oQueryProc As EPGenericQuery
        Dim oQueryPlantype As EPGenericQuery
        Dim oQFilter As EPGenericQuery
        Dim sType As String
        Dim sPTName As String
        Dim sPTAtt As String
        Dim sPTValue As String
        Dim sOID As String
        Dim oPTCollection As IEPEnumBaseDataObject
        Dim oPT As DOProjectRoot
        Dim oPGEnum As IEPEnumBaseDataObject
        Dim oPG As DOProjectRoot
        Dim oPVDict As Dictionary(Of String, DOProjectRoot)
        Dim sOIDPG As String
        Dim oPlanEnum As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim oPGEnumx As EPIPDCLIENTLib.IEnumBaseDataObject

        ' These three configuration values may come back empty, and the branch at the
        ' planning-folder check depends on whether all of them are set.
        sType = oConfig.GetPTType(enumConfiguration.PT_PROCESSPLAN, "")
        sPTAtt = oConfig.GetPTAtt(enumConfiguration.PT_PROCESSPLAN, "")
        sPTValue = oConfig.GetPTValue(enumConfiguration.PT_PROCESSPLAN, "")

        'untyped
        If Not CType(m_oClient.oBDO_Project, IEP_BaseDataObject).GetAttribute("iscmcmode") Then
            ' If any of the three values is empty, for example a type and value but no attribute,
            ' no plan-type filtering is done and the project's processgraph children are
            ' enumerated directly.
            If Len(sType) = 0 Or Len(sPTValue) = 0 Or Len(sPTAtt) = 0 Then 'no planning folder handling
                oProcPlanEnum = CType(CType(m_oClient.oBDO_Project, IEP_BaseDataObject).GetChildren("processgraph"), EPIPDCLIENTLib.IEnumBaseDataObject)
            Else
                ' The search is reset before the nested sub-queries are built, so settings from an
                ' earlier search on the shared query machine do not leak in.
                Call m_oQueryMachine.ResetSearch(0)
                Call m_oQueryMachine.GetSubQuery(oQueryProc)
                Call m_oQueryMachine.GetSubQuery(oQueryPlantype)
                Call m_oQueryMachine.GetSubQuery(oQFilter)
                ' Innermost filter: plan types whose configured attribute equals the configured
                ' value.
                Call CType(oQFilter, IEP_Query).SetSearchTable("ergoplantype")
                Call CType(oQFilter, IEP_Query).SetSearchAttribute(sPTAtt, 1, sPTValue, 0)
                Call CType(oQFilter, IEP_Query).SetSearchAttribute("master", 1, "", 1)

                Call CType(oQueryPlantype, IEP_Query).SetSearchTable("ergoplantype")
                Call CType(oQueryPlantype, IEP_Query).SetSubQuery("master", 1, oQFilter, 0)

                ' Plans of the configured type whose plan type matches the filter, restricted by
                ' the next call to the current project.
                Call CType(oQueryProc, IEP_Query).SetSearchTable(sType)
                Call CType(oQueryProc, IEP_Query).SetSubQuery("plantype", 1, oQueryPlantype, 0)
                Call CType(oQueryProc, IEP_Query).SetSearchAttribute("ergoproject", 1, oCDataMan.oCE5_Client.oBDO_Project, 1)

                ' Outer query: process graphs whose dodefaultimpl is one of the matched plans.
                Call CType(m_oQueryMachine, IEP_Query).SetSearchTable("processgraph")
                Call CType(m_oQueryMachine, IEP_Query).SetSubQuery("dodefaultimpl", 1, oQueryProc, 0)
                ' With the license the result is process graphs; without it, the plan objects
                ' themselves are enumerated, which decides how the loops below read each item.
                If (oCApp.IsProcGraphLicenseAvailable) Then
                    oProcPlanEnum = CType(m_oQueryMachine.GetSearchResult, EPIPDCLIENTLib.IEnumBaseDataObject)
                Else
                    oProcPlanEnum = CType(oQueryProc.GetSearchResult, EPIPDCLIENTLib.IEnumBaseDataObject)
                End If
            End If

            '2.) OID rausschreiben

            oPossibleProductVariants = New Dictionary(Of String, DOProjectRoot)

            ' Keys are OIDs; when an OID repeats, the first entry is kept.
            If (oCApp.IsProcGraphLicenseAvailable) Then
                If Not oProcPlanEnum Is Nothing Then
                    oProcPlan = CType(oProcPlanEnum.GetSingleNext, DOProjectRoot)
                    Do While IsSomethingBDO(oProcPlan)
                        sOID = CType(oProcPlan, IEP_BaseDataObject).GetAttribute("OID")
                        If Not oPossibleProductVariants.ContainsKey(sOID) Then
                            ' The key is the process graph OID and the value is the plan it
                            ' implements, read through its dodefaultimpl attribute.
                            oPossibleProductVariants.Add(sOID, CType(oProcPlan, IEP_BaseDataObject).GetAttribute("dodefaultimpl"))
                        End If
                        oProcPlan = CType(oProcPlanEnum.GetSingleNext, DOProjectRoot)
                    Loop
                End If
            Else
                If Not oProcPlanEnum Is Nothing Then
                    oGroup = CType(oProcPlanEnum.GetSingleNext, DOProjectRoot)
                    Do While IsSomethingBDO(oGroup)
                        ' Only the first processgraph child of each group is considered.
                        oPGEnum = CType(oGroup, IEP_BaseDataObject).GetChildren("processgraph")
                        If Not oPGEnum Is Nothing Then
                            oPG = CType(oPGEnum.GetSingleNext, DOProjectRoot)
                            If Not oPG Is Nothing Then
                                sOIDPG = CType(oPG, IEP_BaseDataObject).GetAttribute("OID")
                                If Not oPossibleProductVariants.ContainsKey(sOIDPG) Then
                                    oPossibleProductVariants.Add(sOIDPG, oGroup)
                                End If
                            End If
                        Else 'Process group without process graph
                            ' A group whose child enumerator is Nothing is still offered under a
                            ' fresh temporary OID. A non-null but empty enumerator adds nothing,
                            ' because oPG is then Nothing.
                            Dim sTempOID = oCDataMan.GetTempOID()
                            If Not oPossibleProductVariants.ContainsKey(sTempOID) Then
                                oPossibleProductVariants.Add(sTempOID, oGroup)
                            End If
                        End If
                        oGroup = CType(oProcPlanEnum.GetSingleNext, DOProjectRoot)
                    Loop
                End If
            End If

            Return oPossibleProductVariants
        Else 'cmc mode
            oPVDict = New Dictionary(Of String, DOProjectRoot)
            ' In cmc mode the plan type is found by comparing a configured attribute (default
            ' "name") of each ergoplantype child against the configured value.
            sPTName = oConfig.GetPTAtt(enumConfiguration.PT_PROCESSPLAN, "name")
            sType = oConfig.GetPTValue(enumConfiguration.PT_PROCESSPLAN, 0)
            oPTCollection = CType(m_oClient.oBDO_Project, IEP_BaseDataObject).GetChildren("ergoplantype")
            If oPTCollection Is Nothing Then Return oPVDict
            oPT = CType(oPTCollection.GetSingleNext, DOProjectRoot)
            Do While IsSomethingBDO(oPT)
                ' The first matching plan type wins. Its own "name" then becomes the child
                ' collection read from the project; for a type named X, the project's X children
                ' are the plans.
                If CType(oPT, IEP_BaseDataObject).GetAttribute(sPTName) = sType Then
                    sType = CType(oPT, IEP_BaseDataObject).GetAttribute("name")
                    oPlanEnum = CType(CType(m_oClient.oBDO_Project, IEP_BaseDataObject).GetChildren(sType), EPIPDCLIENTLib.IEnumBaseDataObject)
                    Exit Do
                End If
                oPT = CType(oPTCollection.GetSingleNext, DOProjectRoot)
            Loop

            ' If no plan type matched, or the project has no such children, the result is an empty
            ' dictionary.
            If oPlanEnum Is Nothing Then Return oPVDict

            If (oCApp.IsProcGraphLicenseAvailable) Then
                oPG = CType(oPlanEnum.GetSingleNext, DOProjectRoot)
                Do While IsSomething(oPG)
                    ' As in the untyped path, only the first process graph per plan is taken,
                    ' keyed by its OID and mapped to its dodefaultimpl plan.
                    oPGEnumx = CType(CType(oPG, IEP_BaseDataObject).GetChildren("processgraph"), EPIPDCLIENTLib.IEnumBaseDataObject)
                    If IsSomething(oPGEnumx) Then
                        oGroup = CType(oPGEnumx.GetSingleNext, DOProjectRoot)
                        If IsSomethingBDO(oGroup) Then
                            sOIDPG = CType(oGroup, IEP_BaseDataObject).GetAttribute("OID")
                            If Not oPVDict.ContainsKey(sOIDPG) Then oPVDict.Add(sOIDPG, CType(oGroup, IEP_BaseDataObject).GetAttribute("dodefaultimpl"))
                            oGroup = CType(oPGEnumx.GetSingleNext, DOProjectRoot)
                        End If
                    End If
                    oPG = CType(oPlanEnum.GetSingleNext, DOProjectRoot)
                Loop
            Else 'no Prozessplan license
                oPG = CType(oPlanEnum.GetSingleNext, DOProjectRoot)
                Do While IsSomething(oPG)
                    oPGEnumx = CType(CType(oPG, IEP_BaseDataObject).GetChildren("processgraph"), EPIPDCLIENTLib.IEnumBaseDataObject)
                    If IsSomething(oPGEnumx) Then
                        oGroup = CType(oPGEnumx.GetSingleNext, DOProjectRoot)
                        If IsSomethingBDO(oGroup) Then
                            sOIDPG = CType(oGroup, IEP_BaseDataObject).GetAttribute("OID")
                            If Not oPVDict.ContainsKey(sOIDPG) Then oPVDict.Add(sOIDPG, CType(oGroup, IEP_BaseDataObject).GetAttribute("dodefaultimpl"))
                            oGroup = CType(oPGEnumx.GetSingleNext, DOProjectRoot)
                        End If
                    Else 'Process group without process graph
                        Dim sTempOID = oCDataMan.GetTempOID()
                        ' Without the license, a plan with no graph enumerator is kept under a
                        ' temporary OID and mapped to the plan itself.
                        If Not oPVDict.ContainsKey(sTempOID) Then oPVDict.Add(sTempOID, oPG)
                    End If
                    oPG = CType(oPlanEnum.GetSingleNext, DOProjectRoot)
                Loop
            End If

            Return oPVDict
        End If

    End Function

    ''' <summary>Liefert die Beziehungen zwischen der Produktvariante und der Bilanzierungslinie</summary>
    Protected Overrides Function GetRelationsToProductVariants(bdoLine As DOProjectRoot) As List(Of CE5_Relation)
        ' The relations are read from the client's current line object rather than from bdoLine,
        ' looking against the configured work plan relation.
        Return CE5_Relation.GetRelations(m_oClient.oBDO_Line, m_sNameRelPRP, CE5_Relation.enumDirection.AGAINST_RELATION, Nothing, True)
    End Function

    ''' <summary>Liefert alle möglichen Produktvarianten in der letzten Löschreihenfolge</summary>
    ''' <returns>Seit dem automatischen löschen werden hier alle möglichen Produktvarianten erzeugt 
    ''' die in dieser Bilanzierungslinie erzeugt werden könnten</returns>
    Protected Overrides Function GetProductVariantsForNewBalancing() As List(Of DOProjectRoot)
        Dim bdoListTargetsAllNew As List(Of DOProjectRoot) = New List(Of DOProjectRoot)
        ' The list holds exactly one entry, the client's current process object.
        bdoListTargetsAllNew.Add(m_oClient.oBDO_Proc)
        Return bdoListTargetsAllNew
    End Function

    ''' <summary>Lädt alle benötigten Attribute für die Produktvariante von einem Workplan</summary>
    Protected Overrides Sub lLoadProductVariantAttributes(bdoWorkplan As DOProjectRoot, oProductVariant As CD_ProductVariant)
        ' A work plan must resolve to at most one process graph: zero or several throw, and
        ' exactly one is taken.
        Dim peProcessGraph As IEPEnumBaseDataObject = CType(bdoWorkplan, IEP_BaseDataObject).GetChildren("processgraph")
        Dim bdoProcessGraph As DOProjectRoot = Nothing
        Dim sAttributeIdentifier As String
        Dim sAttributeIdentifierWoProcess As String
        If (peProcessGraph IsNot Nothing) Then
            Select Case peProcessGraph.GetCount
                Case 0
                    Throw New Exception("No Processgraph")
                Case 1
                    bdoProcessGraph = CType(peProcessGraph.GetSingleNext, DOProjectRoot)
                Case Else
                    Throw New Exception("Multiple process graphs")
            End Select
        Else

            ' A Nothing enumerator is only tolerated without the license; with it, a missing graph
            ' is an error.
            If (oCApp.IsProcGraphLicenseAvailable) Then
                Throw New Exception("No Processgraph")
            End If

        End If


        ' This graph-less branch is reachable only without the license, where a Nothing enumerator
        ' left bdoProcessGraph empty.
        If (bdoProcessGraph Is Nothing) AndAlso (Not oCApp.IsProcGraphLicenseAvailable) Then
            ' Lock mode 1 is applied to the work plan only, since there is no graph object to
            ' lock.
            Call m_oClient.LockObject(bdoWorkplan, CType(1, EPIPDCLIENTLib.EPLockMode), True)


            sAttributeIdentifierWoProcess = oConfig.GetAttName(enumConfiguration.PT_PROCESSPLAN, "identifier", "nameshort")
            ' With no graph, sOIDReal and sOID get a temporary OID, which lGetProcessGraphOID
            ' later returns and lCreateRelLinePV fails to resolve, so it skips the graph lock.
            oProductVariant.sOIDReal = oCDataMan.GetTempOID
            oProductVariant.sOID = oProductVariant.sOIDReal
            oProductVariant.sOIDProcPlan = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("OID")
            oProductVariant.sName = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("name")
            oProductVariant.sNumber = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("nameshort")
            oProductVariant.sIdentifier = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute(sAttributeIdentifierWoProcess)
            ' Only alphanumerics count, so an identifier like "--" reduces to "" and is rejected,
            ' while "A-1" becomes "A1" and passes. The error is raised only while the client
            ' status is SS_LOAD.
            If (CD_Label.RemoveNonAlphanumericCharacters(oProductVariant.sIdentifier) = "") Then
                If m_oClient.eE5Status = enumE5ConnectionStatus.SS_LOAD Then
                    Throw New ConfigurationProblemException(TT("This product variant has an empty identifier."), TT("Please enter a unique string in the identifier attribute of the workplan.") & vbNewLine & TT("We advise you to configure the identifier attribute of the workplan to be unique."), Nothing)
                End If
            End If
        Else
            ' Both the graph and its work plan are locked before their attributes are copied.
            Call m_oClient.LockObject(bdoProcessGraph, CType(1, EPIPDCLIENTLib.EPLockMode), True)
            Call m_oClient.LockObject(bdoWorkplan, CType(1, EPIPDCLIENTLib.EPLockMode), True)

            sAttributeIdentifier = oConfig.GetAttName(enumConfiguration.PT_PROCESSPLAN, "identifier", "nameshort")
            ' Here sOIDReal is the real process graph OID, while sOIDProcPlan and the name, number
            ' and identifier still come from the work plan.
            oProductVariant.sOIDReal = CType(bdoProcessGraph, IEP_BaseDataObject).GetAttribute("OID")
            oProductVariant.sOID = oProductVariant.sOIDReal
            oProductVariant.sOIDProcPlan = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("OID")
            oProductVariant.sName = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("name")
            oProductVariant.sNumber = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute("nameshort")
            oProductVariant.sIdentifier = CType(bdoWorkplan, IEP_BaseDataObject).GetAttribute(sAttributeIdentifier)
            If CD_Label.RemoveNonAlphanumericCharacters(oProductVariant.sIdentifier) = "" Then
                If m_oClient.eE5Status = enumE5ConnectionStatus.SS_LOAD Then
                    Throw New ConfigurationProblemException(TT("This product variant has an empty identifier."), TT("Please enter a unique string in the identifier attribute of the workplan.") & vbNewLine & TT("We advise you to configure the identifier attribute of the workplan to be unique."), Nothing)
                End If
            End If

            ' Only the graph-backed branch sets a process graph name.
            oProductVariant.sProcGraphName = CType(bdoProcessGraph, IEP_BaseDataObject).GetAttribute("name")
        End If
    End Sub

    ''' <summary>Legt eine Beziehung zwischen der Produktvariante und der Bilanzierungslinie an</summary>
    Protected Overrides Function lCreateRelLinePV(oProductVariant As CD_ProductVariant, bdoLine As DOProjectRoot) As CE5_Relation
        ' The relation is attached to the work plan found by sOIDProcPlan. sOIDReal is looked up
        ' only so the process graph can be locked too.
        Dim bdoProdVarDefault As DOProjectRoot = CType(m_oQueryMachine.GetObjectById(oProductVariant.sOIDProcPlan), DOProjectRoot)
        Dim bdoProcGraph As DOProjectRoot = CType(m_oQueryMachine.GetObjectById(oProductVariant.sOIDReal), DOProjectRoot)
        Dim oRelation As CE5_Relation = CE5_Relation.CreateRelation(bdoLine, bdoProdVarDefault, m_sNameRelPRP, CE5_Relation.enumDirection.AGAINST_RELATION)
        ' The variant is flagged as having its balancing relation, after CreateRelation has
        ' returned.
        oProductVariant.bRelationBalancesPGExists = True
        Call m_oClient.LockObject(bdoProdVarDefault, CType(1, EPIPDCLIENTLib.EPLockMode), True)
        ' With a temporary sOIDReal the lookup yields no object, so only the work plan is locked.
        If (IsSomethingBDO(bdoProcGraph)) Then
            Call m_oClient.LockObject(bdoProcGraph, CType(1, EPIPDCLIENTLib.EPLockMode), True)
        End If
        Return oRelation
    End Function

    ''' <summary>Liefert die Beziehung zwischen der Produktvariante und der Bilanzierungslinie</summary>
    Protected Overrides Function lGetRelLinePV(oProductVariant As CD_ProductVariant, bdoLine As DOProjectRoot) As CE5_Relation
        ' A temporary relation ID has no stored object to look up, so Nothing is returned for it.
        If Not oCDataMan.IsTempID(oProductVariant.sOIDRelation) Then
            Dim bdoRelation As DOProjectRoot = CType(m_oClient.oQueryMachine.GetObjectById(oProductVariant.sOIDRelation), DOProjectRoot)
            ' The relation between the stored relation object and the line is read in the towards
            ' direction for the configured relation type.
            Dim oRelation As CE5_Relation = CE5_Relation.GetRelation(bdoRelation, bdoLine, Nothing, m_sNameRelPRP, CE5_Relation.enumDirection.TOWARDS_RELATION, Nothing, True)
            Return oRelation
        End If
        Return Nothing
    End Function

    ''' <summary>Löscht die Beziehung zwischen der Produktvariante und der Bilanzierungslinie</summary>
    Protected Overrides Sub lDeleteRelLinePV(oProductVariant As CD_ProductVariant, bdoLine As DOProjectRoot)
        Dim oRelation As CE5_Relation = Me.lGetRelLinePV(oProductVariant, bdoLine)
        ' VB's And evaluates every operand, so SaveIsPossible and
        ' IsProjectFilterSettingsNotChanged(True) run even when no relation was found. Deletion
        ' happens only when all three hold.
        If Not oRelation Is Nothing And oCDataMan.SaveIsPossible And oCDAta.IsProjectFilterSettingsNotChanged(True) Then
            Call oRelation.bdoRelation.Delete(1)
        End If
    End Sub

    ''' <summary>gibt die OID des Prozessgraphen zurück</summary>
    ''' <returns>String: OID des Prozessgraphen</returns>
    Protected Overrides Function lGetProcessGraphOID(oProductVariant As CD_ProductVariant) As String
        ' This is the graph OID set during attribute loading, or a temporary OID for a work plan
        ' without a graph.
        Return oProductVariant.sOIDReal
    End Function
End Class
