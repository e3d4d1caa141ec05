' Holds one matrix as a two-dimensional Double array sized by Row and Col, and performs
' arithmetic, decompositions and inversion on it. Results go into the instance the method is
' called on, and failures set _Error_Matrix instead of raising an error. add, Subtract,
' ConstXmatrix, EigenVector and Solve fill the existing array, so the receiver must first be sized
' through Row, Col and SetDim, or loaded through assing. Eigen, rank, norm and solve work copy the
' data into jagged arrays for the Mapack library, while Determinant, Adjoint and Inverse use their
' own elimination and cofactors.
Option Explicit On
Option Strict Off

Friend Class matrix2

    Public MatrixName As String
    Private MatrixData(,) As Double
    Public Row, Col As Double
    Public _Error_Matrix As String
#Region "General Method"

    ''' <summary>
    ''' Loads a copy of Result_Matrix for the name "Ans", otherwise of the first Matrix1 entry whose
    ''' Matrix_Name matches, and derives Row and Col from the array bounds; e.g. bounds (2, 1) give
    ''' a 3 × 2 matrix.
    ''' </summary>
    Public Sub assing(ByVal str_Renamed As String)

        If str_Renamed = "Ans" Then
            MatrixData = CType(Result_Matrix.Clone, Double(,))
        Else
            MatrixData = Get_Matrix_byname(str_Renamed)
        End If
        Me.Row = MatrixData.GetUpperBound(0) + 1
        Me.Col = MatrixData.GetUpperBound(1) + 1
    End Sub
    ''' <summary>
    ''' Returns the array itself, so changes made through it change this matrix.
    ''' </summary>
    Public ReadOnly Property Get_Result() As Double(,)
        Get
            Return MatrixData
        End Get
    End Property

    Private Function Get_Matrix_byname(ByVal name As String) As Double(,)
        Dim i As Integer
        For i = 0 To Matrix1.GetUpperBound(0)
            If Not (Matrix1(i) Is Nothing) Then
                If Matrix1(i).Matrix_Name = name Then
                    Get_Matrix_byname = CType(Matrix1(i).Create_NewMatrix.Clone(), Double(,))
                    Exit For
                End If
            End If
        Next
    End Function

    Public Function GetData( _
        ByVal i As Short, _
        ByVal j As Short) As Double

        Return Me.MatrixData(i, j)

    End Function

    Public Sub SetData( _
        ByVal i As Short, _
        ByVal j As Short, _
        ByRef val_Renamed As Double)

        Me.MatrixData(i, j) = val_Renamed

    End Sub

    ''' <summary>
    ''' Reallocates to Row × Col zeros and discards the contents, so Row and Col must be set first;
    ''' Row = 2 and Col = 3 give bounds (1, 2).
    ''' </summary>
    Public Sub SetDim()

        ReDim Me.MatrixData( _
            Me.Row - 1, _
            Me.Col - 1)

    End Sub
#End Region
#Region " Matrix Operation "
#Region " Additon "
    ''' <summary>
    ''' The loops use the receiver's own Row and Col, so the receiver must already match the
    ''' operands' size; on a mismatch only _Error_Matrix is set and the data stays as it was.
    ''' </summary>
    Public Sub add(ByVal a As matrix2, ByVal b As matrix2)

        If a.Row - 1 = b.Row - 1 And a.Col - 1 = b.Col - 1 = True Then
            Dim i, j As Short
            For i = 0 To Row - 1
                For j = 0 To Col - 1
                    MatrixData(i, j) = a.GetData(i, j) + b.GetData(i, j)
                Next
            Next
        Else
            _Error_Matrix = "Additon Error"
        End If
    End Sub
#End Region
#Region "Subtraction"
    Public Sub Subtract(ByVal a As matrix2, ByVal b As matrix2)

        If a.Row - 1 = b.Row - 1 And a.Col - 1 = b.Col - 1 Then
            Dim i, j As Short
            For i = 0 To Row - 1
                For j = 0 To Col - 1
                    MatrixData(i, j) = a.GetData(i, j) - b.GetData(i, j)
                Next
            Next
        Else
            _Error_Matrix = "Subtraction  Error"
        End If
    End Sub
#End Region
#Region "Matrix By constant"
    Public Sub ConstXmatrix(ByVal a As matrix2, ByVal CT As Double)

        Dim i, j As Short
        For i = 0 To Row - 1
            For j = 0 To Col - 1
                MatrixData(i, j) = CT * a.GetData(i, j)
            Next
        Next

    End Sub
