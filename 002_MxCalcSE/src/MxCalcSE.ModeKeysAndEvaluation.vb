' Handles the calculator's mode-specific key presses and its equals key. Each click handler sets
' the shared Category and inserts text at the caret in txtVal, picking the shifted or plain text
' from the shared _Shift flag. The shift handlers flip _Shift and redraw the function buttons.
' EqualTo_Click uses Category to choose an evaluation path: Search_E checks exponent syntax,
' Parse_Exp runs MyParser, Show_Label formats the number, and Populate_DisplayValues files the
' entry into that category's history array. Show_Tip draws the argument hint for the call still
' open at the caret, and Set_Location_Tip lays out the tip panel for the current device and
' orientation.
Imports DotNetMatrix

Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
    ''' <summary>
    ''' Shows Pnl_Tip and positions its controls for the current device and orientation, then hides
    ''' the other panels so only one input panel is visible at a time.
    ''' </summary>
    Private Sub Set_Location_Tip()
        Pnl_Tip.Visible = True
        ' When Device_Type is 1, bool_Ptrt chooses the wide layout or the narrow 78-pixel column.
        ' A Device_Type of 2 always gets the wide layout, but with Tipbtn(2) in place of
        ' Tipbtn(1). Any other value leaves the layout unchanged, though the other panels are
        ' still hidden below.
        Select Case Device_Type
            Case 1
                If bool_Ptrt = True Then
                    Pnl_Tip.Top = 42
                    Pnl_Tip.Left = 0
                    Pnl_Tip.Height = 82
                    Pnl_Tip.Width = 240
                    txt_Person.Width = 148
                    txt_Person.Top = 18
                    txt_Person.Left = 6
                    txt_Percent.Width = 148
                    txt_Percent.Top = 58
                    txt_Percent.Left = 6
                    lbl_Person.Top = 2
                    lbl_Person.Left = 6
                    lbl_Percent.Top = 42
                    lbl_Percent.Left = 6
                    Tipbtn(0).Visible = True
                    Tipbtn(1).Visible = True
                    Tipbtn(2).Visible = False
                    Tipbtn(0).Top = 14
                    Tipbtn(0).Left = 158
                    Tipbtn(1).Top = 125
                    Tipbtn(1).Left = 51
                    ' pbtn(17) is sent back and the tip button brought forward, so the tip button
                    ' draws on top where the two overlap.
                    pbtn(17).SendToBack()
                    Tipbtn(1).BringToFront()
                Else
                    Pnl_Tip.Bounds = New System.Drawing.Rectangle(238, 72, 78, 140)
                    txt_Person.Width = 78
                    txt_Person.Top = 17
                    txt_Person.Left = 0
                    txt_Percent.Width = 78
                    txt_Percent.Top = 58
                    txt_Percent.Left = 0
                    lbl_Person.Top = 2
                    lbl_Person.Left = 0
                    lbl_Percent.Top = 42
                    lbl_Percent.Left = 0
                    Tipbtn(0).Visible = False
                    Tipbtn(1).Visible = True
                    Tipbtn(2).Visible = False
                    Tipbtn(1).Top = 45
                    Tipbtn(1).Left = 51
                    pbtn(17).SendToBack()
                    Tipbtn(1).BringToFront()
                End If
            Case 2
                Pnl_Tip.Top = 42
                Pnl_Tip.Left = 0
                Pnl_Tip.Height = 82
                Pnl_Tip.Width = 240
                txt_Person.Width = 148
                txt_Person.Top = 18
                txt_Person.Left = 6
                txt_Percent.Width = 148
                txt_Percent.Top = 58
                txt_Percent.Left = 6
                lbl_Person.Top = 2
                lbl_Person.Left = 6
                lbl_Percent.Top = 42
                lbl_Percent.Left = 6
                Tipbtn(0).Visible = True
                Tipbtn(1).Visible = False
                Tipbtn(2).Visible = True
                Tipbtn(0).Top = 14
                Tipbtn(0).Left = 158
                Tipbtn(2).Top = 124
                Tipbtn(2).Left = 51
                pbtn(17).SendToBack()
                Tipbtn(2).BringToFront()
        End Select
        ' Panel_Unit may not have been created yet, so it is null-checked before it is hidden. The
        ' other panels are hidden without a check.
        Panel3.Visible = False
        If (Not Panel_Unit Is Nothing) Then
            Panel_Unit.Visible = False
        End If
        PnlStatistics.Visible = False
        PanelInput.Visible = False
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Toggles the statistics keypad between plain and shifted states. The buttons are redrawn
    ''' before _Shift is flipped, so the drawing call sees the state being left.
    ''' </summary>
    Private Sub Stats_Shift_Click()
        ' Each label joins a plain and a shifted function with an underscore. Statistics_Click
        ' matches on these same strings, so a label here must change together with its Case there.
        Dim arr_Shift() As String = {"SD_SSD", "MEAN_MEDIAN", "SUMX_SUMX2", "AVD_MD", "DSQ_GM", _
            "MIN_MAX", "FACT_N", "NZ_nCr", "Z_nPr", _
            "SHIFT", "DATA", "COMMA"}
        ' The two states differ only in the second argument passed to the drawing routine: 406
        ' when shift is being turned on, 325 when it is turned off.
        If _Shift = False Then
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 406, 38, 26, 4, 43, arr_Shift)
                    Else
                        LandScape_Function_Button(2, 406, 38, 26, 240, 49, arr_Shift)
                    End If
                Case 2
                    Potrait_Function_Button(2, 406, 38, 26, 4, 43, arr_Shift)
            End Select
            _Shift = True
        Else
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 325, 38, 26, 4, 43, arr_Shift)
                    Else
                        LandScape_Function_Button(2, 325, 38, 26, 240, 49, arr_Shift)
                    End If
                Case 2
                    Potrait_Function_Button(2, 325, 38, 26, 4, 43, arr_Shift)
            End Select
            _Shift = False
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Toggles the base-conversion keypad in the same way as Stats_Shift_Click, with 804 and 723 as
    ''' the two second arguments.
    ''' </summary>
    Private Sub BaseConv_Shift_Click()
        Dim arr_Shift() As String = {"and_nand", "or_nor", "xor_mod", "A_not", "B_lsh", _
            "C_rsh", "D_lrt", "E_rrt", "F_cpl", "SHIFT", _
            "BASE", "BIT"}
        If _Shift = False Then
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 804, 38, 26, 4, 43, arr_Shift)
                    Else
                        LandScape_Function_Button(2, 804, 38, 26, 240, 49, arr_Shift)
                    End If
                Case 2
                    Potrait_Function_Button(2, 804, 38, 26, 4, 43, arr_Shift)
            End Select
            _Shift = True
        Else
            Select Case Device_Type
                Case 1
                    If bool_Ptrt Then
                        Potrait_Function_Button(2, 723, 38, 26, 4, 43, arr_Shift)
                    Else
                        LandScape_Function_Button(2, 723, 38, 26, 240, 49, arr_Shift)
                    End If
                Case 2
                    Potrait_Function_Button(2, 723, 38, 26, 4, 43, arr_Shift)
            End Select
            _Shift = False
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Inserts the pressed name plus an opening parenthesis, replacing any selection. Unlike the
    ''' other handlers, it neither focuses txtVal nor shows a tip.
    ''' </summary>
    Private Sub Finance_Click(ByVal btn_txt As String)
        Category = 4
        txtVal.SelectedText = btn_txt & "("
    End Sub
    ''' <summary>
    ''' Handles matrix keys. Any exception hides the result panel instead of propagating.
    ''' </summary>
    Private Sub Matrix_Click(ByVal btn_txt As String)
        Try
            Category = 11
            txtVal.Focus()
            Select Case btn_txt
                ' "[]" shows the created matrices, and "result" toggles the last result panel. If
                ' no result exists yet, "result" does nothing.
                Case "[]"
                    pnl_MatrixResult.Visible = False
                    _Show_Matrix_Created()
                Case "result"
                    If pnl_MatrixResult.Visible Then
                        pnl_MatrixResult.Visible = False
                    Else
                        If Result_Matrix Is Nothing Then Exit Sub
                        pnl_MatrixResult.Visible = True
                        ' Sizes come from the upper bounds plus one. For example, a 2 by 3 result
                        ' has bounds 1 and 2 and is labelled "Size = 2 x 3".
                        Display_ResultMatrix(Result_Matrix, Result_Matrix.GetUpperBound(0) + 1, Result_Matrix.GetUpperBound(1) + 1)
                        lbl_ResultSize.Text = "Size = " & CStr(Result_Matrix.GetUpperBound(0) + 1) & " x " & CStr(Result_Matrix.GetUpperBound(1) + 1)
                        Apply_Style_ResultMatrix()
                    End If
                Case Else
                    pnl_MatrixResult.Visible = False
                    ' Every other matrix key is treated as a function name: an opening parenthesis
                    ' is appended and the argument tip is refreshed.
                    txtVal.SelectedText = btn_txt & "("
                    Show_Tip()
            End Select
        Catch ex As Exception
            pnl_MatrixResult.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Inserts base-conversion operators and digits. Binary operators are padded with spaces on
    ''' both sides, while unary ones get an opening parenthesis and a tip.
    ''' </summary>
    Private Sub BaseConv_Click(ByVal btn_txt As String)
        Category = 13
        txtVal.Focus()

        Select Case btn_txt
            Case "and_nand"
                If _Shift Then
                    txtVal.SelectedText = " nand "
                Else
                    txtVal.SelectedText = " and "
                End If
            Case "or_nor"
                If _Shift Then
                    txtVal.SelectedText = " nor "
                Else
                    txtVal.SelectedText = " or "
                End If
            Case "xor_mod"
                If _Shift Then
                    txtVal.SelectedText = " mod "
                Else
                    txtVal.SelectedText = " xor "
                End If
            ' Without shift, the letter keys insert A to F only when tbase is 2; otherwise the
            ' press inserts nothing.
            Case "A_not"
                If _Shift Then
                    txtVal.SelectedText = "not("
                    Show_Tip()
                Else
                    If tbase = 2 Then txtVal.SelectedText = "A"
                End If
            Case "B_lsh"
                If _Shift Then
                    txtVal.SelectedText = " lsh "
                Else
                    If tbase = 2 Then txtVal.SelectedText = "B"
                End If
            Case "C_rsh"
                If _Shift Then
                    txtVal.SelectedText = " rsh "
                Else
                    If tbase = 2 Then txtVal.SelectedText = "C"
                End If
            Case "D_lrt"
                If _Shift Then
                    txtVal.SelectedText = " lrt "
                Else
                    If tbase = 2 Then txtVal.SelectedText = "D"
                End If
            Case "E_rrt"
                If _Shift Then
                    txtVal.SelectedText = " rrt "
                Else
                    If tbase = 2 Then txtVal.SelectedText = "E"
                End If
            Case "F_cpl"
                If _Shift Then
                    txtVal.SelectedText = "cpl("
                    Show_Tip()
                Else
                    If tbase = 2 Then txtVal.SelectedText = "F"
                End If
            ' BASE and BIT reuse the existing click handlers, passing Nothing as both sender and
            ' event arguments.
            Case "BASE"
                Pic_Angle_Click(Nothing, Nothing)
            Case "BIT"
                Pic_Bit_Click(Nothing, Nothing)
        End Select
    End Sub
    ''' <summary>
    ''' Inserts a statistics function call. Most entries carry the fixed argument X. The last four
    ''' keys insert either a postfix "!" or an open call.
    ''' </summary>
    Private Sub Statistics_Click(ByVal btn_txt As String)
        Category = 5
        txtVal.Focus()
        ' Labels with no Case here, such as SHIFT, DATA and COMMA, insert nothing, but Show_Tip
        ' still runs.
        Select Case btn_txt
            Case "SD_SSD"
                If _Shift Then
                    txtVal.SelectedText = "ssd(X)"
                Else
                    txtVal.SelectedText = "sd(X)"
                End If
            Case "MEAN_MEDIAN"
                If _Shift Then
                    txtVal.SelectedText = "median(X)"
                Else
                    txtVal.SelectedText = "mean(X)"
                End If
            Case "SUMX_SUMX2"
                If _Shift Then
                    txtVal.SelectedText = "sumx2(X)"
                Else
                    txtVal.SelectedText = "sumx(X)"
                End If
            Case "AVD_MD"
                If _Shift Then
                    txtVal.SelectedText = "md(X)"
                Else
                    txtVal.SelectedText = "avd(X)"
                End If
            Case "DSQ_GM"
                If _Shift Then
                    txtVal.SelectedText = "gm(X)"
                Else
                    txtVal.SelectedText = "dsq(X)"
                End If
            Case "MIN_MAX"
                If _Shift Then
                    txtVal.SelectedText = "max(X)"
                Else
                    txtVal.SelectedText = "min(X)"
                End If
            Case "FACT_N"
                If _Shift Then
                    txtVal.SelectedText = "N(X)"
                Else
                    txtVal.SelectedText = "!"
                End If
            Case "NZ_nCr"
                If _Shift Then
                    txtVal.SelectedText = "Norm("
                Else
                    txtVal.SelectedText = "nCr("
                End If
            Case "Z_nPr"
                If _Shift Then
                    txtVal.SelectedText = "InvNorm("
                Else
                    txtVal.SelectedText = "nPr("
                End If
        End Select
        Show_Tip()
    End Sub
    ''' <summary>
    ''' Returns True when the entry has a malformed exponent. It does this by rebuilding the number
    ''' around each "E" and checking that it converts. Matrix entries (Category 11) are never
    ''' checked.
    ''' </summary>
    Private Function Search_E() As Boolean
        Dim BeforeE As String
        Dim AfterE As String
        If Category = 11 Then Return False
        ' With no "E" the split yields one part, so the loop below does not run and the result is
        ' False.
        Dim out() As String = txtVal.Text.Split("E"c)
        ' The loop stops one before the last part, because each part is paired with the part that
        ' follows it.
        For i As Integer = 0 To out.GetUpperBound(0) - 1
            ' An empty part means the text starts with "E" or has two in a row, for example "EE5",
            ' which counts as an error.
            If out(i) = "" Then Return True
            Dim chararray() As Char = out(i).ToCharArray
            Dim nextcharArray() As Char = out(i + 1).ToCharArray
            Dim j As Integer = chararray.GetUpperBound(0)
            ' Walks back from the end of the left part while the characters are digits or the
            ' decimal separator, collecting the mantissa.
            Do While j >= 0
                If IsNumeric(chararray(j)) Or CStr(chararray(j)) = decimalSeparator Then
                    BeforeE = CStr(chararray(j)) & BeforeE
                Else
                    Exit Do
                End If
                j = j - 1
            Loop
            ' Collection starts at index 1 of the right part, so the character right after "E"
            ' (for example a sign) is not added. An empty right part adds nothing.
            For j = 1 To nextcharArray.GetUpperBound(0)
                If IsNumeric(nextcharArray(j)) Or CStr(nextcharArray(j)) = decimalSeparator Then
                    AfterE &= nextcharArray(j)
                Else
                    Exit For
                End If
            Next
            Try
                ' A decimal separator in the exponent is rejected. The conversion must also
                ' succeed: "1.5E+3" is rebuilt as "1.5E3" and passes, while "2E" with nothing
                ' after it fails to convert and is caught as an error.
                If InStr(AfterE, decimalSeparator) = 0 And CDbl(BeforeE & "E" & AfterE) <= Double.MaxValue Then
                Else
                    Return True
                End If
            Catch ex As Exception
                Return True
            End Try
            BeforeE = ""
            AfterE = ""
        Next
        Return False
    End Function
    ''' <summary>
    ''' Evaluates the entry for the current Category. Parse_Exp writes any parser error to
    ''' lbl_Answer and leaves strVal empty, so each "If strVal &lt;&gt; """ guard keeps that message
    ''' from being overwritten.
    ''' </summary>
    Private Sub EqualTo_Click()
        Try
            lbl_Answer.BackColor = Color.White
            Pic_TipTxt.Visible = False
            If Category = 13 Then
                objBase.parse_string(txtVal.Text)
                txtVal.Text = objBase._Convert_SameBase()
                ' Category 13 passes the text through objBase, replaces the entry with the result
                ' of _Convert_SameBase, and evaluates the string from _Convert_TODECIMAL.
                Parse_Exp(objBase._Convert_TODECIMAL(), Angle_Type)
                If strVal <> "" Then
                    ' The formatted result is read back and floored before it is handed to
                    ' _ReturnResult. Floor rounds down, so 7.5 becomes 7 and -7.5 becomes -8.
                    answer = objBase._ReturnResult(Math.Floor(CDbl(Show_Label(strVal))))
                    lbl_Answer.Text = "=  " & answer
                    txtVal.Select(txtVal.Text.Length, 0)
                End If
            ElseIf Category = 1 Or Category = 4 Or Category = 5 _
            Or Category = 2 Or Category = 3 Or Category = 11 Then
                If txtVal.Text = "" Then
                    lbl_Answer.Text = "=  No Input"
                    Exit Sub
                End If
                ' The exponent check runs only on this path, after the empty-input check and
                ' before anything is parsed.
                If Search_E() Then
                    lbl_Answer.Text = "=  Syntax Error"
                    Exit Sub
                End If
                ' The stored statistics data is assigned before parsing, so statistics functions
                ' in the expression see the current data.
                Stat_Data = stack_stats
                Parse_Exp(txtVal.Text, Angle_Type)
                If strVal <> "" Then
                    answer = Show_Label(strVal)
                    lbl_Answer.Text = "=  " & answer
                    txtVal.Select(txtVal.Text.Length, 0)
                End If
            ElseIf Category = 7 Then
                ' Category 7 evaluates whichever of txt_From or txt_To has focus and writes the
                ' formatted value back into that box. Nothing is written to lbl_Answer, and
                ' because the history below has no case 7, nothing is stored.
                If txt_From.Focused Then
                    If txt_From.Text.Length > 0 Then
                        Parse_Exp(txt_From.Text, Angle_Type)
                        If strVal <> "" Then txt_From.Text = Show_Label(strVal)
                    End If
                    txt_From.Focus()
                    txt_From.Select(txt_From.Text.Length, 0)
                ElseIf txt_To.Focused Then
                    If txt_To.Text.Length > 0 Then
                        Parse_Exp(txt_To.Text, Angle_Type)
                        If strVal <> "" Then txt_To.Text = Show_Label(strVal)
                    End If
                    txt_To.Focus()
                    txt_To.Select(txt_To.Text.Length, 0)
                End If

            ElseIf Category = 6 Then
                ' Category 6 evaluates the expression twice. The second pass replaces every "TIP"
                ' with "TIP1", and the two results fill txt_Percent and txt_Person.
                Pnl_Ans.Visible = False
                Dim expression As String = txtVal.Text
                Parse_Exp(expression, Angle_Type)
                txt_Percent.Text = strVal
                Parse_Exp(Replace(expression, "TIP", "TIP1"), Angle_Type)
                txt_Person.Text = strVal
                If txt_Percent.Text.Length > 0 And txt_Person.Text.Length > 0 Then
                    lbl_Answer.Text = ""
                End If
                ' Leaving here skips Populate_DisplayValues, so these entries are not kept in a
                ' history.
                Exit Sub
            End If
            Populate_DisplayValues()
        Catch ex As Exception
            ' Any exception's message is shown as the answer, so one failure does not close the
            ' form.
            lbl_Answer.Text = "=  " & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Shows the argument list of the call still open before the caret in Pic_TipTxt, with the
    ''' argument being typed in bold; hides it when there is none.
    ''' </summary>
    Private Sub Show_Tip()
        ' Only the text before the caret is parsed, so the hint follows the call the caret is
        ' inside.
        Dim entry As String = txtVal.Text.Substring(0, txtVal.SelectionStart)
        parse_tip.ParseTip(entry)
        str_Tip = parse_tip.ArgumentList
        str_High = parse_tip.HightlightArgument
        If str_Tip = "" Then
            Pic_TipTxt.Visible = False
            Exit Sub
        End If
        ' The list is drawn in three parts: up to the highlighted argument, the argument, the rest.
        ' The argument is found between the separators after "(", so "pv" is not matched in "fv".
        Dim parts() As String = {str_Tip, "", ""}
        Dim pos As Integer = str_Tip.IndexOf("(") + 1
        ' For example, with "pmt(rate,nper,pv)" and highlight "pv": pos starts at 4, grows by 5
        ' after "rate" to 9 and by 5 after "nper" to 14. The match then gives the parts
        ' "pmt(rate,nper,", "pv" and ")".
        For Each arg As String In str_Tip.Substring(pos).TrimEnd(")"c).Split(","c)
            If str_High <> "" And Trim(arg) = str_High Then
                ' Adding the match's offset inside arg skips any leading spaces, which Trim
                ' ignored during the comparison. If nothing matches, the whole list is drawn
                ' unbolded.
                pos += arg.IndexOf(str_High)
                parts = New String() {str_Tip.Substring(0, pos), str_High, str_Tip.Substring(pos + str_High.Length)}
                Exit For
            End If
            pos += arg.Length + 1
        Next
        Dim bmp As New Bitmap(Pic_TipTxt.Width, Pic_TipTxt.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt() As Font = {Pic_TipTxt.Font, New Font(Pic_TipTxt.Font, FontStyle.Bold), Pic_TipTxt.Font}
        Dim x As Single = 1
        g.Clear(Color.LightYellow)
        For i As Integer = 0 To 2
            g.DrawString(parts(i), fnt(i), Brushes.Black, x, 1, StringFormat.GenericTypographic)
            ' Each part is drawn where the previous one ended. Both drawing and measuring use
            ' GenericTypographic, so the bold segment sits flush against its neighbours.
            x += g.MeasureString(parts(i), fnt(i), PointF.Empty, StringFormat.GenericTypographic).Width
        Next
        g.DrawRectangle(Pens.Black, 0, 0, bmp.Width - 1, bmp.Height - 1)
        g.Dispose()
        ' The previous bitmap is disposed before it is replaced, so repeated key presses do not
        ' accumulate images.
        If Not Pic_TipTxt.Image Is Nothing Then Pic_TipTxt.Image.Dispose()
        Pic_TipTxt.Image = bmp
        Pic_TipTxt.Visible = True
        Pic_TipTxt.BringToFront()
    End Sub
    ''' <summary>
    ''' Stores the evaluated entry in the history array for the current Category. Categories 6 and 7
    ''' have no array.
    ''' </summary>
    Private Sub Populate_DisplayValues()
        Select Case Category
            Case 1, 2, 3
                ' Shifts the later slots, then stores the entry at curr_mem. The loop runs
                ' downward so each slot is copied before it is overwritten. Index 4 is the highest
                ' slot written, so each history array needs at least five elements.
                For i As Integer = 4 To curr_mem + 1 Step -1
                    arr_Math(i) = arr_Math(i - 1)
                Next
                ' For example, with curr_mem = 2, slot 4 takes slot 3 and slot 3 takes slot 2,
                ' then slot 2 gets the entry. Whatever was in slot 4 is lost. With curr_mem = 4
                ' the loop does not run and slot 4 is simply overwritten.
                arr_Math(curr_mem) = txtVal.Text
            Case 13
                For i As Integer = 4 To curr_mem + 1 Step -1
                    arr_BConv(i) = arr_BConv(i - 1)
                Next
                arr_BConv(curr_mem) = txtVal.Text
            Case 4
                For i As Integer = 4 To curr_mem + 1 Step -1
                    arr_Fin(i) = arr_Fin(i - 1)
                Next
                arr_Fin(curr_mem) = txtVal.Text
            Case 5
                For i As Integer = 4 To curr_mem + 1 Step -1
                    arr_Stats(i) = arr_Stats(i - 1)
                Next
                arr_Stats(curr_mem) = txtVal.Text
            Case 11
                For i As Integer = 4 To curr_mem + 1 Step -1
                    arr_Matrix(i) = arr_Matrix(i - 1)
                Next
                arr_Matrix(curr_mem) = txtVal.Text
        End Select
    End Sub

    ''' <summary>
    ''' Evaluates an expression with the given angle setting. A scalar result goes into strVal as
    ''' text. A matrix result is shown in the result panel and leaves strVal empty.
    ''' </summary>
    Private Sub Parse_Exp(ByVal str As String, ByVal shrt As Short)
        Dim mat2 As matrix2
        ' Both outputs are reset first, so a failed or matrix result never leaves the previous
        ' value in strVal.
        MyParser.gObjectType = ""
        strVal = ""
        Dim obj As Object = MyParser.ParseExpression(str, shrt)
        ' Errors are signalled through ParserErrorString rather than by an exception; the message
        ' is shown and the focus restored.
        If ParserErrorString <> "" Then
            lbl_Answer.Text = "=  " & ParserErrorString
            txt_focus()
        Else
            If TypeOf obj Is wDouble Then
                Dim dblObj As wDouble = CType(obj, wDouble)
                strVal = CStr(dblObj.value)
            End If

            If TypeOf obj Is matrix2 Then
                Pnl_Ans.Visible = False
                mat2 = CType(obj, matrix2)
                Result_Matrix = mat2.Get_Result
                Dim pt As Point
                pt.X = Result_Matrix.GetUpperBound(0) + 1
                pt.Y = Result_Matrix.GetUpperBound(1) + 1
                ' The result is registered under "Ans" with its size, rows in X and columns in Y,
                ' so later expressions can refer to it.
                CmbMatrix.Item("Ans") = pt
                pnl_MatrixResult.Visible = True
                Display_ResultMatrix(Result_Matrix, Result_Matrix.GetUpperBound(0) + 1, Result_Matrix.GetUpperBound(1) + 1)
                lbl_ResultSize.Text = "Size = " & CStr(Result_Matrix.GetUpperBound(0) + 1) & " x " & CStr(Result_Matrix.GetUpperBound(1) + 1)
                Apply_Style_ResultMatrix()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Formats a numeric string for display according to Dec_Type and DecP. Text that fails to
    ''' convert is shown as "0".
    ''' </summary>
    Function Show_Label(ByVal str As String) As String
        Try
            Dim num As Double = Convert.ToDouble(str)
            Dim DecP2 As Integer = DecP
            ' In fixed-decimal mode, the number of decimals is capped so that integer digits plus
            ' decimals do not exceed 10. For 12345.678 with DecP 8, there are 5 integer digits, so
            ' DecP drops to 5 and the output is "12345.67800".
            If Dec_Type = 1 Then
                If (Decimal_Position(num) - 1) <= 10 Then
                    If DecP > (10 - (Decimal_Position(num) - 1)) Then
                        DecP = (10 - (Decimal_Position(num) - 1))
                    End If
                End If
            End If
            ' A new culture object is built so its number format can be changed. Its group
            ' separator is cleared so large results show no thousands separators.
            Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, False).NumberFormat()
            nfi.NumberDecimalDigits = DecP
            nfi.NumberGroupSeparator = ""

            Dim strOutput As String
            If Dec_Type = 2 Then
                strOutput = num.ToString("E9")
            ElseIf Dec_Type = 1 Then
                ' Values whose default text is already exponential are shown in exponent form with
                ' DecP digits instead of fixed-point.
                If InStr(CStr(num), "E") <> 0 Then
                    strOutput = num.ToString("E" & DecP)
                Else
                    strOutput = num.ToString("F", nfi)
                End If
            Else
                strOutput = str
            End If
            ' DecP is a shared setting, so the cap applied above is undone here and does not carry
            ' over to the next display.
            DecP = DecP2
            Return strOutput
        Catch ex As Exception
            Return CStr(0)
        End Try
    End Function
    ''' <summary>
    ''' Returns the 1-based position of the decimal separator in the absolute value's text, or its
    ''' length plus one when there is none. Subtracting one gives the integer digit count: 42 gives
    ''' 3, and -3.5 gives 2 because the sign is not counted.
    ''' </summary>
    Function Decimal_Position(ByVal dbl As Double) As Integer
        If InStr(CStr(dbl), decimalSeparator) <> 0 Then
            Return InStr(CStr(Math.Abs(dbl)), decimalSeparator)
        Else
            Return Len(CStr(Math.Abs(dbl))) + 1
        End If
    End Function
    ''' <summary>
    ''' Opens a new loan form and hides this one, keeping a reference to the new form in objLoan.
    ''' </summary>
    Private Sub Loan_Click()
        objLoan = New frmloan
        objLoan.Show()
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Opens a new mortgage form and hides this one, keeping a reference to the new form in
    ''' objAmort.
    ''' </summary>
    Private Sub Amort_Click()
        objAmort = New frmmortgage
        objAmort.Show()
        Me.Hide()
    End Sub

End Class
