' Holds one product variant: its identifiers, flags, weight, process-graph checksum and the
' collection of processes forming its graph. The metric methods walk every workplace of every
' station on oCDAta.oLine and pick out the ones tied to this variant. GetDataForALBStatusBar
' combines those metrics into status-bar figures. The position lookups search
' oCDAta.colProductVariant by sOID, so they rely on this variant being in that collection under a
' unique sOID. CopyProcesses clones the process graph into another variant, links each original to
' its clone with a same-process relation, and rebuilds the graph's other relations between the
' clones.
Option Strict Off
Option Explicit On
Friend Class CD_ProductVariant
	Implements _CDDataObject
	
	''' <summary>
	''' Every variant reports this same level through the rLevel property.
	''' </summary>
	Private Const m_rLevel As Single = 8
	Private m_collProcessGraph As CD_ProcessColl
	Private m_dWeight As Double
	Private m_bActive As Boolean
	Private m_bVisible As Boolean
	Private m_bMainVariant As Boolean
    Private m_sName As String
    Private m_sNumber As String
    Private m_sProcGraphName As String
	Private m_lSequenceNumber As Integer
	Private m_sOIDReal As String
	Private m_sOID As String
	Private m_sOIDProcPlan As String
	Private m_sOIDRelation As String
	Private m_bRelationBalancesPGExists As Boolean
	Public pProcessGraphPosition As New C_GeometryL
	''' <summary>
	''' Although stored as Double, the property keeps it rounded to a whole number on both set and
	''' get.
	''' </summary>
	Private m_lProcessGraphCheckSum As Double
	Private m_dDefaultCylceTime As Double
Private m_sIdentifier As String = ""
''' <summary>
''' Reads return the stored value only while the PART_AND_MODULE_SUPPLIER feature is set. Otherwise
''' they return the global default takt time, so a value set here has no visible effect until the
''' feature is on. dDefaultCylceTime below shares the same backing field and rule.
''' </summary>
Public Property dDefaultCycleTime() As Double
    Get
        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
            Return m_dDefaultCylceTime
        Else
            Return oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime
        End If
    End Get
    Set(ByVal Value As Double)
        m_dDefaultCylceTime = Value
    End Set
End Property

    Friend Property sName() As String
        Get

            Return m_sName

        End Get
        Set(ByVal Value As String)

            m_sName = Value

        End Set
    End Property


	Friend Property sNumber() As String
		Get
			
			sNumber = m_sNumber
			
		End Get
		Set(ByVal Value As String)
			
			m_sNumber = Value
			
		End Set
    End Property

Public Property sIdentifier() As String
    Get
        Return m_sIdentifier
    End Get
    Set(ByVal Value As String)
        m_sIdentifier = Value
    End Set
End Property

    Friend Property sProcGraphName() As String
        Get

            Return m_sProcGraphName

        End Get
        Set(ByVal Value As String)

            m_sProcGraphName = Value

        End Set
    End Property

	Friend Property lSequenceNumber() As Integer
		Get
			
			lSequenceNumber = m_lSequenceNumber
			
		End Get
		Set(ByVal Value As Integer)
			
			m_lSequenceNumber = Value
			
		End Set
	End Property
	
	Friend Property sOID() As String
		Get
			
			sOID = m_sOID
			
		End Get
		Set(ByVal Value As String)
			
			m_sOID = Value
			
		End Set
    End Property

    Friend Property sOIDReal() As String
        Get

            Return m_sOIDReal

        End Get
        Set(ByVal Value As String)

            m_sOIDReal = Value

        End Set
    End Property

	Friend Property sOIDProcPlan() As String
		Get
			
			sOIDProcPlan = m_sOIDProcPlan
			
		End Get
		Set(ByVal Value As String)
			
			m_sOIDProcPlan = Value
			
		End Set
    End Property

