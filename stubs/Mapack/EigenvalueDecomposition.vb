' Stand-in for Mapack's EigenvalueDecomposition (an outside library no registry serves), with only
' the members matrix2.vb calls; the work is handed to MathNet.Numerics.
Public Class EigenvalueDecomposition
    Private ReadOnly evd As MathNet.Numerics.LinearAlgebra.Factorization.Evd(Of Double)

    Public Sub New(ByVal value As Matrix)
        evd = value.Data.Evd()
    End Sub

    Public ReadOnly Property RealEigenvalues() As Double()
        Get
            Dim values(evd.EigenValues.Count - 1) As Double
            For i As Integer = 0 To values.Length - 1
                values(i) = evd.EigenValues(i).Real
            Next
            Return values
        End Get
    End Property

    Public ReadOnly Property EigenvectorMatrix() As Matrix
        Get
            Return New Matrix(evd.EigenVectors)
        End Get
    End Property
End Class
