' Abstract base for loading and saving a line's product variants in the data store; CreateInstance
' picks the variant-matrix or workplan subclass from the planning mode. Subclasses supply the
' store queries (line-to-variant relations, variant-to-process relations, process graph OID) and
' load the variant's own attributes. The base builds flat CD_ProductVariant objects and keeps the
' line-variant relation's balancing data as a "|"-separated string in an attribute whose name
' comes from oConfig, defaulting to sDefaultAttrIBD. m_dTempProcessGraphCheckSum is shared state:
' it is read into each new variant right after lLoadProductVariantAttributes runs.
Option Strict On

Imports Selveto.ALB.DModel

Friend MustInherit Class CE5_ProductVariant

    Public Const sDefaultAttrIBD As String = "internalbalancingdata"
    ''' <summary>
    ''' These defaults are replaced in the constructor by the names from oConfig.
    ''' </summary>
    Protected ReadOnly m_sAttrIBD_RelLinePV As String = sDefaultAttrIBD
    Protected ReadOnly m_sAttrIBD_RelPVProc As String = sDefaultAttrIBD

    Protected ReadOnly m_oQueryMachine As ERGOPLANDOIMPLLib.EPGenericQuery
    Protected ReadOnly m_oClient As CE5_Client

    ''' <summary>
    ''' Written through dTempProcessGraphCheckSum or by a subclass, and copied, rounded, into every
    ''' variant that lCreateFlatProductVariant builds.
    ''' </summary>
    Protected m_dTempProcessGraphCheckSum As Double

#Region "MustOverride"
    Protected MustOverride Function GetRelationsToProductVariants(ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot) As List(Of CE5_Relation)
    Protected MustOverride Function GetProductVariantsForNewBalancing() As List(Of ERGOPLANDOIMPLLib.DOProjectRoot)
    Public MustOverride Function GetRelationsToProcesses(ByVal oProductVariant As CD_ProductVariant) As List(Of CE5_Relation)

    Public MustOverride Function GetPossibleProductVariants() As Dictionary(Of String, ERGOPLANDOIMPLLib.DOProjectRoot)
    Protected MustOverride Sub lLoadProductVariantAttributes(ByVal bdoProductVariant As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oProductVariant As CD_ProductVariant)
    Protected MustOverride Function lCreateRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot) As CE5_Relation
    Protected MustOverride Function lGetRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot) As CE5_Relation
    Protected MustOverride Sub lDeleteRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot)
    Protected MustOverride Function lGetProcessGraphOID(ByVal oProductVariant As CD_ProductVariant) As String
#End Region

#Region "smFactory"
    ''' <summary>
    ''' Any planning mode other than variant matrix or workplans throws.
    ''' </summary>
    Public Shared Function CreateInstance(ByVal oClient As CE5_Client, ByVal ePlanningMode As modMain.enumPlanningMode) As CE5_ProductVariant
        Select Case ePlanningMode
            Case modMain.enumPlanningMode.PM_VARIANT_MATRIX : Return New CE5_ProductVariant_VariantMatrix(oClient)
            Case modMain.enumPlanningMode.PM_WORKPLANS : Return New CE5_ProductVariant_Workplan(oClient)
            Case Else : Throw New Exception("Unknown planning mode!")
        End Select
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the configured attribute name that Load/SaveRelPVProcAttributes use on
    ''' variant-process relations.
    ''' </summary>
    Public ReadOnly Property sAttrIBD_RelPVProc() As String
        Get
            Return CStr(Me.m_sAttrIBD_RelPVProc.Clone)
        End Get
    End Property
#End Region

    Protected Sub New(ByVal oClient As CE5_Client, ByVal ePlantype_RelLinePV As modMain.enumConfiguration, ByVal ePlantype_RelPVProc As modMain.enumConfiguration)
        MyBase.New()

        ' The attribute names are resolved before oClient is checked, so oConfig is consulted even
        ' when the constructor then throws.
        m_sAttrIBD_RelLinePV = oConfig.GetAttName(ePlantype_RelLinePV, sDefaultAttrIBD, sDefaultAttrIBD)
        m_sAttrIBD_RelPVProc = oConfig.GetAttName(ePlantype_RelPVProc, sDefaultAttrIBD, sDefaultAttrIBD)

        If oClient Is Nothing Then Throw New ArgumentNullException("oClient")
        Me.m_oClient = oClient

        ' GetProcessGraph needs the query machine, so a client without one is rejected here.
        Me.m_oQueryMachine = oClient.oQueryMachine
        If Me.m_oQueryMachine Is Nothing Then Throw New ArgumentNullException("m_oQueryMachine")
    End Sub