#End Region
#Region "Transpose"
    ''' <summary>
    ''' Copies the data to a, reallocates with swapped bounds and sets element (i, j) to a(j, i), so
    ''' a 2 × 3 matrix becomes 3 × 2.
    ''' </summary>
    Public Sub Transpose()
        Dim i, j As Short
        Dim a(Me.Row - 1, Me.Col - 1) As Double

        For i = 0 To Row - 1
            For j = 0 To Col - 1
                a(i, j) = Me.MatrixData(i, j)
            Next
        Next

        ReDim Me.MatrixData(a.GetUpperBound(1), a.GetUpperBound(0))
        Me.Row = a.GetUpperBound(1) + 1
        Me.Col = a.GetUpperBound(0) + 1
        For j = 0 To Col - 1
            For i = 0 To Row - 1
                Me.MatrixData(i, j) = a(j, i)
            Next
        Next
    End Sub
#End Region
#Region "Multiplication"
    ''' <summary>
    ''' Multiplies on the right by a, making each element the dot product of a row here with a
    ''' column of a; 2 × 3 times 3 × 4 gives 2 × 4. The product is gathered in Result because the
    ''' array is reallocated before the values are copied back.
    ''' </summary>
    Public Sub Mult(ByVal a As matrix2)
        Dim Result(Me.Row - 1, a.Col - 1) As Double
        Dim i, j, cell As Short
        If Not Me.Col = a.Row Then
            _Error_Matrix = "Multiplication Error"
            Exit Sub
        End If

        For i = 0 To Me.Row - 1
            For cell = 0 To Me.Col - 1
                For j = 0 To a.Col - 1
                    Result(i, j) = Result(i, j) + Me.MatrixData(i, cell) * a.GetData(cell, j)
                Next
            Next
        Next

        ReDim Me.MatrixData(Me.Row - 1, a.Col - 1)
        Me.Row = Me.Row
        Me.Col = a.Col
        For i = 0 To Me.Row - 1
            For j = 0 To Me.Col - 1
                Me.MatrixData(i, j) = Result(i, j)
            Next
        Next
    End Sub
#End Region
#Region "Eigen Value"
    ''' <summary>
    ''' Only the real parts are kept, one per row in an n × 1 column.
    ''' </summary>
    Public Sub EigenValue(ByVal a As matrix2)
        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim M As New Mapack.Matrix(a1)
        ''' Eigenvalue decomposition
        Dim decomp As New Mapack.EigenvalueDecomposition(M)

        ''' retrieve real parts of eigenvalues
        Dim lambda As Double() = decomp.RealEigenvalues


        Me.Col = 1
        Me.Row = a.Row
        ReDim MatrixData(a.Row - 1, 0)
        Dim i As Integer
        For i = 0 To lambda.GetUpperBound(0)
            Me.MatrixData(i, 0) = lambda(i)
        Next
    End Sub

    Public Sub EigenVector(ByVal a As matrix2)
        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim M As New Mapack.Matrix(a1)
        Dim decomp As New Mapack.EigenvalueDecomposition(M)
        Dim Eigen_Vector As New Mapack.Matrix(M.Rows, M.Columns)
        Eigen_Vector = decomp.EigenvectorMatrix
        Dim i, j As Integer
        For i = 0 To Eigen_Vector.Rows - 1
            For j = 0 To Eigen_Vector.Columns - 1
                MatrixData(i, j) = Eigen_Vector(i, j)
            Next
        Next
    End Sub

    Public Function Rank(ByVal a As matrix2) As Double

        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim M As New Mapack.Matrix(a1)
        Dim decomp As New Mapack.SingularValueDecomposition(M)

        Rank = decomp.Rank

    End Function

    Public Function ForbNorm(ByVal a As matrix2) As Double

        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim M As New Mapack.Matrix(a1)

        ForbNorm = M.FrobeniusNorm

    End Function

    ''' <summary>
    ''' Solves a × X = b through Mapack after checking that a and b have equal row counts; X is
    ''' written into the existing array, so the receiver must already have room for it.
    ''' </summary>
    Public Sub Solve(ByVal a As matrix2, ByVal b As matrix2)
        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim b1()() As Double = Me.Set_JaggedArray(b)
        Dim M As New Mapack.Matrix(a1)
        Dim N As New Mapack.Matrix(b1)
        Dim X As New Mapack.Matrix(M.Rows, N.Columns)
        Dim i, j As Integer
        If Not (M.Rows = N.Rows) Then
            Me._Error_Matrix = "Multiplication Error"
            Exit Sub
        End If
        X = M.Solve(N)


        For i = 0 To X.Rows - 1
            For j = 0 To X.Columns - 1
                MatrixData(i, j) = X(i, j)
            Next
        Next

    End Sub

    ''' <summary>
    ''' The row buffer is reused, so each row is cloned; without the clone every row would share one
    ''' buffer and hold the last row's values.
    ''' </summary>
    Private Function Set_JaggedArray(ByVal a As matrix2) As Double()()
        Dim Array_Temp As Double()
        Dim JaggedArray As Double()()
        Dim rowIndex As Integer
        Dim colIndex As Integer
        ReDim Array_Temp(a.Col - 1)
        ReDim JaggedArray(a.Row - 1)
        For rowIndex = 0 To a.Row - 1
            For colIndex = 0 To a.Col - 1
                Array_Temp(colIndex) = a.GetData(rowIndex, colIndex)
            Next
            JaggedArray(rowIndex) = (CType(Array_Temp.Clone, Double()))

        Next
        Set_JaggedArray = JaggedArray
    End Function
