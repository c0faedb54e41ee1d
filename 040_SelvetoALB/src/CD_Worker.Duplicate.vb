Imports Interop.EPIPDCLIENTLib

''' -----------------------------------------------------------------------------
''' Project	 : EPBalancing
''' Class	 : CD_Worker
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Implementation of the Common Model Object CD_Worker.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CD_Worker
    Inherits CD_WorkingUnit


#Region "Constructors"
    ''' <summary>
    ''' Initializes a CD_Worker which isn't assigned to any workplace.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a CD_Worker which is assigned to a workplace. In this case, only
    ''' one workplace is allowed due to the worker's nature.
    ''' </summary>
    ''' <param name="oWorkplace">Specifies the workplace, the worker is assigned to.</param>
    ''' <remarks></remarks>
    Private Sub New(ByVal oWorkplace As CD_Workplace)
        MyBase.New(oWorkplace)
    End Sub

    ''' <summary>
    ''' Initializes a CD_Worker which is assigned to workplaces. In this case,
    ''' multiple workplaces are possible.
    ''' </summary>
    ''' <param name="valListWorkplaces">Specifies the workplaces, the worker is assigned to.</param>
    ''' <remarks></remarks>
    Private Sub New(ByVal valListWorkplaces As List(Of CD_Workplace))
        MyBase.New(valListWorkplaces)
    End Sub
#End Region

    Friend Overrides Function CDDataObject_eClass() As enumClassType
        ' Identifies this object as a worker to code that works on CDDataObject class types.
        Return enumClassType.CT_WORKER
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a WorkingUnitAssignment.Worker object for the use in dialogs.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overrides Function CreateWUforDialog() As SELVETO.ALB.WorkingUnitAssignment.WorkingUnit
        ' The dialog object carries only the name and sOID, not the workplace assignment.
        Dim Worker As New SELVETO.ALB.WorkingUnitAssignment.Worker

        Worker.Name = Me.Name
        Worker.ID = Me.sOID()

        Return Worker
    End Function

    Friend Overrides Function GetPlanType() As String
        ' The result is an empty string when the data manager's client is not a CE5_Client.
        Dim sPT As New String("")
        Dim oCE5Client As CE5_Client = Nothing

        If TypeOf oCDataMan.oCE5_Client Is CE5_Client Then
            oCE5Client = oCDataMan.oCE5_Client
            sPT = oCE5Client.PTforWorker
        End If

        Return sPT
    End Function
    ''' <summary>
    ''' This is the key for the worker plan type, also used to look up the allowed work area under
    ''' PMS.
    ''' </summary>
    Friend Overrides ReadOnly Property ConfigurationKey() As enumConfiguration
        Get
            Return enumConfiguration.PT_WORKER
        End Get
    End Property


#Region "Factory methods for a clean implementation of market/customer specific inheritance"
    ''' <summary>
    ''' Creates a CD_Worker withoit workplace assignment.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared Shadows Function Create() As CD_WorkingUnit
        ' With Shadows, which Create runs depends on the type named in the call, so call it as
        ' CD_Worker.Create to get a worker.
        Return New CD_Worker()
    End Function

    ''' <summary>
    ''' Creates a CD_Worker assigned to a workeplace.
    ''' </summary>
    ''' <param name="oWorkplace">Speciofies the workplace, the worker is assigned to.</param>
    ''' <remarks></remarks>
    Friend Shared Shadows Function Create(ByVal oWorkplace As CD_Workplace) As CD_WorkingUnit
        Return New CD_Worker(oWorkplace)
    End Function

    ''' <summary>
    ''' Creates a CD_Worker assigned to workplaces.
    ''' </summary>
    ''' <param name="valListWorkplaces">Specifies the workplaces the worker is assigned to.</param>
    ''' <remarks></remarks>
    Friend Shared Shadows Function Create(ByVal valListWorkplaces As List(Of CD_Workplace)) As CD_WorkingUnit
        Return New CD_Worker(valListWorkplaces)
    End Function
#End Region


    Friend Overrides Function Clone() As CD_WorkingUnit
        ' The clone gets only the OIDs and name. It is built with no workplaces, whatever this
        ' worker is assigned to.
        Dim returnWorker As CD_Worker = Create()
        returnWorker.SetData(Me.m_sOID, Me.m_sOIDReal, Me.Name)
        Return returnWorker
    End Function

    ''' <summary>
    ''' Callers must handle Nothing. Without PMS, only a worker with exactly one workplace that has
    ''' a work area gets one.
    ''' </summary>
    Friend Overrides Function CreateWorkArea() As CD_WorkArea
        If oFeature.IsPMS Then
            Return oCDAta.colAllowedWorkAreas.GetItemByPT(enumConfiguration.PT_WORKER).Clone
        Else
            ' Zero workplaces or several workplaces both give Nothing, because no single work area
            ' can be chosen.
            If ListWorkplaces.Count = 1 Then
                Dim oWorkplace As CD_Workplace = ListWorkplaces(0)
                If oWorkplace.oWorkArea IsNot Nothing Then
                    Return oWorkplace.oWorkArea.Clone
                End If
            End If
        End If

        Return Nothing
    End Function
End Class
