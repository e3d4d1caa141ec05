Imports System.Reflection
Imports Calc = MxCalcSE.MxCalcSE

''' <summary>
''' The calculator's "=" in each mode, keyed in on the keypad as a user would, then the
''' evaluator's error messages as lbl_Answer shows them.
''' </summary>
Public Class ExpressionTests
    Inherits MainFormDriver

    ''' <summary>Opens a mode from the menu (Menu_n); Menu_11 turns to the menu's second page.</summary>
    Private Sub Mode(ByVal menu As String)
        Press("MENU")
        If FindKey(f, menu) Is Nothing Then Press("Menu_11")
        Press(menu)
    End Sub

    Private Function Shown(ByVal value As Double) As String
        Return "=  " & f.Show_Label(CStr(value))
    End Function

    <Theory>
    <InlineData("2 + 3 * 4 ^ 2 =", 50)>
    <InlineData("sqrt( 1 6 MID19 =", 4)>
    <InlineData("5 ! =", 120)>
    <InlineData("2 MID16 3 / 4 =", 500)>
    Public Sub MathKeys(ByVal keys As String, ByVal expected As Double)
        Mode("Menu_0")
        Press(keys)
        Assert.Equal(Shown(expected), Answer())
    End Sub

    <Fact>
    Public Sub TrigInEachAngleMode()
        Mode("Menu_1")
        Do Until Global_("Angle_Type") = 0
            Press("Pic_Angle")
        Loop
        Press("sin( 3 0 MID19 =")
        Assert.Equal(Shown(0.5), Answer())
        Press("Pic_Angle =")
        Assert.Equal(Shown(Math.Sin(30)), Answer())
        Press("Pic_Angle =")
        Assert.Equal(Shown(Math.Round(Math.Sin(30 * Math.PI / 200), 15)), Answer())
    End Sub

    <Fact>
    Public Sub HyperbolicTakesTheAngleMode()
        Mode("Menu_2")
        Do Until Global_("Angle_Type") = 0
            Press("Pic_Angle")
        Loop
        Press("sinh( 1 8 0 MID19 =")
        Assert.Equal(Shown(Math.Sinh(Math.PI)), Answer())
    End Sub

    <Fact>
    Public Sub FinanceWithCommaBetweenArguments()
        Mode("Menu_4")
        Press("PMT( 0 . 0 1 COMMA 1 2 COMMA 1 0 0 0 MID19 =")
        Assert.Equal(Shown(Financial.Pmt(0.01, 12, 1000)), Answer())
    End Sub

    <Fact>
    Public Sub FunctionHintFollowsTheArgument()
        Mode("Menu_4")
        Press("PV(")
        Assert.True(Ctl("Pic_TipTxt").Visible)
        Assert.Equal("pv(rate,nper,pmt,fv,beg/end)", GetType(Calc).GetField("str_Tip", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
        Press("5 COMMA")
        Assert.Equal("nper", GetType(Calc).GetField("str_High", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
        Press("1 MID19")
        Assert.False(Ctl("Pic_TipTxt").Visible)
    End Sub

    <Fact>
    Public Sub StatisticsOverTheData()
        Mode("Menu_3")
        Global_("stack_stats") = New Double() {2, 4, 4, 4, 5, 5, 7, 9}
        Press("SD_SSD =")
        Assert.Equal(Shown(2), Answer())
    End Sub

    <Fact>
    Public Sub TipFillsBothBoxes()
        Mode("Menu_5")
        Press("2 Tip_Comma 1 5 Tip_Comma 5 0 MID19 =")
        Assert.Equal("28.75", Ctl("txt_Percent").Text)
        Assert.Equal("7.5", Ctl("txt_Person").Text)
    End Sub

    <Theory>
    <InlineData(1, 0, "1 1 0 0 and_nand 1 0 1 0 =", "1000")>
    <InlineData(2, 0, "SHIFT A_not 5 MID19 =", "FA")>
    <InlineData(0, 1, "SHIFT 3 B_lsh 4 =", "48")>
    Public Sub BaseConversionOperators(ByVal base As Integer, ByVal bit As Integer, ByVal keys As String, ByVal expected As String)
        Mode("Menu_16")
        Do Until Global_("tbase") = base
            Press("BASE")
        Loop
        Do Until Global_("tbit") = bit
            Press("BIT")
        Loop
        Press(keys)
        Assert.Equal("=  " & expected, Answer())
    End Sub

    <Fact>
    Public Sub MatrixProductInTheResultGrid()
        Dim a As New Global.MxCalcSE._Matrix With {.Matrix_Name = "A", .Matrix_size = New Point(1, 1)}
        a.Create_NewMatrix = New Double(,) {{2, 1}, {4, 3}}
        Dim b As New Global.MxCalcSE._Matrix With {.Matrix_Name = "B", .Matrix_size = New Point(1, 1)}
        b.Create_NewMatrix = New Double(,) {{1, 2}, {0, 1}}
        Mode("Menu_15")
        Global_("Matrix1") = New Global.MxCalcSE._Matrix() {a, b}
        Ctl("txtVal").Text = "[A]*2[B]"
        Press("=")
        Assert.Equal(New Double(,) {{4, 10}, {8, 22}}, CType(Global_("Result_Matrix"), Double(,)))
        Assert.Equal("Size = 2 x 2", Ctl("lbl_ResultSize").Text)
    End Sub

    <Theory>
    <InlineData("", "No Input")>
    <InlineData("2E3", "Syntax Error")>
    <InlineData("1/(2", "')' Expected")>
    <InlineData("1)", "'(' Expected")>
    <InlineData("1/0", "Division by Zero")>
    <InlineData("2*foo(3)", "Unknown Name foo")>
    <InlineData("sqrt(1¸2)", "Wrong Argument Count")>
    <InlineData("1.2.3", "Syntax Error")>
    Public Sub ErrorsShowTheirMessage(ByVal entry As String, ByVal message As String)
        Mode("Menu_0")
        Ctl("txtVal").Text = entry
        Press("=")
        Assert.Equal("=  " & message, Answer())
    End Sub
End Class
