' Holds the placement of one layout object (a line, station, container area or material relation)
' in two coordinate sets: the integer X/Y/Z and the double RealX/RealY/RealZ. It also holds a size
' and a 3×3 rotation matrix with matching angles. CreateRealCoordinates and the Transform methods
' convert between the two sets, picking formulas by the eClass of the owning object, which is
' m_oObject unless a caller passes another object. Most formulas read the parent's geometry (the
' station width for an area, the area width for a material relation). GlobalX, GlobalY and
' GetAbsolutePosition add offsets up the chain line → station → container area → material
' relation. The methods that use On Error report trapped errors through gReportError and return 0,
' Nothing or False; some of them also push and pop oCCallStack around their work.
Imports System.Math

' DEBUG DANGER ZONE
' DEBUG DANGER ZONE
' DEBUG DANGER ZONE
' DEBUG DANGER ZONE
' DEBUG DANGER ZONE
' DEBUG DANGER ZONE

Friend Class C_GeometryEx

    ''' <summary>
    ''' Owning data object. Its eClass selects the formula in the class-dependent methods when no
    ''' other object is passed, and the conversions reach its parents (station, container area,
    ''' shelf) through it.
    ''' </summary>
    Private m_oObject As _CDDataObject  ' DEBUG class Cd_xxx
    Private m_X As Integer              ' Coord system of Selveto, object relative
    Private m_Y As Integer              ' Coord system of Selveto, object relative
    Private m_Z As Integer              ' Coord system of Selveto, object relative
    ''' <summary>
    ''' The Real fields are stored unrounded. Only the public getters round to 5 decimals, so code
    ''' in this class that reads the fields directly sees full precision.
    ''' </summary>
    Private m_RealX As Double           ' Balancing internal coord system, object relative
    Private m_RealY As Double           ' Balancing internal coord system, object relative
    Private m_RealZ As Double           ' Balancing internal coord system, object relative

    ''' <summary>
    ''' Footprint of the owning object. Width enters the Y formulas for container areas, and Length
    ''' and Width become the Rectangle size in GetAbsolutePosition.
    ''' </summary>
    Public Length As Integer
    Public Width As Integer
    Public Height As Integer
    ''' <summary>
    ''' 3×3 rotation matrix stored row by row, with index = row*3 + column. The constructor sets it
    ''' to identity.
    ''' </summary>
    Private m_dTransformationMatrix(0 To 8) As Double

    ''' <summary>
    ''' The three angles and the matrix only agree after CalcRotationAngles or
    ''' CreateTransformationMatrixFromAngles has run; setting one side does not update the other.
    ''' </summary>
    Public dRotationX As Double         ' Rotationswinkel um die globale X-Achse in radians
    Public dRotationY As Double         ' Rotationswinkel um die globale Y-Achse in radians
    Public dRotationZ As Double         ' Rotationswinkel um die globale Z-Achse in radians

    ''' <summary>
    ''' Fills position, real position and size in one call, with every value defaulting to 0. The
    ''' rotation matrix and angles are left as they are, which for a new instance means the identity
    ''' matrix and zero angles. The ByRef arguments are only read, never written back.
    ''' </summary>
    Friend Sub Init(ByRef oObject As _CDDataObject, Optional ByRef X As Integer = 0, Optional ByRef Y As Integer = 0, Optional ByRef Z As Integer = 0, _
                    Optional ByRef RealX As Double = 0, Optional ByRef RealY As Double = 0, Optional ByRef RealZ As Double = 0, _
                    Optional ByRef NewLength As Integer = 0, Optional ByRef NewWidth As Integer = 0, Optional ByRef NewHeight As Integer = 0)
        ' Do the required initialization, assign default values

        m_oObject = oObject

        m_X = X
        m_Y = Y
        m_Z = Z

        m_RealX = RealX
        m_RealY = RealY
        m_RealZ = RealZ

        Length = NewLength
        Width = NewWidth
        Height = NewHeight

    End Sub

    ''' <summary>
    ''' Copies every field into a new instance but gives it oNewFather as owner, so the copy can be
    ''' evaluated for another object. The matrix is copied element by element, so the two instances
    ''' never share an array. The Real values are read from the private fields, so the copy keeps
    ''' full, unrounded precision.
    ''' </summary>
    Friend Function Clone(ByRef oNewFather As Object) As C_GeometryEx
        ' Returns a copy of this object, the new object will get the same father and properties as this one
        Dim oNewGeometry As New C_GeometryEx

        ' oNewFather is typed Object and is converted to _CDDataObject on assignment, so a value
        ' of another type fails here at run time.
        oNewGeometry.oObject = oNewFather
        oNewGeometry.X = m_X
        oNewGeometry.Y = m_Y
        oNewGeometry.Z = m_Z

        oNewGeometry.RealX = m_RealX
        oNewGeometry.RealY = m_RealY
        oNewGeometry.RealZ = m_RealZ

        oNewGeometry.Length = Length
        oNewGeometry.Width = Width
        oNewGeometry.Height = Height

        For i As Integer = 0 To 8
            oNewGeometry.SetTransformationMatrixValue(i, m_dTransformationMatrix(i))
        Next i

        oNewGeometry.dRotationX = dRotationX
        oNewGeometry.dRotationY = dRotationY
        oNewGeometry.dRotationZ = dRotationZ

        Clone = oNewGeometry

    End Function

    Friend Sub TearDown()
        ' Obejkt terminieren
    End Sub

    ' Properties
    Friend Property X() As Integer
        Get
            X = m_X
        End Get
        Set(ByVal Value As Integer)
            m_X = Value
        End Set
    End Property

    Friend Property Y() As Integer
        Get
            Y = m_Y
        End Get
        Set(ByVal Value As Integer)
            m_Y = Value
        End Set
    End Property

    Friend Property Z() As Integer
        Get
            Z = m_Z
        End Get
        Set(ByVal Value As Integer)
            m_Z = Value
        End Set
    End Property

    Friend Property RealX() As Double
        Get
            ' The getter rounds to 5 decimals: a stored 12.3456789 reads as 12.34568. The setter
            ' stores the value exactly as given.
            RealX = System.Math.Round(m_RealX, 5)
        End Get
        Set(ByVal Value As Double)
            m_RealX = Value
        End Set
    End Property

    Friend Property RealY() As Double
        Get
            RealY = System.Math.Round(m_RealY, 5)
        End Get
        Set(ByVal Value As Double)
            m_RealY = Value
        End Set
    End Property

    Friend Property RealZ() As Double
        Get
            RealZ = System.Math.Round(m_RealZ, 5)
        End Get
        Set(ByVal Value As Double)
            m_RealZ = Value
        End Set
    End Property

    Friend Property oObject() As _CDDataObject  ' DEBUG class Cd_xxx
        Get
            oObject = m_oObject
        End Get
        Set(ByVal Value As _CDDataObject)  ' DEBUG class Cd_xxx
            m_oObject = Value
        End Set
    End Property

    ' Methods
    Public Function GetTransformationMatrixValue(ByVal i As Short) As Double
        ' i must be 0 to 8 (row*3 + column); any other value throws IndexOutOfRangeException.
        GetTransformationMatrixValue = m_dTransformationMatrix(i)
    End Function

    Public Sub SetTransformationMatrixValue(ByVal i As Short, ByRef dValue As Double)
        m_dTransformationMatrix(i) = dValue
    End Sub

    Public Function GlobalX(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Double
        ' Returns the global X Coordinate of this geometry

        Dim oMat As CD_MaterialRelation
        Dim oCA As CD_ContainerArea
        Dim oLineLayout As CD_Line
        Dim oStatLayout As CD_Station
        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx

        ' A passed object chooses both the formula and the start of the chain. The offsets are
        ' then read from that object's own pGeometry, not from this instance's fields.
        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                oLineLayout = oActObject
                GlobalX = oLineLayout.pGeometry.RealX
            Case enumClassType.CT_STATION
                oStatLayout = oActObject
                GlobalX = oStatLayout.pGeometry.RealX + oStatLayout.oLine.pGeometry.GlobalX
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                GlobalX = oCA.pGeometry.RealX + oCA.oStation.pGeometry.GlobalX
            Case enumClassType.CT_MATERIALRELATION
                oMat = oActObject
                GlobalX = oMat.pGeometry.RealX + oMat.oContainerArea.pGeometry.GlobalX
            Case Else
                ' For any other class no value is assigned, so the result is 0.
                gDebugStop("Nicht unterstuetzter Datentyp in C_GeometryEx::GlobalX")
        End Select

    End Function

    ''' <summary>
    ''' Same walk as GlobalX on the Y axis. The parents' RealY values must already be filled, for
    ''' example by CreateRealCoordinates, or their default zeros go into the sum.
    ''' </summary>
    Public Function GlobalY(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Double
        ' Returns the global Y Coordinate of this geometry

        Dim oMat As CD_MaterialRelation
        Dim oCA As CD_ContainerArea
        Dim oLineLayout As CD_Line
        Dim oStatLayout As CD_Station
        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                oLineLayout = oActObject
                GlobalY = oLineLayout.pGeometry.RealY
            Case enumClassType.CT_STATION
                oStatLayout = oActObject
                GlobalY = oStatLayout.pGeometry.RealY + oStatLayout.oLine.pGeometry.GlobalY
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                GlobalY = oCA.pGeometry.RealY + oCA.oStation.pGeometry.GlobalY
            Case enumClassType.CT_MATERIALRELATION
                oMat = oActObject
                GlobalY = oMat.pGeometry.RealY + oMat.oContainerArea.pGeometry.GlobalY
            Case Else
                gDebugStop("Nicht unterstuetzter Datentyp in C_GeometryEx::GlobalY")
        End Select

    End Function

    ''' <summary>
    ''' Converts this geometry's RealX to the integer set. Only a material relation is shifted, by
    ''' half its total length; other classes pass through. Example: RealX 350 with total length 300
    ''' gives 200. The Double result is rounded into the Integer return value, with halves going to
    ''' even.
    ''' </summary>
    Public Function TransformRealXToInternal(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Integer
        ' Return the X coordinate for the given object;

        On Error GoTo ErrHandler

        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx
        Dim oMatRelation As CD_MaterialRelation

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        If oActObject.eClass = enumClassType.CT_MATERIALRELATION Then
            oMatRelation = oActObject

            TransformRealXToInternal = m_RealX - oMatRelation.GetTotalLength / 2
        Else
            TransformRealXToInternal = m_RealX
        End If

' Execution falls into this label on success too. The Err.Number test keeps the normal path from
' reporting and zeroing the result.
ErrHandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformRealXToInternal", Err.Number, Err.Description)
            TransformRealXToInternal = 0
        End If

    End Function

    ''' <summary>
    ''' Converts RealY to the integer set by mirroring Y around a class-specific axis. For lines,
    ''' stations and container areas the formula equals its counterpart in TransformInternalYToReal,
    ''' so applying it twice returns the start value.
    ''' </summary>
    Public Function TransformRealYToInternal(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Integer
        ' Return the Y coordinate for the given object;

        oCCallStack.Add("C_GeometryEx::TransformRealYToInternal")

        On Error GoTo Errorhandler

        Dim oCA As CD_ContainerArea
        Dim oMat As CD_MaterialRelation
        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                ' Lines and stations only flip the Y sign: RealY 40 becomes -40.
                TransformRealYToInternal = m_RealY * -1
            Case enumClassType.CT_STATION
                TransformRealYToInternal = m_RealY * -1
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                ' Mirrors Y inside the station's width. Example: station width 1000, area width
                ' 400 and RealY 50 give (1000-400)/2 - 50 = 250; the same formula applied to 250
                ' gives back 50.
                TransformRealYToInternal = (oCA.oStation.pGeometry.Width - Width) / 2 - m_RealY
            Case enumClassType.CT_MATERIALRELATION
                oMat = oActObject
                ' Mirrors inside the container area, offset by half the material relation's total
                ' width. Example: area width 800, RealY 100 and total width 200 give 400 - 100 -
                ' 100 = 200.
                TransformRealYToInternal = oMat.oContainerArea.pGeometry.Width / 2 - m_RealY - oMat.GetTotalWidth / 2
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::TransformRealYToInternal")
                TransformRealYToInternal = 0
        End Select

Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformRealYToInternal", Err.Number, Err.Description)
            TransformRealYToInternal = 0
        End If

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Z has no class-dependent offset, so the value passes through, rounded to Integer.
    ''' </summary>
    Public Function TransformRealZToInternal() As Integer
        ' Return the Z coordinate for the given object;
        ' only here to be an equal counterpart to the other 2, who need the oObject param
        TransformRealZToInternal = m_RealZ
    End Function

    ''' <summary>
    ''' Reverses TransformRealXToInternal, starting from the integer X. A material relation adds
    ''' half its total length back: X 200 with total length 300 gives 350. Other classes return X
    ''' unchanged.
    ''' </summary>
    Public Function TransformInternalXToReal(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Double
        ' Return the X coordinate for the given object;

        On Error GoTo ErrHandler

        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx
        Dim oMatRelation As CD_MaterialRelation

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        If oActObject.eClass = enumClassType.CT_MATERIALRELATION Then
            oMatRelation = oActObject

            TransformInternalXToReal = m_X + oMatRelation.GetTotalLength / 2
        Else
            TransformInternalXToReal = m_X
        End If

ErrHandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformRealXToInternal", Err.Number, Err.Description)
            TransformInternalXToReal = 0
        End If

    End Function

    ''' <summary>
    ''' Starts from the integer Y and applies the class-specific mirror. For a material relation the
    ''' offset is half of one container's width, taken from the relation itself.
    ''' </summary>
    Public Function TransformInternalYToReal(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Double
        ' Return the Y coordinate for the given object;

        On Error GoTo Errorhandler

        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx
        Dim oCA As CD_ContainerArea
        Dim oMat As CD_MaterialRelation

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                TransformInternalYToReal = m_Y * -1
                Exit Function
            Case enumClassType.CT_STATION
                TransformInternalYToReal = m_Y * -1
                Exit Function
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                TransformInternalYToReal = (oCA.oStation.pGeometry.Width - Width) / 2 - m_Y
            Case enumClassType.CT_MATERIALRELATION
                oMat = oActObject
                TransformInternalYToReal = oMat.oContainerArea.pGeometry.Width / 2 - m_Y - oMat.GetOneContainerWidth / 2
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::TransformInternalYToReal")
        End Select

        ' Leaves before the handler label, so that label is only reached through a trapped error.
        Exit Function

Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformInternalYToReal", Err.Number, Err.Description)
            TransformInternalYToReal = 0
        End If

    End Function

    ''' <summary>
    ''' The optional object is not used; Z passes through unchanged.
    ''' </summary>
    Public Function TransformInternalZToReal(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Double
        ' Return the Z coordinate for the given object;
        ' only here to be an equal counterpart to the other 2, who need the oObject param
        TransformInternalZToReal = m_Z
    End Function

    ''' <summary>
    ''' Builds real coordinates from this geometry's integer X/Y/Z, using the same formulas as
    ''' TransformInternalXToReal and TransformInternalYToReal. They are written into a clone owned
    ''' by the chosen object, which also carries the size, matrix and angles. With
    ''' bDoNotReturnGeometry the results go into this geometry's own Real fields instead, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function TransformInternalToReal(Optional ByRef oUseThisObject As _CDDataObject = Nothing, Optional ByRef bDoNotReturnGeometry As Boolean = False) As C_GeometryEx
        ' Wandelt die Internen Koordinaten in die realen Koordinaten  und je nach Einstellung in das

        oCCallStack.Add("C_GeometryEx::TransformInternalToReal")

        On Error GoTo Errorhandler

        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx
        Dim oCA As CD_ContainerArea
        Dim oMaterialRel As CD_MaterialRelation
        Dim oLineLayout As CD_Line
        Dim oStatLayout As CD_Station

        Dim oGeometry As C_GeometryEx

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        ' Cloning first means the fields not converted below (integer set, size, rotation) equal
        ' this geometry's own in the returned object.
        oGeometry = Clone(oActObject)

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                oLineLayout = oActObject
                oGeometry.RealX = m_X
                oGeometry.RealY = m_Y * -1
                oGeometry.RealZ = m_Z
            Case enumClassType.CT_STATION
                oStatLayout = oActObject
                oGeometry.RealX = m_X
                oGeometry.RealY = m_Y * -1
                oGeometry.RealZ = m_Z
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                oGeometry.RealX = m_X
                oGeometry.RealY = (oCA.oStation.pGeometry.Width - Width) / 2 - m_Y
                oGeometry.RealZ = m_Z
            Case enumClassType.CT_MATERIALRELATION
                oMaterialRel = oActObject
                oGeometry.RealX = m_X + oMaterialRel.GetTotalLength / 2
                oGeometry.RealY = oMaterialRel.oContainerArea.pGeometry.Width / 2 - m_Y - oMaterialRel.GetOneContainerWidth / 2
                oGeometry.RealZ = m_Z
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::TransformInternalToReal")
                ' The Nothing set here is replaced by the assignment after the Select. An
                ' unsupported class therefore still returns the clone, holding its copied,
                ' unconverted Real values.
                TransformInternalToReal = Nothing
        End Select

        If bDoNotReturnGeometry = True Then

            ' Values are copied through the clone's public getters, so the values stored here are
            ' rounded to 5 decimals, unlike those kept inside a returned clone.
            m_RealX = oGeometry.RealX
            m_RealY = oGeometry.RealY
            m_RealZ = oGeometry.RealZ

            oGeometry.TearDown()
            oGeometry = Nothing
        End If

        TransformInternalToReal = oGeometry

        ' Skips the handler so that oCCallStack is popped once, at NormalExit, on both paths.
        GoTo NormalExit

Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformInternalToReal", Err.Number, Err.Description)
            TransformInternalToReal = Nothing
        End If

NormalExit:
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' The opposite direction of TransformInternalToReal: integer X/Y/Z are derived from this
    ''' geometry's Real fields, either into a clone or, with bDoNotReturnGeometry, into this
    ''' geometry itself. Each Double result is rounded on assignment to the Integer properties, with
    ''' halves going to even: 12.5 becomes 12 and 13.5 becomes 14.
    ''' </summary>
    Public Function TransformRealToInternal(Optional ByRef oUseThisObject As _CDDataObject = Nothing, Optional ByRef bDoNotReturnGeometry As Boolean = False) As C_GeometryEx
        ' Wandelt die Realen Koordinaten in die Internen Koordinaten um und je nach Einstellung in das

        oCCallStack.Add("C_GeometryEx::TransformRealToInternal")

        On Error GoTo Errorhandler

        Dim oActObject As _CDDataObject  ' DEBUG class Cd_xxx
        Dim oCA As CD_ContainerArea
        Dim oMaterialrel As CD_MaterialRelation
        Dim oLineLayout As CD_Line
        Dim oStatLayout As CD_Station

        Dim oGeometry As C_GeometryEx

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        oGeometry = Clone(oActObject)

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE
                oLineLayout = oActObject
                oGeometry.X = m_RealX
                oGeometry.Y = m_RealY * -1
                oGeometry.Z = m_RealZ
            Case enumClassType.CT_STATION
                oStatLayout = oActObject
                oGeometry.X = m_RealX
                oGeometry.Y = m_RealY * -1
                oGeometry.Z = m_RealZ
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                oGeometry.X = m_RealX
                ' Same mirror as the container area case of TransformRealYToInternal, with the
                ' result rounded to Integer.
                oGeometry.Y = (oCA.oStation.pGeometry.Width - Width) / 2 - m_RealY
                oGeometry.Z = m_RealZ
            Case enumClassType.CT_MATERIALRELATION
                oMaterialrel = oActObject
                oGeometry.X = m_RealX - oMaterialrel.GetTotalLength / 2
                oGeometry.Y = oMaterialrel.oContainerArea.pGeometry.Width / 2 - m_RealY - oMaterialrel.GetOneContainerWidth / 2
                oGeometry.Z = m_RealZ
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::TransformRealToInternal")
        End Select

        If bDoNotReturnGeometry = True Then

            m_X = oGeometry.X
            m_Y = oGeometry.Y
            m_Z = oGeometry.Z

            oGeometry.TearDown()
            oGeometry = Nothing
        End If

        TransformRealToInternal = oGeometry

        GoTo NormalExit

Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformRealToInternal", Err.Number, Err.Description)
            TransformRealToInternal = Nothing
        End If

NormalExit:
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Writes integer coordinates into another object's geometry instead of a clone or this
    ''' instance, choosing the formula by eType. The Real values always come from this geometry.
    ''' Returns True once the Select has run and False for a trapped error.
    ''' </summary>
    Public Function TransformRealToInternalForObject(ByRef oObject As Object, ByRef eType As enumClassType) As Boolean
        ' Wandelt die internen Koordinaten in reale Koordinaten um und holt diese aus dem CATIA File

        Dim oCA As CD_ContainerArea
        Dim oMaterialRelation As CD_MaterialRelation
        Dim oLineLayout As CD_Line
        Dim oStatLayout As CD_Station
        Dim oGraph As CD_GraphicInfo

        oCCallStack.Add("C_GeometryEx::TransformRealToInternalForObject")

        On Error GoTo Errorhandler

        Select Case eType
            Case enumClassType.CT_LINE
                oLineLayout = oObject
                oLineLayout.pGeometry.X = m_RealX
                oLineLayout.pGeometry.Y = m_RealY * -1
                oLineLayout.pGeometry.Z = m_RealZ
            Case enumClassType.CT_STATION
                oStatLayout = oObject
                oStatLayout.pGeometry.X = m_RealX                                               ' Plats etc. "angeflanscht", somit abs0 in CATIA == abs 0 in Balancing!
                oStatLayout.pGeometry.Y = m_RealY * -1                                          ' y Koordinate passt dann
                oStatLayout.pGeometry.Z = m_RealZ
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oObject
                oCA.pGeometry.X = m_RealX
                oCA.pGeometry.Y = (oCA.oStation.pGeometry.Width - Width) / 2 - m_RealY
                oCA.pGeometry.Z = m_RealZ
            Case enumClassType.CT_MATERIALRELATION
                oMaterialRelation = oObject

                ' A material relation without a container area has no width to mirror against, so
                ' it is placed at 0,0,0.
                If oMaterialRelation.oContainerArea IsNot Nothing Then

                    oMaterialRelation.pGeometry.X = m_RealX - oMaterialRelation.GetTotalLength / 2
                    oMaterialRelation.pGeometry.Y = oMaterialRelation.oContainerArea.pGeometry.Width / 2 - m_RealY - oMaterialRelation.GetTotalWidth / 2
                    oMaterialRelation.pGeometry.Z = m_RealZ
                Else
                    oMaterialRelation.pGeometry.X = 0
                    oMaterialRelation.pGeometry.Y = 0
                    oMaterialRelation.pGeometry.Z = 0
                End If

            ' A graphic info positions one container. In a shelf, X is measured from the shelf's
            ' outer centre: RealX 100, outer length 1200 and container length 400 give 100 + 600 -
            ' 200 = 500, and Y is mirrored inside the shelf's outer width. Otherwise X is shifted
            ' by half a container length and Y is mirrored inside the container area.
            Case enumClassType.CT_GRAPHICINFO
                oGraph = oObject
                If oGraph.oMatRelation.bIsInShelf = True Then
                    oGraph.pGeometry.X = m_RealX + (oGraph.oMatRelation.oShelf.pOuterGeometry.Length / 2) - (oGraph.oMatRelation.GetOneContainerLength() / 2)
                    oGraph.pGeometry.Y = oGraph.oMatRelation.oShelf.pOuterGeometry.Width / 2 - m_RealY - oGraph.oMatRelation.GetOneContainerWidth / 2
                    oGraph.pGeometry.Z = m_RealZ

                Else
                    oGraph.pGeometry.X = m_RealX - oGraph.oMatRelation.GetOneContainerLength() / 2
                    oGraph.pGeometry.Y = oGraph.oMatRelation.oContainerArea.pGeometry.Width / 2 - m_RealY - oGraph.oMatRelation.GetOneContainerWidth / 2
                    oGraph.pGeometry.Z = m_RealZ
                End If
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::TransformRealToInternalForObject")
        End Select

        TransformRealToInternalForObject = True

        GoTo NormalExit

Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::TransformRealToInternalForObject", Err.Number, Err.Description)
            TransformRealToInternalForObject = False
        End If

NormalExit:
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Derives this geometry's Real fields, by owner class, from the integer values loaded from
    ''' file. For a material relation it also fills the Real fields of each attached graphic info.
    ''' Container areas and material relations read their parent's integer Width, so that parent's
    ''' size must be present, not its Real fields. Returns True unless the class is unsupported or
    ''' an error is trapped.
    ''' </summary>
    Public Function CreateRealCoordinates(Optional ByRef oUseThisObject As _CDDataObject = Nothing) As Boolean
        ' creates real (internal Balancing) coordinates from the ones that were loaded from file

        oCCallStack.Add("C_GeometryEx::CreateRealCoordinates")

        On Error GoTo Errorhandler

        Dim oCA As CD_ContainerArea
        Dim oMat As CD_MaterialRelation
        Dim oLine As CD_Line
        Dim oStat As CD_Station
        Dim oActObject As _CDDataObject
        Dim OneContainerLength As Double
        Dim OneContainerWidth As Double
        Dim AbsXPos As Double

        Dim LocalGI As CD_GraphicInfo
        Dim WidthCA As Double

        CreateRealCoordinates = True

        If Not oUseThisObject Is Nothing Then
            oActObject = oUseThisObject
        Else
            oActObject = m_oObject
        End If

        Select Case oActObject.eClass
            Case enumClassType.CT_LINE ' funktioniert nicht richtig, wenn Linie nicht Rechteckig aufgebaut ist
                oLine = oActObject
                m_RealX = m_X
                m_RealY = m_Y * -1
                m_RealZ = m_Z
            Case enumClassType.CT_STATION
                oStat = oActObject
                m_RealX = m_X - 60 ' Wegen des im Vehicle Builder aufgerechneten Standfußes
                ' Example: X 560 and Y 260 give RealX 500, and RealY 200 when IsNewBalancing is
                ' set or -200 when it is not; only the older mode flips the Y sign.
                If oCDAta.IsNewBalancing = True Then
                    m_RealY = m_Y - 60
                Else
                    m_RealY = (m_Y - 60) * -1
                End If
                m_RealZ = m_Z
            Case enumClassType.CT_CONTAINER_AREA
                oCA = oActObject
                m_RealX = m_X
                ' Always use Y width from <line> layout
                m_RealY = (oCA.oStation.pGeometry.Width - Width) / 2 - m_Y
                m_RealZ = m_Z
            Case enumClassType.CT_MATERIALRELATION
                oMat = oActObject

                ' WidthCA starts from this geometry's own Width. The container area's width
                ' replaces it, or, when there is no area, the width of the outside corner's
                ' container area does.
                WidthCA = Width

                If Not oMat.oContainerArea Is Nothing Then
                    If Not oMat.oContainerArea.pGeometry Is Nothing Then
                        WidthCA = oMat.oContainerArea.pGeometry.Width
                    Else
                        gDebugStop("CreateRealCoordinates : oMatRelation.oContainerArea no geometry!")
                    End If
                Else
                    If Not oMat.oOutsideCorner Is Nothing Then
                        If Not oMat.oOutsideCorner.oContainerArea.pGeometry Is Nothing Then
                            WidthCA = oMat.oOutsideCorner.oContainerArea.pGeometry.Width
                        Else
                            gDebugStop("CreateRealCoordinates : oMatRelation.oOutsideCorner no geometry!")
                        End If
                    Else
                        gDebugStop("CreateRealCoordinates : oMatRelation no oContainerArea!")
                    End If
                End If

                ' A shelf is centred on its outer length in X. With an outside corner it is placed
                ' just beyond the area's left or right edge and m_Y is ignored; otherwise Y is
                ' mirrored inside WidthCA. If the corner's side is neither left nor right, RealY
                ' keeps its previous value.
                If oMat.bIsShelf = True Then
                    m_RealX = m_X + (oMat.oShelf.pOuterGeometry.Length / 2)
                    If oMat.oOutsideCorner IsNot Nothing Then

                        ' Example: WidthCA 800 and shelf width 300 give RealY 700 on the left side
                        ' and -700 on the right.
                        If oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_LEFT Then
                            m_RealY = (WidthCA / 2) - (0) + oMat.oShelf.pOuterGeometry.Width
                        ElseIf oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_RIGHT Then
                            m_RealY = (-1 * WidthCA / 2) - oMat.oShelf.pOuterGeometry.Width
                        End If

                    Else
                        ' Example: WidthCA 800, m_Y 100 and shelf width 300 give 400 - 100 - 150 =
                        ' 150.
                        m_RealY = (WidthCA / 2) - m_Y - (oMat.oShelf.pOuterGeometry.Width / 2)
                    End If
                Else
                    If oMat.bIsInShelf = True Then
                        ' For material inside a shelf, X moves from the shelf's outer centre to
                        ' the material's own centre: m_X 100, outer length 1200 and total length
                        ' 400 give 100 - 600 + 200 = -300. Y is mirrored inside the shelf's outer
                        ' width.
                        m_RealX = (m_X - oMat.oShelf.pOuterGeometry.Length / 2) + (oMat.GetTotalLength / 2)
                        m_RealY = (oMat.oShelf.pOuterGeometry.Width / 2) - m_Y - oMat.GetTotalWidth / 2
                    Else
                        ' For free-standing material, X is shifted by half the total length, and Y
                        ' follows the same corner or mirror rule as the shelf case, using the
                        ' total width.
                        m_RealX = m_X + oMat.GetTotalLength / 2

                        If oMat.oOutsideCorner IsNot Nothing Then

                            If oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_LEFT Then
                                m_RealY = (WidthCA / 2) - (0) + oMat.GetTotalWidth
                            ElseIf oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_RIGHT Then
                                m_RealY = (-1 * WidthCA / 2) - oMat.GetTotalWidth
                            End If

                        Else
                            m_RealY = (WidthCA / 2) - m_Y - oMat.GetTotalWidth / 2
                        End If
                    End If
                End If

                m_RealZ = m_Z

                ' Graphic infos are processed only for a material relation that has a collection
                ' and is not itself a shelf. Each one gets its Real fields from its own integer
                ' values.
                If Not oMat.collGraphicRelationOIDs Is Nothing AndAlso oMat.bIsShelf = False Then

                    ' Chooses the size per container: real containers outside the fixed-area tab
                    ' use one container's size; locked areas, when the new locked-area feature is
                    ' on, use the total size; everything else uses the fixed length and width.
                    If oMat.HasContainer And oMat.eSelectedTab <> enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                        OneContainerLength = oMat.GetOneContainerLength()
                        OneContainerWidth = oMat.GetOneContainerWidth
                    ElseIf oFeature.IsNewLockedArea = True AndAlso oMat.bIsLockedArea Then
                        OneContainerLength = oMat.GetTotalLength
                        OneContainerWidth = oMat.GetTotalWidth
                    Else
                        OneContainerLength = oMat.dFixLength
                        OneContainerWidth = oMat.dFixWidth

                    End If

                    ' For Each converts each element to CD_GraphicInfo; an element of another type
                    ' raises a cast error, which the handler traps.
                    For Each LocalGI In oMat.collGraphicRelationOIDs
                        If oMat.bIsInShelf = False Then
                            LocalGI.pGeometry.RealX = LocalGI.pGeometry.X + (OneContainerLength / 2)

                            If oMat.oOutsideCorner IsNot Nothing Then

                                If oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_LEFT Then
                                    LocalGI.pGeometry.RealY = (WidthCA / 2) - (0) + OneContainerWidth
                                ElseIf oMat.oOutsideCorner.oContainerArea.eSide = enumSide.S_RIGHT Then
                                    LocalGI.pGeometry.RealY = (-1 * WidthCA / 2) - OneContainerWidth
                                End If

                            Else
                                LocalGI.pGeometry.RealY = (WidthCA / 2) - (LocalGI.pGeometry.Y) - (OneContainerWidth / 2)
                            End If

                        Else
                            ' In a shelf, the container's X starts at the shelf's outer left end.
                            ' The next step adds half the difference between outer and inner
                            ' length: outer 1200 and inner 1000 add 100.
                            LocalGI.pGeometry.RealX = (LocalGI.pGeometry.X - oMat.oShelf.pOuterGeometry.Length / 2) + (OneContainerLength / 2)
                            If oMat.oShelf IsNot Nothing Then

                                AbsXPos = (LocalGI.oMatRelation.oShelf.pOuterGeometry.Length - LocalGI.oMatRelation.oShelf.pInnerGeometry.Length) / 2
                                LocalGI.pGeometry.RealX += AbsXPos
                            Else
                                gDebugStop("JDO DEBUG Kein Regal zugewiesen bei Behaelter im Regal?!???")
                            End If

                            LocalGI.pGeometry.RealY = (oMat.oShelf.pOuterGeometry.Width / 2) - (LocalGI.pGeometry.Y) - (OneContainerWidth / 2)
                        End If

                        ' Z passes through unchanged for each graphic info.
                        LocalGI.pGeometry.RealZ = LocalGI.pGeometry.Z
                    Next

                End If
            Case Else
                gDebugStop("Nicht unterstuetzter Klassentyp in C_Geometry::CreateRealCoordinates")
                CreateRealCoordinates = False
        End Select

' Execution also reaches this label on the normal path. Only a set Err.Number reports the error
' and turns the result to False.
Errorhandler:
        If Err.Number > 0 Then
            gReportError("C_Geometry::CreateRealCoordinates", Err.Number, Err.Description)
            CreateRealCoordinates = False
        End If

        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Sets the identity matrix, which CalcRotationAngles turns into three zero angles.
    ''' </summary>
    Public Sub InitTransformationMatrix()
        ' Identitaetsmatrix wieder herstellen
        If m_dTransformationMatrix Is Nothing Then ReDim m_dTransformationMatrix(9)
        m_dTransformationMatrix(0) = 1
        m_dTransformationMatrix(1) = 0
        m_dTransformationMatrix(2) = 0

        m_dTransformationMatrix(3) = 0
        m_dTransformationMatrix(4) = 1
        m_dTransformationMatrix(5) = 0

        m_dTransformationMatrix(6) = 0
        m_dTransformationMatrix(7) = 0
        m_dTransformationMatrix(8) = 1
    End Sub

    ''' <summary>
    ''' Recovers the angles from entries 2, 5 and 1 of the matrix that
    ''' CreateTransformationMatrixFromAngles builds. Entry 2 holds Sin(dRotationY), entry 5 holds
    ''' -Sin(dRotationX)*Cos(dRotationY) and entry 1 holds -Cos(dRotationY)*Sin(dRotationZ), so
    ''' dRotationY must be found first and divides the other two. When Cos(dRotationY) is near zero,
    ''' these quotients no longer determine dRotationX and dRotationZ. Results are rounded to 15
    ''' decimals.
    ''' </summary>
    Public Sub CalcRotationAngles()
        ' Berechnet aus der Transformationsmatrix die entsprechenden Drehwinkel
        dRotationY = System.Math.Round(ArcSin(m_dTransformationMatrix(2)), 15)
        dRotationX = System.Math.Round(ArcSin(-m_dTransformationMatrix(5) / Cos(dRotationY)), 15)
        dRotationZ = System.Math.Round(ArcSin(-m_dTransformationMatrix(1) / Cos(dRotationY)), 15)
    End Sub

    ''' <summary>
    ''' Builds the product Rx·Ry·Rz of the rotations about X, Y and Z, stored row by row. Example:
    ''' dRotationX = dRotationY = 0 and dRotationZ = π/2 give entries 0 and 4 of about 0, entry 1 of
    ''' -1 and entry 3 of 1.
    ''' </summary>
    Public Sub CreateTransformationMatrixFromAngles()
        ' Erstellt aus den drei Drehwinkeln eine neue Transformationsmatrix
        m_dTransformationMatrix(0) = Cos(dRotationY) * Cos(dRotationZ)
        m_dTransformationMatrix(1) = -Cos(dRotationY) * Sin(dRotationZ)
        m_dTransformationMatrix(2) = Sin(dRotationY)

        m_dTransformationMatrix(3) = Cos(dRotationX) * Sin(dRotationZ) + Sin(dRotationX) * Sin(dRotationY) * Cos(dRotationZ)
        m_dTransformationMatrix(4) = Cos(dRotationX) * Cos(dRotationZ) - Sin(dRotationX) * Sin(dRotationY) * Sin(dRotationZ)
        m_dTransformationMatrix(5) = -Sin(dRotationX) * Cos(dRotationY)

        m_dTransformationMatrix(6) = Sin(dRotationX) * Sin(dRotationZ) - Cos(dRotationX) * Sin(dRotationY) * Cos(dRotationZ)
        m_dTransformationMatrix(7) = Sin(dRotationX) * Cos(dRotationZ) + Cos(dRotationX) * Sin(dRotationY) * Sin(dRotationZ)
        m_dTransformationMatrix(8) = Cos(dRotationX) * Cos(dRotationY)
    End Sub

    ''' <summary>
    ''' Returns a System.Drawing rectangle. A station uses its own RealX and RealY. A container area
    ''' adds the station's position and centres itself in the station's width. A material relation
    ''' starts from its area's position. Coordinates go through CInt, with halves going to even.
    ''' Without an owner, or for another class, the result is an empty Rectangle.
    ''' </summary>
    Public Function GetAbsolutePosition() As System.Drawing.Rectangle
        'erstellt ein .net Rechteck in dem die absolute Position gespeichert ist root bis jetzt nur für Container

        Dim sngTempXPos As Double
        Dim sngTempYPos As Double

        Dim sngConvertedYPos As Double
        Dim sngConvertedXPos As Double

        If Not IsNothing(m_oObject) Then

            Select Case m_oObject.eClass
                Case enumClassType.CT_STATION
                    Dim oPath As New Point(CInt(RealX), CInt(RealY))
                    Dim oSize As New Size(Length, Width)
                    GetAbsolutePosition = New Rectangle(oPath, oSize)

                Case enumClassType.CT_CONTAINER_AREA
                    Dim oContainerArea As CD_ContainerArea
                    oContainerArea = m_oObject

                    sngTempXPos = (RealX) + (oContainerArea.oStation.pGeometry.RealX)
                    ' Example: station RealY 10, area RealY 20, station width 1000 and area width
                    ' 400 give 10 + 20 + 500 - 200 = 330.
                    sngTempYPos = (oContainerArea.oStation.pGeometry.RealY) + (RealY) + (oContainerArea.oStation.pGeometry.Width / 2) - (Width / 2)
                    Dim oPath As New Point(CInt(sngTempXPos), CInt(sngTempYPos))
                    Dim oSize As New Size(Length, Width)

                    GetAbsolutePosition = New Rectangle(oPath, oSize)

                Case enumClassType.CT_MATERIALRELATION
                    Dim oMaterialrelation As CD_MaterialRelation
                    oMaterialrelation = m_oObject

                    sngTempXPos = (oMaterialrelation.oContainerArea.pGeometry.RealX) + (oMaterialrelation.oContainerArea.oStation.pGeometry.RealX)
                    sngTempYPos = (oMaterialrelation.oContainerArea.oStation.pGeometry.RealY) + (oMaterialrelation.oContainerArea.pGeometry.RealY) + (oMaterialrelation.oContainerArea.oStation.pGeometry.Width / 2) - (oMaterialrelation.oContainerArea.pGeometry.Width / 2)

                    sngConvertedXPos = sngTempXPos + TransformInternalXToReal - (Length / 2)
                    ' The X offset used is this geometry's integer X, added to the area and
                    ' station position.
                    sngConvertedXPos = sngTempXPos + X
                    ' TransformInternalYToReal is called without an object, so it uses this
                    ' geometry's owner and integer Y.
                    sngConvertedYPos = sngTempYPos + TransformInternalYToReal + (oMaterialrelation.oContainerArea.pGeometry.Width / 2) - (Width / 2)

                    Dim oPath As New Point(CInt(sngConvertedXPos), CInt(sngConvertedYPos))
                    Dim oSize As New Size(Length, Width)

                    GetAbsolutePosition = New Rectangle(oPath, oSize)

            End Select

        Else

        End If

    End Function

    Private Sub Class_Initialize()
        InitTransformationMatrix()
    End Sub

    ''' <summary>
    ''' The constructor runs Class_Initialize, so every new instance, clones included, starts with
    ''' the identity matrix; Clone then overwrites it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        m_oObject = Nothing
    End Sub

End Class
