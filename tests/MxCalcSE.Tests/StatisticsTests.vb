''' <summary>
''' Statistics mode (Menu_3) from its keys: DATA opens the data pad, Size sets N, the pad's keys
''' type into the tapped value cell through txt_flexEdit, Back hands the values to the functions.
''' </summary>
Public Class StatisticsTests
    Inherits MainFormDriver

    ''' <summary>Sets N to the count of values on the Size dialog and keys each into its row.</summary>
    Private Sub KeyData(ByVal ParamArray values() As String)
        Press("Stats_1 " & values.Length & " btnOk")
        For i As Integer = 0 To values.Length - 1
            If i > 0 Then Tap(Grid("C1FlexGrid1"), i + 1, 2)
            Press(values(i))
        Next
    End Sub

    <Fact>
    Public Sub KeyedData_GivesSdAndMean()
        Press("MENU Menu_3 DATA")
        Assert.Contains("Tap on Size button to enter data", dialogs.Seen)
        KeyData("2", "4", "4", "4", "5", "5", "7", "9")
        Press("Stats_0 SD_SSD =")
        Assert.Equal("=  2", Answer())
        Press("CLEAR MEAN_MEDIAN =")
        Assert.Equal("=  5", Answer())
    End Sub

    ''' <summary>
    ''' The data stays through a change of mode (saved to the STATISTICS table and loaded again)
    ''' and through a restart, which opens in statistics mode with it.
    ''' </summary>
    <Fact>
    Public Sub Data_KeptAcrossModeChangeAndRestart()
        Press("MENU Menu_3 DATA")
        KeyData("2", "4", "4", "4", "5", "5", "7", "9")
        Press("Stats_0 MENU Menu_0 MENU Menu_3 DATA")
        Assert.Equal("2 | 4 | 4 | 4 | 5 | 5 | 7 | 9", Cells(Grid("C1FlexGrid1"), 1, 2))
        Press("Stats_0")
        Restart()
        Press("CLEAR MEAN_MEDIAN =")
        Assert.Equal("=  5", Answer())
        Press("DATA")
        Assert.Equal("2 | 4 | 4 | 4 | 5 | 5 | 7 | 9", Cells(Grid("C1FlexGrid1"), 1, 2))
    End Sub

    ''' <summary>A smaller N keeps the first values, and the functions see only those.</summary>
    <Fact>
    Public Sub SmallerN_KeepsTheFirstValues()
        Press("MENU Menu_3 DATA")
        KeyData("2", "4", "9")
        Press("Stats_1 2 btnOk")
        Assert.Equal("2 | 4", Cells(Grid("C1FlexGrid1"), 1, 2))
        Press("Stats_0 MEAN_MEDIAN =")
        Assert.Equal("=  3", Answer())
    End Sub

    ''' <summary>The median is the middle of the ordered data; the DATA grid keeps the keyed order.</summary>
    <Fact>
    Public Sub Median_TakesTheMiddleOfTheOrderedData()
        Press("MENU Menu_3 DATA")
        KeyData("9", "2", "4")
        Press("Stats_0 SHIFT MEAN_MEDIAN =")
        Assert.Equal("=  4", Answer())
        Press("DATA")
        Assert.Equal("9 | 2 | 4", Cells(Grid("C1FlexGrid1"), 1, 2))
    End Sub
End Class