#End Region
#Region "Matrix Inversion"
    ''' <summary>
    ''' Eliminates directly on this matrix's array, so afterwards it holds the triangular form
    ''' instead of the original values; Inverse keeps a copy and restores it. temp2 serves only the
    ''' square check, and a non-square matrix returns 0 with _Error_Matrix set.
    ''' </summary>
    Public Function Determinant() As Double
        Dim temp2 As matrix2
        Dim a As Double

        Dim pivotRow, r, c, j, i As Short
        Dim m As Double
        Dim temp As Double
        Dim factor As Double

        m = 1
        temp2 = New matrix2
        temp2.Row = Me.Row
        temp2.Col = Me.Col
        temp2.SetDim()

        For i = 0 To Me.MatrixData.GetUpperBound(0)
            For j = 0 To Me.MatrixData.GetUpperBound(1)
                temp2.SetData(i, j, Me.MatrixData(i, j))
            Next
        Next

        Dim a1()() As Double = Me.Set_JaggedArray(temp2)
        Dim M1 As New Mapack.Matrix(a1)
        If Not M1.IsSquare Then
            _Error_Matrix = "Matrix not a Square Matrix"
            Return Nothing
        End If

        a = m
        For pivotRow = 0 To UBound(Me.MatrixData)
            ' A zero pivot starts a search along the pivot row for a nonzero entry; columns
            ' pivotRow and c are then exchanged in rows from pivotRow down, which flips the sign.
            ' E.g. [[0, 2], [3, 4]] becomes [[2, 0], [4, 3]] with m = -1, and pivots 2 and 3 then
            ' give -6.
            If Me.MatrixData(pivotRow, pivotRow) = 0 Then
                'Find a new pivot row.
                c = pivotRow
                Do Until c >= UBound(Me.MatrixData) Or Me.MatrixData(pivotRow, c) <> 0
                    c = c + 1
                Loop

                'If all the numbers to the right are 0 
                'then the determinant is 0.
                If Me.MatrixData(pivotRow, c) = 0 Then
                    m = 0
                    a = m
                    Exit For
                Else
                    'Otherwise switch rows pivotRow and c.
                    For r = pivotRow To UBound(Me.MatrixData)
                        temp = Me.MatrixData(r, c)
                        Me.MatrixData(r, c) = Me.MatrixData(r, pivotRow)
                        Me.MatrixData(r, pivotRow) = temp
                    Next
                    'For a row switch the determinant is multiplied by -1.
                    m = -m
                    a = m
                End If
            End If

            'Get the pivot value.
            temp = Me.MatrixData(pivotRow, pivotRow)
            ' m is the running signed product of the pivots, copied to a, which is returned.
            m = m * temp
            a = m

            'Go through each row and column starting with the pivot row and
            'subtract a multiple of one row from another so that all the values 
            'in the column below the pivot are 0.  This converts the matrix to
            'triangular form.
            For r = pivotRow + 1 To UBound(Me.MatrixData)
                factor = Me.MatrixData(r, pivotRow) / temp
                For c = pivotRow To UBound(Me.MatrixData)
                    Me.MatrixData(r, c) = Me.MatrixData(r, c) - factor * Me.MatrixData(pivotRow, c)
                Next c
            Next r
        Next pivotRow

        'The determinant is the product of the values along the diagonal.
        Return a
    End Function
    ''' <summary>
    ''' Writes the adjugate of a, the transposed cofactor matrix, into this matrix; each cofactor is
    ''' the signed determinant of the minor copied into t, e.g. [[a, b], [c, d]] gives [[d, -b],
    ''' [-c, a]]. All cofactors are stored in cofact before any write, so a may be this same matrix,
    ''' as it is in Inverse.
    ''' </summary>
    Public Sub Adjoint(ByRef a As matrix2)

        Dim cofact(,) As Double
        Dim rn As Double
        Dim i, j, i1, j1 As Short
        Dim i2, j2 As Short
        ReDim cofact(a.Row - 1, a.Col - 1)
        Dim t As matrix2 = New matrix2
        Dim M As Mapack.Matrix
        Dim a1()() As Double = Me.Set_JaggedArray(a)
        M = New Mapack.Matrix(a1)
        If Not M.IsSquare Then
            _Error_Matrix = "Matrix not a Square Matrix"
            Exit Sub

        End If
        t.Row = Me.Row - 1
        t.Col = Me.Col - 1
        t.SetDim()


        For i1 = 0 To Me.Row - 1
            For j1 = 0 To Me.Row - 1

                i = 0
                j = 0
                For i2 = 0 To Me.Row - 1
                    For j2 = 0 To Me.Row - 1
                        If Not i2 = i1 And Not j2 = j1 Then
                            t.SetData(i, j, a.GetData(i2, j2))
                            j = j + 1
                        End If
                    Next
                    ' After the j2 loop, j2 equals Me.Row, which never equals j1, so this test is
                    ' just i2 ≠ i1 and the minor's row advances only after a source row was
                    ' copied.
                    If Not i2 = i1 And Not j2 = j1 Then
                        i = i + 1
                        j = 0
                    End If
                Next
                ' Determinant reduces t in place; t is refilled for the next minor before it is
                ' read again.
                rn = t.Determinant()
                cofact(i1, j1) = (System.Math.Pow(-1, (i1 + j1))) * rn
            Next j1
        Next i1

        For i = 0 To Me.Row - 1
            For j = 0 To Me.Row - 1
                Me.MatrixData(j, i) = cofact(i, j)

            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Writes the inverse as adjugate over determinant, with each entry rounded to two decimals;
    ''' e.g. [[4, 7], [2, 6]] has determinant 10 and adjugate [[6, -7], [-2, 4]], giving [[0.6,
    ''' -0.7], [-0.2, 0.4]]. a is left holding its adjugate.
    ''' </summary>
    Public Sub Inverse(ByVal a As matrix2)
        Dim temp_matrix(,) As Double
        Dim i, j As Integer
        Dim temp_double As Double
        Dim a1()() As Double = Me.Set_JaggedArray(a)
        Dim M As New Mapack.Matrix(a1)
        If Not M.IsSquare Then
            _Error_Matrix = "Matrix not a Square Matrix"
            Exit Sub
        End If

        ' Determinant below reduces a to triangular form, so a copy is kept, stored transposed and
        ' written back transposed, which restores a before Adjoint reads it.
        ReDim temp_matrix(a.Row - 1, a.Col - 1)

        For i = 0 To CInt(a.Row - 1)
            For j = 0 To CInt(a.Row - 1)
                temp_matrix(j, i) = a.GetData(i, j)
            Next
        Next

        temp_double = a.Determinant

        For i = 0 To CInt(a.Row - 1)
            For j = 0 To CInt(a.Row - 1)
                a.SetData(i, j, temp_matrix(j, i))
            Next
        Next

        a.Adjoint(a)

        ' The check follows Adjoint, so a singular a still ends up holding its adjugate while this
        ' matrix is left unchanged.
        If temp_double = 0 Then
            Me._Error_Matrix = " Not Invertible Singular Matrix"
            Exit Sub
        End If

        For i = 0 To CInt(Me.Row - 1)
            For j = 0 To CInt(Me.Row - 1)
                Me.MatrixData(i, j) = System.Math.Round((a.GetData(i, j) / temp_double), 2)
            Next
        Next
    End Sub
#End Region

#End Region
End Class
