#Region " CD_WorkingUnit "
Partial Public MustInherit Class CD_WorkingUnit
    Implements _CDDataObject

#Region "Constructors"

    ''' <summary>
    ''' Every constructor runs Init first, so the unit holds a temporary OID before any
    ''' workplace is attached.
    ''' </summary>
    Friend Sub New()
        Init()
    End Sub

    Friend Sub New(ByVal oWorkplace As CD_Workplace)
        Init()
        ListWorkplaces.Add(oWorkplace)
    End Sub

    Friend Sub New(ByVal valListWorkplaces As List(Of CD_Workplace))
        Init()

        For Each oWorkplace As CD_Workplace In valListWorkplaces
            ListWorkplaces.Add(oWorkplace)
        Next
    End Sub

#End Region


#Region " Methods for interface _CDDataObject "
    '----------------------------
    '   Methods required by interface _CDDataObject
    '----------------------------

    '   Returns the rating level
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            Return 8
        End Get
    End Property

    '   Executes the given action on this object
    Private Function Modify(ByRef oAction As CD_Action) As modMain.enumReturnValue _
        Implements _CDDataObject.Modify

        ' Only A_EDIT is handled; any other action returns RV_FALSE.
        Modify = enumReturnValue.RV_TRUE      ' as default value

        Select Case oAction.eAction
            Case enumAction.A_EDIT
                Modify = ShowPropertiesDialog()

            Case Else
                Modify = enumReturnValue.RV_FALSE
        End Select

    End Function

    Friend Function CDDataObject_sName() As String

        CDDataObject_sName = m_Name

    End Function

    '   Returns the name of this object
    Private Function _CDDataObject_sName() As String _
        Implements _CDDataObject.sName

        Return CDDataObject_sName()

    End Function

    '-----------------------------------------
    '   Set and Return the Idents
    '-----------------------------------------

    Friend Function sOID() As String
        sOID = m_sOID
    End Function

    Private Function _CDDataObject_sOID() As String _
        Implements _CDDataObject.sOID

        Return sOID()

    End Function

    Friend Function sOIDReal() As String
        sOIDReal = m_sOIDReal
    End Function

    Private Function _CDDataObject_sOIDReal() As String _
        Implements _CDDataObject.sOIDReal
        Return sOIDReal()
    End Function

    Friend Sub sOIDReal(ByRef idReal As String)
        '   set data
        m_sOIDReal = idReal
    End Sub

    '-----------------------------------------
    '   tear down this object
    Public Function TearDown() As Boolean _
    Implements _CDDataObject.TearDown

        Return True

    End Function

    '	Get the list of workplaces
    Friend Property ListWorkplaces() As List(Of CD_Workplace)
        Get
            Return m_listWorkplaces
        End Get
        Set(ByVal Value As List(Of CD_Workplace))
            m_listWorkplaces = Value
        End Set
    End Property

#End Region


#Region " Private methods "

    ''' <summary>
    ''' Only a Tag of "OK" saves the edits and passes on the result of SaveData. An empty or
    ''' other Tag leaves the unit unchanged.
    ''' </summary>
    Private Function ShowPropertiesDialog() As enumReturnValue

        dlgRenameWorkplace.LoadData(Me)
        gShowDialog(dlgRenameWorkplace)

        If dlgRenameWorkplace.Tag <> "" Then

            If dlgRenameWorkplace.Tag = "OK" Then
                Return dlgRenameWorkplace.SaveData()
            End If

        End If

        dlgRenameWorkplace.Close()

    End Function

#End Region

#Region "Functions"


    ''' <summary>
    ''' Identity is by OID, not by reference, so a clone and its original count as the same
    ''' unit.
    ''' </summary>
    Public Function IsSameObject(ByVal oWU As CD_WorkingUnit) As Boolean


        If oWU.sOID() = Me.sOID Then
            Return True
        Else
            Return False
        End If


    End Function

#End Region

#Region "properties"

    ' Name of working unit e.g. "HV Worker 1", "Vehicle A"
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

#End Region

