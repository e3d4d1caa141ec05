Imports System.Collections.Generic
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

    ''' <summary>Each "=" puts its entry first in the history, so the memory key then shows the one before.</summary>
    <Fact>
    Public Sub History_KeepsTheEntryBefore()
        Mode("Menu_0")
        Press("1 + 1 = CLEAR 2 + 2 = Pic_Mem")
        Assert.Equal("1+1", Ctl("txtVal").Text)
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
        ' A second decimal point is no token: the hint stays away and the keys go on.
        Press("2 . . 3")
        Assert.False(Ctl("Pic_TipTxt").Visible)
        Assert.EndsWith("2..3", Ctl("txtVal").Text)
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
    <InlineData(0, 0, "1 - 2 5 5 - 2 5 5 =", "3")>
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

    ''' <summary>Picks Calculate (MenuItem1) on the loan or amortisation window.</summary>
    Private Sub Calculate(ByVal window As Form)
        CType(window.GetType().GetProperty("MenuItem1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(window), MenuItem).PerformClick()
    End Sub

    ''' <summary>LOAN: 10000 at 12 % for a year is paid off in month 12, which is listed and counted.</summary>
    <Fact>
    Public Sub Loan_ListsAndCountsThePayoffMonth()
        Mode("Menu_4")
        Press("LOAN")
        Using loan As Form = Global_("objLoan")
            Ctl(loan, "txtprincipal").Text = "10000"
            Ctl(loan, "txtinterest").Text = "12"
            Ctl(loan, "txtyears").Text = "1"
            Calculate(loan)
            Dim table As DataTable = CType(Ctl(loan, "DataGrid1"), DataGrid).DataSource
            Assert.Equal({12, 12}, {table.Rows.Count, table.Rows(11)(0)})
            Assert.Equal("661.86", Ctl(loan, "txtint").Text)
            ' Without interest the principal is paid in equal parts, one a month.
            Ctl(loan, "txtprincipal").Text = "1200"
            Ctl(loan, "txtinterest").Text = "0"
            Calculate(loan)
            table = CType(Ctl(loan, "DataGrid1"), DataGrid).DataSource
            Assert.Equal({"100", "12"}, {Ctl(loan, "txtpay").Text, CStr(table.Rows.Count)})
            ' A year and a half is 18 months, and a term of no months lists none.
            For Each term As String() In {New String() {"1.5", "66.67", "18"}, New String() {"0", "0", "0"}}
                Ctl(loan, "txtyears").Text = term(0)
                Calculate(loan)
                table = CType(Ctl(loan, "DataGrid1"), DataGrid).DataSource
                Assert.Equal({term(1), term(2)}, {Ctl(loan, "txtpay").Text, CStr(table.Rows.Count)})
            Next
        End Using
    End Sub

    ''' <summary>AMORT: a term of a year and a half at 12 periods a year is 18 periods.</summary>
    <Fact>
    Public Sub Amortization_TakesAFractionalTerm()
        Mode("Menu_4")
        Press("AMORT")
        Using amort As Form = Global_("objAmort")
            For Each box As String() In {New String() {"txtloanamount", "1800"}, New String() {"txtrate", "12"}, New String() {"txtterm", "1.5"}, New String() {"txtperiods", "12"}, New String() {"txtextra", "0"}, New String() {"txtescrow", "0"}}
                Ctl(amort, box(0)).Text = box(1)
            Next
            Calculate(amort)
            Assert.Equal(18, CType(CType(Ctl(amort, "mflgrid"), DataGrid).DataSource, DataTable).Rows.Count)
        End Using
    End Sub

    ''' <summary>Keys equations of this kind into the solver and solves them; the results as "x y z".</summary>
    Private Function Solve(ByVal kind As String, ByVal keys As String) As String
        Mode("Menu_8")
        Using solver As Form = Global_("obj_Solver")
            Press(solver, "_lst")
            Pick(Ctl(solver, "lst_Functions"), kind)
            Press(solver, keys & " btn_1")
            Return (Ctl(solver, "txt_RX").Text & " " & Ctl(solver, "txt_RY").Text & " " & Ctl(solver, "txt_RZ").Text).Trim()
        End Using
    End Function

    ''' <summary>The solver's two linear equations where the first has no x: 0x+2y=4, x+y=5.</summary>
    <Fact>
    Public Sub Solver_TwoLinearEquations_FirstWithoutX()
        Assert.Equal("3 2", Solve("Quadratic Simultaneous", "txt_X1 0 txt_Y1 2 txt_E1 4 txt_X2 1 txt_Y2 1 txt_E2 5"))
    End Sub

    ''' <summary>Three linear equations where only the third has an x: y+z=3, 2y+z=4, x+y+z=6.</summary>
    <Fact>
    Public Sub Solver_ThreeLinearEquations_OnlyTheLastWithX()
        Assert.Equal("3 1 2", Solve("Cubic Simultaneous", "txt_X1 0 txt_Y1 1 txt_Z1 1 txt_E1 3 txt_X2 0 txt_Y2 2 txt_Z2 1 txt_E2 4 txt_X3 1 txt_Y3 1 txt_Z3 1 txt_E3 6"))
    End Sub

    ''' <summary>The form's factorial: 0! is 1, and 13! is past the Integer range.</summary>
    <Fact>
    Public Sub Factorial_OfZeroAndOfThirteen()
        Assert.Equal({1D, 6227020800D}, {f.fact(0), f.fact(13)})
    End Sub

    ''' <summary>The Up arrow, when the window holds the focus, turns from math to trigonometry.</summary>
    <Fact>
    Public Sub UpArrow_TurnsToTheNextMode()
        Mode("Menu_0")
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        wndProc.Invoke(f, New Object() {Message.Create(f.Handle, &H100, New IntPtr(Keys.Up), IntPtr.Zero)})
        Assert.Equal(2, Global_("Category"))
        Assert.NotNull(FindKey(f, "sin("))
    End Sub

    ''' <summary>At 32 bits a value with its top bit set keeps it through every base and "=".</summary>
    <Fact>
    Public Sub BaseConversionAt32Bits_KeepsTheTopBit()
        Mode("Menu_16")
        Do Until Global_("tbit") = 2
            Press("BIT")
        Loop
        Do Until Global_("tbase") = 2
            Press("BASE")
        Loop
        Ctl("txtVal").Text = "FFFFFFFF"
        Dim shown As New List(Of String)
        For i As Integer = 1 To 4
            Press("BASE")
            shown.Add(Ctl("txtVal").Text)
        Next
        Assert.Equal({"37777777777", "4294967295", New String("1"c, 32), "FFFFFFFF"}, shown)
        Press("=")
        Assert.Equal("=  FFFFFFFF", Answer())
    End Sub

    ''' <summary>A tap on the answer line puts it away, uncovering the status boxes under it.</summary>
    <Fact>
    Public Sub TapOnTheAnswer_HidesIt()
        Mode("Menu_0")
        Press("2 + 3 =")
        Assert.True(Ctl("Pnl_Ans").Visible)
        Press("lbl_Answer")
        Assert.False(Ctl("Pnl_Ans").Visible)
    End Sub

    ''' <summary>The answer line draws its text in the device's font, not only holds it.</summary>
    <Fact>
    Public Sub AnswerLine_DrawsTheAnswer()
        Mode("Menu_0")
        Press("2 + 3 * 4 ^ 2 =")
        Dim lbl As Control = Ctl("lbl_Answer")
        Dim inked As Integer = 0
        Using bmp As New Bitmap(lbl.Width, lbl.Height)
            lbl.DrawToBitmap(bmp, New Rectangle(0, 0, lbl.Width, lbl.Height))
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).ToArgb() <> lbl.BackColor.ToArgb() Then inked += 1
                Next
            Next
        End Using
        Assert.True(inked > 20, inked & " pixels drawn")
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
