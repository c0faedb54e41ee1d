' Represents a material under a material relation, with name, number, two OIDs, a quantity and an
' optional container. SetData fills the fields and leaves earlier values in place when it gets
' empty or non-positive input. Clone copies a material onto a new relation and clones its
' container too. The process is reached through the relation's container bunch. dQuantity switches
' between the stored quantity and the relation's per-instance part count, and GetBestand turns
' that into a stock figure.
Option Strict Off
Option Explicit On

Friend Class CD_Material
    Implements _CDDataObject

    'feature properties ---------------------------------------------------------
    Private Const m_rLevel As Single = 8

    Private mvarsName As String 'set name
    Private mvarsNumber As String
    Private mvarsOID As String 'set object id
    Private mvarsOIDReal As String
    ''' <summary>
    ''' Changed only by SetData, when the value is positive, and by SetQuantitiy.
    ''' </summary>
    Private mvardQuantity As Double
    Private m_oMaterialRelation As CD_MaterialRelation
    Private m_oContainer As CD_Container


    'implementation of internal properties and methods --------------------------
    Friend Function Clone(ByRef oNewFather As CD_MaterialRelation) As CD_Material
        'erzeugt eine Kopie des Materials, ohne deren Kindelemente
        Dim oNewMaterial As New CD_Material
        oNewMaterial.oMaterialRelation = oNewFather

        ' The stored quantity is passed, not the dQuantity property, so a per-instance part count
        ' is never copied into the clone.
        Call oNewMaterial.SetData(Me.sOID, Me.sOIDReal, Me.sName, Me.sNumber, mvardQuantity, oNewFather)

        ' The container is cloned with the new material as its owner, so the copy shares no child
        ' objects with the original.
        If IsSomething(m_oContainer) Then
            oNewMaterial.oContainer = m_oContainer.Clone(oNewMaterial)
        End If
        Clone = oNewMaterial
        oNewMaterial = Nothing
    End Function

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property
    ''' <summary>
    ''' A string field is overwritten only by a non-empty value or while it is still Nothing. For
    ''' example, a name of "A" survives a later call with an empty name. Zero or negative quantities
    ''' and a Nothing father are ignored.
    ''' </summary>
    Friend Sub SetData(ByVal sOID As String, ByVal sOIDReal As String, ByVal sName As String, ByVal sNumber As String, ByVal dQuantity As Double, ByRef oNewFather As CD_MaterialRelation)
        'configuration parameters
        If Len(sName) > 0 Or mvarsName Is Nothing Then mvarsName = sName
        If Len(sNumber) > 0 Or mvarsNumber Is Nothing Then mvarsNumber = sNumber
        If Len(sOID) > 0 Or mvarsOID Is Nothing Then mvarsOID = sOID
        If Len(sOIDReal) > 0 Or mvarsOIDReal Is Nothing Then mvarsOIDReal = sOIDReal
        If dQuantity > 0 Then mvardQuantity = dQuantity '20050511 Material.dQuantity vs Beziehung.iQuantity

        If IsSomething(oNewFather) Then Me.oMaterialRelation = oNewFather

        If IsSomething(Me.oMaterialRelation) Then
            With Me.oMaterialRelation
                ' Runs only when the relation has a container bunch, and the value passes through
                ' the oProcess setter below.
                If IsSomething(.oContainerBunch) Then oProcess = Me.oMaterialRelation.oContainerBunch.oProcess
            End With
        End If

    End Sub
    Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        _CDDataObject_sOIDReal = mvarsOIDReal
    End Function
    Public Function sOIDReal() As String
        sOIDReal = mvarsOIDReal
    End Function
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        _CDDataObject_sName = "material " & sName
    End Function

    Private Function _CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
        ' Modify accepts no action and always returns RV_FALSE.
        _CDDataObject_eClass = enumClassType.CT_CONTAINER
    End Function

    Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        _CDDataObject_Modify = enumReturnValue.RV_FALSE
    End Function

    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        _CDDataObject_sOID = mvarsOID
    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        'not part of a class
        oMaterialRelation = Nothing
        If IsSomething(oContainer) Then
            oContainer.TearDown()
            oContainer = Nothing
        End If
        ' Always reports success.
        TearDown = True
    End Function
    'properties -----------------------------------------------------------------
    Public Function GetBestand(ByRef lBeschickung As Integer, ByVal dSafety As Double) As Integer
        Dim dCodeweight As Double
        Dim dBestand As Double
        If IsSomething(oMaterialRelation) Then
            ' Throws if the relation has no container bunch.
            dCodeweight = oMaterialRelation.oContainerBunch.oProcess.dCodeweight
        Else
            ' Without a relation dCodeweight stays 0, so the result is Cap(0).
            gDebugMsgBox("CD_Material m_oMaterialRelation nothing")
        End If

        dBestand = dQuantity * dCodeweight / 100 * lBeschickung * (1 + dSafety / 100)
        GetBestand = Cap(dBestand) '20050503
    End Function
    '------------------ properties -------------------------------------
    Public Property oMaterialRelation() As CD_MaterialRelation
        'object flow
        'up to: model manager
        Get
            oMaterialRelation = m_oMaterialRelation
        End Get
        Set(ByVal Value As CD_MaterialRelation)
            'object flow
            'down from: model manager
            If IsReference(Value) Then m_oMaterialRelation = Value
        End Set
    End Property
    Public Property oContainer() As CD_Container
        'object flow
        'up to: model manager
        Get
            oContainer = m_oContainer
        End Get
        Set(ByVal Value As CD_Container)
            'object flow
            'down from: model manager
            If IsReference(Value) Then m_oContainer = Value
        End Set
    End Property


    ''' <summary>
    ''' With the global per-instance setting on and bValueFromRelation False, the relation's part
    ''' count is returned; otherwise the stored quantity is.
    ''' </summary>
    Public ReadOnly Property dQuantity(Optional ByVal bValueFromRelation As Boolean = False) As Double
        Get
            If oGlobalSettings.bLoadPartsPerInstanceModel And Not bValueFromRelation Then
                dQuantity = lGetNumberOfPartsForInstanceModel()
            Else
                dQuantity = mvardQuantity
            End If

        End Get
    End Property

    Friend ReadOnly Property sOID() As String
        Get
            sOID = mvarsOID
        End Get
    End Property
    Public Property sNumber() As String
        Get
            sNumber = mvarsNumber
        End Get
        Set(ByVal Value As String)
            mvarsNumber = Value
        End Set
    End Property


    Public ReadOnly Property sName() As String
        Get
            sName = mvarsName
        End Get
    End Property
    Friend Property oProcess() As CD_Process
        Get
            If IsSomething(m_oMaterialRelation) Then
                ' Throws if the relation has no container bunch.
                oProcess = m_oMaterialRelation.oContainerBunch.oProcess
            Else
                oProcess = Nothing
            End If
        End Get
        Set(ByVal Value As CD_Process)
            If IsReference(Value) Then
                If IsSomething(m_oMaterialRelation) Then m_oMaterialRelation.oContainerBunch.oProcess = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike SetData, this also stores zero or negative values.
    ''' </summary>
    Public Sub SetQuantitiy(ByRef dNewValue As Double)
        'Diese Sub existiert nur, falls lGetNumberOfPartsForInstanceModel notwendig ist
        mvardQuantity = dNewValue
    End Sub

    Private Function lGetNumberOfPartsForInstanceModel() As Integer
        If IsSomething(m_oMaterialRelation) Then
            lGetNumberOfPartsForInstanceModel = m_oMaterialRelation.GetNumberOfPartsForInstanceModel()
        Else
            ' With no relation, CInt rounds the stored quantity half to even, so 2.5 gives 2 and
            ' 3.5 gives 4.
            lGetNumberOfPartsForInstanceModel = CInt(mvardQuantity)
        End If
    End Function

End Class
