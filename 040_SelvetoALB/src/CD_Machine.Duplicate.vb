Imports Interop.EPIPDCLIENTLib

''' -----------------------------------------------------------------------------
''' Project	 : EPBalancing
''' Class	 : CD_Machine
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Implementation of the Common Model Object CD_Machine.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CD_Machine
    Inherits CD_WorkingUnit

#Region "Constructors"
    ''' <summary>
    ''' Initializes a CD_Machine which isn't assigned to any workplace.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a CD_Machine which is assigned to a workplace. In this case, only
    ''' one workplace is allowed due to the machine's nature.
    ''' </summary>
    ''' <param name="oWorkplace">Specifies the workplace, the machine is assigned to.</param>
    ''' <remarks></remarks>
    Private Sub New(ByVal oWorkplace As CD_Workplace)
        MyBase.New(oWorkplace)
    End Sub

    ''' <summary>
    ''' Initializes a CD_Machine which is assigned to workplaces. In this case,
    ''' multiple workplaces are possible.
    ''' </summary>
    ''' <param name="valListWorkplaces">Specifies the workplaces, the worker is assigned to.</param>
    ''' <remarks></remarks>
    Private Sub New(ByVal valListWorkplaces As List(Of CD_Workplace))
        MyBase.New(valListWorkplaces)
    End Sub
#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the unique identifier of the CDDataObject.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overrides Function CDDataObject_eClass() As enumClassType
        ' Identifies this object as a machine to code that works on CDDataObject class types.
        Return enumClassType.CT_MACHINE
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a WorkingUnitAssignment.Machine for use in dialogs.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overrides Function CreateWUforDialog() As SELVETO.ALB.WorkingUnitAssignment.WorkingUnit
        ' The dialog object carries only the name and sOID, not the workplace assignment.
        Dim Machine As New SELVETO.ALB.WorkingUnitAssignment.Machine

        Machine.Name = Me.Name
        Machine.ID = Me.sOID

        Return Machine
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the plan type for a machine.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overrides Function GetPlanType() As String
        ' The result is an empty string when the data manager's client is not a CE5_Client.
        Dim sPT As New String("")
        Dim oCE5Client As CE5_Client = Nothing

        If TypeOf oCDataMan.oCE5_Client Is CE5_Client Then
            oCE5Client = oCDataMan.oCE5_Client
            sPT = oCE5Client.PTforMachine
        End If

        Return sPT
    End Function
    ''' <summary>
    ''' This is the key for the machine plan type, also used to look up the allowed work area.
    ''' </summary>
    Friend Overrides ReadOnly Property ConfigurationKey() As enumConfiguration
        Get
            Return enumConfiguration.PT_MACHINE
        End Get
    End Property

#Region "Factory methods for a clean implementation of market/customer specific inheritance"
    ''' <summary>
    ''' Creates a CD_Machine withoit workplace assignment.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared Function Create() As CD_WorkingUnit
        ' The constructors are private, so these factory methods are the only way to create a
        ' CD_Machine.
        Return New CD_Machine()
    End Function

    ''' <summary>
    ''' Creates a CD_Machine assigned to a workeplace.
    ''' </summary>
    ''' <param name="oWorkplace">Speciofies the workplace, the machine is assigned to.</param>
    ''' <remarks></remarks>
    Friend Shared Function Create(ByVal oWorkplace As CD_Workplace) As CD_WorkingUnit
        Return New CD_Machine(oWorkplace)
    End Function

    ''' <summary>
    ''' Creates a CD_Machine assigned to workplaces.
    ''' </summary>
    ''' <param name="valListWorkplaces">Specifies the workplaces the machine is assigned to.</param>
    ''' <remarks></remarks>
    Friend Shared Function Create(ByVal valListWorkplaces As List(Of CD_Workplace)) As CD_WorkingUnit
        Return New CD_Machine(valListWorkplaces)
    End Function
#End Region

    ''' <summary>
    ''' The clone gets only the OIDs and name. It is built with no workplaces, whatever this machine
    ''' is assigned to.
    ''' </summary>
    Friend Overrides Function Clone() As CD_WorkingUnit
        Dim returnMachine As CD_Machine = Create()
        returnMachine.SetData(Me.sOID, Me.sOIDReal, Me.Name)
        Return returnMachine
    End Function

    Friend Overrides Function CreateWorkArea() As CD_WorkArea
        ' A machine always takes the work area configured for the machine plan type, whatever its
        ' workplaces.
        Return oCDAta.colAllowedWorkAreas.GetItemByPT(enumConfiguration.PT_MACHINE).Clone
    End Function

End Class
