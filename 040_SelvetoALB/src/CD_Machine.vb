' Specializes the working unit as a machine. Instances come only from the Create factories,
' because the constructors are private; these pass workplaces on to the base class. The overrides
' supply the machine class type and configuration key, the plan type read from the E5 client, the
' object shown in the assignment dialog, and a work area taken from the PT_MACHINE template.
#Region " CD_Machine "
Public Class CD_Machine
    Inherits CD_WorkingUnit


#Region " Constructors "

    '----------------------------
    '   Constructors
    '----------------------------
    Private Sub New()

    End Sub

    ''' <summary>
    ''' The base constructor first assigns a temporary OID through Init, then adds this one
    ''' workplace to the list.
    ''' </summary>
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

        Return enumClassType.CT_MACHINE

    End Function

#End Region


#Region "Overrides of base class"
    ''' <summary>
    ''' Only the name and the OID are copied into the dialog's machine object; OIDReal is not
    ''' passed.
    ''' </summary>
    Friend Overrides Function CreateWUforDialog() As WorkingUnitAssignment.WorkingUnit

        Dim oWorker_forDialog As New WorkingUnitAssignment.Machine

        oWorker_forDialog.Name = Name
        oWorker_forDialog.Id = sOID()

        Return oWorker_forDialog

    End Function

    Friend Overrides Function GetPlanType() As String

        Dim sPlanType As New String("")

        Dim oE5Client As CE5_Client = Nothing

        ' TypeOf is also False when the client is Nothing, so the result stays the empty string
        ' unless a CE5_Client is present.
        If TypeOf oCDataMan.oCE5_Client Is CE5_Client Then
            oE5Client = CType(oCDataMan.oCE5_Client, CE5_Client)
            sPlanType = oE5Client.PTforMachine()
        End If

        Return sPlanType

    End Function

    Friend Overrides ReadOnly Property ConfigurationKey() As modMain.enumConfiguration
        Get
            Return modMain.enumConfiguration.PT_MACHINE
        End Get
    End Property
#End Region

#Region "Factory methods"

    Friend Shared Function Create() As CD_WorkingUnit

        Return New CD_Machine()

    End Function

    Friend Shared Function Create(ByVal oWorkplace As CD_Workplace) As CD_WorkingUnit

        Return New CD_Machine(oWorkplace)

    End Function

    Friend Shared Function Create(ByVal valListWorkplaces As List(Of CD_Workplace)) As CD_WorkingUnit

        Return New CD_Machine(valListWorkplaces)

    End Function

    Friend Overrides Function Clone() As CD_WorkingUnit

        ' Create gives the clone a fresh temporary OID, which SetData then overwrites with this
        ' unit's OIDs and name; each is written only when non-empty. No workplaces are handed to
        ' the clone.
        Dim oClone As CD_Machine = Create()
        oClone.SetData(sOID(), sOIDReal(), Name)
        Return oClone

    End Function

    Friend Overrides Function CreateWorkArea() As CD_WorkArea

        ' Returns the Clone of the PT_MACHINE entry in the allowed work areas rather than the
        ' stored entry itself.
        Return oCDAta.colAllowedWorkAreas.GetItemByPT(modMain.enumConfiguration.PT_MACHINE).Clone

    End Function

#End Region

End Class
#End Region
