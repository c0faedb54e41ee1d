''' <summary>
''' Holds a container's identity, parts quantity, geometry and a bit mask of the shelf level counts
''' it can travel in, and exposes it to the rest of the program through _CDDataObject. SetData fills
''' the identity and shelf fields after construction, and oMaterial links the container to its
''' material, through which oStation reaches the station. Clone builds a copy bound to a given
''' material, while TearDown drops the material and geometry references, after which oStation and
''' Clone no longer work.
''' </summary>
Friend Class CD_Container
    Implements _CDDataObject

    Sub New()
        MyBase.New()
        m_pGeometry = New C_GeometryL
        Me.lPartsQuantity = 1
        ' A zero mask means no shelf level count fits, so CanBePutIntoShelf returns False until
        ' SetData supplies a mask.
        m_lPossibleShelves = 0
        m_lDefaultShelfLevel = 0
    End Sub

    Private Const m_rLevel As Single = 2
    Dim mvaroMaterial As CD_Material
    Dim mvarsName As String
    Dim mvarsNummer As String
    Dim mvarsOID As String
    Dim mvarsOIDReal As String
    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        sOIDReal = mvarsOIDReal
    End Function
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        Return sName
    End Function
    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        Return sOID
    End Function
    Friend Property lPartsQuantity() As Integer
        Get
            lPartsQuantity = m_lPartsQuantity
        End Get
        Set(ByVal lPartsQuantity As Integer)
            m_lPartsQuantity = lPartsQuantity
        End Set
    End Property
    Friend ReadOnly Property sOID() As String
        Get
            sOID = mvarsOID
        End Get
    End Property
    Friend ReadOnly Property sNummer() As String
        Get
            sNummer = mvarsNummer
        End Get
    End Property

    Friend ReadOnly Property sName() As String
        Get
            sName = mvarsName
        End Get
    End Property
    Friend ReadOnly Property oStation() As CD_Station
        Get
            ' Every link from material to station must be set, or this throws a
            ' NullReferenceException.
            oStation = oMaterial.oProcess.oWorkplace.oStation
        End Get
    End Property
    Friend Property oMaterial() As CD_Material
        Get
            oMaterial = mvaroMaterial
        End Get
        Set(ByVal oMaterial As CD_Material)
            mvaroMaterial = oMaterial
        End Set
    End Property
    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property
    ''' <summary>
    ''' Sets identity and the shelf mask only; geometry, quantity, material and mvarsOIDReal are
    ''' left as they are.
    ''' </summary>
    Friend Sub SetData(ByVal sOID As String, ByVal sName As String, ByVal sNumber As String, ByVal lPossibleShelves As Integer, ByVal lDefaultShelfLevel As Integer)
        m_lPossibleShelves = lPossibleShelves
        m_lDefaultShelfLevel = lDefaultShelfLevel
        mvarsName = sName
        mvarsNummer = sNumber
        mvarsOID = sOID
    End Sub
    Private Function eClass() As enumClassType Implements _CDDataObject.eClass
        eClass = enumClassType.CT_CONTAINER
    End Function

    Private Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Modify = enumReturnValue.RV_FALSE
        ' With only Case Else present, every action shows the message box and returns RV_FALSE.
        Select Case oAction.eAction
            Case Else
                MsgBox("Wrong Case in ::CDDatObject_Modify")
        End Select
    End Function
    Friend Property pGeometry() As C_GeometryL
        Get
            pGeometry = m_pGeometry
        End Get
        Set(ByVal pGeometry As C_GeometryL)
            m_pGeometry = pGeometry
        End Set
    End Property

    Private m_lPartsQuantity As Integer
    Private m_lPossibleShelves As Integer
    Private m_lDefaultShelfLevel As Integer
    Private m_pGeometry As C_GeometryL

    Public Function Clone(ByRef oMat As CD_Material) As CD_Container
        ' add material as parameter
        Dim oContainerNew As CD_Container
        oContainerNew = New CD_Container
        oContainerNew.SetData(mvarsOID, mvarsName, mvarsNummer, m_lPossibleShelves, m_lDefaultShelfLevel)
        ' Gives the copy its own geometry from C_GeometryL.Clone, and needs pGeometry to be set,
        ' which TearDown undoes.
        oContainerNew.pGeometry = Me.pGeometry.Clone
        oContainerNew.lPartsQuantity = Me.lPartsQuantity
        oContainerNew.oMaterial = oMat
        If oContainerNew.oMaterial Is Nothing Then
            gDebugStop("kein Material beim Clonen von Container!!!")
        End If
        Clone = oContainerNew
    End Function
    Public Property lDefaultShelfLevel() As Integer
        Get
            lDefaultShelfLevel = m_lDefaultShelfLevel
        End Get
        Set(ByVal Value As Integer)
            m_lDefaultShelfLevel = Value
        End Set
    End Property

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        mvaroMaterial = Nothing
        m_pGeometry = Nothing
        TearDown = True
    End Function
    ''' <summary>
    ''' The shelf mask holds one bit per level count: bit n−1 set means a shelf with n levels fits.
    ''' </summary>
    Public Function CanBePutIntoShelf(Optional ByRef lNumberOfLevels As Integer = 0) As Boolean
        ' gibt bei gegebener Anzahl von Regalebenen zurück, ob der Container in einem Regal, das diese
        ' 'lNumberOfLevels' Ebenen hat, transportiert werden kann. 
        Dim lIndex As Integer

        If (IsNothing(lNumberOfLevels) = True Or lNumberOfLevels = 0) Then
            ' With no level count given, the result is True if any bit of the mask is set.
            CanBePutIntoShelf = m_lPossibleShelves <> 0
            Exit Function
        End If
        lIndex = lNumberOfLevels - 1
        ' For example, with a mask of 5 (binary 101) and 3 levels, lIndex is 2, 5 \ 4 = 1 and 1
        ' Mod 2 = 1, giving True; with 2 levels, 5 \ 2 = 2 and 2 Mod 2 = 0, giving False.
        CanBePutIntoShelf = ((m_lPossibleShelves \ (2 ^ lIndex)) Mod 2 = 1)
    End Function
End Class
