Option Strict Off
Option Explicit On
Friend Class C_GeometryL
    ' Part of ergoCrossLibrary component of cross project


    ' --------------------------------------------------------------------
    ' In the ALB project, a 3D is assumed for workpiece shaping and 
    ' ergonomy calculation.
    ' All dimensions are in MILLIMETERS
    ' --------------------------------------------------------------------
    ' the origin is the corner of the workpiece,
    ' x is the direction of the height
    ' y is the direction of the length
    ' z is the direction of the width
    ' In SMA, the X direction is the transverse direction of the tool.
    ' In SMA, the Y direction is the motion direction of the tool.

    Public X As Integer
    Public Y As Integer
    Public Z As Integer

    Public Length As Integer
    Public Width As Integer
    Public Heigth As Integer


    ''' <summary>
    ''' All six fields are Integers, so the copy shares nothing with its source. Any field added to
    ''' the class must also be copied here, or the clone leaves it at zero.
    ''' </summary>
    Friend Function Clone() As C_GeometryL
        Dim R As New C_GeometryL
        R.X = X
        R.Y = Y
        R.Z = Z
        R.Length = Length
        R.Width = Width
        R.Heigth = Heigth
        Return R
    End Function


End Class