Public Property sOIDRelation() As String
		Get
			
			sOIDRelation = m_sOIDRelation
			
		End Get
		Set(ByVal Value As String)
			
			m_sOIDRelation = Value
			
		End Set
    End Property

    Friend Property bMainVariant() As Boolean
		Get
			
			Return m_bMainVariant
			
		End Get
		Set(ByVal Value As Boolean)
			
			m_bMainVariant = Value
			
		End Set
    End Property

    Friend Property bActive() As Boolean
        Set(ByVal Value As Boolean)

            m_bActive = Value
            If Value Then
                ' Activating a variant moves cmbModel to this variant's 1-based position, but only
                ' when the combo's current selection is past index 0. Any error from the
                ' assignment, such as an out-of-range index, is swallowed. Example: the variant is
                ' third in colProductVariant and the combo sits at 1, so the combo moves to 3.
                If oCApp.frmmain.cmbModel.SelectedIndex > 0 Then
                    Try
                        oCApp.frmmain.cmbModel.SelectedIndex = GetSequence()
                    Catch
                    End Try
                End If
            End If

        End Set
        Get

            Return m_bActive

        End Get
    End Property
	
    Friend Property bVisible() As Boolean
		Get
			
			Return m_bVisible
			
		End Get
		Set(ByVal Value As Boolean)
			
			m_bVisible = Value
			
		End Set
    End Property

	Friend Property dWeight() As Double
		Get
			
			Return m_dWeight
			
		End Get
		Set(ByVal Value As Double)
			
			m_dWeight = Value
			
		End Set
    End Property

	Friend Property lProcessGraphCheckSum() As Double
		Get
			Return Math.Round(m_lProcessGraphCheckSum, 0)
		End Get
		Set(ByVal Value As Double)
			' Math.Round with no mode rounds halves to even. For example, 1234.6 is stored as 1235
			' and 2.5 as 2.
			m_lProcessGraphCheckSum = Math.Round(Value, 0)
		End Set
	End Property
	
	Friend Property dDefaultCylceTime() As Double
		Get
			
			If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
				dDefaultCylceTime = m_dDefaultCylceTime
			Else
				dDefaultCylceTime = oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime
			End If
			
		End Get
		Set(ByVal Value As Double)
			
			m_dDefaultCylceTime = Value
			
		End Set
    End Property

    Friend Property collProcessGraph() As CD_ProcessColl
		Get
			
			Return m_collProcessGraph
			
		End Get
		Set(ByVal Value As CD_ProcessColl)
			
			m_collProcessGraph = Value
			
		End Set
    End Property


	Friend Property bRelationBalancesPGExists() As Boolean
		Get
			
			Return m_bRelationBalancesPGExists
			
		End Get
		Set(ByVal Value As Boolean)
			
			m_bRelationBalancesPGExists = Value
			
		End Set
	End Property
	
    Public Sub New()


        m_collProcessGraph = New CD_ProcessColl
        ' Setting False here never touches cmbModel, because the setter only syncs the combo for
        ' True.
        Me.bActive = False
        Me.bVisible = True
        Me.dWeight = 0.0#
        Me.m_sOIDRelation = ""

    End Sub


    ''' <summary>
    ''' Each process is torn down before the collection is dropped. Afterwards collProcessGraph is
    ''' Nothing, so any method that enumerates it will fail on this object.
    ''' </summary>
    Public Sub TearDown()
        Dim oTempProcess As CD_Process
        For Each oTempProcess In collProcessGraph

            Call oTempProcess.TearDown()

        Next oTempProcess

        m_collProcessGraph = Nothing

    End Sub


    ''' <summary>
    ''' Copies scalar fields only. The clone keeps the empty process collection from New, and
    ''' pProcessGraphPosition, sProcGraphName and the checksum are not carried over. Setting bActive
    ''' goes through its setter, so cloning an active variant can move cmbModel. The cycle time
    ''' copies the raw field, not the feature-dependent value.
    ''' </summary>
    Public Function Clone() As CD_ProductVariant

        Dim oNewProductVariant As CD_ProductVariant
        oNewProductVariant = New CD_ProductVariant
        oNewProductVariant.sOID = m_sOID
        oNewProductVariant.sOIDReal = m_sOIDReal
        oNewProductVariant.sOIDProcPlan = m_sOIDProcPlan
        oNewProductVariant.sOIDRelation = m_sOIDRelation
        oNewProductVariant.dWeight = m_dWeight
        oNewProductVariant.bActive = m_bActive
        oNewProductVariant.bVisible = m_bVisible
        oNewProductVariant.bMainVariant = m_bMainVariant
        oNewProductVariant.sName = m_sName
		oNewProductVariant.sNumber = m_sNumber
        oNewProductVariant.sIdentifier = m_sIdentifier
        oNewProductVariant.lSequenceNumber = m_lSequenceNumber
        oNewProductVariant.bRelationBalancesPGExists = m_bRelationBalancesPGExists
        oNewProductVariant.dDefaultCylceTime = m_dDefaultCylceTime

        Clone = oNewProductVariant

    End Function


    Public Function GetSequence() As Short

        Dim iCount As Short
        Dim iTempIndex As Short
        Dim oProductVariant As CD_ProductVariant

        iCount = oCDAta.colProductVariant.Count
        For iTempIndex = 1 To iCount

            oProductVariant = oCDAta.colProductVariant.Item(iTempIndex)

            If oProductVariant.sOID = Me.sOID Then
                Exit For
            End If

        Next iTempIndex

        ' If no sOID matches, the loop runs to completion and the result is Count + 1. For
        ' example, 4 variants give 5, and an empty collection gives 1.
        GetSequence = iTempIndex

    End Function


    ''' <summary>
    ''' Counts visible variants up to and including this one. Example: visible, hidden, then this
    ''' visible variant gives 2. If this variant is hidden, the result is the number of visible
    ''' variants before it. If it is not found, the result is the total number of visible variants.
    ''' </summary>
    Public Function GetVisibleSequence() As Short

        Dim iToBeFound As Short
        Dim iCount As Short
        Dim iTempIndex As Short
        Dim oProductVariant As CD_ProductVariant


        iToBeFound = 0
        iCount = oCDAta.colProductVariant.Count
        For iTempIndex = 1 To iCount

            oProductVariant = oCDAta.colProductVariant.Item(iTempIndex)

            If oProductVariant.bVisible Then
                iToBeFound = iToBeFound + 1
            End If

            If oProductVariant.sOID = Me.sOID Then
                Exit For
            End If

        Next iTempIndex

        GetVisibleSequence = iToBeFound

    End Function


    Private Function eClass() As enumClassType Implements _CDDataObject.eClass

        eClass = enumClassType.CT_PRODUCTVARIANT

    End Function


    Private Function CDDataObject_sOID() As String Implements _CDDataObject.sOID

        CDDataObject_sOID = m_sOID

    End Function


    Private Function CDDataObject_sName() As String Implements _CDDataObject.sName

		CDDataObject_sName = m_sName
		
	End Function
	
	
	Private Function CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
		
		CDDataObject_sOIDReal = m_sOIDReal
		
	End Function
	
	
    Private Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify

    End Function


    Public Function CDDataObject_TearDown() As Boolean Implements _CDDataObject.TearDown

    End Function

	
	''' <summary>
	''' Averages, over the counted relation lists, the ratio of net time to (workers × station cycle
	''' time). Example: two counted lists, each with 1 worker at cycle 100, with net times 50 and
	''' 80, give (0.5 + 0.8) / 2 = 0.65.
	''' </summary>
	Public Function GetEfficiency(ByVal eTimeType As enumTimeSumType, ByVal bOnlyValueAdding As Boolean, ByVal bConsiderAllOccupiedWorkplaces As Boolean) As Double
		
		Dim oStation As CD_Station
		Dim oWorkplace As CD_Workplace
		Dim oRelRWList As CD_RelPWList
		Dim iCountRWList As Integer
		
		Dim dEfficiency As Double
		
		dEfficiency = 0#
		
		For	Each oStation In oCDAta.oLine.collStations
			For Each oWorkplace In oStation.collWorkPlace
				Dim bOccupied As Boolean = False
				If oWorkplace.GetProcessType = enumStationType.ST_MANU Then
					For	Each oRelRWList In oWorkplace.colRelRWList
						' This is a reference comparison, since this class does not override
						' Equals.
						If oRelRWList.oProductVariant.Equals(Me) Then
                            ' With bConsiderAllOccupiedWorkplaces, any process on the workplace
                            ' marks it occupied. Otherwise the list itself must hold at least one
                            ' process assignment.
                            If bConsiderAllOccupiedWorkplaces Then
                                If oWorkplace.HasProcess(True) Then
                                    bOccupied = True
                                End If
                            ElseIf oRelRWList.colProcessWorkplace.Count > 0 Then
                                bOccupied = True
                            End If
                            If bOccupied Then
                                ' In PMS mode only workplaces named "Werker" add to the sum, but
                                ' every occupied list still raises the divisor below.
                                If oFeature.IsPMS Then
                                    If oWorkplace.sName = "Werker" Then
                                        ' A worker count or cycle time of 0 makes this Double
                                        ' division yield Infinity or NaN rather than throwing.
                                        dEfficiency = dEfficiency + (oRelRWList.GetNetTime(eTimeType, bOnlyValueAdding) / (oWorkplace.GetNumberOfWorkers() * oStation.dCycleTime(oRelRWList.oProductVariant)))
                                    End If
                                Else
                                    dEfficiency = dEfficiency + (oRelRWList.GetNetTime(eTimeType, bOnlyValueAdding) / (oWorkplace.GetNumberOfWorkers() * oStation.dCycleTime(oRelRWList.oProductVariant)))
                                End If
                                iCountRWList = iCountRWList + 1
							End If
						End If
					Next oRelRWList
				End If
			Next oWorkplace
		Next oStation
		
		' With no counted lists the sum stays 0, which is returned as is instead of dividing by
		' zero.
		If iCountRWList > 0 Then
			GetEfficiency = dEfficiency / iCountRWList
		Else
			GetEfficiency = dEfficiency
		End If
		
	End Function
	
	''' <summary>
	''' Adds lMultiCycleCount, not GetNumberOfWorkers, for every occupied workplace that qualifies.
	''' </summary>
	Public Function GetWorkerNumber(ByVal bConsiderAllOccupiedWorkplaces As Boolean) As Integer
		
		Dim oStation As CD_Station
		Dim oWorkplace As CD_Workplace
		Dim iCountRWList As Integer
		
		Dim iWorkerNumber As Integer

        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                Dim bOccupied As Boolean = False
                If bConsiderAllOccupiedWorkplaces Then
                    If oWorkplace.HasProcess(True) Then
                        bOccupied = True
                    End If
                Else
                    If oWorkplace.HasProcess(False, Me.sOID) Then
                        bOccupied = True
                    End If
                End If
                If bOccupied Then
                    ' And binds tighter than Or, so this reads as (not PMS and manual) or (PMS and
                    ' named "Werker"). And and Or do not short-circuit, so both sides are always
                    ' evaluated.
                    If Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker" Then
                        iWorkerNumber = iWorkerNumber + oWorkplace.lMultiCycleCount
                    End If
                End If
            Next oWorkplace
        Next oStation

        Return iWorkerNumber

    End Function

    ''' <summary>
    ''' Adds this variant's station cycle time once per occupied manual workplace. A station with
    ''' two such workplaces therefore contributes twice its cycle time. Unlike the worker and
    ''' net-time sums, there is no PMS "Werker" filter here.
    ''' </summary>
    Public Function GetCapacityTime(ByVal bConsiderAllOccupiedWorkplaces As Boolean) As Double

        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim dCapTime As Double

        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                If oWorkplace.GetProcessType = enumStationType.ST_MANU Then
                    Dim bOccupied As Boolean = False
                    If bConsiderAllOccupiedWorkplaces Then
                        If oWorkplace.HasProcess(True) Then
                            bOccupied = True
                        End If
                    Else
                        If oWorkplace.HasProcess(False, Me.sOID) Then
                            bOccupied = True
                        End If
                    End If
                    If bOccupied Then
                        dCapTime = dCapTime + oStation.dCycleTime(Me)
                    End If
                End If
            Next oWorkplace
        Next oStation

        Return dCapTime

    End Function

	Public Function GetTotalNetTime(ByVal eTimeType As enumTimeSumType, ByVal bOnlyValueAdding As Boolean) As Double

        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim dTotalNetTime As Double

        dTotalNetTime = 0.0#
		
        For Each oStation In oCDAta.oLine.collStations
            For Each oWorkplace In oStation.collWorkPlace
                If oWorkplace.HasProcess(False, Me.sOID) Then
                    If Not oFeature.IsPMS And oWorkplace.GetProcessType = enumStationType.ST_MANU Or oFeature.IsPMS And oWorkplace.sName = "Werker" Then
                        ' Adds the net time of this variant's relation list at each qualifying
                        ' workplace. The filter is the same as the one in GetWorkerNumber.
                        dTotalNetTime = dTotalNetTime + oWorkplace.GetRWPListBysOID(Me.sOID).GetNetTime(eTimeType, bOnlyValueAdding)
                    End If
                End If
            Next oWorkplace
        Next oStation

        Return dTotalNetTime
	End Function
	
	''' <summary>
	''' The view mode chooses between max-car and weighted times. Efficiency uses all time, while
	''' utilization uses only value-adding time. Every figure counts only workplaces occupied by
	''' this variant.
	''' </summary>
	Public Sub GetDataForALBStatusBar(ByRef iTotalNumberOfWorkers As Integer, ByRef dEfficiency As Double, ByRef dWork As Double, ByRef dValueAdding As Double, ByRef dNonValueAdding As Double, ByRef dUtilization As Double, ByRef dIdleTime As Double)

        Dim dTotalNetTime As Double
        Dim iTotalNoOfWorkers As Integer
		
		Const csFunctionName As String = "CD_ProductVariant.GetDataForALBStatusBar"
		oCCallStack.Add(csFunctionName)
		
		' Both the error path and the normal path end at ErrorHandler. On the normal path
		' Err.Number is 0, so RemoveLast runs exactly once and balances the Add above. Outputs
		' assigned before an error keep their values.
		On Error GoTo ErrorHandler
		
        dTotalNetTime = 0.0#
        dWork = 0.0#
        iTotalNoOfWorkers = 0

        If oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME Then
            dEfficiency = Me.GetEfficiency(enumTimeSumType.TST_MAXCAR, False, False)
            dUtilization = Me.GetEfficiency(enumTimeSumType.TST_MAXCAR, True, False)

            dWork = Me.GetTotalNetTime(enumTimeSumType.TST_MAXCAR, False)
            dValueAdding = Me.GetTotalNetTime(enumTimeSumType.TST_MAXCAR, True)
        Else
            dEfficiency = Me.GetEfficiency(enumTimeSumType.TST_WEIGHTED, False, False)
            dUtilization = Me.GetEfficiency(enumTimeSumType.TST_WEIGHTED, True, False)

            dWork = Me.GetTotalNetTime(enumTimeSumType.TST_WEIGHTED, False)
            dValueAdding = Me.GetTotalNetTime(enumTimeSumType.TST_WEIGHTED, True)
        End If

        ' Example: capacity 300 and work 240 give idle time 60. With value-adding time 180,
        ' non-value-adding time is also 60.
        dIdleTime = Me.GetCapacityTime(False) - dWork

        dNonValueAdding = dWork - dValueAdding

        iTotalNumberOfWorkers = Me.GetWorkerNumber(False)
		
ErrorHandler: 
        If Err.Number Then
            Call gReportError(csFunctionName, Err.Number, Err.Description)
        End If
        oCCallStack.RemoveLast()

	End Sub
	
	''' <summary>
	''' Sums lUniqueOIDFromPoetID over all processes, so the order of the processes does not matter.
	''' When oCDataMan reports a real OID as a same-process ID, the OID it resolves for that ID is
	''' used instead.
	''' </summary>
	Public Function CalcProcessCheckSum(Optional ByRef bWithClassID As Boolean = False) As Double
		
		Dim oProcess As CD_Process
		
		Dim dChecksum As Double
		
		For	Each oProcess In m_collProcessGraph
            Dim sOIDReal As String
            If oCDataMan.IsSameProcID(oProcess.sOIDReal) Then
                sOIDReal = oCDataMan.GetOIDOfSameProcTempID(oProcess.sOIDReal)
            Else
                sOIDReal = oProcess.sOIDReal
            End If
            dChecksum = dChecksum + lUniqueOIDFromPoetID(sOIDReal, bWithClassID)
		Next oProcess
		
		CalcProcessCheckSum = Math.Round(dChecksum, 0)
		
	End Function
	
    Public Function GetProcessFromRealOID(ByVal sOIDRealArg As String) As CD_Process

        GetProcessFromRealOID = m_collProcessGraph.GetObjFromRealOID(sOIDRealArg)

    End Function

	
	''' <summary>
	''' Returns the first process whose oTSA carries the given sOID, skipping processes without a
	''' TSA. It returns Nothing when none matches.
	''' </summary>
	Public Function GetTSAByTSAOID(ByVal sTSAOID As String) As CD_Process
		
		Dim oProcess As CD_Process
		
		For	Each oProcess In m_collProcessGraph
            If IsSomething(oProcess.oTSA) Then
                If oProcess.oTSA.sOID = sTSAOID Then
                    GetTSAByTSAOID = oProcess
                    Exit Function
                End If
            End If
		Next oProcess
		
		GetTSAByTSAOID = Nothing
		
	End Function
	
	Public Function GetAllProcesses() As CD_ProcessColl
		
		GetAllProcesses = collProcessGraph
		
	End Function
	''' <summary>
	''' The result holds references to the same process objects, added through AddReference, not
	''' copies.
	''' </summary>
	Public Function GetBalancedProcesses() As CD_ProcessColl
		
		Dim oProcess As CD_Process
		Dim collProcesses As CD_ProcessColl
		
		collProcesses = New CD_ProcessColl
		
        For Each oProcess In collProcessGraph
            If oProcess.IsBalanced() Then
                collProcesses.AddReference(oProcess)
            End If
        Next oProcess

        GetBalancedProcesses = collProcesses

    End Function

    Public Function GetUnbalancedProcesses() As CD_ProcessColl

        Dim oProcess As CD_Process
        Dim collProcesses As CD_ProcessColl

        collProcesses = New CD_ProcessColl

        For Each oProcess In collProcessGraph
            If Not oProcess.IsBalanced() Then
                collProcesses.AddReference(oProcess)
            End If
        Next oProcess

        GetUnbalancedProcesses = collProcesses

    End Function

	''' <summary>
	''' Counts processes that have no workplace. It tests oWorkplace directly rather than calling
	''' IsBalanced.
	''' </summary>
	Public Function GetNoOfUnbalancedProcs() As Integer
		
		Dim oProcess As CD_Process
		Dim iCount As Integer
		
		iCount = 0
		
        For Each oProcess In collProcessGraph
            If oProcess.oWorkplace Is Nothing Then
                iCount = iCount + 1
            End If
        Next oProcess

        GetNoOfUnbalancedProcs = iCount

	End Function
	
    ''' <summary>
    ''' Works in two passes. The first clones every process, records original→clone in dic, adds the
    ''' clone to the target variant and registers a REL_SameProcessInVariant relation between the
    ''' pair. The second pass rebuilds the other relations between the clones, so it needs dic to be
    ''' complete first.
    ''' </summary>
    Public Sub CopyProcesses(ByVal oNewProductVariant As CD_ProductVariant)

        Dim oProcess As CD_Process
        Dim oNewProcess As New CD_Process
        Dim oRelProcesses As CDR_Process
        Dim oRelation As CDR_Process
        Dim oNewWorkplace As CDR_ProcessWorkplace
        Dim oNewWorkplace2 As CDR_ProcessWorkplace
        Dim oRelMaterials As CD_MaterialRelation
        Dim oNewRelMaterials As CD_MaterialRelation
        oNewWorkplace = New CDR_ProcessWorkplace
        Dim dic As New Dictionary(Of CD_Process, CD_Process)
        Dim lstProcessed As New List(Of Selveto.ALB.CDR_Process)

        For Each oProcess In collProcessGraph
            oNewProcess = oProcess.Clone(oProcess.oCDData, False)
            oNewProcess.oProductVariant = oNewProductVariant
            ' The clone's sOID is derived from the original's sOID through GetSameProcTempOID.
            oNewProcess.sOID = oCDataMan.GetSameProcTempOID(oProcess.sOID)
            oNewProcess.oOldWorkplace = Nothing

            dic.Add(oProcess, oNewProcess)

            oNewProductVariant.collProcessGraph.AddReference(oNewProcess)

            'Add processes to the ProcessGraph
            oRelProcesses = New CDR_Process
            oRelProcesses.Build(oCDataMan.GetTempOID(), oCDataMan.GetTempOID(), oProcess, oNewProcess, enumRelation.REL_SameProcessInVariant)

            oCDAta.colProcessRelations.Add(oRelProcesses, oRelProcesses.sOID)
        Next oProcess

        For Each oProcess In collProcessGraph
            For Each oRelation In oProcess.collProcessRelations
                ' Same-process relations are skipped, so links to other variants are not
                ' duplicated onto the clones.
                If oRelation.eRelationType <> enumRelation.REL_SameProcessInVariant Then
                    ' A relation reached from more than one process is rebuilt only once.
                    If Not lstProcessed.Contains(oRelation) Then
                        ' The dictionary lookup throws if a relation's endpoint is not in this
                        ' variant's graph.
                        Dim oIn As CD_Process = dic(oRelation.oIn())
                        Dim oOut As CD_Process = dic(oRelation.oOut())
                        oRelProcesses = New CDR_Process
                        ' Assembly relations are built through BuildAssembly, and every other type
                        ' through Build.
                        If oRelation.eRelationType = enumRelation.REL_AssemblyRelation Then
                            oRelProcesses.BuildAssembly(oCDataMan.GetTempOID(), oCDataMan.GetTempOID(), oIn, oOut, oRelation.eRelationType)
                        Else
                            oRelProcesses.Build(oCDataMan.GetTempOID(), oCDataMan.GetTempOID(), oIn, oOut, oRelation.eRelationType)
                        End If
                        oCDAta.colProcessRelations.Add(oRelProcesses, oRelProcesses.sOID)
                        lstProcessed.Add(oRelation)
                    End If
                End If
            Next
            oNewProcess = dic(oProcess)
            ' Each clone gets its own copy of the original's container bunch, built with the clone
            ' as the argument to Copy.
            oNewProcess.oContainerBunch = oProcess.oContainerBunch.Copy(oNewProcess)
        Next

    End Sub

	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = m_rLevel
		End Get
	End Property
End Class
