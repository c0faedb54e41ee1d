' Specializes the working unit as a worker, in the same way as the machine variant. Its private
' constructors are reached only through the Create factories. The overrides supply the worker
' class type and configuration key, the plan type and the dialog object. The work area comes from
' the PT_WORKER template when the PMS feature is on, and otherwise from the worker's only
' workplace.
#Region " CD_Worker "
Public Class CD_Worker
    Inherits CD_WorkingUnit


#Region " Constructors "

    '----------------------------
    '   Constructors
    '----------------------------
    Private Sub New()

    End Sub

    Private Sub New(ByVal oWorkplace As CD_Workplace)
        MyBase.New(oWorkplace)
    End Sub

    Private Sub New(ByVal valListWorkplaces As List(Of CD_Workplace))
        MyBase.New(valListWorkplaces)
    End Sub

#End Region


#Region " Methods for interface _CDDataObject "
    '----------------------------
    '   Methods required by interface _CDDataObject
    '----------------------------


    Friend Overrides Function CDDataObject_eClass() As modMain.enumClassType

        Return enumClassType.CT_WORKER

    End Function

#End Region


#Region "Overrides of base class"
    Friend Overrides Function CreateWUforDialog() As WorkingUnitAssignment.WorkingUnit

        Dim oWorker_forDialog As New WorkingUnitAssignment.Worker

        oWorker_forDialog.Name = Name
        ' The dialog object gets the name and the OID only.
        oWorker_forDialog.Id = sOID()

        Return oWorker_forDialog

    End Function

    Friend Overrides Function GetPlanType() As String

        Dim sPlanType As New String("")

        Dim oE5Client As CE5_Client = Nothing

        ' Without a CE5_Client, including when the client is Nothing, the plan type is the empty
        ' string.
        If TypeOf oCDataMan.oCE5_Client Is CE5_Client Then
            oE5Client = CType(oCDataMan.oCE5_Client, CE5_Client)
            sPlanType = oE5Client.PTforWorker
        End If

        Return sPlanType

    End Function

    Friend Overrides ReadOnly Property ConfigurationKey() As modMain.enumConfiguration
        Get
            Return modMain.enumConfiguration.PT_WORKER
        End Get
    End Property
#End Region

#Region "Factory methods"

    Friend Shared Function Create() As CD_WorkingUnit

        Return New CD_Worker()

    End Function

    Friend Shared Function Create(ByVal oWorkplace As CD_Workplace) As CD_WorkingUnit

        Return New CD_Worker(oWorkplace)

    End Function

    Friend Shared Function Create(ByVal valListWorkplaces As List(Of CD_Workplace)) As CD_WorkingUnit

        Return New CD_Worker(valListWorkplaces)

    End Function

    Friend Overrides Function Clone() As CD_WorkingUnit

        ' As with the machine clone, the fresh temporary OID is replaced by this unit's IDs and
        ' name where these are non-empty; workplaces are not carried over.
        Dim oClone As CD_Worker = Create()
        oClone.SetData(m_sOID, m_sOIDReal, Name)
        Return oClone

    End Function

    Friend Overrides Function CreateWorkArea() As CD_WorkArea

        ' With PMS on, every worker gets a clone of the PT_WORKER entry, whatever its workplaces
        ' are.
        If oFeature.IsPMS() Then
            Return oCDAta.colAllowedWorkAreas.GetItemByPT(modMain.enumConfiguration.PT_WORKER).Clone()
        Else
            ' A work area is derived only when exactly one workplace is assigned. With zero or two
            ' workplaces, or a single workplace without a work area, Nothing is returned, so
            ' callers must handle Nothing.
            If ListWorkplaces.Count = 1 Then
                Dim oWorkplace As CD_Workplace = CType(ListWorkplaces.Item(0), CD_Workplace)

                If Not oWorkplace.oWorkArea Is Nothing Then
                    Return oWorkplace.oWorkArea.Clone
                End If

            End If

            Return Nothing
        End If


    End Function


#End Region

End Class
#End Region
