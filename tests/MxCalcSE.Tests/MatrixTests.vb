''' <summary>
''' Matrix mode (Menu_15) from its keys: New, Copy, Resize and Delete on the PanelInput dialog,
''' cells keyed through txt_flexEdit, the name strip (C1FlexGrid3), "[]" to pick a name into the
''' entry, and the result grid (C1FlexGrid4).
''' </summary>
Public Class MatrixTests
    Inherits MainFormDriver

    Private Sub OpenMatrixMode()
        Press("MENU Menu_11 Menu_15 DATA")
        Assert.Contains("Tap on New button to create a new matrix", dialogs.Seen)
    End Sub

    ''' <summary>New on the first free name, the size on the up-downs, then the cells row by row.</summary>
    Private Sub NewMatrix(ByVal rows As Integer, ByVal cols As Integer, ByVal ParamArray values() As String)
        Press("Matrix_2")
        For i As Integer = 2 To rows
            CType(Ctl("Row_UpDown"), NumericUpDown).UpButton()
        Next
        For i As Integer = 2 To cols
            CType(Ctl("Column_UpDown"), NumericUpDown).UpButton()
        Next
        Press("btnOk")
        For i As Integer = 0 To values.Length - 1
            If i > 0 Then Tap(Grid("C1FlexGrid2"), i \ cols + 1, i Mod cols + 1)
            Press(values(i))
        Next
    End Sub

    Private Sub PickMatrix(ByVal name As String)
        Press("[]")
        Pick(Ctl("lst_Matrix"), name)
    End Sub

    <Fact>
    Public Sub KeyedMatrices_DetAndProduct()
        OpenMatrixMode()
        NewMatrix(2, 2, "1", "2", "3", "4")
        NewMatrix(2, 2, "5", "6", "7", "8")
        Press("Matrix_0 DET")
        PickMatrix("A")
        Press("MID19 =")
        Assert.Equal("det([A])", Ctl("txtVal").Text)
        Assert.Equal("=  -2", Answer())
        Press("CLEAR")
        PickMatrix("A")
        Press("*")
        PickMatrix("B")
        Press("=")
        Assert.True(Ctl("pnl_MatrixResult").Visible)
        Assert.Equal("Size = 2 x 2", Ctl("lbl_ResultSize").Text)
        Assert.Equal("19 22 | 43 50", Cells(Grid("C1FlexGrid4"), 1, 1))
    End Sub

    ''' <summary>
    ''' A copy takes its source's size and cells and joins the strip; Resize opens on that size and
    ''' pads the new row with zeros; Delete on the tapped name removes it and shows its neighbour,
    ''' whose keyed cells are then kept.
    ''' </summary>
    <Fact>
    Public Sub CopyResizeDelete_UpdateTheNameStrip()
        Dim strip As C1.Win.C1FlexGrid.C1FlexGrid = Grid("C1FlexGrid3")
        OpenMatrixMode()
        NewMatrix(2, 2, "1", "2", "3", "4")
        NewMatrix(1, 1)
        Press("Pic_GridLeft Matrix_3")
        Assert.Equal("C", Ctl("cmb_Matrix").Text)
        Press("btnOk")
        Assert.Equal("A B C", Cells(strip, 0, 0))
        Assert.Equal("1 2 | 3 4", Cells(Grid("C1FlexGrid2"), 1, 1))
        Assert.Equal("Size = 2x2", Ctl("Label7").Text)
        Press("Matrix_4")
        Assert.Equal("C", Ctl("cmb_Matrix").Text)
        Assert.Equal(2D, CType(Ctl("Row_UpDown"), NumericUpDown).Value)
        CType(Ctl("Row_UpDown"), NumericUpDown).UpButton()
        Press("btnOk")
        Assert.Equal("1 2 | 3 4 | 0 0", Cells(Grid("C1FlexGrid2"), 1, 1))
        Assert.Equal("Size = 3x2", Ctl("Label7").Text)
        ' The first tap selects B (its cells take the focus), the second leaves it with the strip.
        Tap(strip, 0, 1)
        Tap(strip, 0, 1)
        Press("Matrix_5")
        Assert.Contains("Do you want to delete matrix B", dialogs.Seen)
        Assert.Equal("A C", Cells(strip, 0, 0))
        Assert.Equal("1 2 | 3 4 | 0 0", Cells(Grid("C1FlexGrid2"), 1, 1))
        ' A cell keyed in the shown neighbour is kept when another matrix is shown and it comes back.
        Tap(Grid("C1FlexGrid2"), 1, 1)
        Press("9 Pic_GridLeft Pic_GridRight")
        Assert.Equal("19 2 | 3 4 | 0 0", Cells(Grid("C1FlexGrid2"), 1, 1))
    End Sub

    ''' <summary>With a cell being keyed, the Delete key takes back the last digit, not the matrix.</summary>
    <Fact>
    Public Sub DeleteKey_InACell_IsBackspace()
        OpenMatrixMode()
        NewMatrix(1, 1, "1")
        Press("2 Matrix_5")
        Assert.Equal("1", Cells(Grid("C1FlexGrid2"), 1, 1))
        Assert.Equal("A", Cells(Grid("C1FlexGrid3"), 0, 0))
        Assert.DoesNotContain("Do you want to delete matrix A", dialogs.Seen)
    End Sub
End Class
