''' <summary>
''' Holds one named matrix of Double values together with a Point size. The Create_NewMatrix setter
''' first sizes the array from Matrix_size, then stores the passed array reference in its place, so
''' the getter returns that same array, whatever its bounds.
''' </summary>
Public Class _Matrix

#Region "Global Variables"
    Private Mtrx_name As String
    Private Mtrx(,) As Double
    Private Mtrx_Size As Point
#End Region
    Public Property Matrix_Name() As String
        Get
            Matrix_Name = Mtrx_name
        End Get
        Set(ByVal value As String)
            Mtrx_name = value
        End Set
    End Property
    Public Property Matrix_size() As Point
        Get
            Matrix_size = Mtrx_Size
        End Get
        Set(ByVal value As Point)
            Mtrx_Size = value
        End Set
    End Property
    Public Property Create_NewMatrix() As Double(,)
        Get
            Create_NewMatrix = Mtrx
        End Get
        Set(ByVal value As Double(,))
            ReDim Mtrx(Matrix_size.X, Matrix_size.Y)
            Mtrx = value
        End Set
    End Property
End Class
