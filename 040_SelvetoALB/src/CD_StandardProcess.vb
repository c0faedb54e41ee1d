' Describes a standard process template, a CD_ProcessData with rLevel 8, from which concrete
' CD_Process objects are made for a product variant. CreateCD_Process copies the template's
' attributes and initialises the new process with one temporary OID as both its OID and real OID.
' It then links the process back to this template, creates its TSA, and registers it in the
' variant's process graph.
Option Explicit On
Option Strict On

Friend Class CD_StandardProcess
    Inherits CD_ProcessData
    Implements _CDDataObject

    Private Const m_rLevel As Single = 8

    ''' <summary>
    ''' Sets only the identity, using one fresh temporary OID for both sOID and sOIDReal.
    ''' </summary>
    Friend Sub Init(ByRef oProcess As CD_Process)
        m_sOID = oCDataMan.GetTempOID()
        m_sOIDReal = m_sOID
    End Sub

    Friend Function Clone() As CD_StandardProcess
        Dim oClone As New CD_StandardProcess
        CopyAttributesTo(oClone)
        Clone = oClone
    End Function

    Friend Function CreateCD_Process(ByVal oPV As CD_ProductVariant) As CD_Process
        Dim oProcess As New CD_Process
        CopyAttributesTo(oProcess)
        Dim sTempOID As String
        sTempOID = oCDataMan.GetTempOID
        With oProcess
            .Init(sTempOID, sTempOID, oCDAta, MyBase.sName, sNrMain, False, oPV)
        End With
        oProcess.oStandardProcess = Me
        oProcess.CreateTSA()
        oProcess.oProductVariant = oPV
        oPV.collProcessGraph.AddReference(oProcess, -1, False)

        Return oProcess
    End Function

#Region "_CDDataObject Implementation"

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    Public Function eClass() As modMain.enumClassType Implements _CDDataObject.eClass

    End Function

    ''' <summary>
    ''' Only A_EDIT does anything, opening the AVO dialog with False; every other action returns
    ''' RV_FALSE.
    ''' </summary>
    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Select Case oAction.eAction

            Case enumAction.A_EDIT
                Return ShowAVODialog(False)

        End Select
        Return enumReturnValue.RV_FALSE
    End Function

    Public Function sName() As String Implements _CDDataObject.sName

    End Function

    Public Function sOID() As String Implements _CDDataObject.sOID

    End Function

    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal


    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown


    End Function

#End Region


End Class
