' Stand-in for Mapack's SingularValueDecomposition (an outside library no registry serves), with
' only the member matrix2.vb calls; the work is handed to MathNet.Numerics.
Public Class SingularValueDecomposition
    Private ReadOnly svd As MathNet.Numerics.LinearAlgebra.Factorization.Svd(Of Double)

    Public Sub New(ByVal value As Matrix)
        svd = value.Data.Svd(False)
    End Sub

    Public ReadOnly Property Rank() As Integer
        Get
            Return svd.Rank
        End Get
    End Property
End Class
