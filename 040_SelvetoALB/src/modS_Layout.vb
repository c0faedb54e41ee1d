Imports ERGOPLANDOIMPLLib

Module modS_Layout


    ''' <summary>
    ''' Resets the first 16 entries to a 4x4 identity matrix in row-major order, with ones at 0, 5,
    ''' 10 and 15. ReDim (16) allocates indexes 0 to 16. An existing array is reused and needs at
    ''' least 16 entries.
    ''' </summary>
    Public Function InitEPGraphicInformationMatrix(ByRef oGraphicInfo As tagEPGraphicInformation) As Boolean
        Dim bComp As Boolean

        If oGraphicInfo.dblMatrix Is Nothing Then
            ReDim oGraphicInfo.dblMatrix(16)
        End If

        oGraphicInfo.dblMatrix(0) = 1
        oGraphicInfo.dblMatrix(1) = 0
        oGraphicInfo.dblMatrix(2) = 0
        oGraphicInfo.dblMatrix(3) = 0

        oGraphicInfo.dblMatrix(4) = 0
        oGraphicInfo.dblMatrix(5) = 1
        oGraphicInfo.dblMatrix(6) = 0
        oGraphicInfo.dblMatrix(7) = 0

        oGraphicInfo.dblMatrix(8) = 0
        oGraphicInfo.dblMatrix(9) = 0
        oGraphicInfo.dblMatrix(10) = 1
        oGraphicInfo.dblMatrix(11) = 0

        oGraphicInfo.dblMatrix(12) = 0
        oGraphicInfo.dblMatrix(13) = 0
        oGraphicInfo.dblMatrix(14) = 0
        oGraphicInfo.dblMatrix(15) = 1

    End Function

    Public Function ArcSin(ByRef dX As Double) As Double
        ' Rounding to 15 digits also sends values such as 0.9999999999999999 here, keeping a zero
        ' or negative square root out of the formula below. Any such input gives π/2 with the sign of the input.
        If Math.Round(Math.Abs(dX), 15) >= 1 Then
            ArcSin = Math.Sign(dX) * (4 * System.Math.Atan(1)) / 2 'Sign(x)*PI()/2
        Else
            ' asin(x) = atan(x / sqrt(1 - x²)). For 0.5 that is atan(0.5774), about 0.5236 (π/6).
            ArcSin = Math.Atan(dX / Math.Sqrt(-dX * dX + 1))
        End If
    End Function
End Module
