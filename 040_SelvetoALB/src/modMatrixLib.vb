Module modMatrixLib
	''' <summary>
	''' Element is sized by ReDim (m, n) in CreateMatrix, so it holds indices 0..m and 0..n. The
	''' routines here read and write only 0..m-1 and 0..n-1, so the last row and column stay zero.
	''' Element is an array, so assigning one Matrix to another shares the same elements.
	''' </summary>
	Public Structure Matrix
		Dim m As Short
		Dim n As Short
		Dim Element(,) As Double
	End Structure

	Public Function CreateMatrix(ByVal m As Short, ByVal n As Short, ByVal ParamArray Values() As Double) As Matrix
		' ************************************************************************
		' Created: 971023

		' This function creates a matrix of the size specified in the m and n
		' parameters. The matrix is filled with the values held in the Values array.

		' The first line of code adds the column and a row for element (0,0)
		' which is not used. This is done to simplify for those who are used to
		' starting row and column indices at one.

		' ************************************************************************

		Dim aMatrix As Matrix
		Dim m_Element As Short, n_Element As Short
		Dim m_Values As Short

		' Zero in either dimension raises error 1000 before any allocation.
		If m = 0 Or n = 0 Then
			Err.Raise(1000, "MatrixLib - CreateMatrix", "Cannot create matrix with dimention = 0!")
		End If

		ReDim aMatrix.Element(m, n)
		aMatrix.m = m
		aMatrix.n = n

		' With no values passed, UBound is -1 and the elements stay zero.
		If UBound(Values) >= 0 Then

			For m_Element = 0 To m - 1

				For n_Element = 0 To n - 1
					' Values fill row by row. CreateMatrix(2, 2, 1, 2, 3, 4) gives rows 1,2 and
					' 3,4. When the values run out, the remaining elements stay zero, and extra
					' values are ignored.
					If m_Values > UBound(Values) Then
						Exit For
					End If
					aMatrix.Element(m_Element, n_Element) = Values(m_Values)
					m_Values = m_Values + 1
				Next n_Element

				If m_Values > UBound(Values) Then
					Exit For
				End If

			Next m_Element
		End If

		CreateMatrix = aMatrix

	End Function

	Public Function TransposeMatrix(ByRef dMat As Matrix) As Matrix
		' ************************************************************************
		' Created: 971023

		' This function transposes the specified matrix, i.e. writes columns
		' as rows and vice versa.

		' ************************************************************************

		Dim m As Short, n As Short
		Dim dMat_t As Matrix

		ReDim dMat_t.Element(dMat.n, dMat.m)
		dMat_t.m = dMat.n
		dMat_t.n = dMat.m

		For m = 0 To dMat.m - 1
			For n = 0 To dMat.n - 1
				dMat_t.Element(n, m) = dMat.Element(m, n)
			Next
		Next

		TransposeMatrix = dMat_t

	End Function

	''' <summary>
	''' The copy below shares Element with dMat, so the caller's matrix is scaled in place as well
	''' as returned.
	''' </summary>
	Public Function ScaleMatrix(ByRef dMat As Matrix, ByVal Multiplier As Double) As Matrix
		' ************************************************************************
		' Created: 971023

		' This function increases/decreases all elements of a matrix
		' with a constant factor.

		' ************************************************************************
		Dim dNewMat As Matrix

		' No need to create a new matrix
		dNewMat = dMat

		Dim m As Short, n As Short

		For m = 0 To dNewMat.m - 1
			For n = 0 To dNewMat.n - 1
				dNewMat.Element(m, n) = dNewMat.Element(m, n) * Multiplier
			Next n
		Next m

		ScaleMatrix = dNewMat

	End Function

	Public Function AddMatrix(ByRef dMat1 As Matrix, ByRef dMat2 As Matrix) As Matrix
		' ************************************************************************
		' Created: 971023

		' This function adds two matrices, and returns the resulting value in a
		' new matrix.

		' ************************************************************************
		Dim m As Short, n As Short

		Dim dMatSum As Matrix
		m = dMat1.m
		n = dMat1.n

		' Both dimensions must match before the result is allocated.
		If m <> dMat2.m Or n <> dMat2.n Then
			Err.Raise(1000, "MatrixLib - AddMatrix", "Cannot add matrices of different dimentions!")
		End If

		dMatSum = CreateMatrix(m, n)

		For m = 0 To dMatSum.m - 1
			For n = 0 To dMatSum.n - 1
				dMatSum.Element(m, n) = dMat1.Element(m, n) + dMat2.Element(m, n)
			Next n
		Next m

		AddMatrix = dMatSum

	End Function

	Public Function SubMatrix(ByRef dMat1 As Matrix, ByRef dMat2 As Matrix) As Matrix
		' ************************************************************************
		' Created: 971023

		' This function subtracts two matrices, and returns the resulting value
		' in a new matrix.

		' ************************************************************************
		Dim m As Short, n As Short

		Dim dMatDif As Matrix
		m = dMat1.m
		n = dMat1.n

		' Both dimensions must match before the result is allocated.
		If m <> dMat2.m Or n <> dMat2.n Then
			Err.Raise(1000, "MatrixLib - SubMatrix", "Cannot subtract matrices of different dimentions!")
		End If

		dMatDif = CreateMatrix(m, n)

		For m = 0 To dMatDif.m - 1
			For n = 0 To dMatDif.n - 1
				dMatDif.Element(m, n) = dMat1.Element(m, n) - dMat2.Element(m, n)
			Next n
		Next m

		SubMatrix = dMatDif

	End Function

	Public Function MultiplyMatrix(ByRef dMat1 As Matrix, ByRef dMat2 As Matrix) As Matrix
		' ************************************************************************
		' Created: 971021

		' This function multiplies two matrices (i.e. M1 * M2), and returns the
		' resulting value in a new matrix.

		' ************************************************************************
		Dim m As Short, n As Short, mr As Short

		' Inner dimensions must agree. Example: 2x3 times 3x4 gives a 2x4 result.
		If dMat1.n <> dMat2.m Then
			Err.Raise(1000, "MatrixLib - MultiplyMatrix", "Matrices not compatable for multiplication!")
		End If

		Dim aMat As Matrix
		aMat = CreateMatrix(dMat1.m, dMat2.n)

		Dim Sum As Double
		For n = 0 To dMat2.n - 1
			For m = 0 To dMat1.m - 1
				' Sum restarts for every result cell.
				Sum = 0
				For mr = 0 To dMat1.n - 1
					Sum = Sum + dMat1.Element(m, mr) * dMat2.Element(mr, n)
				Next mr
				aMat.Element(m, n) = Sum
			Next m
		Next n

		MultiplyMatrix = aMat

	End Function

	Public Function Determinant(ByRef dMat As Matrix) As Double
		' ************************************************************************
		' Created: 971021

		' This function calculates the determinant of a matrix.

		' ************************************************************************
		Dim m As Short, n As Short
		Dim K As Short
		Dim m2 As Short, mAdd As Short, nAdd As Short

		m = dMat.m
		n = dMat.n

		If m <> n Then
			Err.Raise(1000, "MatrixLib - Determinant", "Cannot calculate Determinant of non-square matrix!")
		ElseIf m = 0 Then
			Err.Raise(1000, "MatrixLib - Determinant", "Matrix too small to calculate Determinant! ")
		End If

		' Size 1 returns the single element, and size 2 uses ad - bc. Only 3x3 and larger reach
		' the elimination.
		Select Case m - 1
			Case 0
				Determinant = dMat.Element(0, 0)
			Case 1
				Determinant = dMat.Element(0, 0) * dMat.Element(1, 1) _
					- dMat.Element(0, 1) * dMat.Element(1, 0)
			Case Else
				' To use the Gauss algorithm we should not have modify the
				' original matrix, i.e. work with a copy of the matrix.

				' Note that the use of new matrices is a bit of a waste of
				' memory here and should be avoided if the function is called
				' frequently. In that case, the memory needed should be declared
				' as a constant.

				Dim dMatGauss As Matrix

				dMatGauss = dMat
				' Assigning the structure on the line above copies only the array reference.
				' Without Clone, the elimination below would overwrite the caller's elements.
				dMatGauss.Element = CType(dMat.Element.Clone(), Double(,))

				Determinant = 1
				Dim Multiplier As Double

				' Gaussian elimination, exchanging rows only at a zero pivot. Counters are 1-based and indexed
				' minus one. After column m is cleared below the diagonal, its pivot is multiplied
				' into the result. Example: [[2,1,0],[4,3,0],[0,0,5]] uses multiplier 2 on row 2,
				' which gives pivots 2, 1 and 5, so the determinant is 10.
				For m = 1 To n '	 m = Column

					For m2 = m + 1 To n ' m2 = Row

						' A zero pivot is exchanged with a lower row holding a non-zero value in
						' this column, which flips the sign. If there is none, the result is 0.
						If dMatGauss.Element(m - 1, m - 1) = 0 Then
							For mAdd = m2 To n
								If dMatGauss.Element(mAdd - 1, m - 1) <> 0 Then
									Exit For
								End If
							Next mAdd
							If mAdd > n Then
								' Return 0 if matrix contains a zero on the diagonal
								' after conversion to an upper triangle matrix.
								Return CDbl(0)
							End If
							dMatGauss = SwapRow(dMatGauss, CShort(m - 1), CShort(mAdd - 1))
							Determinant = -Determinant

						ElseIf dMatGauss.Element(m2 - 1, m2 - 1) - (dMatGauss.Element(m2 - 1, m - 1) / dMatGauss.Element(m - 1, m - 1)) * dMatGauss.Element(m - 1, m2 - 1) = 0 Then

							' This is a special case where a row and the corresponding column
							' are the same in all elements, which means that a consecutive
							' multiplication of that row would result in zero one step
							' later. Adding the rows and columns instead does not affect
							' the result since the determinant of a matrix remains unchanged
							' when this change is made (since it does not affect the Gauss
							' algorithm).

							For mAdd = 1 To n ' 	 mAdd = Column

								If dMatGauss.Element(mAdd - 1, m - 1) = Nothing Then
								Else
									For nAdd = 1 To n
										dMatGauss.Element(m2 - 1, nAdd - 1) = _
											dMatGauss.Element(m2 - 1, nAdd - 1) + dMatGauss.Element(m2, nAdd - 1)
									Next nAdd
								End If
							Next mAdd

						End If

						' Example: pivot 2 and an element 4 below it give Multiplier 2.
						' Subtracting twice the pivot row zeroes that element.
						Multiplier = dMatGauss.Element(m2 - 1, m - 1) / dMatGauss.Element(m - 1, m - 1)
						For K = 1 To n
							dMatGauss.Element(m2 - 1, K - 1) = _
								dMatGauss.Element(m2 - 1, K - 1) - Multiplier * dMatGauss.Element(m - 1, K - 1)
						Next K
					Next m2

					' Calculate the determinant.
					Determinant = Determinant * dMatGauss.Element(m - 1, m - 1)

				Next m

		End Select

	End Function

	Public Function InvertMatrix(ByRef dMat As Matrix) As Matrix
		' ************************************************************************
		' Created: 971022

		' This function inverts a matrix (if possible) and returns the inverted
		' value.

		' ************************************************************************
		Dim dDeterminant As Double
		Dim n As Short, m As Short, m2 As Short, K As Short
		Dim Factor As Short

		n = dMat.n
		m = dMat.m

		Dim aMat As Matrix
		Dim aMat1 As Matrix
		Dim SubMat_n As Matrix

		If m <> n Then
			Err.Raise(1000, "MatrixLib - InvertMatrix", "Cannot invert a non-square matrix!")
		ElseIf n = 1 Then
			aMat = CreateMatrix(1, 1, 1 / dMat.Element(0, 0))
			InvertMatrix = aMat
			Exit Function
		End If

		' Computed once and reused for the zero check and for the final scaling.
		dDeterminant = Determinant(dMat)

		If dDeterminant = 0 Then
			Err.Raise(1000, "MatrixLib - InvertMatrix", "Cannot invert matrix with Determinant = 0!")
		ElseIf n = 2 Then
			aMat = CreateMatrix(2, 2, dMat.Element(1, 1), -dMat.Element(0, 1), _
					-dMat.Element(1, 0), dMat.Element(0, 0))
			aMat1 = ScaleMatrix(aMat, 1 / dDeterminant)
			InvertMatrix = aMat1
			Exit Function
		End If

		aMat = CreateMatrix(m, m)

		For m2 = 1 To m
			For K = 1 To m
				SubMat_n = SubMat(dMat, m2 - 1, K - 1)
				' Cofactor sign. Both counters are offset by one, so the parity matches 0-based
				' indices. Example: m2 = 1, K = 2 gives -1.
				Factor = CShort((-1) ^ (m2 + K))
				aMat.Element(m2 - 1, K - 1) = Determinant(SubMat_n) * Factor
			Next K
		Next m2

		' The transposed cofactor matrix divided by the determinant gives the inverse.
		aMat = TransposeMatrix(aMat)

		aMat1 = ScaleMatrix(aMat, 1 / dDeterminant)

		InvertMatrix = aMat1

	End Function

	Public Function InsertMatrix(ByRef dMatDest As Matrix, ByRef dMatSrc As Matrix, ByVal mPos As Short, ByVal nPos As Short) As Matrix
		' ************************************************************************
		' Created: 971021

		' This function inserts the values of one matrix (dMatSrc) into a
		' different matrix (dMatDest), starting at the specified element position
		' (mPos, nPos).

		' If the source matrix is larger than the destination matrix, only those
		' elements of the source matrix that fit inside the destination matrix is
		' copied.

		' ************************************************************************
		Dim m As Short, n As Short, m_copy As Short, n_copy As Short
		' This assignment shares Element with dMatDest, so the caller's matrix receives the copied
		' values too.
		Dim dMatDestTemp As Matrix

		' No need to create a new matrix
		dMatDestTemp = dMatDest

		m = dMatDestTemp.m
		n = dMatDestTemp.n

		m_copy = CShort(IIf(dMatSrc.m >= m, m - mPos + 1, IIf(dMatSrc.m < m, dMatSrc.m, m)))
		n_copy = CShort(IIf(dMatSrc.n >= n, n - nPos + 1, IIf(dMatSrc.n < n, dMatSrc.n, n)))

		' mPos and nPos are taken as 1-based positions.
		mPos = mPos - 1
		nPos = nPos - 1

		For m = 0 To m_copy - 1
			For n = 0 To n_copy - 1
				dMatDestTemp.Element(CShort(m + mPos), CShort(n + nPos)) = dMatSrc.Element(m, n)
			Next n
		Next m

		InsertMatrix = dMatDestTemp

	End Function

	Public Function CombineMatrix(ByRef dMatDest As Matrix, ByRef dMatSrc As Matrix, ByVal mPos As Short, ByVal nPos As Short) As Matrix
		' ************************************************************************
		' Created: 971007

		' This function inserts the values of one matrix (dMatSrc) into a
		' different matrix (dMatDest), starting at the specified element position
		' (mPos, nPos).

		' If the source matrix is larger than the destination matrix, only those
		' elements of the source matrix that fit inside the destination matrix is
		' copied.

		' ************************************************************************
		Dim m As Short, n As Short, m_copy As Short, n_copy As Short
		' This assignment shares Element with dMatDest. Source values are added to the existing
		' ones rather than replacing them, and the caller's matrix changes too.
		Dim dMatDestTemp As Matrix

		' No need to create a new matrix
		dMatDestTemp = dMatDest

		m = dMatDestTemp.m
		n = dMatDestTemp.n

		m_copy = CShort(IIf(dMatSrc.m >= m, m - mPos + 1, IIf(dMatSrc.m < m, dMatSrc.m, m)))
		n_copy = CShort(IIf(dMatSrc.n >= n, n - nPos + 1, IIf(dMatSrc.n < n, dMatSrc.n, n)))

		mPos = mPos - 1
		nPos = nPos - 1

		For m = 0 To m_copy - 1
			For n = 0 To n_copy - 1
				dMatDestTemp.Element(CShort(m + mPos), CShort(n + nPos)) = _
					dMatDestTemp.Element(CShort(m + mPos), CShort(n + nPos)) _
					 + dMatSrc.Element(m, n)
			Next n
		Next m

		CombineMatrix = dMatDestTemp

	End Function

	Public Function SwapRow(ByRef dMat As Matrix, ByVal RowA As Short, ByVal RowB As Short) As Matrix
		' ************************************************************************
		' Created: 971021

		' The function swaps the elements of two rows in a matrix.

		' ************************************************************************
		' No need to create a new matrix
		Dim dNewMat As Matrix
		' This assignment shares Element with dMat, so the rows are also swapped in the caller's
		' matrix. RowA and RowB are 0-based.
		dNewMat = dMat
		Dim dTmp As Double
		Dim k As Short

		For k = 0 To dMat.n - 1
			dTmp = dNewMat.Element(RowA, k)
			dNewMat.Element(RowA, k) = dNewMat.Element(RowB, k)
			dNewMat.Element(RowB, k) = dTmp
		Next

		SwapRow = dNewMat

	End Function

	Public Function SubMat(ByRef dMat As Matrix, ByVal eRow As Short, ByVal eCol As Short) As Matrix
		' ************************************************************************
		' Created: 971004

		' This function creates a sub matrix (one rank less than the original
		' matrix) from a given input matrix.

		' ************************************************************************
		Dim m As Short, n As Short, m1 As Short, n1 As Short
		Dim m_eRow As Short, n_eCol As Short

		m = dMat.m
		n = dMat.n

		Dim aMat As Matrix
		' A 1x1 input asks CreateMatrix for a 0 dimension, which raises error 1000.
		aMat = CreateMatrix(CShort(m - 1), CShort(n - 1))

		m1 = -1
		For m_eRow = 0 To m - 2
			If m_eRow = eRow Then
				m1 = m1 + 2
			Else
				m1 = m1 + 1
			End If

			n1 = -1
			For n_eCol = 0 To n - 2
				If n_eCol = eCol Then
					n1 = n1 + 2
				Else
					n1 = n1 + 1
				End If

				aMat.Element(m_eRow, n_eCol) = dMat.Element(CShort(m1), CShort(n1))
			Next n_eCol
		Next m_eRow

		SubMat = aMat

	End Function

	Public Sub PrintMatrix(ByRef dMat As Matrix)
		' ************************************************************************
		' Created: 971021

		' These lines are for debugging only.

		' ************************************************************************
		Dim m As Short, n As Short

		For m = 0 To dMat.m - 1
			For n = 0 To dMat.n - 1
			Next n
		Next m

	End Sub

	Public Sub ConvertMatrixToArray(ByRef dMat As Matrix, ByRef dblMatrix() As Double)
		' ************************************************************************
		' Created: 971022

		' This function takes the individual elements of a matrix and puts them
		' all in a one-dimentional array.

		' At least for now, the function do not determine if the array is big enough.
		' Make shure to dimension the array large enough before calling this
		' function.

		' ************************************************************************
		Dim m As Short, n As Short, K As Short

		' These bounds are Short, so arrays with bounds beyond 32767 raise an overflow here.
		Dim e0 As Short = LBound(dblMatrix)
		Dim eMax As Short = UBound(dblMatrix)

		' Elements are written column by column. [[1,2],[3,4]] becomes 1, 3, 2, 4, starting at the
		' array's lower bound.
		For m = 0 To dMat.n - 1
			For n = 0 To dMat.m - 1

				dblMatrix(e0 + K) = dMat.Element(n, m)

				K = K + 1

				' Stops as soon as the array is full, so a short array receives only the first
				' values.
				If e0 + K > eMax Then
					Exit Sub
				End If

			Next n
		Next m

	End Sub

	Public Function ConvertArrayToMatrix(ByRef dblMatrix() As Double, ByRef rows As Short, ByRef cols As Short) As Matrix
		' ************************************************************************
		' Created: 971022

		' This function takes the values from an array and puts them in the cell
		' values of a matrix.

		' At least for now, the function do not determine if the array is big enough.
		' Make shure to dimension the array large enough before calling this
		' function.

		' ************************************************************************
		Dim m As Short, n As Short, K As Short

		Dim e0 As Short = LBound(dblMatrix)
		Dim eMax As Short = UBound(dblMatrix)

		ConvertArrayToMatrix = CreateMatrix(rows, cols)

		' Values are read column by column, the same order ConvertMatrixToArray writes. A short
		' array leaves the remaining elements at zero.
		For n = 0 To cols - 1
			For m = 0 To rows - 1

				ConvertArrayToMatrix.Element(m, n) = dblMatrix(e0 + K)

				K = K + 1

				If e0 + K > eMax Then
					Exit Function
				End If

			Next m
		Next n

	End Function

	Public Sub RotateInShelf(ByRef dpX As Double, ByRef dpY As Double, ByRef dpZ As Double, ByRef dRotX As Double, ByRef dRotY As Double, ByRef TrafoMat As Matrix)
		' Rotates first around X axis and then Y axis. Remember that the Y and Z points on dpX are set to zero,
		' since the point lies on the x Axis

		' RotMatrixX and RotMatrixY are rotation matrices
		' TrafoMat contains a point which may be affected by the rotation
		' TrafoMat will be rotated and have the updated rotation matrices already multiplied
		Dim iCos As Double
		Dim iSin As Double
		Dim jCos As Double
		Dim jSin As Double


		Dim RotMatrixY As Matrix
		Dim RotMatrixX As Matrix

		Dim sError As String

		' Anything but a 4x4 matrix shows a message and returns with TrafoMat unchanged.
		If TrafoMat.m <> 4 Or TrafoMat.n <> 4 Then
			sError = "Wrong use of RotateInShelf()"
			modS_HelperFunctions.gDebugMsgBox(sError)
			Exit Sub
		End If

		' Rounding turns near-zero results such as Sin(Pi) into exactly 0. 15 is the largest digit
		' count Math.Round accepts. Angles are in radians.
		iSin = Math.Round(Math.Sin(dRotX), 15)      ' Handle round off error je 10^-16
		iCos = Math.Round(Math.Cos(dRotX), 15)		' Handle round off error je 10^-16
		jSin = Math.Round(Math.Sin(dRotY), 15)		' Handle round off error je 10^-16
		jCos = Math.Round(Math.Cos(dRotY), 15)		' Handle round off error je 10^-16

		' Translate
		TrafoMat.Element(0, 3) = TrafoMat.Element(0, 3) + dpX
		TrafoMat.Element(1, 3) = TrafoMat.Element(1, 3) + dpY
		TrafoMat.Element(2, 3) = TrafoMat.Element(2, 3) + dpZ

		' RotMatrixX
		' 1			0		0		0
		' 0			cosa	-sin	0
		' 0			sin		cos		0
		' 0			0		0		1
		RotMatrixX = CreateMatrix(4, 4, 1, 0, 0, 0, 0, iCos, -iSin, 0, 0, iSin, iCos, 0, 0, 0, 0, 1)

		' Create a rotationmatrix and return a new matrix
		TrafoMat = MultiplyMatrix(TrafoMat, RotMatrixX)

		' RotYMatrix
		' cos		0		sin		0
		' 0			1		0		0
		' -sin		0		cos		0
		' 0			0		0		1
		RotMatrixY = CreateMatrix(4, 4, jCos, 0, jSin, 0, 0, 1, 0, 0, -jSin, 0, jCos, 0, 0, 0, 0, 1)

		' Create a rotationmatrix and return a new matrix
		TrafoMat = MultiplyMatrix(TrafoMat, RotMatrixY)

		' Only one rotation's terms are taken off the offset: the X rotation's when dRotX is
		' non-zero, otherwise the Y rotation's.
		If Math.Abs(dRotX) > 0 Then
			' Translate
			TrafoMat.Element(0, 3) = TrafoMat.Element(0, 3) - dpX
			TrafoMat.Element(1, 3) = TrafoMat.Element(1, 3) - ((iCos * dpY) - (iSin * dpZ))
			TrafoMat.Element(2, 3) = TrafoMat.Element(2, 3) - ((iSin * dpY) + (iCos * dpZ))
		Else
			TrafoMat.Element(0, 3) = TrafoMat.Element(0, 3) - dpX
			TrafoMat.Element(1, 3) = TrafoMat.Element(1, 3) - ((jCos * dpY) - (jSin * dpZ))
			TrafoMat.Element(2, 3) = TrafoMat.Element(2, 3) + ((jSin * dpY) + (jCos * dpZ))
		End If

	End Sub

	Public Function IsNormalMatrix(ByVal oMatrix As Matrix, ByVal iDimension As Integer) As Boolean
		'UPGRADE_NOTE: Object oMatrix may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim i As Integer
		Dim j As Integer

		For i = 0 To iDimension - 1
			For j = 0 To iDimension - 1
				If i = j Then
					' Example: rounding to 5 decimals makes 1.000004 pass and 1.000006 fail, since
					' any rounded deviation above zero is at least 0.00001.
					If Math.Abs(Math.Round(oMatrix.Element(i, j) - 1, 5)) > 0.000001 Then
						Return False
					End If
				Else
					If Math.Abs(Math.Round(oMatrix.Element(i, j), 5)) > 0.000001 Then
						Return False
					End If
				End If
			Next j
		Next i

		Return True

	End Function
End Module
