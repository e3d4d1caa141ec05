Imports System.IO
Imports System.Reflection
Imports Calc = MxCalcSE.MxCalcSE

Public Class StatisticsTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.GetDirectoryName(GetType(Calc).Assembly.Location)
    Private ReadOnly saved As String = File.ReadAllText(Path.Combine(dir, "MxCalcData.xml"))
    Private ReadOnly dialogs As New DialogHelper()
    Private f As Calc

    Public Sub New()
        f = New Calc With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .Size = New Size(240, 294)}
        f.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
        dialogs.Dispose()
        File.WriteAllText(Path.Combine(dir, "MxCalcData.xml"), saved)
    End Sub

    ''' <summary>A control of the form by its field name (the designer names none).</summary>
    Friend Function Ctl(ByVal name As String) As Control
        Return GetType(Calc).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    Friend Function Edit() As TextBox
        Return Ctl("txt_flexEdit")
    End Function

    ''' <summary>Clicks, in order, the visible keys with these command ids or the controls with these field names.</summary>
    Friend Sub Press(ByVal keys As String)
        For Each key As String In keys.Split(" "c)
            Dim c As Control = FindKey(f, key)
            If c Is Nothing AndAlso GetType(Calc).GetProperty(key, BindingFlags.Instance Or BindingFlags.NonPublic) IsNot Nothing Then c = Ctl(key)
            Assert.True(c IsNot Nothing AndAlso c.Visible, "no visible key " & key)
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {EventArgs.Empty})
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>The visible key with this command id, the innermost first (the pads over the keypad).</summary>
    Private Function FindKey(ByVal parent As Control, ByVal key As String) As Control
        For Each c As Control In parent.Controls
            If Not c.Visible Then Continue For
            Dim inner As Control = FindKey(c, key)
            If inner IsNot Nothing Then Return inner
            If TypeOf c Is PictureButton And c.Text = key Then Return c
        Next
        Return Nothing
    End Function

    Friend Sub Tap(ByVal g As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer)
        Threading.Thread.Sleep(510)
        Dim r As Rectangle = g.GetCellRect(row, col)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, New Object() {e})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, New Object() {e})
        Application.DoEvents()
    End Sub

    Sub Dump(ByVal n As String)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(n)
        Dim sb As New System.Text.StringBuilder(n & " " & g.Rows.Count & "x" & g.Cols.Count & " sel " & g.Row & "," & g.Col & ": ")
        For r As Integer = 0 To g.Rows.Count - 1
            For c As Integer = 0 To g.Cols.Count - 1
                sb.Append(CStr(g(r, c)) & " ")
            Next
            sb.Append("| ")
        Next
        Console.WriteLine(sb.ToString())
    End Sub

    Sub Mats()
        Dim m As Global.MxCalcSE._Matrix() = GetType(Calc).Assembly.GetType("MxCalcSE.Module2").GetField("Matrix1").GetValue(Nothing)
        For Each x As Global.MxCalcSE._Matrix In m
            If x Is Nothing Then Continue For
            Dim a(,) As Double = x.Create_NewMatrix
            Console.Write(x.Matrix_Name & " " & x.Matrix_size.ToString() & ": ")
            For Each v As Double In a
                Console.Write(v & " ")
            Next
            Console.WriteLine()
        Next
    End Sub

    Sub Trace(ByVal g As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim p = Sub(n As String) Console.WriteLine(n & " row/col " & g.Row & "," & g.Col & " sel " & g.RowSel & "," & g.ColSel & " (2,1)=" & CStr(g(2, 1)) & " edit '" & Edit().Text & "'" & Environment.StackTrace.Split(ChrW(10))(4))
        AddHandler g.BeforeSelChange, Sub() p("BeforeSel")
        AddHandler g.AfterSelChange, Sub() p("AfterSel")
        AddHandler g.BeforeScroll, Sub() p("BeforeScroll")
        AddHandler g.AfterScroll, Sub() p("AfterScroll")
        AddHandler g.SelChange, Sub() p("SelChange")
        AddHandler Edit().TextChanged, Sub() p("TextChanged")
    End Sub

    <Fact>
    Public Sub ExploreMatrix()
        Press("MENU Menu_11 Menu_15 DATA")
        Console.WriteLine("seen: " & String.Join("|", dialogs.Seen.ToArray()))
        Press("Matrix_2")
        Dim cmb As ComboBox = Ctl("cmb_Matrix")
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " cmb '" & cmb.Text & "' n " & cmb.Items.Count)
        CType(Ctl("Row_UpDown"), NumericUpDown).UpButton()
        CType(Ctl("Column_UpDown"), NumericUpDown).UpButton()
        Press("btnOk")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2")
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Ctl("C1FlexGrid2")
        Console.WriteLine("edit vis " & Edit().Visible & " '" & Edit().Text & "' " & CStr(Ctl("Label7").Text))
        Press("1") : Tap(g, 1, 2) : Press("2") : Dump("C1FlexGrid2") : Tap(g, 2, 1) : Dump("C1FlexGrid2") : Press("3") : Dump("C1FlexGrid2") : Tap(g, 2, 2) : Dump("C1FlexGrid2") : Press("4")
        Dump("C1FlexGrid2") : Mats()
        Press("Matrix_2")
        Mats()
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " cmb '" & cmb.Text & "' n " & cmb.Items.Count)
        CType(Ctl("Row_UpDown"), NumericUpDown).UpButton()
        CType(Ctl("Column_UpDown"), NumericUpDown).UpButton()
        Press("btnOk")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2")
        Press("5") : Tap(g, 1, 2) : Press("6") : Tap(g, 2, 1) : Press("7") : Tap(g, 2, 2) : Press("8")
        Dump("C1FlexGrid2")
        Press("Pic_GridLeft")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2")
        Press("Matrix_0")
        Press("DET []")
        Dim lst As ListBox = Ctl("lst_Matrix")
        Console.WriteLine("lst vis " & lst.Visible & " n " & lst.Items.Count & " sel " & lst.SelectedIndex)
        lst.SelectedIndex = 0
        Press("MID19 =")
        Console.WriteLine("txt '" & Ctl("txtVal").Text & "' ans '" & Ctl("lbl_Answer").Text & "'")
        Press("CLEAR []")
        lst.SelectedIndex = 0
        Press("*")
        Press("[]")
        lst.SelectedIndex = 1
        Press("=")
        Console.WriteLine("txt '" & Ctl("txtVal").Text & "' ans '" & Ctl("lbl_Answer").Text & "' res " & Ctl("pnl_MatrixResult").Visible & " " & Ctl("lbl_ResultSize").Text)
        Dump("C1FlexGrid4")
        Press("Button1")
        Press("DATA Matrix_4")
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " cmb '" & cmb.Text & "' n " & cmb.Items.Count & " rows " & CType(Ctl("Row_UpDown"), NumericUpDown).Value)
        CType(Ctl("Row_UpDown"), NumericUpDown).UpButton()
        Press("btnOk")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2") : Console.WriteLine(Ctl("Label7").Text) : Mats()
        Press("Matrix_3")
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " cmb '" & cmb.Text & "' n " & cmb.Items.Count & " rows " & CType(Ctl("Row_UpDown"), NumericUpDown).Value)
        Press("btnOk")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2") : Console.WriteLine(Ctl("Label7").Text) : Mats()
        Dim strip As C1.Win.C1FlexGrid.C1FlexGrid = Ctl("C1FlexGrid3")
        Tap(strip, 0, 2)
        Console.WriteLine("strip focused " & strip.Focused)
        Press("Matrix_5")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2") : Console.WriteLine(Ctl("Label7").Text) : Mats()
        Tap(strip, 0, 0)
        Tap(strip, 0, 0)
        Console.WriteLine("strip focused " & strip.Focused)
        Press("Matrix_5")
        Dump("C1FlexGrid3") : Dump("C1FlexGrid2") : Console.WriteLine(Ctl("Label7").Text) : Mats()
        Console.WriteLine("seen: " & String.Join("|", dialogs.Seen.ToArray()))
    End Sub

    <Fact>
    Public Sub Explore()
        Press("MENU Menu_3 DATA")
        Console.WriteLine("seen: " & String.Join("|", dialogs.Seen.ToArray()))
        Press("Stats_1")
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " tb " & Ctl("TextBox1").Visible & " '" & Ctl("TextBox1").Text & "'")
        Press("8")
        Console.WriteLine("panel " & Ctl("PanelInput").Visible & " tb " & Ctl("TextBox1").Visible & " '" & Ctl("TextBox1").Text & "'")
        Press("btnOk")
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Ctl("C1FlexGrid1")
        Console.WriteLine("rows " & g.Rows.Count & " cols " & g.Cols.Count & " sel " & g.Row & "," & g.Col & " edit vis " & Edit().Visible & " '" & Edit().Text & "'")
        Dim vals() As String = {"2", "4", "4", "4", "5", "5", "7", "9"}
        For i As Integer = 0 To 7
            g.Select(i + 1, 2)
            Press(vals(i))
            Console.WriteLine("row " & (i + 1) & " edit '" & Edit().Text & "' cell '" & CStr(g(i + 1, 2)) & "'")
        Next
        Press("Stats_0 SD_SSD =")
        Console.WriteLine("txt '" & Ctl("txtVal").Text & "' ans '" & Ctl("lbl_Answer").Text & "'")
        Console.WriteLine("seen: " & String.Join("|", dialogs.Seen.ToArray()))
    End Sub
End Class
