' Sets up the calculator form when it loads and sends every on-screen button press to the matching
' action. The load handler builds 43 picture buttons that share one Click handler. It then loads
' stored data, picks a layout from the form's pixel size and sets the status images from shared
' state fields. Execute chooses what to do from the pressed button's Text: most keys add text to
' the entry box or call a category handler, and all keys except MENU do nothing while the menu
' panel is open. Exponent supplies the text that the exponent key inserts.
Imports System.Math
Imports Nini
Imports System.NumberFormatInfo
Imports DotNetMatrix
Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception ends the load at that point without a message, so bool_Intialize becomes True
    ''' only when every step before it succeeds.
    ''' </summary>
    Private Sub MxCalcSE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Pic_Tip.Visible = False
            ' ReDim to 42 gives 43 slots, 0 to 42; each button starts hidden and raises Execute,
            ' so its Text alone decides what a press does.
            ReDim pbtn(42)
            Dim i As Integer
            For i = 0 To 42
                pbtn(i) = New PictureButton
                Controls.Add(pbtn(i))
                pbtn(i).Visible = False
                AddHandler pbtn(i).Click, AddressOf Execute
            Next
            SipShowIM(0)
            Load_Data()
            ' And binds tighter than Or, so this matches 240 wide by 294 tall or 320 wide by 214
            ' tall; sizes matching neither branch leave Device_Type unchanged and skip both
            ' Load_Images and Square.
            If Me.Height = 294 And Me.Width = 240 Or (Me.Height = 214 And Me.Width = 320) Then
                Me.WindowState = FormWindowState.Normal
                Device_Type = 1
                Load_Images()
            ElseIf Me.Height = 240 And Me.Width = 240 Or (Me.Height = 240 And Me.Width = 214) Or (Me.Height = 214 And Me.Width = 240) Then
                Me.WindowState = FormWindowState.Maximized
                Device_Type = 2
                txtVal.Left = 2
                Pic_Left.Left = 4
                Square()
            End If
            Pic_Left.Image = ImageList2.Images(0)
            Pic_Right.Image = ImageList2.Images(1)
            ' Images are picked by offset into ImageList2, for example curr_mem 0 shows image 16
            ' and Dec_Type 1 shows image 3.
            Pic_Dec.Image = ImageList2.Images(Dec_Type + 2)
            Pic_Mem.Image = ImageList2.Images(curr_mem + 16)
            Pic_Tip.Image = ImageList2.Images(8)
            txtVal.Height = 41
            bool_EqSolve = True
            Set_Display()
            If App_State = Reg_State.Evaluation Then
                ' Remaining uses are 15 minus one less than the stored count, so a count of 3
                ' shows 13; a non-numeric count throws here and the Catch skips the rest of the
                ' load.
                MsgBox("Evaluation Version will Expire After " & 15 - CInt(CDbl(func.Get_Set_Count) - 1) & " Uses. Please Register")
            End If
            bool_Intialize = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Moves the caret to the end of the entry text and stores that position in cur_pos.
    ''' </summary>
    Sub txt_focus()
        txtVal.Focus()
        txtVal.Select(txtVal.Text.Length, 0)
        cur_pos = txtVal.SelectionStart
    End Sub
    Private Sub Execute(ByVal sender As Object, ByVal e As System.EventArgs)
        Pnl_Ans.Visible = False
        ' The menu panel is built only once, guarded by bool_MenuPnl.
        If Not bool_MenuPnl Then Create_Panel()
        Dim pb As PictureButton = CType(sender, PictureButton)
        Try
            ' Button 37's caption is set to the current decimal separator before dispatch, so that
            ' key matches the decimalSeparator case below; any error here is ignored.
            pbtn(37).Text = decimalSeparator
        Catch
        End Try
        Select Case pb.Text
            Case "MENU"
                If Not bool_Menu Then Load_buttons()
                If Not Panel_Menu.Visible Then
                    Panel4.Visible = False
                    Panel_Menu.Visible = True
                    Set_Location_Menu()
                    Panel_Menu.BringToFront()
                Else
                    Panel_Menu.Visible = False
                End If
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "+", "-", "/", "*", decimalSeparator
                If Not Panel_Menu.Visible Then Set_TextValue(pb.Text)
            Case "sqrt(", "recip(", "^", "sqr(", "!", "cube(", "exp(", "log(", "log10(", "log2(", "croot(", "%"
                If Not Panel_Menu.Visible Then Set_TextValue(pb.Text)
            Case "sin(", "cos(", "tan(", "cot(", "sec(", "csc(", "asin(", "acos(", "atan(", "acot(", "asec(", "acsc("
                If Not Panel_Menu.Visible Then Set_TextValue(pb.Text)
            Case "sinh(", "cosh(", "tanh(", "coth(", "sech(", "csch(", "asinh(", "acosh(", "atanh(", "acoth(", "asech(", "acsch("
                If Not Panel_Menu.Visible Then Set_TextValue(pb.Text)
            Case "NPER(", "RATE(", "PV(", "PMT(", "FV(", "PPMT(", "SYD(", "SLN(", "DDB("
                ' Financial keys insert their name in lower case, for example "PMT(" becomes
                ' "pmt(".
                If Not Panel_Menu.Visible Then Set_TextValue(pb.Text.ToLower)
            Case "LOAN"
                If Not Panel_Menu.Visible Then Loan_Click()
            Case "AMORT"
                If Not Panel_Menu.Visible Then Amort_Click()
            Case "SD_SSD", "MEAN_MEDIAN", "SUMX_SUMX2", "AVD_MD", "DSQ_GM", "MIN_MAX", "FACT_N", "NZ_nCr", "Z_nPr"
                If Not Panel_Menu.Visible Then Statistics_Click(pb.Text)
            Case "and_nand", "or_nor", "xor_mod", "A_not", "B_lsh", "C_rsh", "D_lrt", "E_rrt", "F_cpl"
                If Not Panel_Menu.Visible Then BaseConv_Click(pb.Text)
            Case "BASE", "BIT"
                If Not Panel_Menu.Visible Then BaseConv_Click(pb.Text)
            Case "[]", "RESULT", "DET", "ADJ", "TRA", "INV", "EIGV", "EIGL", "RANK", "FNRM", "SOLV"
                If Not Panel_Menu.Visible Then Matrix_Click(pb.Text.ToLower)
            Case "SHIFT"
                If Not Panel_Menu.Visible Then
                    ' SHIFT has an effect only in category 5 or 13; in other categories the press
                    ' does nothing.
                    If Category = 5 Then
                        Stats_Shift_Click()
                    ElseIf Category = 13 Then
                        BaseConv_Shift_Click()
                    End If
                End If
            Case "DATA"
                If Not Panel_Menu.Visible Then
                    Data_Click()
                    ' The first data cell is selected only when there is data: Val_N above zero
                    ' for category 5, or any columns in C1FlexGrid3 for category 11.
                    If Category = 5 And Val_N > 0 Then
                        C1FlexGrid1.Select(1, 2)
                    ElseIf Category = 11 And C1FlexGrid3.Cols.Count > 0 Then
                        C1FlexGrid2.Select(1, 1)
                    End If
                    txt_flexEdit_Position()
                End If
            Case "COMMA"
                If Not Panel_Menu.Visible Then Set_TextValue("¸")
            Case "CLEAR"
                If Not Panel_Menu.Visible Then Clear_Click()
            Case "CHS"
                If Not Panel_Menu.Visible Then Change_Sign()
            Case "M+"
                If Not Panel_Menu.Visible Then Memoryplus_Click()
            Case "MR"
                If Not Panel_Menu.Visible Then MemoryRecall_Click()
            Case "="
                If Not Panel_Menu.Visible Then
                    Pnl_Ans.Visible = True
                    EqualTo_Click()
                End If
            Case "OTH12"
                If Not Panel_Menu.Visible Then
                    ' OTH12 does nothing unless bool_Ptrt is set.
                    If Not bool_Ptrt Then Exit Select
                    Pic_Left_Click(sender, e)
                End If
            Case "OTH13"
                If Not Panel_Menu.Visible Then Pic_Right_Click(sender, e)
            Case "OTH14"
                If Not Panel_Menu.Visible Then MemoryCancel_Click()
            Case "OTH15"
                If Not Panel_Menu.Visible Then MemorySet_Click()
            Case "MID16"
                If Not Panel_Menu.Visible Then
                    ' The exponent key is ignored in categories 11 and 13; elsewhere it replaces
                    ' the current selection with the text from Exponent.
                    If Not Category = 13 And Not Category = 11 Then
                        txtVal.SelectedText = Exponent(txtVal.Text)
                    End If
                End If
            Case "MID17"
                If Not Panel_Menu.Visible Then
                    If Not Category = 13 Then
                        If Panel4.Visible Then
                            Panel4.Visible = False
                        Else
                            If Not Panel4.Visible Then
                                ' Panel4 is positioned before it is shown and brought to the
                                ' front.
                                Set_location_K()
                                Panel4.Visible = True
                                Panel4.BringToFront()
                            End If
                        End If
                    End If
                End If
            Case "MID18"
                If Not Panel_Menu.Visible Then
                    Set_TextValue("(")
                End If
            Case "MID19"
                If Not Panel_Menu.Visible Then
                    Set_TextValue(")")
                End If
            Case "MID20"
                If Not Panel_Menu.Visible Then Delete_Click()
        End Select
        ' The click sound plays for every press, including presses that are ignored because the
        ' menu is open.
        sound_play()
    End Sub
    ''' <summary>
    ''' Returns "E" when the text is non-empty and "1E" when it is empty, so an empty entry gets a
    ''' mantissa of 1.
    ''' </summary>
    Function Exponent(ByVal str As String) As String
        ' InStr returns a position, and And with a True Boolean, which is -1, keeps that position
        ' non-zero. So this exits only when the text already has an "E" and a range box has focus,
        ' and the function then returns Nothing.
        If InStr(str, "E") And (txt_From.Focused Or txt_To.Focused) Then
            Exit Function
        End If
        If Len(str) > 0 Then
            str = "E"
        Else
            str = "1E"
        End If
        Exponent = str
    End Function
#Region " Windows Form Designer generated code "

#End Region

End Class