#Region "Properties"
    Public Property dTempProcessGraphCheckSum() As Double
        Get
            Return Me.m_dTempProcessGraphCheckSum
        End Get
        Set(ByVal value As Double)
            Me.m_dTempProcessGraphCheckSum = value
        End Set
    End Property
#End Region

#Region "ManageProductVariants"
    ''' <summary>
    ''' With bNewBalancing the variants come from the subclass without any line relation and keep
    ''' flat defaults; otherwise they come from the client's line relations and take their values
    ''' from each relation's attribute string. Only the relation path handles repeated OIDs, so a
    ''' repeated OID in the new-balancing list makes Dictionary.Add throw.
    ''' </summary>
    Public Function GetProductVariants(ByVal bNewBalancing As Boolean) As Dictionary(Of String, CD_ProductVariant)
        Dim oProductVariants As New Dictionary(Of String, CD_ProductVariant)
        If bNewBalancing Then
            Dim lstProductVariants As List(Of ERGOPLANDOIMPLLib.DOProjectRoot) = GetProductVariantsForNewBalancing()
            For Each bdoProductVariant As ERGOPLANDOIMPLLib.DOProjectRoot In lstProductVariants
                Dim oProductVariant As CD_ProductVariant = lCreateFlatProductVariant(bdoProductVariant)
                oProductVariants.Add(oProductVariant.sOID, oProductVariant)
            Next
        Else
            Dim lstRelLinePV As List(Of CE5_Relation) = Me.GetRelationsToProductVariants(Me.m_oClient.oBDO_Line)
            For Each oRelLinePV As CE5_Relation In lstRelLinePV
                Dim oProductVariant As CD_ProductVariant = lCreateFlatProductVariant(oRelLinePV)
                ' When two relations point to the same variant object, the second gets a temporary
                ' OID from GetSameProcTempOID, so both stay in the dictionary as separate entries.
                If oProductVariants.ContainsKey(oProductVariant.sOID) Then oProductVariant.sOID = oCDataMan.GetSameProcTempOID(oProductVariant.sOID)
                oProductVariants.Add(oProductVariant.sOID, oProductVariant)
            Next
        End If
        Return oProductVariants
    End Function

    Public Function GetProductVariant(ByVal oRelLinePV As CE5_Relation) As CD_ProductVariant
        If oRelLinePV Is Nothing Then Throw New ArgumentNullException("oRelLinePV")
        Return Me.lCreateFlatProductVariant(oRelLinePV)
    End Function
    Public Function GetProductVariant(ByVal bdoProductVariant As ERGOPLANDOIMPLLib.DOProjectRoot) As CD_ProductVariant
        If bdoProductVariant Is Nothing Then Throw New ArgumentNullException("bdoProductVariant")
        Return Me.lCreateFlatProductVariant(bdoProductVariant)
    End Function

    ''' <summary>
    ''' The process's internal ID is the raw value of the configured attribute, converted with CStr.
    ''' </summary>
    Public Overridable Sub LoadRelPVProcAttributes(ByVal bdoRelPVProc As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oProcess As CD_Process)
        If bdoRelPVProc Is Nothing Then Throw New ArgumentNullException("bdoRelPVProc")
        If oProcess Is Nothing Then Throw New ArgumentNullException("oProcess")
        oProcess.sInternalID = CStr(bdoRelPVProc.GetAttribute(Me.m_sAttrIBD_RelPVProc))
    End Sub
    Public Sub SaveRelPVProcAttributes(ByVal bdoRelPVProc As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oProcess As CD_Process)
        If bdoRelPVProc Is Nothing Then Throw New ArgumentNullException("bdoRelPVProc")
        If oProcess Is Nothing Then Throw New ArgumentNullException("oProcess")
        bdoRelPVProc.SetAttribute(Me.m_sAttrIBD_RelPVProc, oProcess.sInternalID)
    End Sub
#Region "Help methods"
    ''' <summary>
    ''' Starting values are inactive, not main, weight 1, no relation and a fresh sequence number.
    ''' The subclass then loads attributes, and last comes the checksum: Math.Round with 0 digits
    ''' rounds halves to even, so 1234.5 becomes 1234 and 1235.5 becomes 1236.
    ''' </summary>
    Private Function lCreateFlatProductVariant(ByVal bdoProductVariant As ERGOPLANDOIMPLLib.DOProjectRoot) As CD_ProductVariant
        Dim oProductVariant As New CD_ProductVariant
        oProductVariant.bActive = False
        oProductVariant.bMainVariant = False
        oProductVariant.dWeight = 1
        oProductVariant.bRelationBalancesPGExists = False
        oProductVariant.lSequenceNumber = oCDAta.GetNewProductVariantNumber
        Me.lLoadProductVariantAttributes(bdoProductVariant, oProductVariant)
        oProductVariant.lProcessGraphCheckSum = Math.Round(Me.m_dTempProcessGraphCheckSum, 0)
        Return oProductVariant
    End Function

    ''' <summary>
    ''' The relation's target is the variant and the relation object holds the balancing string,
    ''' which overrides the flat defaults.
    ''' </summary>
    Private Function lCreateFlatProductVariant(ByVal oRelation As CE5_Relation) As CD_ProductVariant
        Dim bdoProductVariant As ERGOPLANDOIMPLLib.DOProjectRoot = oRelation.bdoTarget
        Dim bdoRelLinePV As ERGOPLANDOIMPLLib.DOProjectRoot = oRelation.bdoRelation

        Dim oProductVariant As CD_ProductVariant = Me.lCreateFlatProductVariant(bdoProductVariant)
        Me.lLoadRelLinePVAttributes(bdoRelLinePV, oProductVariant)
        oProductVariant.bRelationBalancesPGExists = True
        Return oProductVariant
    End Function

    ''' <summary>
    ''' The fields are 1-based: active|main|weight|sequence|checksum|identifier|cycle time|visible.
    ''' The first three are always parsed; each later field is read only when the item count exceeds
    ''' its position minus one, so shorter strings stay readable. For "1|0|2" the variant is active
    ''' and not main, the weight comes from the third field, it gets a new sequence number, and
    ''' bNewPVSequenceNumber is set.
    ''' </summary>
    Private Sub lLoadRelLinePVAttributes(ByVal bdoRelLinePV As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oPV As CD_ProductVariant)
        Dim sAttribute As String = CStr(bdoRelLinePV.GetAttribute(Me.m_sAttrIBD_RelLinePV))

        oPV.bActive = (CInt(oCMPASupport.gGetStringItem(sAttribute, "|", 1)) <> 0)
        oPV.bMainVariant = (CInt(oCMPASupport.gGetStringItem(sAttribute, "|", 2)) <> 0)
        oPV.dWeight = gE5StrToCDbl(oCMPASupport.gGetStringItem(sAttribute, "|", 3))

        If oCMPASupport.gGetStringItemNo(sAttribute, "|") > 3 Then
            oPV.lSequenceNumber = CInt(oCMPASupport.gGetStringItem(sAttribute, "|", 4))
            ' A stored 0 counts as unassigned and gets a new number, but unlike a missing field it
            ' does not set bNewPVSequenceNumber.
            If oPV.lSequenceNumber = 0 Then
                oPV.lSequenceNumber = oCDAta.GetNewProductVariantNumber
            End If
        Else
            oPV.lSequenceNumber = oCDAta.GetNewProductVariantNumber
            oCDataMan.bNewPVSequenceNumber = True
        End If

        If oCMPASupport.gGetStringItemNo(sAttribute, "|") > 4 Then
            ' When the field is missing, the variant keeps the checksum already copied from
            ' m_dTempProcessGraphCheckSum.
            oPV.lProcessGraphCheckSum = Math.Round(CDbl(oCMPASupport.gGetStringItem(sAttribute, "|", 5)), 0)
        End If

        If oCMPASupport.gGetStringItemNo(sAttribute, "|") > 5 Then
            oPV.sIdentifier = oCMPASupport.gGetStringItem(sAttribute, "|", 6)
        End If

        If oCMPASupport.gGetStringItemNo(sAttribute, "|") > 6 Then
            oPV.dDefaultCycleTime = gE5StrToCDbl(oCMPASupport.gGetStringItem(sAttribute, "|", 7))
        End If

        If oCMPASupport.gGetStringItemNo(sAttribute, "|") > 7 Then
            oPV.bVisible = (CInt(oCMPASupport.gGetStringItem(sAttribute, "|", 8)) <> 0)
        End If

        ' The relation's OID is stored so the variant can be matched to its relation later.
        oPV.sOIDRelation = CStr(bdoRelLinePV.GetAttribute("OID"))
    End Sub
    ''' <summary>
    ''' Writes all eight fields in the order lLoadRelLinePVAttributes reads them. CInt(True) is -1
    ''' in VB, so booleans are stored as "-1" or "0", and the reader's &lt;&gt; 0 test turns both
    ''' back correctly. The checksum is recalculated with CalcProcessCheckSum(False) instead of
    ''' copying lProcessGraphCheckSum.
    ''' </summary>
    Private Sub lSaveRelLinePVAttributes(ByVal bdoRelLinePV As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal oPV As CD_ProductVariant)
        Dim sAttribute As String = String.Empty
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", CStr(CInt(oPV.bActive)))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", CStr(CInt(oPV.bMainVariant)))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", gCDblToE5Str(oPV.dWeight))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", CStr(oPV.lSequenceNumber))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", CStr(Math.Round(oPV.CalcProcessCheckSum(False), 0)))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", oPV.sIdentifier)
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", gCDblToE5Str(oPV.dDefaultCycleTime))
        sAttribute = oCMPASupport.gAddStringItem(sAttribute, "|", CStr(CInt(oPV.bVisible)))
        bdoRelLinePV.SetAttribute(Me.m_sAttrIBD_RelLinePV, sAttribute)
    End Sub
#End Region
#End Region

#Region "RelLinePV"
    ''' <summary>
    ''' The relation is created first so its OID can be recorded on the variant before the attribute
    ''' string is written to it.
    ''' </summary>
    Friend Sub CreateRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot)
        If oProductVariant Is Nothing Then Throw New ArgumentNullException("oProductVariant")
        If bdoLine Is Nothing Then Throw New ArgumentNullException("bdoLine")

        Dim oRelLinePV As CE5_Relation = Me.lCreateRelLinePV(oProductVariant, bdoLine)
        oProductVariant.sOIDRelation = CStr(oRelLinePV.bdoRelation.GetAttribute("OID"))
        Me.lSaveRelLinePVAttributes(oRelLinePV.bdoRelation, oProductVariant)
    End Sub
    ''' <summary>
    ''' The subclass looks up the existing relation, and the whole attribute string is then
    ''' rewritten from the variant's current values.
    ''' </summary>
    Friend Sub UpdateRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot)
        If oProductVariant Is Nothing Then Throw New ArgumentNullException("oProductVariant")
        If bdoLine Is Nothing Then Throw New ArgumentNullException("bdoLine")

        Dim oRelLinePV As CE5_Relation = Me.lGetRelLinePV(oProductVariant, bdoLine)
        Me.lSaveRelLinePVAttributes(oRelLinePV.bdoRelation, oProductVariant)
    End Sub
    Friend Sub DeleteRelLinePV(ByVal oProductVariant As CD_ProductVariant, ByVal bdoLine As ERGOPLANDOIMPLLib.DOProjectRoot)
        If oProductVariant Is Nothing Then Throw New ArgumentNullException("oProductVariant")
        If bdoLine Is Nothing Then Throw New ArgumentNullException("bdoLine")
        Me.lDeleteRelLinePV(oProductVariant, bdoLine)
    End Sub
#End Region

    ''' <summary>
    ''' The subclass supplies the OID, and the query machine fetches the object, which is cast to
    ''' DOProjectRoot.
    ''' </summary>
    Friend Function GetProcessGraph(ByVal oProductVariant As CD_ProductVariant) As ERGOPLANDOIMPLLib.DOProjectRoot
        If oProductVariant Is Nothing Then Throw New ArgumentNullException("oProductVariant")
        Dim sOID As String = Me.lGetProcessGraphOID(oProductVariant)
        Return CType(m_oQueryMachine.GetObjectById(sOID), ERGOPLANDOIMPLLib.DOProjectRoot)
    End Function
End Class