#Region "methods"

    ''' <summary>
    ''' The real OID starts equal to the temporary one and is replaced later through sOIDReal.
    ''' </summary>
    Friend Sub Init()
        m_sOID = oCDataMan.GetTempOID()
        m_sOIDReal = m_sOID
    End Sub


    ''' <summary>
    ''' Always reports no change; nothing here tracks edits.
    ''' </summary>
    Friend Function DataHasChanged() As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Walks every workplace, its process-workplace relation lists and the TSA of each process.
    ''' Does nothing when no workplace list is set.
    ''' </summary>
    Friend Sub UpdateRelationsToTSAs()

        If IsSomething(m_listWorkplaces) Then

            For Each oWorkplace As CD_Workplace In m_listWorkplaces

                For Each oRelPWList As CD_RelPWList In oWorkplace.colRelRWList

                    For Each oProcessWorkplace As CDR_ProcessWorkplace In oRelPWList.colProcessWorkplace

                        ' Relations to other units are dropped before this unit's own relation
                        ' is checked and added, so each TSA ends up tied only to this unit.
                        Dim oTSA As CD_TSA = oProcessWorkplace.oProcess.oTSA
                        'In case that Worker was replaced by the same worker or other worker it should be removed from all TSAs
                        RemoveInvalidRelationsToTSA(oTSA)

                        If Not oTSA.collRelWorkerTSAOIDs.ContainsWorker(Me) Then
                            'Create relation and register at both sides
                            CreateRelationToTSA(oTSA)
                        End If

                    Next
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Keeps only relations whose worker OID equals this unit's OID. The match is by OID, so a
    ''' relation made by a clone is also kept.
    ''' </summary>
    Private Sub RemoveInvalidRelationsToTSA(ByVal oTSA As CD_TSA)

        For Each oRelWorkerTSA As CDR_WorkerTSA In oTSA.collRelWorkerTSAOIDs

            If oRelWorkerTSA.sWorkerOID <> Me.sOID() Then
                'Relation is to remove
                oTSA.collRelWorkerTSAOIDs.remove(oRelWorkerTSA)
            End If

        Next
    End Sub

    ''' <summary>
    ''' The returned relation is not kept by UpdateRelationsToTSAs.
    ''' </summary>
    Friend Function CreateRelationToTSA(ByRef oTSA As CD_TSA) As CDR_WorkerTSA

        Dim oRelWT As New CDR_WorkerTSA(CType(Me, CD_Worker), oTSA)

        Return oRelWT

    End Function

    ''' <summary>
    ''' Only TSAs that currently contain this unit are changed; relations of other units stay.
    ''' </summary>
    Friend Sub RemoveAllRelationsToTSAs()

        'Remove all relations to TSA from Worker and the TSAs

        If IsSomething(m_listWorkplaces) Then

            For Each oWorkplace As CD_Workplace In m_listWorkplaces

                For Each oRelPWList As CD_RelPWList In oWorkplace.colRelRWList

                    For Each oProcessWorkplace As CDR_ProcessWorkplace In oRelPWList.colProcessWorkplace

                        Dim oTSA As CD_TSA = oProcessWorkplace.oProcess.oTSA
                        'Check if TSA contains this worker and remove relation from the TSA
                        If oTSA.collRelWorkerTSAOIDs.ContainsWorker(Me) Then
                            oTSA.collRelWorkerTSAOIDs.Remove(CType(Me, CD_Worker))
                        End If

                    Next oProcessWorkplace
                Next
            Next
        End If
    End Sub

    '   Returns the utilization as ratio of net time to minimal takt time
    Friend Function GetUtilization(ByVal oPV As CD_ProductVariant) As Double

        Dim rTimeSum As Double, rMinimalTaktTime As Double

        rTimeSum = 0
        ' 1000000 is a start value above any expected capacity time, so the first workplace
        ' sets the minimum.
        rMinimalTaktTime = 1000000

        '   Summ all times which where assigned to this worker
        For Each oWorkplace As CD_Workplace In m_listWorkplaces
            rTimeSum = rTimeSum + oWorkplace.GetNetTime(oPV.sOID, enumTimeSumType.TST_WEIGHTED, False)
            If rMinimalTaktTime > oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_NET) Then rMinimalTaktTime = oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_NET)
        Next oWorkplace

        ' A capacity time of zero or less gives 0 instead of a division. With no workplaces
        ' the sum is 0, so the result is 0 too. Example: net times 30 and 20 against capacity
        ' times 60 and 50 give 50 / 50 = 1.0.
        If rMinimalTaktTime > 0 Then
            Return System.Math.Round(rTimeSum / rMinimalTaktTime, 5)
        Else
            Return 0
        End If

    End Function

    '   Returns the minimal takt time assigned to this worker
    Friend Function GetMinTaktTime(ByVal oPV As CD_ProductVariant) As Double

        Dim rMinimalTaktTime As Double

        rMinimalTaktTime = 1000000

        '   Find the minimal takt time of all workplaces assigned to this worker
        For Each oWorkplace As CD_Workplace In m_listWorkplaces
            If rMinimalTaktTime > oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_NET) Then rMinimalTaktTime = oWorkplace.GetCapacityTime(oPV, enumTimeType.TT_NET)
        Next oWorkplace

        ' With no workplaces the start value 1000000 is returned unchanged.
        If rMinimalTaktTime > 0 Then
            Return System.Math.Round(rMinimalTaktTime, 5)
        Else
            Return 0
        End If

    End Function

    '   <eTimeSumType> lets sum up all times of the workplaces
    Friend Function GetNetTime(ByVal oPV As CD_ProductVariant, Optional ByRef eTimeSumType As enumTimeSumType = enumTimeSumType.TST_WEIGHTED) As Double

        Dim rTimeSum As Double

        rTimeSum = 0
        '   Summ all times which where assigned to this worker
        For Each oWorkplace As CD_Workplace In m_listWorkplaces
            rTimeSum = rTimeSum + oWorkplace.GetNetTime(oPV.sOID, eTimeSumType, False)
        Next oWorkplace

        ' A sum of zero or less is reported as 0; otherwise it is rounded to five decimals.
        If rTimeSum > 0 Then
            Return System.Math.Round(rTimeSum, 5)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Empty arguments keep the current value, so SetData cannot clear a name or an id.
    ''' </summary>
    Friend Sub SetData(Optional ByVal sOID As String = "", Optional ByVal sOIDReal As String = "", Optional ByVal sName As String = "")

        If Len(sName) > 0 Then m_Name = sName
        If Len(sOID) > 0 Then m_sOID = sOID
        If Len(sOIDReal) > 0 Then m_sOIDReal = sOIDReal

    End Sub


#End Region

End Class
#End Region
