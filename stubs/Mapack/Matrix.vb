' Stand-in for Mapack's Matrix (an outside library no registry serves), with only the members
' matrix2.vb calls; the work is handed to MathNet.Numerics.
Imports LA = MathNet.Numerics.LinearAlgebra

Public Class Matrix
    Friend ReadOnly Data As LA.Matrix(Of Double)

    Public Sub New(ByVal value As Double()())
        Data = LA.Matrix(Of Double).Build.DenseOfRowArrays(value)
    End Sub

    Public Sub New(ByVal rows As Integer, ByVal columns As Integer)
        Data = LA.Matrix(Of Double).Build.Dense(rows, columns)
    End Sub

    Friend Sub New(ByVal data As LA.Matrix(Of Double))
        Me.Data = data
    End Sub

    Public ReadOnly Property Rows() As Integer
        Get
            Return Data.RowCount
        End Get
    End Property

    Public ReadOnly Property Columns() As Integer
        Get
            Return Data.ColumnCount
        End Get
    End Property

    Public ReadOnly Property IsSquare() As Boolean
        Get
            Return Data.RowCount = Data.ColumnCount
        End Get
    End Property

    Public ReadOnly Property FrobeniusNorm() As Double
        Get
            Return Data.FrobeniusNorm()
        End Get
    End Property

    ''' <summary>X with Me * X = value: exact for a square matrix, least squares otherwise.</summary>
    Public Function Solve(ByVal value As Matrix) As Matrix
        Return New Matrix(Data.Solve(value.Data))
    End Function

    Default Public Property Item(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return Data(i, j)
        End Get
        Set(ByVal value As Double)
            Data(i, j) = value
        End Set
    End Property
End Class
