' Groups body points into a named, coloured area for one plan type and derives its name, summed
' number, centre and side from those points. GetCenterOfGravity averages point positions and, when
' the line's body direction is non-zero, rotates the average about (50,50). GetSide then
' classifies the rotated Y against 50. IsOverlapping and IsMatching compare areas by body point
' keys, pushing and popping the shared call stack around every exit. Clone copies the area with
' cloned body points, and TearDown releases the point collection, after which the body-point
' members cannot be used.
Option Explicit On
Friend Class CD_WorkArea
    Private m_sName As String
    ''' <summary>
    ''' Defaults to the Win32 value of a transparent colour until a colour is assigned.
    ''' </summary>
    Private m_lColor As Integer = ColorTranslator.ToWin32(Color.Transparent)
    Private m_collBodyPoints As CD_BodyPointColl
    Private m_iCarbodyPosition As Integer
    Private m_Plantype As enumConfiguration
    '<v5.8/>
    Public Property ePlantype() As enumConfiguration
        Get
            ePlantype = m_Plantype
        End Get
        Set(ByVal value As enumConfiguration)
            m_Plantype = value
        End Set
    End Property
    ''' <summary>
    ''' The start shift when placing the first bodypoint on the carbodyline
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property iCarbodyPosition() As Integer
        Get
            iCarbodyPosition = m_iCarbodyPosition
        End Get
        Set(ByVal Value As Integer)
            m_iCarbodyPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' Add a bodypoint to this workarea
    ''' </summary>
    ''' <param name="oBP"></param>
    ''' <remarks></remarks>
    Friend Sub AddBodyPoint(ByRef oBP As CD_BodyPoint)
        m_collBodyPoints.AddReference(oBP)
    End Sub
    'Clone
    Public Function Clone() As CD_WorkArea
        ' The constructor creates the clone's own point collection, so the copies are added to a
        ' separate container.
        Dim myClone As New CD_WorkArea
        myClone.SetName(m_sName)
        myClone.lColor = lColor
        myClone.ePlantype = ePlantype
        For Each oBP As CD_BodyPoint In collBodyPoints
            'V5.0.6.5
            myClone.AddBodyPoint(oBP.Clone)
        Next
        Clone = myClone
    End Function

    Friend ReadOnly Property collBodyPoints() As CD_BodyPointColl
        Get
            collBodyPoints = m_collBodyPoints
        End Get
    End Property

    Friend Property lColor() As Integer
        Get
            lColor = m_lColor
        End Get
        Set(ByVal Value As Integer)
            m_lColor = Value
        End Set
    End Property

    Public Function getFirstBodyPoint() As CD_BodyPoint
        If collBodyPoints.Count > 0 Then
            ' The collection is 1-based, so index 1 is the first added point.
            getFirstBodyPoint = collBodyPoints.Item(1)
        Else
            getFirstBodyPoint = Nothing
        End If
    End Function
    Friend Function GetCenterOfGravity() As C_GeometryL
        Dim p As C_GeometryL
        Dim iRunner As Short
        Dim iX As Integer
        Dim iY As Integer
        Dim rAngle As Double
        p = New C_GeometryL
        ' (-1,-1) marks an empty area. GetSide relies on this Y value of -1 to return S_NOTHING.
        If collBodyPoints.Count = 0 Then

            p.X = -1
            p.Y = -1
        Else
            For iRunner = 1 To collBodyPoints.Count

                p.X = p.X + collBodyPoints.Item(iRunner).Position.X
                p.Y = p.Y + collBodyPoints.Item(iRunner).Position.Y
            Next iRunner

            p.X = p.X / collBodyPoints.Count
            p.Y = p.Y / collBodyPoints.Count
            'adjust the center of gravity in order to make LEFT and RIGHT sides have 1...n and n...1 numbering
            rAngle = oCDAta.oLine.eBodyDirection * 3.1415926535 / 2
            If rAngle > 0 Then

                'rotate along the origin of workplace
                iX = p.X - 50
                iY = p.Y - 50

                ' Worked example at 90°: a centre (60,50) gives offsets (10,0) and becomes about
                ' (50,60). A point right of centre thus moves to the lower-Y half.
                p.X = iX * System.Math.Cos(rAngle) - iY * System.Math.Sin(rAngle) + 50
                p.Y = iX * System.Math.Sin(rAngle) + iY * System.Math.Cos(rAngle) + 50
            End If
        End If

        Return p

    End Function

    Friend Function GetSide(ByRef pSide As typePoint) As enumSide
        'get center of gravity of the workarea
        Dim oBP As CD_BodyPoint

        ' An area with no points has no side. Returning early also avoids dividing by zero below.
        If m_collBodyPoints.Count = 0 Then
            GetSide = enumSide.S_NOTHING
            Exit Function
        End If

        ' pSide receives the plain, unrotated average position for the caller, while the decision
        ' below uses the rotated centre.
        pSide.X = 0
        pSide.Y = 0

        For Each oBP In m_collBodyPoints
            pSide.X = pSide.X + oBP.Position.X
            pSide.Y = pSide.Y + oBP.Position.Y
        Next
        pSide.X = pSide.X / m_collBodyPoints.Count
        pSide.Y = pSide.Y / m_collBodyPoints.Count

        ' Rounding to five decimals absorbs floating error from the rotation before comparing with
        ' -1 and 50.
        If System.Math.Round(GetCenterOfGravity.Y, 5) = -1 Then
            GetSide = enumSide.S_NOTHING
            Exit Function
        End If

        ' Y below 50 is LEFT, above is RIGHT, and exactly 50 after rounding is S_NOTHING.
        If System.Math.Round(GetCenterOfGravity.Y, 5) < 50 Then
            GetSide = enumSide.S_LEFT
        ElseIf System.Math.Round(GetCenterOfGravity.Y, 5) > 50 Then 
            GetSide = enumSide.S_RIGHT
        Else
            GetSide = enumSide.S_NOTHING
        End If
    End Function

    Friend Function SetName(ByVal sName As String) As String
        m_sName = sName
    End Function

    Private Sub Class_Terminate()
        m_collBodyPoints = Nothing
    End Sub


    Friend Function GetNumber() As Integer
        Dim iRunner As Short

        If collBodyPoints.Count > 0 Then
            For iRunner = 1 To collBodyPoints.Count
                ' Sums lNumber over all points, so points numbered 2 and 3 give 5. An empty area
                ' gives 0.
                GetNumber = GetNumber + collBodyPoints.Item(iRunner).lNumber
            Next iRunner
        Else
            GetNumber = 0
        End If
    End Function

    Friend Function GetName(Optional ByRef bLong As Boolean = False) As String
        Dim iRunner As Short

        ' An explicit name always wins. Otherwise short or long point names are joined with "-",
        ' for example "A-B-C".
        If Len(m_sName) > 0 Then
            GetName = m_sName
        ElseIf collBodyPoints.Count > 0 Then
            If bLong = False Then
                GetName = collBodyPoints.Item(1).sShortName

                For iRunner = 2 To collBodyPoints.Count
                    GetName = GetName & "-" & collBodyPoints.Item(iRunner).sShortName
                Next iRunner

            ElseIf bLong = True Then
                GetName = collBodyPoints.Item(1).sName

                For iRunner = 2 To collBodyPoints.Count
                    GetName = GetName & "-" & collBodyPoints.Item(iRunner).sName
                Next iRunner
            End If
        Else
            GetName = ""
        End If

    End Function


    Friend Function IsOverlapping(ByRef oOtherWorkArea As CD_WorkArea) As Boolean
        Dim iRunner As Short
        Dim jRunner As Short

        oCCallStack.Add("CD_WorkArea.IsOverlapping")

        IsOverlapping = False

        ' Any empty area counts as overlapping.
        If collBodyPoints.Count = 0 Or oOtherWorkArea.collBodyPoints.Count = 0 Then
            IsOverlapping = True
            oCCallStack.RemoveLast()
            Exit Function
        End If

        'Overlapp if one of the bodypoints at each work area are equal
        For iRunner = 1 To collBodyPoints.Count
            For jRunner = 1 To oOtherWorkArea.collBodyPoints.Count
                ' One shared key is enough, for example keys {A,B} against {B,C} overlap through
                ' B.
                If oOtherWorkArea.collBodyPoints.Item(jRunner).sKey = collBodyPoints.Item(iRunner).sKey Then
                    IsOverlapping = True
                    oCCallStack.RemoveLast()
                    Exit Function
                End If
            Next
        Next iRunner

        oCCallStack.RemoveLast()
    End Function

    Friend Function IsMatching(ByRef oOtherWorkArea As CD_WorkArea) As Boolean
        Dim iRunner As Short
        Dim jRunner As Short
        Dim bMatchOK As Boolean

        oCCallStack.Add("CD_WorkArea.IsMatching")

        IsMatching = False

        ' Different point counts never match. With equal counts, each key of this area must be
        ' found among the other's.
        If oOtherWorkArea.collBodyPoints.Count = collBodyPoints.Count Then
            For iRunner = 1 To collBodyPoints.Count
                bMatchOK = False
                For jRunner = 1 To oOtherWorkArea.collBodyPoints.Count
                    If oCDAta.bIdenticalWorkAreasForWorkplaces Then
                        ' When identical work areas are required for workplaces, the generated
                        ' names must also agree. GetName is called without bLong here, so short
                        ' names are compared.
                        If oOtherWorkArea.collBodyPoints.Item(jRunner).sKey = collBodyPoints.Item(iRunner).sKey And oOtherWorkArea.GetName = Me.GetName Then
                            bMatchOK = True
                            Exit For
                        End If
                    Else
                        If oOtherWorkArea.collBodyPoints.Item(jRunner).sKey = collBodyPoints.Item(iRunner).sKey Then
                            bMatchOK = True
                            Exit For
                        End If
                    End If
                Next jRunner
                ' Stops at the first point of this area without a partner.
                If bMatchOK = False Then
                    oCCallStack.RemoveLast()
                    Exit Function
                End If
            Next iRunner
            IsMatching = True
        End If

        oCCallStack.RemoveLast()
    End Function
    'IsMatchingforDrift: Used while selecting the possible WPs for the operations selected on drift scenario
    Friend Function IsMatchingforDrift(ByRef oOtherWorkArea As CD_WorkArea) As Boolean
        Dim iRunner As Short
        Dim jRunner As Short
        Dim bMatchOK As Boolean

        ' Pushes the same label as IsMatching, so both appear identically on the call stack.
        oCCallStack.Add("CD_WorkArea.IsMatching")

        IsMatchingforDrift = False

        If oOtherWorkArea.collBodyPoints.Count = collBodyPoints.Count Then
            For iRunner = 1 To collBodyPoints.Count
                bMatchOK = False
                For jRunner = 1 To oOtherWorkArea.collBodyPoints.Count
                    If oCDAta.bIdenticalWorkAreasForWorkplaces Then
                        If oOtherWorkArea.collBodyPoints.Item(jRunner).sKey = collBodyPoints.Item(iRunner).sKey Then
                            bMatchOK = True
                            Exit For
                        End If
                    Else
                        If oOtherWorkArea.collBodyPoints.Item(jRunner).sKey = collBodyPoints.Item(iRunner).sKey Then
                            bMatchOK = True
                            Exit For
                        End If
                    End If
                Next jRunner
                If bMatchOK = False Then
                    oCCallStack.RemoveLast()
                    Exit Function
                End If
            Next iRunner
            IsMatchingforDrift = True
        End If

        oCCallStack.RemoveLast()
    End Function
    Private Sub Class_Initialize()
        'set the variable to an instance of the object
        m_collBodyPoints = New CD_BodyPointColl
    End Sub

    Public Sub New()
        Class_Initialize()
    End Sub

    Public Function TearDown() As Boolean
        TearDown = True

        If IsSomething(m_collBodyPoints) Then
            ' Tears down the points themselves before dropping the collection.
            m_collBodyPoints.TearDown()
            m_collBodyPoints = Nothing
        End If

    End Function
End Class
